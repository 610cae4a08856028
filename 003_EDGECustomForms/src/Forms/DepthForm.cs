/*
 * Shows a depth grid, a stack of configurable data sections and two signature panels for the one
 * selected location, with all of the layout kept in user options. DATA_SECTION and DEPTH_SECTION
 * each hold a pipe-separated list of section names, and each name keeps its serialized definition
 * under "DATA_SECTION_" or "DEPTH_SECTION_" plus the name. SetupForm runs when a format first
 * opens while the form is visible; it builds the controls and the toolbar menus from those
 * options. After that, UpdateForLocation pushes the current location row into every data section,
 * the depth grid and both signatures. Toolbar clicks go through UltraToolbarsManagerToolClick,
 * which edits options through dialogs, rebuilds the affected sections and refreshes them for the
 * current location.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;
using Infragistics.Win.UltraWinGrid;
using Infragistics.Win.UltraWinToolbars;
using System.Data;
using SyreRa.EDGE.Forms;
using SyreRa.EDGE;
using SyreRa.EDGE.Extra.Helpers;
using System.Runtime.CompilerServices;
using SyreRa.EDGE.Extra.Controls;
using EDGE.CustomForms.Model;
using Infragistics.Win.Misc;
using EDGE.CustomForms.Controls;
using EDGE.CustomForms.Helpers;
using EDGE.CustomForms.Models;
using FormatSection = EDGE.CustomForms.Controls.DepthGridControl.FormatSection;

namespace EDGE.CustomForms.Forms {
    public partial class DepthForm : Form, ITabForm, ITab, ITabFormDataStatus, IFormSnapshot {
        #region Fields

        #region Public

        #endregion Public

        #region Private
        /// <summary>
        /// Option key whose value is the pipe-separated list of data section names, for example
        /// "Pump|Field"; each name's definition is stored under "DATA_SECTION_" + name.
        /// </summary>
        internal const string DATA_SECTION = "DATA_SECTION";
        /// <summary>
        /// Option key for the pipe-separated list of depth column names; each name's definition is
        /// stored under "DEPTH_SECTION_" + name and parsed by FormatSection.Parse.
        /// </summary>
        internal const string DEPTH_SECTION = "DEPTH_SECTION";
        /// <summary>
        /// Key of the Mapping popup menu. SetupMappingButton creates its state buttons with keys
        /// "mapping_" + value, and the click handler matches them by this prefix.
        /// </summary>
        internal const string MAPPING_TOOL_KEY = "mapping";
        /// <summary>
        /// Enum setting whose values fill the Mapping menu; the click handler moves the chosen
        /// value to the top of this list.
        /// </summary>
        internal const string DRILL_MAP_ENUM = "map_drill_parameters";

        /// <summary>
        /// Keys handed to SignatureOptions together with the form options; they come back as
        /// Signature1Key/Signature2Key and become the ucSignature SignatureName values.
        /// </summary>
        private const string SIGNATURE_1_KEY = "signature_1";
        private const string SIGNATURE_2_KEY = "signature_2";

        /// <summary>
        /// Row last passed to UpdateForLocation. It is null before a location is chosen, after an
        /// EDD starts opening, or when zero or several locations are selected. Every rebuild path
        /// refreshes with this row.
        /// </summary>
        private DataRow _locationRow;
        /// <summary>
        /// Depth columns parsed from options by SetupDepthSections and passed to the grid on every
        /// RefreshForm call.
        /// </summary>
        private List<FormatSection> _formatSections = new List<FormatSection>();
        /// <summary>
        /// Live data section controls keyed by section name, all hosted in flowLayoutPanel2.
        /// SetupDataSections only adds entries or refreshes them in place; entries are removed only
        /// by DefaultLayout or by a delete (Abort) in CreateEditDataSection.
        /// </summary>
        private Dictionary<string, DataSectionControl> _dataSections = new Dictionary<string, DataSectionControl>();
        private Format _edgeFormat;
        /// <summary>
        /// Stays true until a format opens while the form is visible, so SetupForm runs only once.
        /// </summary>
        private bool _firstLoad = true;
        /// <summary>
        /// True while this form is the selected tab; location changes are ignored while it is
        /// false.
        /// </summary>
        private bool tabSelected;
        /// <summary>
        /// Created lazily by DepthFormOptions with the form type only; SetupForm replaces it with
        /// one scoped to the format name.
        /// </summary>
        private FormOptions _depthFormOptions;
        private SignatureOptions _signatureOptions;
        #endregion Private

        #endregion

        public DepthForm() {
            InitializeComponent();
        }

        #region Open and Close Events
        /// <summary>
        /// Holds no logic; the form takes no action after an EDD closes.
        /// </summary>
        public void Handler_AfterEddClosed(object sender, EventArgsEdd e) {
        }
        public void Handler_AfterEddOpen(object sender, EventArgsEdd e) {
            // Re-enables the form once an EDD is open; tab selection and location handlers act
            // only while Enabled is true.
            Enabled = true;
        }
        /// <summary>
        /// Keeps the format for later rebuilds, print captions and the mapping enum. The first
        /// opening that happens while the form is visible builds the whole layout.
        /// </summary>
        public void Handler_AfterFormatOpened(object sender, EventArgsFormat e) {
            _edgeFormat = e.Format;
            if(_firstLoad && Visible) {
                SetupForm(e.Format);
                _firstLoad = false;
            }

            // The title is updated only when the format carries a config.
            if(e.Format.Config != null) {
                _titleLabel.Text = e.Format.Config.GetFormTitleCaption(Name);
            }
        }
        public void Handler_AfterLocationFilterChanged(object sender, EventArgsLocationFilter e) {
        }
        /// <summary>
        /// Only the selected, enabled tab reloads here; other tabs pick up the current selection
        /// when they become selected.
        /// </summary>
        public void Handler_AfterLocationSelected(object sender, IApplicationComponentLocationChooser locationChooser) {
            if(tabSelected && Enabled) {
                UpdateForLocations(locationChooser.GetSelectedLocations());
            }
        }
        /// <summary>
        /// When this tab becomes selected, it refreshes the title and reloads the chooser's current
        /// locations, so changes made while another tab was active show up. Toolbar customizing is
        /// switched off on every tab change, including ones that do not select this tab.
        /// </summary>
        public void Handler_AfterTabSelected(object sender, SyreRa.EDGE.Forms.ITabForm selectedTab) {
            if(selectedTab.Equals(this)) {
                tabSelected = true;
                if(_edgeFormat != null && _edgeFormat.Config != null)
                    _titleLabel.Text = _edgeFormat.Config.GetFormTitleCaption(Name);

                // A null selection leaves the previous location shown.
                if(Main.GetInstance().GetLocationChooser().GetSelectedLocations() != null && Enabled) {
                    UpdateForLocations(Main.GetInstance().GetLocationChooser().GetSelectedLocations());
                }
            } else {
                if (tabSelected) {
                    tabSelected = false;
                }
            }

            ultraToolbarsManager1.ToolbarSettings.AllowCustomize = Infragistics.Win.DefaultableBoolean.False;
        }
        public void Handler_AfterTaskFilterChanged(object sender, EventArgsTaskFilter e) {
        }
        /// <summary>
        /// Clears the location before an EDD opens, so the sections and grid refresh with no
        /// location and the signatures are disabled.
        /// </summary>
        public void Handler_BeforeEddOpen(object sender, EventArgsEdd e) {
            _locationRow = null;
            UpdateForLocation(_locationRow);
        }
        public void Handler_BeforeEddSave(object sender, EventArgsEdd e) {
        }
        #endregion

        #region Helpers
        #region Printing
        /// <summary>
        /// Hides the edit buttons on the grid and signatures so they do not appear in the preview,
        /// then restores them after the modal dialog closes. PageBreakOnControl is set to true here
        /// and is not reset afterwards.
        /// </summary>
        public void Print() {
            _depthGridControl.HideButtons(true);
            ucSignature1.HideButtons(true);
            ucSignature2.HideButtons(true);
            _edgePrintDocument.PageBreakOnControl = true;
            _ultraPrintPreviewDialog.ShowDialog();
            _depthGridControl.HideButtons(false);
            ucSignature1.HideButtons(false);
            ucSignature2.HideButtons(false);
        }
        #endregion Printing
        #endregion Helpers

        #region EDGE Methods
        public Form Form {
            get {
                return this;
            }
        }

        public ToolTip GetToolTip() {
            return new ToolTip();
        }

        /// <summary>
        /// Renders the form for the given location into at most one image stream. As a side effect
        /// it calls UpdateForLocation, so the form is left showing that location. It returns an
        /// empty list when sys_loc_code is DBNull or not a string, or when no grid has data.
        /// </summary>
        public List<TagMemoryStream> GetStreamsToPrint(DataRow locationRow) {
            List<TagMemoryStream> streams = new List<TagMemoryStream>();
            if(!locationRow.IsNull("sys_loc_code")) {
                string sys_loc_code = locationRow["sys_loc_code"] as string;
                if(sys_loc_code != null) {
                    UpdateForLocation(locationRow);
                    //Find data grids that have data
                    bool dataExist = false;
                    // The assignment inside the condition stops at the first section with data and
                    // leaves dataExist true; if no section has data it ends false.
                    foreach(var dataSectionControl in _dataSections.Values) {
                        if (dataExist = dataSectionControl.DataPresent) break;
                    }
                    dataExist = (dataExist || _depthGridControl.DataPresent);
                    
                    //Only write a single stream if any of the grids has data
                    if(dataExist) {
                        // The stream is named "<tab caption>_<sys_loc_code>", for example
                        // "Depth_MW-01".
                        var tabCaption = _edgeFormat.Config.GetTabCaption(Name);
                        string fileName = string.Format("{0}_{1}", tabCaption, sys_loc_code);
                        _depthGridControl.HideButtons(true);
                        ucSignature1.HideButtons(true);
                        ucSignature2.HideButtons(true);
                        // Buttons are hidden only while the image is generated; the image type
                        // comes from the global options.
                        var ms = EDGEPrintDocument.GenerateStream(_edgePrintDocument, OptionsEdge.GetInstance().EdpDefaultImageType, fileName);
                        _depthGridControl.HideButtons(false);
                        ucSignature1.HideButtons(false);
                        ucSignature2.HideButtons(false);
                        if(ms != null) {
                            streams.Add(ms);
                        }
                    }
                }
            }
            return streams;
        }

        /// <summary>
        /// Leaves countErrors unchanged.
        /// </summary>
        public void EvaluateErrorCounter(List<DataRow> tabRows, ref int countErrors) {
        }

        /// <summary>
        /// Leaves all three counters unchanged.
        /// </summary>
        public void EvaluateRowCounters(List<DataRow> tabRows, ref int countSpm, ref int countSpmEdd, ref int countEddAdHoc) {
        }

        /// <summary>
        /// Always returns a new empty list, whatever the tasks or location.
        /// </summary>
        public List<DataRow> GetTabDataRows(List<Task> tasks, DataRow locationRow) {
            return new List<DataRow>();
        }
        #endregion EDGE Methods

        #region UI Methods
        #region Setup
        /// <summary>
        /// Order matters here: the options must be replaced first because every later step reads
        /// DepthFormOptions or SignatureOptions. After that the signature UI is set from the
        /// options, the sections and menus are built, and everything is refreshed for the current
        /// location.
        /// </summary>
        private void SetupForm(Format format) {
            // Scopes the options to this form type and format name, replacing any lazily created
            // type-only instance. SignatureOptions is rebuilt on top of it so both read and write
            // the same store.
            DepthFormOptions = new FormOptions(this.GetType(), format.FormatName);
            SignatureOptions = new SignatureOptions(DepthFormOptions, SIGNATURE_1_KEY, SIGNATURE_2_KEY);

            var signature1Checkbox = ultraToolbarsManager1.Tools["signature_panel_1"] as StateButtonTool;
            var signature2Checkbox = ultraToolbarsManager1.Tools["signature_panel_2"] as StateButtonTool;
            // The chained assignment applies the stored visibility to both the group box and the
            // toolbar check state.
            signature1Checkbox.Checked = ultraExpandableGroupBox1.Visible = SignatureOptions.Signature1Visable;
            signature2Checkbox.Checked = ultraExpandableGroupBox2.Visible = SignatureOptions.Signature2Visable;
            ucSignature1.RefreshSig();
            ucSignature2.RefreshSig();

            var signature1Name = ultraToolbarsManager1.Tools["signature_name_1"] as TextBoxTool;
            var signature2Name = ultraToolbarsManager1.Tools["signature_name_2"] as TextBoxTool;
            // The stored display name goes to both the toolbar text box and the group box header.
            signature1Name.Text = ultraExpandableGroupBox1.Text = SignatureOptions.Signature1Name;
            ucSignature1.SignatureName = SignatureOptions.Signature1Key;

            signature2Name.Text = ultraExpandableGroupBox2.Text = SignatureOptions.Signature2Name;
            ucSignature2.SignatureName = SignatureOptions.Signature2Key;

            ucSignature1.EDGEFormat = ucSignature2.EDGEFormat = format;

            
            SetupDataSections(format);
            SetupDepthSections(format);
            SetupMappingButton();
            UpdateForLocation(_locationRow);
            ultraToolbarsManager1.ToolbarSettings.AllowCustomize = Infragistics.Win.DefaultableBoolean.False;
        }

        private void SetupMappingButton() {
            // Toolbar events are suspended while tools are added and checked, and re-enabled at
            // the end, so these programmatic changes raise no toolbar events.
            ultraToolbarsManager1.EventManager.AllEventsEnabled = false;
            PopupMenuTool mappingTool = ultraToolbarsManager1.Tools[MAPPING_TOOL_KEY] as PopupMenuTool;
            if(mappingTool != null) {
                // The first enum value starts checked and later ones start unchecked; for values
                // [A, B] this creates mapping_A (checked) and mapping_B. Tools that already exist
                // keep their state, so repeated calls only add what is missing.
                List<string> drillMapValues = EnumSettingsHelper.GetEnumValueList(_edgeFormat, DRILL_MAP_ENUM);
                bool first = true;
                foreach(string s in drillMapValues) {
                    string key = MAPPING_TOOL_KEY + "_" + s;

                    if(!ultraToolbarsManager1.Tools.Exists(key)) {
                        StateButtonTool tool = new StateButtonTool(key);
                        tool.SharedProps.Caption = s;
                        tool.Checked = first;
                        ultraToolbarsManager1.Tools.Add(tool);
                    }
                    if(!mappingTool.Tools.Exists(key)) {
                        mappingTool.Tools.AddTool(key);
                    }
                    if(first) {
                        first = false;
                    }
                }
            }
            ultraToolbarsManager1.EventManager.AllEventsEnabled = true;
        }

        private void SetupDataSections(Format format) {
            // RemoveEmptyEntries makes an empty or unset option produce no sections.
            List<string> sections = DepthFormOptions.GetUserOption(DATA_SECTION).CreatSVList('|', StringSplitOptions.RemoveEmptyEntries);

            foreach(var section in sections) {
                var cSection = DepthFormOptions.GetUserOption("DATA_SECTION_" + section);
                // Existing controls are refreshed with their current definition. New ones are
                // created in flowLayoutPanel2, 2 pixels narrower than the depth group box. Names
                // dropped from the list are not removed from the dictionary here.
                if(_dataSections.ContainsKey(section)) {
                    DataSectionControl.RefreshDataSectionControl(_dataSections[section], cSection);
                } else {
                    DataSectionControl dataSectionControl = DataSectionControl.CreateDataSectionControl(flowLayoutPanel2, _depthUltraExpandableGroupBox.Width - 2, format, section, cSection);
                    _dataSections.Add(section, dataSectionControl);
                }
            }
            var dataSectionsToolbar = ultraToolbarsManager1.Tools["drill_settings"] as PopupMenuTool;
            SetupDataSectionsToolbar(sections, dataSectionsToolbar, ultraToolbarsManager1);
        }

        /// <summary>
        /// Clears the menu, re-adds "new_section", then inserts each section at its index so the
        /// sections stay in list order above it; [Pump, Field] gives Pump, Field, New Section. Each
        /// button keyed "data_section_" + name is created in the manager once and reused on later
        /// rebuilds.
        /// </summary>
        private void SetupDataSectionsToolbar(List<string> sections, PopupMenuTool popupMenuTool, UltraToolbarsManager toolbarManager) {
            if(popupMenuTool != null) {
                popupMenuTool.Tools.Clear();
                popupMenuTool.Tools.AddTool("new_section");
                for(int index = 0; index < sections.Count; index++) {
                    ButtonTool buttonTool = null;
                    if(toolbarManager.Tools.Exists("data_section_" + sections[index])) {
                        buttonTool = toolbarManager.Tools["data_section_" + sections[index]] as ButtonTool;
                    } else {
                        buttonTool = new ButtonTool("data_section_" + sections[index]);
                        toolbarManager.Tools.Add(buttonTool);
                    }

                    buttonTool.SharedProps.Caption = sections[index];
                    buttonTool.SharedPropsInternal.DisplayStyle = ToolDisplayStyle.ImageAndText;

                    popupMenuTool.Tools.InsertTool(index, buttonTool.Key);
                }
            }
        }

        /// <summary>
        /// Rebuilds the depth columns from options, rebuilds their menu, lets subclasses append
        /// columns, then refreshes the grid with no location code. UpdateForLocation is expected to
        /// follow. The grid shows a depth column at 7 percent width and grows its own height.
        /// </summary>
        internal virtual void SetupDepthSections(Format format) {
            _depthGridControl.SizeChanged += _depthGridControl_SizeChanged;
            _depthGridControl.AutoExpandHeight = true;
            _depthGridControl.EDGEFormat = format;
            _depthGridControl.DepthWidthPercent = 7;

            _formatSections = CreateDepthSections(DepthFormOptions);

            var depthSectionToolbar = ultraToolbarsManager1.Tools["Settings_Tool"] as PopupMenuTool;
            SetupDepthSectionsToolbar(_formatSections, depthSectionToolbar, ultraToolbarsManager1);
            AddCustomDepthSection(_formatSections);
            _depthGridControl.RefreshForm(_formatSections, string.Empty);
            // Keeps the group box 40 pixels taller than the grid; the same rule is applied in
            // _depthGridControl_SizeChanged and UpdateForLocation.
            _depthUltraExpandableGroupBox.Height = 40 + _depthGridControl.Height;
        }

        /// <summary>
        /// Extension point for derived forms. It runs after the toolbar menu is built, so columns
        /// added here get no menu entry, but they are still passed to the grid.
        /// </summary>
        internal virtual void AddCustomDepthSection(List<DepthGridControl.FormatSection> formatSections) {
        }

        /// <summary>
        /// Returns an empty list when there are no options or the DEPTH_SECTION list is empty. A
        /// name whose stored definition fails FormatSection.Parse is dropped without notice.
        /// </summary>
        private List<FormatSection> CreateDepthSections(IFormOptions formOptions) {
            List<FormatSection> formatSections = new List<FormatSection>();
            if(formOptions != null) {
                var depthSections = formOptions.GetUserOption(DEPTH_SECTION);
                if(!string.IsNullOrEmpty(depthSections)) {
                    var sections = depthSections.Split('|');
                    FormatSection formatSection = new FormatSection();
                    foreach(var depthSection in sections) {
                        if(FormatSection.Parse(formOptions.GetUserOption("DEPTH_SECTION_" + depthSection), out formatSection)) {
                            formatSections.Add(formatSection);
                        }
                    }
                }
            }
            return formatSections;
        }

        /// <summary>
        /// Follows the same pattern as SetupDataSectionsToolbar, using buttons keyed
        /// "depth_column_" + SectionName above "new_depth_column".
        /// </summary>
        private void SetupDepthSectionsToolbar(List<FormatSection> formatSections, PopupMenuTool popupMenuTool, UltraToolbarsManager toolbarManager) {
            if(popupMenuTool != null) {
                popupMenuTool.Tools.Clear();
                popupMenuTool.Tools.AddTool("new_depth_column");
                for(int index = 0; index < formatSections.Count; index++) {
                    ButtonTool buttonTool = null;
                    if(toolbarManager.Tools.Exists("depth_column_" + formatSections[index].SectionName)) {
                        buttonTool = toolbarManager.Tools["depth_column_" + formatSections[index].SectionName] as ButtonTool;
                    } else {
                        buttonTool = new ButtonTool("depth_column_" + formatSections[index].SectionName);
                        toolbarManager.Tools.Add(buttonTool);
                    }

                    buttonTool.SharedProps.Caption = formatSections[index].SectionName;
                    buttonTool.SharedPropsInternal.DisplayStyle = ToolDisplayStyle.ImageAndText;

                    popupMenuTool.Tools.InsertTool(index, buttonTool.Key);
                }
            }
        }

        /// <summary>
        /// Keeps the group box sized to the grid as the grid auto-expands.
        /// </summary>
        private void _depthGridControl_SizeChanged(object sender, EventArgs e) {
            _depthUltraExpandableGroupBox.Height = 40 + _depthGridControl.Height;
        }

        /// <summary>
        /// Resets to the default layout. The overridable SetDefaultLayout empties the section
        /// lists, the signatures get default names and become visible, and all data section
        /// controls are torn down. After the dictionary is cleared, SetupDataSections rebuilds only
        /// what the reset options list.
        /// </summary>
        private void DefaultLayout() {
            SetDefaultLayout(DepthFormOptions);

            ultraExpandableGroupBox1.Text = SignatureOptions.Signature1Name = "Completed By";
            ultraExpandableGroupBox2.Text = SignatureOptions.Signature2Name = "Verified By";
            var signature1 = ultraExpandableGroupBox1;
            var signature2 = ultraExpandableGroupBox2;
            signature2.Visible = signature1.Visible = SignatureOptions.Signature2Visable = SignatureOptions.Signature1Visable = true;

            foreach(var dataSectionControl in _dataSections.Values) {
                dataSectionControl.ClearControl();
                flowLayoutPanel2.Controls.Remove(dataSectionControl);
            }
            _dataSections.Clear();

            SetupDataSections(_edgeFormat);
            SetupDepthSections(_edgeFormat);
            UpdateForLocation(_locationRow);
        }

        /// <summary>
        /// Empties both section lists but leaves each section's own definition option in place.
        /// Overriding forms can write their own defaults here.
        /// </summary>
        public virtual void SetDefaultLayout(IFormOptions formOptions) {
            formOptions.SetUserOption(DATA_SECTION, string.Empty);
            formOptions.SetUserOption(DEPTH_SECTION, string.Empty);
        }
        #endregion Setup

        /// <summary>
        /// A row is shown only when exactly one location is selected; none or several selected
        /// gives null, which clears the form.
        /// </summary>
        private void UpdateForLocations(List<DataRow> locations) {
            DataRow row = null;
            if(locations != null && locations.Count == 1) {
                row = locations[0];
            }

            UpdateForLocation(row);
        }

        /// <summary>
        /// Pushes the row into every data section, the depth grid and both signatures. The grid is
        /// keyed by the row's SYS_LOC_CODE, or by an empty string when the row is null. Signatures
        /// are enabled only while a location is set.
        /// </summary>
        private void UpdateForLocation(DataRow location) {
            _locationRow = location;

            foreach(var dataSectionControl in _dataSections.Values) {
                dataSectionControl.UpdateForLocation(location);
            }

            var sys_loc_code = location != null ? location["SYS_LOC_CODE"].ToString() : string.Empty;

            _depthGridControl.RefreshForm(_formatSections, sys_loc_code);
            _depthUltraExpandableGroupBox.Height = 40 + _depthGridControl.Height;
            ucSignature1.Enabled = ucSignature2.Enabled = location != null;
            ucSignature1.DataRow = ucSignature2.DataRow = location;
        }

        /// <summary>
        /// Routes each toolbar click by its lower-cased key. Fixed keys are handled by the explicit
        /// cases; keys generated at run time are matched by prefix in the default branch.
        /// </summary>
        private void UltraToolbarsManagerToolClick(object sender, ToolClickEventArgs e) {
            var toolLower = e.Tool.Key.ToLower();
            switch(toolLower) {
                case "max_restore":
                    Main.GetInstance().MaximizeRestore();
                    break;

                case "save":
                    Main.GetInstance().SaveExistingEdd();
                    break;
                // Starts a new record in each data section; the depth grid is not touched.
                case "new":
                    CreateNewRecord();
                    break;

                case "print":
                    Print();
                    break;

                case "default_layout":
                    DefaultLayout();
                    break;

                // Opens an empty section editor. OK or Abort updates the options, and the sections
                // are then rebuilt and refreshed for the current location.
                case "new_section":
                    DataSectionForm dataSectionForm = new DataSectionForm(_edgeFormat);
                    if(CreateEditDataSection(dataSectionForm, DepthFormOptions)) {
                        SetupDataSections(_edgeFormat);
                        UpdateForLocation(_locationRow);
                    }
                    break;

                case "new_depth_column":
                    DepthSectionSelector depthSectionSelector = new DepthSectionSelector(_edgeFormat);
                    if(CreateEditDepthSection(depthSectionSelector, DepthFormOptions)) {
                        SetupDepthSections(_edgeFormat);
                        UpdateForLocation(_locationRow);
                    }
                    break;

                default:
                    var toolLowerKey = e.Tool.Key.ToLower();
                    // Only "signature_panel_1" drives panel 1; any other key with this prefix
                    // drives panel 2. The check state is saved to the options and mirrored on the
                    // group box.
                    if(toolLowerKey.StartsWith("signature_panel_")) {
                        var tempSigTool = e.Tool as StateButtonTool;
                        if(tempSigTool != null) {
                            if(toolLowerKey.Equals("signature_panel_1")) {
                                ultraExpandableGroupBox1.Visible = SignatureOptions.Signature1Visable = tempSigTool.Checked;
                            } else {
                                ultraExpandableGroupBox2.Visible = SignatureOptions.Signature2Visable = tempSigTool.Checked;
                            }
                        }
                    } else if(toolLowerKey.StartsWith("signature_name")) {
                        var tempSigName = e.Tool as TextBoxTool;
                        if(tempSigName != null) {
                            if(toolLowerKey.Equals("signature_name_1")) {
                                ultraExpandableGroupBox1.Text = SignatureOptions.Signature1Name = tempSigName.Text;
                            } else {
                                ultraExpandableGroupBox2.Text = SignatureOptions.Signature2Name = tempSigName.Text;
                            }
                        }
                    } else if(toolLowerKey.StartsWith("depth_column_")) {
                        // The section name is taken from the original-case key by skipping the 13
                        // characters of "depth_column_".
                        var formatSection = e.Tool.Key.Substring(13);
                        var section = DepthFormOptions.GetUserOption("DEPTH_SECTION_" + formatSection);
                        DepthGridControl.FormatSection temp = new FormatSection();
                        bool result = false;
                        // A definition that no longer parses is not opened for editing; instead
                        // its name is removed from the DEPTH_SECTION list, and the rebuild then
                        // drops its menu entry.
                        if (FormatSection.Parse(section, out temp)) {
                            DepthSectionSelector depthSectionSelector1 = new DepthSectionSelector(_edgeFormat, temp);
                            result = CreateEditDepthSection(depthSectionSelector1, DepthFormOptions);
                        } else {
                            result = true;
                            List<string> depthSections = DepthFormOptions.GetUserOption(DEPTH_SECTION).CreatSVList('|');
                            depthSections.Remove(formatSection);
                            DepthFormOptions.SetUserOption(DEPTH_SECTION, depthSections.ToSVString("|"));
                        }

                        if (result) {
                            SetupDepthSections(_edgeFormat);
                            UpdateForLocation(_locationRow);
                        }
                    } else if(toolLowerKey.StartsWith("data_section_")) {
                        // The 13 characters skipped here are "data_section_".
                        var formatSection = e.Tool.Key.Substring(13);
                        var section = DepthFormOptions.GetUserOption("DATA_SECTION_" + formatSection);
                        DataSection tempSection = null;
                        // When the stored definition cannot be parsed, the editor opens a fresh
                        // section that carries the same name, so it can be saved again.
                        if (!DataSection.Parse(section, out tempSection)) {
                            tempSection = new DataSection();
                            tempSection.DisplayName = formatSection;
                            tempSection.SectionName = formatSection;
                        }

                        DataSectionForm dataSectionForm1 = new DataSectionForm(_edgeFormat, tempSection, null, false);
                        if(CreateEditDataSection(dataSectionForm1, DepthFormOptions)) {
                            SetupDataSections(_edgeFormat);
                            UpdateForLocation(_locationRow);
                        }
                    } else if(toolLowerKey.StartsWith(MAPPING_TOOL_KEY)) {
                        StateButtonTool tempSigTool = e.Tool as StateButtonTool;
                        if(tempSigTool != null) {
                            ultraToolbarsManager1.EventManager.AllEventsEnabled = false;

                            // Works like a radio group: it unchecks every state button in the
                            // clicked tool's collection, then checks the clicked one, all with
                            // events off so these changes raise no toolbar events.
                            foreach(StateButtonTool tool in e.Tool.ParentCollection.OfType<StateButtonTool>()) {
                                tool.Checked = false;
                            }
                            tempSigTool.Checked = true;

                            // The chosen value is moved to the top of the enum list;
                            // SetupMappingButton checks the first value, so this choice starts
                            // checked when the menu is next built.
                            string selectedValue = e.Tool.Key.Substring((MAPPING_TOOL_KEY + "_").Length);
                            EnumSettingsHelper.MoveEnumValueToTop(_edgeFormat, DRILL_MAP_ENUM, selectedValue);
                            ultraToolbarsManager1.EventManager.AllEventsEnabled = true;
                        }
                    }
                    break;
            }
        }

        private void CreateNewRecord() {
            foreach(var dataSectionControl in _dataSections.Values) {
                dataSectionControl.CreateNewRecord(true);
            }
        }

        /// <summary>
        /// On OK, the name is appended to DEPTH_SECTION if absent ("A|B" plus C gives "A|B|C";
        /// empty plus C gives "C") and its definition is saved. On Abort, the name and its
        /// definition are removed. Any other result changes nothing and returns false.
        /// </summary>
        private bool CreateEditDepthSection(DepthSectionSelector depthSectionSelector, IFormOptions formOptions) {
            bool result = false;
            DialogResult dr = depthSectionSelector.ShowDialog();
            if(DialogResult.OK == dr) {
                var formatSections = formOptions.GetUserOption(DEPTH_SECTION);
                if (!formatSections.Split('|').Contains(depthSectionSelector.FormatSection.SectionName)) {
                    if(formatSections.Length > 0) {
                        formatSections += "|";
                    }

                    formatSections += depthSectionSelector.FormatSection.SectionName;
                    formOptions.SetUserOption(DEPTH_SECTION, formatSections);
                }

                formOptions.SetUserOption("DEPTH_SECTION_" + depthSectionSelector.FormatSection.SectionName, depthSectionSelector.FormatSection.ToString());
                result = true;
            } else if(DialogResult.Abort == dr) {
                List<string> depthSections = formOptions.GetUserOption(DEPTH_SECTION).CreatSVList('|');
                depthSections.Remove(depthSectionSelector.FormatSection.SectionName);
                formOptions.SetUserOption(DEPTH_SECTION, depthSections.ToSVString("|"));
                formOptions.SetUserOption("DEPTH_SECTION_" + depthSectionSelector.FormatSection.SectionName, null);
                result = true;
            }
            return result;
        }

        /// <summary>
        /// Works like CreateEditDepthSection for DATA_SECTION. On Abort it also clears and removes
        /// the section's control, because SetupDataSections never removes controls itself.
        /// </summary>
        private bool CreateEditDataSection(DataSectionForm dataSectionForm, IFormOptions formOptions) {
            bool result = false;
            DialogResult dr = dataSectionForm.ShowDialog();
            if(DialogResult.OK == dr) {
                var dataSections = formOptions.GetUserOption(DATA_SECTION);
                if (!dataSections.Split('|').Contains(dataSectionForm.Section.SectionName)) {
                    if(dataSections.Length > 0) {
                        dataSections += "|";
                    }

                    dataSections += dataSectionForm.Section.SectionName;
                    formOptions.SetUserOption(DATA_SECTION, dataSections);
                }
                
                formOptions.SetUserOption("DATA_SECTION_" + dataSectionForm.Section.SectionName, dataSectionForm.Section.ToString());
                result = true;
            } else if(DialogResult.Abort == dr) {
                List<string> dataSections = formOptions.GetUserOption(DATA_SECTION).CreatSVList('|');
                dataSections.Remove(dataSectionForm.Section.SectionName);
                formOptions.SetUserOption(DATA_SECTION, dataSections.ToSVString("|"));
                formOptions.SetUserOption("DATA_SECTION_" + dataSectionForm.Section.SectionName, null);
                if(_dataSections.ContainsKey(dataSectionForm.Section.SectionName)) {
                    DataSectionControl dataSectionControl = _dataSections[dataSectionForm.Section.SectionName];
                    dataSectionControl.ClearControl();
                    flowLayoutPanel2.Controls.Remove(dataSectionControl);
                    _dataSections.Remove(dataSectionForm.Section.SectionName);
                }
                result = true;
            }
            return result;
        }
        #endregion UI Methods

        private void ultraToolbarsManager1_BeforeToolbarListDropdown(object sender, BeforeToolbarListDropdownEventArgs e) {
            // Cancels the toolbar list dropdown.
            e.Cancel = true;
        }

        /// <summary>
        /// Lazily creates type-only options if they are read before SetupForm has run; SetupForm
        /// later assigns a format-scoped instance.
        /// </summary>
        private FormOptions DepthFormOptions {
            get {
                if(_depthFormOptions == null) {
                    _depthFormOptions = new FormOptions(this.GetType());
                }
                return _depthFormOptions;
            }
            set {
                _depthFormOptions = value;
            }
        }

        /// <summary>
        /// Built on DepthFormOptions when first needed, so signature settings share that store.
        /// </summary>
        private SignatureOptions SignatureOptions {
            get {
                if(_signatureOptions == null) {
                    _signatureOptions = new SignatureOptions(DepthFormOptions, SIGNATURE_1_KEY, SIGNATURE_2_KEY);
                }
                return _signatureOptions;
            }
            set {
                _signatureOptions = value;
            }
        }
    }
}
