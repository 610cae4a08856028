/*
 * A Windows Forms tab for viewing and editing water-level readings held in the EDD dataset of the
 * current EDGE Format. It pages through WaterLevel_v1 rows for the chosen locations, plus
 * scheduled ActivitySPM_v1 rows for locations with no reading yet. For each page it fills the
 * water-level, general and task sections, the activity controls, the message panel and the
 * signatures. Host events set the form up once through SetupForm, which needs the Format stored by
 * Handler_AfterFormatOpened, and later call the UpdateForm overloads. Those overloads build the
 * row list with GetLocFilteredWaterLevelRows and then display one row through
 * UpodateForWaterLevelRow, which reads the shared _edgeFormat, _waterLevelRow and WaterFormOptions
 * state.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using System.Windows.Forms;
using SyreRa.EDGE;
using SyreRa.EDGE.Forms;
using System.Data;
using SyreRa.EDGE.Extra.Helpers;
using EDGE.CustomForms.Helpers;
using EDGE.CustomForms.Controls;
using SyreRa.EDGE.Extra.Controls;
using System.Drawing;
using System.Drawing.Imaging;
using EDGE.CustomForms.Forms.Dialogs;
using Infragistics.Win.UltraWinToolbars;
using SyreRa.EDGE.Helpers;
using EDGE.CustomForms.Model;
using Infragistics.Win;
using Infragistics.Win.UltraWinEditors;

namespace EDGE.CustomForms.Forms
{
    public partial class WaterLevelForm : Form, ITabForm, ITab, ITabFormDataStatus, IFormSnapshot
    {
        #region WaterLevelRow
        /// <summary>
        /// Pairs a data row with where it came from, so every display and edit path can tell a real
        /// reading from a scheduled placeholder.
        /// </summary>
        public class WaterLevelRow
        {
            public DataRow Row { get; private set; }
            public bool SPM { get; private set; }

            /// <summary>
            /// spm is true for rows read from ActivitySPM_v1 and false for rows of WaterLevel_v1,
            /// as GetWaterLevelRows builds them.
            /// </summary>
            public WaterLevelRow(DataRow dr, bool spm)
            {
                Row = dr;
                SPM = spm;
            }
        }
        #endregion

        #region constants
        const string TABLE_WATER_LEVEL = "WaterLevel_v1";
        /// <summary>
        /// Scheduled activity table; rows whose activity_code equals WATER_LEVEL_SECTION_KEY stand
        /// in for readings that have not been taken yet.
        /// </summary>
        const string TABLE_SPM_WATER_LEVEL = "ActivitySPM_v1";
        const string TABLE_LOCATION = "Location_v1";
        const string TABLE_TASK = "Task_v1";

        const string COLUMN_TASK = "task_code";
        const string COLUMN_MEASURED_BY = "measured_by";
        const string COLUMN_MEASURED_DATE = "measurement_date";
        const string COLUMN_ACTIVITY_TYPE = "activity_type";
        const string COLUMN_STATUS_MESSAGE = "status_message";
        const string COLUMN_SYS_LOC_CODE = "sys_loc_code";
        const string COLUMN_ACTIVITY_CODE = "activity_code";
        /// <summary>
        /// Task column in the scheduled table; it maps onto task_code when a placeholder is shown
        /// or when a new reading is created from one.
        /// </summary>
        const string COLUMN_SPM_TASK = "scheduled_task_code";
        const string COLUMN_RANK = "rank";
        const string COLUMN_RECORD_OWNER = "record_owner";
        const string COLUMN_LOCATION_SORT = "rank";

        /// <summary>
        /// Key under which the user's font size is saved in WaterFormOptions.
        /// </summary>
        const string OPTION_KEY_FONT = "font_size";
        const string SIGNATURE_1_KEY = "signature_1";
        const string SIGNATURE_2_KEY = "signature_2";

        /// <summary>
        /// Section keys name the user options that hold each section's chosen columns.
        /// WATER_LEVEL_SECTION_KEY is also the activity_code value that GetWaterLevelRows matches
        /// in the scheduled table.
        /// </summary>
        const string WATER_LEVEL_GENERAL_SECTION_KEY = "WATER_LEVEL_GENERAL";
        const string TASK_GENERAL_SECTION_KEY = "TASK";
        const string WATER_LEVEL_SECTION_KEY = "WATER_LEVEL";
        const string ACTIVITIES_SECTION_KEY = "ACTIVITIES";

        /// <summary>
        /// Typed null passed to UpdateForm so that the DataRow overload runs and the form is
        /// blanked: zero pages and no current row.
        /// </summary>
        const DataRow NULL_DATA_ROW = null;
        #endregion

        #region Class Fields
        /// <summary>
        /// Set by Handler_AfterFormatOpened. Nearly every method reads it, so none of them should
        /// run before a format has been opened.
        /// </summary>
        Format _edgeFormat;
        /// <summary>
        /// The reading currently on screen; null when the filtered list is empty or the form has
        /// been blanked.
        /// </summary>
        WaterLevelRow _waterLevelRow;
        /// <summary>
        /// True while this tab is the selected one. The location handlers skip their refresh when
        /// it is false.
        /// </summary>
        bool tabSelected;
        bool updatingHistorical;
        SignatureOptions _signatureOptions;
        FormOptions _waterFormOptions;
        #endregion

        #region properties
        /// <summary>
        /// Created lazily from the form type alone. SetupForm replaces it with an instance keyed by
        /// the format name as well, so options saved before setup and after setup live under
        /// different keys.
        /// </summary>
        FormOptions WaterFormOptions
        {
            get { if (_waterFormOptions == null) { _waterFormOptions = new FormOptions(GetType()); } return _waterFormOptions; }
            set { _waterFormOptions = value; }
        }

        /// <summary>
        /// Wraps WaterFormOptions, so it must be rebuilt whenever that object is replaced, as
        /// SetupForm does.
        /// </summary>
        SignatureOptions SignatureOptions
        {
            get { if (_signatureOptions == null) { _signatureOptions = new SignatureOptions(WaterFormOptions, SIGNATURE_1_KEY, SIGNATURE_2_KEY); } return _signatureOptions; }
            set { _signatureOptions = value; }
        }

        public Int32 FontSize
        {
            // Falls back to 10 when the option is missing or not an integer. For example, a stored
            // "12" gives 12 and a stored "abc" gives 10.
            get
            {
                var fontsize = WaterFormOptions.GetUserOption(OPTION_KEY_FONT);
                Int32 size = 0;
                if (!string.IsNullOrEmpty(fontsize) && Int32.TryParse(fontsize, out size))
                {
                    return size;
                }

                return 10;
            }
            set
            {
                WaterFormOptions.SetUserOption(OPTION_KEY_FONT, value.ToString());
            }
        }
        #endregion

        /// <summary>
        /// Ensures SetupForm runs once: on whichever comes first of the format opening while
        /// visible, or the tab being selected while visible.
        /// </summary>
        private bool _firstLoad = true;

        #region constructors
        public WaterLevelForm()
        {
            InitializeComponent();
        }
        #endregion

        #region handlers
        public void Handler_AfterEddClosed(object sender, EventArgsEdd e)
        {

        }

        /// <summary>
        /// Re-enables the form when an EDD opens. The location handlers and the location filter
        /// both check Enabled.
        /// </summary>
        public void Handler_AfterEddOpen(object sender, EventArgsEdd e)
        {
            Enabled = true;
        }

        /// <summary>
        /// Stores the format first, so that a deferred setup in Handler_AfterTabSelected can use it
        /// if the form is not visible yet.
        /// </summary>
        public void Handler_AfterFormatOpened(Object sender, EventArgsFormat e)
        {
            _edgeFormat = e.Format;
            if (_firstLoad && Visible)
            {
                SetupForm(e.Format);
                _firstLoad = false;
            }
        }

        /// <summary>
        /// Refreshes only while this tab is selected and enabled; otherwise the next tab selection
        /// rebuilds the view.
        /// </summary>
        public void Handler_AfterLocationFilterChanged(object sender, EventArgsLocationFilter e)
        {
            if (tabSelected && this.Enabled)
            {
                UpdateForm();
            }
        }

        public void Handler_AfterLocationSelected(object sender, SyreRa.EDGE.IApplicationComponentLocationChooser locationChooser)
        {
            if (tabSelected && this.Enabled)
            {
                UpdateForm();
            }
        }

        /// <summary>
        /// Runs the deferred first setup, then tracks the selection changes. Becoming selected
        /// restores the historical tab to its toggled state and reloads rows. Losing the selection
        /// hides the historical tab but keeps the toggle in the button's Tag.
        /// </summary>
        public void Handler_AfterTabSelected(Object sender, ITabForm selectedTab)
        {
            if (_firstLoad && Visible)
            {
                SetupForm(_edgeFormat);
                _firstLoad = false;
            }

            if (selectedTab.Equals(this))
            {
                if (!tabSelected)
                {
                    tabSelected = true;
                    ResetHistoricalTab();
                    UpdateForm();
                }
            }
            else
            {
                if (tabSelected)
                {
                    tabSelected = false;
                    ResetHistoricalTab(true);
                }
            }
        }

        public void Handler_AfterTaskFilterChanged(object sender, EventArgsTaskFilter e)
        {

        }

        /// <summary>
        /// Blanks the form before another EDD loads, so no control keeps a row from the old
        /// dataset.
        /// </summary>
        public void Handler_BeforeEddOpen(Object sender, EventArgsEdd e)
        {
            UpdateForm(NULL_DATA_ROW);
        }

        public void Handler_BeforeEddSave(Object sender, EventArgsEdd e)
        {

        }
        #endregion
        #region interface functions
        /// <summary>
        /// Hides the page control and the signature buttons only while the preview dialog is open,
        /// then puts the page control back to the visibility it had before.
        /// </summary>
        public void Print()
        {
            bool pageNavigation = _pageNavigationControl.Visible;

            _pageNavigationControl.Visible = false;
            ucSignature1.HideButtons(true);
            ucSignature2.HideButtons(true);
            _ultraPrintPreviewDialog.ShowDialog();
            ucSignature1.HideButtons(false);
            ucSignature2.HideButtons(false);
            _pageNavigationControl.Visible = pageNavigation;
        }

        public Form Form
        {
            get { return this; }
        }

        public ToolTip GetToolTip()
        {
            return new ToolTip();
        }

        /// <summary>
        /// Builds one printable image stream per real reading at the given location; scheduled
        /// placeholders are skipped. Each reading is shown on the form first, because the print
        /// document renders the live panel.
        /// </summary>
        public List<TagMemoryStream> GetStreamsToPrint(DataRow locationRow)
        {
            List<TagMemoryStream> streams = new List<TagMemoryStream>();

            string locationCol = _edgeFormat.FormatInfo.GetLocationColKey();

            // An empty location value yields an empty list, with no rendering.
            if (locationRow != null && !string.IsNullOrEmpty(locationRow[locationCol].ToString()))
            {
                List<string> locationList = new List<string>() { locationRow[locationCol].ToString() };

                foreach (WaterLevelRow waterLevelRow in GetWaterLevelRows(locationList))
                {
                    if (!waterLevelRow.SPM)
                    {
                        UpdateForm(waterLevelRow.Row);

                        ucSignature1.HideButtons(true);
                        ucSignature2.HideButtons(true);

                        _buttonFlowLayoutPanel.Visible = false;
                        // A MaximumSize height of 0 means no height limit in Windows Forms, so
                        // these lines show the general and task sections in full even when the
                        // hide buttons have collapsed them.
                        _waterGeneralDataSectionControlAutoSize.MaximumSize = new Size(_waterLevelDataSectionControlAutoSize.Width, 0);
                        _taskDataSectionControlAutoSize.MaximumSize = new Size(_waterLevelDataSectionControlAutoSize.Width, 0);
                        _messageUltraExpandableGroupBox.Expanded = true;

                        _signature1UltraExpandableGroupBox.Expanded = true;
                        _signature2UltraExpandableGroupBox.Expanded = true;

                        // Expands every activity control so the whole reading is rendered.
                        foreach (var ace in flowLayoutPanel2.Controls.OfType<ActivityControl>().ToList())
                        {
                            ace.Expanded = true;
                        }

                        var idValue = locationRow[locationCol].ToString();
                        var tabCaption = _edgeFormat.Config.GetTabCaption(Name);

                        // The stream is named from the tab caption, the location id and the
                        // reading's measurement date, joined with underscores.
                        var sampleIdTemp = string.Format("{0}_{1}_{2}", tabCaption, idValue, waterLevelRow.Row[COLUMN_MEASURED_DATE].ToString());
                        var tmpStream = EDGEPrintDocument.GenerateStream(_edgePrintDocument, OptionsEdge.GetInstance().EdpDefaultImageType, sampleIdTemp);
                        if (tmpStream != null) { streams.Add(tmpStream); }
                        // Restores the on-screen controls for the next reading or for normal use.
                        _buttonFlowLayoutPanel.Visible = true;

                        ucSignature1.HideButtons(false);
                        ucSignature2.HideButtons(false);
                    }
                }
            }
            return streams;
        }

        public void EvaluateErrorCounter(List<DataRow> tabRows, ref Int32 countErrors)
        {

        }

        public void EvaluateRowCounters(List<DataRow> tabRows, ref Int32 countSpm, ref Int32 countSpmEdd, ref Int32 countEddAdHoc)
        {

        }

        public List<DataRow> GetTabDataRows(List<Task> tasks, DataRow locationRow)
        {
            return new List<DataRow>();
        }
        #endregion

        #region controls events
        private void UltraToolbarsManager1ToolClick(object sender, ToolClickEventArgs e)
        {
            // Tool keys are compared in lower case, so a tool key's case does not matter here.
            string key = e.Tool.Key.ToLower();
            switch (key)
            {
                case "max_restore":

                    Main.GetInstance().MaximizeRestore();
                    break;
                case "save":

                    Main.GetInstance().SaveExistingEdd();
                    break;
                // The New toolbar button also refreshes the Files caption, which the form's New
                // button does not do directly.
                case "new":
                    CreateNew();
                    FileAttachmentUpdate();
                    break;
                case "delete":

                    Delete();
                    break;
                case "print":

                    Print();
                    break;
                // The new size is saved through the FontSize setter and read back before
                // RefreshFonts applies it. Decrease stops at 1.
                case "font_size_increase":
                    FontSize++;
                    RefreshFonts(FontSize);
                    break;
                case "fonts_size_decrease":
                    if (FontSize > 1)
                    {
                        FontSize--;
                    }
                    RefreshFonts(FontSize);
                    break;
                // The three column-chooser cases share one pattern: remember the current row,
                // blank the form, rebuild the section from the user's new column list, then show
                // the remembered row again.
                case "task_general_edit":

                    DataSectionForm.DisplayColumnChooser(_edgeFormat, WaterFormOptions, TASK_GENERAL_SECTION_KEY, TABLE_TASK, new List<String>());
                    // should update the whole form BUT we need to retain our place
                    DataRow waterLevelRow = _waterLevelRow != null ? _waterLevelRow.Row : null;
                    // Blanking first clears the bound row from the section before its controls are
                    // rebuilt.
                    UpdateForm(NULL_DATA_ROW);
                    RefreshDataSections(TASK_GENERAL_SECTION_KEY, _taskDataSectionControlAutoSize);
                    UpdateForm(waterLevelRow);

                    break;
                case "water_general_edit":

                    DataSectionForm.DisplayColumnChooser(_edgeFormat, WaterFormOptions, WATER_LEVEL_GENERAL_SECTION_KEY, TABLE_WATER_LEVEL, new List<String>());
                    // should update the whole form BUT we need to retain our place
                    waterLevelRow = _waterLevelRow != null ? _waterLevelRow.Row : null;
                    UpdateForm(NULL_DATA_ROW);
                    RefreshDataSections(WATER_LEVEL_GENERAL_SECTION_KEY, _waterGeneralDataSectionControlAutoSize);
                    UpdateForm(waterLevelRow);

                    break;
                case "column_edit":

                    DataSectionForm.DisplayColumnChooser(_edgeFormat, WaterFormOptions, WATER_LEVEL_SECTION_KEY, TABLE_WATER_LEVEL, new List<String>());
                    // should update the whole form BUT we need to retain our place
                    waterLevelRow = _waterLevelRow != null ? _waterLevelRow.Row : null;
                    UpdateForm(NULL_DATA_ROW);
                    RefreshDataSections(WATER_LEVEL_SECTION_KEY, _waterLevelDataSectionControlAutoSize);
                    UpdateForm(waterLevelRow);
                    break;
                // A new or changed activity section rebuilds the whole form through SetupForm. The
                // current row is restored afterwards in the same way as for column edits.
                case "new_section":

                    if (ActivitySectionSelector.NewAcitivity(_edgeFormat, WaterFormOptions, ACTIVITIES_SECTION_KEY))
                    {
                        waterLevelRow = _waterLevelRow != null ? _waterLevelRow.Row : null;
                        UpdateForm(NULL_DATA_ROW);
                        SetupForm(_edgeFormat);
                        UpdateForm(waterLevelRow);
                    }

                    break;
                case "add_files":

                    // Uses the first file-attachment configuration for the water-level table. With
                    // no current reading, nothing is opened.
                    DataRow fileEddInfo = _edgeFormat.Config.GetFileAttachementInfo(TABLE_WATER_LEVEL).FirstOrDefault();

                    if (_waterLevelRow != null)
                    {
                        DataRow parentRow = _waterLevelRow.Row;

                        // The signature controls are reloaded after managing files.
                        PhotoManager.ManagePictures(ref _edgeFormat, ref parentRow, ref fileEddInfo);
                        FileAttachmentUpdate();
                        ReloadSignatures();
                    }
                    break;
                default:
                    var switchString = e.Tool.Key.ToLower();


                    // Dynamic tools: signature toggles, signature name boxes, and the
                    // activity-section items that SetupForm adds under drill_settings with the
                    // "activity_section" prefix.
                    if (switchString.StartsWith("signature_panel_"))
                    {
                        var checkedTool = e.Tool as StateButtonTool;
                        if (checkedTool != null)
                        {
                            // Toggling a signature panel updates the visible group box and the
                            // saved option in one assignment.
                            if (switchString.Equals("signature_panel_1"))
                            {
                                _signature1UltraExpandableGroupBox.Visible = SignatureOptions.Signature1Visable = checkedTool.Checked;
                            }
                            else
                            {
                                _signature2UltraExpandableGroupBox.Visible = SignatureOptions.Signature2Visable = checkedTool.Checked;
                            }
                        }
                    }
                    else if (switchString.StartsWith("signature_name"))
                    {
                        // Typed names become the group box caption and are saved as the
                        // signature's display name.
                        var textTool = e.Tool as TextBoxTool;
                        if (textTool != null)
                        {
                            if (switchString.Equals("signature_name_1"))
                            {
                                _signature1UltraExpandableGroupBox.Text = SignatureOptions.Signature1Name = switchString = textTool.Text;

                            }
                            else
                            {
                                _signature2UltraExpandableGroupBox.Text = SignatureOptions.Signature2Name = switchString = textTool.Text;
                            }
                        }
                    }
                    else if (switchString.StartsWith("activity_section_"))
                    {
                        // 17 is the length of "activity_section_", so key2 is the section key that
                        // follows that prefix.
                        var key2 = e.Tool.Key.Substring(17);

                        if (ActivitySectionSelector.UpdateActivity(_edgeFormat, WaterFormOptions, ACTIVITIES_SECTION_KEY, key2))
                        {
                            waterLevelRow = _waterLevelRow != null ? _waterLevelRow.Row : null;
                            UpdateForm(NULL_DATA_ROW);
                            SetupForm(_edgeFormat);
                            UpdateForm(waterLevelRow);
                        }
                    }

                    break;
            }
        }

        /// <summary>
        /// Reloads both signature controls after attachments may have changed.
        /// </summary>
        private void ReloadSignatures()
        {
            ucSignature1.LoadSignature();
            ucSignature2.LoadSignature();
        }

        /// <summary>
        /// Cancels every toolbar-list dropdown, so users cannot show or hide toolbars; SetupForm
        /// also turns customizing off.
        /// </summary>
        private void ultraToolbarsManager1_BeforeToolbarListDropdown(object sender, BeforeToolbarListDropdownEventArgs e)
        {
            e.Cancel = true;
        }

        /// <summary>
        /// Reapplies the user's saved column list for one section to an existing section control.
        /// </summary>
        private void RefreshDataSections(String sectionSettingsKey, DataSectionControlAutoSize dataSectionControl)
        {
            var formSectionFieldsUser = WaterFormOptions.GetUserOption(sectionSettingsKey);
            DataSectionControlAutoSize.RefreshDataSectionControl(dataSectionControl, formSectionFieldsUser);
        }

        /// <summary>
        /// Needs a current reading and a Yes answer. It deletes the activity records of each
        /// activity control first, then the reading, then reloads so the first remaining row is
        /// shown.
        /// </summary>
        private void Delete()
        {
            if (_waterLevelRow != null && DialogResult.Yes == MessageBox.Show(this, "Delete water level record and related activity records?", "Are you sure?", MessageBoxButtons.YesNo))
            {
                foreach (ActivityControl ac in flowLayoutPanel2.Controls.OfType<ActivityControl>())
                {
                    ac.DeleteRecord();
                }

                _waterLevelRow.Row.Delete();
                UpdateForm();
            }
        }

        /// <summary>
        /// Shows the first row of the filtered list and resets the page control to page 1.
        /// </summary>
        private void UpdateForm()
        {
            List<WaterLevelRow> locationRows = GetLocFilteredWaterLevelRows();

            _waterLevelRow = locationRows.FirstOrDefault();

            UpdatePageControl(locationRows.Count, 1);
            UpodateForWaterLevelRow(_waterLevelRow);

            FileAttachmentUpdate();
        }

        /// <summary>
        /// Takes a zero-based index from page navigation. An index at or past the end falls back to
        /// the first row.
        /// </summary>
        private void UpdateForm(Int32 waterLevelIndex)
        {
            List<WaterLevelRow> locationRows = GetLocFilteredWaterLevelRows();

            if (locationRows.Count > 0 && waterLevelIndex < locationRows.Count)
            {
                _waterLevelRow = locationRows.ElementAtOrDefault(waterLevelIndex);
            }
            else
            {
                waterLevelIndex = 0;
                _waterLevelRow = locationRows.First();
            }

            FileAttachmentUpdate();
            UpdatePageControl(locationRows.Count, waterLevelIndex + 1);
            UpodateForWaterLevelRow(_waterLevelRow);
        }

        /// <summary>
        /// Shows the given row if it is in the filtered list. With a null row the list is cleared,
        /// so the page control gets 0 pages and the sections are blanked.
        /// </summary>
        private void UpdateForm(DataRow waterLevelRow)
        {
            Int32 waterLevelIndex = 0;
            List<WaterLevelRow> locationRows = GetLocFilteredWaterLevelRows();

            if (locationRows.Count > 0 && waterLevelRow != null)
            {
                // Matches by reference. If the row has been filtered out, the result is null and
                // IndexOf gives -1, so the page control is reset to page 0.
                _waterLevelRow = locationRows.FirstOrDefault(x => x.Row == waterLevelRow);
                waterLevelIndex = locationRows.IndexOf(_waterLevelRow);
            }
            else
            {
                locationRows.Clear();
                _waterLevelRow = locationRows.FirstOrDefault();
            }

            FileAttachmentUpdate();
            UpdatePageControl(locationRows.Count, waterLevelIndex + 1);
            UpodateForWaterLevelRow(_waterLevelRow);
        }

        /// <summary>
        /// Navigation appears only when there are at least two rows. For example, 3 rows with
        /// selectedPage 2 show "page 2 of 3", while 1 row hides the control.
        /// </summary>
        private void UpdatePageControl(int total, int selectedPage)
        {
            _pageNavigationControl.PageTotal = total;
            _pageNavigationControl.Reset(selectedPage);
            _pageNavigationControl.Visible = total > 1;
        }

        /// <summary>
        /// Binds one WaterLevelRow to all sections. Real readings are editable. A scheduled row is
        /// shown through a detached WaterLevel_v1 row that carries only its task and location, with
        /// editing turned off.
        /// </summary>
        private void UpodateForWaterLevelRow(WaterLevelRow waterLevelRow)
        {
            DataRow waterLevelDataRow = null;
            bool waterLevelEnabled = false;

            if (waterLevelRow != null)
            {
                if (waterLevelRow.SPM && waterLevelRow.Row != null)
                {
                    // NewRow is never added to the table, so showing a placeholder leaves the
                    // dataset unchanged.
                    waterLevelDataRow = _edgeFormat.Edd.Tables[TABLE_WATER_LEVEL].NewRow();
                    waterLevelDataRow[COLUMN_TASK] = waterLevelRow.Row[COLUMN_SPM_TASK];
                    waterLevelDataRow[COLUMN_SYS_LOC_CODE] = waterLevelRow.Row[COLUMN_SYS_LOC_CODE];
                }
                else
                {
                    waterLevelEnabled = true;
                    waterLevelDataRow = waterLevelRow.Row;
                }
            }

            _waterLevelDataSectionControlAutoSize.UpdateForRecord(waterLevelDataRow);
            _waterGeneralDataSectionControlAutoSize.UpdateForRecord(waterLevelDataRow);

            // Looks up the task row by task_code for the read-only task section. With no match the
            // section is blanked.
            DataRow taskDataRow = null;
            if (waterLevelDataRow != null && !waterLevelDataRow.IsNull(COLUMN_TASK))
            {
                taskDataRow = _edgeFormat.Edd.Tables[TABLE_TASK]
                    .Select(string.Format("{0} = '{1}'", COLUMN_TASK, EscapeFilterValue(waterLevelDataRow[COLUMN_TASK]))).FirstOrDefault();
            }
            _taskDataSectionControlAutoSize.UpdateForRecord(taskDataRow);
            _taskDataSectionControlAutoSize.Enabled = false;

            _waterLevelDataSectionControlAutoSize.Enabled = _waterGeneralDataSectionControlAutoSize.Enabled = waterLevelEnabled;
            UpodateActivitySections(waterLevelRow);

            // Copy and the signatures are enabled only for a real reading. The signatures bind to
            // its row; otherwise their row is null.
            _copyUltraButton.Enabled = waterLevelDataRow != null && !waterLevelRow.SPM;

            ucSignature1.Enabled = ucSignature2.Enabled = waterLevelRow != null && !waterLevelRow.SPM;

            if (SignatureOptions.Signature1Visable && ucSignature1.Enabled)
            {
                ucSignature1.RefreshSig();
            }

            if (SignatureOptions.Signature2Visable && ucSignature2.Enabled)
            {
                ucSignature2.RefreshSig();
            }
            ucSignature1.DataRow = ucSignature2.DataRow = ucSignature1.Enabled ? _waterLevelRow.Row : null;
        }

        /// <summary>
        /// Refreshes the activity controls and the message panel for a reading's location. The set
        /// of activity categories comes from the location's alert_purge_criteria and the user's
        /// chosen sections.
        /// </summary>
        private void UpodateActivitySections(WaterLevelRow waterLevelRow)
        {
            DataRow locationRow = null;
            if (waterLevelRow != null)
            {
                // The location row is looked up by sys_loc_code and the first match is used.
                // Without a match, the category activities are removed.
                DataRow[] locationRows = _edgeFormat.Edd.Tables[TABLE_LOCATION].Select(string.Format("{0} = '{1}'", COLUMN_SYS_LOC_CODE, EscapeFilterValue(waterLevelRow.Row[COLUMN_SYS_LOC_CODE])));

                if (locationRows.Length > 0)
                {
                    locationRow = locationRows[0];
                }
            }

            // The user's activity sections are stored as one string; CreatSVList is given '|' as
            // the separator.
            String userOption = WaterFormOptions.GetUserOption(ACTIVITIES_SECTION_KEY);

            List<String> providedSections = new List<String>();

            if (!string.IsNullOrEmpty(userOption))
            {
                providedSections = userOption.CreatSVList('|');
            }

            if (locationRow != null && !locationRow.IsNull("alert_purge_criteria") && !string.IsNullOrEmpty(locationRow["alert_purge_criteria"].ToString()))
            {
                ActivityForm.UpdateActivitiesByCategory(_edgeFormat, flowLayoutPanel2, locationRow["alert_purge_criteria"].ToString(), providedSections);
            }
            else
            {
                ActivityForm.RemoveCategoryActivities(flowLayoutPanel2, providedSections);
            }

            string dateSearch = null;

            // For placeholders and for null rows, locationRow is cleared, so the activity controls
            // and messages are emptied instead of showing location data.
            if (waterLevelRow != null && !waterLevelRow.SPM)
            {
                dateSearch = waterLevelRow.Row[COLUMN_MEASURED_DATE].ToString();
            }
            else
            {
                locationRow = null;
            }

            foreach (ActivityControl ac in flowLayoutPanel2.Controls.OfType<ActivityControl>())
            {
                ac.UpdateForLocation(locationRow, dateSearch);
            }

            UpdateMessagePanel(locationRow, dateSearch);
        }

        /// <summary>
        /// Collects the distinct, non-empty status messages of the location's activity rows, taken
        /// in measurement-date order. When dateSearch is given, only rows whose date equals it
        /// count. The panel is hidden when no message is found.
        /// </summary>
        private void UpdateMessagePanel(DataRow locationRow, string dateSearch = null)
        {
            List<string> messages = new List<string>();

            foreach (DataRow activityRow in GetActivityRows(locationRow))
            {
                if (!activityRow.IsNull(COLUMN_MEASURED_DATE))
                {
                    if (dateSearch == null || activityRow[COLUMN_MEASURED_DATE].Equals(dateSearch))
                    {
                        if (!string.IsNullOrEmpty(activityRow[COLUMN_STATUS_MESSAGE].ToString()) && !messages.Contains(activityRow[COLUMN_STATUS_MESSAGE].ToString()))
                        {
                            messages.Add(activityRow[COLUMN_STATUS_MESSAGE].ToString());
                        }
                    }
                }

            }

            _messageUltraExpandableGroupBox.Visible = messages.Count > 0;

            _messageRichTextBox.Clear();

            foreach (string mes in messages)
            {
                // Each message is followed by a blank line, which separates messages in the box.
                _messageRichTextBox.AppendText(mes + "\n\n");
            }
        }

        /// <summary>
        /// The navigation control counts pages from 1, while UpdateForm expects a zero-based index.
        /// </summary>
        private void PageNavigationControl_PageChange(object sender, NavigationControl.PageChangeEventArgs e)
        {
            UpdateForm(e.PageNumber - 1);
        }

        /// <summary>
        /// Subscribed to LocationParameter_v1 changes in SetupForm. When activity data changes, it
        /// refreshes the messages for the current reading's location and date.
        /// </summary>
        private void ActivityForm_RowChanged(object sender, DataRowChangeEventArgs e)
        {
            if (_waterLevelRow != null && _waterLevelRow.Row != null)
            {
                DataRow[] locationRows = _edgeFormat.Edd.Tables[TABLE_LOCATION].Select(string.Format("{0} = '{1}'", COLUMN_SYS_LOC_CODE, EscapeFilterValue(_waterLevelRow.Row[COLUMN_SYS_LOC_CODE])));

                if (locationRows.Length > 0)
                {
                    string key = _waterLevelRow.Row[COLUMN_MEASURED_DATE].ToString();
                    UpdateMessagePanel(locationRows[0], key);
                }
            }

        }
        #endregion

        #region form setup
        /// <summary>
        /// One-time layout of the form for a format. Options are re-keyed by format name before any
        /// section reads its saved columns or font size.
        /// </summary>
        private void SetupForm(Format format)
        {
            // Leaves the activity panel out of the print document's controls.
            _edgePrintDocument.IgnoreControlList.Add(flowLayoutPanel2);
            WaterFormOptions = new FormOptions(GetType(), format.FormatName);
            SignatureOptions = new SignatureOptions(WaterFormOptions, SIGNATURE_1_KEY, SIGNATURE_2_KEY);

            ultraToolbarsManager1.ToolbarSettings.AllowCustomize = DefaultableBoolean.False;

            SetupTitlePanel(format);
            SetupGeneralSection(format);
            SetupSignature(format);
            _waterLevelDataSectionControlAutoSize.ReadOnlyColumns = new List<string>();
            _waterLevelDataSectionControlAutoSize.Font = new Font(_waterLevelDataSectionControlAutoSize.Font.Name, FontSize);
            String formSectionFieldsUser = WaterFormOptions.GetUserOption(WATER_LEVEL_SECTION_KEY);
            DataSectionControlAutoSize.SetupDataSectionControl(_waterLevelDataSectionControlAutoSize, format, TABLE_WATER_LEVEL, formSectionFieldsUser);
            // Activity controls are sized to the water-level section's width, so this call has to
            // follow that section's setup.
            ActivityControl.SetupActivities(_edgeFormat, flowLayoutPanel2, WaterFormOptions
                , ACTIVITIES_SECTION_KEY, _waterLevelDataSectionControlAutoSize.Width, Name, FontSize);

            // Adds one toolbar item per activity section under drill_settings. Their keys begin
            // with "activity_section", which UltraToolbarsManager1ToolClick strips off.
            PopupMenuTool drillSettings = ultraToolbarsManager1.Tools["drill_settings"] as PopupMenuTool;
            ActivityControl.SetupActivityToolbar(ultraToolbarsManager1, drillSettings, WaterFormOptions
                    , ACTIVITIES_SECTION_KEY, "new_section", "activity_section");

            format.Edd.Tables["LocationParameter_v1"].RowChanged += ActivityForm_RowChanged;
            // Starts blank; the first tab selection loads the rows.
            UpdateForm(NULL_DATA_ROW);
            // Without a file-attachment configuration, the Files tool is disabled and its caption
            // tells the user how to enable it.
            if (_edgeFormat.Config.GetFileAttachementInfo(TABLE_WATER_LEVEL).FirstOrDefault() == null)
            {
                ultraToolbarsManager1.Tools["add_files"].SharedProps.Enabled = false;
                ultraToolbarsManager1.Tools["add_files"].CustomizedCaption = "Please enable file attachment in EDGE Configuration to allow adding files.";
            }

        }

        /// <summary>
        /// Title font is FontSize × 1.4, truncated; for example, 10 gives 14 and 11 gives 15.
        /// </summary>
        private void SetupTitlePanel(Format format)
        {
            Helpers.Forms.SetupLogoPictureBox(format, _logoPictureBox);
            _buttonFlowLayoutPanel.Font = new Font(_buttonFlowLayoutPanel.Font.Name, FontSize);
            if (format.Config != null)
            {
                _titleLabel.Text = format.Config.GetTabCaption(Name);
            }
            var titleFontSize = (int)(FontSize * 1.4);
            _titleLabel.Font = new Font(_titleLabel.Font.Name, titleFontSize);
        }

        /// <summary>
        /// Builds the general and task sections from the user's saved columns. The task section is
        /// made read-only and does not require sys_loc_code.
        /// </summary>
        private void SetupGeneralSection(Format format)
        {
            _waterGeneralDataSectionControlAutoSize.Font = new Font(_waterGeneralDataSectionControlAutoSize.Font.Name, FontSize);
            String formSectionFieldsUser = WaterFormOptions.GetUserOption(WATER_LEVEL_GENERAL_SECTION_KEY);
            DataSectionControlAutoSize.SetupDataSectionControl(_waterGeneralDataSectionControlAutoSize, format, TABLE_WATER_LEVEL, formSectionFieldsUser);

            _taskDataSectionControlAutoSize.Font = new Font(_taskDataSectionControlAutoSize.Font.Name, FontSize);
            formSectionFieldsUser = WaterFormOptions.GetUserOption(TASK_GENERAL_SECTION_KEY);
            DataSectionControlAutoSize.SetupDataSectionControl(_taskDataSectionControlAutoSize, format, TABLE_TASK, formSectionFieldsUser);
            _taskDataSectionControlAutoSize.isSysLocCodeRequired = false;
            _taskDataSectionControlAutoSize.SetReadOnly();

            // Hooks the measured_by and measurement_date editors found in the water-level section,
            // so that changes there are pushed to the activity controls.
            foreach (ProxyControl pc in _waterLevelDataSectionControlAutoSize.GetControls().OfType<ProxyControl>())
            {

                if (pc.ProxySectionName.Equals(TABLE_WATER_LEVEL))
                {
                    if (pc.ProxySectionField.Equals(COLUMN_MEASURED_BY))
                    {
                        pc.ProxyFormControl.TextChanged += MeasuredByProxyControlTextChanged;
                    }
                    else if (pc.ProxySectionField.Equals(COLUMN_MEASURED_DATE))
                    {
                        var dateEditor = pc.ProxyFormControl as UltraDateTimeEditor;
                        if (dateEditor != null)
                        {
                            dateEditor.ValueChanged += MeasuredDateProxyControlValueChanged;
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Takes signature visibility and names from SignatureOptions and mirrors them into the
        /// toolbar tools, so the toolbar and the panels start out matching.
        /// </summary>
        private void SetupSignature(Format format)
        {
            StateButtonTool signature1Button = ultraToolbarsManager1.Tools["signature_panel_1"] as StateButtonTool;
            StateButtonTool signature2Button = ultraToolbarsManager1.Tools["signature_panel_2"] as StateButtonTool;

            signature1Button.Checked = _signature1UltraExpandableGroupBox.Visible = SignatureOptions.Signature1Visable;
            signature2Button.Checked = _signature2UltraExpandableGroupBox.Visible = SignatureOptions.Signature2Visable;



            ucSignature1.RefreshSig();
            ucSignature2.RefreshSig();

            TextBoxTool signature1Name = ultraToolbarsManager1.Tools["signature_name_1"] as TextBoxTool;
            TextBoxTool signature2Name = ultraToolbarsManager1.Tools["signature_name_2"] as TextBoxTool;

            // The group box caption shows the display name. The signature control gets the storage
            // key, which is separate from that name.
            signature1Name.Text = this._signature1UltraExpandableGroupBox.Text = SignatureOptions.Signature1Name;
            ucSignature1.SignatureName = SignatureOptions.Signature1Key;
            signature2Name.Text = this._signature2UltraExpandableGroupBox.Text = SignatureOptions.Signature2Name;
            ucSignature2.SignatureName = SignatureOptions.Signature2Key;

            ucSignature1.EDGEFormat = this.ucSignature2.EDGEFormat = format;


            _signature1UltraExpandableGroupBox.Font = new Font(_signature1UltraExpandableGroupBox.Font.Name, FontSize);
            _signature2UltraExpandableGroupBox.Font = new Font(_signature1UltraExpandableGroupBox.Font.Name, FontSize);
        }
        #endregion

        /// <summary>
        /// Toggles between a height cap of 1 pixel (collapsed) and 0 (no cap, shown in full). Any
        /// cap above zero counts as collapsed.
        /// </summary>
        private void GeneralHideUltraButton_Click(object sender, EventArgs e)
        {
            if (_waterGeneralDataSectionControlAutoSize.MaximumSize.Height > 0)
            {
                _waterGeneralDataSectionControlAutoSize.MaximumSize = new Size(_waterLevelDataSectionControlAutoSize.Width, 0);
            }
            else
            {
                _waterGeneralDataSectionControlAutoSize.MaximumSize = new Size(_waterLevelDataSectionControlAutoSize.Width, 1);
            }
        }

        private void TaskHideUltraButton_Click(object sender, EventArgs e)
        {
            if (_taskDataSectionControlAutoSize.MaximumSize.Height > 0)
            {
                _taskDataSectionControlAutoSize.MaximumSize = new Size(_taskDataSectionControlAutoSize.Width, 0);
            }
            else
            {
                _taskDataSectionControlAutoSize.MaximumSize = new Size(_taskDataSectionControlAutoSize.Width, 1);
            }
        }

        private void _newUltraButton_Click(object sender, EventArgs e)
        {
            CreateNew();
        }

        private void _copyUltraButton_Click(object sender, EventArgs e)
        {
        }

        private void _deleteUltraButton_Click(object sender, EventArgs e)
        {
            Delete();
        }

        private void _saveUltraButton_Click(object sender, EventArgs e)
        {
            Main.GetInstance().SaveExistingEdd();
        }

        /// <summary>
        /// Asks for a new location code, named by its configured column caption. Empty and existing
        /// codes are rejected with a message; otherwise a Location_v1 row is added and the form
        /// reloads.
        /// </summary>
        private void _newLocationUltraButton_Click(object sender, EventArgs e)
        {
            string name = _edgeFormat.Config.GetColumnCaption(TABLE_LOCATION, COLUMN_SYS_LOC_CODE);
            String newLocation = string.Empty;
            if (DialogResult.OK == InputDialog.Show(this, string.Format("Enter a new {0}", name), "New Location", out newLocation))
            {
                if (!string.IsNullOrEmpty(newLocation))
                {
                    // The input is escaped before filtering, so codes that contain a quote still
                    // match correctly.
                    if (_edgeFormat.Edd.Tables[TABLE_LOCATION].Select(string.Format("{0} = '{1}'", COLUMN_SYS_LOC_CODE, EscapeFilterValue(newLocation))).Length == 0)
                    {
                        DataRow newRow = _edgeFormat.Edd.Tables[TABLE_LOCATION].NewRow();
                        newRow[COLUMN_SYS_LOC_CODE] = newLocation;
                        ((DataSet)_edgeFormat.Edd).Tables[TABLE_LOCATION].Rows.Add(newRow);
                        UpdateForm();
                    }
                    else
                    {
                        MessageBox.Show(this, string.Format("{0} alread exists", name), "Error", MessageBoxButtons.OK);
                    }
                }
                else
                {
                    MessageBox.Show(this, string.Format("{0} cannot be empty", name), "Error", MessageBoxButtons.OK);
                }
            }
        }

        /// <summary>
        /// Tag is the toggle state: null means hidden, anything else means shown. It takes whatever
        /// ShowHideHistoricalTab reports.
        /// </summary>
        private void _historicalUltraButton_Click(object sender, EventArgs e)
        {
            bool bShow = _historicalUltraButton.Tag == null;

            if (Main.GetInstance().ShowHideHistoricalTab(this, bShow))
            {
                _historicalUltraButton.Tag = true;
            }
            else
            {
                _historicalUltraButton.Tag = null;
            }

        }

        /// <summary>
        /// Shows the historical tab only if the user had toggled it on and hide is false.
        /// </summary>
        private void ResetHistoricalTab(bool hide = false)
        {
            Main.GetInstance().ShowHideHistoricalTab(this, _historicalUltraButton.Tag != null && !hide);
        }

        /// <summary>
        /// Filters by the location chooser only when it has a selection, the form is enabled, and
        /// FilterBySelection is on. Otherwise null is passed, which means all locations.
        /// </summary>
        private List<WaterLevelRow> GetLocFilteredWaterLevelRows()
        {
            List<string> locationsToSearch = null;

            if (Main.GetInstance().GetLocationChooser().GetSelectedLocations() != null && Enabled && Main.GetInstance().GetLocationChooser().FilterBySelection)
            {
                locationsToSearch = Main.GetInstance().GetLocationChooser().GetSelectedLocations().Select(x => x[COLUMN_SYS_LOC_CODE].ToString()).ToList();
            }

            return GetWaterLevelRows(locationsToSearch);
        }

        /// <summary>
        /// Builds the reading list: real WaterLevel_v1 rows first, then ActivitySPM_v1 rows with
        /// the WATER_LEVEL activity code for locations that have no real reading. The exclusions
        /// are built as a filter string in sb.
        /// </summary>
        private List<WaterLevelRow> GetWaterLevelRows(List<string> locationsToSearch = null)
        {
            List<WaterLevelRow> result = new List<WaterLevelRow>();

            StringBuilder sb = new StringBuilder();

            if (locationsToSearch == null || locationsToSearch.Count() == 0)
            {
                // With no location list, the leading space makes sb non-empty, so scheduled rows
                // are always searched, even when there are no real readings.
                sb.Append(" ");

                foreach (DataRow dr in ((DataSet)_edgeFormat.Edd).Tables[TABLE_WATER_LEVEL].Select())
                {
                    result.Add(new WaterLevelRow(dr, false));
                    // Excludes each location that already has a reading. For example, readings at
                    // A and B give " and (sys_loc_code <> 'A') and (sys_loc_code <> 'B')".
                    sb.Append(string.Format(" and ({0} <> '{1}')", COLUMN_SYS_LOC_CODE, EscapeFilterValue(dr[COLUMN_SYS_LOC_CODE])));
                }
            }
            else
            {
                // Only locations without any reading are added as alternatives for the
                // scheduled-row search.
                bool foundIt = false;
                foreach (string locationName in locationsToSearch)
                {
                    foreach (DataRow dr in ((DataSet)_edgeFormat.Edd).Tables[TABLE_WATER_LEVEL].Select(string.Format("{0} = '{1}'", COLUMN_SYS_LOC_CODE, EscapeFilterValue(locationName))))
                    {

                        result.Add(new WaterLevelRow(dr, false));
                        foundIt = true;
                    }
                    if (!foundIt)
                    {
                        sb.Append(string.Format(" or ({0} = '{1}')", COLUMN_SYS_LOC_CODE, EscapeFilterValue(locationName)));
                    }
                    foundIt = false;
                }

                // Turns " or (X) or (Y)" into " and ((X) or (Y))" by dropping the first 4
                // characters. If every location had a reading, sb stays empty and no scheduled
                // rows are added.
                if (sb.Length > 0)
                {
                    sb.Remove(0, 4);
                    sb.Insert(0, " and (");
                    sb.Append(")");
                }
            }

            if (sb.Length > 0)
            {
                // Example: locations A and C, with a reading only at A, give "activity_code =
                // 'WATER_LEVEL'  and ((sys_loc_code = 'C'))".
                var spmFilterString = string.Format("{0} = '{1}' {2}", COLUMN_ACTIVITY_CODE, WATER_LEVEL_SECTION_KEY, sb.ToString());

                foreach (DataRow dr in _edgeFormat.Edd.Tables[TABLE_SPM_WATER_LEVEL].Select(spmFilterString))
                {
                    result.Add(new WaterLevelRow(dr, true));
                }
            }

            return result;
        }

        /// <summary>
        /// Returns the location's LocationParameter_v1 rows whose activity_type belongs to one of
        /// the current activity controls, sorted by measurement_date.
        /// </summary>
        private DataRow[] GetActivityRows(DataRow locationRow)
        {
            StringBuilder sb = new StringBuilder();
            foreach (ActivityControl ac in flowLayoutPanel2.Controls.OfType<ActivityControl>())
            {
                // Builds " and (activity_type = 'X' or activity_type = 'Y')" over all activity
                // controls.
                if (sb.Length == 0)
                {
                    sb.Append(" and (");
                }
                else
                {
                    sb.Append(" or ");
                }
                sb.Append(string.Format("{0} = '{1}'", COLUMN_ACTIVITY_TYPE, EscapeFilterValue(ac.Activity)));
            }
            if (sb.Length > 0)
            {
                sb.Append(")");
            }

            // With no controls, or a null or empty location code, the result is an empty array and
            // no table lookup is done.
            if (locationRow != null && !locationRow.IsNull(COLUMN_SYS_LOC_CODE)
                && !string.IsNullOrEmpty(locationRow[COLUMN_SYS_LOC_CODE].ToString()) && sb.Length > 0)
            {
                string rowFilter = string.Format("{0} = '{1}'{2}", COLUMN_SYS_LOC_CODE, EscapeFilterValue(locationRow[COLUMN_SYS_LOC_CODE]), sb.ToString());

                var locationParamTable = _edgeFormat.Edd.Tables["LocationParameter_v1"];

                return locationParamTable.Select(rowFilter, COLUMN_MEASURED_DATE);
            }
            return new DataRow[] { };
        }

        /// <summary>
        /// Doubles single quotes for DataTable filter literals; for example, O'Hare becomes
        /// O''Hare. A null value becomes an empty string.
        /// </summary>
        private static string EscapeFilterValue(object value)
        {
            return value == null ? string.Empty : value.ToString().Replace("'", "''");
        }

        /// <summary>
        /// Creates a reading. From a scheduled row, it takes that task directly. Otherwise it may
        /// require a task, and it may only add the missing activities to the current reading. A new
        /// row goes at the first or next location, prefilled from the location and from today's
        /// latest reading.
        /// </summary>
        private void CreateNew()
        {
            string taskCode = null;
            bool newData = true;
            Task task = null;
            string measuredBy = string.Empty;
            if (_waterLevelRow != null && _waterLevelRow.SPM)
            {
                taskCode = _waterLevelRow.Row[COLUMN_SPM_TASK].ToString();
            }
            else
            {
                // When task codes are required, the chooser's task is used, or else the user must
                // select or create one. Cancelling that stops the whole operation.
                if (OptionsEdge.GetInstance().EddTaskCodeRequired)
                {
                    if ((task = Main.GetInstance().GetTaskChooser().GetTask()) == null)
                    {
                        List<SyreRa.EDGE.Task> tasks = Main.GetInstance().GetTaskChooser().GetTasks();

                        if ((task = TaskHelper.SelectOrCreate(ref _edgeFormat, true, "Please select or create a task first.", true, ref tasks)) == null)
                        {
                            return;
                        }
                    }

                    if (task != null)
                    {
                        taskCode = task.TaskCode.ToString();
                    }
                }

                // Inactive activity controls are the ones the current reading lacks. Answering No
                // adds only those, dated at the current reading's measurement date, and no new
                // reading is made.
                List<ActivityControl> ignoreActivities = new List<ActivityControl>();
                foreach (ActivityControl ac in flowLayoutPanel2.Controls.OfType<ActivityControl>())
                {
                    if (!ac.ActivityActive)
                    {
                        ignoreActivities.Add(ac);
                    }
                }

                if (_waterLevelRow != null && ignoreActivities.Count > 0
                    && DialogResult.No == MessageBox.Show("Would you like to create a complete new water level and activity records? Clicking no will add the missing activites", "New Activity?", MessageBoxButtons.YesNo))
                {
                    newData = false;
                    DateTime measuredOn;

                    // If the stored date cannot be parsed, nothing is added at all.
                    if (DateTime.TryParse(_waterLevelRow.Row[COLUMN_MEASURED_DATE].ToString(), out measuredOn))
                    {
                        foreach (ActivityControl ac in ignoreActivities)
                        {
                            ac.NewActivity(taskCode, measuredOn);
                        }
                    }
                }
            }

            // move on to create a new water level reading
            if (newData)
            {
                DataRow locationRow = null;

                List<string> locationsToSearch = new List<string>();

                // Uses the same location-filter conditions as GetLocFilteredWaterLevelRows, but an
                // unfiltered case passes an empty list here instead of null.
                if (Main.GetInstance().GetLocationChooser().GetSelectedLocations() != null && Enabled && Main.GetInstance().GetLocationChooser().FilterBySelection)
                {
                    locationsToSearch = Main.GetInstance().GetLocationChooser().GetSelectedLocations().Select(x => x[COLUMN_SYS_LOC_CODE].ToString()).ToList();
                }

                DataView locationDataView = Helpers.Forms.GetLocationDataView(_edgeFormat.Edd.Tables[TABLE_LOCATION], COLUMN_RANK, _edgeFormat, locationsToSearch);

                if (locationDataView.Count > 0)
                {
                    // With no current reading, the first location in rank order is used. Otherwise
                    // FindNextLocation picks one relative to the last visited location. A current
                    // reading without sys_loc_code leaves locationRow null, so nothing is created.
                    if (_waterLevelRow == null)
                    {
                        locationRow = locationDataView[0].Row;
                    }
                    else if (!_waterLevelRow.Row.IsNull(COLUMN_SYS_LOC_CODE))
                    {
                        string lastVisit = _waterLevelRow.Row[COLUMN_SYS_LOC_CODE].ToString();
                        locationRow = EDGE.CustomForms.Helpers.Forms.FindNextLocation(_edgeFormat, locationDataView, COLUMN_SYS_LOC_CODE, TABLE_WATER_LEVEL, lastVisit, 0);
                    }
                }
                else
                {
                    MessageBox.Show("Please select or create a location");
                }

                if (locationRow != null)
                {
                    DataRow waterLevelDataRow = EDDHelper.CreateEDDRow(_edgeFormat, TABLE_WATER_LEVEL);
                    DateTime now = DateTime.Now;
                    waterLevelDataRow[_edgeFormat.FormatInfo.GetLocationColKey()] = locationRow[_edgeFormat.FormatInfo.GetLocationColKey()];
                    waterLevelDataRow[_edgeFormat.FormatInfo.GetTaskCodeKey()] = taskCode;
                    // The "g" format stores the culture's short date and short time as text, which
                    // the LIKE filter below depends on.
                    waterLevelDataRow[COLUMN_MEASURED_DATE] = now.ToString("g");
                    // record_owner is set to this form's control name.
                    waterLevelDataRow[COLUMN_RECORD_OWNER] = Name.ToString().Trim();

                    foreach (DataColumn dc in locationRow.Table.Columns)
                    {
                        string columnName = dc.ColumnName;
                        object value = locationRow[columnName];
                        // Copies location columns that also exist in WaterLevel_v1, except errors,
                        // line, remark, the EDGE row ids and nulls. This runs after the fixed
                        // fields, so a same-named, non-null location column overwrites them.
                        if (!dc.ColumnName.ToLower().Equals("errors") && !dc.ColumnName.ToLower().Equals("line") && !dc.ColumnName.ToLower().Equals("remark")
                            && !dc.ColumnName.ToLower().Equals(FormatInfo.EDGE_rowID.ToLower()) && !dc.ColumnName.ToLower().Equals(FormatInfo.EDGE_parent_rowID.ToLower())
                            && !locationRow.IsNull(dc.ColumnName) && waterLevelDataRow.Table.Columns.Contains(columnName))
                        {
                            waterLevelDataRow[columnName] = value;
                        }
                    }

                    // Finds readings whose date text contains today's short date. The last one in
                    // measurement_date order fills general-section fields that are still null.
                    string filter = string.Format("{0} LIKE '%{1}%'", COLUMN_MEASURED_DATE, now.ToString("d"));
                    DataRow[] recentWaterLevels = _edgeFormat.Edd.Tables[TABLE_WATER_LEVEL].Select(filter, COLUMN_MEASURED_DATE);

                    if (recentWaterLevels.Length > 0)
                    {
                        foreach (ProxyControl pc in _waterGeneralDataSectionControlAutoSize.Controls.OfType<ProxyControl>())
                        {
                            if (pc.ProxySectionName.Equals(TABLE_WATER_LEVEL))
                                if (waterLevelDataRow.IsNull(pc.ProxySectionField) && !recentWaterLevels[recentWaterLevels.Length - 1].IsNull(pc.ProxySectionField))
                                {
                                    waterLevelDataRow[pc.ProxySectionField] = recentWaterLevels[recentWaterLevels.Length - 1][pc.ProxySectionField];
                                }
                        }
                    }
                    // The row is added before the activity controls are refreshed for its
                    // location, so each control's new activity gets the same task and time.
                    _edgeFormat.Edd.Tables[TABLE_WATER_LEVEL].Rows.Add(waterLevelDataRow);

                    _waterLevelRow = new WaterLevelRow(waterLevelDataRow, false);
                    UpodateActivitySections(_waterLevelRow);

                    foreach (ActivityControl ac in flowLayoutPanel2.Controls.OfType<ActivityControl>())
                    {
                        ac.NewActivity(taskCode, now);
                    }
                    // Reselects the new row, which puts it on its page and updates the Files
                    // caption.
                    UpdateForm(waterLevelDataRow);
                }
            }
        }

        /// <summary>
        /// Shows the number of attachments of the current reading as "Files (n)". It shows "Files
        /// (0)" when attachments are not configured or no reading is current, and leaves the
        /// caption unchanged if the lookup returns null.
        /// </summary>
        private void FileAttachmentUpdate()
        {
            DataRow fileInfo = _edgeFormat.Config.GetFileAttachementInfo(TABLE_WATER_LEVEL).FirstOrDefault();
            if (fileInfo != null && _waterLevelRow != null)
            {
                DataRow[] fileRows = PhotoManager.GetFileRows(_edgeFormat, _waterLevelRow.Row, fileInfo);
                if (fileRows != null)
                {
                    int fileCount = fileRows.Count();
                    ultraToolbarsManager1.Tools["add_files"].SharedProps.Caption = "Files (" + fileCount + ")";
                }
            }
            else
            {
                ultraToolbarsManager1.Tools["add_files"].SharedProps.Caption = "Files (0)";
            }
        }

        /// <summary>
        /// The water-level section's width drives the whole layout. The other sections, the
        /// signatures and the title follow it, the button panel is 5 pixels narrower, and the
        /// activity controls are rebuilt at the new width.
        /// </summary>
        private void WaterLevelDataSectionControlAutoSize_SizeChanged(object sender, EventArgs e)
        {
            _waterGeneralDataSectionControlAutoSize.MinimumSize = new Size(_waterLevelDataSectionControlAutoSize.Width, 0);
            _taskDataSectionControlAutoSize.MinimumSize = new Size(_waterLevelDataSectionControlAutoSize.Width, 0);
            _buttonFlowLayoutPanel.MinimumSize = new Size(_waterLevelDataSectionControlAutoSize.Width - 5, 0);

            _signature1UltraExpandableGroupBox.Width = _waterLevelDataSectionControlAutoSize.Width;
            _signature2UltraExpandableGroupBox.Width = _waterLevelDataSectionControlAutoSize.Width;
            _titlePanel.Width = _waterLevelDataSectionControlAutoSize.Width;

            ActivityControl.SetupActivities(_edgeFormat, flowLayoutPanel2, WaterFormOptions
                , ACTIVITIES_SECTION_KEY, _waterLevelDataSectionControlAutoSize.Width, Name, FontSize);

            UpodateActivitySections(_waterLevelRow);
        }

        /// <summary>
        /// Applies the font to all sections, rebuilds the general, task and water-level sections so
        /// they lay out again, then shows the same reading again.
        /// </summary>
        private void RefreshFonts(int fontSize)
        {
            _buttonFlowLayoutPanel.Font = new Font(_buttonFlowLayoutPanel.Font.Name, fontSize);
            _titleLabel.Font = new Font(_titleLabel.Font.Name, (int)(fontSize * 1.4));

            _waterGeneralDataSectionControlAutoSize.Font = new Font(_waterGeneralDataSectionControlAutoSize.Font.Name, fontSize);
            _taskDataSectionControlAutoSize.Font = new Font(_taskDataSectionControlAutoSize.Font.Name, fontSize);
            _waterLevelDataSectionControlAutoSize.Font = new Font(_waterLevelDataSectionControlAutoSize.Font.Name, fontSize);
            _signature1UltraExpandableGroupBox.Font = new Font(_signature1UltraExpandableGroupBox.Font.Name, fontSize);
            _signature2UltraExpandableGroupBox.Font = new Font(_signature2UltraExpandableGroupBox.Font.Name, fontSize);

            SetupGeneralSection(_edgeFormat);
            RefreshDataSections(WATER_LEVEL_SECTION_KEY, _waterLevelDataSectionControlAutoSize);
            DataRow waterLevelRow = _waterLevelRow != null ? _waterLevelRow.Row : null;
            UpdateForm(waterLevelRow);
        }

        /// <summary>
        /// Set while values are being pushed to the activity controls, so events raised by those
        /// updates are not handled a second time.
        /// </summary>
        bool Updating = false;
        /// <summary>
        /// Copies a change of measured_by into each activity control, but only when the editor is
        /// an UltraComboEditor and a reading is current.
        /// </summary>
        void MeasuredByProxyControlTextChanged(object sender, EventArgs e)
        {

            if (!Updating)
            {
                if (this._waterLevelRow != null && _waterLevelRow.Row != null)
                {
                    Updating = true;
                    foreach (ActivityControl ac in flowLayoutPanel2.Controls.OfType<ActivityControl>().ToList())
                    {
                        if (sender is UltraComboEditor)
                        {
                            (sender as Control).BackColor = Color.White;
                            ac.UpdateValues(COLUMN_MEASURED_BY, (sender as UltraComboEditor).Text);
                        }
                    }
                    Updating = false;
                }
            }
        }

        /// <summary>
        /// Copies the new measurement date into each activity control when the editor is an
        /// UltraDateTimeEditor and a reading is current.
        /// </summary>
        void MeasuredDateProxyControlValueChanged(object sender, EventArgs e)
        {
            if (!Updating)
            {
                if (_waterLevelRow != null && _waterLevelRow.Row != null)
                {
                    Updating = true;
                    foreach (ActivityControl ac in flowLayoutPanel2.Controls.OfType<ActivityControl>().ToList())
                    {
                        if (sender is UltraDateTimeEditor)
                        {
                            ac.UpdateValues(COLUMN_MEASURED_DATE, (sender as UltraDateTimeEditor).DateTime);
                        }
                    }
                    Updating = false;
                }
            }
        }
    }
}
