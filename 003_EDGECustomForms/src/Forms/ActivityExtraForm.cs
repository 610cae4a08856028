/*
 * Hosts an activity data-entry tab made of a general header section bound to location-parameter
 * rows, a stack of user-chosen activity controls, and two grids for inspection findings and
 * priority categories. The host application drives it through the handler methods. Opening a
 * format calls SetupForm, which rebuilds the activity controls from stored user options, binds the
 * header and grids, and clears the display. Location changes go through UpdateForLocation, which
 * collects this location's activity rows and keys them by measurement date in _activitiesDates.
 * UpdateForm then shows one date per navigation page. Toolbar clicks edit the stored options or
 * add rows, then repeat the clear, rebuild and reload sequence so the layout follows the options.
 */
using System;
using System.Windows.Forms;
using Infragistics.Shared;
using Infragistics.Win.UltraWinGrid;
using Infragistics.Win.UltraWinToolbars;
using SyreRa.EDGE;
using SyreRa.EDGE.Extra.Helpers;
using System.Data;
using System.Collections.Generic;
using System.Linq;
using System.Text;

namespace EDGE.CustomForms.Forms
{
    public partial class ActivityExtraForm : System.Windows.Forms.Form, SyreRa.EDGE.Forms.ITabForm, SyreRa.EDGE.Forms.ITab, SyreRa.EDGE.Forms.ITabFormDataStatus, SyreRa.EDGE.Forms.ITabExporterLite
    {
        /// <summary>
        /// Set in Handler_AfterFormatOpened. Every table lookup in this class goes through its Edd.
        /// </summary>
        private SyreRa.EDGE.Format dmFormat;
        /// <summary>
        /// Location row currently displayed, set by UpdateForLocation. It is null when zero or
        /// several locations are selected. New inspection and priority rows copy their sys_loc_code
        /// from it.
        /// </summary>
        private DataRow _locationRow;
        /// <summary>
        /// Activity row shown in the general section for the current date page, set in UpdateForm.
        /// Its EDGE_rowID becomes the parent ID of inspection rows added from the toolbar. Edits to
        /// it are copied to the activity controls by ActivityForm_ColumnChanged.
        /// </summary>
        private DataRow _headerActivityRow;
        /// <summary>
        /// Backing field for ActivitiyFormOptions; null until first read or until SetupForm assigns
        /// it.
        /// </summary>
        private EDGE.CustomForms.Model.FormOptions _sampleFormOptions;
        /// <summary>
        /// Measurement-date key of the page being shown. It is passed to each activity control so
        /// they all show the record for the same date.
        /// </summary>
        private string _dateQuery;
        /// <summary>
        /// Stays true until the tab is first selected while visible, so that selection runs
        /// SetupForm once.
        /// </summary>
        private bool _firstLoad = true;
        /// <summary>
        /// When true, UpdateForLocation builds the date list used for paging. When false the list
        /// stays empty and no activity row is shown.
        /// </summary>
        private bool _userHeaderPaging = true;
        /// <summary>
        /// True while this form is the selected tab. Location changes and grid row creation are
        /// ignored while it is false.
        /// </summary>
        private bool tabSelected;
        /// <summary>
        /// Re-entrancy guard shared by ActivityForm_ColumnChanged and UpdateHeader. Changes made
        /// while values are being copied or loaded do not start another round of copying.
        /// </summary>
        private bool UpdatingActivity;
        /// <summary>
        /// User-option key holding the '|'-separated list of chosen activities. Each activity's own
        /// settings are stored under this key plus "_" plus the activity, so activity X uses
        /// "activity_form_ex_X".
        /// </summary>
        private const string ACTIVITY_FORM = "activity_form_ex";
        /// <summary>
        /// Option keys for the inspection and priority grid layouts. DisplayColumnChooser also
        /// stores a second option under each key with "_PROPERTIES" appended.
        /// </summary>
        private const string TABLE_KEY = "DEFAULT_KEY";
        private const string TABLE_KEY2 = "DEFAULT_KEY2";
        /// <summary>
        /// Option key for the general header layout, also used by the General chooser in the
        /// toolbar handler.
        /// </summary>
        private const string ACTIVITIES_GENERAL_KEY = "activity_general";
        private const string INSPECTION_TABLE_NAME = "Inspection_Findings";
        private const string PRIORITY_TABLE_NAME = "Priority_Categories";
        /// <summary>
        /// Table holding the header activity rows. GetActivityRows filters it by sys_loc_code and
        /// activity_type.
        /// </summary>
        private const string TABLE_LOC_PARAM = "LocationParameter_v1";
        private const string COLUMN_TASK = "task_code";
        private const string COLUMN_MEASURED_BY = "measured_by";
        private const string COLUMN_MEASURED_DATE = "measurement_date";
        private const string COLUMN_ACTIVITY_TYPE = "activity_type";
        private const string COLUMN_STATUS_MESSAGE = "status_message";
        private const string COLUMN_SYS_LOC_CODE = "sys_loc_code";
        /// <summary>
        /// Maps measurement-date text to the first qualifying activity row for that date. The key
        /// order sets the page order of the navigation control, so page n shows the n-th key.
        /// </summary>
        private Dictionary<string, DataRow> _activitiesDates = new Dictionary<string, DataRow>();
        #region Constructor

        /// <summary>
        /// Options read before SetupForm come from a store created lazily from this form's type
        /// only. SetupForm replaces it with one keyed by type and format name, so later reads and
        /// writes go to that format's settings.
        /// </summary>
        private EDGE.CustomForms.Model.FormOptions ActivitiyFormOptions
        {
            get
            {
                if (_sampleFormOptions == null)
                {
                    _sampleFormOptions = new Model.FormOptions(this.GetType());
                }

                return _sampleFormOptions;
            }
            set
            {
                _sampleFormOptions = value;
            }

        }
        /// <summary>
        /// Constructor intializes the forms with the tag set to F08.
        /// </summary>
        public ActivityExtraForm()
        {
            // Set Tag to F08, the ID associated with the form on DM. 
            this.Tag = "F08";
            InitializeComponent();
        }

        public void Handler_AfterEddClosed(object sender, EventArgsEdd e)
        {
        }

        /// <summary>
        /// Re-enables the form and forwards the event to both grid controls.
        /// </summary>
        public void Handler_AfterEddOpen(object sender, SyreRa.EDGE.EventArgsEdd e)
        {
            this.Enabled = true;
            dataSectionTableControl1.AfterEddOpen(e);
            dataSectionTableControl2.AfterEddOpen(e);
        }

        /// <summary>
        /// Keeps the format for later handlers and builds all sections with it. When the format has
        /// a Config, the heading is replaced with the configured caption for this form's Name;
        /// otherwise the designer heading "Activity Form" stays.
        /// </summary>
        public void Handler_AfterFormatOpened(object sender, SyreRa.EDGE.EventArgsFormat e)
        {
            dmFormat = e.Format;
            SetupForm(dmFormat);
            if (dmFormat.Config != null)
            {
                label1.Text = dmFormat.Config.GetFormTitleCaption(this.Name);
            }
        }

