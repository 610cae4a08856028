/*
 * Shows the facility parameter records of the selected task in a host tab. The top of the form is
 * a General header section bound to one Facility_Parameter row, and below it is a stack of
 * ActivityControl panels, one for each activity section the user has configured. SetupForm
 * rebuilds those panels and the Setup Sections menu from user options stored as pipe-separated
 * strings. Host events and toolbar clicks all lead into UpdateForTask, which collects the task's
 * rows for the panels' activity types, groups them by measurement date into pages, and lets
 * UpdateForm push the chosen date to every panel and to the header. SetupForm must run once before
 * any update, because it replaces FacilityFormOptions with one keyed by format name and hooks the
 * table's column-change event.
 */
using EDGE.CustomForms.Controls;
using EDGE.CustomForms.Helpers;
using EDGE.CustomForms.Model;
using SyreRa.EDGE;
using SyreRa.EDGE.Forms;
using SyreRa.EDGE.Extra.Controls;
using SyreRa.EDGE.Extra.Helpers;
using Infragistics.Shared;
using Infragistics.Win;
using Infragistics.Win.UltraWinToolbars;
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Linq;
using System.Text;
using System.Windows.Forms;

namespace EDGE.CustomForms.Forms
{
    public class FacilityParameterForm : Form, SyreRa.EDGE.Forms.ITabForm, SyreRa.EDGE.Forms.ITab, SyreRa.EDGE.Forms.ITabFormDataStatus, SyreRa.EDGE.IFormSnapshot
    {
        /// <summary>
        /// Stays true until SetupForm has run from either the format-opened or the tab-selected
        /// handler, so setup and the task chooser subscription happen only once.
        /// </summary>
        private bool _firstLoad = true;

        //Page Navigation Members
        private bool _userHeaderPaging = true;

        /// <summary>
        /// Task row currently displayed, or null. GetFacilityRows, UpdateForm, CreateNewActivity
        /// and GetStreamsToPrint all read it, so each update path sets it first.
        /// </summary>
        private DataRow _taskRow;

        //Activity Members
        private Dictionary<string, DataRow> _activitiesDates = new Dictionary<string, DataRow>();

        //Edge Format Members
        private Format _edgeFormat;

        //Activity Variables
        private DataRow _headerActivityRow;
        /// <summary>
        /// Key into _activitiesDates for the page on screen, or null when the task has no dated
        /// rows.
        /// </summary>
        private String _dateQuery;

        //Constant Strings
        private const string COLUMN_TASK = "task_code";
        private const string COLUMN_MEASURED_BY = "measured_by";
        private const string COLUMN_MEASURED_DATE = "measurement_date";
        private const string COLUMN_ACTIVITY_TYPE = "activity_type";
        private const string COLUMN_STATUS_MESSAGE = "status_message";
        private const string COLUMN_SYS_LOC_CODE = "sys_loc_code";
        /// <summary>
        /// EDD table that holds the header rows and every activity section's rows.
        /// </summary>
        private const string TABLE_FAC_PARAM = "Facility_Parameter";

        /// <summary>
        /// True while this form is the selected tab; cleared when another tab becomes selected.
        /// </summary>
        private bool tabSelected = false;
        /// <summary>
        /// User option key whose value lists section activity names separated by '|'. Each name
        /// also has its own option "facility_form_&lt;name&gt;" holding
        /// "activity|complexLayout|codePlusRemarkTitle".
        /// </summary>
        private const string FACILITY_FORM = "facility_form";
        /// <summary>
        /// User option key for the General header layout, which is passed to DataSectionControl
        /// setup and to the column chooser.
        /// </summary>
        private const string FACILITIES_GENERAL_KEY = "facility_general";
        private const string SIGNATURE_1_KEY = "signature_1";
        private const string SIGNATURE_2_KEY = "signature_2";

        /// <summary>
        /// Represents the signature panels setup for the form.
        /// </summary>
        private SignatureOptions _signatureOptions;

        /// <summary>
        /// Represents the data sections and signature panels setup for the form.
        /// Setting this property will update the child data section and signature panel options.
        /// </summary>
        private FormOptions FacilityFormOptions
        {
            // Lazily creates options keyed only by this type; SetupForm replaces them with options
            // keyed by type and format name, so reads made before setup come from a different
            // option set.
            get
            {
                if (_facilityFormOptions == null)
                {
                    _facilityFormOptions = new FormOptions(this.GetType());
                }
                return _facilityFormOptions;
            }
            set
            {
                _facilityFormOptions = value;
            }
        }
        private FormOptions _facilityFormOptions;

        /// <summary>
        /// Lazily built over FacilityFormOptions with the two signature keys; SetupForm rebuilds it
        /// whenever it replaces the form options.
        /// </summary>
        private SignatureOptions SignatureOptions
        {
            get
            {
                if (_signatureOptions == null)
                {
                    _signatureOptions = new SignatureOptions(this.FacilityFormOptions, SIGNATURE_1_KEY, SIGNATURE_2_KEY);
                }
                return _signatureOptions;
            }
            set
            {
                _signatureOptions = value;
            }
        }

        // Flag used to prevent updating the form when we're updating activity values.
        private bool UpdatingActivity = false;

        private System.ComponentModel.IContainer components = null;
        private Infragistics.Win.Misc.UltraPanel FacilityParameterForm_Fill_Panel;
        private Infragistics.Win.UltraWinToolbars.UltraToolbarsManager ultraToolbarsManager1;
        private Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea _FacilityParameterForm_Toolbars_Dock_Area_Left;
        private Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea _FacilityParameterForm_Toolbars_Dock_Area_Right;
        private Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea _FacilityParameterForm_Toolbars_Dock_Area_Bottom;
        private Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea _FacilityParameterForm_Toolbars_Dock_Area_Top;
        private System.Windows.Forms.FlowLayoutPanel flowLayoutPanel1;
        private System.Windows.Forms.Panel panel1;
        internal System.Windows.Forms.Label label1;
        /// <summary>
        /// General header section; UpdateHeader binds it to _headerActivityRow and disables it when
        /// there is no row.
        /// </summary>
        private EDGE.CustomForms.Controls.DataSectionControl dataSectionControl1;
        /// <summary>
        /// Pager over _activitiesDates; its 1-based page number selects a date key in
        /// PageNavigationControl_PageChange.
        /// </summary>
        private EDGE.CustomForms.Controls.NavigationControl _pageNavigationControl;
        private Infragistics.Win.Printing.UltraPrintPreviewDialog _ultraPrintPreviewDialog;
        private SyreRa.EDGE.Extra.Controls.EDGEPrintDocument edgePrintDocument1;
        internal System.Windows.Forms.PictureBox _logoPictureBox;
        /// <summary>
        /// Container of the ActivityControl panels. SetupForm, RemoveCategoryActivities and
        /// UpdateActivitiesByCategory add and remove panels here, and every update loop walks its
        /// controls.
        /// </summary>
        private System.Windows.Forms.FlowLayoutPanel flowLayoutPanel2;

        /// <summary>
        /// Constructor
        /// </summary>
        public FacilityParameterForm()
        {
            // Only builds the controls and hooks ToolClick, BeforeToolbarListDropdown and
            // PageChange; no data is shown until SetupForm runs from a host event.
            InitializeComponent();
        }

        #region Event Methods

        // Env. events
        public void Handler_AfterEddClosed(object sender, EventArgsEdd e)
        {
        }

