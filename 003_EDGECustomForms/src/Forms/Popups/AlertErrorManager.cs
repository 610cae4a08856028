/*
 * Shows a read-only list of the problems found in the field results for the given samples. It
 * reads the detail table from the results' format EDD and keeps the rows whose sample code matches
 * one of the samples. For each such row it adds one list entry per column that has an error, plus
 * one entry when the row carries a purge alert.
 */
using System.Collections.Generic;
using System.Data;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;
using SyreRa.EDGE.Data;

namespace EDGE.CustomForms.Forms.Popups
{
    /// <summary>
    /// Lists the errors and purge alerts of the field results of the given samples.
    /// </summary>
    public class AlertErrorManager : Form
    {
        private const string COLUMN_SYS_SAMPLE_CODE = "sys_sample_code";
        private const string COLUMN_ALERT = "edge_alert_purge";

        private readonly ListView _list = new ListView { Dock = DockStyle.Fill, View = View.Details, FullRowSelect = true };

        public AlertErrorManager(ref DataTableProxyMulti results, List<DataRow> samples)
        {
            Text = "Alerts and errors";
            StartPosition = FormStartPosition.Manual;
            ClientSize = new Size(520, 300);
            _list.Columns.Add("Sample", 120);
            _list.Columns.Add("Column", 120);
            _list.Columns.Add("Message", 260);
            Controls.Add(_list);
            DataSet edd = results.GetFormat().Edd;
            // If the detail table is absent, the form still shows, but with only the column
            // headers and no entries.
            if (!edd.Tables.Contains(results.TableNameDetail))
            {
                return;
            }
            List<string> sampleCodes = samples.Select(s => s[COLUMN_SYS_SAMPLE_CODE].ToString()).ToList();
            // Deleted rows are skipped because reading their current values would throw. Samples
            // are matched on the string form of the sample code.
            foreach (DataRow row in edd.Tables[results.TableNameDetail].Rows.Cast<DataRow>().Where(r => r.RowState != DataRowState.Deleted && sampleCodes.Contains(r[COLUMN_SYS_SAMPLE_CODE].ToString())))
            {
                foreach (DataColumn column in row.GetColumnsInError())
                {
                    _list.Items.Add(new ListViewItem(new[] { row[COLUMN_SYS_SAMPLE_CODE].ToString(), column.ColumnName, row.GetColumnError(column) }));
                }
                // The alert column is optional. A DBNull value turns into an empty string, so a
                // null alert adds no entry, the same as an empty one.
                if (row.Table.Columns.Contains(COLUMN_ALERT) && !string.IsNullOrEmpty(row[COLUMN_ALERT].ToString()))
                {
                    _list.Items.Add(new ListViewItem(new[] { row[COLUMN_SYS_SAMPLE_CODE].ToString(), COLUMN_ALERT, row[COLUMN_ALERT].ToString() }));
                }
            }
        }
    }
}