        public void Handler_AfterLocationFilterChanged(object sender, SyreRa.EDGE.EventArgsLocationFilter e)
        {
        }

        public void Handler_AfterLocationSelected(object sender, SyreRa.EDGE.IApplicationComponentLocationChooser locationChooser)
        {
            // Location changes reach the display only while this form is the selected, enabled
            // tab. Changes made while another tab is active are picked up by
            // Handler_AfterTabSelected.
            if (tabSelected && Enabled)
            {
                UpdateForLocations(locationChooser.GetSelectedLocations());
            }
        }

        /// <summary>
        /// Runs on every tab switch, not only for this form, so it tracks whether this form became
        /// or stopped being the selected tab.
        /// </summary>
        public void Handler_AfterTabSelected(object sender, SyreRa.EDGE.Forms.ITabForm selectedTab)
        {
            // The first setup waits until the form is visible. _firstLoad then drops so later
            // selections skip the rebuild.
            if (_firstLoad == true && this.Visible == true)
            {
                SetupForm(dmFormat);
                _firstLoad = false;
            }
            // On becoming the selected tab, reloads whatever locations the main chooser currently
            // holds, since changes made while another tab was active were skipped.
            if (selectedTab.Equals(this))
            {
                tabSelected = true;
                if (SyreRa.EDGE.Forms.Main.GetInstance().GetLocationChooser().GetSelectedLocations() != null && Enabled)
                {
                    UpdateForLocations(SyreRa.EDGE.Forms.Main.GetInstance().GetLocationChooser().GetSelectedLocations());
                }
            }
            else if (tabSelected)
            {
                tabSelected = false;
            }

            // Both grids receive the selection state on every tab change, including when another
            // tab is chosen.
            dataSectionTableControl1.Handler_AfterTabSelected(sender, selectedTab, tabSelected);
            dataSectionTableControl2.Handler_AfterTabSelected(sender, selectedTab, tabSelected);
        }

        public void Handler_AfterTaskFilterChanged(object sender, SyreRa.EDGE.EventArgsTaskFilter e)
        {
        }

        public void Handler_BeforeEddOpen(object sender, SyreRa.EDGE.EventArgsEdd e)
        {
            // Forwards the pre-open notification to both grids.
            dataSectionTableControl1.BeforeEddOpen(e);
            dataSectionTableControl2.BeforeEddOpen(e);
        }

        public void Handler_BeforeEddSave(object sender, EventArgsEdd e)
        {
        }

        /// <summary>
        /// Hides the page navigator while the preview dialog is open and afterwards restores its
        /// earlier visibility. A navigator hidden because there is at most one date therefore stays
        /// hidden.
        /// </summary>
        public void Print()
        {
            bool visible = navigationControl1.Visible;
            navigationControl1.Visible = false;
            ultraPrintPreviewDialog1.ShowDialog();
            navigationControl1.Visible = visible;
        }
        #endregion

        /// <summary>
        /// Builds the form's sections and grids for the given format.
        /// </summary>
        private void SetupForm(SyreRa.EDGE.Format format)
        {
            //
            // State
            //
            ActivitiyFormOptions = new EDGE.CustomForms.Model.FormOptions(this.GetType(), format.FormatName);

            // Disallow user toolbar customizations.
            this.ultraToolbarsManager1.ToolbarSettings.AllowCustomize = Infragistics.Win.DefaultableBoolean.False;
            EDGE.CustomForms.Helpers.Forms.SetupLogoPictureBox(format, _logoPictureBox);
            // When the Tag is "F21", the inspection menu items are captioned for assessments
            // instead. The constructor sets "F08", so this applies only if the Tag is changed
            // before setup.
            if (this.Tag.ToString().Equals("F21"))
            {
                this.ultraToolbarsManager1.Tools["inspectButton"].SharedProps.Caption = "Assessment";
                this.ultraToolbarsManager1.Tools["addInspection"].SharedProps.Caption = "Add Assessment";
            }

            #region Build Activity UI
            //
            // Get activities'
            //

            List<EDGE.CustomForms.Controls.ActivityControl> allActivityControls = flowLayoutPanel4.Controls.OfType<EDGE.CustomForms.Controls.ActivityControl>().ToList();

            // Removes existing activity controls from the end backwards and disposes them. Each
            // SetupForm call therefore rebuilds the stack from the options instead of adding to
            // it.
            for (int i = allActivityControls.Count - 1; i >= 0; i--)
            {
                flowLayoutPanel4.Controls.Remove(allActivityControls[i]);
                allActivityControls[i].Dispose();
            }

            // The stored list is '|'-separated, so "A|B" gives two controls in that order. Each
            // control is added to the panel before it is configured.
            string chosenActivities = ActivitiyFormOptions.GetUserOption(ACTIVITY_FORM);
            if (!string.IsNullOrEmpty(chosenActivities))
            {
                foreach (string item in chosenActivities.CreatSVList('|'))
                {
                    EDGE.CustomForms.Controls.ActivityControl control = new Controls.ActivityControl();
                    // Matches the 679-pixel width the designer gives the hosting flow panels.
                    control.Width = 679;
                    flowLayoutPanel4.Controls.Add(control);
                    control.MinLabelWidth = 600;
                    // Per-activity settings have the form "activity|complexLayout|codeInTitle",
                    // compared case-insensitively against "True". For "A|True|False" the control
                    // shows the date, measured-by, remark and unit fields but keeps the code out
                    // of its title. Strings without exactly three parts leave the control's
                    // defaults.
                    string s = ActivitiyFormOptions.GetUserOption(string.Format("{0}_{1}", ACTIVITY_FORM, item));
                    if (!string.IsNullOrEmpty(s))
                    {
                        List<string> l = s.CreatSVList('|');
                        if (l.Count == 3)
                        {
                            if (string.Equals(l[1], bool.TrueString, StringComparison.CurrentCultureIgnoreCase))
                            {
                                control.ShowDateTime = control.ShowMeasuredBy = control.ShowRemark = control.ShowUnit = true;
                            }

                            if (string.Equals(l[2], bool.TrueString, StringComparison.CurrentCultureIgnoreCase))
                            {
                                control.IncludeCodeInTitle = true;
                            }
                        }
                    }
                    // Format, activity and form name are set before SetupControl, which builds the
                    // control from them.
                    control.EdgeFormat = format;
                    control.Activity = item;
                    control.FormName = Name;
                    control.SetupControl();
                }

            }

            //
            // Format Parameter
            //
            string usableFormatOptions = ActivitiyFormOptions.GetUserOption(ACTIVITIES_GENERAL_KEY);
            // When no header layout is stored, a default layout for the location-parameter table
            // is written back to the options. Later reads and the General column chooser then
            // start from the same text.
            if (string.IsNullOrEmpty(usableFormatOptions))
            {
                usableFormatOptions = "LocationParameter_v1|General|sys_loc_code¬Location¬¬measured_by¬Measured by¬¬measurement_date(Date)¬Date¬¬measurement_date(Time)¬Time¬¬record_owner¬Record Owner¬";
                ActivitiyFormOptions.SetUserOption(ACTIVITIES_GENERAL_KEY, usableFormatOptions);
            }
            EDGE.CustomForms.Controls.DataSectionControl.SetupDataSectionControl(_generalDataSectionControl, format, TABLE_LOC_PARAM, usableFormatOptions);
            // Header table edits are copied to the activity controls through
            // ActivityForm_ColumnChanged.
            format.Edd.Tables[TABLE_LOC_PARAM].ColumnChanged += ActivityForm_ColumnChanged;
            #endregion

            SetupGrids();

            // Ends with an empty display. Callers that need a location shown call
            // UpdateForLocations afterwards, as the toolbar handlers do.
            UpdateForLocation(null);
        }

