// Stand-in for the data engine's Excel export (SyreRa.EDP.IO.ExcelFile), written through ClosedXML:
// one worksheet per table, the column names in row 1 and one row per data row below.
using System.Data;
using System.Linq;
using ClosedXML.Excel;

namespace SyreRa.EDP.IO
{
	public static partial class ExcelFile
	{
		/// <summary>
		/// Rows whose first cell starts with a comment indicator are left out unless
		/// includeCommentRows is set; autoFilter puts filter buttons on each header row.
		/// </summary>
		public static bool SaveWorkbook(string fileName, DataSet data, string[] commentIndicators, bool includeCommentRows, bool autoFilter)
		{
			using (XLWorkbook workbook = new XLWorkbook())
			{
				foreach (DataTable table in data.Tables)
				{
					string sheetName = new string(table.TableName.Select(c => "[]:*?/\\".IndexOf(c) >= 0 ? '_' : c).Take(31).ToArray());
					IXLWorksheet sheet = workbook.Worksheets.Add(sheetName);
					for (int c = 0; c < table.Columns.Count; c++)
					{
						sheet.Cell(1, c + 1).Value = table.Columns[c].ColumnName;
					}
					int r = 2;
					foreach (DataRow row in table.Rows)
					{
						if (row.RowState == DataRowState.Deleted || (!includeCommentRows && IsComment(row, commentIndicators)))
						{
							continue;
						}
						for (int c = 0; c < table.Columns.Count; c++)
						{
							if (!row.IsNull(c))
							{
								sheet.Cell(r, c + 1).SetValue(row[c].ToString());
							}
						}
						r++;
					}
					if (autoFilter && table.Columns.Count > 0)
					{
						sheet.Range(1, 1, r - 1, table.Columns.Count).SetAutoFilter();
					}
				}
				if (workbook.Worksheets.Count == 0)
				{
					workbook.Worksheets.Add("Sheet1");
				}
				workbook.SaveAs(fileName);
			}
			return true;
		}

		private static bool IsComment(DataRow row, string[] commentIndicators)
		{
			string first = row.Table.Columns.Count > 0 && !row.IsNull(0) ? row[0].ToString() : string.Empty;
			return commentIndicators != null && commentIndicators.Any(i => !string.IsNullOrEmpty(i) && first.StartsWith(i));
		}
	}
}
