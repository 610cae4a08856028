/*
 * A dialog that edits one depth-chart column as a DepthGridControl.FormatSection: table, title,
 * width percent, top and bottom depth fields, background colour and displayed fields. The
 * format-only constructor builds the layout with the table selectable. The second constructor
 * loads an existing section, locks the table and enables Remove. Choosing a table runs FillFields,
 * which fills the depth boxes and field list with that table's columns, so a table must be chosen
 * before those can be set. FormatSection reads the controls back into a new object.
 */
using System;
using System.Data;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;
using EDGE.CustomForms.Controls;
using SyreRa.EDGE;

namespace EDGE.CustomForms.Forms
{
    /// <summary>
    /// Edits one column of the depth chart: its table, title, width, top and bottom depth fields, colour and the fields
    /// shown in its blocks. OK saves, Abort removes the column.
    /// </summary>
    public class DepthSectionSelector : Form
    {
        private readonly Format _format;
        private readonly ComboBox _table = new ComboBox { DropDownStyle = ComboBoxStyle.DropDownList, Width = 220 };
        private readonly TextBox _title = new TextBox { Width = 220 };
        /// <summary>
        /// Width in percent, from 1 to 100, starting at 100.
        /// </summary>
        private readonly NumericUpDown _width = new NumericUpDown { Minimum = 1, Maximum = 100, Value = 100 };
        private readonly ComboBox _top = new ComboBox { DropDownStyle = ComboBoxStyle.DropDownList, Width = 220 };
        private readonly ComboBox _bottom = new ComboBox { DropDownStyle = ComboBoxStyle.DropDownList, Width = 220 };
        /// <summary>
        /// The button's own BackColor holds the chosen colour.
        /// </summary>
        private readonly Button _color = new Button { Text = "Colour", BackColor = Color.White };
        private readonly CheckedListBox _fields = new CheckedListBox { Width = 220, Height = 120 };
        /// <summary>
        /// Disabled for a new column; the editing constructor enables it.
        /// </summary>
        private readonly Button _remove = new Button { Text = "Remove", DialogResult = DialogResult.Abort, Enabled = false };

        public DepthSectionSelector(Format format)
        {
            _format = format;
            Text = "Depth column";
            StartPosition = FormStartPosition.CenterParent;
            AutoSize = true;
            // AddRow adds a label then a control, so each row holds one caption and its editor.
            TableLayoutPanel layout = new TableLayoutPanel { Dock = DockStyle.Fill, ColumnCount = 2, AutoSize = true };
            AddRow(layout, "Table", _table);
            AddRow(layout, "Title", _title);
            AddRow(layout, "Width %", _width);
            AddRow(layout, "Top depth", _top);
            AddRow(layout, "Bottom depth", _bottom);
            AddRow(layout, "Colour", _color);
            AddRow(layout, "Fields", _fields);
            _table.Items.AddRange(format.Edd.Tables.Cast<DataTable>().Select(t => (object)t.TableName).OrderBy(n => n).ToArray());
            _table.SelectedIndexChanged += (s, e) => FillFields();
            // The colour dialog opens on the current colour; cancelling it keeps that colour.
            _color.Click += (s, e) =>
            {
                using (ColorDialog dialog = new ColorDialog { Color = _color.BackColor })
                {
                    if (dialog.ShowDialog(this) == DialogResult.OK)
                    {
                        _color.BackColor = dialog.Color;
                    }
                }
            };
            FlowLayoutPanel buttons = new FlowLayoutPanel { Dock = DockStyle.Bottom, FlowDirection = FlowDirection.RightToLeft, AutoSize = true };
            Button ok = new Button { Text = "OK", DialogResult = DialogResult.OK };
            Button cancel = new Button { Text = "Cancel", DialogResult = DialogResult.Cancel };
            buttons.Controls.AddRange(new Control[] { cancel, ok, _remove });
            Controls.Add(layout);
            Controls.Add(buttons);
            AcceptButton = ok;
            CancelButton = cancel;
        }

        public DepthSectionSelector(Format format, DepthGridControl.FormatSection formatSection)
            : this(format)
        {
            // Selecting the table first fires FillFields, which fills _top, _bottom and _fields so
            // the assignments below can find their items. A table not in the list leaves them
            // empty.
            _table.SelectedItem = formatSection.SectionName;
            // This overwrites the table name FillFields put into an empty title.
            _title.Text = formatSection.SectionDisplayName;
            // Clamped because NumericUpDown throws on an out-of-range Value: a stored 150 becomes
            // 100 and 0 becomes 1.
            _width.Value = Math.Max(_width.Minimum, Math.Min(_width.Maximum, formatSection.WidthPercent));
            _top.SelectedItem = formatSection.TopDepthField;
            _bottom.SelectedItem = formatSection.BottomDepthField;
            _color.BackColor = Color.FromArgb(formatSection.BackColor);
            // A field is ticked only when FieldsDisplay lists it; a null list leaves all unticked.
            for (int i = 0; i < _fields.Items.Count; i++)
            {
                _fields.SetItemChecked(i, formatSection.FieldsDisplay != null && formatSection.FieldsDisplay.Contains(_fields.Items[i].ToString()));
            }
            _table.Enabled = false;
            _remove.Enabled = true;
        }

        private static void AddRow(TableLayoutPanel layout, string caption, Control control)
        {
            layout.Controls.Add(new Label { Text = caption, AutoSize = true });
            layout.Controls.Add(control);
        }

        private void FillFields()
        {
            // Runs only from the selection handler, whose items are EDD table names, so the lookup
            // finds the table.
            object[] columns = _format.Edd.Tables[_table.Text].Columns.Cast<DataColumn>().Select(c => (object)c.ColumnName).ToArray();
            foreach (ComboBox box in new[] { _top, _bottom })
            {
                box.Items.Clear();
                box.Items.AddRange(columns);
            }
            _fields.Items.Clear();
            _fields.Items.AddRange(columns);
            // A title the user typed survives a table change; only an empty one takes the table
            // name.
            if (string.IsNullOrEmpty(_title.Text))
            {
                _title.Text = _table.Text;
            }
        }

        public DepthGridControl.FormatSection FormatSection
        {
            get
            {
                // Depth fields are empty strings when nothing is selected; FieldsDisplay keeps the
                // list's order.
                return new DepthGridControl.FormatSection
                {
                    SectionName = _table.Text,
                    SectionDisplayName = _title.Text,
                    WidthPercent = (int)_width.Value,
                    TopDepthField = _top.Text,
                    BottomDepthField = _bottom.Text,
                    BackColor = _color.BackColor.ToArgb(),
                    FieldsDisplay = _fields.CheckedItems.Cast<object>().Select(f => f.ToString()).ToList()
                };
            }
        }
    }
}
