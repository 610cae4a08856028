/*
 * A dialog for choosing which columns of one EDD table a data section shows, in what order, under
 * what captions and, when asked, with what default for new rows. The constructor builds a
 * four-column grid; FillColumns fills it from a DataSection, both on construction and whenever
 * another table is picked. The Section and Properties getters read the grid back into two separate
 * DataSection objects. Section holds the ticked rows in grid order, and Properties holds the rows
 * that have a default. DisplayColumnChooser connects this to FormOptions: it parses and merges the
 * two stored strings, shows the dialog, and writes both strings back on OK.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;
using EDGE.CustomForms.Model;
using EDGE.CustomForms.Models;
using SyreRa.EDGE;

namespace EDGE.CustomForms.Forms
{
    /// <summary>
    /// The column chooser of a data section: its table, title, the columns shown (in order, with captions) and, when
    /// asked, the default of each column for new rows. OK saves, Abort removes the section.
    /// </summary>
    public class DataSectionForm : Form
    {
        /// <summary>
        /// Appended to a DateTime column's name to give separate date-only and time-only choices,
        /// e.g. "sample_date(Date)".
        /// </summary>
        private const string DATE_SUFFIX = "(Date)";
        private const string TIME_SUFFIX = "(Time)";

        private readonly Format _format;
        /// <summary>
        /// Column names never offered as rows; null from the caller becomes an empty list.
        /// </summary>
        private readonly List<string> _columnsToHide;
        private readonly ComboBox _table = new ComboBox { Dock = DockStyle.Top, DropDownStyle = ComboBoxStyle.DropDownList };
        private readonly TextBox _title = new TextBox { Dock = DockStyle.Top };
        private readonly DataGridView _columns = new DataGridView { Dock = DockStyle.Fill, AllowUserToAddRows = false, RowHeadersVisible = false };
        private readonly Button _remove = new Button { Text = "Remove", DialogResult = DialogResult.Abort };

        /// <summary>
        /// Only this constructor enables the table box after the main constructor disables it, and
        /// the grid stays empty until a table is picked.
        /// </summary>
        public DataSectionForm(Format format)
            : this(format, null, null, false)
        {
            _table.Enabled = true;
        }

        public DataSectionForm(Format format, DataSection section, List<string> columnsToHide, bool showProperties)
        {
            _format = format;
            _columnsToHide = columnsToHide ?? new List<string>();
            Text = "Columns";
            StartPosition = FormStartPosition.CenterParent;
            ClientSize = new Size(520, 480);
            _columns.Columns.Add(new DataGridViewCheckBoxColumn { Name = "show", HeaderText = "Show", Width = 50 });
            _columns.Columns.Add(new DataGridViewTextBoxColumn { Name = "column", HeaderText = "Column", ReadOnly = true, Width = 160 });
            _columns.Columns.Add(new DataGridViewTextBoxColumn { Name = "caption", HeaderText = "Caption", Width = 140 });
            // The default column always exists and is read by Section and Properties even when
            // hidden.
            _columns.Columns.Add(new DataGridViewTextBoxColumn { Name = "default", HeaderText = "Default", Width = 120, Visible = showProperties });
            _table.Items.AddRange(format.Edd.Tables.Cast<DataTable>().Select(t => (object)t.TableName).OrderBy(n => n).ToArray());
            _table.Enabled = false;
            // Picking a table rebuilds the grid from a section with no columns, so the new table's
            // real columns come up ticked and earlier ticks and captions are lost.
            _table.SelectedIndexChanged += (s, e) => FillColumns(new DataSection { SectionName = _table.Text, DisplayName = _title.Text });

            FlowLayoutPanel buttons = new FlowLayoutPanel { Dock = DockStyle.Bottom, FlowDirection = FlowDirection.RightToLeft, AutoSize = true };
            Button ok = new Button { Text = "OK", DialogResult = DialogResult.OK };
            Button cancel = new Button { Text = "Cancel", DialogResult = DialogResult.Cancel };
            Button up = new Button { Text = "Up" };
            Button down = new Button { Text = "Down" };
            up.Click += (s, e) => MoveSelected(-1);
            down.Click += (s, e) => MoveSelected(1);
            // Right-to-left flow puts the first control added at the right: Cancel, then OK,
            // Remove, Down, Up.
            buttons.Controls.AddRange(new Control[] { cancel, ok, _remove, down, up });
            // Docking starts from the last control added: the buttons take the bottom, then the
            // table box, Title label and title box stack downward from the top, and the grid fills
            // the rest.
            Controls.Add(_columns);
            Controls.Add(_title);
            Controls.Add(new Label { Text = "Title", Dock = DockStyle.Top, AutoSize = true });
            Controls.Add(_table);
            Controls.Add(buttons);
            AcceptButton = ok;
            CancelButton = cancel;

            // The title is set before the table is selected because selecting it fires the handler
            // above, which reads _title. FillColumns(section) then replaces that all-ticked grid
            // with the section's own layout.
            if (section != null)
            {
                _title.Text = section.DisplayName;
                _table.SelectedItem = section.SectionName;
                FillColumns(section);
            }
        }

        /// <summary>
        /// True greys out Remove, so the dialog cannot return Abort from that button.
        /// </summary>
        public bool DisableRemoveButton
        {
            get { return !_remove.Enabled; }
            set { _remove.Enabled = !value; }
        }

        /// <summary>
        /// The layout chosen: the ticked columns in order, with their captions.
        /// </summary>
        public DataSection Section
        {
            get
            {
                DataSection section = new DataSection { SectionName = _table.Text, DisplayName = _title.Text };
                // Only cells holding a boxed true count; a null cell is left out. Rows come in
                // grid order, so Up and Down set the stored column order.
                foreach (DataGridViewRow row in _columns.Rows.Cast<DataGridViewRow>().Where(r => true.Equals(r.Cells["show"].Value)))
                {
                    // Convert.ToString turns an empty caption or default cell into an empty string
                    // rather than failing.
                    section.Columns.Add(new SectionColumn { ColumnName = row.Cells["column"].Value.ToString(), DisplayName = Convert.ToString(row.Cells["caption"].Value), DefaultOverride = Convert.ToString(row.Cells["default"].Value) });
                }
                return section;
            }
        }

        /// <summary>
        /// The defaults chosen: the columns with a default.
        /// </summary>
        public DataSection Properties
        {
            get
            {
                DataSection properties = new DataSection { SectionName = _table.Text, DisplayName = _title.Text };
                // Ticked or not, every row with a non-empty default is included.
                foreach (DataGridViewRow row in _columns.Rows.Cast<DataGridViewRow>().Where(r => !string.IsNullOrEmpty(Convert.ToString(r.Cells["default"].Value))))
                {
                    properties.PropertyColumns.Add(new SectionColumn { ColumnName = row.Cells["column"].Value.ToString(), DisplayName = Convert.ToString(row.Cells["caption"].Value), DefaultOverride = Convert.ToString(row.Cells["default"].Value) });
                }
                return properties;
            }
        }

        /// <summary>
        /// One row per column choice of the table (a date column also as its date and its time part): the section's
        /// columns first, ticked, then the others. A section without columns ticks all the table's columns.
        /// </summary>
        private void FillColumns(DataSection section)
        {
            _columns.Rows.Clear();
            // An empty or unknown table name leaves the grid empty.
            if (string.IsNullOrEmpty(section.SectionName) || !_format.Edd.Tables.Contains(section.SectionName))
            {
                return;
            }
            DataTable table = _format.Edd.Tables[section.SectionName];
            List<string> choices = new List<string>();
            // Hidden columns are skipped, and each DateTime column gives three choices, e.g. "d",
            // "d(Date)" and "d(Time)".
            foreach (DataColumn column in table.Columns.Cast<DataColumn>().Where(c => !_columnsToHide.Contains(c.ColumnName)))
            {
                choices.Add(column.ColumnName);
                if (column.DataType == typeof(DateTime))
                {
                    choices.Add(column.ColumnName + DATE_SUFFIX);
                    choices.Add(column.ColumnName + TIME_SUFFIX);
                }
            }
            // The section's columns come first, ticked, in their stored order; stored names no
            // longer among the choices are dropped.
            foreach (SectionColumn column in section.Columns.Where(c => choices.Contains(c.ColumnName)))
            {
                _columns.Rows.Add(true, column.ColumnName, column.DisplayName, Convert.ToString(column.DefaultOverride));
            }
            // Remaining choices follow unticked, unless the section has no columns; then only real
            // table columns are ticked. For a string column a and a DateTime column d, that gives
            // a ✓, d ✓, d(Date) ✗, d(Time) ✗. Suffixed choices use their own name as caption, and
            // defaults come from a matching PropertyColumns entry.
            foreach (string choice in choices.Where(c => !section.Columns.Exists(s => s.ColumnName == c)))
            {
                bool show = section.Columns.Count == 0 && table.Columns.Contains(choice);
                string caption = table.Columns.Contains(choice) ? _format.Config.GetColumnCaption(table.TableName, choice) : choice;
                SectionColumn property = section.PropertyColumns.FirstOrDefault(p => p.ColumnName == choice);
                _columns.Rows.Add(show, choice, caption, property != null ? Convert.ToString(property.DefaultOverride) : string.Empty);
            }
        }

        /// <summary>
        /// A step of -1 moves the current row up and 1 moves it down; at either edge or with no
        /// current row nothing happens. For example, the row at index 2 with step -1 is removed and
        /// reinserted at index 1, and the current cell follows it so repeated clicks keep moving
        /// the same row.
        /// </summary>
        private void MoveSelected(int step)
        {
            DataGridViewRow row = _columns.CurrentRow;
            if (row == null || row.Index + step < 0 || row.Index + step >= _columns.Rows.Count)
            {
                return;
            }
            int index = row.Index + step;
            _columns.Rows.Remove(row);
            _columns.Rows.Insert(index, row);
            _columns.CurrentCell = row.Cells["column"];
        }

        public static bool DisplayColumnChooser(Format format, FormOptions formOptions, string key, string table)
        {
            return DisplayColumnChooser(format, formOptions, key, table, null);
        }

        /// <summary>
        /// Opens the chooser on the layout and defaults stored under the key (and "&lt;key&gt;_PROPERTIES"), and stores
        /// them again on OK.
        /// </summary>
        public static bool DisplayColumnChooser(Format format, FormOptions formOptions, string key, string table, List<string> columnsToHide)
        {
            DataSection section;
            DataSection properties;
            // A layout that fails to parse or names a table gone from the EDD becomes an empty
            // section for the given table, so FillColumns ticks all its real columns.
            if (!DataSection.Parse(formOptions.GetUserOption(key), out section) || !format.Edd.Tables.Contains(section.SectionName))
            {
                section = new DataSection { SectionName = table, DisplayName = table };
            }
            // Defaults stored under key + "_PROPERTIES" are set onto the matching layout columns.
            if (DataSection.ParseProperties(formOptions.GetUserOption(key + "_PROPERTIES"), out properties))
            {
                section = DataSection.MergeDataSections(section, properties);
            }
            // The default column is shown and Remove is disabled.
            using (DataSectionForm dialog = new DataSectionForm(format, section, columnsToHide, true) { DisableRemoveButton = true })
            {
                // Any result but OK returns false and leaves both stored options untouched.
                if (dialog.ShowDialog() != DialogResult.OK)
                {
                    return false;
                }
                formOptions.SetUserOption(key, dialog.Section.ToString());
                formOptions.SetUserOption(key + "_PROPERTIES", dialog.Properties.PropertyString());
                return true;
            }
        }
    }
}
