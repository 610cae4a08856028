using System.Data;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;
using SyreRa.EDGE;
using SyreRa.EDGE.Forms;

namespace EDGE.CustomForms.Controls
{
    /// <summary>
    /// A tab's header: its title, and the location, sample, date and task of the selected record.
    /// </summary>
    public class DefaultHeader : UserControl, ITabFormHeaderControl
    {
        private static readonly string[] DetailColumns = { "sys_loc_code", "sys_sample_code", "sample_date", "task_code" };

        private readonly Label _titleLabel = new Label { Dock = DockStyle.Top, Height = 24 };
        private readonly Label _detailsLabel = new Label { Dock = DockStyle.Fill };

        public DefaultHeader()
        {
            Height = 48;
            _titleLabel.Font = new Font(Font.FontFamily, 12F, FontStyle.Bold);
            Controls.Add(_detailsLabel);
            Controls.Add(_titleLabel);
        }

        public string HeaderTitle
        {
            get { return _titleLabel.Text; }
            set { _titleLabel.Text = value; }
        }

        /// <summary>
        /// Shows the record's details with their captions; no record clears them.
        /// </summary>
        public void UpdateControl(DataRow masterRow, Format format)
        {
            _detailsLabel.Text = masterRow == null ? string.Empty : string.Join("   ", DetailColumns
                .Where(c => masterRow.Table.Columns.Contains(c) && !masterRow.IsNull(c))
                .Select(c => (format != null ? format.Config.GetColumnCaption(masterRow.Table.TableName, c) : c) + ": " + masterRow[c]));
        }
    }
}
