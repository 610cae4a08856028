/*
 * Shows and edits one location's slug test inside an opened EDD: a header row of test details, and
 * a grid of minutes and depth-to-water readings. Opening a format stores it in _edgeFormat and
 * binds the sections and proxies to it. After that, tab and location selection call
 * UpdateForLocation. That call picks the location's earliest Slug_Test row by minutes as _slugRow
 * and redraws the proxies, both data sections and the filtered grid from _locationRow and
 * _slugRow. Saving copies _slugRow's non-reading columns into every Slug_Test row of that
 * location, using column indexes cached in a static list shared by all instances. Most methods
 * dereference _edgeFormat, so the format-opened handler must run before them.
 */
#region

using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Drawing;
using System.Drawing.Printing;
using System.Linq;
using System.Windows.Forms;
using SyreRa.Common;
using SyreRa.EDGE;
using SyreRa.EDGE.Extra.Controls;
using SyreRa.EDGE.Extra.Helpers;
using SyreRa.EDGE.Forms;
using SyreRa.EDP;
using EDGE.CustomForms.Controls;
using EDGE.CustomForms.Models;
using Infragistics.Win;
using Infragistics.Win.Printing;
using Infragistics.Win.UltraWinGrid;
using Infragistics.Win.UltraWinToolbars;

#endregion

namespace EDGE.CustomForms.Forms
{
    /// <summary>
    /// Serves as a tab of the main window through ITabForm; the host drives it through the Handler_
    /// methods and the print and counter members below.
    /// </summary>
    public class SlugTestForm : Form, ITabForm, IFormSnapshot
    {
        #region 

        /// <summary>
        ///     Table with slug test details
        /// </summary>
        private const string TABLE_SLUG = "Slug_Test";

        /// <summary>
        ///     Name of location table
        /// </summary>
        private const string TABLE_LOCATION = "location_v1";

        /// <summary>
        ///     Name of facility table
        /// </summary>
        private const string TABLE_FACILITY = "Facility_ReadOnly";

        /// <summary>
        ///     Name of history table
        /// </summary>
        private const string TABLE_HISTORICAL = "EDGE_Historical";

        /// <summary>
        ///     The col SYSLOC code
        /// </summary>
        private const string COLUMN_SYS_LOC_CODE = "sys_loc_code";

        /// <summary>
        ///     The col start date
        /// </summary>
        private const string COLUMN_START_DATE = "start_date";

        /// <summary>
        ///     The col test id
        /// </summary>
        private const string COLUMN_TEST_ID = "test_id";

        /// <summary>
        ///     The col task code
        /// </summary>
        private const string COLUMN_TASK_CODE = "task_code";

        /// <summary>
        ///     The col minutes
        /// </summary>
        private const string COLUMN_MINUTES = "minutes";

        /// <summary>
        ///     The col depth to water
        /// </summary>
        private const string COLUMN_DEPTH_TO_WATER = "depth_to_water";

        /// <summary>
        ///     data from location_v1 table
        /// </summary>
        private DataRow _locationRow;

        /// <summary>
        ///     data from slug_test table
        /// </summary>
        private DataRow _slugRow;

        /// <summary>
        ///     A definition of an .edgeformat object containing; EDD, Configuration and ShapeFile (if applicapble)
        /// </summary>
        private Format _edgeFormat;

        /// <summary>
        ///     Indicates whether this tab is selected
        /// </summary>
        private bool tabSelected;

        #endregion

        #region controls

        /// <summary>
        /// Owns the toolbar manager and print preview dialog created with it, and is disposed in
        /// Dispose.
        /// </summary>
        private IContainer components;
        private UltraToolbarsManager ultraToolbarsManager1;
        private Panel SlugTest_Fill_Panel;
        private UltraToolbarsDockArea _SurfaceWaterMonitoring_Toolbars_Dock_Area_Left;
        private UltraToolbarsDockArea _SurfaceWaterMonitoring_Toolbars_Dock_Area_Right;
        private UltraToolbarsDockArea _SurfaceWaterMonitoring_Toolbars_Dock_Area_Bottom;
        private UltraToolbarsDockArea _SurfaceWaterMonitoring_Toolbars_Dock_Area_Top;
        private FlowLayoutPanel flowLayoutPanel1;
        private Panel panel2;
        private Infragistics.Win.Misc.UltraButton ultraButton1;
        internal Label _titleLabel;
        private FlowLayoutPanel flowLayoutPanel2;
        private Infragistics.Win.Misc.UltraExpandableGroupBox _locationUltraExpandableGroupBox;
        private Infragistics.Win.Misc.UltraExpandableGroupBoxPanel ultraExpandableGroupBoxPanel5;
        private ProxyControl _facilityProxyControl;
        private ProxyControl _taskProxyControl;
        /// <summary>
        /// Bound to the whole Slug_Test table and narrowed to one location by a column filter in
        /// UpdateResultTable, so other locations' rows stay in the table but are hidden.
        /// </summary>
        internal UltraGrid _resultUltraGrid;
        private UltraPrintPreviewDialog _ultraPrintPreviewDialog;
        /// <summary>
        /// Renders flowLayoutPanel1, which holds the title, both data sections and the result grid,
        /// for both preview and per-location print streams.
        /// </summary>
        private EDGEPrintDocument _edgePrintDocument;
        private DataSectionControl _locationDataSection;
        private DataSectionControl _slugTestDataSection;
        internal PictureBox _logoPictureBox;
        private ProxyControl _wellDiameterProxyControl;
        private ProxyControl _sysloccodeProxyControl;
        private Infragistics.Win.Misc.UltraExpandableGroupBox ultraExpandableGroupBox1;
        private Infragistics.Win.Misc.UltraExpandableGroupBoxPanel ultraExpandableGroupBoxPanel1;

        #endregion

        /// <summary>
        /// Only builds the controls; the data sections and proxies have no format until
        /// Handler_AfterFormatOpened calls SetupForm.
        /// </summary>
        public SlugTestForm()
        {
            InitializeComponent();
        }

        #region managers

        /// <summary>
        /// </summary>
        /// <example>This section is called after the edd is closed.</example>
        /// <param name="sender">The object where the event handler is attached.</param>
        /// <param name="e">EventAgs e (Edd e) - the Edd property gets the EDD object.</param>
        public void Handler_AfterEddClosed(object sender, EventArgsEdd e)
        {
        }

        /// <summary>
        ///     This section is called after the edd is opened.
        /// </summary>
        /// <param name="sender">The object where the event handler is attached.</param>
        /// <param name="e">EventAgs e (Edd e) - the Edd property gets the EDD object.</param>
        public void Handler_AfterEddOpen(object sender, EventArgsEdd e)
        {
            // Handler_AfterLocationSelected and Handler_AfterTabSelected only refresh the form
            // while Enabled is true.
            Enabled = true;
        }

        /// <summary>
        ///     This section is called after the format is opened, providing the opened format object.
        /// </summary>
        /// <param name="sender">The object where the event handler is attached.</param>
        /// <param name="e">EventAgs e - the Format property gets a reference to the opened format.</param>
        public void Handler_AfterFormatOpened(object sender, EventArgsFormat e)
        {
            // Stored first because SetupForm and every later lookup read the EDD tables through
            // this field.
            _edgeFormat = e.Format;
            // The cached column indexes belong to the previous format's Slug_Test table and could
            // point at different columns in the new one, so they are recomputed on first save.
            _columnsToCopy.Clear();
            SetupForm(e.Format);
            if (e.Format.Config != null)
            {
                // Without a configuration the designer caption "Slug Test" stays on the title
                // label.
                _titleLabel.Text = e.Format.Config.GetFormTitleCaption(Name);
            }
        }
        #endregion

        #region unexposed event handlers

        #region not updated handlers

        /// <summary>
        ///     A handler for the AfterLocationFilterChanged event.
        /// </summary>
        /// <remarks>This event is fired after the location filter is updated.</remarks>
        /// <example>This section is called after the location filter is updated..</example>
        /// <param name="sender">The object where the event handler is attached.</param>
        /// <param name="e">EventArgs e (Current Filter e) - The LocationFilter property gets the current filter.</param>
        public void Handler_AfterLocationFilterChanged(object sender, EventArgsLocationFilter e)
        {
        }

        public void Handler_AfterTaskFilterChanged(object sender, EventArgsTaskFilter e)
        {
        }
        #endregion

        #region location selected

        /// <summary>
        ///     A handler for the AfterLocationSelected event.
        /// </summary>
        /// <example>This section is called after the location is selected..</example>
        /// <param name="sender">The object where the event handler is attached.</param>
        /// <param name="locationChooser">
        ///     IapplicationLocationChooser - the GetSelectedLocations method returns the currently
        ///     selected rows in the table chooser.
        /// </param>
        public void Handler_AfterLocationSelected(object sender, IApplicationComponentLocationChooser locationChooser)
        {
            // Selections made while another tab is shown are ignored here;
            // Handler_AfterTabSelected reads the chooser again when this tab is activated, so the
            // form catches up then.
            if (tabSelected && Enabled)
            {
                UpdateForLocations(locationChooser.GetSelectedLocations());
            }
        }
        #endregion

