// Stand-in for the host's main window (SyreRa.EDGE.Forms.Main): the per-tab values as the custom forms' controls pass
// their tab (by reference).
namespace SyreRa.EDGE.Forms
{
	public partial class Main
	{
		public string GetValueForFormatTab(ref ITabForm tab, string key, string defaultValue)
		{
			return GetValueForFormatTab((object)tab, key, defaultValue);
		}

		public void SetValueForFormatTab(ref ITabForm tab, string key, string value)
		{
			SetValueForFormatTab((object)tab, key, value);
		}
	}
}
