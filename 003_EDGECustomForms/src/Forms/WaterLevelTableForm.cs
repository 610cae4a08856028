/*
 * Loads a single water level data set from the open EDD into one form, with a facility section, a
 * water level general section, a water level grid and two optional signature panels. When a format
 * opens, SetupForm builds the per-format options and every section. After that, tab selection and
 * EDD events call UpdateForm, which uses ReturnWaterRow to pick the current row and then enables
 * or disables the grid, the buttons, the sections and the signatures to match it. Edits made in
 * the water level general section are copied by UpdateValue into every other water level row.
 * CreateNew and CreateWaterLevelRow add rows, either for SPM activity locations or ad hoc for
 * locations the user picks. The static _spmCheck flag is shared by all instances; it is re-armed
 * on each EDD open so that ReturnWaterRow seeds missing SPM locations once.
 */
using SyreRa.EDGE;
using SyreRa.EDGE.Data;
using SyreRa.EDGE.DTO;
using SyreRa.EDGE.Extra.Controls;
using SyreRa.EDGE.Forms;
using SyreRa.EDGE.ReadOnly;
using EDGE.CustomForms.Controls;
using EDGE.CustomForms.Forms.Dialogs;
using EDGE.CustomForms.Helpers;
using EDGE.CustomForms.Model;
using Infragistics.Win;
using Infragistics.Win.Misc;
using Infragistics.Win.UltraWinEditors;
using Infragistics.Win.UltraWinGrid;
using Infragistics.Win.UltraWinToolbars;
using System;
using System.Data;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;
using System.Collections.Generic;
using TagMemoryStream = SyreRa.EDGE.Extra.Helpers.TagMemoryStream;

namespace EDGE.CustomForms.Forms
{
    public partial class WaterLevelTableForm : Form, SyreRa.EDGE.Forms.ITabForm, SyreRa.EDGE.Forms.ITab, SyreRa.EDGE.Forms.ITabFormDataStatus, SyreRa.EDGE.IFormSnapshot
    {
        /// <summary>
        /// Keys into _edgeFormat.Edd.Tables. Each lookup indexes the table directly, so these
        /// tables must exist in the EDD.
        /// </summary>
        private const string TABLE_WATER_LEVEL = "WaterLevel_v1";
        private const string TABLE_SPM_ACTIVITY = "ActivitySPM_v1";
        private const string TABLE_LOCATION = "Location_v1";
        private const string TABLE_FACILITY = "Facility_ReadOnly";

        /// <summary>
        /// Used only as the SPM activity type for the grid. CreateNew and ReturnWaterRow filter SPM
        /// activities by activity_code equal to WATER_LEVEL_TABLE_KEY, not by this value.
        /// </summary>
        private const string ACTIVITY_WATER_LEVEL = "Water_Level";

        private const string COLUMN_TASK = "task_code";
        private const string COLUMN_TECHNICIAN = "technician";
        private const string COLUMN_MEASURED_DATE = "measurement_date";
        private const string COLUMN_STATUS_MESSAGE = "status_message";
        private const string COLUMN_SYS_LOC_CODE = "sys_loc_code";
        private const string COLUMN_SPM_TASK = "scheduled_task_code";
        private const string COLUMN_RANK = "rank";
        private const string COLUMN_RECORD_OWNER = "record_owner";
        /// <summary>
        /// Has the same value as COLUMN_RANK and is passed to FindLocationsToCreate together with
        /// the location table.
        /// </summary>
        private const string COLUMN_LOCATION_SORT = "rank";
        private const string COLUMN_ACTIVITY_CODE = "activity_code";
        /// <summary>
        /// When a new row's measured depth is null or empty, CreateWaterLevelRow fills it from
        /// COLUMN_DEPTH_READONLY.
        /// </summary>
        private const string COLUMN_DEPTH = "measured_depth_of_well";
        private const string COLUMN_DEPTH_READONLY = "total_depth_readonly";

        private const string OPTION_KEY_FONT = "font_size";
        private const string SIGNATURE_1_KEY = "signature_1";
        private const string SIGNATURE_2_KEY = "signature_2";

        /// <summary>
        /// User-option keys under which the column chooser saves each section's column setting.
        /// WATER_LEVEL_TABLE_KEY also serves as the activity_code value in the SPM activity
        /// filters.
        /// </summary>
        private const string WATER_LEVEL_TABLE_KEY = "WATER_LEVEL";
        private const string WATER_LEVEL_SECTION_KEY = "WATER_LEVEL_GENERAL";
        private const string FACILITY_SECTION_KEY = "FACILITY";
        #region Properties

        private SignatureOptions _signatureOptions;
        private FormOptions _waterFormOptions;
        /// <summary>
        /// Created lazily with only the form type. SetupForm later replaces it with options scoped
        /// to the format name, so anything read before a format opens comes from the type-only
        /// scope.
        /// </summary>
        private FormOptions WaterFormOptions
        {
            get
            {
                if (_waterFormOptions == null)
                {
                    _waterFormOptions = new FormOptions(this.GetType());
                }

                return _waterFormOptions;
            }
            set
            {
                _waterFormOptions = value;
            }
        }
        /// <summary>
        /// Built over whatever WaterFormOptions exists on first access. SetupForm rebuilds it after
        /// replacing WaterFormOptions so that both use the format-scoped options.
        /// </summary>
        private SignatureOptions SignatureOptions
        {
            get
            {
                if (_signatureOptions == null)
                {
                    _signatureOptions = new SignatureOptions(WaterFormOptions, SIGNATURE_1_KEY, SIGNATURE_2_KEY);
                }

                return _signatureOptions;
            }

            set
            {
                _signatureOptions = value;
            }
        }