        #region tab selected
        /// <summary>
        ///     A handler for the AfterTabSelected event.
        /// </summary>
        /// <example>
        ///     This section is called by all tabs after a tab is selected.
        ///     A handler should call the selectedTab.Equals method to determine if it is the focused tab.
        /// </example>
        /// <param name="sender">The object where the event handler is attached.</param>
        /// <param name="selectedTab">ITabForm - a reference to the selected tab</param>
        public void Handler_AfterTabSelected(object sender, ITabForm selectedTab)
        {
            // Every tab receives this event, and Equals tells this form whether it is the one now
            // shown.
            if (selectedTab.Equals(this))
            {
                tabSelected = true;
                // A null selection list leaves the form showing whatever it showed before.
                if (Main.GetInstance().GetLocationChooser().GetSelectedLocations() != null && Enabled)
                {
                    UpdateForLocations(Main.GetInstance().GetLocationChooser().GetSelectedLocations());
                }
            }
            else if (tabSelected)
            {
                // Clearing the flag stops location changes from redrawing this hidden tab.
                tabSelected = false;
            }
        }
        #endregion

        #region menu save
        /// <summary>
        ///     A handler for the BeforeEddOpen event.
        /// </summary>
        /// <example>This section is called before an .edd is opened.</example>
        /// <param name="sender">The object where the event handler is attached.</param>
        /// <param name="e">EventAgs e (Edd e) - the Edd property gets the EDD object.</param>
        public void Handler_BeforeEddOpen(object sender, EventArgsEdd e)
        {
            // Dropping the location before another EDD loads avoids keeping rows of the old EDD;
            // with null the lookup is skipped, proxies reset, sections clear and the grid is
            // disabled.
            _locationRow = null;
            UpdateForLocation(_locationRow);
        }

        /// <summary>
        ///     A handler for the BeforeEddSave event.
        /// </summary>
        /// <example>
        ///     This section is called before the edd is saved; the form data is saved here.
        /// </example>
        /// <param name="sender">The object where the event handler is attached.</param>
        /// <param name="e">EventAgs e (Edd e) - the Edd property gets the EDD object.</param>
        public void Handler_BeforeEddSave(object sender, EventArgsEdd e)
        {
            // Pushes pending grid edits into the table and spreads the header values before the
            // host writes the EDD.
            SaveFormData();
        }
        #endregion
        #endregion
        #region ITabForm implementation
        /// <summary>
        ///     This method is used when printing is performed, as all tabs are polled to make the print.
        /// </summary>
        public void Print()
        {
            // The designer leaves this false; once Print runs it stays true for later stream
            // generation too.
            _edgePrintDocument.PageBreakOnControl = true;
            _ultraPrintPreviewDialog.ShowDialog();
        }

        /// <summary>
        ///     A reference to the Tab object.
        /// </summary>
        public Form Form
        {
            get { return this; }
        }

        /// <summary>
        ///     Allows you to override the default ToolTip for tabs.
        ///     If it returns null, the default will be used.
        /// </summary>
        /// <returns>A reference to the tooltip which is to be used.</returns>
        public System.Windows.Forms.ToolTip GetToolTip()
        {
            // A fresh ToolTip is returned on every call, so the host never receives null and never
            // falls back to its default.
            return new System.Windows.Forms.ToolTip();
        }
        /// <summary>
        ///     Generates the print stream of this form for a specific location.  This method returns a list of 
        ///     TagMemoryStream, which encapsulates a memory stream and the name of the tag.
        ///     That list of streams is then added to the full report.
        /// </summary>
        /// <param name="locationRow">A data row representing a specific location.</param>
        /// <returns></returns>
        public List<TagMemoryStream> GetStreamsToPrint(DataRow locationRow)
        {
            var streamsToPrint = new List<TagMemoryStream>();

            // A location without a sys_loc_code yields an empty list.
            if (!locationRow.IsNull(COLUMN_SYS_LOC_CODE))
            {
                // A non-string value turns into null here and is skipped the same way.
                var sysLocCode = locationRow[COLUMN_SYS_LOC_CODE] as string;
                if (sysLocCode != null)
                {
                    // Tag is the configured tab caption, or the form Name, joined to the code;
                    // with no config and code MW-1 it becomes "SlugTestForm_MW-1".
                    var tagName = (_edgeFormat.Config != null ? _edgeFormat.Config.GetTabCaption(Name) : Name) + "_" + sysLocCode;

                    // Redraws the whole form for this location so the print document captures it;
                    // the form keeps showing this location after the call.
                    UpdateForLocation(locationRow);

                    // A null stream is left out, so the list holds zero or one stream.
                    var stream = EDGEPrintDocument.GenerateStream(_edgePrintDocument, OptionsEdge.GetInstance().EdpDefaultImageType, tagName);
                    if (stream != null)
                    {
                        streamsToPrint.Add(stream);
                    }
                }
            }

            return (streamsToPrint);
        }
        /// <summary>
        ///     A method called by the ErrorResults form to determine the number of errors per tab.  Since errors have
        ///     no meaning within the slug test form, nothing is calculated
        /// </summary>
        /// <param name="tabRows">A list of data rows.</param>
        /// <param name="countErrors">A reference to a count of the number of errors.</param>
        public void EvaluateErrorCounter(List<DataRow> tabRows, ref int countErrors)
        {
        }
        /// <summary>
        ///     A method used by the FlaggedResults form to determine the number of flags
        ///     per tab.  Since flags have no meaning within the Slug test form, nothing is calculated.
        /// </summary>
        /// <param name="tabRows">A list of data rows.</param>
        /// <param name="countSpm">A reference to the total number of flags to be SPM'ed.</param>
        /// <param name="countSpmEdd">A reference to a count of the number of flags to be SPM'ed.</param>
        /// <param name="countEddAdHoc">A reference to a count of the number of flags to be Ad Hoc'ed.</param>
        public void EvaluateRowCounters(List<DataRow> tabRows, ref int countSpm, ref int countSpmEdd, ref int countEddAdHoc)
        {
        }
        /// <summary>
        ///     A utility method that returns a list of data rows.  In the slug test class, no data is returned.
        /// </summary>
        /// <param name="tasks">A list of tasks to be used in data filtering.</param>
        /// <param name="locationRow">A row representing a specific location in a table.</param>
        /// <returns>A list of data rows.</returns>
        public List<DataRow> GetTabDataRows(List<Task> tasks, DataRow locationRow)
        {
            // The tab contributes no rows to the host's per-location data.
            return new List<DataRow>();
        }
        #endregion
        #region Methods

        /// <summary>
        ///     This method presents selected locations.
        /// </summary>
        /// <param name="locations">Selected locations.</param>
        private void UpdateForLocations(List<DataRow> locations)
        {
            // Only a single selection is shown; null, empty or multi-location selections pass
            // null, which clears the form. For example, selecting three wells blanks every
            // section.
            DataRow location = null;
            if (locations != null && locations.Count == 1)
            {
                location = locations[0];
            }
            UpdateForLocation(location);

        }

        /// <summary>
        ///     This method presents selected loaction
        /// </summary>
        /// <param name="location">Selected location.</param>
        private void UpdateForLocation(DataRow location)
        {
            // Reset first so a test from the previously shown location cannot remain when this one
            // has none.
            _slugRow = null;

            // The location is kept even without a slug test, so CreateNewRecord and the section
            // dialog can still work with it.
            _locationRow = location;
            if (location != null && !location.IsNull(COLUMN_SYS_LOC_CODE))
            {
                // Single quotes are doubled for the DataTable filter, so O'Hara becomes 'O''Hara'.
                // Sorting by minutes makes the row with the smallest minutes value the header row.
                var filteredRows =
                    _edgeFormat.Edd.Tables[TABLE_SLUG].Select(
                        string.Format("{0} = '{1}'", COLUMN_SYS_LOC_CODE, location[COLUMN_SYS_LOC_CODE].ToString().Replace("'", "''")), COLUMN_MINUTES);
                if (filteredRows.Length > 0)
                {
                    _slugRow = filteredRows[0];
                }
            }

            // UpdateStaticFormFields reads _slugRow, so it must run after the lookup. Each part
            // gets the location only when a test exists, so a location without a test shows empty
            // sections and a disabled grid.
            UpdateStaticFormFields(_slugRow != null ? _locationRow : null);
            _slugTestDataSection.UpdateForRecord(_slugRow);
            _locationDataSection.UpdateForRecord(_slugRow != null ? _locationRow : null);
            UpdateResultTable(_slugRow != null ? _locationRow : null);
        }

