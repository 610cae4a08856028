/*
 * Edits field sample data for the locations picked in the main location chooser, and links data
 * sections, two field result controls, a chain-of-custody container and selector, signatures and a
 * batch grid. The host drives it through the ITabForm handlers. Opening a format stores it and
 * runs SetupForm and SetupCOC. Opening an EDD initialises the COC container. Selecting this tab
 * subscribes ColumnChanged handlers on the sample, location and water purge tables and loads the
 * selected locations, and selecting another tab removes them and clears the location. AddWeather
 * copies climate values from another sample at the same location.
 */
using SyreRa.EDGE;
using SyreRa.EDGE.Forms;
using SyreRa.EDGE.Structures.COC;
using Infragistics.Win.UltraWinGrid;
using Infragistics.Win.UltraWinToolbars;
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Linq;
using System.Windows.Forms;
using EDGE.CustomForms.Helpers;
using EDGE.CustomForms.Controls;
using EDGE.CustomForms.Model;
using SyreRa.EDGE.Extra.COC;

namespace EDGE.CustomForms.Forms
{
    public partial class FieldSampleForm : Form, ITabForm, IFormSnapshot, ITabFormDataStatus, ITabExporterLite
    {
        #region Fields
        private List<string> previousPinList = new List<string>();
        /// <summary>
        /// Passed to cocSelector1.RefreshCheckBoxList right after LoadPinnedItems runs, both when a
        /// location is selected and when this tab is selected.
        /// </summary>
        private List<string> currentPinList = new List<string>();
        private SectionColumnList _batchHeaders = new SectionColumnList();

        #region Form Tables
        /// <summary>
        /// These names index _edgeFormat.Edd.Tables. SAMPLE_TABLE, LOCATION_TABLE and
        /// WATER_PURGE_TABLE are the tables whose ColumnChanged events are hooked while the tab is
        /// active, so renaming one changes which table is watched.
        /// </summary>
        private const string LOCATION_TABLE = "Location_v1";
        private const string EQUIPMENT_TABLE = "measurement_equipment";
        private const string SAMPLE_TABLE = "FieldSample_v1";
        private const string WATER_PURGE_TABLE = "WaterLevel_Purge";
        private const string FIELD_RESULT_TABLE = "FieldResults_v1";
        private const string COC_TABLE = "COC_v1";
        private const string SPM_ACTIVITY_TABLE = "ActivitySPM_v1";
        private const string LOC_PARAM_TABLE = "LocationParameter_v1";
        private const string CONST_WATER_LEVEL = "water_level";
        private const string TABLE_WATER_LEVEL = "WaterLevel_v1";
        #endregion

        #region Column Names
        /// <summary>
        /// COLUMN_SYS_LOC_CODE and COLUMN_SYS_SAMPLE_CODE are read by AddWeather to find the row's
        /// location and to leave the row itself out of the matches.
        /// </summary>
        private const string COLUMN_SYS_LOC_CODE = "sys_loc_code";
        private const string COLUMN_SYS_SAMPLE_CODE = "sys_sample_code";
        private const string COLUMN_EDGE_ID = "EDGE_rowID";
        private const string COLUMN_EDGE_PARENT_ID = "EDGE_parent_rowID";
        private const string COLUMN_ACTIVITY_CODE = "activity_code";
        private const string COLUMN_PARAM_CODE = "parameter_code";
        private const string COLUMN_SAMPLE_DATE = "sample_date";
        private const string COLUMN_RECORD_OWNER = "record_owner";
        private const string COLUMN_VOL_UNIT = "vol_unit";
        private const string COLUMN_PURGE_MEASUREMENT = "purge_measurement";
        #endregion

        #region Section Data Keys
        private const string VOLUME_PURGE_SECTION_KEY = "VOLUMNE_PURGE";
        private const string WATER_LEVEL_SECTION_KEY = "WATER_LEVEL";
        private const string EQUIPMENT_SECTION_KEY = "EQUIPMENT";
        private const string LOCATION_SECTION_KEY = "LOCATION";
        private const string SAMPLE_SECTION_KEY = "SAMPLE";
        private const string CLIMATE_SECTION_KEY = "CLIMATE_CONDITIONS";
        private const string ACTIVITIES_SECTION_KEY = "ACTIVITIES";