        /// <summary>
        /// Kept as a string user option and read back each time. For example, "12" gives 12, while
        /// a missing or non-numeric value such as "abc" gives 10. The setter saves at once, and the
        /// toolbar's decrease case keeps the value at 1 or higher.
        /// </summary>
        public int FontSize
        {
            get
            {
                string setting = WaterFormOptions.GetUserOption(OPTION_KEY_FONT);
                int t = 0;

                if (!string.IsNullOrEmpty(setting) && int.TryParse(setting, out t))
                {
                    return t;
                }

                return 10;
            }

            set
            {
                WaterFormOptions.SetUserOption(OPTION_KEY_FONT, value.ToString());
            }
        }

        /// <summary>
        /// Static, so every instance shares it. True means ReturnWaterRow should still try to add
        /// water level rows for SPM activity locations. Handler_AfterEddOpen sets it back to true;
        /// it is cleared once seeding has run or when no SPM activities exist.
        /// </summary>
        private static bool _spmCheck = true;
        private SyreRa.EDGE.Format _edgeFormat;
        /// <summary>
        /// Current row chosen by UpdateForm. It is null after a clear or when there is no data, and
        /// it drives the enable states as well as what Delete and CreateNew act on.
        /// </summary>
        private WaterLevelRow _waterLevelRow;
        /// <summary>
        /// Records whether this tab was the selected one, so selecting a different tab clears the
        /// form only on the first change away.
        /// </summary>
        private bool _tabSelected;
        bool SyreRa.EDGE.Forms.ITabForm.Enabled
        {
            get
            {
                return this.Enabled;
            }
            set
            {
                this.Enabled = value;
            }
        }
        string SyreRa.EDGE.Forms.ITab.Name
        {
            get
            {
                return this.Name;
            }
        }

        /// <summary>
        /// Pairs a row with a flag. When SPM is true, Row is an SPM activity row, not a water level
        /// row, and UpdateForm disables editing of the grid, buttons and signatures.
        /// </summary>
        public class WaterLevelRow
        {
            public DataRow Row { get; private set; }

            public bool SPM { get; private set; }

            public WaterLevelRow(DataRow dr, bool spm)
            {
                Row = dr;
                SPM = spm;
            }
        }
        #endregion

        #region EDP Events

        public void Handler_AfterEddClosed(object sender, SyreRa.EDGE.EventArgsEdd e)
        {
        }

        /// <summary>
        /// Tells the grid the EDD is open, re-arms SPM seeding for the next ReturnWaterRow call and
        /// re-enables the form. No refresh happens here; the form reloads on the next tab
        /// selection.
        /// </summary>
        public void Handler_AfterEddOpen(object sender, SyreRa.EDGE.EventArgsEdd e)
        {
            _dataSectionTableControl.AfterEddOpen(e);

            MarkReadonly();

            _spmCheck = true;

            this.Enabled = true;
           
        }

        /// <summary>
        /// Keeps the format for every later table lookup. Most methods dereference _edgeFormat, so
        /// they depend on this handler having run first.
        /// </summary>
        public void Handler_AfterFormatOpened(object sender, SyreRa.EDGE.EventArgsFormat e)
        {
            _edgeFormat = e.Format;

            SetupForm(e.Format);
        }

        public void Handler_AfterLocationFilterChanged(object sender, SyreRa.EDGE.EventArgsLocationFilter e)
        {
        }

        public void Handler_AfterLocationSelected(object sender, SyreRa.EDGE.IApplicationComponentLocationChooser locationChooser)
        {
        }

        /// <summary>
        /// Selecting this tab reloads the form. Selecting another tab while this one was selected
        /// clears it through UpdateForm(true) and drops the flag. In both cases the grid is then
        /// told the new selection state.
        /// </summary>
        public void Handler_AfterTabSelected(object sender, SyreRa.EDGE.Forms.ITabForm selectedTab)
        {
            if (selectedTab.Equals(this))
            {
                _tabSelected = true;
                UpdateForm();
            }
            else if (_tabSelected)
            {
                _tabSelected = false;
                UpdateForm(true);
            }

            _dataSectionTableControl.Handler_AfterTabSelected(sender, selectedTab, _tabSelected);
        }

        public void Handler_AfterTaskFilterChanged(object sender, SyreRa.EDGE.EventArgsTaskFilter e)
        {
        }

        /// <summary>
        /// The grid sees the event first. If this tab is showing, the form is cleared so the
        /// sections and signatures drop their current rows before the EDD changes.
        /// </summary>
        public void Handler_BeforeEddOpen(object sender, SyreRa.EDGE.EventArgsEdd e)
        {
            _dataSectionTableControl.BeforeEddOpen(e);

            if (_tabSelected)
            {
                UpdateForm(true);
            }
        }

        public void Handler_BeforeEddSave(object sender, SyreRa.EDGE.EventArgsEdd e)
        {
        }
        #endregion

        #region ITabForm

        /// <summary>
        /// Print
        /// </summary>
        public void Print()
        {
            /////Set view
            PrintSetup(true);

            ////show print dialog
            _ultraPrintPreviewDialog.ShowDialog();

            ////reset view
            PrintSetup(false);
        }

        public Form Form
        {
            get { return this; }
        }
        /// <summary>
        /// returns tool tip for form
        /// </summary>
        /// <returns>tool tip for form</returns>
        public ToolTip GetToolTip()
        {
            return new ToolTip();
        }
        #endregion

        #region IExtTabForm

