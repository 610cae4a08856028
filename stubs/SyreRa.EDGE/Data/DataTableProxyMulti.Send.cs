// Stand-in for the host's grid data proxy (SyreRa.EDGE.Data.DataTableProxyMulti): the proxy of a grid, so the host can
// send the EDD rows selected in a tab's grid to another tab.
using System.Runtime.CompilerServices;
using Infragistics.Win.UltraWinGrid;

namespace SyreRa.EDGE.Data
{
	public partial class DataTableProxyMulti
	{
		private static readonly ConditionalWeakTable<UltraGrid, DataTableProxyMulti> _ofGrid = new ConditionalWeakTable<UltraGrid, DataTableProxyMulti>();

		private void RegisterGrid(UltraGrid grid)
		{
			_ofGrid.Remove(grid);
			_ofGrid.Add(grid, this);
		}

		/// <summary>The proxy the grid is assigned to; null for a grid without one.</summary>
		public static DataTableProxyMulti OfGrid(UltraGrid grid)
		{
			DataTableProxyMulti proxy;
			return _ofGrid.TryGetValue(grid, out proxy) ? proxy : null;
		}
	}
}
