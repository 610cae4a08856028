// Stand-in for the host's helpers the custom forms call (SyreRa.EDGE.Helpers): a new row id, the rows behind a grid's
// selection.
using System;
using System.Collections.Generic;
using System.Data;
using System.Linq;
using Infragistics.Win.UltraWinGrid;

namespace SyreRa.EDGE.Helpers
{
	public static partial class DataRowHelper
	{
		public static string GetNewID()
		{
			return Guid.NewGuid().ToString();
		}
	}

	public static partial class UltraGridHelper
	{
		/// <summary>The data rows of the grid's selected rows (the active row when none is selected).</summary>
		public static List<DataRow> GetSelectedRowsData(ref UltraGrid grid)
		{
			List<UltraGridRow> rows = GetSelectedRowsUltra(grid);
			if (rows.Count == 0 && grid.ActiveRow != null)
				rows.Add(grid.ActiveRow);
			return rows.Select(r => (r.ListObject as DataRowView)?.Row).Where(r => r != null).ToList();
		}
	}
}