        /// <summary>
        /// displays smaller font and compact data area for printing
        /// </summary>
        /// <param name="setupToPrint"></param>
        public void PrintSetup(bool setupToPrint)
        {
            // Setting MinimumSize and MaximumSize to the same width with height 0 fixes the width
            // and lets the height follow the content. For print, the width is the water level
            // section plus 20, so a 499-wide section gives 519. Otherwise the width goes back to
            // the fill panel's width, the same rule ActivityForm_Fill_Panel_SizeChanged applies.
            if (setupToPrint)
            {
                _mainFlowLayoutPanel.MinimumSize = _mainFlowLayoutPanel.MaximumSize = new Size(_waterLevelDataSectionControlAutoSize.Width + 20, 0);
            }
            else
            {
                _mainFlowLayoutPanel.MinimumSize = _mainFlowLayoutPanel.MaximumSize = new Size(ActivityForm_Fill_Panel.Width, 0);
            }

            // Signature buttons and the button strip are hidden while printing and shown again
            // when called with false.
            ucSignature1.HideButtons(setupToPrint);
            ucSignature2.HideButtons(setupToPrint);

            _buttonFlowLayoutPanel.Visible = !setupToPrint;
        }

        /// <summary>
        /// Returns at most one stream, and an empty list when the location row is null or its
        /// location value is empty. The image is taken of the whole form as UpdateForm loads it;
        /// the location only names the file. For example, caption "Water Level" and location "MW-1"
        /// give "Water Level_MW-1".
        /// </summary>
        public List<TagMemoryStream> GetStreamsToPrint(DataRow locationRow)
        {
            List<TagMemoryStream> tagMemoryStream = new List<TagMemoryStream>();

            string locationKey = _edgeFormat.FormatInfo.GetLocationColKey();

            if (locationRow != null && !string.IsNullOrEmpty(locationRow[locationKey].ToString()))
            {
                UpdateForm();

                PrintSetup(true);

                // Both signature groups are expanded so the capture includes them.
                // PrintSetup(false) does not collapse them again.
                _signature1UltraExpandableGroupBox.Expanded = true;
                _signature2UltraExpandableGroupBox.Expanded = true;

                // Any ActivityControl children of flowLayoutPanel2 are expanded for the capture as
                // well.
                foreach (ActivityControl ac in flowLayoutPanel2.Controls.OfType<ActivityControl>().ToList())
                {
                    ac.Expanded = true;
                }

                string sys_loc_code = locationRow[locationKey].ToString();
                string tabCaption = _edgeFormat.Config != null ? _edgeFormat.Config.GetTabCaption(this.Name) : this.Name;
                string fileName = string.Format("{0}_{1}", tabCaption, sys_loc_code);

                TagMemoryStream tms = EDGEPrintDocument.GenerateStream(_edgePrintDocument, SyreRa.EDGE.OptionsEdge.GetInstance().EdpDefaultImageType, fileName);

                // A null stream from GenerateStream is skipped, so the list stays empty in that
                // case.
                if (tms != null)
                {
                    tagMemoryStream.Add(tms);
                }

                PrintSetup(false);
            }

            return tagMemoryStream;
        }

        public void EvaluateErrorCounter(List<DataRow> tabRows, ref int countErrors)
        {
        }

        public void EvaluateRowCounters(List<DataRow> tabRows, ref int countSpm, ref int countSpmEdd, ref int countEddAdHoc)
        {
        }

        public List<DataRow> GetTabDataRows(List<SyreRa.EDGE.Task> tasks, DataRow locationRow)
        {
            return new List<DataRow>();
        }
        #endregion

        #region Constructors
        /// <summary>
        /// The signature popup is hidden on every toolbar. After that, whether each signature group
        /// shows is decided by the saved options applied in SetupSignature.
        /// </summary>
        public WaterLevelTableForm()
        {
            ////Standard
            InitializeComponent();

            this.ultraToolbarsManager1.Tools["signature_panel"].SharedProps.Visible = false;
        }
        #endregion

