// Stand-in for the host's geology grid helpers (SyreRa.EDGE.Helpers.FormatInfoGeo): in a lithology grid the location of an
// interval is fixed by its record, and an edited interval is shown again with the values it now has.
using Infragistics.Win.UltraWinGrid;
using SyreRa.EDGE.Data;

namespace SyreRa.EDGE.Helpers
{
	public static partial class FormatInfoGeo
	{
		public static void Handler_Grid_BeforeCellActivate(ref IFormatInfo info, ref IFormatInfoGeo geo, ref DataTableProxyMulti proxy, CancelableCellEventArgs e)
		{
			if (info != null && e.Cell.Column.Key == proxy.GetColumnNameMasterFromEDD(info.GetLocationColKey()))
				e.Cancel = true;
		}

		public static void Handler_Grid_AfterCellUpdate(ref IFormatInfo info, ref IFormatInfoGeo geo, ref DataTableProxyMulti proxy, CellEventArgs e)
		{
			proxy.RefreshRows();
		}
	}
}