        private const string SAMPLE_PROPERTIES_KEY = "SAMPLE_PROPERTIES";
        private const string CLIMATE_PROPERTIES_KEY = "CLIMATE_CONDITIONS_PROPERTIES";
        private const string VOLUME_PROPERTIES_KEY = "VOLUMNE_PURGE_PROPERTIES";
        private const string EQUIPMENT_PROPERTIES_KEY = "EQUIPMENT_PROPERTIES";
        private const string WATER_LEVEL_PROPERTIES_KEY = "WATER_LEVEL_PROPERTIES";
        private const string LOCATION_PROPERTIES_KEY = "LOCATION_PROPERTIES";

        private const string RESULT_KEY = "results_visibility";
        private const string RESULT2_KEY = "results2_visibility";
        private const string CONTAINERS_KEY = "containers_visibility";
        /// <summary>
        /// Both signature keys are handed to SignatureOptions when it is first built, so they name
        /// the two signature entries inside SampleFormOptions.
        /// </summary>
        private const string SIGNATURE_1_KEY = "signature";
        private const string SIGNATURE_2_KEY = "signature_2";
        private const string COC_ANALYSIS_KEY = "lab coc  analysis";
        private const string BATCH_KEY = "fieldbatchpartnervisibility";
        private const string CONTROLS_ORDER_KEY = "CONTROLS_ORDER";
        #endregion

        #region String constants
        private const string DELIM_PROP = ",";
        private const string ACTIVITY_NEW = "new_activity";
        private const string ACTIVITY_SECTION = "activity_section";
        private const string LOCKED = "Locked";
        private const string LOCKED2 = "Locked2";
        private const string BATCH_TITLE = "BATCH_TITLE";
        #endregion

        #region Local Variables
        /// <summary>
        /// While true, Handler_AfterLocationSelected does nothing, so a change of location chooser
        /// selection made during data creation does not reload the form.
        /// </summary>
        private bool _creatingNewData = false;
        /// <summary>
        /// ErrorUpdate refreshes the chooser's data status for this row; while it is null, column
        /// changes refresh nothing. Handler_BeforeEddOpen resets it to null.
        /// </summary>
        private DataRow _locationRow = null;
        /// <summary>
        /// Set in Handler_AfterFormatOpened. Handler_AfterEddOpen reads
        /// _edgeFormat.Edd.CommentIndicator and tab selection reads _edgeFormat.Edd.Tables with no
        /// null check, so a format must be opened before either runs.
        /// </summary>
        private Format _edgeFormat = null;
        /// <summary>
        /// Pinned COC items and the field result location handlers are refreshed only while this is
        /// non-null. Handler_BeforeEddOpen clears it.
        /// </summary>
        private SPMHelper.SampleRow _sampleRow = null;
        private List<IUserInputField> dmUserInputFields = null;
        private List<SPMHelper.SampleRow> sampleRows = null;
        private List<DataRow> _locationRowList = new List<DataRow>();
        private LiteManager liteManager = null;
        private List<LiteForm> liteFormList = new List<LiteForm>();
        private UserOptions _formUserOptions = new UserOptions("SyreRa.EDGE.Forms.AddSaMag", SyreRa.Common.CurrentUser.GetCurrentUser());
        /// <summary>
        /// True while this form is the active tab. It gates location handling, and it makes leaving
        /// the tab remove the table handlers only when they were added.
        /// </summary>
        private bool tabSelected = false;
        #endregion