        #region UI Events
        private void UltraToolbarsManager1ToolClick(object sender, ToolClickEventArgs e)
        {
            // Keys are lower-cased before matching, so a tool keyed "FACILITY_COLUMN_EDIT" reaches
            // the "facility_column_edit" case.
            string key = e.Tool.Key.ToLower();

            switch (key)
            {
                #region Toolbar Events
                case "max_restore":
                    ////Maximize/Restore window
                    Main.GetInstance().MaximizeRestore();
                    break;
                case "save":
                    ////Save Current Edd
                    Main.GetInstance().SaveExistingEdd();
                    break;

                case "new":
                    ////New Activity Control
                    CreateNew();
                    break;

                case "delete":
                    ////Delete Selected Activity
                    Delete();
                    break;

                case "print":
                    ////Print
                    Print();
                    break;

                // The new size is saved first, then RefreshFonts reapplies it to each section and
                // reloads the form.
                case "font_size_increase":
                    ////Increase/Decrease Font
                    FontSize++;
                    RefreshFonts(FontSize);
                    break;

                // Decrements only above 1, so the size never drops below 1. RefreshFonts still
                // runs when the size is already 1.
                case "fonts_size_decrease":
                    ////Increase/Decrease Font
                    if (FontSize > 1)
                    {
                        FontSize--;
                    }
                    RefreshFonts(FontSize);
                    break;

                // After the chooser saves a new column setting, the form is cleared so the section
                // holds no row while it is rebuilt from that setting. UpdateForm then reloads the
                // current row into the new layout.
                case "facility_column_edit":
                    DataSectionForm.DisplayColumnChooser(_edgeFormat, WaterFormOptions, FACILITY_SECTION_KEY, TABLE_FACILITY);

                    UpdateForm(true);

                    RefreshDataSection(FACILITY_SECTION_KEY, _facilityDataSectionControlAutoSize);

                    UpdateForm();
                    break;

                case "water_level_column_edit":
                    // Same sequence as the facility case, applied to the water level general
                    // section.
                    DataSectionForm.DisplayColumnChooser(_edgeFormat, WaterFormOptions, WATER_LEVEL_SECTION_KEY, TABLE_WATER_LEVEL);

                    UpdateForm(true);

                    RefreshDataSection(WATER_LEVEL_SECTION_KEY, _waterLevelDataSectionControlAutoSize);

                    UpdateForm();
                    break;

                case "column_edit":
                    // Same sequence for the grid, which is rebuilt through
                    // RefreshDataTableSection. The chooser also receives the measurement date
                    // column in a separate list.
                    DataSectionForm.DisplayColumnChooser(_edgeFormat, WaterFormOptions, WATER_LEVEL_TABLE_KEY, TABLE_WATER_LEVEL, new List<string>() { COLUMN_MEASURED_DATE });

                    UpdateForm(true);

                    RefreshDataTableSection(WATER_LEVEL_TABLE_KEY, _dataSectionTableControl);

                    UpdateForm();
                    break;

                default:
                    key = e.Tool.Key.ToLower();

                    // Signature state buttons: key "signature_panel_1" drives group 1 and any
                    // other suffix drives group 2. The chained assignment saves the checked state
                    // and shows or hides the group in one step.
                    if (key.StartsWith("signature_panel_"))
                    {
                        StateButtonTool signatureToolState = e.Tool as StateButtonTool;

                        if (signatureToolState != null)
                        {
                            if (key.Equals("signature_panel_1"))
                            {
                                SignatureOptions.Signature1Visable = _signature1UltraExpandableGroupBox.Visible = signatureToolState.Checked;
                            }
                            else
                            {
                                SignatureOptions.Signature2Visable = _signature2UltraExpandableGroupBox.Visible = signatureToolState.Checked;
                            }
                        }
                    }
                    else if (key.StartsWith("signature_name"))
                    {
                        // Signature name text boxes: "signature_name_1" updates group 1 and any
                        // other key starting with "signature_name" updates group 2. The caption
                        // and the saved name are set together.
                        TextBoxTool signatureToolTextbox = e.Tool as TextBoxTool;

                        if (signatureToolTextbox != null)
                        {
                            if (key.Equals("signature_name_1"))
                            {
                                _signature1UltraExpandableGroupBox.Text = SignatureOptions.Signature1Name = signatureToolTextbox.Text;
                            }
                            else
                            {
                                _signature2UltraExpandableGroupBox.Text = SignatureOptions.Signature2Name = signatureToolTextbox.Text;
                            }
                        }
                    }
                    break;
                #endregion
            }
        }

        private void RefreshDataSection(string sectionSettingsKey, DataSectionControlAutoSize dataSectionTableControl)
        {
            // Reads the saved column setting and rebuilds the section from it. Unlike
            // RefreshDataTableSection, it does not call MarkReadonly.
            string setting = WaterFormOptions.GetUserOption(sectionSettingsKey);

            DataSectionControlAutoSize.RefreshDataSectionControl(dataSectionTableControl, setting);
        }

        private void RefreshDataTableSection(string sectionSettingsKey, DataSectionTableControl dataSectionTableControl)
        {
            string setting = WaterFormOptions.GetUserOption(sectionSettingsKey);

            DataSectionTableControl.RefreshDataSectionControl(dataSectionTableControl, setting);

            MarkReadonly();
        }

        private void Delete()
        {

            // Runs only with a current row and a Yes answer. When the grid holds exactly one row,
            // it deletes all rows without needing a selection. Otherwise it deletes the selected
            // rows, and if nothing is selected it shows a message and returns without refreshing.
            if (_waterLevelRow != null && _waterLevelRow.Row != null && DialogResult.Yes == MessageBox.Show(this, "Delete selected water level record(s)?", "Are you sure?", MessageBoxButtons.YesNo))
            {
                if (_dataSectionTableControl.RowCount() == 1)
                {
                    _dataSectionTableControl.DeleteAll();
                }
                else if (!_dataSectionTableControl.DeleteSelected())
                {
                        MessageBox.Show(this, "Please select a row to delete", "Row Selection", MessageBoxButtons.OK);
                        return;            
                }
                UpdateForm();
            }
        }
        #region UI Events

        private void ultraToolbarsManager1_BeforeToolbarListDropdown(object sender, BeforeToolbarListDropdownEventArgs e)
        {
            // Cancels the toolbar list dropdown. Together with AllowCustomize set to false in
            // SetupForm, this keeps users from changing the toolbars.
            e.Cancel = true;
        }
        #endregion
        #endregion
        #region Help Methods