        // Env. events
        public void Handler_AfterEddOpen(object sender, EventArgsEdd e)
        {
            // Handler_AfterTabSelected loads the chooser's task only while Enabled is true, so
            // this switches task loading back on once an EDD is open.
            Enabled = true;
        }
        public void Handler_AfterFormatOpened(object sender, EventArgsFormat e)
        {
            _edgeFormat = e.Format;

            // Setup runs once, only when the tab is visible. The task chooser handler is attached
            // together with that setup.
            if (_firstLoad && this.Visible)
            {
                // Config can be null, in which case the designer caption "Facility Parameter Form"
                // is kept.
                if (e.Format.Config != null)
                {
                    label1.Text = e.Format.Config.GetFormTitleCaption(this.Name);
                }
                // SetupForm ends by calling UpdateForTask(null), so the form starts empty until a
                // task is selected.
                SetupForm(e.Format);
                _firstLoad = false;
                (SyreRa.EDGE.Forms.Main.GetInstance().GetTaskChooser() as SyreRa.EDGE.ucTaskChooserMini).AfterTaskSelected += taskChooser_AfterTaskSelected;
            }
        }

        // Env. events
        public void Handler_AfterLocationFilterChanged(object sender, EventArgsLocationFilter e)
        {
        }

        public void Handler_AfterLocationSelected(object sender, SyreRa.EDGE.IApplicationComponentLocationChooser locationChooser)
        {
        }

        // Env. events
        public void Handler_AfterTabSelected(object sender, SyreRa.EDGE.Forms.ITabForm selectedTab)
        {
            // Covers the case where the format opened while this tab was hidden. It relies on
            // _edgeFormat having been stored by Handler_AfterFormatOpened before this point.
            if (_firstLoad && this.Visible)
            {
                SetupForm(_edgeFormat);
                _firstLoad = false;
                (SyreRa.EDGE.Forms.Main.GetInstance().GetTaskChooser() as SyreRa.EDGE.ucTaskChooserMini).AfterTaskSelected += taskChooser_AfterTaskSelected;
            }

            // Every tab selection in the host reaches this handler; only a selection of this form
            // reloads its data.
            if (selectedTab.Equals(this))
            {
                tabSelected = true;

                if (_edgeFormat != null && _edgeFormat.Config != null)
                {
                    label1.Text = _edgeFormat.Config.GetFormTitleCaption(this.Name);
                }

                // The chooser's task is shown only while the form is enabled; otherwise the form
                // is cleared through a null task row.
                if (Main.GetInstance().GetTaskChooser().GetTask() != null && Enabled)
                {
                    UpdateForTask(Main.GetInstance().GetTaskChooser().GetTask().DataRow);
                }
                else
                {
                    _taskRow = null;
                    UpdateForTask(_taskRow);
                }

                // Runs after the update so the header's facility_code field gets its list of
                // choices from the Facility_ReadOnly table.
                AdjustFacilityDropdown();
                return;
            }
            else if (tabSelected)
            {
                tabSelected = false;
            }
        }

        //Env. events
        public void taskChooser_AfterTaskSelected(object sender, EventArgs e)
        {
            // Task changes are ignored while the tab is hidden; selecting the tab again reloads
            // from the chooser.
            if (Visible)
            {
                var task = Main.GetInstance().GetTaskChooser().GetTask();

                if (task != null)
                {
                    _taskRow = task.DataRow;
                    UpdateForTask(_taskRow);
                }
                else
                {
                    _taskRow = null;
                    UpdateForTask(_taskRow);
                }
            }
        }

        // Env. events
        public void Handler_AfterTaskFilterChanged(object sender, EventArgsTaskFilter e)
        {
        }

        // Env. events
        public void Handler_BeforeEddOpen(object sender, EventArgsEdd e)
        {
            // Clears the task and header rows before another EDD loads. UpdateForTask(null) then
            // drops every panel not in the user's section list and empties the pages, so no rows
            // from the previous EDD stay bound.
            _taskRow = null;
            _headerActivityRow = null;
            UpdateForTask(null);
        }

        // Env. events
        public void Handler_BeforeEddSave(object sender, EventArgsEdd e)
        {
        }

        #endregion

        #region Toolbar

        /// <summary>
        /// All toolbar tools are hooked to this one event and dispatched by their key.
        /// </summary>
        private void ultraToolbarsManager1_ToolClick(object sender, ToolClickEventArgs e)
        {
            // Keys are lowercased before matching, so designer keys such as "maxRestore" and
            // "generalSetup" reach the "maxrestore" and "generalsetup" cases.
            switch (e.Tool.Key.ToLower())
            {
                case "maxrestore":
                    Main.GetInstance().MaximizeRestore();
                    break;
                case "save":
                    Main.GetInstance().SaveExistingEdd();
                    break;
                case "new":
                    CreateNewActivity();
                    break;
                case "delete":
                    Delete();
                    break;
                case "print":
                    Print();
                    break;
                case "generalsetup":
                    DataSectionForm.DisplayColumnChooser(_edgeFormat, FacilityFormOptions, FACILITIES_GENERAL_KEY, TABLE_FAC_PARAM, new List<string>() { "param_code", "param_value", "param_unit" });
                    // Clears the form, rebuilds the header from the General option the chooser may
                    // have changed, then reloads the chooser's tasks, showing the last date page
                    // when exactly one task is selected.
                    UpdateForTask(null);

                    var options = FacilityFormOptions.GetUserOption(FACILITIES_GENERAL_KEY);
                    DataSectionControl.RefreshDataSectionControl(dataSectionControl1, options);

                    UpdateForTasks(Main.GetInstance().GetTaskChooser().GetTasks());
                    break;
                case "new_section":
                    // On OK the chosen activity is appended to the section list unless it is
                    // already in it. For example, the list "pH|Temp" with activity "Flow" becomes
                    // "pH|Temp|Flow", and "facility_form_Flow" stores
                    // "Flow|<ComplexLayout>|<CodePlusRemarkTitle>".
                    var selector = new ActivitySectionSelector(_edgeFormat, FACILITY_FORM);
                    if (DialogResult.OK == selector.ShowDialog())
                    {
                        string currentOption = FacilityFormOptions.GetUserOption(FACILITY_FORM);
                        if (!currentOption.CreatSVList('|').Contains(selector.Activity))
                        {
                            // Adds a separator only when there is already an entry, so a first
                            // section is stored without a leading '|'.
                            if (currentOption.Length > 0)
                            {
                                currentOption += "|";
                            }

                            currentOption += selector.Activity;
                            FacilityFormOptions.SetUserOption(FACILITY_FORM, currentOption);
                            FacilityFormOptions.SetUserOption("facility_form_" + selector.Activity, string.Format("{0}|{1}|{2}", selector.Activity, selector.ComplexLayout, selector.CodePlusRemarkTitle));
                        }
                        // The panels are rebuilt from the new options before the chooser's tasks
                        // are reloaded, because UpdateForTasks queries by the activity types of
                        // the panels that exist.
                        UpdateForTask(null);
                        SetupForm(_edgeFormat);
                        UpdateForTasks(Main.GetInstance().GetTaskChooser().GetTasks());
                    }
                    break;
                default:
                    // Section buttons carry the key "activity_section_<name>", created by
                    // SetupActivityToolbar; any key without that prefix, or with the signature
                    // prefix, does nothing here.
                    string activitySectionId = "activity_section_";
                    string signatureSectionId = "signature_panel_";
                    string toolKeyId = e.Tool.Key.ToLower();
                    if (!(toolKeyId.StartsWith(signatureSectionId)) && toolKeyId.StartsWith(activitySectionId))
                    {
                        // Cuts from the original-case key, so the section name keeps its case:
                        // "activity_section_pH" gives "pH" after 17 characters.
                        var sectionId = e.Tool.Key.Substring(activitySectionId.Count());
                        var sectionInfo = this.FacilityFormOptions.GetUserOption("facility_form_" + sectionId).CreatSVList('|');
                        // Only a stored setting with exactly three parts opens the edit dialog;
                        // any other setting is treated as broken and the section is removed.
                        if (sectionInfo.Count == 3)
                        {
                            // Reopens the selector with the stored layout flags, each compared
                            // case-insensitively against "True".
                            var renameSection = new ActivitySectionSelector(_edgeFormat, sectionId, String.Equals(sectionInfo[1], bool.TrueString, StringComparison.CurrentCultureIgnoreCase), String.Equals(sectionInfo[2], bool.TrueString, StringComparison.CurrentCultureIgnoreCase));
                            var result = renameSection.ShowDialog();
                            // Abort from the dialog removes the section from the list and clears
                            // its own settings option before the form is rebuilt.
                            if (DialogResult.Abort == result)
                            {
                                var sections = FacilityFormOptions.GetUserOption(FACILITY_FORM).CreatSVList('|');
                                sections.Remove(renameSection.Activity);
                                FacilityFormOptions.SetUserOption(FACILITY_FORM, sections.ToSVString("|"));
                                FacilityFormOptions.SetUserOption("facility_form_" + renameSection.Activity, null);
                                UpdateForTask(null);
                                SetupForm(_edgeFormat);
                                UpdateForTasks(Main.GetInstance().GetTaskChooser().GetTasks());
                            }
                            else if (DialogResult.OK == result)
                            {
                                string currentOption = FacilityFormOptions.GetUserOption(FACILITY_FORM);
                                if (!currentOption.Contains(renameSection.Activity))
                                {
                                    if (currentOption.Length > 0)
                                    {
                                        currentOption += "|";
                                    }

                                    currentOption += renameSection.Activity;
                                    FacilityFormOptions.SetUserOption(FACILITY_FORM, currentOption);
                                    FacilityFormOptions.SetUserOption("facility_form_" + renameSection.Activity, string.Format("{0}|{1}|{2}", renameSection.Activity, renameSection.ComplexLayout, renameSection.CodePlusRemarkTitle));
                                }
                                // Runs after every OK, even when the name was already listed, so
                                // the form always reflects the current options.
                                UpdateForTask(null);
                                SetupForm(_edgeFormat);
                                UpdateForTasks(Main.GetInstance().GetTaskChooser().GetTasks());
                            }
                        }
                        else
                        {
                            //there was an error... delete the section and move on
                            var sections = FacilityFormOptions.GetUserOption(FACILITY_FORM).CreatSVList('|');
                            sections.Remove(sectionId);
                            FacilityFormOptions.SetUserOption(FACILITY_FORM, sections.ToSVString("|"));
                            FacilityFormOptions.SetUserOption("facility_form_" + sectionId, null);

                            UpdateForTask(null);
                            SetupForm(_edgeFormat);
                            UpdateForTasks(Main.GetInstance().GetTaskChooser().GetTasks());
                        }

                    }
                    break;
            }
        }

