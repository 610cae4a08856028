/*
 * Shows one record of an EDD table as rows of ProxyControls, one per display column, inside an
 * expandable group box. ApplySection turns a stored section string into table name, title and
 * columns; RefreshControl then builds or reuses the controls, lays them out in rows and shows the
 * current record. UpdateForLocation and UpdateForRecord choose the row shown. The location kept by
 * UpdateForLocation supplies the sys_loc_code for records made by CreateNewRecord, or made when a
 * value is typed with no record shown. EdgeFormat must be set before the section is applied, as
 * SetupDataSectionControl does, because most steps return early or fall back without it.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;
using EDGE.CustomForms.Helpers;
using EDGE.CustomForms.Model;
using EDGE.CustomForms.Models;
using Infragistics.Win.Misc;
using SyreRa.EDGE;

namespace EDGE.CustomForms.Controls
{
    /// <summary>
    /// A titled section of ProxyControls, one per column of a stored column list, showing one record of an EDD table.
    /// Typing into the section when no record is shown raises NoRowEventHandler, or, without one, creates the record.
    /// </summary>
    public class DataSectionControl : UltraExpandableGroupBox
    {
        /// <summary>
        /// Both tables need this column for UpdateForLocation to match records and for NewRecord to
        /// copy the location's code.
        /// </summary>
        private const string COLUMN_SYS_LOC_CODE = "sys_loc_code";
        /// <summary>
        /// A display column such as "sample_date(Date)" binds field "sample_date" with a Date
        /// control; TIME_SUFFIX gives a Time control the same way.
        /// </summary>
        private const string DATE_SUFFIX = "(Date)";
        private const string TIME_SUFFIX = "(Time)";
        /// <summary>
        /// The narrowest a control may be in the base layout; ProxyControlSize fits as many per row
        /// as this allows.
        /// </summary>
        private const int MIN_PROXY_WIDTH = 300;

        /// <summary>
        /// Controls in display order; LayoutProxyControls positions each by its index.
        /// </summary>
        private readonly List<ProxyControl> _proxyControls = new List<ProxyControl>();
        private List<string> _readOnlyColumns = new List<string>();
        /// <summary>
        /// May be null or later deleted, which DataPresent checks before the row is displayed.
        /// </summary>
        private DataRow _currentRecord;
        /// <summary>
        /// When isSysLocCodeRequired is set, NewRecord makes no record until a location has been
        /// given.
        /// </summary>
        private DataRow _locationRow;
        private bool _createRecordWhenNoRow = true;

        public Format EdgeFormat { get; set; }

        public string SectionName { get; set; }

        public string SectionTitle
        {
            get { return Text; }
            set { Text = value; }
        }

        /// <summary>
        /// The height of one row of controls in the base layout; each control is drawn 4 pixels
        /// smaller.
        /// </summary>
        public int VerticleControlSpacing { get; set; } = 28;

        private SectionColumnList _displayColumns;

        /// <summary>
        /// The columns shown; with none set, all the columns of the table.
        /// </summary>
        public SectionColumnList DisplayColumns
        {
            get
            {
                // The stored list is returned as is, even null, when it has columns or when the
                // table can't be found; only otherwise is a new list of every table column built,
                // with captions from the config, on each get.
                if ((_displayColumns != null && _displayColumns.Count > 0) || EdgeFormat == null || string.IsNullOrEmpty(SectionName) || !EdgeFormat.Edd.Tables.Contains(SectionName))
                {
                    return _displayColumns;
                }
                SectionColumnList all = new SectionColumnList();
                all.AddRange(EdgeFormat.Edd.Tables[SectionName].Columns.Cast<DataColumn>().Select(c => new SectionColumn { ColumnName = c.ColumnName, DisplayName = EdgeFormat.Config.GetColumnCaption(SectionName, c.ColumnName) }));
                return all;
            }
            set { _displayColumns = value; }
        }

        public List<string> ReadOnlyColumns
        {
            get { return _readOnlyColumns; }
            set
            {
                // Null becomes an empty list so later Contains calls work; controls already built
                // take the new read-only state at once.
                _readOnlyColumns = value ?? new List<string>();
                foreach (ProxyControl pc in _proxyControls)
                {
                    pc.ReadOnly = _readOnlyColumns.Contains(pc.ProxySectionField);
                }
            }
        }

        /// <summary>
        /// False when the section's records need no location.
        /// </summary>
        public bool isSysLocCodeRequired { get; set; } = true;

        public IControlRowBinder.NoRowPresentForDataEntryEventHandler NoRowEventHandler { get; set; }

        public bool DataPresent
        {
            // A deleted or detached row counts as no data, so UpdateForRecord resets the controls
            // instead of displaying it.
            get { return _currentRecord != null && _currentRecord.RowState != DataRowState.Deleted && _currentRecord.RowState != DataRowState.Detached; }
        }

        /// <summary>
        /// When a subclass returns the section itself, LayoutProxyControls offsets the controls by
        /// DisplayRectangle.Left.
        /// </summary>
        protected virtual Control ProxyContainer
        {
            get { return Panel; }
        }

        public static void SetupDataSectionControl(DataSectionControl control, Format format, string eddTable, string sectionString)
        {
            control.EdgeFormat = format;
            control.ApplySection(sectionString, eddTable);
            control.SetupControl(true);
        }

        public static void RefreshDataSectionControl(DataSectionControl control, string sectionString)
        {
            // The section's current table is the fallback when the new string doesn't parse.
            control.ApplySection(sectionString, control.SectionName);
            control.RefreshControl();
        }

        public static DataSectionControl CreateDataSectionControl(FlowLayoutPanel parent, int width, Format format, string sectionName, string sectionString)
        {
            DataSectionControl control = new DataSectionControl { Width = width, Name = sectionName };
            parent.Controls.Add(control);
            SetupDataSectionControl(control, format, sectionName, sectionString);
            return control;
        }

        /// <summary>
        /// Takes the layout of a stored section string; one that does not parse, or names a table the EDD lacks, gives
        /// all the columns of the default table.
        /// </summary>
        private void ApplySection(string sectionString, string defaultTable)
        {
            DataSection section;
            // A null EdgeFormat also gives the fallback; its title keeps a title already set, or
            // else uses the table name.
            if (!DataSection.Parse(sectionString, out section) || EdgeFormat == null || !EdgeFormat.Edd.Tables.Contains(section.SectionName))
            {
                section = new DataSection { SectionName = defaultTable, DisplayName = string.IsNullOrEmpty(SectionTitle) ? defaultTable : SectionTitle };
            }
            SectionName = section.SectionName;
            SectionTitle = section.DisplayName;
            DisplayColumns = section.Columns;
        }

        /// <summary>
        /// Builds the section's controls. With createRecordWhenNoRow a value typed with no record and no
        /// NoRowEventHandler creates the record.
        /// </summary>
        public void SetupControl(bool createRecordWhenNoRow)
        {
            _createRecordWhenNoRow = createRecordWhenNoRow;
            RefreshControl();
        }

        /// <summary>
        /// Lays out the controls of DisplayColumns again and shows the current record. The control of a column that
        /// stays is kept, with the section's font and the column's caption, so handlers attached to it live on.
        /// </summary>
        public void RefreshControl()
        {
            // The old controls are copied so CreateProxyControl can claim them for reuse; the ones
            // left unclaimed are disposed afterwards.
            List<ProxyControl> previous = _proxyControls.ToList();
            _proxyControls.Clear();
            // With no table, every old control is disposed and the section stays empty.
            if (EdgeFormat == null || string.IsNullOrEmpty(SectionName) || !EdgeFormat.Edd.Tables.Contains(SectionName))
            {
                DisposeProxyControls(previous);
                return;
            }
            DataTable table = EdgeFormat.Edd.Tables[SectionName];
            IEnumerable<SectionColumn> columns = DisplayColumns;
            // Layout is suspended while controls are added, and resumed only after they have been
            // positioned.
            ProxyContainer.SuspendLayout();
            foreach (SectionColumn column in columns)
            {
                ProxyControl pc = CreateProxyControl(table, column, previous);
                if (pc != null)
                {
                    _proxyControls.Add(pc);
                    if (pc.Parent != ProxyContainer)
                    {
                        ProxyContainer.Controls.Add(pc);
                    }
                }
            }
            // Only unmatched old controls remain in this list by now.
            DisposeProxyControls(previous);
            LayoutProxyControls();
            ProxyContainer.ResumeLayout();
            // The current record is shown again so new controls take its values, or are reset when
            // there is none.
            UpdateForRecord(_currentRecord);
        }

        /// <summary>
        /// Null means the field, once its suffix is removed, is not in the table, for example
        /// "depth(Date)" with no "depth" column; the column is then skipped.
        /// </summary>
        private ProxyControl CreateProxyControl(DataTable table, SectionColumn column, List<ProxyControl> previous)
        {
            string field = column.ColumnName;
            ProxyControl.ControlType type = ProxyControl.ControlType.TextBoxDropDown;
            if (field.EndsWith(DATE_SUFFIX))
            {
                field = field.Substring(0, field.Length - DATE_SUFFIX.Length);
                type = ProxyControl.ControlType.Date;
            }
            else if (field.EndsWith(TIME_SUFFIX))
            {
                field = field.Substring(0, field.Length - TIME_SUFFIX.Length);
                type = ProxyControl.ControlType.Time;
            }
            if (!table.Columns.Contains(field))
            {
                return null;
            }
            // An unsuffixed column of DateTime type gets a DateTime control; suffixed columns keep
            // Date or Time.
            if (type == ProxyControl.ControlType.TextBoxDropDown && table.Columns[field].DataType == typeof(DateTime))
            {
                type = ProxyControl.ControlType.DateTime;
            }
            // Reuse needs the same section, field and type, so "x(Date)" and "x(Time)" are
            // separate controls. A claimed control is removed from previous so it isn't disposed,
            // and a second display column with the same field and type gets a new control.
            ProxyControl pc = previous.FirstOrDefault(p => p.ProxySectionName == SectionName && p.ProxySectionField == field && p.ProxyControlType == type);
            if (pc != null)
            {
                previous.Remove(pc);
                pc.Font = Font;
                pc.ProxyLabelOverride = column.DisplayName;
                pc.ReadOnly = _readOnlyColumns.Contains(field);
                return pc;
            }
            pc = new ProxyControl();
            pc.Font = Font;
            pc.ProxySectionName = SectionName;
            pc.ProxySectionField = field;
            pc.ProxyControlType = type;
            pc.ProxyLabelOverride = column.DisplayName;
            pc.EdgeFormat = EdgeFormat;
            pc.ReadOnly = _readOnlyColumns.Contains(field);
            // This lets the binder accept a typed value with no row and raise NoRowPresent.
            if (pc.ProxyControlRowBinder != null)
            {
                pc.ProxyControlRowBinder.AllowNoRowDataEntry = true;
            }
            // DisposeProxyControls unsubscribes this handler.
            pc.NoRowPresent += ProxyControlNoRowPresent;
            return pc;
        }

        private void ClearProxyControls()
        {
            DisposeProxyControls(_proxyControls);
            _proxyControls.Clear();
        }

        private void DisposeProxyControls(IEnumerable<ProxyControl> controls)
        {
            foreach (ProxyControl pc in controls)
            {
                pc.NoRowPresent -= ProxyControlNoRowPresent;
                // The control is removed from its parent before it is disposed.
                pc.Parent?.Controls.Remove(pc);
                pc.Dispose();
            }
        }

        /// <summary>
        /// The size of one ProxyControl for a container width.
        /// </summary>
        protected virtual Size ProxyControlSize(int containerWidth)
        {
            // For example, width 950 gives 950/300 = 3 per row, each 316 wide; width 250 gives 1
            // per row, 250 wide.
            int perRow = Math.Max(1, containerWidth / MIN_PROXY_WIDTH);
            return new Size(containerWidth / perRow, VerticleControlSpacing);
        }

        /// <summary>
        /// The top of the first row of controls in the container.
        /// </summary>
        protected virtual int ProxyControlTop
        {
            get { return 3; }
        }

        /// <summary>
        /// Places the controls in rows across the container and fits the section's height to them.
        /// </summary>
        protected void LayoutProxyControls()
        {
            int width = DisplayRectangle.Width;
            Size size = ProxyControlSize(width);
            // The outer Max guards the division when the width is zero.
            int perRow = Math.Max(1, width / Math.Max(1, size.Width));
            for (int i = 0; i < _proxyControls.Count; i++)
            {
                // Control i goes in column i % perRow and row i / perRow. With 3 per row at 316 by
                // 28, i = 4 sits at x 316 and y 3 + 28.
                _proxyControls[i].Bounds = new Rectangle(DisplayRectangle.Left * (ProxyContainer == this ? 1 : 0) + (i % perRow) * size.Width, ProxyControlTop + (i / perRow) * size.Height, size.Width - 4, size.Height - 4);
            }
            // This is ceiling division: 7 controls at 3 per row take 3 rows.
            int rows = (_proxyControls.Count + perRow - 1) / perRow;
            // Height minus DisplayRectangle.Height adds the title and border to the height of the
            // rows.
            FitHeight(ProxyControlTop + rows * size.Height + (Height - DisplayRectangle.Height));
        }

        protected virtual void FitHeight(int height)
        {
            // Only the expanded size changes, so a collapsed box keeps its own height.
            ExpandedSize = new Size(Width, height);
        }

        protected override void OnSizeChanged(EventArgs e)
        {
            base.OnSizeChanged(e);
            // Layout runs again only when the width has changed and controls exist. A height
            // change made by FitHeight therefore doesn't start another layout.
            if (_proxyControls.Count > 0 && _laidOutWidth != Width)
            {
                _laidOutWidth = Width;
                LayoutProxyControls();
            }
        }

        private int _laidOutWidth;

        public IEnumerable<ProxyControl> GetControls()
        {
            // Callers get a copy and can't change the section's list.
            return _proxyControls.ToList();
        }

        /// <summary>
        /// Shows the record (null clears the section).
        /// </summary>
        public void UpdateForRecord(DataRow row)
        {
            // The row is stored even when null or deleted, so RefreshControl shows it again.
            _currentRecord = row;
            foreach (ProxyControl pc in _proxyControls)
            {
                if (DataPresent)
                {
                    pc.DisplayRow(row);
                }
                else
                {
                    pc.Reset();
                }
            }
        }

        /// <summary>
        /// Shows the location's last record of the section's table (or the location itself for the location table).
        /// </summary>
        public void UpdateForLocation(DataRow location)
        {
            _locationRow = location;
            DataRow record = null;
            if (location != null && EdgeFormat != null && EdgeFormat.Edd.Tables.Contains(SectionName))
            {
                DataTable table = EdgeFormat.Edd.Tables[SectionName];
                // When the section's table is the location's own table, the location row itself is
                // shown.
                if (table == location.Table)
                {
                    record = location;
                }
                else if (table.Columns.Contains(COLUMN_SYS_LOC_CODE) && location.Table.Columns.Contains(COLUMN_SYS_LOC_CODE))
                {
                    string code = location[COLUMN_SYS_LOC_CODE].ToString();
                    // This takes the last undeleted row with the same code, in table order. Codes
                    // compare as strings, so a DBNull code matches an empty one.
                    record = table.Rows.Cast<DataRow>().LastOrDefault(r => r.RowState != DataRowState.Deleted && r[COLUMN_SYS_LOC_CODE].ToString() == code);
                }
            }
            // With no match the record is null and the section is cleared.
            UpdateForRecord(record);
        }

        /// <summary>
        /// Adds a new record to the section's table (with the location's code when the section needs one) and shows
        /// it when asked.
        /// </summary>
        public void CreateNewRecord(bool display)
        {
            // When NewRecord refuses, nothing is added or shown.
            DataRow row = NewRecord();
            if (row != null)
            {
                row.Table.Rows.Add(row);
                if (display)
                {
                    UpdateForRecord(row);
                }
            }
        }

        private DataRow NewRecord()
        {
            // A record needs the section's table and, unless isSysLocCodeRequired is false, a
            // location.
            if (EdgeFormat == null || !EdgeFormat.Edd.Tables.Contains(SectionName) || (isSysLocCodeRequired && _locationRow == null))
            {
                return null;
            }
            DataRow row = EDDHelper.CreateEDDRow(EdgeFormat, SectionName);
            if (_locationRow != null && row.Table.Columns.Contains(COLUMN_SYS_LOC_CODE) && _locationRow.Table.Columns.Contains(COLUMN_SYS_LOC_CODE))
            {
                row[COLUMN_SYS_LOC_CODE] = _locationRow[COLUMN_SYS_LOC_CODE];
            }
            return row;
        }

        public void ClearControl()
        {
            _currentRecord = null;
            ClearProxyControls();
        }

        /// <summary>
        /// A set NoRowEventHandler takes precedence; without one, a record is created only when
        /// SetupControl allowed it.
        /// </summary>
        private void ProxyControlNoRowPresent(ref IControlRowBinder sender, string value)
        {
            if (NoRowEventHandler != null)
            {
                NoRowEventHandler(ref sender, value);
            }
            else if (_createRecordWhenNoRow)
            {
                DataRow row = NewRecord();
                if (row != null)
                {
                    // The binder writes the typed value into the new row before it is added to the
                    // table, and the section then shows that row.
                    sender.PopulateRow(ref row);
                    row.Table.Rows.Add(row);
                    UpdateForRecord(row);
                }
            }
        }
    }
}