        private void SetupGrids()
        {
            // Both grids allow multi-line cells with freely sized rows, so long text wraps over
            // several lines in a row.
            SetupGridSection(dmFormat, TABLE_KEY, INSPECTION_TABLE_NAME, dataSectionTableControl1);
            dataSectionTableControl1.Grid.DisplayLayout.Override.CellMultiLine = Infragistics.Win.DefaultableBoolean.True;
            dataSectionTableControl1.Grid.DisplayLayout.Override.RowSizing = RowSizing.AutoFree;
            
            SetupGridSection(dmFormat, TABLE_KEY2, PRIORITY_TABLE_NAME, dataSectionTableControl2);
            dataSectionTableControl2.Grid.DisplayLayout.Override.CellMultiLine = Infragistics.Win.DefaultableBoolean.True;
            dataSectionTableControl2.Grid.DisplayLayout.Override.RowSizing = RowSizing.AutoFree;
        }

        private void SetupSections()
        {
            //
            // Setup Header Info
            //
            SetupDataSection(dmFormat, ACTIVITIES_GENERAL_KEY, TABLE_LOC_PARAM, this._generalDataSectionControl);
        }

        private void SetupActivityToolbar(List<string> sections, PopupMenuTool popupMenuTool, UltraToolbarsManager toolbarManager)
        {
            if (popupMenuTool != null)
            {
                popupMenuTool.Tools.Clear();
                popupMenuTool.Tools.AddTool("new_section");
                for (int i = 0; i < sections.Count; i++)
                {
                    ButtonTool buttonTool = null;
                    if (toolbarManager.Tools.Exists("activity_section_" + sections[i]))
                    {
                        buttonTool = toolbarManager.Tools["activity_section_" + sections[i]] as ButtonTool;
                    }
                    else
                    {
                        buttonTool = new ButtonTool("activity_section_" + sections[i]);
                        toolbarManager.Tools.Add(buttonTool);
                    }
                    buttonTool.SharedProps.Caption = sections[i];
                    buttonTool.SharedPropsInternal.DisplayStyle = ToolDisplayStyle.TextOnlyAlways;
                    popupMenuTool.Tools.InsertTool(i, buttonTool.Key);
                }
            }
        }

        /// <summary>
        /// Setups up a Datasection wtih an option key.
        /// </summary>
        /// <param name="format">SyreRa.EDGE.Forms.Main.GetInstance().Format object</param>
        /// <param name="sectionSettingsKey">Key that is associated with an EDGE.CustomForms.Models.DataSection object string</param>
        /// <param name="eddSectionName">Name of the DofSection</param>
        /// <param name="dataSectionControl">The DataSectionControl that will be using the <paramref name="eddSectionName"/> and <paramref name="eddSectionName"/>.</param>
        private void SetupDataSection(SyreRa.EDGE.Format format, string sectionSettingsKey, string eddSectionName, Controls.DataSectionControl dataSectionControl, SyreRa.EDGE.IControlRowBinder.NoRowPresentForDataEntryEventHandler noRowEventHandler = null)
        {
            // The stored option string is passed through unparsed. The no-row handler and the
            // extra SetupControl(false) call happen only when a handler is supplied.
            string dataSectionOptionsString = ActivitiyFormOptions.GetUserOption(sectionSettingsKey);
            EDGE.CustomForms.Controls.DataSectionControl.SetupDataSectionControl(dataSectionControl, format, eddSectionName, dataSectionOptionsString);
            if (noRowEventHandler != null)
            {
                dataSectionControl.NoRowEventHandler = noRowEventHandler;
                dataSectionControl.SetupControl(false);
            }
        }

        /// <summary>
        /// Setup a datasection that is presented as a grid with an option key.
        /// </summary>
        /// <param name="format">SyreRa.EDGE.Forms.Main.GetInstance().Format object</param>
        /// <param name="sectionSettingsKey">Key that is associated with an EDGE.CustomForms.Models.DataSection object string</param>
        /// <param name="eddSectionName">Name of the DofSection</param>
        /// <param name="dataSectionTableControl">Datasection to setup.</param>
        private void SetupGridSection(SyreRa.EDGE.Format format, string sectionSettingsKey, string eddSectionName, Controls.DataSectionTableControl dataSectionTableControl)
        {
            // A stored layout that is missing or fails to parse falls back to the EDD table name
            // as both section name and title, with the Columns of a new DataSection.
            string dataSectionTableOptionsString = ActivitiyFormOptions.GetUserOption(sectionSettingsKey);
            EDGE.CustomForms.Models.DataSection section;
            if (!EDGE.CustomForms.Models.DataSection.Parse(dataSectionTableOptionsString, out section))
            {
                section = new Models.DataSection() { SectionName = eddSectionName, DisplayName = eddSectionName };
            }
            dataSectionTableControl.EdgeFormat = this.dmFormat;
            dataSectionTableControl.SectionName = section.SectionName;
            dataSectionTableControl.SectionTitle = section.DisplayName;
            dataSectionTableControl.DisplayColumns = section.Columns;
            dataSectionTableControl.SetupControl();
        }

        private void DisplayColumnChooser(string key, string eddTableName)
        {
            DisplayColumnChooser(key, eddTableName, new List<string>());
        }