        /// <summary>
        /// Don't allow them to mess with our toolbars.
        /// </summary>
        private void ultraToolbarsManager1_BeforeToolbarListDropdown(object sender, BeforeToolbarListDropdownEventArgs e)
        {
            // Cancels every attempt to open the toolbar list dropdown, so toolbars cannot be shown
            // or hidden from it.
            e.Cancel = true;
        }

        /// <summary>
        /// This method handles the delete event sent by the toolbar.
        /// </summary>
        private void Delete()
        {
            // Acts only when the current task has at least one dated page. After confirmation each
            // panel deletes its own records, and the form then reloads showing the last remaining
            // date page.
            if (_activitiesDates.Count > 0)
            {
                if (DialogResult.Yes == MessageBox.Show(this, "Delete activity records?", "Are you sure?", MessageBoxButtons.YesNo))
                {
                    foreach (var control in flowLayoutPanel2.Controls.OfType<ActivityControl>())
                    {
                        control.DeleteFacility();
                    }
                    UpdateForTask(null);
                    UpdateForTasks(Main.GetInstance().GetTaskChooser().GetTasks());
                }
            }
        }

        /// <summary>
        /// Rebuilds the Setup Sections popup with "new_section" followed by one button per section.
        /// A button is reused when a tool with that key already exists, otherwise it is created.
        /// Each InsertTool(index) places a section before "new_section", so sections [A, B] give
        /// [A, B, new_section].
        /// </summary>
        private void SetupActivityToolbar(List<string> sections, PopupMenuTool popupMenuTool, UltraToolbarsManager toolbarManager)
        {
            // Does nothing when the "sections" tool is not a PopupMenuTool.
            if (popupMenuTool != null)
            {
                popupMenuTool.Tools.Clear();

                popupMenuTool.Tools.AddTool("new_section");

                for (int index = 0; index < sections.Count; index++)
                {
                    ButtonTool buttonTool = null;
                    if (toolbarManager.Tools.Exists("activity_section_" + sections[index]))
                    {
                        buttonTool = toolbarManager.Tools["activity_section_" + sections[index]] as ButtonTool;
                    }
                    else
                    {
                        buttonTool = new ButtonTool("activity_section_" + sections[index]);
                        toolbarManager.Tools.Add(buttonTool);
                    }
                    buttonTool.SharedProps.Caption = sections[index];
                    buttonTool.SharedPropsInternal.DisplayStyle = ToolDisplayStyle.TextOnlyAlways;
                    popupMenuTool.Tools.InsertTool(index, buttonTool.Key);
                }
            }
        }

        #endregion

        #region Core Methods

        /// <summary>
        /// Update the form based on the passed task.
        /// </summary>
        private void UpdateForTasks(List<SyreRa.EDGE.Task> tasks)
        {
            // Loads data only when exactly one task is selected; none or several clear the form.
            // It always opens on the last date page.
            DataRow taskRow = null;
            if ((tasks != null) && (tasks.Count == 1))
            {
                taskRow = tasks[0].DataRow;
            }
            UpdateForTask(taskRow, false);
        }

        /// <summary>
        /// Update the form based on the passed task.
        /// </summary>
        private void UpdateForTask(DataRow taskRow, bool displayFirst = true)
        {
            _taskRow = taskRow;
            // An empty or missing section option yields an empty list. With a task this keeps no
            // configured panels and adds a panel for every facility parameter group; without a
            // task it removes all panels.
            var userFacilityForm = FacilityFormOptions.GetUserOption(FACILITY_FORM);
            var currentOption = new List<string>();
            if (!string.IsNullOrEmpty(userFacilityForm))
            {
                currentOption = userFacilityForm.CreatSVList('|');
            }

            // With a task, listed panels are kept and a panel is added for each facility_parameter
            // group that is not listed. Without a task, only the panels not in the list are
            // removed.
            if (taskRow != null)
            {
                FacilityParameterForm.UpdateActivitiesByCategory(_edgeFormat, flowLayoutPanel2, String.Empty, currentOption);
            }
            else
            {
                FacilityParameterForm.RemoveCategoryActivities(flowLayoutPanel2, currentOption);
            }

            _activitiesDates.Clear();

            // Update Dates
            if (_userHeaderPaging)
            {
                // The row query depends on the panels present, so it has to run after the panel
                // set is adjusted above.
                DataRow[] rows = GetFacilityRows(taskRow);

                _activitiesDates.Clear();
                foreach (var row in rows)
                {
                    // Only the first row of each date string is kept. Rows dated D1, D1, D2 give
                    // two pages, and D1 maps to the first of its rows.
                    if (!_activitiesDates.ContainsKey(row[COLUMN_MEASURED_DATE].ToString()))
                    {
                        _activitiesDates.Add(row[COLUMN_MEASURED_DATE].ToString(), row);
                    }
                }

                this._pageNavigationControl.PageTotal = _activitiesDates.Count;
                // Moves to page 1 or to the last page; with three dates and displayFirst false the
                // pager shows page 3.
                this._pageNavigationControl.Reset(displayFirst ? 1 : _activitiesDates.Count);
            }

            _dateQuery = null;
            DataRow activityRow = null;
            if (_activitiesDates.Count > 0)
            {
                // Chooses the key for the same page the pager was reset to, so the header and the
                // pager agree.
                _dateQuery = displayFirst ? _activitiesDates.Keys.First() : _activitiesDates.Keys.Last();
                activityRow = _activitiesDates[_dateQuery];
            }

            // The pager is shown only when there is more than one date to move between.
            _pageNavigationControl.Visible = (_activitiesDates.Count > 1);
            UpdateForm(null, activityRow, _dateQuery);
        }

