// Stand-in for the host's format configuration (SyreRa.EDGE.FormatConfig): the column settings the custom forms read
// (caption, default value, and the drop-down filter: the row's column named in filter_column narrows the lookup on the
// lookup column named in filter_value).
using System.Data;
using System.Linq;

namespace SyreRa.EDGE
{
	public partial class FormatConfig
	{
		private DataRow ColumnSettings(string table, string column)
		{
			return Tables.Contains(table) && Tables[table].Columns.Contains("name")
				? Tables[table].Rows.Cast<DataRow>().FirstOrDefault(r => r.RowState != DataRowState.Deleted && r["name"].ToString() == column)
				: null;
		}

		private object ColumnSetting(string table, string column, string setting)
		{
			DataRow row = ColumnSettings(table, column);
			return row == null || !row.Table.Columns.Contains(setting) || row.IsNull(setting) ? null : row[setting];
		}

		/// <summary>The caption set for the column, else the column name.</summary>
		public string GetColumnCaption(string table, string column)
		{
			object caption = ColumnSetting(table, column, "caption");
			return caption == null || caption.ToString().Length == 0 ? column : caption.ToString();
		}

		public object GetColumnDefaultValue(string table, string column) => ColumnSetting(table, column, "default");

		public object GetForeignFilter(string table, string column) => ColumnSetting(table, column, "filter_column");

		public object GetRelatedFilter(string table, string column) => ColumnSetting(table, column, "filter_value");
	}
}
