using System;
using System.Data;
using System.Linq;
using SyreRa.EDGE;
using SyreRa.EDGE.Helpers;
using SyreRa.EDP;

namespace EDGE.CustomForms.Helpers
{
    /// <summary>
    /// Creating EDD rows the way the forms need them: configured defaults and a row id.
    /// </summary>
    public static class EDDHelper
    {
        /// <summary>
        /// A new row of the table with its defaults and row id; added to the table when asked.
        /// </summary>
        public static DataRow CreateEDDRow(Format format, string table, bool addToTable = false)
        {
            DataRow row = format.Edd.Tables[table].NewRow();
            SetEDDRowDefaults(format, table, row);
            DataRowHelper.SetRowID(ref row);
            if (addToTable)
            {
                row.Table.Rows.Add(row);
            }
            return row;
        }

        /// <summary>
        /// Fills the columns that are still empty with the defaults configured for them.
        /// </summary>
        public static void SetEDDRowDefaults(Format format, string table, DataRow row)
        {
            foreach (DataColumn column in row.Table.Columns)
            {
                object defaultValue = format.Config.GetColumnDefaultValue(table, column.ColumnName);
                if (defaultValue != null && defaultValue.ToString().Length > 0 && (row.IsNull(column) || row[column].ToString().Length == 0))
                {
                    row[column] = defaultValue;
                }
            }
        }

        /// <summary>
        /// The internal value the reference remap table (rt_remap_detail) gives for a remap code, field and external
        /// value; the value itself when there is no such remap.
        /// </summary>
        public static string GetRemapInternal(string remapCode, string externalField, string externalValue, EddPackage rvf)
        {
            if (rvf == null || !rvf.Tables.Contains("rt_remap_detail"))
            {
                return externalValue;
            }
            DataRow row = rvf.Tables["rt_remap_detail"].Rows.Cast<DataRow>().FirstOrDefault(r => Convert.ToString(r["remap_code"]) == remapCode
                && Convert.ToString(r["external_field"]) == externalField
                && string.Equals(Convert.ToString(r["external_value"]), externalValue, StringComparison.OrdinalIgnoreCase));
            return row == null ? externalValue : Convert.ToString(row["internal_value"]);
        }
    }
}