        private void UpdateForm(DataRow locationRow, DataRow activityRow, string dateQuery)
        {
            // Stored before the panels update, because an edit raised while they bind is compared
            // against this row in ActivityForm_ColumnChanged.
            _headerActivityRow = activityRow;

            foreach (var control in flowLayoutPanel2.Controls.OfType<ActivityControl>())
            {
                // Each panel shows its own rows for the task and date; a null date is passed when
                // the task has no dated rows.
                control.UpdateForLocation(_taskRow, dateQuery);
            }

            UpdateMessagePanel(dateQuery);
            UpdateHeader(locationRow, activityRow);
        }

        /// <summary>
        /// Update the header panel values.
        /// </summary>
        /// <param name="locationRow">Currently selected location row in data grid, or null if there's no selection.</param>
        /// <param name="activityRow">Facility parameter row shown in the header, or null if there is none.</param>
        private void UpdateHeader(DataRow locationRow, DataRow activityRow)
        {
            // Raising the flag keeps header binding writes from being copied into the panels by
            // ActivityForm_ColumnChanged.
            UpdatingActivity = true;
            this.dataSectionControl1.UpdateForRecord(activityRow);
            // With no row the header is disabled, so there is nothing to edit until a record
            // exists.
            this.dataSectionControl1.Enabled = activityRow != null;
            UpdatingActivity = false;
        }

        private void UpdateMessagePanel(string dateSearch = null)
        {
            foreach (var row in GetFacilityRows(_taskRow))
            {
                if (row.IsNull(COLUMN_MEASURED_DATE) == false && dateSearch != null)
                {
                    if (row[COLUMN_MEASURED_DATE].Equals(dateSearch))
                    {
                    }
                }
            }
        }

        private void PageNavigationControl_PageChange(object sender, NavigationControl.PageChangeEventArgs e)
        {
            // Page numbers are 1-based, so page 2 selects the second date key, added in
            // measurement_date order.
            _dateQuery = _activitiesDates.Keys.ElementAt(e.PageNumber - 1);
            UpdateForm(null, _activitiesDates[_dateQuery], _dateQuery);
        }

        #endregion

        #region Custom Code

        /// <summary>
        /// Runs on first display and after every change to the sections. It reloads the options for
        /// the format, disposes all existing panels and builds one panel for each listed section,
        /// then rebuilds the menu and the header and ends with an empty update.
        /// </summary>
        private void SetupForm(Format format)
        {
            edgePrintDocument1.IgnoreControlList.Add(flowLayoutPanel2);
            // Replaces the lazily built options with ones keyed by type and format name; every
            // option read below comes from this set.
            FacilityFormOptions = new FormOptions(GetType(), format.FormatName);
            SignatureOptions = new SignatureOptions(FacilityFormOptions, SIGNATURE_1_KEY, SIGNATURE_2_KEY);

            ultraToolbarsManager1.ToolbarSettings.AllowCustomize = DefaultableBoolean.False;

            dataSectionControl1.isSysLocCodeRequired = false;

            // These header columns are shown but cannot be edited.
            var readonlyColumnNames = new List<string> { COLUMN_TASK, COLUMN_ACTIVITY_TYPE, "record_owner" };
            dataSectionControl1.ReadOnlyColumns = readonlyColumnNames;

            Helpers.Forms.SetupLogoPictureBox(format, _logoPictureBox);

            var sectionPanels = flowLayoutPanel2.Controls.OfType<ActivityControl>().ToList();

            // All existing section panels are removed and disposed before the rebuild, so no panel
            // survives from the previous layout.
            for (int index = sectionPanels.Count - 1; index >= 0; index--)
            {
                flowLayoutPanel2.Controls.Remove(sectionPanels[index]);
                sectionPanels[index].Dispose();
            }

            string sectionsOption = FacilityFormOptions.GetUserOption(FACILITY_FORM);
            List<string> sections = new List<string>();

            if (!string.IsNullOrEmpty(sectionsOption))
            {
                sections = sectionsOption.CreatSVList('|');

                foreach (var section in sections)
                {
                    // Each listed section gets a panel 679 wide. A stored setting of exactly three
                    // parts can switch on the full layout and the code in the title; other
                    // settings leave the panel's defaults.
                    var newPanel = new ActivityControl("facility_parameter") { Width = 679 };
                    flowLayoutPanel2.Controls.Add(newPanel);
                    newPanel.MinLabelWidth = 600;
                    var sectionOption = FacilityFormOptions.GetUserOption("facility_form_" + section);
                    if (!string.IsNullOrEmpty(sectionOption))
                    {
                        var options = sectionOption.CreatSVList('|');
                        if (options.Count == 3)
                        {
                            // The complex layout flag turns on the date/time, measured-by, remark
                            // and unit fields together.
                            if (String.Equals(options[1], bool.TrueString, StringComparison.CurrentCultureIgnoreCase))
                            {
                                newPanel.ShowDateTime = newPanel.ShowMeasuredBy = newPanel.ShowRemark = newPanel.ShowUnit = true;
                            }
                            if (String.Equals(options[2], bool.TrueString, StringComparison.CurrentCultureIgnoreCase))
                            {
                                newPanel.IncludeCodeInTitle = true;
                            }
                        }
                    }
                    newPanel.EdgeFormat = format;
                    newPanel.Activity = section;
                    newPanel.FormName = this.Name;
                    // SetupFacilityControl is called after EdgeFormat, Activity and FormName are
                    // assigned.
                    newPanel.SetupFacilityControl();
                }
            }

            var activityToolbar = ultraToolbarsManager1.Tools["sections"] as PopupMenuTool;
            // The "sections" popup is rebuilt from the same list, so each panel has a menu entry
            // for editing or removing it.
            SetupActivityToolbar(sections, activityToolbar, ultraToolbarsManager1);

            string generalOptions = FacilityFormOptions.GetUserOption(FACILITIES_GENERAL_KEY);
            // When no General layout is stored, a default is written back so later loads and the
            // column chooser start from it.
            if (string.IsNullOrEmpty(generalOptions))
            {
                generalOptions = @"Facility_Parameter|General|facility_code¬Facility¬task_code¬Task";
                FacilityFormOptions.SetUserOption(FACILITIES_GENERAL_KEY, generalOptions);
            }

            DataSectionControl.SetupDataSectionControl(dataSectionControl1, format, TABLE_FAC_PARAM, generalOptions);

            // Hooks column changes of the whole Facility_Parameter table so header edits can be
            // copied into the panels.
            format.Edd.Tables[TABLE_FAC_PARAM].ColumnChanged += ActivityForm_ColumnChanged;

            UpdateForTask(null);
        }

