// Stand-in for the data engine's EDD data set (SyreRa.EDP.EddDataSet) as the custom forms reach it through a format's
// Edd: its tables by name; EddError.Parse, which reads a column error text into the error; and the host format
// configuration's default values (SyreRa.EDGE.FormatConfig.PopulateDefaultValues).
using System;
using System.Data;

namespace SyreRa.EDP
{
	public partial interface EddDataSet
	{
		EddTable this[string tableName] { get; }

		DataTableCollection Tables { get; }
	}

	public partial class EddFormatDefinition : EddDataSet
	{
		EddTable EddDataSet.this[string tableName] => Tables[tableName] as EddTable;
	}

	public partial class EddError
	{
		/// <summary>Takes the error codes of the column error text in place of the ones held.</summary>
		public void Parse(string columnError)
		{
			_errors.Clear();
			_errors.AddRange(new EddError(columnError).Errors);
		}
	}
}

namespace SyreRa.EDGE
{
	public partial class FormatConfig
	{
		/// <summary>Sets the configured default value of each empty column of the row.</summary>
		public void PopulateDefaultValues(ref DataRow row)
		{
			foreach (DataColumn column in row.Table.Columns)
			{
				object value = GetColumnDefaultValue(row.Table.TableName, column.ColumnName);
				if (row.IsNull(column) && value != null && value != DBNull.Value && value.ToString().Length > 0)
					row[column] = value;
			}
		}
	}
}
