// Stand-in for the host's event arguments (SyreRa.EDGE.EventArgsFormat, EventArgsTaskFilter, EventArgsLocationFilter)
// that it passes to the tabs' Handler_* methods.
using System;
using System.Collections.Generic;
using System.Data;

namespace SyreRa.EDGE
{
	public partial class EventArgsFormat : EventArgs
	{
		public Format Format { get; set; }
	}

	/// <summary>The tasks chosen in the task filter (empty: no filter).</summary>
	public partial class EventArgsTaskFilter : EventArgs
	{
		private readonly List<Task> _tasks = new List<Task>();

		public List<Task> Tasks()
		{
			return _tasks;
		}
	}

	/// <summary>The location rows chosen in the location chooser (empty: no filter).</summary>
	public partial class EventArgsLocationFilter : EventArgs
	{
		public List<DataRow> FilteredLocations { get; set; } = new List<DataRow>();
	}
}