        /// <summary>
        /// Generates query literals by looping through all activity sections on the form,
        /// then selects the matching facility parameter rows of the passed task.
        /// </summary>
        /// <returns>Returns a query selection of activities.</returns>
        private DataRow[] GetFacilityRows(DataRow taskRow)
        {
            // Builds one clause per panel. With task T1 and panels pH and Temp the result is
            // task_code = 'T1'and (activity_type = 'pH' or activity_type = 'Temp'), sorted by
            // measurement_date. Single quotes are doubled, as DataTable expressions require.
            StringBuilder queryLiterals = new StringBuilder();
            foreach (var control in flowLayoutPanel2.Controls.OfType<ActivityControl>())
            {
                if (queryLiterals.Length == 0)
                {
                    queryLiterals.Append("and (");
                }
                else
                {
                    queryLiterals.Append(" or ");
                }

                // A panel with a null Activity contributes a match on the empty string.
                queryLiterals.Append(string.Format("{0} = '{1}'", COLUMN_ACTIVITY_TYPE, (control.Activity ?? string.Empty).Replace("'", "''")));
            }
            if (queryLiterals.Length > 0)
            {
                queryLiterals.Append(")");
            }

            // With no panels, or a task with no code, no query runs and an empty array is
            // returned.
            if (taskRow != null && !taskRow.IsNull(COLUMN_TASK) && !String.IsNullOrEmpty(taskRow[COLUMN_TASK].ToString())
                && queryLiterals.Length > 0)
            {
                string query = string.Format("{0} = '{1}'{2}", COLUMN_TASK, taskRow[COLUMN_TASK].ToString().Replace("'", "''"), queryLiterals.ToString());
                return _edgeFormat.Edd.Tables[TABLE_FAC_PARAM].Select(query, COLUMN_MEASURED_DATE);
            }
            else
            {
                return new DataRow[0];
            }
        }

        private void CreateNewActivity()
        {
            String taskCode = null;
            SyreRa.EDGE.Task tWrap = null;
            // Uses the chooser's current task; otherwise asks the user to select or create one and
            // stops if that is cancelled.
            if ((tWrap = Main.GetInstance().GetTaskChooser().GetTask()) == null)
            {
                var _taskList = Main.GetInstance().GetTaskChooser().GetTasks();
                if ((tWrap = SyreRa.EDGE.Helpers.TaskHelper.SelectOrCreate(ref _edgeFormat, true, "Please select or create a task first.", true, ref _taskList)) == null)
                {
                    return;
                }
            }

            if (tWrap != null)
            {
                taskCode = tWrap.TaskCode.ToString();
                _taskRow = tWrap.DataRow;
            }


            // Splits panels into inactive and active ones so the user can add records only where
            // they are missing.
            var hiddenActivityPanels = new List<ActivityControl>();
            bool containsActiveSection = false;
            foreach (var control in flowLayoutPanel2.Controls.OfType<ActivityControl>())
            {
                if (!control.ActivityActive)
                {
                    hiddenActivityPanels.Add(control);
                }
                else
                {
                    containsActiveSection = true;
                }
            }

            bool genAll = true;
            // The question is asked only when there are both active and inactive panels; otherwise
            // a full new record set is created.
            if (containsActiveSection && hiddenActivityPanels.Count > 0)
            {
                if (DialogResult.No == MessageBox.Show("Would you like to create a complete new activity record? Clicking no will add the missing activites", "New Activity?", MessageBoxButtons.YesNo))
                {
                    genAll = false;

                    DateTime activityDate;
                    // Missing records take the header row's date. When that date cannot be parsed
                    // nothing is added, and because genAll is already false no full set is created
                    // either.
                    if (_headerActivityRow != null && DateTime.TryParse(_headerActivityRow[COLUMN_MEASURED_DATE].ToString(), out activityDate))
                    {
                        foreach (var hiddenControl in hiddenActivityPanels)
                        {
                            hiddenControl.NewFacility(taskCode, activityDate);
                        }
                    }
                }
            }

            if (genAll)
            {
                // With no panels the user is told no record can be created.
                if (flowLayoutPanel2.Controls.OfType<ActivityControl>().Count() > 0)
                {
                    foreach (var control in flowLayoutPanel2.Controls.OfType<ActivityControl>())
                    {
                        control.NewFacility(taskCode);
                    }
                }
                else
                {
                    MessageBox.Show(this, "No activity sections present on form", "Unable to create activity");
                }
            }

            // Reloads the task on its last date page.
            UpdateForTask(_taskRow, false);
        }

        /// <summary>
        /// For each header field bound to Facility_Parameter.facility_code, turns the field into a
        /// dropdown of the facility_code values of the non-comment rows in Facility_ReadOnly. The
        /// field is left unchanged when there are no such codes.
        /// </summary>
        private void AdjustFacilityDropdown()
        {
            List<string> facility_codes = new List<string>();

            foreach (var control in dataSectionControl1.GetControls())
            {
                if (control.ProxySectionField.Equals("facility_code") && control.ProxySectionName.Equals(TABLE_FAC_PARAM))
                {
                    var editTable = (SyreRa.EDP.EddTable)_edgeFormat.Edd.Tables["Facility_ReadOnly"];

                    foreach (DataRow row in editTable.Rows)
                    {
                        if (!editTable.IsCommentRow(row))
                        {
                            facility_codes.Add(row["facility_code"].ToString());
                        }
                    }

                    if (facility_codes.Count > 0)
                    {
                        control.ProxyControlType = ProxyControl.ControlType.TextBoxDropDown;
                        control.ProxyListOverride = facility_codes;
                    }

                }
            }
        }

        private void ActivityForm_ColumnChanged(object sender, DataColumnChangeEventArgs e)
        {
            // Skipped while the header is binding or while a previous change is being copied,
            // which prevents re-entry.
            if (!UpdatingActivity)
            {
                UpdatingActivity = true;
                if (e.Column.ColumnName.Equals(COLUMN_STATUS_MESSAGE))
                {
                    UpdateMessagePanel(_dateQuery);
                }
                else  if (e.Row == _headerActivityRow  
                    && !e.Column.ColumnName.Equals("param_code")
                    && !e.Column.ColumnName.Equals("param_value"))
                {
                    foreach (var control in flowLayoutPanel2.Controls.OfType<ActivityControl>().ToList())
                    {
                        control.UpdateValues(e.Column.ColumnName, e.ProposedValue);
                    }
                }
                UpdatingActivity = false;
            }
        }

        #region Shared Core Methods

        /// <summary>
        /// Removes and disposes every ActivityControl whose activity is not in the list. It walks a
        /// copied list backwards while removing controls from the panel.
        /// </summary>
        public static void RemoveCategoryActivities(Panel activityPanel, List<string> currentVisableSectionsList)
        {
            var sectionPanels = activityPanel.Controls.OfType<ActivityControl>().ToList();

            for (int index = sectionPanels.Count - 1; index >= 0; index--)
            {
                if (!currentVisableSectionsList.Contains(sectionPanels[index].Activity))
                {
                    activityPanel.Controls.Remove(sectionPanels[index]);
                    sectionPanels[index].Dispose();
                }
            }
        }

