// Stand-in for the data engine's EDD table (SyreRa.EDP.EddTable).
using System.Data;

namespace SyreRa.EDP
{
	public partial class EddTable : DataTable
	{
		public EddTable()
		{
		}

		public EddTable(string tableName)
			: base(tableName)
		{
		}

		/// <summary>
		/// A comment row holds a comment indicator ("#" unless the format names others) at the start
		/// of its first column.
		/// </summary>
		public bool IsCommentRow(DataRow row)
		{
			if (row == null || Columns.Count == 0 || row.IsNull(0))
			{
				return false;
			}
			string first = row[0].ToString();
			EddFormatDefinition efd = DataSet as EddFormatDefinition;
			foreach (string indicator in efd != null ? efd.CommentIndicator : new string[] { "#" })
			{
				if (!string.IsNullOrEmpty(indicator) && first.StartsWith(indicator))
				{
					return true;
				}
			}
			return false;
		}
	}
}