        #region Controls
        private System.ComponentModel.IContainer components;
        private UltraToolbarsManager ultraToolbarsManager1;
        private Panel GroundwaterForm_Fill_Panel;
        private UltraToolbarsDockArea _SurfaceWaterMonitoring_Toolbars_Dock_Area_Left;
        private UltraToolbarsDockArea _SurfaceWaterMonitoring_Toolbars_Dock_Area_Right;
        private UltraToolbarsDockArea _SurfaceWaterMonitoring_Toolbars_Dock_Area_Bottom;
        private UltraToolbarsDockArea _SurfaceWaterMonitoring_Toolbars_Dock_Area_Top;
        private FlowLayoutPanel flowLayoutPanel1;
        private COCSelector cocSelector1;
        private Panel panel1;
        internal Label _titleLabel;
        private SyreRa.EDGE.Extra.Controls.EDGEPrintDocument edgePrintDocument1;
        private Infragistics.Win.Printing.UltraPrintPreviewDialog ultraPrintPreviewDialog1;
        private Infragistics.Win.Misc.UltraExpandableGroupBox ultraExpandableGroupBox2;
        private Infragistics.Win.Misc.UltraExpandableGroupBoxPanel ultraExpandableGroupBoxPanel2;
        private Infragistics.Win.Misc.UltraExpandableGroupBoxPanel ultraExpandableGroupBoxPanel3;
        private Infragistics.Win.UltraWinEditors.UltraTextEditor _labUltraTextEditor;
        private Label label1;
        private COCContainerControl cocContainerControl1;
        private FlowLayoutPanel flowLayoutPanel2;
        private Infragistics.Win.Misc.UltraButton ultraButton1;
        private Infragistics.Win.Misc.UltraExpandableGroupBox ultraExpandableGroupBox1;
        private Infragistics.Win.Misc.UltraExpandableGroupBoxPanel ultraExpandableGroupBoxPanel1;
        private ucSignature ucSignature1;
        internal PictureBox _logoPictureBox;
        private Infragistics.Win.Misc.UltraExpandableGroupBox _spmWorkUltraExpandableGroupBox;
        private Infragistics.Win.Misc.UltraExpandableGroupBoxPanel ultraExpandableGroupBoxPanel7;
        private FlowLayoutPanel flowLayoutPanel4;
        private LinkLabel _activitiesLinkLabel;
        private LinkLabel _waterLevelLinkLabel;
        private DataSectionControl _locationDataSectionControl;
        private DataSectionControl _sampleDataSectionControl;
        private DataSectionControl _climateDataSectionControl;
        private DataSectionControl _waterDataSectionControl;
        private DataSectionControl _volumnDataSectionControl;
        private FlowLayoutPanel _activitiesFlowLayoutPanel;
        private Infragistics.Win.Misc.UltraExpandableGroupBox ultraExpandableGroupBox4;
        private Infragistics.Win.Misc.UltraExpandableGroupBoxPanel ultraExpandableGroupBoxPanel4;
        private ucSignature ucSignature2;
        private UltraToolbarsManager _fieldResultsUltraToolbarsManager;
        private Panel ultraExpandableGroupBoxPanel2_Fill_Panel;
        private UltraToolbarsDockArea _ultraExpandableGroupBoxPanel2_Toolbars_Dock_Area_Left;
        private UltraToolbarsManager _cocUltraToolbarsManager;
        private UltraToolbarsDockArea _ultraExpandableGroupBoxPanel2_Toolbars_Dock_Area_Right;
        private UltraToolbarsDockArea _ultraExpandableGroupBoxPanel2_Toolbars_Dock_Area_Bottom;
        private UltraToolbarsDockArea _ultraExpandableGroupBoxPanel2_Toolbars_Dock_Area_Top;
        private FlowLayoutPanel _mainFlowLayoutPanel;
        private DataSectionControl _equipmentDataSectionControl;
        private Infragistics.Win.Misc.UltraExpandableGroupBoxPanel ultraExpandableGroupBoxPanel5;
        private Panel panel2;
        private UltraToolbarsDockArea ultraToolbarsDockArea1;
        private UltraToolbarsDockArea ultraToolbarsDockArea2;
        private UltraToolbarsDockArea ultraToolbarsDockArea3;
        private UltraToolbarsDockArea __fieldResultsUltraExpandableGroupBoxPanel_Toolbars_Dock_Area_Top;
        internal UltraGrid ultraGrid1;
        private UltraToolbarsManager ultraToolbarsManager2;
        private UltraToolbarsManager ultraToolbarsManager22;
        private Infragistics.Win.Misc.UltraExpandableGroupBox ultraExpandableGroupBox3;
        private Panel ultraExpandableGroupBoxPanel3_Fill_Panel;
        private Infragistics.Win.Misc.UltraExpandableGroupBoxPanel ultraExpandableGroupBoxPanel6;
        private UltraToolbarsManager _fieldResults2UltraToolbarsManager;
        private Panel _fieldResultsUltraExpandableGroupBoxPanel_Fill_Panel;
        private Panel _fieldResults2UltraExpandableGroupBoxPanel_Fill_Panel;
        private UltraToolbarsManager ultraToolbarsManager3;
        private Control control1;
        private Infragistics.Win.Misc.UltraExpandableGroupBox _fieldResultsUltraExpandableGroupBox;
        private Infragistics.Win.Misc.UltraExpandableGroupBoxPanel ultraExpandableGroupBoxPanel8;
        private FieldResultsAutoSize _fieldResultsControl1;
        private Infragistics.Win.Misc.UltraExpandableGroupBox _fieldResults2UltraExpandableGroupBox;
        private Infragistics.Win.Misc.UltraExpandableGroupBoxPanel ultraExpandableGroupBoxPanel9;
        private FieldResultsAutoSize _fieldResultsControl2;
        private Infragistics.Win.Misc.UltraExpandableGroupBox ultraExpandableGroupBox5;
        private Infragistics.Win.Misc.UltraExpandableGroupBoxPanel ultraExpandableGroupBoxPanel10;
        internal UltraGrid _fieldBatchGrid;
        private UltraToolbarsManager ultraToolbarsManager4;
        #endregion
        #endregion