        /// <summary>
        ///     This method setup facility proxy control.
        /// </summary>
        /// <param name="locationRow">Selected location.</param>
        private void UpdateStaticFormFields(DataRow locationRow)
        {
            // Both stay null when no location is given, which resets every proxy below.
            DataRow facilityRow = null;
            DataRow wellDiameterRow = null;
            if (locationRow != null)
            {
                if (_edgeFormat.Edd.Tables.Contains(TABLE_FACILITY))
                {
                    var facilityTable = _edgeFormat.Edd.Tables[TABLE_FACILITY] as EddTable;
                    // The facility table is not filtered by location; the loop skips comment rows
                    // and keeps the last remaining row.
                    foreach (DataRow row in facilityTable.Rows)
                    {
                        if (!facilityTable.IsCommentRow(row))
                        {
                            facilityRow = row;
                        }
                    }
                }

                if (_edgeFormat.Edd.Tables.Contains(TABLE_HISTORICAL))
                {
                    // Picks the location's first historical row whose value_parameter is
                    // inner_diameter; the well diameter proxy shows its value column.
                    var historicRows =
                        _edgeFormat.Edd.Tables[TABLE_HISTORICAL].Select(
                            string.Format("{0} = '{1}' and value_parameter = 'inner_diameter'", COLUMN_SYS_LOC_CODE,
                                locationRow[COLUMN_SYS_LOC_CODE].ToString().Replace("'", "''")));
                    if (historicRows.Length > 0)
                    {
                        wellDiameterRow = historicRows[0];
                    }
                }
            }
     

            // The assignment sets Enabled and also serves as the test, so a proxy with no row ends
            // disabled and cleared.
            if ((_facilityProxyControl.Enabled = (facilityRow != null)))
            {
                _facilityProxyControl.DisplayRow(facilityRow);
            }
            else
            {
                _facilityProxyControl.Reset();
            }

            // The task proxy reads task_code from the Slug_Test header row itself rather than from
            // the location.
            if ((_taskProxyControl.Enabled = (_slugRow != null)) && _slugRow != null)
            {
                _taskProxyControl.DisplayRow(_slugRow);
            }
            else
            {
                _taskProxyControl.Reset();
            }

            if ((_wellDiameterProxyControl.Enabled = (wellDiameterRow != null)))
            {
                _wellDiameterProxyControl.DisplayRow(wellDiameterRow);
            }
            else
            {
                _wellDiameterProxyControl.Reset();
            }

            // The location proxy is enabled only when UpdateForLocation passed the location, which
            // requires a slug test.
            if ((_sysloccodeProxyControl.Enabled = (locationRow != null)))
            {
                _sysloccodeProxyControl.DisplayRow(locationRow);
            }
            else
            {
                _sysloccodeProxyControl.Reset();
            }
        }

        /// <summary>
        ///     This method presents result already have been saved.
        /// </summary>
        /// <param name="location">Selected location.</param>
        private void UpdateResultTable(DataRow location)
        {
            // Unbinding first drops the previous location's rows and layout; with a null location
            // the grid stays empty.
            _resultUltraGrid.DataSource = null;
            _resultUltraGrid.DataBind();
            if (location != null)
            {
                // Binds the whole table, then filters on sys_loc_code so only this location's
                // readings are shown.
                _resultUltraGrid.DataSource = _edgeFormat.Edd.Tables[TABLE_SLUG];
                _resultUltraGrid.DataBind();
                _resultUltraGrid.DisplayLayout.Bands[0].ColumnFilters.ClearAllFilters();
                _resultUltraGrid.DisplayLayout.Bands[0].ColumnFilters[COLUMN_SYS_LOC_CODE].FilterConditions.Add(
                    FilterComparisionOperator.Equals, location[COLUMN_SYS_LOC_CODE]);
                // New readings are entered in a fixed add-row at the top;
                // _resultUltraGrid_AfterRowInsert fills their key columns.
                _resultUltraGrid.DisplayLayout.Override.AllowAddNew = AllowAddNew.FixedAddRowOnTop;
                // Visible positions count down from the column count, so table order is reversed;
                // with six columns the first gets 6 and the last gets 1.
                var count = _resultUltraGrid.DisplayLayout.Bands[0].Columns.Count;
                foreach (var column in _resultUltraGrid.DisplayLayout.Bands[0].Columns)
                {
                    // Every column except depth_to_water and minutes is hidden, compared
                    // case-insensitively, because the other values come from the header row.
                    column.Hidden = (string.Compare(column.Key, COLUMN_DEPTH_TO_WATER, true) != 0 &&
                                     string.Compare(column.Key, COLUMN_MINUTES, true) != 0);
                    if(!column.Hidden)
                    {
                        // Only the two visible reading columns are restricted to numeric input.
                        column.MaskInput = "{double}";
                    }
                    column.Header.VisiblePosition = count;
                    column.Width = 350;
                    count--;
                }
            }
            // Disabling the grid when nothing is shown also keeps the add-row from creating rows
            // without a slug test.
            _resultUltraGrid.Enabled = (location != null);
        }

        /// <summary>
        ///     This method set AfterRowInsert data.
        /// </summary>
        /// <param name="sender">A method reference.</param>
        /// <param name="e">A UltraGridEventArgs referance.</param>
        private void _resultUltraGrid_AfterRowInsert(object sender, RowEventArgs e)
        {
            //get the row and set the currently selected task code
            if (e.Row != null && e.Row.ListObject != null && e.Row.ListObject is DataRowView)
            {
                // Copies the location code and the header's start_date, test_id and task_code, so
                // the new row passes the grid filter and belongs to the same test. The grid is
                // enabled only when both rows exist.
                var newRow = e.Row.ListObject as DataRowView;
                newRow[COLUMN_SYS_LOC_CODE] = _locationRow[COLUMN_SYS_LOC_CODE];
                newRow[COLUMN_START_DATE] = _slugRow[COLUMN_START_DATE];
                newRow[COLUMN_TEST_ID] = _slugRow[COLUMN_TEST_ID];
                newRow[COLUMN_TASK_CODE] = _slugRow[COLUMN_TASK_CODE];
            }
        }

        /// <summary>
        ///     This method set current slug tests result table when AfterRowsDeleted event.
        /// </summary>
        /// <param name="sender">A method reference.</param>
        /// <param name="e">A UltraGridEventArgs referance.</param>
        private void _resultUltraGrid_AfterRowsDeleted(object sender, EventArgs e)
        {
            // Reruns the lookup, so if the deleted row was the header, the next row by minutes
            // becomes _slugRow; if none remain, the form clears.
            UpdateForLocation(_locationRow);
        }

        /// <summary>
        ///     This method call SaveFormData method when BeforeRowsDeleted event
        /// </summary>
        /// <param name="sender">A method reference</param>
        /// <param name="e">A UltraGridEventArgs referance</param>
        private void _resultUltraGrid_BeforeRowsDeleted(object sender, BeforeRowsDeletedEventArgs e)
        {
            // Commits pending edits and spreads the header values before rows vanish.
            SaveFormData();
        }

        /// <summary>
        ///     This method saves rows.
        /// </summary>
        private void SaveFormData()
        {
            // Pushes the cell being edited into the DataTable so the copy below sees it.
            _resultUltraGrid.UpdateData();

            if (_locationRow != null && _slugRow != null)
            {
                // Copies the header's columns into every Slug_Test row of this location, _slugRow
                // included, so all readings share its start_date, test_id, task_code and other
                // fields.
                SaveValuesToAllRows(_slugRow, _edgeFormat.Edd.Tables[TABLE_SLUG].Select(string.Format("{0} = '{1}'", COLUMN_SYS_LOC_CODE, _locationRow[COLUMN_SYS_LOC_CODE].ToString().Replace("'", "''"))));
            }
        }

        /// <summary>
        /// The list is static, so it is filled once per format, from the Slug_Test table at first
        /// use, and that set of column indexes is shared by every instance. Opening a format
        /// empties it.
        /// </summary>
        private static List<int> _columnsToCopy = new List<int>();

        /// <summary>
        ///     This method returns zero column index for 
        ///     Slug_Test columns
        /// </summary>
        private List<int> ColumnsToCopy
        {
            get
            {
                // Filled lazily on first use after a format opens, from the current format's
                // Slug_Test table.
                if (_columnsToCopy.Count == 0)
                {
                    // Only EddColumn instances are considered; any other column type is never
                    // copied.
                    foreach (var column in _edgeFormat.Edd.Tables[TABLE_SLUG].Columns.OfType<EddColumn>())
                    {
                        // Excludes depth_to_water and minutes because those are per-reading
                        // values; every other column is treated as a header field.
                        if ((string.Compare(column.ColumnName, COLUMN_DEPTH_TO_WATER, true) != 0 && string.Compare(column.ColumnName, COLUMN_MINUTES, true) != 0))
                        {
                            _columnsToCopy.Add(_edgeFormat.Edd.Tables[TABLE_SLUG].Columns.IndexOf(column));
                        }
                    }
                }
                return _columnsToCopy;
            }
        }

        /// <summary>
        ///     This method copy dataRow values to all rows of rows object
        /// </summary>
        /// <param name="dataRow">Source data row.</param>
        /// <param name="rows">Destination data rows</param>
        private void SaveValuesToAllRows(DataRow dataRow, DataRow[] rows)
        {
            // Columns are copied by index, so the indexes must come from the same table as both
            // the source and destination rows.
            foreach (var row in rows)
            {
                foreach (var column in ColumnsToCopy)
                {
                    row[column] = dataRow[column];
                }
            }
        }

        #endregion

        #region Toolbars Controls