        /// <summary>
        /// The central refresh. With clearForm true, _waterLevelRow stays null, so the grid,
        /// buttons, sections and signatures are all disabled or unbound. Signatures are enabled
        /// only for a non-SPM row and are refreshed only when visible. The final conditional
        /// dereferences _waterLevelRow only when ucSignature1 is enabled, which already implies the
        /// row is not null.
        /// </summary>
        private void UpdateForm(bool clearForm = false)
        {
            _waterLevelRow = null;

            if (!clearForm)
            {
                _waterLevelRow = ReturnWaterRow();
            }

            UpdateGrid(_waterLevelRow);
            UpdateToolbar(_waterLevelRow);
            UpdateGeneralSection(_waterLevelRow);

            ucSignature1.Enabled = ucSignature2.Enabled = _waterLevelRow != null && !_waterLevelRow.SPM;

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

        private void UpdateGrid(WaterLevelRow waterLevelRow)
        {
            // A null or SPM row disables the grid. RefreshHeight runs only when a row exists.
            if (waterLevelRow != null)
            {
                if (waterLevelRow.SPM)
                {
                    _dataSectionTableControl.Enabled = false;
                }
                else
                {
                    _dataSectionTableControl.Enabled = true;
                }

                _dataSectionTableControl.RefreshHeight();
            }   
            else
            {
                _dataSectionTableControl.Enabled = false;
            }
        }
        private void UpdateToolbar(WaterLevelRow waterLevelRow)
        {
            // Same rule as the signatures: Save and Delete are enabled only for a non-SPM water
            // level row.
            _deleteUltraButton.Enabled = _saveUltraButton.Enabled = waterLevelRow != null && !waterLevelRow.SPM;
        }

        /// <summary>
        /// Re-entrancy guard shared by UpdateGeneralSection and UpdateValue. While UpdateForRecord
        /// loads values into the proxies, their change events reach UpdateValue, which ignores them
        /// while this flag is set.
        /// </summary>
        bool Updating = false;

        private void UpdateGeneralSection(WaterLevelRow waterLevelRow)
        {
            Updating = true;

            // For an SPM pair, dr is the SPM activity row, and the water level section is loaded
            // with it and left enabled.
            DataRow dr = waterLevelRow != null ? waterLevelRow.Row : null;

            DataRow drF = null;

            if(dr != null)
            {
                // Picks the first facility row whose first column does not start with the first
                // character of the EDD comment indicator. If there is none, a blank facility row
                // is added to the EDD, so loading any water row ensures that a facility row
                // exists.
                drF = _edgeFormat.Edd.Tables[TABLE_FACILITY].Select().FirstOrDefault(x => !x[0].ToString().StartsWith(_edgeFormat.Edd.CommentIndicator[0].ToString()));

                if (drF == null)
                {
                    drF = _edgeFormat.Edd.Tables[TABLE_FACILITY].NewRow();

                    _edgeFormat.Edd.Tables[TABLE_FACILITY].Rows.Add(drF);
                }
            }
            // With no current row, both sections receive null and are disabled.
            _facilityDataSectionControlAutoSize.UpdateForRecord(drF);
            _facilityDataSectionControlAutoSize.Enabled = dr != null;

            _waterLevelDataSectionControlAutoSize.UpdateForRecord(dr);
            _waterLevelDataSectionControlAutoSize.Enabled = dr != null;

            Updating = false;
        }
        #endregion

        #region Setup Form
        private void SetupForm(Format format)
        {
            /////Setup Form Options
            WaterFormOptions = new FormOptions(this.GetType(), format.FormatName);
            // Runs in this order because each Setup* method reads user options, and those must
            // already be scoped to this format's name. Signatures are rebuilt over the new
            // options.
            SignatureOptions = new SignatureOptions(WaterFormOptions, SIGNATURE_1_KEY, SIGNATURE_2_KEY);

            ////Prevent Modification for Toolbars
            this.ultraToolbarsManager1.ToolbarSettings.AllowCustomize = DefaultableBoolean.False;

            ////Sets the form design which includes labels and background design
            SetupTitlePanel(format);
            SetupGeneralSection(format);
            SetupGrid(format);
            SetupSignature(format);

            // The form starts cleared; data loads only when the tab is selected.
            UpdateForm(true);
        }

        private void SetupTitlePanel(Format format)
        {
            Helpers.Forms.SetupLogoPictureBox(format, _logoPictureBox);

            _buttonFlowLayoutPanel.Font = new Font(_buttonFlowLayoutPanel.Font.Name, FontSize);

            if (format.Config != null)
            {
                _titleLabel.Text = format.Config.GetTabCaption(this.Name);
            }

            // The title is 1.4 times the base size, truncated to an integer: 10 gives 14 and 11
            // gives 15.
            int size1 = (int)(FontSize * 1.4);
            _titleLabel.Font = new Font(_titleLabel.Font.Name, size1);
        }

        private void SetupGeneralSection(Format format)
        {

            _waterLevelDataSectionControlAutoSize.Font = new Font(_waterLevelDataSectionControlAutoSize.Font.Name, FontSize);
            string setting = WaterFormOptions.GetUserOption(WATER_LEVEL_SECTION_KEY);

            // Each section is built from its saved column setting. An empty or missing setting is
            // passed through as is.
            DataSectionControlAutoSize.SetupDataSectionControl(_waterLevelDataSectionControlAutoSize, format, TABLE_WATER_LEVEL, setting);

            _facilityDataSectionControlAutoSize.Font = new Font(_facilityDataSectionControlAutoSize.Font.Name, FontSize);
            setting = WaterFormOptions.GetUserOption(FACILITY_SECTION_KEY);

            DataSectionControlAutoSize.SetupDataSectionControl(_facilityDataSectionControlAutoSize, format, TABLE_FACILITY, setting);
            // The facility section is set up not to require a sys_loc_code.
            _facilityDataSectionControlAutoSize.isSysLocCodeRequired = false;
            // Hooks change events on every water level proxy editor so that edits reach
            // UpdateValue. Date editors use ValueChanged; all other editors use TextChanged.
            foreach (ProxyControl pc in _waterLevelDataSectionControlAutoSize.GetControls().OfType<ProxyControl>())
            {
                if (pc.ProxySectionName.Equals(TABLE_WATER_LEVEL))
                {
                    if (pc.ProxyFormControl is UltraDateTimeEditor)
                    {
                        (pc.ProxyFormControl as UltraDateTimeEditor).ValueChanged += ProxyFormControl_ValueChanged;
                    }
                    else
                        pc.ProxyFormControl.TextChanged += ProxyFormControl_TextChanged;
                }
            }
        }

        private void SetupGrid(Format format)
        {
            string setting = WaterFormOptions.GetUserOption(WATER_LEVEL_TABLE_KEY);

            // Links the grid to the SPM activity table, with the water level activity type and the
            // mapping returned by SPMHelper, before the grid is built.
            _dataSectionTableControl.SPMTableDetails = new SPMTableDetails()
            {
                TableSpmActivityType = ACTIVITY_WATER_LEVEL,
                SPMLinkTable = DataTableProxyMulti.SpmTables.SPM_ACTIVITY,
                SPMMapping = SPMHelper.ReturnWaterLevelSPMMapping()
            };

            DataSectionTableControl.SetupDataSectionTableControl(_dataSectionTableControl, format, TABLE_WATER_LEVEL, setting);

            _dataSectionTableControl.Font = new Font(_dataSectionTableControl.Font.Name, FontSize);

            // Turned on after setup, so RefreshHeight calls size the grid to its rows.
            _dataSectionTableControl.AutoSizeHeight = true;
        }

        private void SetupSignature(Format format)
        {
            // Tools are looked up by designer key and cast. Saved visibility and names are written
            // into both the toolbar tools and the group boxes, so the two stay in agreement.
            StateButtonTool stateButtonToolSign1 = this.ultraToolbarsManager1.Tools["signature_panel_1"] as StateButtonTool;
            StateButtonTool stateButtonToolSign2 = this.ultraToolbarsManager1.Tools["signature_panel_2"] as StateButtonTool;

            stateButtonToolSign1.Checked = _signature1UltraExpandableGroupBox.Visible = SignatureOptions.Signature1Visable;
            stateButtonToolSign2.Checked = _signature2UltraExpandableGroupBox.Visible = SignatureOptions.Signature2Visable;

            ucSignature1.RefreshSig();
            ucSignature2.RefreshSig();

            TextBoxTool textBoxToolSign1 = this.ultraToolbarsManager1.Tools["signature_name_1"] as TextBoxTool;
            TextBoxTool textBoxToolSign2 = this.ultraToolbarsManager1.Tools["signature_name_2"] as TextBoxTool;

            textBoxToolSign1.Text = _signature1UltraExpandableGroupBox.Text = SignatureOptions.Signature1Name;
            // Each signature control receives its option key as its SignatureName.
            ucSignature1.SignatureName = SignatureOptions.Signature1Key;

            textBoxToolSign2.Text = _signature2UltraExpandableGroupBox.Text = SignatureOptions.Signature2Name;
            ucSignature2.SignatureName = SignatureOptions.Signature2Key;

            ucSignature1.EDGEFormat = ucSignature2.EDGEFormat = format;

            _signature1UltraExpandableGroupBox.Font = new Font(_signature1UltraExpandableGroupBox.Font.Name, FontSize);
            _signature2UltraExpandableGroupBox.Font = new Font(_signature1UltraExpandableGroupBox.Font.Name, FontSize);
        }

        private void MarkReadonly()
        {
        }
        #endregion
        #region UI Events

        private void GeneralHideUltraButton_Click(object sender, EventArgs e)
        {
            // Both sections start minimized in the designer, so toggling each one keeps them in
            // step.
            _facilityDataSectionControlAutoSize.Minimized = !_facilityDataSectionControlAutoSize.Minimized;
            _waterLevelDataSectionControlAutoSize.Minimized = !_waterLevelDataSectionControlAutoSize.Minimized;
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

        private void _newLocationUltraButton_Click(object sender, EventArgs e)
        {
            // The prompt uses the configured caption for sys_loc_code. Empty input and existing
            // codes are rejected with a message.
            string textboxNameWell = _edgeFormat.Config.GetColumnCaption(TABLE_LOCATION, COLUMN_SYS_LOC_CODE);
            string txtInput = string.Empty;

            if (InputDialog.Show(this, string.Format("Enter a new {0}", textboxNameWell), "New Location", string.Empty, _waterLevelDataSectionControlAutoSize.Font, out txtInput) == DialogResult.OK)
            {
                if (!string.IsNullOrEmpty(txtInput))
                {
                    // Single quotes are doubled for the DataTable filter, so "MW'1" becomes
                    // 'MW''1'.
                    if (_edgeFormat.Edd.Tables[TABLE_LOCATION].Select(string.Format("{0} = '{1}'", COLUMN_SYS_LOC_CODE, txtInput.Replace("'", "''"))).Count() == 0)
                    {
                        // The new location row has only sys_loc_code set before it is added.
                        DataRow drLocation = _edgeFormat.Edd.Tables[TABLE_LOCATION].NewRow();
                        drLocation[COLUMN_SYS_LOC_CODE] = txtInput;
                        _edgeFormat.Edd.Tables[TABLE_LOCATION].Rows.Add(drLocation);
                        this.UpdateForm();
                    }
                    else
                    {
                        MessageBox.Show(this, string.Format("{0} alread exists", textboxNameWell), "Error", MessageBoxButtons.OK);
                    }
                }
                else
                {
                    MessageBox.Show(this, string.Format("{0} cannot be empty", textboxNameWell), "Error", MessageBoxButtons.OK);
                }
            }
        }

        private void CreateNew()
        {
            //if SPM, auto-create records
            //else if not SPM, add ad-hoc record
            if (_waterLevelRow != null && _waterLevelRow.SPM)
            {
                string strFilter = string.Format("{0} = '{1}'", COLUMN_ACTIVITY_CODE, WATER_LEVEL_TABLE_KEY);

                DataRow[] drSPMsActivity = _edgeFormat.Edd.Tables[TABLE_SPM_ACTIVITY].Select(strFilter);

                DateTime MeasuredDate = DateTime.Now;
                foreach (DataRow drSPMActivity in drSPMsActivity)
                {
                    if (_edgeFormat.Edd.Tables[TABLE_WATER_LEVEL].Select(string.Format("{0} = '{1}'", COLUMN_SYS_LOC_CODE, drSPMActivity[COLUMN_SYS_LOC_CODE].ToString().Replace("'", "''"))).Count() == 0)
                    {
                        CreateWaterLevelRow(drSPMActivity[COLUMN_SYS_LOC_CODE].ToString(), MeasuredDate, drSPMActivity[COLUMN_SPM_TASK].ToString());
                    }
                }

                UpdateForm();

                return;
            }

            Task task;

            // Ad-hoc path: proceeds only when CheckTask succeeds. The user's chosen locations then
            // each get a new row.
            if (Helpers.Forms.CheckTask(_edgeFormat, out task))
            {
                List<DataRow> locationRows = Helpers.Forms.FindLocationsToCreate(this, _edgeFormat, Main.GetInstance().GetLocationChooser(), TABLE_LOCATION, COLUMN_LOCATION_SORT, TABLE_WATER_LEVEL);

                if (locationRows.Count > 0)
                {
                    // The current water row, if any, serves as the template. Its measurement date
                    // is reused, and a date that fails to parse stops the method before any row is
                    // created.
                    DataRow copyLogRow = _waterLevelRow != null ? _waterLevelRow.Row : null;

                    DateTime md = DateTime.Now;
                    if (copyLogRow != null && !DateTime.TryParse(_waterLevelRow.Row[COLUMN_MEASURED_DATE].ToString(), out md))
                    {
                        MessageBox.Show(this, "Error retrieving date, unable to create new row", "Error", MessageBoxButtons.OK, MessageBoxIcon.Error);

                        return;
                    }
                    foreach (DataRow location in locationRows)
                    {
                        // When task is null, task?.TaskCode + "" yields an empty string instead of
                        // null.
                        CreateWaterLevelRow(location[COLUMN_SYS_LOC_CODE].ToString(), md, task?.TaskCode + "", copyLogRow);
                    }
                    // Without a template, UpdateForm picks up the new first row. With one, the
                    // current row stays and the grid only resizes.
                    if (copyLogRow == null)
                    {
                        UpdateForm();
                    }
                    else
                    {
                        _dataSectionTableControl.RefreshHeight();
                    }
                }
            }
        }

        /// <summary>
        /// Builds a row through EDDHelper and sets location, task, owner (the form name) and date.
        /// The date is written with the "g" format, so it follows the current culture's short date
        /// and time.
        /// </summary>
        private void CreateWaterLevelRow(string sys_loc_code, DateTime dateTime, string taskCode, DataRow copyWaterRow = null)
        {
            DataRow drWaterLevel = EDDHelper.CreateEDDRow(_edgeFormat, TABLE_WATER_LEVEL, false);

            drWaterLevel[_edgeFormat.FormatInfo.GetLocationColKey()] = sys_loc_code;
            drWaterLevel[_edgeFormat.FormatInfo.GetTaskCodeKey()] = taskCode;
            drWaterLevel[COLUMN_MEASURED_DATE] = dateTime.ToString("g");
            drWaterLevel[COLUMN_RECORD_OWNER] = this.Name.ToString().Trim();

            if (copyWaterRow != null)
            {
                // Copies from the template only the fields shown in the water level general
                // section, and only into fields that are null on the new row, so values filled by
                // CreateEDDRow are kept.
                foreach (ProxyControl pc in _waterLevelDataSectionControlAutoSize.GetControls().OfType<ProxyControl>())
                {
                    if (pc.ProxySectionName.Equals(TABLE_WATER_LEVEL) && drWaterLevel.IsNull(pc.ProxySectionField) && !copyWaterRow.IsNull(pc.ProxySectionField))
                    {
                        drWaterLevel[pc.ProxySectionField] = copyWaterRow[pc.ProxySectionField];
                    }
                }
            }

            if (drWaterLevel.IsNull(COLUMN_DEPTH) || string.IsNullOrEmpty(drWaterLevel[COLUMN_DEPTH].ToString()))
            {
                if (!drWaterLevel.IsNull(COLUMN_DEPTH_READONLY))
                {
                    drWaterLevel[COLUMN_DEPTH] = drWaterLevel[COLUMN_DEPTH_READONLY];
                }
            }
            // The row is added only after every field is set.
            _edgeFormat.Edd.Tables[TABLE_WATER_LEVEL].Rows.Add(drWaterLevel);
        }

        private WaterLevelRow ReturnWaterRow()
        {
            WaterLevelRow find = null;
            // The first water level row whose first column does not start with the comment
            // indicator's first character becomes the candidate.
            DataRow dr = _edgeFormat.Edd.Tables[TABLE_WATER_LEVEL].Select().FirstOrDefault(x => !x[0].ToString().StartsWith(_edgeFormat.Edd.CommentIndicator[0].ToString()));
            if (_spmCheck)
            {
                string strFilter = string.Format("{0} = '{1}'", COLUMN_ACTIVITY_CODE, WATER_LEVEL_TABLE_KEY);

                DataRow[] drSPMsActivity = _edgeFormat.Edd.Tables[TABLE_SPM_ACTIVITY].Select(strFilter);

                // When SPM activities exist and a water row has a parseable date, rows are added
                // for SPM locations that lack one, copied from that row, and seeding is switched
                // off. If the date does not parse, the flag stays set and seeding is retried on
                // the next call.
                if (drSPMsActivity.Length > 0)
                {
                    if (dr != null)
                    {
                        DateTime MeasuredDate = DateTime.Now;

                        if (DateTime.TryParse(dr[COLUMN_MEASURED_DATE].ToString(), out MeasuredDate))
                        {
                            string task = dr[COLUMN_TASK].ToString();

                            foreach (DataRow drSPMActivity in drSPMsActivity)
                            {
                                if (_edgeFormat.Edd.Tables[TABLE_WATER_LEVEL].Select(string.Format("{0} = '{1}'", COLUMN_SYS_LOC_CODE, drSPMActivity[COLUMN_SYS_LOC_CODE].ToString().Replace("'", "''"))).Count() == 0)
                                {
                                    CreateWaterLevelRow(drSPMActivity[COLUMN_SYS_LOC_CODE].ToString(), MeasuredDate, task, dr);
                                }
                            }

                            _spmCheck = false;
                        }
                    }
                    else
                    {
                        // With SPM activities but no water rows, the first SPM activity row is
                        // returned as a read-only pair.
                        find = new WaterLevelRow(drSPMsActivity[0], true);
                    }
                }
                else
                    _spmCheck = false;
            }

            // Any water row overrides that choice, so the SPM pair appears only when the water
            // level table has no usable row.
            if (dr != null)
            {
                find = new WaterLevelRow(dr, false);
            }

            return find;
        }

        private void _waterLevelDataSectionControlAutoSize_SizeChanged(object sender, EventArgs e)
        {
            // Keeps the title, buttons, grid and signature groups the same width as the water
            // level section.
            _titlePanel.Width = _waterLevelDataSectionControlAutoSize.Width;
            _buttonFlowLayoutPanel.MinimumSize = new Size(_waterLevelDataSectionControlAutoSize.Width, 0);
            _dataSectionTableControl.Width = _waterLevelDataSectionControlAutoSize.Width;
            _signature1UltraExpandableGroupBox.Width = _waterLevelDataSectionControlAutoSize.Width;
            _signature2UltraExpandableGroupBox.Width = _waterLevelDataSectionControlAutoSize.Width;
        }

        /// <summary>
        /// Reapplies the size to each section, rebuilds the sections so their layouts follow the
        /// new font, then reloads the current row.
        /// </summary>
        private void RefreshFonts(int fontSize)
        {
            _buttonFlowLayoutPanel.Font = new Font(_buttonFlowLayoutPanel.Font.Name, fontSize);
            _titleLabel.Font = new Font(_titleLabel.Font.Name, (int)(fontSize * 1.4));
            _dataSectionTableControl.Font = new Font(_dataSectionTableControl.Font.Name, fontSize);
            _waterLevelDataSectionControlAutoSize.Font = new Font(_waterLevelDataSectionControlAutoSize.Font.Name, fontSize);
            _facilityDataSectionControlAutoSize.Font = new Font(_facilityDataSectionControlAutoSize.Font.Name, fontSize);
            _signature2UltraExpandableGroupBox.Font = new Font(_signature2UltraExpandableGroupBox.Font.Name, fontSize);

            RefreshDataTableSection(WATER_LEVEL_TABLE_KEY, _dataSectionTableControl);
            RefreshDataSection(WATER_LEVEL_SECTION_KEY, _waterLevelDataSectionControlAutoSize);
            RefreshDataSection(FACILITY_SECTION_KEY, _facilityDataSectionControlAutoSize);

            UpdateForm();
        }

        private void ProxyFormControl_TextChanged(object sender, EventArgs e)
        {
            UpdateValue(sender);
        }

        private void ProxyFormControl_ValueChanged(object sender, EventArgs e)
        {
            UpdateValue(sender);
        }

        /// <summary>
        /// Copies the edited value into every water level row except the current one, and only when
        /// the current row is not SPM. The ProxyControl is found three parents above the editor.
        /// </summary>
        private void UpdateValue(object sender)
        {
            if (!Updating && sender is Control)
            {
                Updating = true;
                //Easiest was to update all user editable data in tab
                ProxyControl proxyControl = (sender as Control).Parent.Parent.Parent as ProxyControl;

                if (proxyControl != null && _waterLevelRow != null && !_waterLevelRow.SPM)//Don't update SPM rows
                {
                    
                    string value = string.Empty;

                    if (sender is UltraComboEditor)
                    {
                        value = (sender as UltraComboEditor).Text;
                    }
                    else if (sender is UltraTextEditor)
                    {
                        value = (sender as UltraTextEditor).Text;
                    }
                    else if (sender is UltraCombo)
                    {
                        value = (sender as UltraCombo).Text;
                    }
                    else if ((sender is UltraDateTimeEditor))
                    {
                        value = Convert.ToString((sender as UltraDateTimeEditor).Value);
                    }

                    // A value ending in a space is not copied. For example, "abc " is skipped
                    // until the trailing space is removed.
                    if (!value.EndsWith(" "))
                    {
                        foreach (DataRow dr in _edgeFormat.Edd.Tables[TABLE_WATER_LEVEL].Rows)
                        {
                            if (dr != _waterLevelRow.Row)
                            {
                                // An empty date is written as DBNull, while empty text stays an
                                // empty string.
                                dr[proxyControl.ProxySectionField] = (value.Length == 0 && sender is UltraDateTimeEditor) ? (object)DBNull.Value : value;
                            }
                        }
                    }
                }
                Updating = false;
            }
        }

        private void ActivityForm_Fill_Panel_SizeChanged(object sender, EventArgs e)
        {
            // Layout is suspended so the two size changes lay out once.
            _mainFlowLayoutPanel.SuspendLayout();
            _mainFlowLayoutPanel.MinimumSize = _mainFlowLayoutPanel.MaximumSize = new Size(ActivityForm_Fill_Panel.Width, 0);
            _mainFlowLayoutPanel.ResumeLayout();
        }
        #endregion
    }
}