        /// <summary>
        /// Name is set before InitializeComponent. It is the key later passed to
        /// GetFormTitleCaption to fetch the title text.
        /// </summary>
        public FieldSampleForm()
        {
            this.Name = "FieldSampleForm";
            InitializeComponent();
        }

        //Field batch partner property
        public string FieldBatchPartner
        {
            // The value lives in SampleFormOptions under the "FieldBatchPartner" key rather than
            // in a field, so the getter returns whatever that store holds for the key.
            set
            {
                SampleFormOptions.SetUserOption("FieldBatchPartner", value);
            }
            get
            {
                return SampleFormOptions.GetUserOption("FieldBatchPartner");
            }
        }

        #region Form Options
        /// <summary>
        /// Built on first read from the form's runtime type. Setting it to null makes the next read
        /// build a new one.
        /// </summary>
        private FormOptions _sampleFormOptions = null;
        private FormOptions SampleFormOptions
        {
            set
            {
                _sampleFormOptions = value;
            }
            get
            {
                if (_sampleFormOptions == null)
                {
                    _sampleFormOptions = new FormOptions(this.GetType());
                }
                return _sampleFormOptions;
            }
        }

        private SignatureOptions _signatureOptions = null;
        /// <summary>
        /// Built lazily from SampleFormOptions and the two signature keys. Once built, it keeps the
        /// options instance it was given, even if SampleFormOptions is replaced later.
        /// </summary>
        private SignatureOptions SignatureOptions
        {
            set
            {
                _signatureOptions = value;
            }
            get
            {
                if (_signatureOptions == null)
                {
                    _signatureOptions = new SignatureOptions(SampleFormOptions, SIGNATURE_1_KEY, SIGNATURE_2_KEY);
                }
                return _signatureOptions;
            }
        }
        #endregion

        #region Implement ITabForm
        public void Handler_AfterEddClosed(object sender, EventArgsEdd e)
        {
        }

        public void Handler_AfterEddOpen(object sender, EventArgsEdd e)
        {
            // Location and tab handlers check Enabled and skip their updates while it is false, so
            // enabling here lets them act once an EDD is open.
            this.Enabled = true;
            // The COC container gets the first character of the EDD's comment indicator. This
            // needs _edgeFormat, so the format must already be opened.
            cocContainerControl1.Initialise(e.Edd, e.Rvf, _edgeFormat.Edd.CommentIndicator[0]);
            cocContainerControl1.DisplayPrintCheckbox = false;
            cocContainerControl1.DisplaySysSampleId = false;
            cocContainerControl1.AutoExpandControlHeightToGrid = true;

            // Both field result controls get the same event after the COC container is set up.
            _fieldResultsControl1.Handler_AfterEddOpen(sender, e);
            _fieldResultsControl2.Handler_AfterEddOpen(sender, e);
        }

