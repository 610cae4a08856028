// Stand-in for the host's main window (SyreRa.EDGE.Forms.Main): the tabs, sensors, tasks and options a format handler reads.
using System.Collections.Generic;

namespace SyreRa.EDGE.Forms
{
	public partial class Main
	{
		public partial class EdpOptions
		{
			public partial class General
			{
				public string[] CommentIndicator { get; set; } = new string[] { "#" };
			}

			public General GeneralOptions { get; } = new General();
		}

		private readonly List<ITabForm> _tabs = new List<ITabForm>();
		private readonly SensorManager _sensorManager = new SensorManager();
		private readonly ucTaskChooser _taskChooser = new ucTaskChooser();
		private readonly EdpOptions _edpOptions = new EdpOptions();

		public List<ITabForm> GetTabs()
		{
			return _tabs;
		}

		public SensorManager GetSensorManager()
		{
			return _sensorManager;
		}

		public ucTaskChooser GetTaskChooser()
		{
			return _taskChooser;
		}

		public EdpOptions GetEdpOptions()
		{
			return _edpOptions;
		}
	}
}