        /// <summary>
        /// Opens the column chooser for one grid and, on OK, stores two options: the layout under
        /// key and its properties under key plus "_PROPERTIES", for example
        /// "DEFAULT_KEY_PROPERTIES". A blank key or table name does nothing.
        /// </summary>
        private void DisplayColumnChooser(string key, string eddTableName, List<string> columnsToHide)
        {
            if (!string.IsNullOrEmpty(key) && !string.IsNullOrEmpty(eddTableName))
            {
                string s = ActivitiyFormOptions.GetUserOption(key);
                string p = ActivitiyFormOptions.GetUserOption(string.Format("{0}_PROPERTIES", key));
                EDGE.CustomForms.Models.DataSection section = null;
                EDGE.CustomForms.Models.DataSection properties = null;
                EDGE.CustomForms.Models.DataSection dataSection = null;
                // A stored layout is replaced by one for eddTableName when it fails to parse or
                // names a table absent from the current EDD.
                if (!EDGE.CustomForms.Models.DataSection.Parse(s, out section) ||
                    !dmFormat.Edd.Tables.Contains(section.SectionName))
                {
                    section = new Models.DataSection() { SectionName = eddTableName, DisplayName = eddTableName };
                }
                EDGE.CustomForms.Models.DataSection.ParseProperties(p, out properties);
                // Without stored properties the plain layout is edited; otherwise the properties
                // are merged into it before the dialog opens.
                if (properties == null)
                {
                    dataSection = section;
                }
                else
                {
                    dataSection = Models.DataSection.MergeDataSections(section, properties);
                }
                // columnsToHide and the true flag go to the dialog, and its remove button is
                // disabled.
                DataSectionForm dataSelectionDialog = new DataSectionForm(dmFormat, dataSection, columnsToHide, true);
                dataSelectionDialog.DisableRemoveButton = true;
                // Only OK saves; cancelling leaves both options untouched.
                if (DialogResult.OK == dataSelectionDialog.ShowDialog())
                {
                    EDGE.CustomForms.Models.DataSection ds = dataSelectionDialog.Section;
                    ActivitiyFormOptions.SetUserOption(key, ds.ToString());
                    ds = dataSelectionDialog.Properties;
                    ActivitiyFormOptions.SetUserOption(string.Format("{0}_PROPERTIES", key), ds.PropertyString());
                }
            }
        }

        private void RefreshDataSections(string sectionSettingsKey, Controls.DataSectionControl dataSectionControl)
        {
            string dataSectionToRefresh = ActivitiyFormOptions.GetUserOption(sectionSettingsKey);
            EDGE.CustomForms.Controls.DataSectionControl.RefreshDataSectionControl(dataSectionControl, dataSectionToRefresh);
        }

        /// <summary>
        /// Reapplies the stored title and columns to a grid after the chooser closes, leaving its
        /// section name unchanged. A missing or unparsable option sets the title to the grid's
        /// current section name.
        /// </summary>
        private void RefreshDataTableSections(string sectionKey, Controls.DataSectionTableControl dataSectionTableControl1)
        {
            string dataSectionTableToRefresh = ActivitiyFormOptions.GetUserOption(sectionKey);
            EDGE.CustomForms.Models.DataSection section;
            if (!EDGE.CustomForms.Models.DataSection.Parse(dataSectionTableToRefresh, out section))
            {
                section = new Models.DataSection() { SectionName = dataSectionTableControl1.SectionName, DisplayName = dataSectionTableControl1.SectionName };
            }
            dataSectionTableControl1.SectionTitle = section.DisplayName;
            dataSectionTableControl1.DisplayColumns = section.Columns;
        }