        /// <summary>
        ///     This method setup the form.
        /// </summary>
        /// <param name="format">A format reference</param>
        private void SetupForm(Format format)
        {
            // Adding the proxies here moves them out of the hidden location group box into the
            // visible location section panel.
            _locationDataSection.Panel.Controls.Add(_taskProxyControl);
            _locationDataSection.Panel.Controls.Add(_facilityProxyControl);
            _locationDataSection.Panel.Controls.Add(_wellDiameterProxyControl);
            _locationDataSection.Panel.Controls.Add(_sysloccodeProxyControl);
            _locationDataSection.EdgeFormat = format;
            // Saved section layouts are stored per form type and current user, under a value name
            // that also includes the EDD name.
            var userOptions = new UserOptions(GetType().Name, CurrentUser.GetCurrentUser());
            var dataString = userOptions.get_GetValue(GetFullValueName(TABLE_LOCATION));
            DataSection section;
            // If the stored string does not parse, the designer title and the default columns stay
            // in place.
            if (DataSection.Parse(dataString, out section))
            {
                _locationDataSection.SectionTitle = section.DisplayName;
                _locationDataSection.DisplayColumns = section.Columns;
            }
            _locationDataSection.SetupControl(true);

            _slugTestDataSection.EdgeFormat = format;
            // Same lookup and fallback as for the location section, keyed by the Slug_Test table
            // name.
            if (DataSection.Parse(userOptions.get_GetValue(GetFullValueName(TABLE_SLUG)), out section))
            {
                _slugTestDataSection.SectionTitle = section.DisplayName;
                _slugTestDataSection.DisplayColumns = section.Columns;
            }
            _slugTestDataSection.SetupControl(false);

            // With the toolbar list dropdown also cancelled in
            // ultraToolbarsManager1_BeforeToolbarListDropdown, users cannot rearrange the toolbar.
            ultraToolbarsManager1.ToolbarSettings.AllowCustomize = DefaultableBoolean.False;

            // After these assignments all four proxies hold the format and are read-only; values
            // are only displayed here.
            _taskProxyControl.EdgeFormat = _facilityProxyControl.EdgeFormat = format;
            _taskProxyControl.ReadOnly = true;

            _facilityProxyControl.EdgeFormat = _facilityProxyControl.EdgeFormat = format;
            _facilityProxyControl.ReadOnly = true;

            _wellDiameterProxyControl.EdgeFormat = _facilityProxyControl.EdgeFormat = format;
            _wellDiameterProxyControl.ReadOnly = true;

            _sysloccodeProxyControl.EdgeFormat = _facilityProxyControl.EdgeFormat = format;
            _sysloccodeProxyControl.ReadOnly = true;

            // Loads the logo from the format into the header picture box.
            Helpers.Forms.SetupLogoPictureBox(format, _logoPictureBox);
        }

        /// <summary>
        ///     This method is event handler for ultraToolbarsManager1.ToolClick event.
        /// </summary>
        /// <param name="sender">A method reference.</param>
        /// <param name="e">ToolClickEventArgs reference.</param>
        private void UltraToolbarsManagerToolClick(object sender, ToolClickEventArgs e)
        {
            UserOptions userOptions = null;
            // Keys are lowercased, so designer keys such as "New" and "Save" match "new" and
            // "save".
            switch (e.Tool.Key.ToLower())
            {
                case "max_restore":
                    //Signal the Main form to restore it's size
                    Main.GetInstance().MaximizeRestore();
                    return;
                case "save":
                    Main.GetInstance().SaveExistingEdd();
                    return;
                case "new" :
                    CreateNewRecord();
                    return;
                case "print":
                    Print();
                    return;
                default :
                    //setup data sections
                    var tableName = string.Empty;
                    DataSectionControl control = null;
                    // The Setup Sections menu keys "Location" and "slug_test" are compared
                    // case-insensitively; any other key leaves tableName empty and the click does
                    // nothing.
                    if (string.Compare(e.Tool.Key, "location", true) == 0)
                    {
                        tableName = TABLE_LOCATION;
                        control = _locationDataSection;
                    }
                    else if (string.Compare(e.Tool.Key, "slug_test", true) == 0)
                    {
                        tableName = TABLE_SLUG;
                        control = _slugTestDataSection;
                    }

                    if(!string.IsNullOrEmpty(tableName))
                    {
                        userOptions = new UserOptions(GetType().Name, CurrentUser.GetCurrentUser());
                        var dataString = userOptions.get_GetValue(GetFullValueName(tableName));
                        DataSection section;
                        if (!DataSection.Parse(dataString, out section))
                        {
                            // Without a stored layout the dialog starts from a section named after
                            // the table.
                            section = new DataSection()
                            {
                                SectionName = tableName,
                                DisplayName = tableName
                            };
                        }
                        // These two columns are passed to the section dialog as its available
                        // columns.
                        var availableColumns = new List<string>()
                        {
                            COLUMN_SYS_LOC_CODE,
                            COLUMN_TASK_CODE
                        };
                        var sectionForm = new DataSectionForm(_edgeFormat, section, availableColumns, false);
                        // On OK the section is saved under the same value name SetupForm reads, so
                        // the layout is reused on the next format open, then the section and form
                        // are redrawn.
                        if (DialogResult.OK == sectionForm.ShowDialog())
                        {
                            userOptions.SetValue(GetFullValueName(tableName), sectionForm.Section.ToString()); 
                            control.SectionTitle = sectionForm.Section.DisplayName;
                            control.DisplayColumns = sectionForm.Section.Columns;
                            control.RefreshControl();
                            UpdateForLocation(_locationRow);
                        }
                    }
                    break;
            }
        }

        /// <summary>
        ///     Setup toolbars settings
        /// </summary>
        /// <param name="sender">A method reference.</param>
        /// <param name="e">BeforeToolbarListDropdownEventArgs reference.</param>
        private void ultraToolbarsManager1_BeforeToolbarListDropdown(object sender, BeforeToolbarListDropdownEventArgs e)
        {
            // Cancelling every time keeps the toolbar list menu from opening.
            e.Cancel = true;
        }

        /// <summary>
        ///     This method add create new entry
        /// </summary>
        private void CreateNewRecord()
        {
            Task task;
            // A new test is only created for a location that has none and when CheckLocationTask
            // succeeds; a location that already has a test is left unchanged.
            if (_slugRow == null && Helpers.Forms.CheckLocationTask(_edgeFormat, _locationRow, out task, false))
            {
                var newRow = _edgeFormat.Edd.Tables[TABLE_SLUG].NewRow();
                newRow[COLUMN_SYS_LOC_CODE] = _locationRow[COLUMN_SYS_LOC_CODE];
                // "g" gives a short date and short time in the current culture.
                newRow[COLUMN_START_DATE] = DateTime.Now.ToString("g");
                newRow[COLUMN_TEST_ID] = "1";
                // When no task is returned, task_code is stored as DBNull.
                newRow[COLUMN_TASK_CODE] = task != null ? task.TaskCode : (object)DBNull.Value;
                _edgeFormat.Edd.Tables[TABLE_SLUG].Rows.Add(newRow);
                // The redraw finds the new row as _slugRow, which enables the grid for its first
                // reading.
                UpdateForLocation(_locationRow);
            }
        }

        /// <summary>
        ///     This method return full value name
        /// </summary>
        /// <param name="valueName">value name.</param>
        /// <returns></returns>
        private string GetFullValueName(string valueName)
        {
            // Yields values such as "SlugTestForm|<EDD name>|Slug_Test". This key is shared by
            // SetupForm and the section dialog.
            return string.Format("{0}|{1}|{2}", GetType().Name, _edgeFormat.Edd.Name, valueName);
        }
        #endregion

        #region Designer

