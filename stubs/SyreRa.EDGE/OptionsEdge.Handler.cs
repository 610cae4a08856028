// Stand-in for the host's EDGE options (SyreRa.EDGE.OptionsEdge): the switches a format handler reads,
// kept in the user settings.
using SyreRa.Common;

namespace SyreRa.EDGE
{
	public partial class OptionsEdge
	{
		private static OptionsEdge _instance;

		public static OptionsEdge GetInstance()
		{
			if (_instance == null)
				_instance = new OptionsEdge();
			return _instance;
		}

		private static bool Flag(string key, bool defaultValue)
		{
			return CurrentUser.GetCurrentUser().GetValue("OptionsEdge." + key, defaultValue.ToString()) == bool.TrueString;
		}

		public bool Trigger_Task_Code_Generator
		{
			get { return Flag("Trigger_Task_Code_Generator", true); }
		}

		public bool UseCurrentTimeForAutoDate
		{
			get { return Flag("UseCurrentTimeForAutoDate", false); }
		}

		public bool AutoFillSampleDate
		{
			get { return Flag("AutoFillSampleDate", false); }
		}
	}
}
