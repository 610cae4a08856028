/*
 * Shows the location parameter records for one selected location, one page per distinct
 * combination of sys_loc_code, parameter_code and measurement_date, with a details section, a
 * filtered results grid and two signature panels. Host events feed UpdateForLocation, which counts
 * the groups with GetLocParamRowsTotal, sets up the navigation control and calls the page-change
 * handler. That handler fetches the group's first row with GetLocParamRowAt and redraws everything
 * through UpdateForm. Almost every path reads _edgeFormat, so Handler_AfterFormatOpened must run
 * first. Per-user layouts, the parameter filter and the signature settings are kept in
 * LocParamFormOptions, which SetupForm rebuilds for each format.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Linq;
using System.Windows.Forms;
using SyreRa.EDP;
using SyreRa.EDGE;
using SyreRa.EDGE.Forms;
using EDGE.CustomForms.Controls;
using EDGE.CustomForms.Helpers;
using Infragistics.Win.UltraWinGrid;
using SyreRa.EDGE.Extra.Controls;
using SyreRa.EDGE.Extra.Helpers;
using Infragistics.Win.UltraWinToolbars;
using EDGE.CustomForms.Forms.Dialogs;
using EDGE.CustomForms.Models;

namespace EDGE.CustomForms.Forms
{
    public partial class LocationParamForm : Form, ITabForm, ITab, ITabFormDataStatus, IFormSnapshot
    {
        /// <summary>
        /// Created on first use and keyed by form type only. SetupForm replaces it with an instance
        /// keyed by form type and format name, so the settings a user sees depend on which format
        /// was opened.
        /// </summary>
        private Model.FormOptions LocParamFormOptions
        {
            get
            {
                if (_locParamFormOptions == null)
                    _locParamFormOptions = new Model.FormOptions(GetType());

                return _locParamFormOptions;
            }
            set { _locParamFormOptions = value; }
        }

        /// <summary>
        /// Built on top of LocParamFormOptions. SetupForm reassigns both properties together so
        /// that signature visibility and names are stored under the same format-specific options.
        /// </summary>
        private SignatureOptions SignatureOptions
        {
            get
            {
                if (_signatureOptions == null)
                    _signatureOptions = new SignatureOptions(LocParamFormOptions, SIGNATURE_1_KEY, SIGNATURE_2_KEY);

                return _signatureOptions;
            }
            set { _signatureOptions = value; }
        }

        /// <summary>
        /// Stored as a user option. A null or empty value means no parameter restriction. A
        /// non-empty value restricts counting, paging and grid filtering, and is used as the
        /// default parameter_code for new rows.
        /// </summary>
        public string ParameterFilter
        {
            get { return LocParamFormOptions.GetUserOption(OPTION_LOC_PARAM_FILTER); }
            set
            {
                LocParamFormOptions.SetUserOption(OPTION_LOC_PARAM_FILTER, value);
            }
        }

        /// <summary>
        /// TABLE_LOCATION_PARAM is the Edd table behind the details section and the grid. It is
        /// also the option key under which the details layout is saved.
        /// </summary>
        private const string TABLE_LOCATION_PARAM = "LocationParameter_v1";
        private const string TABLE_FACILITY = "Facility_ReadOnly";
        private const string TABLE_GROUP_MEMBER = "rt_group_member";

        private const string COLUMN_SYS_LOC_CODE = "sys_loc_code";
        private const string COLUMN_TASK_CODE = "task_code";
        private const string COLUMN_REMARK = "remark";

        private const string COLUMN_PARAM_CODE = "parameter_code";
        private const string COLUMN_MEMBER_CODE = "member_code";
        private const string COLUMN_PARAM_VALUE = "parameter_value";
        private const string COLUMN_MEASUREMENT_DATE = "measurement_date";

        /// <summary>
        /// Option keys for the saved results-grid column layout and for the parameter filter.
        /// </summary>
        private const string OPTION_LOC_PARAM_RESULTS = "LocationParameterResults";
        private const string OPTION_LOC_PARAM_FILTER = "LocationParameterFilter";

        /// <summary>
        /// _locationRow is the single selected location, or null. _locationParamRow is the row of
        /// the page shown now; it is the template for rows added in the grid and the anchor for
        /// Delete.
        /// </summary>
        private DataRow _locationRow;
        private DataRow _locationParamRow;
        private Format _edgeFormat;
        /// <summary>
        /// Location-selection events are ignored while this is false; Handler_AfterTabSelected
        /// picks up the current selection when the tab becomes active.
        /// </summary>
        private bool tabSelected;
        private SignatureOptions _signatureOptions;
        private Model.FormOptions _locParamFormOptions;
        /// <summary>
        /// Ordered list of grid columns to show. While it is empty, UpdateResultTable hides every
        /// column, so the grid looks blank until a layout is loaded or configured.
        /// </summary>
        private Model.SectionColumnList _locParamResultHeaders = new Model.SectionColumnList();

        private const string SIGNATURE_1_KEY = "signature_1";
        private const string SIGNATURE_2_KEY = "signature_2";

        public LocationParamForm()
        {
            InitializeComponent();
        }

        public void Handler_AfterEddClosed(object sender, EventArgsEdd e)
        {
        }

        /// <summary>
        /// The location handlers skip updates while the form is disabled, so this re-enables them
        /// once an EDD is loaded.
        /// </summary>
        public void Handler_AfterEddOpen(object sender, EventArgsEdd e)
        {
            Enabled = true;
        }

        /// <summary>
        /// The format is stored before SetupForm runs because nearly every later method reads
        /// _edgeFormat rather than taking it as a parameter.
        /// </summary>
        public void Handler_AfterFormatOpened(object sender, EventArgsFormat e)
        {
            _edgeFormat = e.Format;
            SetupForm(e.Format);

            // Set the form title if configured.
            if (e.Format.Config != null)
                _titleLabel.Text = e.Format.Config.GetTabCaption(Name);
        }

        public void Handler_AfterLocationFilterChanged(object sender, EventArgsLocationFilter e)
        {
        }

        /// <summary>
        /// Only the active, enabled tab refreshes. Other tabs catch up the next time
        /// Handler_AfterTabSelected fires for them.
        /// </summary>
        public void Handler_AfterLocationSelected(object sender, IApplicationComponentLocationChooser locationChooser)
        {
            if (tabSelected && Enabled)
                UpdateForLocations(locationChooser.GetSelectedLocations());
        }

        /// <summary>
        /// On selection the title switches to the form-title caption, which differs from the tab
        /// caption set when the format opened. The current selection is then reread from the main
        /// location chooser, because location events were ignored while the tab was inactive.
        /// </summary>
        public void Handler_AfterTabSelected(object sender, ITabForm selectedTab)
        {
            if (selectedTab.Equals(this))
            {
                tabSelected = true;
                if (_edgeFormat != null && _edgeFormat.Config != null)
                    _titleLabel.Text = _edgeFormat.Config.GetFormTitleCaption(Name);

                if ((Main.GetInstance().GetLocationChooser().GetSelectedLocations() != null) && Enabled)
                    UpdateForLocations(Main.GetInstance().GetLocationChooser().GetSelectedLocations());
            }
            else if (tabSelected)
                tabSelected = false;
        }

        public void Handler_AfterTaskFilterChanged(object sender, EventArgsTaskFilter e)
        {
        }

        /// <summary>
        /// Clears the location before a new dataset loads. UpdateForLocation(null) reaches
        /// UpdateForm(null, null), which empties and disables the grid, facility box and
        /// signatures.
        /// </summary>
        public void Handler_BeforeEddOpen(object sender, EventArgsEdd e)
        {
            _locationRow = null;
            UpdateForLocation(_locationRow, true);
        }

        public void Handler_BeforeEddSave(object sender, EventArgsEdd e)
        {
        }

        /// <summary>
        /// The signature buttons are hidden only while the modal preview is open, so they do not
        /// appear on paper. PageBreakOnControl stays true after this call.
        /// </summary>
        public void Print()
        {
            _edgePrintDocument.PageBreakOnControl = true;
            ucSignature1.HideButtons(true);
            ucSignature2.HideButtons(true);
            _ultraPrintPreviewDialog.ShowDialog();
            ucSignature1.HideButtons(false);
            ucSignature2.HideButtons(false);
        }

        public Form Form
        {
            get { return this; }
        }

        /// <summary>
        /// Returns a new ToolTip on every call.
        /// </summary>
        public ToolTip GetToolTip()
        {
            return new ToolTip();
        }

        /// <summary>
        /// Renders each group of the location in turn through UpdateForm, then captures the print
        /// document as an image stream. The form is left showing the last group rendered. The
        /// document name is caption, location code and measurement date joined by underscores. A
        /// sys_loc_code that is not a string yields an empty list.
        /// </summary>
        public List<TagMemoryStream> GetStreamsToPrint(DataRow locationRow)
        {
            var streams = new List<TagMemoryStream>();
            if (!locationRow.IsNull(COLUMN_SYS_LOC_CODE))
            {
                if (locationRow[COLUMN_SYS_LOC_CODE] is string sysLocCode)
                {
                    for (int rowNum = 0; rowNum < GetLocParamRowsTotal(locationRow); rowNum++)
                    {
                        var locParamRow = GetLocParamRowAt(locationRow, rowNum);
                        if (locParamRow != null)
                        {
                            UpdateForm(locationRow, locParamRow);
                            string auditFormName = _edgeFormat.Config != null ? _edgeFormat.Config.GetTabCaption(Name) : Name;

                            string docName = $"{auditFormName}_{sysLocCode}_{locParamRow[COLUMN_MEASUREMENT_DATE].ToString()}";

                            ucSignature1.HideButtons(true);
                            ucSignature2.HideButtons(true);
                            TagMemoryStream stream = EDGEPrintDocument.GenerateStream(_edgePrintDocument,
                                OptionsEdge.GetInstance().EdpDefaultImageType, docName);
                            ucSignature1.HideButtons(false);
                            ucSignature2.HideButtons(false);
                            if (stream != null)
                                streams.Add(stream);
                        }
                    }
                }
            }

            return streams;
        }

        public void EvaluateErrorCounter(List<DataRow> tabRows, ref int countErrors)
        {
        }

        public void EvaluateRowCounters(List<DataRow> tabRows, ref int countSpm, ref int countSpmEdd, ref int countEddAdHoc)
        {
        }

        /// <summary>
        /// Returns an empty list, so this tab contributes no rows to the caller's tab-row
        /// evaluations.
        /// </summary>
        public List<DataRow> GetTabDataRows(List<Task> tasks, DataRow locationRow)
        {
            return new List<DataRow>();
        }

        /// <summary>
        /// Only a selection of exactly one location is displayed. A null, empty or multi-location
        /// selection clears the form.
        /// </summary>
        private void UpdateForLocations(List<DataRow> locations)
        {
            DataRow location = null;

            if (locations != null && locations.Count == 1)
                location = locations[0];

            UpdateForLocation(location);
        }

        /// <summary>
        /// Resets the current page and then sets up paging for the location. With no usable
        /// location it clears the form. The navigator is shown only for more than one group.
        /// displayFirst picks page 1, otherwise the last page. For example, 3 groups with
        /// displayFirst false gives Reset(3) and then index 2. With 0 groups, GetLocParamRowAt
        /// returns null, so the form shows the location with an empty, disabled grid.
        /// </summary>
        private void UpdateForLocation(DataRow location, bool displayFirst = true)
        {
            _locationParamRow = null;
            _locationRow = location;

            if (location != null && !location.IsNull(COLUMN_SYS_LOC_CODE))
            {
                int rowCount = GetLocParamRowsTotal(location);
                _pageNavigationControl.Visible = rowCount > 1;
                _pageNavigationControl.PageTotal = rowCount;
                int goTo = displayFirst ? 1 : rowCount;
                _pageNavigationControl.Reset(goTo);
                // Called directly so that the page loads whether or not Reset itself raises
                // PageChange.
                _pageNavigationControl_PageChange(this, new NavigationControl.PageChangeEventArgs(goTo));
            }
            else
                UpdateForm(null, null);
        }

        /// <summary>
        /// Redraws the whole form for one location and page row. Either argument may be null.
        /// </summary>
        private void UpdateForm(DataRow locationRow, DataRow locationParamRow)
        {
            bool locationParamExist = locationParamRow != null;

            // Update the form.
            UpdateStaticFormFields(locationParamExist);
            _locParamDataSection.UpdateForRecord(locationParamRow);
            UpdateResultTable(locationParamRow);

            // Signatures are enabled whenever a location is given, even with no page row; in that
            // case they fall back to the fixed names below.
            ucSignature1.Enabled = ucSignature2.Enabled = (locationRow != null);
            if (locationRow != null && locationParamRow != null)
            {
                // Per-page signature names come from the measurement date text with '/', spaces
                // and ':' removed. For example, "12/31 10:05" becomes
                // LOC_PARAM_12311005_SIGNATURE, so each group keeps its own signatures.
                ucSignature1.SignatureName = $"LOC_PARAM_{locationParamRow[COLUMN_MEASUREMENT_DATE].ToString().Replace("/", string.Empty).Replace(" ", string.Empty).Replace(":", string.Empty)}_SIGNATURE";
                ucSignature2.SignatureName = $"LOC_PARAM_{locationParamRow[COLUMN_MEASUREMENT_DATE].ToString().Replace("/", string.Empty).Replace(" ", string.Empty).Replace(":", string.Empty)}_SIGNATURE_2";
            }
            else
            {
                ucSignature1.SignatureName = "LOC_PARAM_SIGNATURE";
                ucSignature2.SignatureName = "LOC_PARAM_SIGNATURE_2";
            }
            ucSignature1.DataRow = ucSignature2.DataRow = locationRow;
        }

        /// <summary>
        /// The facility box is filled only when a page row exists. The last non-comment row of
        /// Facility_ReadOnly wins.
        /// </summary>
        private void UpdateStaticFormFields(bool enableFields)
        {
            // Update facility box-------------------------------
            DataRow facilityRow = null;
            if (enableFields && _edgeFormat.Edd.Tables.Contains(TABLE_FACILITY))
            {
                var eddTable = _edgeFormat.Edd.Tables[TABLE_FACILITY] as EddTable;
                foreach (DataRow row in eddTable.Rows)
                {
                    if (!eddTable.IsCommentRow(row))
                        facilityRow = row;
                }
            }

            // The assignment inside the condition also disables the proxy control whenever no
            // facility row was found.
            if (_facilityProxyControl.Enabled = (facilityRow != null))
                _facilityProxyControl.DisplayRow(facilityRow);
            else
                _facilityProxyControl.Reset();
        }

        /// <summary>
        /// Unbinding first clears the previous binding and filters, so with no page row the grid
        /// stays empty and ends up disabled.
        /// </summary>
        private void UpdateResultTable(DataRow locationParamRow)
        {
            _resultUltraGrid.DataSource = null;
            _resultUltraGrid.DataBind();

            if (locationParamRow != null)
            {
                _resultUltraGrid.DisplayLayout.Override.WrapHeaderText = Infragistics.Win.DefaultableBoolean.True;
                _resultUltraGrid.DisplayLayout.Bands[0].ColHeaderLines = 2;
                _resultUltraGrid.DisplayLayout.Override.CellMultiLine = Infragistics.Win.DefaultableBoolean.True;
                _resultUltraGrid.DisplayLayout.Override.RowSizing = RowSizing.AutoFree;
                _resultUltraGrid.DisplayLayout.Override.DefaultRowHeight = 30;
                // update data source
                _resultUltraGrid.DataSource = _edgeFormat.Edd.Tables[TABLE_LOCATION_PARAM];
                _resultUltraGrid.DataBind();
                
                // Apply filter.
                _resultUltraGrid.DisplayLayout.Bands[0].ColumnFilters.ClearAllFilters();
                // The location filter is always applied. The parameter and date filters are added
                // only when their values are non-empty.
                _resultUltraGrid.DisplayLayout.Bands[0].ColumnFilters[COLUMN_SYS_LOC_CODE].FilterConditions.Add(FilterComparisionOperator.Equals, locationParamRow[COLUMN_SYS_LOC_CODE]);
                // param filter
                if (!string.IsNullOrEmpty(ParameterFilter))
                {
                    _resultUltraGrid.DisplayLayout.Bands[0].ColumnFilters[COLUMN_PARAM_CODE].FilterConditions.Add(FilterComparisionOperator.Equals, ParameterFilter);
                    // Adds a drop-down of allowed values for parameter_value when the filtered
                    // parameter has one configured.
                    ApplyParamValueType(_edgeFormat, ParameterFilter);
                }

                // measurement date filter
                if (!string.IsNullOrEmpty(locationParamRow[COLUMN_MEASUREMENT_DATE].ToString()))
                {
                    // Compares the date as text. An empty date adds no filter, so every date for
                    // that location and parameter is listed.
                    _resultUltraGrid.DisplayLayout.Bands[0].ColumnFilters[COLUMN_MEASUREMENT_DATE].FilterConditions.Add(FilterComparisionOperator.Equals, locationParamRow[COLUMN_MEASUREMENT_DATE].ToString());
                }

                // The fixed add row on top is where readings are entered.
                // ResultUltraGrid_AfterRowInsert fills in the new row from the current page.
                _resultUltraGrid.DisplayLayout.Override.AllowAddNew = AllowAddNew.FixedAddRowOnTop;

                foreach (var column in _resultUltraGrid.DisplayLayout.Bands[0].Columns)
                {
                    // Visibility and order follow _locParamResultHeaders. A column not in the list
                    // is hidden and gets index -1. A listed column takes its caption from the
                    // entry at its index. For example, with headers [parameter_code,
                    // parameter_value], parameter_value shows second.
                    column.Hidden = !_locParamResultHeaders.Exists(x => x.ColumnName.Equals(column.Key));

                    column.Header.VisiblePosition = _locParamResultHeaders.FindIndex(x => x.ColumnName.Equals(column.Key));
                    if (!column.Hidden)
                        column.Header.Caption = _locParamResultHeaders[column.Header.VisiblePosition].DisplayName;

                    // The fixed width is only a starting point; ResizeAllColumns then scales all
                    // visible columns to fit the grid.
                    column.Width = 350;
                }

                _resultUltraGrid.DisplayLayout.AutoFitStyle = AutoFitStyle.ResizeAllColumns;
            }

            _resultUltraGrid.Enabled = (locationParamRow != null);
        }

        /// <summary>
        /// Looks up the parameter as an spm_activity member in rt_group_member. If its remark
        /// contains a comma, the trimmed text after the last comma names an enum list. For example,
        /// a remark of "x, y, levels" gives "levels". Quotes are doubled for DataTable.Select.
        /// </summary>
        private void ApplyParamValueType(Format edgeFormat, string filter)
        {
            if (_edgeFormat.Rvf.Tables.Contains(TABLE_GROUP_MEMBER))
            {
                var row = _edgeFormat.Rvf.Tables[TABLE_GROUP_MEMBER].Select($"{COLUMN_MEMBER_CODE} = '{filter.Replace("'", "''")}' and member_type='spm_activity'").FirstOrDefault();

                if (row != null && !row.IsNull(COLUMN_REMARK) && row[COLUMN_REMARK].ToString().Contains(','))
                {                   
                    var remarkItems = row[COLUMN_REMARK].ToString().Split(',');
                    var valueLists = EnumSettingsHelper.GetEnumValueList(edgeFormat, remarkItems[remarkItems.Length - 1].Trim());
                    if (valueLists != null)
                    {
                        var valueList = new Infragistics.Win.ValueList();
                        foreach (string item in valueLists)
                        {
                            valueList.ValueListItems.Add(item);
                        }
                        _resultUltraGrid.DisplayLayout.Bands[0].Columns[COLUMN_PARAM_VALUE].ValueList = valueList;
                    }
                }
            }
        }

        /// <summary>
        /// Page numbers are 1-based, so page 1 maps to index 0 of the distinct groups.
        /// </summary>
        private void _pageNavigationControl_PageChange(object sender, NavigationControl.PageChangeEventArgs e)
        {
            _locationParamRow = GetLocParamRowAt(_locationRow, e.PageNumber - 1);
            UpdateForm(_locationRow, _locationParamRow);
        }

        private void SetupForm(Format format)
        {
            // Options are rebuilt for this format name, and signature options are rebuilt on top
            // of them, so every later read and write uses this format's settings.
            LocParamFormOptions = new Model.FormOptions(GetType(), format.FormatName);
            SignatureOptions = new SignatureOptions(LocParamFormOptions, SIGNATURE_1_KEY, SIGNATURE_2_KEY);

            // Setup the ultraToolbarsManager settings and tools.
            ultraToolbarsManager1.ToolbarSettings.AllowCustomize = Infragistics.Win.DefaultableBoolean.False;

            var signatureToolPanel1 = ultraToolbarsManager1.Tools["signature_panel_1"] as StateButtonTool;
            var signatureToolPanel2 = ultraToolbarsManager1.Tools["signature_panel_2"] as StateButtonTool;

            // Each chained assignment sets the toolbar state and the panel visibility from the
            // same saved value.
            signatureToolPanel1.Checked = ultraExpandableGroupBox1.Visible = SignatureOptions.Signature1Visable;
            signatureToolPanel2.Checked = ultraExpandableGroupBox3.Visible = SignatureOptions.Signature2Visable;

            ucSignature1.RefreshSig();
            ucSignature2.RefreshSig();

            var sigNameTool1 = ultraToolbarsManager1.Tools["signature_name_1"] as TextBoxTool;
            var sigNameTool2 = ultraToolbarsManager1.Tools["signature_name_2"] as TextBoxTool;

            sigNameTool1.Text = ultraExpandableGroupBox1.Text = SignatureOptions.Signature1Name;
            // These keys are only an initial value. UpdateForm replaces the names with page-based
            // names whenever a location is shown.
            ucSignature1.SignatureName = SignatureOptions.Signature1Key;
            sigNameTool2.Text = ultraExpandableGroupBox3.Text = SignatureOptions.Signature2Name;
            ucSignature2.SignatureName = SignatureOptions.Signature2Key;
            ucSignature1.EDGEFormat = ucSignature2.EDGEFormat = format;

            // [End] Signature
            
            // Setup the sections.
            var dataSection = LocParamFormOptions.GetUserOption(TABLE_LOCATION_PARAM);
            DataSection section = null;
            // If no saved layout parses, the section keeps its designer title and null
            // DisplayColumns. SetupControl still runs in either case.
            if (DataSection.Parse(dataSection, out section))
            {
                _locParamDataSection.SectionTitle = section.DisplayName;
                _locParamDataSection.DisplayColumns = section.Columns;
            }
            _locParamDataSection.EdgeFormat = format;
            _locParamDataSection.SetupControl(true);

            // If parsing fails, _locParamResultHeaders keeps its previous value, which is empty on
            // first load.
            if (DataSection.Parse(LocParamFormOptions.GetUserOption(OPTION_LOC_PARAM_RESULTS), out section))
            {
                ultraExpandableGroupBox2.Text = section.DisplayName;
                _locParamResultHeaders = section.Columns;
            }

            var locParamFilter = LocParamFormOptions.GetUserOption(OPTION_LOC_PARAM_FILTER);

            //Setup which logo is displayed if there are more than one
            Helpers.Forms.SetupLogoPictureBox(format, _logoPictureBox);
        }

        /// <summary>
        /// Handles toolbar clicks by lowercase key. The fixed keys map to host actions or local
        /// methods. All other keys go through the default branch, where only signature tools, the
        /// filter tool and the two layout tools have an effect.
        /// </summary>
        private void UltraToolbarsManagerToolClick(object sender, ToolClickEventArgs e)
        {
            var key = e.Tool.Key.ToLower();
            switch (key)
            {
                case "max_restore":
                    Main.GetInstance().MaximizeRestore();
                    break;
                case "save":
                    Main.GetInstance().SaveExistingEdd();
                    break;
                case "new":
                    CreateNewRecord();
                    break;
                case "delete":
                    Delete();
                    break;
                case "print":
                    Print();
                    break;
                default:
                    var lowerKey = e.Tool.Key.ToLower();
                    // signature_panel_1 toggles the first panel. Any other suffix toggles the
                    // second. The checked state is saved along with the visibility.
                    if (lowerKey.StartsWith("signature_panel_"))
                    {
                        // Toggle signature panels
                        var visibilityTool = e.Tool as StateButtonTool;
                        if (visibilityTool != null)
                        {
                            if (lowerKey.Equals("signature_panel_1"))
                                SignatureOptions.Signature1Visable = ultraExpandableGroupBox1.Visible = visibilityTool.Checked;
                            else
                                SignatureOptions.Signature2Visable = ultraExpandableGroupBox3.Visible = visibilityTool.Checked;
                        }
                    }
                    else if (lowerKey.StartsWith("signature_name"))
                    {
                        // toggle signature names
                        var textTool = e.Tool as TextBoxTool;
                        if (textTool != null)
                        {
                            // Edited text becomes both the panel title and the saved signature
                            // name.
                            if (lowerKey.Equals("signature_name_1"))
                                ultraExpandableGroupBox1.Text = key = SignatureOptions.Signature1Name = textTool.Text;
                            else
                                ultraExpandableGroupBox3.Text = key = SignatureOptions.Signature2Name = textTool.Text;
                        }
                    }
                    else if (string.Compare(lowerKey, "filter", true) == 0)
                    {
                        // The current filter is the dialog's default. Codes from
                        // rt_location_param_type, when that table exists, are offered as choices.
                        var theFilter = LocParamFormOptions.GetUserOption(OPTION_LOC_PARAM_FILTER);
                        List<string> rtLocationParams = new List<string>();
                        if (_edgeFormat.Rvf.Tables.Contains("rt_location_param_type"))
                        {
                            rtLocationParams = _edgeFormat.Rvf.Tables["rt_location_param_type"].AsEnumerable().Select(row => row["param_code"].ToString()).ToList();
                        }
                        string theResult = string.Empty;
                        // Only OK saves. The view then reloads from page 1, because the filter
                        // changes the group count and order.
                        if (DialogResult.OK == InputDialog.Show(this, "Please enter a new filter", "Parameter filter", theFilter, rtLocationParams, out theResult))
                        {
                            ParameterFilter = theResult;
                            UpdateForLocation(_locationRow);
                        }
                    }
                    else
                    {
                        // Check if we are toggling the location details settings.
                        var dataSection = string.Empty;
                        List<string> additionalColumns = new List<string>();
                        // "grid" edits the results column layout. "slug_test" edits the details
                        // layout and passes parameter_value and parameter_code as additional
                        // columns. Other keys leave dataSection empty and do nothing.
                        if (string.Compare(e.Tool.Key, "grid", true) == 0)
                            dataSection = OPTION_LOC_PARAM_RESULTS;
                        else if (string.Compare(e.Tool.Key, "slug_test", true) == 0)
                        {
                            dataSection = TABLE_LOCATION_PARAM;
                            additionalColumns = new List<string> { COLUMN_PARAM_VALUE, COLUMN_PARAM_CODE };
                        }
                        if (!string.IsNullOrEmpty(dataSection))
                        {
                            var rawSection = LocParamFormOptions.GetUserOption(dataSection);
                            DataSection section = null;
                            // With no valid saved layout, editing starts from a blank section
                            // whose display name is the option key.
                            if (!DataSection.Parse(rawSection, out section))
                                section = new DataSection { SectionName = TABLE_LOCATION_PARAM, DisplayName = dataSection };

                            var frmSetupGrid = new DataSectionForm(_edgeFormat, section, additionalColumns, false);
                            if (DialogResult.OK == frmSetupGrid.ShowDialog())
                            {
                                var newSection = frmSetupGrid.Section;
                                LocParamFormOptions.SetUserOption(dataSection, newSection.ToString());
                                // The results layout takes effect on the reload below, while the
                                // details section is refreshed in place.
                                if (dataSection == OPTION_LOC_PARAM_RESULTS)
                                    _locParamResultHeaders = newSection.Columns;
                                else
                                {
                                    _locParamDataSection.SectionTitle = newSection.DisplayName;
                                    _locParamDataSection.DisplayColumns = newSection.Columns;
                                    _locParamDataSection.RefreshControl();
                                }

                                UpdateForLocation(_locationRow);
                            }
                        }
                    }
                    break;
            }
        }

        private void CreateNewRecord()
        {
            Task gTask;
            // Nothing is created unless CheckLocationTask passes for the current location.
            if (Helpers.Forms.CheckLocationTask(_edgeFormat, _locationRow, out gTask, false))
            {
                // Create new record.
                var newLocParamRow = _edgeFormat.Edd.Tables[TABLE_LOCATION_PARAM].NewRow();

                SetupNewRow(newLocParamRow);

                // set default values
                newLocParamRow[COLUMN_MEASUREMENT_DATE] = DateTime.Now.ToString("g");
                newLocParamRow["minutes"] = 0;

                _edgeFormat.Edd.Tables[TABLE_LOCATION_PARAM].Rows.Add(newLocParamRow);

                UpdateForLocation(_locationRow, false);
            }
        }

        /// <summary>
        /// Cancelling stops the toolbar list from dropping down, so users cannot show or hide
        /// toolbars.
        /// </summary>
        private void ultraToolbarsManager1_BeforeToolbarListDropdown(object sender, BeforeToolbarListDropdownEventArgs e)
        {
            e.Cancel = true;
        }

        /// <summary>
        /// Fills a row added through the grid. Defaults are applied first; then every
        /// details-section column is copied from the current page row so the reading joins the same
        /// group. Columns whose names start with measurement_date copy measurement_date itself. The
        /// grid is enabled only when a page row exists, so _locationParamRow is set here.
        /// </summary>
        private void ResultUltraGrid_AfterRowInsert(object sender, RowEventArgs e)
        {
            if (e.Row != null && e.Row.ListObject != null && e.Row.ListObject is DataRowView)
            {
                var theDataRowView = e.Row.ListObject as DataRowView;
                SetupNewRow(theDataRowView.Row);

                foreach (Model.SectionColumn column in _locParamDataSection.DisplayColumns)
                {
                    if (column.ColumnName.StartsWith(COLUMN_MEASUREMENT_DATE))
                        theDataRowView[COLUMN_MEASUREMENT_DATE] = _locationParamRow[COLUMN_MEASUREMENT_DATE];
                    else
                        theDataRowView[column.ColumnName] = _locationParamRow[column.ColumnName];
                }

                // minutes takes the row's position in the grid.
                theDataRowView["minutes"] = e.Row.Index;
            }
        }

        /// <summary>
        /// Fills only columns whose value prints as empty, including DBNull. Configured defaults
        /// that are not strings are ignored because of the as cast. Location, parameter and task
        /// are written afterwards, so they always override any defaults.
        /// </summary>
        private void SetupNewRow(DataRow newLocParamRow)
        {
            // set default values
            foreach (DataColumn column in newLocParamRow.Table.Columns)
            {
                if (string.IsNullOrEmpty(newLocParamRow[column].ToString()))
                {
                    var defaultValue = _edgeFormat.Config.GetColumnDefaultValue(
                        newLocParamRow.Table.TableName, column.ColumnName) as string;
                    if (!string.IsNullOrEmpty(defaultValue))
                        newLocParamRow[column] = defaultValue;
                }
            }

            // setup values
            newLocParamRow[COLUMN_SYS_LOC_CODE] = _locationRow[COLUMN_SYS_LOC_CODE];
            // A set parameter filter becomes the new row's parameter_code, so the row stays
            // visible under the active filter.
            if (!string.IsNullOrEmpty(ParameterFilter))
                newLocParamRow[COLUMN_PARAM_CODE] = ParameterFilter;

            var gTask = Main.GetInstance().GetTaskChooser().GetTask();
            newLocParamRow[COLUMN_TASK_CODE] = gTask != null ? gTask.TaskCode : DBNull.Value;
        }

        private void Delete()
        {
            // Removes every row of the current group, not only the displayed row: the same
            // location, the same parameter and, when it is set, the same measurement date. With an
            // empty date, all dates of that parameter go. Select returns an array, so removing
            // inside the loop is fine.
            if (_locationParamRow != null && MessageBox.Show("Delete records?", "Are you sure?", MessageBoxButtons.YesNo) == DialogResult.Yes)
            {
                var filter = $"{COLUMN_SYS_LOC_CODE} = '{_locationParamRow[COLUMN_SYS_LOC_CODE].ToString().Replace("'", "''")}' and {COLUMN_PARAM_CODE} = '{_locationParamRow[COLUMN_PARAM_CODE].ToString().Replace("'", "''")}'{(!string.IsNullOrEmpty(_locationParamRow[COLUMN_MEASUREMENT_DATE].ToString()) ? $" and {COLUMN_MEASUREMENT_DATE} = '{_locationParamRow[COLUMN_MEASUREMENT_DATE].ToString().Replace("'", "''")}'" : string.Empty) }";
                foreach (var row in _edgeFormat.Edd.Tables[TABLE_LOCATION_PARAM].Select(filter))
                {
                    _edgeFormat.Edd.Tables[TABLE_LOCATION_PARAM].Rows.Remove(row);
                }

                UpdateForLocation(_locationRow, true);
            }
        }

        /// <summary>
        /// Counts distinct location, parameter and date combinations for the location. Anonymous
        /// types compare by value, so duplicates merge. For example, rows (A,pH,d1), (A,pH,d1) and
        /// (A,Temp,d1) give 2, or 1 with the filter "pH".
        /// </summary>
        private int GetLocParamRowsTotal(DataRow locationRow)
        {
            var locationParams = 0;
            if (!string.IsNullOrEmpty(ParameterFilter))
            {
                locationParams = (from row in _edgeFormat.Edd.Tables[TABLE_LOCATION_PARAM].AsEnumerable()
                                  select new
                                  {
                                      sysLocCode = row.Field<string>(COLUMN_SYS_LOC_CODE),
                                      paramCode = row.Field<string>(COLUMN_PARAM_CODE),
                                      date = row.Field<string>(COLUMN_MEASUREMENT_DATE),
                                  } into x
                                  where x.sysLocCode == locationRow[COLUMN_SYS_LOC_CODE].ToString()
                                  && x.paramCode == ParameterFilter
                                  select x).Distinct().Count();
            }
            else
                locationParams =
                    (from row in _edgeFormat.Edd.Tables[TABLE_LOCATION_PARAM].AsEnumerable()
                     select new
                     {
                         sysLocCode = row.Field<string>(COLUMN_SYS_LOC_CODE),
                         paramCode = row.Field<string>(COLUMN_PARAM_CODE),
                         date = row.Field<string>(COLUMN_MEASUREMENT_DATE),
                     }
                    into x
                     where x.sysLocCode == locationRow[COLUMN_SYS_LOC_CODE].ToString()
                     select x).Distinct().Count();

            return locationParams;
        }

        /// <summary>
        /// Uses the same query as GetLocParamRowsTotal, so a page index maps to the same group
        /// order, which is the order of first appearance in the table. Returns null when the index
        /// is past the end.
        /// </summary>
        private DataRow GetLocParamRowAt(DataRow locationRow, int index)
        {
            DataRow returnRow = null;
            if (!string.IsNullOrEmpty(ParameterFilter))
            {
                var locationParam = (from row in _edgeFormat.Edd.Tables[TABLE_LOCATION_PARAM].AsEnumerable()
                                     select new
                                     {
                                         sysLocCode = row.Field<string>(COLUMN_SYS_LOC_CODE),
                                         paramCode = row.Field<string>(COLUMN_PARAM_CODE),
                                         date = row.Field<string>(COLUMN_MEASUREMENT_DATE),
                                     } into x
                                     where x.sysLocCode == locationRow[COLUMN_SYS_LOC_CODE].ToString()
                                     && x.paramCode == ParameterFilter
                                     select x).Distinct().Skip(index).FirstOrDefault();

                if (locationParam != null)
                {
                    // using t.loc_code and param and date
                    var filter = $"{COLUMN_SYS_LOC_CODE} = '{locationParam.sysLocCode.Replace("'", "''")}' and {COLUMN_PARAM_CODE} = '{locationParam.paramCode.Replace("'", "''")}'{(locationParam.date != null ? $" and {COLUMN_MEASUREMENT_DATE} = '{locationParam.date.Replace("'", "''")}'" : string.Empty) }";
                    var theRows = _edgeFormat.Edd.Tables[TABLE_LOCATION_PARAM].Select(filter);
                    if (theRows.Length > 0)
                        returnRow = theRows[0];
                }
            }
            else
            {
                var locationParam = (from row in _edgeFormat.Edd.Tables[TABLE_LOCATION_PARAM].AsEnumerable()
                                     select new
                                     {
                                         sysLocCode = row.Field<string>(COLUMN_SYS_LOC_CODE),
                                         paramCode = row.Field<string>(COLUMN_PARAM_CODE),
                                         date = row.Field<string>(COLUMN_MEASUREMENT_DATE),
                                     } into x
                                     where x.sysLocCode == locationRow[COLUMN_SYS_LOC_CODE].ToString()
                                     select x).Distinct().Skip(index).FirstOrDefault();

                if (locationParam != null)
                {
                     // using t.loc_code and param and date
                    var filter = $"{COLUMN_SYS_LOC_CODE} = '{locationParam.sysLocCode.Replace("'", "''")}'{(locationParam.paramCode!=null?$" and {COLUMN_PARAM_CODE} = '{locationParam.paramCode.Replace("'", "''")}'":string.Empty)}{(locationParam.date != null ? $" and {COLUMN_MEASUREMENT_DATE} = '{locationParam.date.Replace("'", "''")}'" : string.Empty)}";
                    var theRows = _edgeFormat.Edd.Tables[TABLE_LOCATION_PARAM].Select(filter);
                    if (theRows.Length > 0)
                        returnRow = theRows[0];
                }
            }

            return returnRow;
        }

        private void _resultUltraGrid_SizeChanged(object sender, EventArgs e)
        {
        }

        /// <summary>
        /// Maps the interface property to the control's Enabled, which the location handlers check.
        /// </summary>
        bool ITabForm.Enabled
        {
            get { return Enabled; }
            set { Enabled = value; }
        }

        /// <summary>
        /// Returns the control Name, which is also the key for the caption lookups in Config.
        /// </summary>
        string ITab.Name
        {
            get { return Name; }
        }

    }
}