        private void ultraToolbarsManager1_ToolClick(object sender, ToolClickEventArgs e)
        {
            // Keys are lowercased before matching, so designer keys such as "inspectButton" and
            // "prioritybutton" both match. Keys starting with "activity_section_" fall through to
            // the default branch.
            switch (e.Tool.Key.ToLower())
            {
                case "max_restore":
                    {
                        SyreRa.EDGE.Forms.Main.GetInstance().MaximizeRestore();
                        break;
                    }
                case "savebutton":
                    {
                        SyreRa.EDGE.Forms.Main.GetInstance().SaveExistingEdd();
                        break;
                    }
                case "newform":
                    {
                        CreateNewActivity(_locationRow);
                        break;
                    }
                case "addinspection":
                    // Inspection rows hang off the header activity row being shown, so this button
                    // needs a page with an activity row.
                    if (_headerActivityRow != null)
                    {
                        CreateGridRows(INSPECTION_TABLE_NAME, dataSectionTableControl1, _headerActivityRow["EDGE_rowID"].ToString());
                    }
                    else
                    {
                        MessageBox.Show("Form not active. Please create new Form.", "Warning");
                    }
                    break;
                case "addpriority":
                    {
                        if (_locationRow == null)
                        {
                            MessageBox.Show("Please select or create a location");
                        }
                        else if (dmFormat.Edd.Tables[PRIORITY_TABLE_NAME].Rows.Count == 0)
                        {
                            CreateDefaultGridRows();
                        }
                        break;
                    }
                case "deletebutton":
                    {
                        Delete();
                        break;
                    }
                case "print":
                    {
                        Print();
                        break;
                    }
                case "inspectbutton":
                    {
                        // EDGE_parent_rowID is kept out of the chooser. Afterwards the stored
                        // layout is reapplied to the grid and its height recalculated.
                        DisplayColumnChooser(TABLE_KEY, INSPECTION_TABLE_NAME, new List<string>() { "EDGE_parent_rowID"});
                        RefreshDataTableSections(TABLE_KEY, dataSectionTableControl1);
                        dataSectionTableControl1.RefreshHeight();
                        break;
                    }
                case "prioritybutton":
                    {
                        DisplayColumnChooser(TABLE_KEY2, PRIORITY_TABLE_NAME, new List<string>() { "EDGE_parent_rowID" });
                        RefreshDataTableSections(TABLE_KEY2, dataSectionTableControl2);
                        dataSectionTableControl2.RefreshHeight();
                        break;
                    }
                case "generalbutton":
                    {
                        // After the chooser the display is cleared, the header layout is refreshed
                        // from the saved option, and the chooser's locations are reloaded, so the
                        // header shows the current row under the new columns.
                        DataSectionForm.DisplayColumnChooser(dmFormat, ActivitiyFormOptions, ACTIVITIES_GENERAL_KEY, TABLE_LOC_PARAM, new List<string>() { "parameter_code", "parameter_value", "parameter_unit", COLUMN_STATUS_MESSAGE, "minutes" });
                        UpdateForLocation(null);
                        string dataSectionToRefresh = ActivitiyFormOptions.GetUserOption(ACTIVITIES_GENERAL_KEY);
                        EDGE.CustomForms.Controls.DataSectionControl.RefreshDataSectionControl(this._generalDataSectionControl, dataSectionToRefresh);
                        UpdateForLocations(SyreRa.EDGE.Forms.Main.GetInstance().GetLocationChooser().GetSelectedLocations());
                        break;
                    }
                case "newactivitybutton":
                    {
                        ActivitySectionSelector dataSelectionDialog = new ActivitySectionSelector(dmFormat, ACTIVITY_FORM);
                        if (DialogResult.OK == dataSelectionDialog.ShowDialog())
                        {
                            string newChosenActivities = ActivitiyFormOptions.GetUserOption(ACTIVITY_FORM);
                            // An activity already in the list is not appended again. Either way
                            // its settings are rewritten as
                            // "activity|ComplexLayout|CodePlusRemarkTitle", for example
                            // "A|True|False".
                            if (!newChosenActivities.CreatSVList('|').Contains(dataSelectionDialog.Activity))
                            {
                                if (newChosenActivities.Length > 0)
                                {
                                    newChosenActivities += "|";
                                }
                                newChosenActivities += dataSelectionDialog.Activity;
                                ActivitiyFormOptions.SetUserOption(ACTIVITY_FORM, newChosenActivities);
                                ActivitiyFormOptions.SetUserOption(string.Format("{0}_{1}", ACTIVITY_FORM, dataSelectionDialog.Activity), string.Format("{0}|{1}|{2}", dataSelectionDialog.Activity, dataSelectionDialog.ComplexLayout.ToString(), dataSelectionDialog.CodePlusRemarkTitle.ToString()));
                            }
                            else
                            {
                                ActivitiyFormOptions.SetUserOption(ACTIVITY_FORM, newChosenActivities);
                                ActivitiyFormOptions.SetUserOption(string.Format("{0}_{1}", ACTIVITY_FORM, dataSelectionDialog.Activity), string.Format("{0}|{1}|{2}", dataSelectionDialog.Activity, dataSelectionDialog.ComplexLayout.ToString(), dataSelectionDialog.CodePlusRemarkTitle.ToString()));
                            }

                            // Clear, rebuild, reload: the display is emptied first, SetupForm
                            // recreates the activity controls from the updated list, and the
                            // selected locations are loaded into the new controls.
                            UpdateForLocation(null);
                            SetupForm(dmFormat);
                            UpdateForLocations(SyreRa.EDGE.Forms.Main.GetInstance().GetLocationChooser().GetSelectedLocations());
                        }
                        break;
                    }
                default:
                    string key = string.Empty;
                    if (e.Tool.Key.ToLower().StartsWith("activity_section_"))
                    {
                        // "activity_section_" is 17 characters, so "activity_section_A" yields
                        // "A". The prefix test uses the lowercased key, but the substring keeps
                        // the original case.
                        key = e.Tool.Key.Substring(17);
                        List<string> arrayV = ActivitiyFormOptions.GetUserOption(string.Format("{0}_{1}", ACTIVITY_FORM, key)).CreatSVList('|');
                        // With three-part settings the dialog opens preloaded with the stored
                        // layout flags.
                        if (arrayV.Count == 3)
                        {
                            ActivitySectionSelector dataSelectionDialog = new ActivitySectionSelector(dmFormat, key, string.Equals(arrayV[1], bool.TrueString, StringComparison.CurrentCultureIgnoreCase), string.Equals(arrayV[2], bool.TrueString, StringComparison.CurrentCultureIgnoreCase));

                            DialogResult dialogResult = dataSelectionDialog.ShowDialog();
                            // Abort from the dialog removes the activity: its entry leaves the
                            // list and its settings option is set to null, then the form is
                            // rebuilt.
                            if (DialogResult.Abort == dialogResult)
                            {
                                List<string> existingChosenActivities = ActivitiyFormOptions.GetUserOption(ACTIVITY_FORM).CreatSVList('|');
                                existingChosenActivities.Remove(dataSelectionDialog.Activity);
                                ActivitiyFormOptions.SetUserOption(ACTIVITY_FORM, existingChosenActivities.ToSVString("|"));
                                ActivitiyFormOptions.SetUserOption(string.Format("{0}_{1}", ACTIVITY_FORM, dataSelectionDialog.Activity), null);

                                UpdateForLocation(null);
                                SetupForm(dmFormat);
                                UpdateForLocations(SyreRa.EDGE.Forms.Main.GetInstance().GetLocationChooser().GetSelectedLocations());
                            }
                            else if (DialogResult.OK == dialogResult)
                            {
                                string newChosenActivities = ActivitiyFormOptions.GetUserOption(ACTIVITY_FORM);
                                if (!newChosenActivities.Contains(dataSelectionDialog.Activity))
                                {
                                    if (newChosenActivities.Length > 0)
                                    {
                                        newChosenActivities += "|";
                                    }
                                    newChosenActivities += dataSelectionDialog.Activity;
                                    ActivitiyFormOptions.SetUserOption(ACTIVITY_FORM, newChosenActivities);
                                    ActivitiyFormOptions.SetUserOption(string.Format("{0}_{1}", ACTIVITY_FORM, dataSelectionDialog.Activity), string.Format("{0}|{1}|{2}", dataSelectionDialog.Activity, dataSelectionDialog.ComplexLayout.ToString(), dataSelectionDialog.CodePlusRemarkTitle.ToString()));
                                }
                                else
                                {
                                    ActivitiyFormOptions.SetUserOption(ACTIVITY_FORM, newChosenActivities);
                                    ActivitiyFormOptions.SetUserOption(string.Format("{0}_{1}", ACTIVITY_FORM, dataSelectionDialog.Activity), string.Format("{0}|{1}|{2}", dataSelectionDialog.Activity, dataSelectionDialog.ComplexLayout.ToString(), dataSelectionDialog.CodePlusRemarkTitle.ToString()));
                                }

                                UpdateForLocation(null);
                                SetupForm(dmFormat);
                                UpdateForLocations(SyreRa.EDGE.Forms.Main.GetInstance().GetLocationChooser().GetSelectedLocations());
                            }
                        }
                        else
                        {
                            // Settings that are missing or do not have three parts remove the
                            // activity without showing a dialog.
                            List<string> existingChosenActivities = ActivitiyFormOptions.GetUserOption(ACTIVITY_FORM).CreatSVList('|');
                            existingChosenActivities.Remove(key);
                            ActivitiyFormOptions.SetUserOption(ACTIVITY_FORM, existingChosenActivities.ToSVString("|"));
                            ActivitiyFormOptions.SetUserOption(string.Format("{0}_{1}", ACTIVITY_FORM, key), null);

                            UpdateForLocation(null);
                            SetupForm(dmFormat);
                            UpdateForLocations(SyreRa.EDGE.Forms.Main.GetInstance().GetLocationChooser().GetSelectedLocations());
                        }
                    }

                    break;
            }
        }

        /// <summary>
        /// Only a single selected location is displayed; none or several pass null and give an
        /// empty display. displayFirst false opens on the last date, so with three dates page 3 is
        /// shown.
        /// </summary>
        private void UpdateForLocations(List<DataRow> locations)
        {
            DataRow locationRow = null;
            if (locations != null && locations.Count == 1)
            {
                locationRow = locations[0];
            }
            UpdateForLocation(locationRow, false);
        }

