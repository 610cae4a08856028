// Stand-in for the host's main window (SyreRa.EDGE.Forms.Main): the historical-data tab a custom form shows beside
// itself, listing the EDGE_Historical rows of the selected locations.
using System.Data;
using System.Linq;
using System.Windows.Forms;

namespace SyreRa.EDGE.Forms
{
	public partial class Main
	{
		private TabPage _historicalPage;

		/// <summary>Shows (or removes) the historical tab after the tab's own; true while it is shown.</summary>
		public bool ShowHideHistoricalTab(object tab, bool show)
		{
			DataTable historical = _format?.Edd.Tables["EDGE_Historical"];
			_historicalPage?.Parent?.Controls.Remove(_historicalPage);
			if (!show || historical == null || !(tab is ITabForm form) || !_pages.ContainsKey(form))
				return false;
			string key = _format.LocationColKey ?? "sys_loc_code";
			string[] locations = _locationChooser.GetSelectedLocations().Select(r => "'" + r[key].ToString().Replace("'", "''") + "'").ToArray();
			DataView rows = new DataView(historical, locations.Length == 0 ? "" : key + " IN (" + string.Join(",", locations) + ")", "", DataViewRowState.CurrentRows);
			_historicalPage = new TabPage("Historical");
			_historicalPage.Controls.Add(new DataGridView { Dock = DockStyle.Fill, DataSource = rows, ReadOnly = true, AllowUserToAddRows = false });
			_tabControl.TabPages.Insert(_tabControl.TabPages.IndexOf(_pages[form]) + 1, _historicalPage);
			return true;
		}
	}
}