        /// <summary>
        /// Removes sections that are not listed and adds a section for each facility parameter group that is not listed.
        /// </summary>
        public static void UpdateActivitiesByCategory(Format format, Panel activityPanel, string category, List<string> currentVisableSectionsList)
        {
            RemoveCategoryActivities(activityPanel, currentVisableSectionsList);

            // Runs only when the format has an Rvf containing rt_group. Each facility_parameter
            // group whose group_code is not listed gets a new panel, without the FormName and
            // layout flags that SetupForm sets.
            if ((format != null) && (format.Rvf != null) && (format.Rvf.Tables.Contains("rt_group")))
            {
                foreach (DataRow groupRows in format.Rvf.Tables["rt_group"].Select(string.Format("group_type='facility_parameter'")))
                {
                    if (!currentVisableSectionsList.Contains(groupRows["group_code"].ToString()))
                    {
                        var newPanel = new ActivityControl("facility_parameter") { Width = 679 };
                        activityPanel.Controls.Add(newPanel);
                        newPanel.MinLabelWidth = 600;

                        newPanel.EdgeFormat = format;
                        newPanel.Activity = groupRows["group_code"].ToString();
                        newPanel.SetupFacilityControl();
                    }
                }
            }
        }
        #endregion

        #region Public-Noneditable Environment Interface Methods

        /// <summary>
        /// Prints the form.
        /// </summary>
        public void Print()
        {
            // Hides the pager while the preview is shown and then restores its previous
            // visibility, so the pager is never part of the printed image.
            bool restorePageNavVisibility = _pageNavigationControl.Visible;
            _pageNavigationControl.Visible = false;
            _ultraPrintPreviewDialog.ShowDialog();
            _pageNavigationControl.Visible = restorePageNavVisibility;
        }

        /// <summary>
        ///Interface Implementation
        /// </summary>
        public Form Form { get { return this; } }

        /// <summary>
        /// Interface Implementation
        /// </summary>
        public System.Windows.Forms.ToolTip GetToolTip()
        {
            // Returns a new ToolTip on every call.
            return new System.Windows.Forms.ToolTip();
        }

        /// <summary>
        /// Interface Implementation
        /// </summary>
        public List<TagMemoryStream> GetStreamsToPrint(DataRow locationRow)
        {
            // Produces one image stream per date page of the current task, and an empty list when
            // there is no task.
            List<TagMemoryStream> tagStreams = new List<TagMemoryStream>();
            _edgeFormat.FormatInfo.GetLocationColKey();

            if (_taskRow != null)
            {
                // Reloads the task so _activitiesDates matches it before the pages are walked.
                UpdateForTask(_taskRow, true);
                if (_activitiesDates.Count > 0)
                {
                    foreach (string key in _activitiesDates.Keys)
                    {
                        foreach (var control in flowLayoutPanel2.Controls.OfType<ActivityControl>())
                        {
                            control.UpdateForLocation(_taskRow, key);
                            UpdateHeader(null, _activitiesDates[key]);
                        }

                        foreach (var control in flowLayoutPanel2.Controls.OfType<ActivityControl>().ToList())
                        {
                            // Expands every panel and the header so the rendered image shows all
                            // of their fields.
                            control.Expanded = true;
                        }

                        dataSectionControl1.Expanded = true;

                        string taskCode = "";
                        string taskName = _edgeFormat.Config.GetTabCaption(Name);
                        // taskCode is empty, so the name is "<tab caption>__<date key>".
                        string fileNameType = string.Format("{0}_{1}_{2}", taskName, taskCode, key);

                        TagMemoryStream stream = EDGEPrintDocument.GenerateStream(edgePrintDocument1, OptionsEdge.GetInstance().EdpDefaultImageType, fileNameType);

                        // A page whose stream could not be generated is left out of the result.
                        if (stream != null)
                        {
                            tagStreams.Add(stream);
                        }
                    }
                }
            }
            return tagStreams;
        }

        /// <summary>
        /// Interface implementation; this form adds no errors to the counter.
        /// </summary>
        /// <param name="tabRows">List of locations in the environment</param>
        /// <param name="countErrors">Error counter on form</param>
        public void EvaluateErrorCounter(List<DataRow> tabRows, ref int countErrors)
        {
        }

        /// <summary>
        /// Interface implementation; this form adds nothing to the row counters.
        /// </summary>
        /// <param name="tabRows">List of locations in the environment</param>
        public void EvaluateRowCounters(List<DataRow> tabRows, ref int countSpm, ref int countSpmEdd, ref int countEddAdHoc)
        {
        }

        /// <summary>
        /// Implementation of the Print method for the Environment
        /// </summary>
        /// <returns></returns>
        public List<DataRow> GetTabDataRows(List<SyreRa.EDGE.Task> tasks, DataRow locationRow)
        {
            // Returns an empty list, so this tab supplies no rows of its own.
            return new List<DataRow>();
        }
        #endregion

        #endregion

        #region Windows Form Designer generated code