        private void CreateNewActivity(DataRow locationRow)
        {
            if (locationRow == null)
            {
                MessageBox.Show("Please select or create a location");
                return;
            }

            // Validation reads the stored _locationRow. Rows without a sys_loc_code are rejected
            // because activity and grid rows are filtered and filled by it.
            if (this._locationRow.IsNull(COLUMN_SYS_LOC_CODE) || string.IsNullOrEmpty(this._locationRow[COLUMN_SYS_LOC_CODE].ToString()))
            {
                MessageBox.Show("Location row must have a valid sys_loc_code");
                return;
            }

            string taskCode = null;
            // When the EDGE options require a task code and none is chosen, the user must select
            // or create one, and cancelling ends without creating anything. Without that
            // requirement, a missing task leaves taskCode null.
            bool requireTask = SyreRa.EDGE.OptionsEdge.GetInstance().EddTaskCodeRequired;
            Task task = null;

            if ((task = SyreRa.EDGE.Forms.Main.GetInstance().GetTaskChooser().GetTask()) == null && requireTask)
            {
                List<Task> createTaskList = SyreRa.EDGE.Forms.Main.GetInstance().GetTaskChooser().GetTasks();
                if ((task = SyreRa.EDGE.Helpers.TaskHelper.SelectOrCreate(ref dmFormat, true, "Please select or create a task first.", true, ref createTaskList)) == null)
                {
                    return;
                }
            }

            if (task != null)
            {
                taskCode = task.TaskCode.ToString();
            }

            List<EDGE.CustomForms.Controls.ActivityControl> controlsWithoutSameActitivity = new List<EDGE.CustomForms.Controls.ActivityControl>();
            bool sameActivityPresent = false;
            // Splits the activity controls into those with an active record on the current page
            // and those without.
            foreach (EDGE.CustomForms.Controls.ActivityControl control in flowLayoutPanel4.Controls.OfType<EDGE.CustomForms.Controls.ActivityControl>())
            {
                if (control.ActivityActive == true)
                {
                    sameActivityPresent = true;
                }
                else
                {
                    controlsWithoutSameActitivity.Add(control);
                }
            }

            bool copyAddNew = true;

            string newRowId = SyreRa.EDGE.Helpers.DataRowHelper.GetNewID();
            // The question is asked only when some activities have records on this page and others
            // do not. Answering No adds records only for the missing ones, reusing the header's
            // measurement date so they land on the same page.
            if (sameActivityPresent == true && controlsWithoutSameActitivity.Count > 0 && DialogResult.No == MessageBox.Show("Would you like to create a complete new activity record? Clicking no will add the missing activites", "New Activity?", MessageBoxButtons.YesNo))
            {
                copyAddNew = false;
                DateTime measurementDate;
                // If the header row has no parseable measurement date, answering No creates
                // nothing.
                if (this._headerActivityRow != null && DateTime.TryParse(this._headerActivityRow[COLUMN_MEASURED_DATE].ToString(), out measurementDate))
                {
                    foreach (EDGE.CustomForms.Controls.ActivityControl control in controlsWithoutSameActitivity)
                    {
                        control.NewActivity(taskCode, measurementDate, newRowId);
                    }
                }
            }
            // Full creation runs only when no control has an active record.
            if (copyAddNew == true && sameActivityPresent == false)
            {
                if (flowLayoutPanel4.Controls.OfType<EDGE.CustomForms.Controls.ActivityControl>().Count() > 0)
                {
                    bool activityAdded = false;
                    // One timestamp and one newRowId are used for every control, so the new
                    // records share a date key and appear together on one page.
                    DateTime dateTimeForAll = DateTime.Now;
                    foreach (EDGE.CustomForms.Controls.ActivityControl control in flowLayoutPanel4.Controls.OfType<EDGE.CustomForms.Controls.ActivityControl>())
                    {
                        // NewActivity is evaluated before the OR so every control gets a record
                        // even after one has returned true. With activityAdded first,
                        // short-circuiting would skip the remaining controls.
                        activityAdded = control.NewActivity(taskCode, dateTimeForAll, newRowId) || activityAdded;
                    }
                    if (activityAdded == false)
                    {
                        MessageBox.Show(this, "No activity sections present on form", "Unable to create activity");
                    }
                }
                else
                {
                    MessageBox.Show(this, "No activity sections present on form", "Unable to create activity");
                }

            }
            // Inspection and priority rows are seeded only when the inspection table has no row
            // for this form's Tag. The seeded inspection row is parented to newRowId.
            if (dmFormat.Edd.Tables[INSPECTION_TABLE_NAME].Select(string.Format("EDGE_Form_ID = '{0}'", this.Tag.ToString())).Count() == 0)
            {
                CreateGridRows(INSPECTION_TABLE_NAME, dataSectionTableControl1, newRowId);
                if (dmFormat.Edd.Tables[PRIORITY_TABLE_NAME].Rows.Count == 0)
                {
                    CreateDefaultGridRows();
                }

            }
            // Reloads the location with displayFirst true, showing the first date page.
            UpdateForLocation(locationRow);
        }

        /// <summary>
        /// Adds one row to tableName for the current location. It does nothing when this form is
        /// not the selected tab or the EDD lacks the table. Task handling follows the same rules as
        /// CreateNewActivity.
        /// </summary>
        private void CreateGridRows(string tableName, Controls.DataSectionTableControl control, string rowID)
        {
            if (this.tabSelected && dmFormat.Edd.Tables.Contains(tableName))
            {

                string taskCode = null;
                bool requireTask = SyreRa.EDGE.OptionsEdge.GetInstance().EddTaskCodeRequired;
                Task task = null;

                if ((task = SyreRa.EDGE.Forms.Main.GetInstance().GetTaskChooser().GetTask()) == null && requireTask)
                {
                    List<Task> createTaskList = SyreRa.EDGE.Forms.Main.GetInstance().GetTaskChooser().GetTasks();
                    if ((task = SyreRa.EDGE.Helpers.TaskHelper.SelectOrCreate(ref dmFormat, true, "Please select or create a task first.", true, ref createTaskList)) == null)
                    {
                        return;
                    }
                }

                if (task != null)
                {
                    taskCode = task.TaskCode.ToString();
                }

                // The format " HH:mm:00" gives text such as " 14:37:00", with the seconds fixed at
                // zero; that text is stored in measurement_date.
                string currentDateTimeString = DateTime.Now.ToString(" HH:mm:00");

                DataTable inspectionTable = dmFormat.Edd.Tables[tableName];
                DataRow newRow = inspectionTable.NewRow();
                newRow[COLUMN_SYS_LOC_CODE] = _locationRow[COLUMN_SYS_LOC_CODE].ToString();
                newRow[COLUMN_TASK] = taskCode;
                newRow[COLUMN_MEASURED_DATE] = currentDateTimeString;
                newRow["EDGE_parent_rowID"] = rowID;
                // EDGE_Form_ID carries the form's Tag, which UpdateGridDisplay uses to find this
                // form's inspection rows.
                newRow["EDGE_Form_ID"] = this.Tag.ToString();
                inspectionTable.Rows.Add(newRow);
                // Recalculates the grid height after the new row is added.
                control.RefreshHeight();
            }
        }