        /// <summary>
        ///     Clean up any resources being used.
        /// </summary>
        /// <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
        protected override void Dispose(bool disposing)
        {
            // Disposing components releases the toolbar manager and print preview dialog that were
            // created with it.
            if (disposing && components != null)
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// Builds the toolbar and layout. It hooks ToolClick and BeforeToolbarListDropdown to the
        /// handlers above and the grid's delete and insert events to the result handlers. It points
        /// the print document at flowLayoutPanel1 and sets each proxy's section name and field,
        /// which the DisplayRow calls rely on.
        /// </summary>
        private void InitializeComponent()
        {
            components = new Container();
            var ultraToolbar1 = new UltraToolbar("UltraToolbar1");
            var buttonTool1 = new ButtonTool("New");
            var buttonTool2 = new ButtonTool("Save");
            var buttonTool3 = new ButtonTool("Print");
            var buttonTool4 = new ButtonTool("max_restore");
            var popupMenuTool1 = new PopupMenuTool("drill_settings");
            var buttonTool5 = new ButtonTool("New");
            var buttonTool6 = new ButtonTool("Delete");
            var buttonTool7 = new ButtonTool("Save");
            var buttonTool8 = new ButtonTool("Print");
            var popupMenuTool2 = new PopupMenuTool("SampleID");
            var buttonTool9 = new ButtonTool("max_restore");
            var labelTool1 = new LabelTool("Parameters");
            var popupMenuTool3 = new PopupMenuTool("Menu.MAG");
            var popupMenuTool4 = new PopupMenuTool("Menu.Analyte");
            var buttonTool10 = new ButtonTool("new_results");
            var buttonTool11 = new ButtonTool("lock");
            var labelTool2 = new LabelTool("cocLabel");
            var comboBoxTool1 = new ComboBoxTool("currentCocSelected");
            var valueList1 = new ValueList(0);
            var buttonTool12 = new ButtonTool("NEW_COC");
            var popupMenuTool5 = new PopupMenuTool("Water_Purge_Columns");
            var buttonTool13 = new ButtonTool("LOCATION_COLUMNS");
            var buttonTool14 = new ButtonTool("SAMPLE_COLUMNS");
            var buttonTool15 = new ButtonTool("CLIMATE_CONDITIONS");
            var buttonTool16 = new ButtonTool("WATER_LEVEL_COLUMNS");
            var buttonTool17 = new ButtonTool("VOLUMNE_PURGE_COLUMNS");
            var buttonTool18 = new ButtonTool("WATER_LEVEL_COLUMNS");
            var buttonTool19 = new ButtonTool("VOLUMNE_PURGE_COLUMNS");
            var buttonTool20 = new ButtonTool("LOCATION_COLUMNS");
            var buttonTool21 = new ButtonTool("SAMPLE_COLUMNS");
            var buttonTool22 = new ButtonTool("CLIMATE_CONDITIONS");
            var popupMenuTool6 = new PopupMenuTool("Settings_Tool");
            var buttonTool23 = new ButtonTool("new_depth_column");
            var buttonTool24 = new ButtonTool("new_depth_column");
            var popupMenuTool7 = new PopupMenuTool("drill_settings");
            var buttonTool25 = new ButtonTool("Location");
            var buttonTool26 = new ButtonTool("slug_test");
            var buttonTool27 = new ButtonTool("new_section");
            var stateButtonTool1 = new StateButtonTool("Signature_Button", "");
            var buttonTool28 = new ButtonTool("Location");
            var buttonTool29 = new ButtonTool("slug_test");
            var appearance1 = new Infragistics.Win.Appearance();
            var appearance2 = new Infragistics.Win.Appearance();
            var appearance3 = new Infragistics.Win.Appearance();
            var appearance4 = new Infragistics.Win.Appearance();
            var appearance5 = new Infragistics.Win.Appearance();
            var appearance6 = new Infragistics.Win.Appearance();
            var appearance7 = new Infragistics.Win.Appearance();
            var appearance8 = new Infragistics.Win.Appearance();
            var appearance9 = new Infragistics.Win.Appearance();
            var appearance10 = new Infragistics.Win.Appearance();
            var appearance11 = new Infragistics.Win.Appearance();
            var appearance12 = new Infragistics.Win.Appearance();
            var appearance13 = new Infragistics.Win.Appearance();
            var appearance14 = new Infragistics.Win.Appearance();
            var appearance15 = new Infragistics.Win.Appearance();
            var appearance16 = new Infragistics.Win.Appearance();
            var appearance17 = new Infragistics.Win.Appearance();
            _SurfaceWaterMonitoring_Toolbars_Dock_Area_Top = new UltraToolbarsDockArea();
            ultraToolbarsManager1 = new UltraToolbarsManager(components);
            _SurfaceWaterMonitoring_Toolbars_Dock_Area_Bottom = new UltraToolbarsDockArea();
            _SurfaceWaterMonitoring_Toolbars_Dock_Area_Left = new UltraToolbarsDockArea();
            _SurfaceWaterMonitoring_Toolbars_Dock_Area_Right = new UltraToolbarsDockArea();
            SlugTest_Fill_Panel = new Panel();
            flowLayoutPanel1 = new FlowLayoutPanel();
            panel2 = new Panel();
            _logoPictureBox = new PictureBox();
            ultraButton1 = new Infragistics.Win.Misc.UltraButton();
            _titleLabel = new Label();
            flowLayoutPanel2 = new FlowLayoutPanel();
            _locationUltraExpandableGroupBox = new Infragistics.Win.Misc.UltraExpandableGroupBox();
            ultraExpandableGroupBoxPanel5 = new Infragistics.Win.Misc.UltraExpandableGroupBoxPanel();
            _sysloccodeProxyControl = new ProxyControl();
            _wellDiameterProxyControl = new ProxyControl();
            _facilityProxyControl = new ProxyControl();
            _taskProxyControl = new ProxyControl();
            _locationDataSection = new DataSectionControl();
            _slugTestDataSection = new DataSectionControl();
            ultraExpandableGroupBox1 = new Infragistics.Win.Misc.UltraExpandableGroupBox();
            ultraExpandableGroupBoxPanel1 = new Infragistics.Win.Misc.UltraExpandableGroupBoxPanel();
            _resultUltraGrid = new UltraGrid();
            _ultraPrintPreviewDialog = new UltraPrintPreviewDialog(components);
            _edgePrintDocument = new EDGEPrintDocument();
            ((ISupportInitialize)ultraToolbarsManager1).BeginInit();
            SlugTest_Fill_Panel.SuspendLayout();
            flowLayoutPanel1.SuspendLayout();
            panel2.SuspendLayout();
            ((ISupportInitialize)_logoPictureBox).BeginInit();
            ((ISupportInitialize)_locationUltraExpandableGroupBox).BeginInit();
            _locationUltraExpandableGroupBox.SuspendLayout();
            ultraExpandableGroupBoxPanel5.SuspendLayout();
            ((ISupportInitialize)_locationDataSection).BeginInit();
            ((ISupportInitialize)_slugTestDataSection).BeginInit();
            ((ISupportInitialize)ultraExpandableGroupBox1).BeginInit();
            ultraExpandableGroupBox1.SuspendLayout();
            ultraExpandableGroupBoxPanel1.SuspendLayout();
            ((ISupportInitialize)_resultUltraGrid).BeginInit();
            SuspendLayout();
            // 
            // _SurfaceWaterMonitoring_Toolbars_Dock_Area_Top
            // 
            _SurfaceWaterMonitoring_Toolbars_Dock_Area_Top.AccessibleRole = AccessibleRole.Grouping;
            _SurfaceWaterMonitoring_Toolbars_Dock_Area_Top.BackColor = SystemColors.Control;
            _SurfaceWaterMonitoring_Toolbars_Dock_Area_Top.DockedPosition = DockedPosition.Top;
            _SurfaceWaterMonitoring_Toolbars_Dock_Area_Top.ForeColor = SystemColors.ControlText;
            _SurfaceWaterMonitoring_Toolbars_Dock_Area_Top.Location = new Point(0, 0);
            _SurfaceWaterMonitoring_Toolbars_Dock_Area_Top.Name = "_SurfaceWaterMonitoring_Toolbars_Dock_Area_Top";
            _SurfaceWaterMonitoring_Toolbars_Dock_Area_Top.Size = new Size(962, 25);
            _SurfaceWaterMonitoring_Toolbars_Dock_Area_Top.ToolbarsManager = ultraToolbarsManager1;
            // 
            // ultraToolbarsManager1
            // 
            ultraToolbarsManager1.DesignerFlags = 1;
            ultraToolbarsManager1.DockWithinContainer = this;
            ultraToolbarsManager1.DockWithinContainerBaseType = typeof(Form);
            ultraToolbar1.DockedColumn = 0;
            ultraToolbar1.DockedRow = 0;
            ultraToolbar1.FloatingSize = new Size(381, 72);
            popupMenuTool1.InstanceProps.IsFirstInGroup = true;
            ultraToolbar1.NonInheritedTools.AddRange(new ToolBase[] { buttonTool1, buttonTool2, buttonTool3, buttonTool4, popupMenuTool1 });
            ultraToolbar1.Text = "UltraToolbar1";
            ultraToolbarsManager1.Toolbars.AddRange(new UltraToolbar[] { ultraToolbar1 });
            buttonTool5.SharedPropsInternal.Caption = "New";
            buttonTool5.SharedPropsInternal.DisplayStyle = ToolDisplayStyle.TextOnlyAlways;
            buttonTool6.SharedPropsInternal.Caption = "Delete";
            buttonTool6.SharedPropsInternal.DisplayStyle = ToolDisplayStyle.TextOnlyAlways;
            buttonTool7.SharedPropsInternal.Caption = "Save";
            buttonTool7.SharedPropsInternal.DisplayStyle = ToolDisplayStyle.TextOnlyAlways;
            buttonTool8.SharedPropsInternal.Caption = "Print";
            buttonTool8.SharedPropsInternal.DisplayStyle = ToolDisplayStyle.TextOnlyAlways;
            popupMenuTool2.SharedPropsInternal.Caption = "Sample:";
            buttonTool9.SharedPropsInternal.Caption = "Max/Restore";
            buttonTool9.SharedPropsInternal.DisplayStyle = ToolDisplayStyle.TextOnlyAlways;
            labelTool1.SharedPropsInternal.Caption = "Parameters:";
            labelTool1.SharedPropsInternal.DisplayStyle = ToolDisplayStyle.TextOnlyAlways;
            popupMenuTool3.SharedPropsInternal.Caption = "Group";
            popupMenuTool4.SharedPropsInternal.Caption = "Individual";
            buttonTool10.SharedPropsInternal.Caption = "New Reading";
            buttonTool10.SharedPropsInternal.DisplayStyle = ToolDisplayStyle.TextOnlyAlways;
            buttonTool11.SharedPropsInternal.Caption = "Lock";
            buttonTool11.SharedPropsInternal.DisplayStyle = ToolDisplayStyle.TextOnlyAlways;
            labelTool2.SharedPropsInternal.Caption = "Current COC:";
            labelTool2.SharedPropsInternal.DisplayStyle = ToolDisplayStyle.TextOnlyAlways;
            comboBoxTool1.SharedPropsInternal.Caption = "ComboBoxTool1";
            comboBoxTool1.ValueList = valueList1;
            buttonTool12.SharedPropsInternal.Caption = "New";
            buttonTool12.SharedPropsInternal.DisplayStyle = ToolDisplayStyle.TextOnlyAlways;
            popupMenuTool5.SharedPropsInternal.Caption = "Columns";
            popupMenuTool5.Tools.AddRange(new ToolBase[] { buttonTool13, buttonTool14, buttonTool15, buttonTool16, buttonTool17 });
            buttonTool18.SharedPropsInternal.Caption = "Water Level";
            buttonTool19.SharedPropsInternal.Caption = "Volumne & Purge";
            buttonTool20.SharedPropsInternal.Caption = "Location";
            buttonTool21.SharedPropsInternal.Caption = "Sample";
            buttonTool22.SharedPropsInternal.Caption = "Climate Conditions";
            popupMenuTool6.SharedPropsInternal.Caption = "Depth Settings";
            popupMenuTool6.SharedPropsInternal.DisplayStyle = ToolDisplayStyle.TextOnlyAlways;
            popupMenuTool6.Tools.AddRange(new ToolBase[] { buttonTool23 });
            buttonTool24.SharedPropsInternal.Caption = "New Depth Column";
            popupMenuTool7.SharedPropsInternal.Caption = "Setup Sections";
            popupMenuTool7.SharedPropsInternal.DisplayStyle = ToolDisplayStyle.TextOnlyAlways;
            popupMenuTool7.Tools.AddRange(new ToolBase[] { buttonTool25, buttonTool26 });
            buttonTool27.SharedPropsInternal.Caption = "New Section";
            stateButtonTool1.SharedPropsInternal.Caption = "Signature";
            stateButtonTool1.SharedPropsInternal.DisplayStyle = ToolDisplayStyle.TextOnlyAlways;
            buttonTool28.SharedPropsInternal.Caption = "Location";
            buttonTool29.SharedPropsInternal.Caption = "Slug Test";
            ultraToolbarsManager1.Tools.AddRange(new ToolBase[]
            {
                buttonTool5, buttonTool6, buttonTool7, buttonTool8, popupMenuTool2, buttonTool9, labelTool1,
                popupMenuTool3, popupMenuTool4, buttonTool10, buttonTool11, labelTool2, comboBoxTool1, buttonTool12,
                popupMenuTool5, buttonTool18, buttonTool19, buttonTool20, buttonTool21, buttonTool22, popupMenuTool6,
                buttonTool24, popupMenuTool7, buttonTool27, stateButtonTool1, buttonTool28, buttonTool29
            });
            ultraToolbarsManager1.BeforeToolbarListDropdown += ultraToolbarsManager1_BeforeToolbarListDropdown;
            ultraToolbarsManager1.ToolClick += UltraToolbarsManagerToolClick;
            // 
            // _SurfaceWaterMonitoring_Toolbars_Dock_Area_Bottom
            // 
            _SurfaceWaterMonitoring_Toolbars_Dock_Area_Bottom.AccessibleRole = AccessibleRole.Grouping;
            _SurfaceWaterMonitoring_Toolbars_Dock_Area_Bottom.BackColor = SystemColors.Control;
            _SurfaceWaterMonitoring_Toolbars_Dock_Area_Bottom.DockedPosition = DockedPosition.Bottom;
            _SurfaceWaterMonitoring_Toolbars_Dock_Area_Bottom.ForeColor = SystemColors.ControlText;
            _SurfaceWaterMonitoring_Toolbars_Dock_Area_Bottom.Location = new Point(0, 677);
            _SurfaceWaterMonitoring_Toolbars_Dock_Area_Bottom.Name = "_SurfaceWaterMonitoring_Toolbars_Dock_Area_Bottom";
            _SurfaceWaterMonitoring_Toolbars_Dock_Area_Bottom.Size = new Size(962, 0);
            _SurfaceWaterMonitoring_Toolbars_Dock_Area_Bottom.ToolbarsManager = ultraToolbarsManager1;
            // 
            // _SurfaceWaterMonitoring_Toolbars_Dock_Area_Left
            // 
            _SurfaceWaterMonitoring_Toolbars_Dock_Area_Left.AccessibleRole = AccessibleRole.Grouping;
            _SurfaceWaterMonitoring_Toolbars_Dock_Area_Left.BackColor = SystemColors.Control;
            _SurfaceWaterMonitoring_Toolbars_Dock_Area_Left.DockedPosition = DockedPosition.Left;
            _SurfaceWaterMonitoring_Toolbars_Dock_Area_Left.ForeColor = SystemColors.ControlText;
            _SurfaceWaterMonitoring_Toolbars_Dock_Area_Left.Location = new Point(0, 25);
            _SurfaceWaterMonitoring_Toolbars_Dock_Area_Left.Name = "_SurfaceWaterMonitoring_Toolbars_Dock_Area_Left";
            _SurfaceWaterMonitoring_Toolbars_Dock_Area_Left.Size = new Size(0, 652);
            _SurfaceWaterMonitoring_Toolbars_Dock_Area_Left.ToolbarsManager = ultraToolbarsManager1;
            // 
            // _SurfaceWaterMonitoring_Toolbars_Dock_Area_Right
            // 
            _SurfaceWaterMonitoring_Toolbars_Dock_Area_Right.AccessibleRole = AccessibleRole.Grouping;
            _SurfaceWaterMonitoring_Toolbars_Dock_Area_Right.BackColor = SystemColors.Control;
            _SurfaceWaterMonitoring_Toolbars_Dock_Area_Right.DockedPosition = DockedPosition.Right;
            _SurfaceWaterMonitoring_Toolbars_Dock_Area_Right.ForeColor = SystemColors.ControlText;
            _SurfaceWaterMonitoring_Toolbars_Dock_Area_Right.Location = new Point(962, 25);
            _SurfaceWaterMonitoring_Toolbars_Dock_Area_Right.Name = "_SurfaceWaterMonitoring_Toolbars_Dock_Area_Right";
            _SurfaceWaterMonitoring_Toolbars_Dock_Area_Right.Size = new Size(0, 652);
            _SurfaceWaterMonitoring_Toolbars_Dock_Area_Right.ToolbarsManager = ultraToolbarsManager1;
            // 
            // SlugTest_Fill_Panel
            // 
            SlugTest_Fill_Panel.AutoScroll = true;
            SlugTest_Fill_Panel.BackColor = SystemColors.ControlLightLight;
            SlugTest_Fill_Panel.Controls.Add(flowLayoutPanel1);
            SlugTest_Fill_Panel.Cursor = Cursors.Default;
            SlugTest_Fill_Panel.Dock = DockStyle.Fill;
            SlugTest_Fill_Panel.Location = new Point(0, 25);
            SlugTest_Fill_Panel.Name = "SlugTest_Fill_Panel";
            SlugTest_Fill_Panel.Size = new Size(962, 652);
            SlugTest_Fill_Panel.TabIndex = 0;
            // 
            // flowLayoutPanel1
            // 
            flowLayoutPanel1.AutoSize = true;
            flowLayoutPanel1.Controls.Add(panel2);
            flowLayoutPanel1.Controls.Add(flowLayoutPanel2);
            flowLayoutPanel1.Controls.Add(_locationUltraExpandableGroupBox);
            flowLayoutPanel1.Controls.Add(_locationDataSection);
            flowLayoutPanel1.Controls.Add(_slugTestDataSection);
            flowLayoutPanel1.Controls.Add(ultraExpandableGroupBox1);
            flowLayoutPanel1.FlowDirection = FlowDirection.TopDown;
            flowLayoutPanel1.Location = new Point(0, 0);
            flowLayoutPanel1.Name = "flowLayoutPanel1";
            flowLayoutPanel1.Size = new Size(819, 1119);
            flowLayoutPanel1.TabIndex = 0;
            // 
            // panel2
            // 
            panel2.Controls.Add(_logoPictureBox);
            panel2.Controls.Add(ultraButton1);
            panel2.Controls.Add(_titleLabel);
            panel2.Location = new Point(3, 3);
            panel2.Name = "panel2";
            panel2.Size = new Size(813, 50);
            panel2.TabIndex = 0;
            // 
            // _logoPictureBox
            // 
            _logoPictureBox.ImeMode = ImeMode.NoControl;
            _logoPictureBox.Location = new Point(1, 1);
            _logoPictureBox.Name = "_logoPictureBox";
            _logoPictureBox.Size = new Size(200, 48);
            _logoPictureBox.SizeMode = PictureBoxSizeMode.Zoom;
            _logoPictureBox.TabIndex = 107;
            _logoPictureBox.TabStop = false;
            // 
            // ultraButton1
            // 
            appearance1.ForeColor = Color.Red;
            ultraButton1.Appearance = appearance1;
            ultraButton1.AutoSize = true;
            ultraButton1.Location = new Point(735, 13);
            ultraButton1.Name = "ultraButton1";
            ultraButton1.Size = new Size(75, 24);
            ultraButton1.TabIndex = 8;
            ultraButton1.Text = "ultraButton1";
            ultraButton1.Visible = false;
            // 
            // _titleLabel
            // 
            _titleLabel.Font = new Font("Microsoft Sans Serif", 14.25F, FontStyle.Bold, GraphicsUnit.Point, 0);
            _titleLabel.ImeMode = ImeMode.NoControl;
            _titleLabel.Location = new Point(207, 0);
            _titleLabel.Name = "_titleLabel";
            _titleLabel.Size = new Size(469, 50);
            _titleLabel.TabIndex = 7;
            _titleLabel.Text = "Slug Test";
            _titleLabel.TextAlign = ContentAlignment.MiddleCenter;
            // 
            // flowLayoutPanel2
            // 
            flowLayoutPanel2.AutoSize = true;
            flowLayoutPanel2.FlowDirection = FlowDirection.TopDown;
            flowLayoutPanel2.Location = new Point(3, 59);
            flowLayoutPanel2.Name = "flowLayoutPanel2";
            flowLayoutPanel2.Size = new Size(0, 0);
            flowLayoutPanel2.TabIndex = 108;
            // 
            // _locationUltraExpandableGroupBox
            // 
            appearance2.FontData.BoldAsString = "True";
            _locationUltraExpandableGroupBox.Appearance = appearance2;
            _locationUltraExpandableGroupBox.Controls.Add(ultraExpandableGroupBoxPanel5);
            _locationUltraExpandableGroupBox.ExpandedSize = new Size(800, 88);
            _locationUltraExpandableGroupBox.Location = new Point(3, 65);
            _locationUltraExpandableGroupBox.Name = "_locationUltraExpandableGroupBox";
            _locationUltraExpandableGroupBox.Size = new Size(800, 88);
            _locationUltraExpandableGroupBox.TabIndex = 0;
            _locationUltraExpandableGroupBox.Text = "Location Details";
            _locationUltraExpandableGroupBox.Visible = false;
            // 
            // ultraExpandableGroupBoxPanel5
            // 
            ultraExpandableGroupBoxPanel5.Controls.Add(_sysloccodeProxyControl);
            ultraExpandableGroupBoxPanel5.Controls.Add(_wellDiameterProxyControl);
            ultraExpandableGroupBoxPanel5.Controls.Add(_facilityProxyControl);
            ultraExpandableGroupBoxPanel5.Controls.Add(_taskProxyControl);
            ultraExpandableGroupBoxPanel5.Dock = DockStyle.Fill;
            ultraExpandableGroupBoxPanel5.Location = new Point(3, 19);
            ultraExpandableGroupBoxPanel5.Name = "ultraExpandableGroupBoxPanel5";
            ultraExpandableGroupBoxPanel5.Size = new Size(794, 66);
            ultraExpandableGroupBoxPanel5.TabIndex = 0;
            // 
            // _sysloccodeProxyControl
            // 
            _sysloccodeProxyControl.EdgeFormat = null;
            _sysloccodeProxyControl.Location = new Point(0, 31);
            _sysloccodeProxyControl.Name = "_sysloccodeProxyControl";
            _sysloccodeProxyControl.ProxyControlSpacing = 5;
            _sysloccodeProxyControl.ProxyControlType = ProxyControl.ControlType.TextBox;
            _sysloccodeProxyControl.ProxyDefaultTextboxWidth = null;
            _sysloccodeProxyControl.ProxyFixedWidth = 100;
            _sysloccodeProxyControl.ProxyLabelOverride = "";
            _sysloccodeProxyControl.ProxyLayout = ProxyControl.Layout.SideBySide;
            _sysloccodeProxyControl.ProxyListOverride = null;
            _sysloccodeProxyControl.ProxyListOverrideSeperator = null;
            _sysloccodeProxyControl.ProxyMultiLineTextBox = false;
            _sysloccodeProxyControl.ProxySectionField = COLUMN_SYS_LOC_CODE;
            _sysloccodeProxyControl.ProxySectionName = TABLE_LOCATION;
            _sysloccodeProxyControl.ProxySizeMethod = ProxyControl.SizeMethod.FixedLabel;
            _sysloccodeProxyControl.RadioCheckDisplayText = true;
            _sysloccodeProxyControl.RadioCheckTextAbove = false;
            _sysloccodeProxyControl.ReadOnly = false;
            _sysloccodeProxyControl.Size = new Size(390, 22);
            _sysloccodeProxyControl.TabIndex = 22;
            _sysloccodeProxyControl.ToggleButtonLeftToRightFlow = true;
            // 
            // _wellDiameterProxyControl
            // 
            _wellDiameterProxyControl.EdgeFormat = null;
            _wellDiameterProxyControl.Location = new Point(403, 31);
            _wellDiameterProxyControl.Name = "_wellDiameterProxyControl";
            _wellDiameterProxyControl.ProxyControlSpacing = 5;
            _wellDiameterProxyControl.ProxyControlType = ProxyControl.ControlType.TextBox;
            _wellDiameterProxyControl.ProxyDefaultTextboxWidth = null;
            _wellDiameterProxyControl.ProxyFixedWidth = 100;
            _wellDiameterProxyControl.ProxyLabelOverride = "Well Diameter:";
            _wellDiameterProxyControl.ProxyLayout = ProxyControl.Layout.SideBySide;
            _wellDiameterProxyControl.ProxyListOverride = null;
            _wellDiameterProxyControl.ProxyListOverrideSeperator = null;
            _wellDiameterProxyControl.ProxyMultiLineTextBox = false;
            _wellDiameterProxyControl.ProxySectionField = "value";
            _wellDiameterProxyControl.ProxySectionName = TABLE_HISTORICAL;
            _wellDiameterProxyControl.ProxySizeMethod = ProxyControl.SizeMethod.FixedLabel;
            _wellDiameterProxyControl.RadioCheckDisplayText = true;
            _wellDiameterProxyControl.RadioCheckTextAbove = false;
            _wellDiameterProxyControl.ReadOnly = false;
            _wellDiameterProxyControl.Size = new Size(390, 22);
            _wellDiameterProxyControl.TabIndex = 21;
            _wellDiameterProxyControl.ToggleButtonLeftToRightFlow = true;
            // 
            // _facilityProxyControl
            // 
            _facilityProxyControl.EdgeFormat = null;
            _facilityProxyControl.Location = new Point(403, 3);
            _facilityProxyControl.Name = "_facilityProxyControl";
            _facilityProxyControl.ProxyControlSpacing = 5;
            _facilityProxyControl.ProxyControlType = ProxyControl.ControlType.TextBox;
            _facilityProxyControl.ProxyDefaultTextboxWidth = null;
            _facilityProxyControl.ProxyFixedWidth = 100;
            _facilityProxyControl.ProxyLabelOverride = "";
            _facilityProxyControl.ProxyLayout = ProxyControl.Layout.SideBySide;
            _facilityProxyControl.ProxyListOverride = null;
            _facilityProxyControl.ProxyListOverrideSeperator = null;
            _facilityProxyControl.ProxyMultiLineTextBox = false;
            _facilityProxyControl.ProxySectionField = "facility_code";
            _facilityProxyControl.ProxySectionName = TABLE_FACILITY;
            _facilityProxyControl.ProxySizeMethod = ProxyControl.SizeMethod.FixedLabel;
            _facilityProxyControl.RadioCheckDisplayText = true;
            _facilityProxyControl.RadioCheckTextAbove = false;
            _facilityProxyControl.ReadOnly = false;
            _facilityProxyControl.Size = new Size(390, 22);
            _facilityProxyControl.TabIndex = 20;
            _facilityProxyControl.ToggleButtonLeftToRightFlow = true;
            // 
            // _taskProxyControl
            // 
            _taskProxyControl.EdgeFormat = null;
            _taskProxyControl.Location = new Point(0, 3);
            _taskProxyControl.Name = "_taskProxyControl";
            _taskProxyControl.ProxyControlSpacing = 5;
            _taskProxyControl.ProxyControlType = ProxyControl.ControlType.TextBox;
            _taskProxyControl.ProxyDefaultTextboxWidth = null;
            _taskProxyControl.ProxyFixedWidth = 100;
            _taskProxyControl.ProxyLabelOverride = "";
            _taskProxyControl.ProxyLayout = ProxyControl.Layout.SideBySide;
            _taskProxyControl.ProxyListOverride = null;
            _taskProxyControl.ProxyListOverrideSeperator = null;
            _taskProxyControl.ProxyMultiLineTextBox = false;
            _taskProxyControl.ProxySectionField = COLUMN_TASK_CODE;
            _taskProxyControl.ProxySectionName = TABLE_SLUG;
            _taskProxyControl.ProxySizeMethod = ProxyControl.SizeMethod.FixedLabel;
            _taskProxyControl.RadioCheckDisplayText = true;
            _taskProxyControl.RadioCheckTextAbove = false;
            _taskProxyControl.ReadOnly = false;
            _taskProxyControl.Size = new Size(390, 22);
            _taskProxyControl.TabIndex = 19;
            _taskProxyControl.ToggleButtonLeftToRightFlow = true;
            // 
            // _locationDataSection
            // 
            appearance3.FontData.BoldAsString = "True";
            _locationDataSection.Appearance = appearance3;
            _locationDataSection.DisplayColumns = null;
            _locationDataSection.EdgeFormat = null;
            _locationDataSection.ExpandedSize = new Size(800, 73);
            _locationDataSection.Location = new Point(3, 159);
            _locationDataSection.Name = "_locationDataSection";
            _locationDataSection.NoRowEventHandler = null;
            _locationDataSection.SectionName = "Location_v1";
            _locationDataSection.SectionTitle = "Location Details";
            _locationDataSection.Size = new Size(800, 73);
            _locationDataSection.TabIndex = 112;
            _locationDataSection.Text = "Location Details";
            _locationDataSection.VerticleControlSpacing = 28;
            // 
            // _slugTestDataSection
            // 
            appearance4.FontData.BoldAsString = "True";
            _slugTestDataSection.Appearance = appearance4;
            _slugTestDataSection.DisplayColumns = null;
            _slugTestDataSection.EdgeFormat = null;
            _slugTestDataSection.ExpandedSize = new Size(800, 127);
            _slugTestDataSection.Location = new Point(3, 238);
            _slugTestDataSection.Name = "_slugTestDataSection";
            _slugTestDataSection.NoRowEventHandler = null;
            _slugTestDataSection.SectionName = "slug_test";
            _slugTestDataSection.SectionTitle = "Slug Test Details";
            _slugTestDataSection.Size = new Size(800, 127);
            _slugTestDataSection.TabIndex = 113;
            _slugTestDataSection.Text = "Slug Test Details";
            _slugTestDataSection.VerticleControlSpacing = 28;
            // 
            // ultraExpandableGroupBox1
            // 
            appearance5.FontData.BoldAsString = "True";
            ultraExpandableGroupBox1.Appearance = appearance5;
            ultraExpandableGroupBox1.Controls.Add(ultraExpandableGroupBoxPanel1);
            ultraExpandableGroupBox1.ExpandedSize = new Size(800, 388);
            ultraExpandableGroupBox1.Font = new Font("Microsoft Sans Serif", 8.25F, FontStyle.Regular, GraphicsUnit.Point, 0);
            ultraExpandableGroupBox1.Location = new Point(3, 371);
            ultraExpandableGroupBox1.Name = "ultraExpandableGroupBox1";
            ultraExpandableGroupBox1.Size = new Size(800, 388);
            ultraExpandableGroupBox1.TabIndex = 114;
            ultraExpandableGroupBox1.Text = "Slug Test Results";
            // 
            // ultraExpandableGroupBoxPanel1
            // 
            ultraExpandableGroupBoxPanel1.Controls.Add(_resultUltraGrid);
            ultraExpandableGroupBoxPanel1.Dock = DockStyle.Fill;
            ultraExpandableGroupBoxPanel1.Location = new Point(3, 19);
            ultraExpandableGroupBoxPanel1.Name = "ultraExpandableGroupBoxPanel1";
            ultraExpandableGroupBoxPanel1.Size = new Size(794, 366);
            ultraExpandableGroupBoxPanel1.TabIndex = 0;
            // 
            // _resultUltraGrid
            // 
            appearance6.BackColor = SystemColors.Window;
            appearance6.BorderColor = SystemColors.InactiveCaption;
            _resultUltraGrid.DisplayLayout.Appearance = appearance6;
            _resultUltraGrid.DisplayLayout.BorderStyle = UIElementBorderStyle.Solid;
            _resultUltraGrid.DisplayLayout.CaptionVisible = DefaultableBoolean.False;
            appearance7.BackColor = SystemColors.ActiveBorder;
            appearance7.BackColor2 = SystemColors.ControlDark;
            appearance7.BackGradientStyle = GradientStyle.Vertical;
            appearance7.BorderColor = SystemColors.Window;
            _resultUltraGrid.DisplayLayout.GroupByBox.Appearance = appearance7;
            appearance8.ForeColor = SystemColors.GrayText;
            _resultUltraGrid.DisplayLayout.GroupByBox.BandLabelAppearance = appearance8;
            _resultUltraGrid.DisplayLayout.GroupByBox.BorderStyle = UIElementBorderStyle.Solid;
            appearance9.BackColor = SystemColors.ControlLightLight;
            appearance9.BackColor2 = SystemColors.Control;
            appearance9.BackGradientStyle = GradientStyle.Horizontal;
            appearance9.ForeColor = SystemColors.GrayText;
            _resultUltraGrid.DisplayLayout.GroupByBox.PromptAppearance = appearance9;
            _resultUltraGrid.DisplayLayout.MaxColScrollRegions = 1;
            _resultUltraGrid.DisplayLayout.MaxRowScrollRegions = 1;
            appearance10.BackColor = SystemColors.Window;
            appearance10.ForeColor = SystemColors.ControlText;
            _resultUltraGrid.DisplayLayout.Override.ActiveCellAppearance = appearance10;
            appearance11.BackColor = SystemColors.Highlight;
            appearance11.ForeColor = SystemColors.HighlightText;
            _resultUltraGrid.DisplayLayout.Override.ActiveRowAppearance = appearance11;
            _resultUltraGrid.DisplayLayout.Override.BorderStyleCell = UIElementBorderStyle.Dotted;
            _resultUltraGrid.DisplayLayout.Override.BorderStyleRow = UIElementBorderStyle.Dotted;
            appearance12.BackColor = SystemColors.Window;
            _resultUltraGrid.DisplayLayout.Override.CardAreaAppearance = appearance12;
            appearance13.BorderColor = Color.Silver;
            appearance13.TextTrimming = TextTrimming.EllipsisCharacter;
            _resultUltraGrid.DisplayLayout.Override.CellAppearance = appearance13;
            _resultUltraGrid.DisplayLayout.Override.CellClickAction = CellClickAction.EditAndSelectText;
            _resultUltraGrid.DisplayLayout.Override.CellPadding = 0;
            appearance14.BackColor = SystemColors.Control;
            appearance14.BackColor2 = SystemColors.ControlDark;
            appearance14.BackGradientAlignment = GradientAlignment.Element;
            appearance14.BackGradientStyle = GradientStyle.Horizontal;
            appearance14.BorderColor = SystemColors.Window;
            _resultUltraGrid.DisplayLayout.Override.GroupByRowAppearance = appearance14;
            appearance15.TextHAlignAsString = "Left";
            _resultUltraGrid.DisplayLayout.Override.HeaderAppearance = appearance15;
            _resultUltraGrid.DisplayLayout.Override.HeaderClickAction = HeaderClickAction.SortMulti;
            _resultUltraGrid.DisplayLayout.Override.HeaderStyle = Infragistics.Win.HeaderStyle.WindowsXPCommand;
            appearance16.BackColor = SystemColors.Window;
            appearance16.BorderColor = Color.Silver;
            _resultUltraGrid.DisplayLayout.Override.RowAppearance = appearance16;
            _resultUltraGrid.DisplayLayout.Override.RowSelectors = DefaultableBoolean.True;
            appearance17.BackColor = SystemColors.ControlLight;
            _resultUltraGrid.DisplayLayout.Override.TemplateAddRowAppearance = appearance17;
            _resultUltraGrid.DisplayLayout.ScrollBounds = ScrollBounds.ScrollToFill;
            _resultUltraGrid.DisplayLayout.ScrollStyle = ScrollStyle.Immediate;
            _resultUltraGrid.DisplayLayout.UseFixedHeaders = true;
            _resultUltraGrid.DisplayLayout.ViewStyle = Infragistics.Win.UltraWinGrid.ViewStyle.SingleBand;
            _resultUltraGrid.Location = new Point(3, 3);
            _resultUltraGrid.Name = "_resultUltraGrid";
            _resultUltraGrid.Size = new Size(788, 357);
            _resultUltraGrid.TabIndex = 12;
            _resultUltraGrid.Text = "UltraGrid1";
            _resultUltraGrid.AfterRowsDeleted += _resultUltraGrid_AfterRowsDeleted;
            _resultUltraGrid.AfterRowInsert += _resultUltraGrid_AfterRowInsert;
            _resultUltraGrid.BeforeRowsDeleted += _resultUltraGrid_BeforeRowsDeleted;
            // 
            // _ultraPrintPreviewDialog
            // 
            _ultraPrintPreviewDialog.Document = _edgePrintDocument;
            _ultraPrintPreviewDialog.Name = "_ultraPrintPreviewDialog";
            // 
            // _edgePrintDocument
            // 
            _edgePrintDocument.Control = flowLayoutPanel1;
            _edgePrintDocument.HorazontalPresentationValue = EDGEPrintDocument.HorazontalPresentation.Center;
            _edgePrintDocument.IgnorePanels = false;
            _edgePrintDocument.PageBreakOnControl = false;
            _edgePrintDocument.VerticalPresentationValue = EDGEPrintDocument.VerticalPresentation.Top;
            // 
            // SlugTestForm
            // 
            AutoScaleDimensions = new SizeF(6F, 13F);
            AutoScaleMode = AutoScaleMode.Font;
            ClientSize = new Size(962, 677);
            Controls.Add(SlugTest_Fill_Panel);
            Controls.Add(_SurfaceWaterMonitoring_Toolbars_Dock_Area_Left);
            Controls.Add(_SurfaceWaterMonitoring_Toolbars_Dock_Area_Right);
            Controls.Add(_SurfaceWaterMonitoring_Toolbars_Dock_Area_Bottom);
            Controls.Add(_SurfaceWaterMonitoring_Toolbars_Dock_Area_Top);
            Name = "SlugTestForm";
            Text = "SlugTest";
            ((ISupportInitialize)ultraToolbarsManager1).EndInit();
            SlugTest_Fill_Panel.ResumeLayout(false);
            SlugTest_Fill_Panel.PerformLayout();
            flowLayoutPanel1.ResumeLayout(false);
            flowLayoutPanel1.PerformLayout();
            panel2.ResumeLayout(false);
            panel2.PerformLayout();
            ((ISupportInitialize)_logoPictureBox).EndInit();
            ((ISupportInitialize)_locationUltraExpandableGroupBox).EndInit();
            _locationUltraExpandableGroupBox.ResumeLayout(false);
            ultraExpandableGroupBoxPanel5.ResumeLayout(false);
            ((ISupportInitialize)_locationDataSection).EndInit();
            ((ISupportInitialize)_slugTestDataSection).EndInit();
            ((ISupportInitialize)ultraExpandableGroupBox1).EndInit();
            ultraExpandableGroupBox1.ResumeLayout(false);
            ultraExpandableGroupBoxPanel1.ResumeLayout(false);
            ((ISupportInitialize)_resultUltraGrid).EndInit();
            ResumeLayout(false);
        }

        #endregion
    }
}