        /// <summary>
        /// Disposes the designer container with the form.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// Builds the layout: the logo, pager and title panel, the General header, and the section
        /// panel stacked top-down inside flowLayoutPanel1, which the print document renders. It
        /// also creates the toolbar tools new, save, delete, print and maxRestore and the sections
        /// popup, and hooks the toolbar and pager events.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            Infragistics.Win.Appearance appearance1 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinToolbars.UltraToolbar ultraToolbar1 = new Infragistics.Win.UltraWinToolbars.UltraToolbar("UltraToolbar1");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool1 = new Infragistics.Win.UltraWinToolbars.ButtonTool("new");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool2 = new Infragistics.Win.UltraWinToolbars.ButtonTool("save");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool3 = new Infragistics.Win.UltraWinToolbars.ButtonTool("delete");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool4 = new Infragistics.Win.UltraWinToolbars.ButtonTool("print");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool5 = new Infragistics.Win.UltraWinToolbars.ButtonTool("maxRestore");
            Infragistics.Win.UltraWinToolbars.PopupMenuTool popupMenuTool1 = new Infragistics.Win.UltraWinToolbars.PopupMenuTool("sections");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool6 = new Infragistics.Win.UltraWinToolbars.ButtonTool("new");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool7 = new Infragistics.Win.UltraWinToolbars.ButtonTool("delete");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool8 = new Infragistics.Win.UltraWinToolbars.ButtonTool("save");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool9 = new Infragistics.Win.UltraWinToolbars.ButtonTool("print");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool10 = new Infragistics.Win.UltraWinToolbars.ButtonTool("maxRestore");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool11 = new Infragistics.Win.UltraWinToolbars.ButtonTool("generalSetup");
            Infragistics.Win.UltraWinToolbars.PopupMenuTool popupMenuTool2 = new Infragistics.Win.UltraWinToolbars.PopupMenuTool("sections");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool12 = new Infragistics.Win.UltraWinToolbars.ButtonTool("generalSetup");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool13 = new Infragistics.Win.UltraWinToolbars.ButtonTool("new_section");
            this.FacilityParameterForm_Fill_Panel = new Infragistics.Win.Misc.UltraPanel();
            this.flowLayoutPanel1 = new System.Windows.Forms.FlowLayoutPanel();
            this.panel1 = new System.Windows.Forms.Panel();
            this._logoPictureBox = new System.Windows.Forms.PictureBox();
            this._pageNavigationControl = new EDGE.CustomForms.Controls.NavigationControl();
            this.label1 = new System.Windows.Forms.Label();
            this.dataSectionControl1 = new EDGE.CustomForms.Controls.DataSectionControl();
            this.flowLayoutPanel2 = new System.Windows.Forms.FlowLayoutPanel();
            this._FacilityParameterForm_Toolbars_Dock_Area_Left = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
            this.ultraToolbarsManager1 = new Infragistics.Win.UltraWinToolbars.UltraToolbarsManager(this.components);
            this._FacilityParameterForm_Toolbars_Dock_Area_Right = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
            this._FacilityParameterForm_Toolbars_Dock_Area_Top = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
            this._FacilityParameterForm_Toolbars_Dock_Area_Bottom = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
            this._ultraPrintPreviewDialog = new Infragistics.Win.Printing.UltraPrintPreviewDialog(this.components);
            this.edgePrintDocument1 = new SyreRa.EDGE.Extra.Controls.EDGEPrintDocument();
            this.FacilityParameterForm_Fill_Panel.ClientArea.SuspendLayout();
            this.FacilityParameterForm_Fill_Panel.SuspendLayout();
            this.flowLayoutPanel1.SuspendLayout();
            this.panel1.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this._logoPictureBox)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.dataSectionControl1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ultraToolbarsManager1)).BeginInit();
            this.SuspendLayout();
            // 
            // FacilityParameterForm_Fill_Panel
            // 
            this.FacilityParameterForm_Fill_Panel.AutoScroll = true;
            // 
            // FacilityParameterForm_Fill_Panel.ClientArea
            // 
            this.FacilityParameterForm_Fill_Panel.ClientArea.Controls.Add(this.flowLayoutPanel1);
            this.FacilityParameterForm_Fill_Panel.Cursor = System.Windows.Forms.Cursors.Default;
            this.FacilityParameterForm_Fill_Panel.Dock = System.Windows.Forms.DockStyle.Fill;
            this.FacilityParameterForm_Fill_Panel.Location = new System.Drawing.Point(0, 25);
            this.FacilityParameterForm_Fill_Panel.Name = "FacilityParameterForm_Fill_Panel";
            this.FacilityParameterForm_Fill_Panel.Size = new System.Drawing.Size(1016, 476);
            this.FacilityParameterForm_Fill_Panel.TabIndex = 0;
            // 
            // flowLayoutPanel1
            // 
            this.flowLayoutPanel1.AutoSize = true;
            this.flowLayoutPanel1.BackColor = System.Drawing.SystemColors.ControlLightLight;
            this.flowLayoutPanel1.Controls.Add(this.panel1);
            this.flowLayoutPanel1.Controls.Add(this.dataSectionControl1);
            this.flowLayoutPanel1.Controls.Add(this.flowLayoutPanel2);
            this.flowLayoutPanel1.FlowDirection = System.Windows.Forms.FlowDirection.TopDown;
            this.flowLayoutPanel1.Location = new System.Drawing.Point(3, 0);
            this.flowLayoutPanel1.Name = "flowLayoutPanel1";
            this.flowLayoutPanel1.Size = new System.Drawing.Size(701, 723);
            this.flowLayoutPanel1.TabIndex = 0;
            // 
            // panel1
            // 
            this.panel1.Controls.Add(this._logoPictureBox);
            this.panel1.Controls.Add(this._pageNavigationControl);
            this.panel1.Controls.Add(this.label1);
            this.panel1.Location = new System.Drawing.Point(3, 3);
            this.panel1.Name = "panel1";
            this.panel1.Size = new System.Drawing.Size(694, 76);
            this.panel1.TabIndex = 0;
            // 
            // _logoPictureBox
            // 
            this._logoPictureBox.ImeMode = System.Windows.Forms.ImeMode.NoControl;
            this._logoPictureBox.Location = new System.Drawing.Point(3, 3);
            this._logoPictureBox.Name = "_logoPictureBox";
            this._logoPictureBox.Size = new System.Drawing.Size(218, 73);
            this._logoPictureBox.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom;
            this._logoPictureBox.TabIndex = 109;
            this._logoPictureBox.TabStop = false;
            // 
            // _pageNavigationControl
            // 
            this._pageNavigationControl.AutoSize = true;
            this._pageNavigationControl.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink;
            this._pageNavigationControl.Location = new System.Drawing.Point(541, 3);
            this._pageNavigationControl.Name = "_pageNavigationControl";
            this._pageNavigationControl.PageTotal = 0;
            this._pageNavigationControl.Size = new System.Drawing.Size(150, 24);
            this._pageNavigationControl.TabIndex = 1;
            this._pageNavigationControl.PageChange += new System.EventHandler<EDGE.CustomForms.Controls.NavigationControl.PageChangeEventArgs>(this.PageNavigationControl_PageChange);
            // 
            // label1
            // 
            this.label1.AutoSize = true;
            this.label1.BackColor = System.Drawing.Color.Transparent;
            this.label1.Font = new System.Drawing.Font("Microsoft Sans Serif", 14.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.label1.Location = new System.Drawing.Point(245, 20);
            this.label1.Name = "label1";
            this.label1.Size = new System.Drawing.Size(231, 24);
            this.label1.TabIndex = 0;
            this.label1.Text = "Facility Parameter Form";
            this.label1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            // 
            // dataSectionControl1
            // 
            appearance1.FontData.BoldAsString = "True";
            this.dataSectionControl1.Appearance = appearance1;
            this.dataSectionControl1.EdgeFormat = null;
            this.dataSectionControl1.ExpandedSize = new System.Drawing.Size(694, 170);
            this.dataSectionControl1.Location = new System.Drawing.Point(3, 85);
            this.dataSectionControl1.Name = "dataSectionControl1";
            this.dataSectionControl1.NoRowEventHandler = null;
            this.dataSectionControl1.SectionName = null;
            this.dataSectionControl1.SectionTitle = "General";
            this.dataSectionControl1.Size = new System.Drawing.Size(694, 170);
            this.dataSectionControl1.TabIndex = 1;
            this.dataSectionControl1.Text = "General";
            this.dataSectionControl1.VerticleControlSpacing = 28;
            // 
            // flowLayoutPanel2
            // 
            this.flowLayoutPanel2.AutoSize = true;
            this.flowLayoutPanel2.FlowDirection = System.Windows.Forms.FlowDirection.TopDown;
            this.flowLayoutPanel2.Location = new System.Drawing.Point(3, 261);
            this.flowLayoutPanel2.Name = "flowLayoutPanel2";
            this.flowLayoutPanel2.Size = new System.Drawing.Size(0, 0);
            this.flowLayoutPanel2.TabIndex = 2;
            // 
            // _FacilityParameterForm_Toolbars_Dock_Area_Left
            // 
            this._FacilityParameterForm_Toolbars_Dock_Area_Left.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
            this._FacilityParameterForm_Toolbars_Dock_Area_Left.BackColor = System.Drawing.SystemColors.Control;
            this._FacilityParameterForm_Toolbars_Dock_Area_Left.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Left;
            this._FacilityParameterForm_Toolbars_Dock_Area_Left.ForeColor = System.Drawing.SystemColors.ControlText;
            this._FacilityParameterForm_Toolbars_Dock_Area_Left.Location = new System.Drawing.Point(0, 25);
            this._FacilityParameterForm_Toolbars_Dock_Area_Left.Name = "_FacilityParameterForm_Toolbars_Dock_Area_Left";
            this._FacilityParameterForm_Toolbars_Dock_Area_Left.Size = new System.Drawing.Size(0, 476);
            this._FacilityParameterForm_Toolbars_Dock_Area_Left.ToolbarsManager = this.ultraToolbarsManager1;
            // 
            // ultraToolbarsManager1
            // 
            this.ultraToolbarsManager1.DesignerFlags = 1;
            this.ultraToolbarsManager1.DockWithinContainer = this;
            this.ultraToolbarsManager1.DockWithinContainerBaseType = typeof(System.Windows.Forms.Form);
            this.ultraToolbarsManager1.ShowFullMenusDelay = 500;
            ultraToolbar1.DockedColumn = 0;
            ultraToolbar1.DockedRow = 0;
            popupMenuTool1.InstanceProps.IsFirstInGroup = true;
            ultraToolbar1.NonInheritedTools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
            buttonTool1,
            buttonTool2,
            buttonTool3,
            buttonTool4,
            buttonTool5,
            popupMenuTool1});
            ultraToolbar1.Text = "UltraToolbar1";
            this.ultraToolbarsManager1.Toolbars.AddRange(new Infragistics.Win.UltraWinToolbars.UltraToolbar[] {
            ultraToolbar1});
            this.ultraToolbarsManager1.ToolbarSettings.AllowCustomize = Infragistics.Win.DefaultableBoolean.False;
            buttonTool6.SharedPropsInternal.Caption = "New";
            buttonTool6.SharedPropsInternal.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.TextOnlyAlways;
            buttonTool7.SharedPropsInternal.Caption = "Delete";
            buttonTool7.SharedPropsInternal.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.TextOnlyAlways;
            buttonTool8.SharedPropsInternal.Caption = "Save";
            buttonTool8.SharedPropsInternal.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.TextOnlyAlways;
            buttonTool9.SharedPropsInternal.Caption = "Print";
            buttonTool9.SharedPropsInternal.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.TextOnlyAlways;
            buttonTool10.SharedPropsInternal.Caption = "Max/Restore";
            buttonTool10.SharedPropsInternal.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.TextOnlyAlways;
            buttonTool11.SharedPropsInternal.Caption = "General";
            buttonTool11.SharedPropsInternal.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.TextOnlyAlways;
            popupMenuTool2.SharedPropsInternal.Caption = "Setup Sections";
            popupMenuTool2.SharedPropsInternal.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.TextOnlyAlways;
            popupMenuTool2.Tools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
            buttonTool12});
            buttonTool13.SharedPropsInternal.Caption = "New Section";
            this.ultraToolbarsManager1.Tools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
            buttonTool6,
            buttonTool7,
            buttonTool8,
            buttonTool9,
            buttonTool10,
            buttonTool11,
            popupMenuTool2,
            buttonTool13});
            this.ultraToolbarsManager1.BeforeToolbarListDropdown += new Infragistics.Win.UltraWinToolbars.BeforeToolbarListDropdownEventHandler(this.ultraToolbarsManager1_BeforeToolbarListDropdown);
            this.ultraToolbarsManager1.ToolClick += new Infragistics.Win.UltraWinToolbars.ToolClickEventHandler(this.ultraToolbarsManager1_ToolClick);
            // 
            // _FacilityParameterForm_Toolbars_Dock_Area_Right
            // 
            this._FacilityParameterForm_Toolbars_Dock_Area_Right.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
            this._FacilityParameterForm_Toolbars_Dock_Area_Right.BackColor = System.Drawing.SystemColors.Control;
            this._FacilityParameterForm_Toolbars_Dock_Area_Right.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Right;
            this._FacilityParameterForm_Toolbars_Dock_Area_Right.ForeColor = System.Drawing.SystemColors.ControlText;
            this._FacilityParameterForm_Toolbars_Dock_Area_Right.Location = new System.Drawing.Point(1016, 25);
            this._FacilityParameterForm_Toolbars_Dock_Area_Right.Name = "_FacilityParameterForm_Toolbars_Dock_Area_Right";
            this._FacilityParameterForm_Toolbars_Dock_Area_Right.Size = new System.Drawing.Size(0, 476);
            this._FacilityParameterForm_Toolbars_Dock_Area_Right.ToolbarsManager = this.ultraToolbarsManager1;
            // 
            // _FacilityParameterForm_Toolbars_Dock_Area_Top
            // 
            this._FacilityParameterForm_Toolbars_Dock_Area_Top.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
            this._FacilityParameterForm_Toolbars_Dock_Area_Top.BackColor = System.Drawing.SystemColors.Control;
            this._FacilityParameterForm_Toolbars_Dock_Area_Top.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Top;
            this._FacilityParameterForm_Toolbars_Dock_Area_Top.ForeColor = System.Drawing.SystemColors.ControlText;
            this._FacilityParameterForm_Toolbars_Dock_Area_Top.Location = new System.Drawing.Point(0, 0);
            this._FacilityParameterForm_Toolbars_Dock_Area_Top.Name = "_FacilityParameterForm_Toolbars_Dock_Area_Top";
            this._FacilityParameterForm_Toolbars_Dock_Area_Top.Size = new System.Drawing.Size(1016, 25);
            this._FacilityParameterForm_Toolbars_Dock_Area_Top.ToolbarsManager = this.ultraToolbarsManager1;
            // 
            // _FacilityParameterForm_Toolbars_Dock_Area_Bottom
            // 
            this._FacilityParameterForm_Toolbars_Dock_Area_Bottom.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
            this._FacilityParameterForm_Toolbars_Dock_Area_Bottom.BackColor = System.Drawing.SystemColors.Control;
            this._FacilityParameterForm_Toolbars_Dock_Area_Bottom.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Bottom;
            this._FacilityParameterForm_Toolbars_Dock_Area_Bottom.ForeColor = System.Drawing.SystemColors.ControlText;
            this._FacilityParameterForm_Toolbars_Dock_Area_Bottom.Location = new System.Drawing.Point(0, 501);
            this._FacilityParameterForm_Toolbars_Dock_Area_Bottom.Name = "_FacilityParameterForm_Toolbars_Dock_Area_Bottom";
            this._FacilityParameterForm_Toolbars_Dock_Area_Bottom.Size = new System.Drawing.Size(1016, 0);
            this._FacilityParameterForm_Toolbars_Dock_Area_Bottom.ToolbarsManager = this.ultraToolbarsManager1;
            // 
            // _ultraPrintPreviewDialog
            // 
            this._ultraPrintPreviewDialog.Document = this.edgePrintDocument1;
            this._ultraPrintPreviewDialog.Name = "_ultraPrintPreviewDialog";
            // 
            // edgePrintDocument1
            // 
            this.edgePrintDocument1.Control = this.flowLayoutPanel1;
            this.edgePrintDocument1.HorazontalPresentationValue = SyreRa.EDGE.Extra.Controls.EDGEPrintDocument.HorazontalPresentation.Center;
            this.edgePrintDocument1.IgnorePanels = false;
            this.edgePrintDocument1.PageBreakOnControl = false;
            this.edgePrintDocument1.VerticalPresentationValue = SyreRa.EDGE.Extra.Controls.EDGEPrintDocument.VerticalPresentation.Top;
            // 
            // FacilityParameterForm
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(1016, 501);
            this.Controls.Add(this.FacilityParameterForm_Fill_Panel);
            this.Controls.Add(this._FacilityParameterForm_Toolbars_Dock_Area_Left);
            this.Controls.Add(this._FacilityParameterForm_Toolbars_Dock_Area_Right);
            this.Controls.Add(this._FacilityParameterForm_Toolbars_Dock_Area_Bottom);
            this.Controls.Add(this._FacilityParameterForm_Toolbars_Dock_Area_Top);
            this.Name = "FacilityParameterForm";
            this.Text = "FacilityParameterForm";
            this.FacilityParameterForm_Fill_Panel.ClientArea.ResumeLayout(false);
            this.FacilityParameterForm_Fill_Panel.ClientArea.PerformLayout();
            this.FacilityParameterForm_Fill_Panel.ResumeLayout(false);
            this.flowLayoutPanel1.ResumeLayout(false);
            this.flowLayoutPanel1.PerformLayout();
            this.panel1.ResumeLayout(false);
            this.panel1.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this._logoPictureBox)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.dataSectionControl1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ultraToolbarsManager1)).EndInit();
            this.ResumeLayout(false);
        }

        #endregion
    }
}
