using System;
using System.Collections.Generic;
using System.Data;
using System.Linq;
using System.Windows.Forms;
using EDGE.CustomForms.Model;
using EDGE.CustomForms.Models;
using Infragistics.Win.Misc;
using Infragistics.Win.UltraWinGrid;
using SyreRa.EDGE;
using SyreRa.EDGE.Forms;

namespace EDGE.CustomForms.Controls
{
    /// <summary>
    /// A titled section showing the rows given to it (the child rows of a record), or with SPMTableDetails all the rows
    /// of its table, in a grid, with the columns of a stored column list.
    /// </summary>
    public class DataSectionTableControl : UltraExpandableGroupBox
    {
        private DataView _view;

        public DataSectionTableControl()
        {
            Grid = new UltraGrid { Dock = DockStyle.Fill };
            Panel.Controls.Add(Grid);
        }

        public UltraGrid Grid { get; }

        public Format EdgeFormat { get; set; }

        public string SectionName { get; set; }

        public string SectionTitle
        {
            get { return Text; }
            set { Text = value; }
        }

        /// <summary>
        /// The columns shown; none means all the columns of the table.
        /// </summary>
        public SectionColumnList DisplayColumns { get; set; }

        public SPMTableDetails SPMTableDetails { get; set; }

        /// <summary>
        /// True to fit the section's height to its rows on RefreshHeight.
        /// </summary>
        public bool AutoSizeHeight { get; set; }

        public AutoFitStyle ColumnAutoFit
        {
            get { return Grid.DisplayLayout.AutoFitStyle; }
            set { Grid.DisplayLayout.AutoFitStyle = value; }
        }

        public bool ShowAlert { get; set; }

        public static void SetupDataSectionTableControl(DataSectionTableControl control, Format format, string eddTable, string sectionString)
        {
            control.EdgeFormat = format;
            control.ApplySection(sectionString, eddTable);
            control.SetupControl();
        }

        public static void RefreshDataSectionControl(DataSectionTableControl control, string sectionString)
        {
            control.ApplySection(sectionString, control.SectionName);
            control.SetupControl();
        }

        private void ApplySection(string sectionString, string defaultTable)
        {
            DataSection section;
            if (!DataSection.Parse(sectionString, out section) || EdgeFormat == null || !EdgeFormat.Edd.Tables.Contains(section.SectionName))
            {
                section = new DataSection { SectionName = defaultTable, DisplayName = string.IsNullOrEmpty(SectionTitle) ? defaultTable : SectionTitle };
            }
            SectionName = section.SectionName;
            SectionTitle = section.DisplayName;
            DisplayColumns = section.Columns;
        }

        /// <summary>
        /// Binds the grid to the section's table (showing the rows last given) with the display columns.
        /// </summary>
        public void SetupControl()
        {
            if (EdgeFormat == null || string.IsNullOrEmpty(SectionName) || !EdgeFormat.Edd.Tables.Contains(SectionName))
            {
                return;
            }
            string filter = _view != null && _view.Table == EdgeFormat.Edd.Tables[SectionName] ? _view.RowFilter : NoRecordFilter();
            _view = new DataView(EdgeFormat.Edd.Tables[SectionName], filter, string.Empty, DataViewRowState.CurrentRows);
            Grid.DataSource = _view;
            ApplyColumns();
            RefreshHeight();
        }

        private void ApplyColumns()
        {
            if (Grid.DisplayLayout.Bands.Count == 0)
            {
                return;
            }
            foreach (UltraGridColumn column in Grid.DisplayLayout.Bands[0].Columns)
            {
                SectionColumn sectionColumn = DisplayColumns?.FirstOrDefault(c => c.ColumnName == column.Key);
                column.Hidden = DisplayColumns != null && DisplayColumns.Count > 0 && sectionColumn == null;
                column.Header.Caption = sectionColumn != null ? sectionColumn.DisplayName : EdgeFormat.Config.GetColumnCaption(SectionName, column.Key);
            }
        }

        /// <summary>
        /// Shows the given rows: the rows of the table whose parent key column holds one of their values.
        /// </summary>
        public void UpdateForRecords(List<DataRow> rows, string parentKeyColumn)
        {
            if (_view == null)
            {
                return;
            }
            List<string> keys = rows == null ? new List<string>() : rows.Where(r => r != null && r.Table.Columns.Contains(parentKeyColumn)).Select(r => r[parentKeyColumn].ToString()).Distinct().ToList();
            _view.RowFilter = keys.Count == 0
                ? "1 = 0"
                : string.Format("[{0}] IN ({1})", parentKeyColumn, string.Join(",", keys.Select(k => "'" + k.Replace("'", "''") + "'")));
            Grid.DataSource = _view;
            ApplyColumns();
        }

        public void UpdateForRecord(DataRow row, string parentKeyColumn)
        {
            UpdateForRecords(row == null ? new List<DataRow>() : new List<DataRow> { row }, parentKeyColumn);
        }

        public void BeforeEddOpen(EventArgsEdd e)
        {
            Grid.DataSource = null;
        }

        public void AfterEddOpen(EventArgsEdd e)
        {
            if (_view != null)
            {
                _view.RowFilter = NoRecordFilter();
            }
            SetupControl();
        }

        /// <summary>
        /// The rows shown before any record is given: none, or with SPMTableDetails (a table edited as a whole) all the
        /// data rows of the table.
        /// </summary>
        private string NoRecordFilter()
        {
            if (SPMTableDetails == null)
            {
                return "1 = 0";
            }
            DataTable table = EdgeFormat.Edd.Tables[SectionName];
            return string.Format("ISNULL([{0}], '') NOT LIKE '{1}*'", table.Columns[0].ColumnName, EdgeFormat.Edd.CommentIndicator[0].Replace("'", "''"));
        }

        public void Handler_AfterTabSelected(object sender, ITabForm tabForm, bool selected)
        {
            RefreshHeight();
        }

        /// <summary>
        /// Fits the section's height to the grid's rows when AutoSizeHeight is set.
        /// </summary>
        public void RefreshHeight()
        {
            if (AutoSizeHeight && Expanded)
            {
                int height = SyreRa.EDGE.Extra.Helpers.GridSizer.GetGridSize(Grid);
                ExpandedSize = new System.Drawing.Size(Width, height + SystemInformation.HorizontalScrollBarHeight + (Height - DisplayRectangle.Height) + 4);
            }
        }

        public int RowCount()
        {
            return _view == null ? 0 : _view.Count;
        }

        private List<DataRow> ShownRows()
        {
            return _view == null ? new List<DataRow>() : _view.Cast<DataRowView>().Select(v => v.Row).ToList();
        }

        /// <summary>
        /// The selected rows; with none selected and allIfSingle, all the rows shown.
        /// </summary>
        public List<DataRow> ReturnSelected(bool allIfSingle)
        {
            List<DataRow> selected = Grid.Rows.Cast<UltraGridRow>().Where(r => r.Selected && r.ListObject is DataRowView).Select(r => ((DataRowView)r.ListObject).Row).ToList();
            if (selected.Count == 0 && allIfSingle)
            {
                selected = ShownRows();
            }
            return selected;
        }

        public void DeleteAll()
        {
            foreach (DataRow row in ShownRows())
            {
                row.Delete();
            }
        }

        /// <summary>
        /// Deletes the selected rows; false when none is selected.
        /// </summary>
        public bool DeleteSelected()
        {
            List<DataRow> selected = ReturnSelected(false);
            foreach (DataRow row in selected)
            {
                row.Delete();
            }
            return selected.Count > 0;
        }
    }
}