        public void Handler_AfterFormatOpened(object sender, EventArgsFormat e)
        {
            // Stored before anything else so that later handlers, which read _edgeFormat, see the
            // new format.
            _edgeFormat = e.Format;

            SetupForm(e.Format);

            _fieldResultsControl1.Handler_AfterFormatOpened(sender, e);
            _fieldResultsControl2.Handler_AfterFormatOpened(sender, e);
            // With no Config the title label keeps its current text.
            if (e.Format.Config != null)
                _titleLabel.Text = e.Format.Config.GetFormTitleCaption(this.Name);

            // COC setup runs last, after the form and both field result controls have the format.
            SetupCOC();
        }

        public void Handler_AfterLocationFilterChanged(object sender, EventArgsLocationFilter e)
        {
        }

        public void Handler_AfterLocationSelected(object sender, IApplicationComponentLocationChooser locationChooser)
        {
            // Skipped unless this tab is active, no new data is being created and the form is
            // enabled. This keeps background tabs from reloading on every chooser change.
            if (tabSelected && !_creatingNewData && this.Enabled)
            {
                UpdateForLocations(locationChooser.GetSelectedLocations());
                // Checked after UpdateForLocations, so it sees whatever sample row that call
                // leaves. With no sample row, pins and field results are not refreshed.
                if (_sampleRow != null)
                {
                    LoadPinnedItems();
                    cocSelector1.RefreshCheckBoxList(currentPinList);
                    _fieldResultsControl1.Handler_AfterLocationSelected(sender, locationChooser);
                    _fieldResultsControl2.Handler_AfterLocationSelected(sender, locationChooser);
                }
            }
        }

        public void Handler_AfterTabSelected(object sender, ITabForm selectedTab)
        {
            // Every ITabForm gets this event for every tab change. Only the form that equals the
            // selected tab treats it as a selection.
            if (selectedTab.Equals(this))
            {
                tabSelected = true;
                if (_edgeFormat != null && _edgeFormat.Config != null)
                {
                    _titleLabel.Text = _edgeFormat.Config.GetFormTitleCaption(this.Name);
                }

                // The "new_coc" tool is disabled each time the tab is selected.
                _cocUltraToolbarsManager.Tools["new_coc"].SharedProps.Enabled = false;
                // The selected locations are loaded only when there is a selection and the form is
                // enabled.
                if (SyreRa.EDGE.Forms.Main.GetInstance().GetLocationChooser().GetSelectedLocations() != null && this.Enabled == true)
                {
                    UpdateForLocations(SyreRa.EDGE.Forms.Main.GetInstance().GetLocationChooser().GetSelectedLocations());
                }


                // These subscriptions are added on selection and removed in the matching block
                // below. Data edits outside the active tab therefore do not trigger the status,
                // COC, sample list or pin updates.
                _edgeFormat.Edd.Tables[SAMPLE_TABLE].ColumnChanged += ErrorUpdate;
                _edgeFormat.Edd.Tables[SAMPLE_TABLE].ColumnChanged += COCSampleUpdate;
                _edgeFormat.Edd.Tables[SAMPLE_TABLE].ColumnChanged += SampleListUpdate;
                _edgeFormat.Edd.Tables[SAMPLE_TABLE].ColumnChanged += LoadPinned;
                _edgeFormat.Edd.Tables[LOCATION_TABLE].ColumnChanged += ErrorUpdate;
                _edgeFormat.Edd.Tables[WATER_PURGE_TABLE].ColumnChanged += ErrorUpdate;
                _edgeFormat.Edd.Tables[WATER_PURGE_TABLE].ColumnChanged += WaterPurgeColumnChanged;

                if (_sampleRow != null)
                {
                    LoadPinnedItems();
                    cocSelector1.RefreshCheckBoxList(currentPinList);
                }
            }
            else if (tabSelected == true)
            {
                // Reached only when another tab is selected and this one was active, so handlers
                // are removed only after being added.
                tabSelected = false;

                _edgeFormat.Edd.Tables[SAMPLE_TABLE].ColumnChanged -= ErrorUpdate;
                _edgeFormat.Edd.Tables[SAMPLE_TABLE].ColumnChanged -= COCSampleUpdate;
                _edgeFormat.Edd.Tables[SAMPLE_TABLE].ColumnChanged -= SampleListUpdate;
                _edgeFormat.Edd.Tables[SAMPLE_TABLE].ColumnChanged -= LoadPinned;
                _edgeFormat.Edd.Tables[LOCATION_TABLE].ColumnChanged -= ErrorUpdate;
                _edgeFormat.Edd.Tables[WATER_PURGE_TABLE].ColumnChanged -= ErrorUpdate;
                _edgeFormat.Edd.Tables[WATER_PURGE_TABLE].ColumnChanged -= WaterPurgeColumnChanged;
                // Clears the displayed location when the form is no longer active.
                UpdateForLocation(null);
            }

            // Forwarded on every tab change with the updated tabSelected flag, so the field result
            // controls follow the same active or inactive state.
            _fieldResultsControl1.Handler_AfterTabSelected(sender, selectedTab, tabSelected);
            _fieldResultsControl2.Handler_AfterTabSelected(sender, selectedTab, tabSelected);
        }