        /// <summary>
        /// Seeds two fixed priority rows, A and B, both parented to the location's sys_loc_code
        /// rather than to an activity row ID. Callers check that the table is empty and that
        /// _locationRow is set.
        /// </summary>
        private void CreateDefaultGridRows()
        {
            DataTable priorityTable = dmFormat.Edd.Tables[PRIORITY_TABLE_NAME];
            DataRow newRow = priorityTable.NewRow();
            DataRow anotherNewRow = priorityTable.NewRow();
            newRow["EDGE_parent_rowID"] = _locationRow[COLUMN_SYS_LOC_CODE].ToString();
            anotherNewRow["EDGE_parent_rowID"] = _locationRow[COLUMN_SYS_LOC_CODE].ToString();
            newRow["Risk"] = "Incident almost certain to occur, or potential for serious injury or death";
            newRow["Priority"] = "A";
            newRow["Timeframe"] = "Address immediately";
            newRow["Typical_Response"] = "Stop work. Finding must be addressed before resuming work";

            anotherNewRow["Risk"] = "Incident is unlikely to occur, or potential for minor injury or illness, or property/equipment damage";
            anotherNewRow["Priority"] = "B";
            anotherNewRow["Timeframe"] = "Address as soon as practical";
            anotherNewRow["Typical_Response"] = "Work can continue with temporary controls or corrective action plan in place, as applicable";

            // Both rows are filled in before either is added to the table.
            priorityTable.Rows.Add(newRow);
            priorityTable.Rows.Add(anotherNewRow);
            dataSectionTableControl2.RefreshHeight();
        }
        /// <summary>
        /// After confirmation, deletes the activity records shown for the current location.
        /// </summary>
        private void Delete()
        {
            // Nothing happens when there are no dated activity rows or the user answers No.
            // Otherwise each activity control deletes its own record, and the same location is
            // reloaded on its first remaining date.
            if (_activitiesDates.Count > 0 && System.Windows.Forms.DialogResult.Yes == System.Windows.Forms.MessageBox.Show(this, "Delete activity records?", "Are you sure?", System.Windows.Forms.MessageBoxButtons.YesNo))
            {
                foreach (EDGE.CustomForms.Controls.ActivityControl control in flowLayoutPanel4.Controls.OfType<EDGE.CustomForms.Controls.ActivityControl>())
                {
                    control.DeleteRecord();
                }
                UpdateForLocation(_locationRow);
            }
        }

        /// <summary>
        /// Central reload: stores the location, syncs the category-driven activity controls,
        /// rebuilds the date list and shows one date. A null locationRow clears everything, which
        /// SetupForm and the toolbar handlers rely on before a rebuild.
        /// </summary>
        private void UpdateForLocation(DataRow locationRow, bool displayFirst = true)
        {
            _locationRow = locationRow;
            string chosenActivities = ActivitiyFormOptions.GetUserOption(ACTIVITY_FORM);
            List<string> chosenList = new List<string>();
            if (!string.IsNullOrEmpty(chosenActivities))
            {
                chosenList = chosenActivities.CreatSVList('|');
            }
            // A non-blank alert_purge_criteria on the location goes to
            // ActivityForm.UpdateActivitiesByCategory with the chosen list; otherwise
            // ActivityForm.RemoveCategoryActivities runs. This comes before GetActivityRows, which
            // builds its query from the controls present in the panel.
            if (locationRow != null && !locationRow.IsNull("alert_purge_criteria") && !string.IsNullOrEmpty(locationRow["alert_purge_criteria"].ToString()))
            {
                ActivityForm.UpdateActivitiesByCategory(dmFormat, flowLayoutPanel4, locationRow["alert_purge_criteria"].ToString(), chosenList);
            }
            else
            {
                ActivityForm.RemoveCategoryActivities(flowLayoutPanel4, chosenList);
            }

            // Cleared before the paging check, so the list stays empty when paging is off.
            _activitiesDates.Clear();
            
            if (_userHeaderPaging)
            {
                DataRow[] activityRows = GetActivityRows(locationRow);

                _activitiesDates.Clear();

                foreach (DataRow row in activityRows)
                {
                    // Rows arrive sorted by measurement_date. Only the first row per date text is
                    // kept, and only if record_owner equals this form's Name or an empty string; a
                    // DBNull owner matches neither. Rows dated d1, d1, d2 therefore give two
                    // pages.
                    if (!_activitiesDates.ContainsKey(row[COLUMN_MEASURED_DATE].ToString()))
                    {
                        if (row["record_owner"].Equals(this.Name) || row["record_owner"].Equals(string.Empty))
                        {
                            _activitiesDates.Add(row[COLUMN_MEASURED_DATE].ToString(), row);
                        }
                    }
                }
            }

            _dateQuery = null;
            DataRow sampleRow = null;
            if (_activitiesDates.Count > 0)
            {
                // displayFirst picks the first key, and false picks the last, matching the
                // navigator reset to page 1 or page Count.
                _dateQuery = displayFirst ? _activitiesDates.Keys.First() : _activitiesDates.Keys.Last();
                sampleRow = _activitiesDates[_dateQuery];
            }
            navigationControl1.PageTotal = _activitiesDates.Count;
            navigationControl1.Reset(displayFirst ? 1 : _activitiesDates.Count);
            // The navigator is shown only when there are two or more dates.
            navigationControl1.Visible = _activitiesDates.Count > 1;
            // With no dates, sampleRow and _dateQuery stay null, so the controls and header are
            // given no record.
            UpdateForm(locationRow, sampleRow, _dateQuery);
        }

        /// <summary>
        /// Copies edits made to the header activity row into every activity control. Changes to
        /// status_message, parameter_code and parameter_value are skipped. The flag suppresses
        /// nested events raised while the controls write values, and edits made while no location
        /// is shown are ignored.
        /// </summary>
        private void ActivityForm_ColumnChanged(Object sender, DataColumnChangeEventArgs e)
        {
            if (UpdatingActivity == false && _locationRow != null)
            {
                UpdatingActivity = true;
                if (!e.Column.ColumnName.Equals(COLUMN_STATUS_MESSAGE) && e.Row == _headerActivityRow && !e.Column.ColumnName.Equals("parameter_code") && !e.Column.ColumnName.Equals("parameter_value"))
                {
                    foreach (EDGE.CustomForms.Controls.ActivityControl control in flowLayoutPanel4.Controls.OfType<EDGE.CustomForms.Controls.ActivityControl>().ToList())
                    {
                        control.UpdateValues(e.Column.ColumnName, e.ProposedValue);
                    }
                }
                UpdatingActivity = false;
            }
        }

