// Stand-in for the data engine's Excel loader (SyreRa.EDP.IO.ExcelFile.LoadWorkbook), over ClosedXML:
// each worksheet named as an EDD table fills that table; the first row holds the column names.
using System;
using System.Data;
using System.Linq;
using ClosedXML.Excel;

namespace SyreRa.EDP.IO
{
	public static partial class ExcelFile
	{
		public static bool LoadWorkbook(string filename, EddFormatDefinition efd, string tableName = null)
		{
			bool loaded = false;
			using (XLWorkbook workbook = new XLWorkbook(filename))
			{
				foreach (IXLWorksheet sheet in workbook.Worksheets)
				{
					string name = tableName ?? sheet.Name;
					EddTable table = efd.GetTable(name);
					if (table == null || (tableName != null && workbook.Worksheets.Count > 1 && !string.Equals(sheet.Name, tableName, StringComparison.OrdinalIgnoreCase)))
						continue;
					IXLRange used = sheet.RangeUsed();
					if (used == null)
						continue;
					string[] header = used.FirstRow().Cells().Select(c => c.GetString()).ToArray();
					table.InitializeLoad();
					foreach (IXLRangeRow row in used.Rows().Skip(1))
					{
						DataRow newRow = table.NewRow();
						for (int i = 0; i < header.Length; i++)
						{
							string text = row.Cell(i + 1).GetString();
							if (table.Columns.Contains(header[i]) && text.Length > 0)
								newRow[header[i]] = text;
						}
						table.Rows.Add(newRow);
					}
					table.FinalizeLoad();
					loaded = true;
				}
			}
			return loaded;
		}
	}
}