        public void Handler_AfterTaskFilterChanged(object sender, EventArgsTaskFilter e)
        {
        }

        public void Handler_BeforeEddOpen(object sender, EventArgsEdd e)
        {
            // The field result controls are told first. Then both cached rows are cleared and the
            // location display is reset, so nothing from the previous EDD stays visible.
            _fieldResultsControl1.Handler_BeforeEddOpen(sender, e);
            _fieldResultsControl2.Handler_BeforeEddOpen(sender, e);
            _sampleRow = null;
            _locationRow = null;
            UpdateForLocation(_locationRow);
        }

        public void Handler_BeforeEddSave(object sender, EventArgsEdd e)
        {
        }
        #endregion

        private void ultraToolbarsManager1_BeforeToolbarListDropdown(object sender, BeforeToolbarListDropdownEventArgs e)
        {
            // Cancelling the event stops the toolbar list dropdown from opening for this toolbar
            // manager.
            e.Cancel = true;
        }

        /// <summary>
        /// Runs on any column change of the watched tables, whatever the column. It pushes a fresh
        /// data status for the current location row to the location chooser.
        /// </summary>
        private void ErrorUpdate(object sender, DataColumnChangeEventArgs e)
        {
            if (_locationRow != null)
            {
                SyreRa.EDGE.Forms.Main.GetInstance().GetLocationChooser().UpdateDataStatus(_locationRow);
            }
        }

        private void AddWeather(DataRow sampleRow)
        {
            // A row with no location code has nothing to match, so its climate fields are left
            // unchanged.
            if (!sampleRow.IsNull(COLUMN_SYS_LOC_CODE))
            {
                // Single quotes are doubled for the DataTable filter syntax; for example a code
                // O'B becomes 'O''B' inside the expression. The row's own sample code is excluded
                // so it cannot copy from itself.
                DataRow[] sampleRows = _edgeFormat.Edd.Tables[SAMPLE_TABLE].Select(
                    string.Format("sys_loc_code = '{0}' and sys_sample_code <> '{1}'", sampleRow[COLUMN_SYS_LOC_CODE].ToString().Replace("'", "''"), sampleRow[COLUMN_SYS_SAMPLE_CODE].ToString().Replace("'", "''")));
                // The last row returned by Select supplies all five climate columns. With no other
                // sample at the location, the row is left unchanged.
                if (sampleRows.Length > 0)
                {
                    sampleRow["air_temp"] = sampleRows[sampleRows.Length - 1]["air_temp"];
                    sampleRow["wind_direction"] = sampleRows[sampleRows.Length - 1]["wind_direction"];
                    sampleRow["wind_speed"] = sampleRows[sampleRows.Length - 1]["wind_speed"];
                    sampleRow["precipitation"] = sampleRows[sampleRows.Length - 1]["precipitation"];
                    sampleRow["cloud_cover"] = sampleRows[sampleRows.Length - 1]["cloud_cover"];
                }
            }
        }
    }
}
