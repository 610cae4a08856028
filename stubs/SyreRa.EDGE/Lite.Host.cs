// Stand-in for the host's EDGE Lite export (SyreRa.EDGE.LiteManager, LiteForm, LiteFormFieldGroup): the forms a tab
// hands over for export to the Lite application, each with groups of EDD rows.
using System.Collections.Generic;
using System.Data;

namespace SyreRa.EDGE
{
	public partial class LiteManager
	{
		private readonly List<LiteForm> _export = new List<LiteForm>();

		public void AddToExport(List<LiteForm> forms)
		{
			_export.AddRange(forms);
		}

		/// <summary>The forms handed over so far.</summary>
		public List<LiteForm> GetExport()
		{
			return _export;
		}
	}

	public partial class LiteForm
	{
		private readonly List<LiteFormFieldGroup> _groups = new List<LiteFormFieldGroup>();

		public LiteForm(string task, string location, string title)
		{
			Task = task;
			Location = location;
			Title = title;
		}

		public string Task { get; }
		public string Location { get; }
		public string Title { get; }

		public LiteFormFieldGroup AddGroup(LiteFormFieldGroup group)
		{
			_groups.Add(group);
			return group;
		}

		public List<LiteFormFieldGroup> GetGroups()
		{
			return _groups;
		}
	}

	public partial class LiteFormFieldGroup
	{
		public LiteFormFieldGroup(LiteForm form, string name, string caption)
		{
			Form = form;
			Name = name;
			Caption = caption;
		}

		public LiteForm Form { get; }
		public string Name { get; }
		public string Caption { get; }
		public List<DataRow> Rows { get; } = new List<DataRow>();
	}
}