        /// <summary>
        /// For controls with activities A and B's at location L1, the filter is "sys_loc_code =
        /// 'L1' and (activity_type = 'A' or activity_type = 'B''s')", with quotes doubled for
        /// DataTable.Select. Results are sorted by measurement_date. A null location, a blank code
        /// or an empty panel returns an empty array.
        /// </summary>
        private DataRow[] GetActivityRows(DataRow locationRow)
        {
            StringBuilder activityQueryBuilder = new StringBuilder();

            foreach (EDGE.CustomForms.Controls.ActivityControl control in flowLayoutPanel4.Controls.OfType<EDGE.CustomForms.Controls.ActivityControl>())
            {
                if (activityQueryBuilder.Length == 0)
                {
                    activityQueryBuilder.Append(" and (");
                }
                else
                {
                    activityQueryBuilder.Append(" or ");
                }
                // A control with a null Activity contributes an empty string.
                activityQueryBuilder.Append(string.Format("{0} = '{1}'", COLUMN_ACTIVITY_TYPE, (control.Activity ?? string.Empty).Replace("'", "''")));
            }
            if (activityQueryBuilder.Length > 0)
            {
                activityQueryBuilder.Append(")");
            }

            if (locationRow != null &&
                !locationRow.IsNull(COLUMN_SYS_LOC_CODE) &&
                !string.IsNullOrEmpty(locationRow[COLUMN_SYS_LOC_CODE].ToString()) &&
                activityQueryBuilder.Length > 0)
            {
                string eventQuery = string.Format("{0} = '{1}'{2}",
                    COLUMN_SYS_LOC_CODE,
                    locationRow[COLUMN_SYS_LOC_CODE].ToString().Replace("'", "''"),
                    activityQueryBuilder.ToString());

                return dmFormat.Edd.Tables[TABLE_LOC_PARAM].Select(eventQuery, COLUMN_MEASURED_DATE);
            }
            else
            {
                return new DataRow[0];
            }
        }
        /// <summary>
        /// Sets the header row first, then points each activity control at the same location and
        /// date, and finally refreshes the header section and the grids.
        /// </summary>
        private void UpdateForm(DataRow locationRow, DataRow activityRow, string dateQuery)
        {
            _headerActivityRow = activityRow;
            foreach (EDGE.CustomForms.Controls.ActivityControl control in flowLayoutPanel4.Controls.OfType<EDGE.CustomForms.Controls.ActivityControl>())
            {
                control.UpdateForLocation(locationRow, dateQuery);
            }
            UpdateHeader(locationRow, activityRow);
            UpdateGridDisplay(activityRow);
        }

        /// <summary>
        /// The inspection grid lists rows whose EDGE_Form_ID equals this form's Tag, whichever
        /// activity row is shown. Without an activity row it is given no record. Both grids have
        /// their heights recalculated.
        /// </summary>
        private void UpdateGridDisplay(DataRow activityRow)
        {
            if (activityRow != null)
            {
                //
                // Datasection table control 1
                //
                DataRow[] inspectionRows = dmFormat.Edd.Tables[INSPECTION_TABLE_NAME].Select(string.Format("EDGE_Form_ID = '{0}'", this.Tag.ToString()));
                if (inspectionRows.Count() > 0)
                {
                    dataSectionTableControl1.UpdateForRecords(inspectionRows.ToList(), "EDGE_Form_ID");
                }
                else
                {
                    dataSectionTableControl1.UpdateForRecord(null, "EDGE_Form_ID");
                }

            }
            else
            {
                dataSectionTableControl1.UpdateForRecord(null, "EDGE_Form_ID");
            }
            dataSectionTableControl1.RefreshHeight();
            dataSectionTableControl2.RefreshHeight();
        }
        private void UpdateHeader(DataRow locationRow, DataRow activityRow)
        {
            // The flag stays set while the header rebinds, so ColumnChanged events raised by the
            // binding are not copied to the activity controls. The header section is disabled when
            // there is no activity row.
            UpdatingActivity = true;
            _generalDataSectionControl.UpdateForRecord(activityRow);
            _generalDataSectionControl.Enabled = activityRow != null;
            if (activityRow != null)
            {
                DataRow[] rows = GetActivityRows(locationRow);
                if (rows.Length > 1)
                {
                    bool measuredByDiffers = false;
                    bool dateDiffers = false;
                    for (int i = 1; i < rows.Length; i++)
                    {
                        if (!measuredByDiffers && (activityRow[COLUMN_MEASURED_BY] != rows[i][COLUMN_MEASURED_BY]))
                        {
                            if (dateDiffers)
                            {
                                break;
                            }
                            else
                            {
                                measuredByDiffers = true;
                            }
                        }
                        if (!dateDiffers && (activityRow[COLUMN_MEASURED_DATE] != rows[i][COLUMN_MEASURED_DATE]))
                        {
                            if (measuredByDiffers)
                            {
                                break;
                            }
                            else
                            {
                                dateDiffers = true;
                            }
                        }
                    }
                }
            }
            UpdatingActivity = false;
        }

        /// <summary>
        /// Navigator pages are 1-based, so page 2 shows the second key via ElementAt(1) together
        /// with its stored row.
        /// </summary>
        private void navigationControl1_PageChange(object sender, EDGE.CustomForms.Controls.NavigationControl.PageChangeEventArgs e)
        {
            _dateQuery = _activitiesDates.Keys.ElementAt(e.PageNumber - 1);
            UpdateForm(_locationRow, _activitiesDates[_dateQuery], _dateQuery);
        }
        #region ITabForm Members
        /// <summary>
        /// The explicit interface members map to the form's own Enabled and Name.
        /// </summary>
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

        /// <summary>
        /// This tab supplies no tooltip, print images or data rows, and leaves the error and row
        /// counters unchanged.
        /// </summary>
        public System.Windows.Forms.ToolTip GetToolTip()
        {
            return null;
        }

        public System.Collections.Generic.List<System.Drawing.Image> GetImagesToPrint(System.Data.DataRow locationRow)
        {
            return null;
        }

        public void EvaluateErrorCounter(System.Collections.Generic.List<System.Data.DataRow> tabRows, ref int countErrors)
        {
            return;
        }

        public void EvaluateRowCounters(System.Collections.Generic.List<System.Data.DataRow> tabRows, ref int countSpm, ref int countSpmEdd, ref int countEddAdHoc)
        {
            return;
        }

        public System.Collections.Generic.List<System.Data.DataRow> GetTabDataRows(System.Collections.Generic.List<Task> tasks, System.Data.DataRow locationRow)
        {
            return null;
        }

        string SyreRa.EDGE.Forms.ITab.Name
        {
            get
            {
                return this.Name;
            }
        }
        public System.Windows.Forms.Form Form
        {
            get
            {
                return this;
            }
        }
        #endregion

        #region ITabExporterLite Members

        /// <summary>
        /// Both export members are empty, so enabling export or adding items has no effect on this
        /// form.
        /// </summary>
        public void EnableExportToLite(LiteManager liteManager, bool enableFlag)
        {

        }

        void SyreRa.EDGE.Forms.ITabExporterLite.Handler_Form_LiteToolbar_AddItemsToExport(object sender)
        {
        }
        #endregion
    }
}
