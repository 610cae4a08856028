// Stand-in for the host's row helper (SyreRa.EDGE.Helpers.DataRowHelper): the unique id of a new EDD row.
using System;
using System.Data;

namespace SyreRa.EDGE.Helpers
{
	public static partial class DataRowHelper
	{
		public const string COLUMN_ROW_ID = "EDGE_rowID";

		/// <summary>Gives the row a new id in its EDGE_rowID column when it has that column and no id yet.</summary>
		public static void SetRowID(ref DataRow row)
		{
			if (row.Table.Columns.Contains(COLUMN_ROW_ID) && (row.IsNull(COLUMN_ROW_ID) || row[COLUMN_ROW_ID].ToString().Length == 0))
				row[COLUMN_ROW_ID] = Guid.NewGuid().ToString();
		}
	}
}
