using SyreRa.EDP;
using SyreRa.EDP.ReferenceData;
using System;
using System.Data;

namespace SyreRa.EDGE.Extra.Helpers
{
    public class EDPHelper
    {
        private const string SYS_LOC_CODE = "sys_loc_code";

        /// <summary>
        /// Used to retrieve the latest record based on a date field from an DataTable/DataSet report based on sys_loc_code. 
        /// Columns that return as string will be converted into dates and the with the latest date is used unless the report is sorted and a date is returned already in the right order
        /// </summary>
        /// <param name="dataTable">The report that needs is going to be split into sys_loc_codes</param>
        /// <param name="dateColumn">A date field that needs to be used to get the latest record</param>
        public static DataRow ReturnLatestRecord(DataTable dataTable, String dateColumn, String sysLocCode = null)
        {
            DataRow selectedRow = null;

            if (dataTable.Rows.Count > 0)
            {
                System.Collections.IEnumerator enumerator;
                if (!String.IsNullOrEmpty(sysLocCode) && dataTable.Columns.Contains(SYS_LOC_CODE))
                {
                    // Single quotes are doubled so a location code holding an apostrophe stays a
                    // valid DataTable.Select literal.
                    enumerator = dataTable.Select(String.Format("{0} = '{1}'", SYS_LOC_CODE, sysLocCode.Replace("'", "''"))).GetEnumerator();
                }
                else
                {
                    enumerator = dataTable.Rows.GetEnumerator();
                }
                DateTime datetime1 = DateTime.Now;
                DateTime datetime2 = DateTime.Now;

                int counter = 0;

                DataRow row = null;

                // The first row whose date parses seeds datetime1; rows before it with empty or
                // unparseable dates are skipped.
                while (enumerator.MoveNext())
                {
                    row = enumerator.Current as DataRow;
                    if (row != null && !String.IsNullOrEmpty(row[dateColumn].ToString()) && DateTime.TryParse(row[dateColumn].ToString(), out datetime1))
                    {
                        selectedRow = row;
                        counter++;
                        break;
                    };
                }

                while (enumerator.MoveNext())
                {
                    row = enumerator.Current as DataRow;
                    // The comparison is <= rather than <, so on equal dates the later row wins.
                    // With rows dated 2020-01-01, 2021-05-01 and 2021-05-01, the third row is
                    // returned.
                    if (row != null && !String.IsNullOrEmpty(row[dateColumn].ToString()) && DateTime.TryParse(row[dateColumn].ToString(), out datetime2) && DateTime.Compare(datetime1, datetime2) <= 0)
                    {
                        selectedRow = row;
                        datetime1 = datetime2;
                    }
                }
            }

            return selectedRow;
        }
    }
}
