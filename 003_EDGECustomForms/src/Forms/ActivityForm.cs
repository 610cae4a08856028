/*
 * Shows the activity records of one selected location from the LocationParameter_v1 table, one
 * measurement date per page, with configurable activity sections, a general header section, a
 * status message panel and signature panels. SetupForm builds the controls from per-user
 * FormOptions for the opened format, then UpdateForLocation gathers the location's rows, groups
 * them by measurement date into _activitiesDates and hands the chosen date to UpdateForm.
 * UpdateForm binds the section controls, message panel, header and signatures to that date's row.
 * Toolbar clicks go through one dispatcher, which usually edits options and then reruns
 * UpdateForLocation(null), SetupForm and UpdateForLocations. A ColumnChanged handler on the table
 * keeps the sections and date list in step with edits, and the UpdatingActivity flag stops it from
 * reacting to changes the form makes itself.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using SyreRa.EDGE.Forms;
using SyreRa.EDGE;
using SyreRa.EDGE.Extra.Controls;
using System.Windows.Forms;
using EDGE.CustomForms.Controls;
using System.Data;
using SyreRa.EDGE.Extra.Helpers;
using EDGE.CustomForms.Model;
using System.Drawing;
using EDGE.CustomForms.Helpers;
using Infragistics.Win.UltraWinEditors;

namespace EDGE.CustomForms.Forms
{
    public partial class ActivityForm : Form, ITabForm, ITab, ITabFormDataStatus, IFormSnapshot
    {
        #region Constants
        /// <summary>
        /// Column names in the location parameter table that the filters, the date grouping and the
        /// message panel read.
        /// </summary>
        private const string COLUMN_TASK = "task_code";
        private const string COLUMN_MEASURED_BY = "measured_by";
        private const string COLUMN_MEASURED_DATE = "measurement_date";
        private const string COLUMN_ACTIVITY_TYPE = "activity_type";
        private const string COLUMN_STATUS_MESSAGE = "status_message";
        private const string COLUMN_SYS_LOC_CODE = "sys_loc_code";
        /// <summary>
        /// Every activity, header and message query in this form runs against this table of the
        /// opened EDD.
        /// </summary>
        private const string TABLE_LOC_PARAM = "LocationParameter_v1";
        /// <summary>
        /// User option key whose value is the "|"-separated list of activity section names; each
        /// name also has its own option under "activity_form_" plus the name.
        /// </summary>
        private const string ACTIVITY_FORM = "activity_form";
        /// <summary>
        /// User option key holding the column setting string of the General header section.
        /// </summary>
        private const string ACTIVITIES_GENERAL_KEY = "activity_general";
        /// <summary>
        /// User option key storing how many signature panels to rebuild; AddSignature rewrites it
        /// on every call.
        /// </summary>
        private const string SIGNATURE_NUMBER_KEY = "signature_number";
        /// <summary>
        /// Both keys are handed to SignatureOptions when it is created, here and in SetupForm.
        /// </summary>
        private const string SIGNATURE_1_KEY = "signature_1";
        private const string SIGNATURE_2_KEY = "signature_2";
        #endregion

        /// <summary>
        /// Set by Handler_AfterFormatOpened; most methods dereference it, so they depend on a
        /// format having been opened first.
        /// </summary>
        private Format _edgeFormat = null;
        /// <summary>
        /// Location currently shown, or null when no location or more than one location is
        /// selected.
        /// </summary>
        private DataRow _locationRow;
        /// <summary>
        /// Row of the date on the current page; the header section, the signatures and the file
        /// attachments are bound to it.
        /// </summary>
        private DataRow _headerActivityRow = null;
        /// <summary>
        /// Measurement date string of the current page, used as the key into _activitiesDates; null
        /// when the location has no activity rows.
        /// </summary>
        private string _dateQuery = null;

        /// <summary>
        /// SetupForm runs once, on the first format-open or tab-select that happens while the form
        /// is visible, and this flag then turns false.
        /// </summary>
        private bool _firstLoad = true;
        /// <summary>
        /// Gates the rebuild of the date list in UpdateForLocation and in the ColumnChanged
        /// handler.
        /// </summary>
        private bool _userHeaderPaging = true;
        /// <summary>
        /// True while this form is the selected tab; location changes are ignored otherwise and the
        /// ColumnChanged subscription follows it.
        /// </summary>
        private bool tabSelected = false;
        private SignatureOptions _signatureOptions;
        private FormOptions _activityFormOptions;

        /// <summary>
        /// Key is the measurement date as text, value is the first row found for that date. Paging
        /// uses Keys.First, Keys.Last and ElementAt, so page n is the n-th date added, and rows are
        /// added in the measurement_date order that GetActivityRows sorts by.
        /// </summary>
        private Dictionary<string, DataRow> _activitiesDates = new Dictionary<string, DataRow>();

        /// <summary>
        /// Created on first use with the form type only; SetupForm replaces it with options scoped
        /// to the format name.
        /// </summary>
        private FormOptions ActivitiyFormOptions
        {
            get
            {
                if (_activityFormOptions == null)
                {
                    _activityFormOptions = new FormOptions(this.GetType());
                }
                return _activityFormOptions;
            }
            set
            {
                _activityFormOptions = value;
            }
        }

        /// <summary>
        /// Built over ActivitiyFormOptions on first use; SetupForm recreates both together so the
        /// signature options read the same format's settings.
        /// </summary>
        private SignatureOptions SignatureOptions
        {
            get
            {
                if (_signatureOptions == null)
                {
                    _signatureOptions = new SignatureOptions(ActivitiyFormOptions, SIGNATURE_1_KEY, SIGNATURE_2_KEY);
                }
                return _signatureOptions;
            }
            set
            {
                _signatureOptions = value;
            }
        }

        /// <summary>
        /// Signature controls created by AddSignature, in order. Index i matches SignatureOptions
        /// index i and the toolbar keys signature_panel_{i+1} and signature_name_{i+1}; the two
        /// designer signatures are not in this list.
        /// </summary>
        private List<ucSignature> signatureList = new List<ucSignature>();

        /// <summary>
        /// Only builds the controls; no sections or signatures exist until SetupForm runs with a
        /// format.
        /// </summary>
        public ActivityForm()
        {
            this.InitializeComponent();
        }

        #region IFormSnapshot
        public void Handler_AfterEddClosed(object sender, EventArgsEdd e)
        {
        }

        /// <summary>
        /// Re-enables the form once an EDD has opened; location updates elsewhere only run while
        /// the form is enabled.
        /// </summary>
        public void Handler_AfterEddOpen(object sender, EventArgsEdd e)
        {
            this.Enabled = true;
        }

        /// <summary>
        /// The title comes from the format config when it has one; if the form is not visible yet,
        /// setup waits for Handler_AfterTabSelected.
        /// </summary>
        public void Handler_AfterFormatOpened(object sender, EventArgsFormat e)
        {
            this._edgeFormat = e.Format;
            if (this._firstLoad && this.Visible)
            {
                if (e.Format.Config != null)
                {
                    this._titleLabel.Text = e.Format.Config.GetFormTitleCaption(this.Name);
                }
                this.SetupForm(e.Format);
                this._firstLoad = false;
            }
        }

        public void Handler_AfterLocationFilterChanged(object sender, EventArgsLocationFilter e)
        {
        }

        /// <summary>
        /// Location changes are applied only while this tab is selected and enabled; a hidden tab
        /// picks them up on its next selection.
        /// </summary>
        public void Handler_AfterLocationSelected(object sender, IApplicationComponentLocationChooser locationChooser)
        {
            if (this.tabSelected && this.Enabled)
            {
                this.UpdateForLocations(locationChooser.GetSelectedLocations());
            }
        }

        /// <summary>
        /// Every tab selection reaches this handler; selectedTab tells whether it is this form or
        /// another one.
        /// </summary>
        public void Handler_AfterTabSelected(object sender, ITabForm selectedTab)
        {
            if (this._firstLoad && this.Visible)
            {
                this.SetupForm(this._edgeFormat);
                this._firstLoad = false;
            }
            // When this tab becomes selected it refreshes the title, reloads the current selection
            // and subscribes to column changes; when it stops being selected it unsubscribes.
            if (selectedTab.Equals(this))
            {
                this.tabSelected = true;
                if (this._edgeFormat != null && this._edgeFormat.Config != null)
                {
                    this._titleLabel.Text = this._edgeFormat.Config.GetFormTitleCaption(this.Name);
                }
                if (Main.GetInstance().GetLocationChooser().GetSelectedLocations() != null && this.Enabled)
                {
                    this.UpdateForLocations(Main.GetInstance().GetLocationChooser().GetSelectedLocations());
                }
                // Column edits are tracked only while this tab is selected, so edits made from
                // other tabs do not trigger header or section updates here.
                _edgeFormat.Edd.Tables[TABLE_LOC_PARAM].ColumnChanged += ActivityForm_ColumnChanged;
            }
            else if (this.tabSelected)
            {
                this.tabSelected = false;
                _edgeFormat.Edd.Tables[TABLE_LOC_PARAM].ColumnChanged -= ActivityForm_ColumnChanged;
            }
        }

        public void Handler_AfterTaskFilterChanged(object sender, EventArgsTaskFilter e)
        {
        }

        public void Handler_BeforeEddOpen(object sender, EventArgsEdd e)
        {
            // Clears the form before a new EDD is loaded so no control stays bound to rows of the
            // old data set.
            this.UpdateForLocation(null);
        }

        public void Handler_BeforeEddSave(object sender, EventArgsEdd e)
        {
        }
        #endregion IFormSnapshot

        #region Print
        /// <summary>
        /// The page navigator is hidden while the preview dialog is open so it stays out of the
        /// printed image, then restored to its earlier visibility; the print document renders
        /// flowLayoutPanel1.
        /// </summary>
        public void Print()
        {
            bool visable = _pageNavigationControl.Visible;
            _pageNavigationControl.Visible = false;
            _ultraPrintPreviewDialog.ShowDialog();   
            _pageNavigationControl.Visible = visable;     
        }
        #endregion

        #region ITab

        public Form Form
        {
            get { return this; }
        }
        /// <summary>
        /// Returns a fresh ToolTip on every call.
        /// </summary>
        public System.Windows.Forms.ToolTip GetToolTip()
        {
            return new System.Windows.Forms.ToolTip();
        }
        /// <summary>
        /// Renders one print stream per activity date of the given location. The location is loaded
        /// showing its first page, then each date in turn is pushed to every section, the message
        /// panel and the header, all sections are expanded, and the form image is generated. An
        /// empty list comes back when the row is null or its location key is blank.
        /// </summary>
        public List<TagMemoryStream> GetStreamsToPrint(System.Data.DataRow locationRow)
        {
            List<TagMemoryStream> streamsToPrint = new List<TagMemoryStream>();
            string columnKey = this._edgeFormat.FormatInfo.GetLocationColKey();
            if (locationRow != null && !string.IsNullOrEmpty(locationRow[columnKey].ToString()))
            {
                UpdateForLocation(locationRow, true);

                if (this._activitiesDates.Count > 0)
                {
                    foreach (var activityDate in _activitiesDates.Keys)
                    {
                        // The message panel and header are refreshed inside this loop, once per
                        // section with the same arguments; with no sections GetActivityRows finds
                        // nothing, so _activitiesDates would already be empty.
                        foreach (ActivityControl ac in flowLayoutPanel2.Controls.OfType<ActivityControl>())
                        {
                            ac.UpdateForLocation(_locationRow, activityDate);
                            UpdateMessagePanel(_locationRow, activityDate);
                            UpdateHeader(_locationRow, _activitiesDates[activityDate]);
                        }
                        // Sections are expanded before rendering so that collapsed sections still
                        // appear fully in the image.
                        _generalDataSectionControl.Expanded = true;
                        foreach (ActivityControl ac in flowLayoutPanel2.Controls.OfType<ActivityControl>().ToList())
                        {
                            ac.Expanded = true;
                        }

                        string locationCode = locationRow[columnKey].ToString();
                        string tabName = this._edgeFormat.Config.GetTabCaption(this.Name);
                        // The stream name joins the tab caption, location code and date key with
                        // underscores: caption A, location L1 and date key D give "A_L1_D".
                        string eddName = string.Format("{0}_{1}_{2}", tabName, locationCode, activityDate);
                        TagMemoryStream tms = EDGEPrintDocument.GenerateStream(this._edgePrintDocument,OptionsEdge.GetInstance().EdpDefaultImageType, eddName);
                        // A null stream from GenerateStream is skipped rather than added.
                        if (tms != null)
                        {
                            streamsToPrint.Add(tms);
                        }
                    }
                }
            }
            return streamsToPrint;
        }

        /// <summary>
        /// This tab adds nothing to the shared error and row counters, and GetTabDataRows gives no
        /// rows.
        /// </summary>
        public void EvaluateErrorCounter(List<DataRow> tabRows, ref int countErrors)
        {
        }
        public void EvaluateRowCounters(List<DataRow> tabRows, ref int countSpm, ref int countSpmEdd, ref int countEddAdHoc)
        {
        }
        public List<DataRow> GetTabDataRows(List<SyreRa.EDGE.Task> tasks, System.Data.DataRow locationRow)
        {
            return new List<DataRow>();
        }
        #endregion ITab

        #region Toolbars
        /// <summary>
        /// The tool key is lowercased before matching, so the cases below must be written in lower
        /// case.
        /// </summary>
        private void UltraToolbarsManager1ToolClick(object sender, Infragistics.Win.UltraWinToolbars.ToolClickEventArgs e)
        {
            switch (e.Tool.Key.ToLower())
            {
                case "max_restore":
                    Main.GetInstance().MaximizeRestore();
                    break;
                case "save":
                    Main.GetInstance().SaveExistingEdd();
                    break;
                case "new":
                    CreateNewActivity(_locationRow);
                    break;
                case "delete":
                    Delete();
                    break;
                case "print":
                    Print();
                    break;
                // The new panel is always the last entry in signatureList; after marking it
                // visible the current page is rebound so the new signature picks up the header row
                // and date-based name.
                case "addsignature":
                    AddSignature();
                    SignatureOptions.setSignatureVisible(signatureList.Count - 1, true);
                    UpdateForm(_locationRow, _headerActivityRow, _dateQuery);
                    break;
                case "general_columns":
                    // Opens the column chooser for the General section; the list names the
                    // parameter columns passed to DisplayColumnChooser alongside the option key
                    // and table.
                    DataSectionForm.DisplayColumnChooser(_edgeFormat, ActivitiyFormOptions, ACTIVITIES_GENERAL_KEY, TABLE_LOC_PARAM, new List<string>() { 
                        "parameter_code", "parameter_value", "parameter_unit", COLUMN_STATUS_MESSAGE, "minutes" });
                    // The form is cleared first, then the section is rebuilt from the saved
                    // setting string and the current selection reloaded.
                    this.UpdateForLocation(null);
                    string title = ActivitiyFormOptions.GetUserOption(ACTIVITIES_GENERAL_KEY);
                    EDGE.CustomForms.Controls.DataSectionControl.RefreshDataSectionControl(_generalDataSectionControl, title);
                    UpdateForLocations(SyreRa.EDGE.Forms.Main.GetInstance().GetLocationChooser().GetSelectedLocations());
                    break;

                // Adds a section chosen in the selector dialog, or updates its settings if it is
                // already in the list.
                case "new_section":
                    ActivitySectionSelector newactivitySectionSelector = new ActivitySectionSelector(_edgeFormat, ACTIVITY_FORM);
                    if (System.Windows.Forms.DialogResult.OK == newactivitySectionSelector.ShowDialog())
                    {
                        string val = ActivitiyFormOptions.GetUserOption(ACTIVITY_FORM);
                        // The option list is split on "|"; a name is appended only when absent, so
                        // "pH" plus "Temp" becomes "pH|Temp" and an empty list becomes "Temp".
                        if (!val.CreatSVList('|').Contains(newactivitySectionSelector.Activity))
                        {
                            if (val.Length > 0)
                            {
                                val += "|";
                            }
                            val += newactivitySectionSelector.Activity;
                            ActivitiyFormOptions.SetUserOption(ACTIVITY_FORM, val);
                            // Per-section settings are stored as
                            // "name|ComplexLayout|CodePlusRemarkTitle"; SetupForm and the
                            // activity_section_ case read back exactly three parts.
                            ActivitiyFormOptions.SetUserOption("activity_form_" + newactivitySectionSelector.Activity, string.Format("{0}|{1}|{2}", newactivitySectionSelector.Activity, newactivitySectionSelector.ComplexLayout, newactivitySectionSelector.CodePlusRemarkTitle));
                        }
                        else
                        {
                            ActivitiyFormOptions.SetUserOption(ACTIVITY_FORM, val);
                            ActivitiyFormOptions.SetUserOption("activity_form_" + newactivitySectionSelector.Activity, string.Format("{0}|{1}|{2}", newactivitySectionSelector.Activity, newactivitySectionSelector.ComplexLayout, newactivitySectionSelector.CodePlusRemarkTitle));
                        }
                        DataRow locationRow = this._locationRow;
                        // Controls are cleared before SetupForm disposes and recreates the
                        // sections, and the selection is reloaded afterwards so the new section
                        // shows current data.
                        this.UpdateForLocation(null);
                        SetupForm(_edgeFormat);
                        UpdateForLocations(SyreRa.EDGE.Forms.Main.GetInstance().GetLocationChooser().GetSelectedLocations());
                    }
                    break;
                case "add_files":
                    // Attachment settings for the table come from the format config; only the
                    // first entry is used.
                    DataRow sample = _edgeFormat.Config.GetFileAttachementInfo(TABLE_LOC_PARAM).FirstOrDefault();
                    // Files belong to the header row of the current page, so the dialog is only
                    // opened when a date page is shown.
                    if (_headerActivityRow != null)
                    {
                        PhotoManager.ManagePictures(ref _edgeFormat, ref _headerActivityRow, ref sample);
                        // After files change, the toolbar count is refreshed and each signature
                        // reloads its data.
                        FileAttachmentUpdate();
                        this.ReloadSignatures();
                    }
                    else
                     {
                         MessageBox.Show("Please create/select an activity record.", "Information", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                     }                         
                    break;
                // Keys not matched above are built at run time by AddSignature and
                // SetupActivityToolbar and carry a suffix.
                default:
                    string key = e.Tool.Key.ToLower();
                    // A signature_panel_N state button shows or hides signature N. N is taken from
                    // the text after the last underscore and is 1-based, so "signature_panel_2"
                    // toggles signatureList[1] and saves visibility at index 1.
                    if (key.StartsWith("signature_panel_"))
                    {
                        Infragistics.Win.UltraWinToolbars.StateButtonTool sbt = e.Tool as Infragistics.Win.UltraWinToolbars.StateButtonTool;
                        if (sbt != null)
                        {
                            string[] splitKeys = key.Split('_');
                            int value = -1;
                            if (splitKeys.Count() > 0)
                            {
                                int.TryParse(splitKeys[splitKeys.Count() - 1], out value);  //get index here
                            }
                            if (value > -1)
                            {
                                // The signature control sits in a panel inside a group box, so
                                // Parent.Parent is the group box whose visibility is toggled.
                                signatureList.ToArray()[value - 1].Parent.Parent.Visible = sbt.Checked;
                                this.SignatureOptions.setSignatureVisible(value - 1, sbt.Checked);
                            }
                        }
                    }
                    else if (key.StartsWith("signature_name"))
                    {
                        Infragistics.Win.UltraWinToolbars.TextBoxTool tt = e.Tool as Infragistics.Win.UltraWinToolbars.TextBoxTool;
                        if (tt != null)
                        {
                            string[] splitKeys = key.Split('_');
                            int value = -1;
                            if (splitKeys.Count() > 0)
                            {
                                int.TryParse(splitKeys[splitKeys.Count() - 1], out value);  //get index here
                            }
                            if (value > -1)
                            {
                                ucSignature sigToMod = signatureList.ToArray()[value - 1];
                                sigToMod.SignatureName = tt.Text;
                                sigToMod.Parent.Parent.Text = tt.Text;
                                this.SignatureOptions.setSignatureName(value - 1, tt.Text);
                            }
                        }
                    }
                    else if (key.StartsWith("activity_section_"))
                    {
                        string afkey = e.Tool.Key.Substring(17);
                        List<string> afsettings = ActivitiyFormOptions.GetUserOption("activity_form_" + afkey).CreatSVList('|');
                        // With three saved parts the dialog opens with the stored ComplexLayout
                        // and CodePlusRemarkTitle flags.
                        if (afsettings.Count == 3)
                        {
                            ActivitySectionSelector activitySectionSelector = new ActivitySectionSelector(_edgeFormat, afkey, afsettings[1].Equals(bool.TrueString, StringComparison.CurrentCultureIgnoreCase), afsettings[2].Equals(bool.TrueString, StringComparison.CurrentCultureIgnoreCase));
                            var result = activitySectionSelector.ShowDialog();
                            // Abort from the dialog removes the section name from the list and
                            // clears its per-section option, then rebuilds the form.
                            if (System.Windows.Forms.DialogResult.Abort == result)
                            {
                                List<string> val = ActivitiyFormOptions.GetUserOption(ACTIVITY_FORM).CreatSVList('|');
                                val.Remove(activitySectionSelector.Activity);
                                ActivitiyFormOptions.SetUserOption(ACTIVITY_FORM, val.ToSVString("|"));
                                ActivitiyFormOptions.SetUserOption("activity_form_" + activitySectionSelector.Activity, null);
                                DataRow locationRow = this._locationRow;
                                this.UpdateForLocation(null);
                                SetupForm(_edgeFormat);
                                UpdateForLocations(SyreRa.EDGE.Forms.Main.GetInstance().GetLocationChooser().GetSelectedLocations());
                            }
                            else if (System.Windows.Forms.DialogResult.OK == result)
                            {
                                string val = ActivitiyFormOptions.GetUserOption(ACTIVITY_FORM);
                                if (!val.Contains(activitySectionSelector.Activity))
                                {
                                    if (val.Length > 0)
                                    {
                                        val += "|";
                                    }
                                    val += activitySectionSelector.Activity;
                                    ActivitiyFormOptions.SetUserOption(ACTIVITY_FORM, val);
                                    ActivitiyFormOptions.SetUserOption("activity_form_" + activitySectionSelector.Activity, string.Format("{0}|{1}|{2}", activitySectionSelector.Activity, activitySectionSelector.ComplexLayout, activitySectionSelector.CodePlusRemarkTitle));
                                }
                                else
                                {
                                    ActivitiyFormOptions.SetUserOption(ACTIVITY_FORM, val);
                                    ActivitiyFormOptions.SetUserOption("activity_form_" + activitySectionSelector.Activity, string.Format("{0}|{1}|{2}", activitySectionSelector.Activity, activitySectionSelector.ComplexLayout, activitySectionSelector.CodePlusRemarkTitle));
                                }
                                DataRow locationRow = this._locationRow;
                                this.UpdateForLocation(null);
                                SetupForm(_edgeFormat);
                                UpdateForLocations(SyreRa.EDGE.Forms.Main.GetInstance().GetLocationChooser().GetSelectedLocations());
                            }
                        }
                        else
                        {
                            List<string> val = ActivitiyFormOptions.GetUserOption(ACTIVITY_FORM).CreatSVList('|');
                            val.Remove(afkey);
                            ActivitiyFormOptions.SetUserOption(ACTIVITY_FORM, val.ToSVString("|"));
                            ActivitiyFormOptions.SetUserOption("activity_form_" + afkey, null);
                            DataRow locationRow = this._locationRow;
                            this.UpdateForLocation(null);
                            SetupForm(_edgeFormat);
                            UpdateForLocations(SyreRa.EDGE.Forms.Main.GetInstance().GetLocationChooser().GetSelectedLocations());
                        }
                        break;
                    }
                    break;
            }
        }
        /// <summary>
        /// Makes each signature panel reload, used after attachments change under the header row.
        /// </summary>
        private void ReloadSignatures()
        {

            foreach (var sigControl in this.signatureList)
            {
                sigControl.LoadSignature();
            }
        }
        #endregion

        /// <summary>
        /// Cancelling this event stops the toolbar list menu from opening.
        /// </summary>
        private void ultraToolbarsManager1_BeforeToolbarListDropdown(object sender, Infragistics.Win.UltraWinToolbars.BeforeToolbarListDropdownEventArgs e)
        {
            e.Cancel = true;
        }

        /// <summary>
        /// Runs only when the location has at least one date and the user confirms; each section
        /// deletes its own record, then the location reloads on its first page.
        /// </summary>
        private void Delete()
        {
            if (_activitiesDates.Count > 0 && DialogResult.Yes == MessageBox.Show(this, "Delete activity records?", "Are you sure?", MessageBoxButtons.YesNo))
            {
                foreach (ActivityControl ac in this.flowLayoutPanel2.Controls.OfType<ActivityControl>())
                {
                    ac.DeleteRecord();
                }
                UpdateForLocation(_locationRow);
            }
        }

        /// <summary>
        /// Rebuilds the section popup: it is cleared, "new_section" is added, then each section
        /// button is inserted at index i so the sections precede it in list order. For sections [A,
        /// B] the menu goes [A, new_section] and then [A, B, new_section].
        /// </summary>
        private void SetupActivityToolbar(List<string> sections, Infragistics.Win.UltraWinToolbars.PopupMenuTool popupMenuTool, Infragistics.Win.UltraWinToolbars.UltraToolbarsManager toolbarManager)
        {
            if (popupMenuTool != null)
            {
                popupMenuTool.Tools.Clear();
                popupMenuTool.Tools.AddTool("new_section");
                for (int i = 0; i < sections.Count; i++)
                {
                    Infragistics.Win.UltraWinToolbars.ButtonTool newButton = null;
                    // Tool keys must be unique in the manager, so an existing button for the
                    // section is reused instead of added again.
                    if (toolbarManager.Tools.Exists("activity_section_" + sections[i]))
                    {
                        newButton = toolbarManager.Tools["activity_section_" + sections[i]] as Infragistics.Win.UltraWinToolbars.ButtonTool;
                    }
                    else
                    {
                        newButton = new Infragistics.Win.UltraWinToolbars.ButtonTool("activity_section_" + sections[i]);
                        toolbarManager.Tools.Add(newButton);
                    }
                    newButton.SharedProps.Caption = sections[i];
                    newButton.SharedPropsInternal.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.TextOnlyAlways;
                    popupMenuTool.Tools.InsertTool(i, newButton.Key);
                }
            }
        }

        /// <summary>
        /// Only a single selected location is shown; zero or several selections clear the form.
        /// displayFirst is false here, so the last date page is shown.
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

        /// <summary>
        /// Shows one location: resets the attachment count, aligns the section controls with the
        /// location, rebuilds the date list and binds the first or last date.
        /// </summary>
        private void UpdateForLocation(DataRow locationRow, bool displayFirst = true)
        {
            _locationRow = locationRow;
            FileAttachmentUpdate();
            string activityKeys = ActivitiyFormOptions.GetUserOption(ACTIVITY_FORM);
            List<string> activityList = new List<string>();
            if (!string.IsNullOrEmpty(activityKeys))
            {
                activityList = activityKeys.CreatSVList('|');
            }

            // A location with a non-empty alert_purge_criteria also gets the sections listed for
            // that category; otherwise any section not in the user list is removed.
            if (null != locationRow && !locationRow.IsNull("alert_purge_criteria") && !string.IsNullOrEmpty(locationRow["alert_purge_criteria"].ToString()))
            {
                ActivityForm.UpdateActivitiesByCategory(_edgeFormat, flowLayoutPanel2, locationRow["alert_purge_criteria"].ToString(), activityList);
            }
            else
            {
                ActivityForm.RemoveCategoryActivities(flowLayoutPanel2, activityList);
            }

            _activitiesDates.Clear();
            if (_userHeaderPaging)
            {
                DataRow[] rows = GetActivityRows(locationRow);
                _activitiesDates.Clear();
                foreach (DataRow dataRow in rows)
                {
                    // The first row found for each date is kept; later rows with the same date are
                    // skipped.
                    if (!this._activitiesDates.ContainsKey(dataRow[COLUMN_MEASURED_DATE].ToString()))
                    {
                        // Rows owned by another form are left out; an owner that is DBNull does
                        // not equal the empty string, so such rows are left out too.
                        if (dataRow["record_owner"].Equals(this.Name) || dataRow["record_owner"].Equals(string.Empty))
                        {
                            this._activitiesDates.Add(dataRow[COLUMN_MEASURED_DATE].ToString(), dataRow);
                        }
                    }
                }
                // The navigator page count equals the date count. With three dates and
                // displayFirst false it is reset to page 3, matching Keys.Last below.
                _pageNavigationControl.PageTotal = _activitiesDates.Count;
                _pageNavigationControl.Reset(displayFirst ? 1 : _activitiesDates.Count);
            }
            this._dateQuery = null;
            DataRow dataForm = null;
            if (_activitiesDates.Count > 0)
            {
                _dateQuery = displayFirst ? _activitiesDates.Keys.First() : _activitiesDates.Keys.Last();
                dataForm = _activitiesDates[_dateQuery];
            }
            // The navigator only shows when there are at least two dates to page between.
            _pageNavigationControl.Visible = _activitiesDates.Count > 1;
            UpdateForm(locationRow, dataForm, _dateQuery);
        }

        /// <summary>
        /// Binds one date: every section gets the location and date, the message panel and header
        /// follow, then the signatures are enabled or disabled.
        /// </summary>
        private void UpdateForm(DataRow locationRow, DataRow activityRow, string dateQuery)
        {
            _headerActivityRow = activityRow;
            foreach (ActivityControl ac in this.flowLayoutPanel2.Controls.OfType<ActivityControl>())
            {
                ac.UpdateForLocation(locationRow, dateQuery);
            }
            UpdateMessagePanel(locationRow, dateQuery);
            UpdateHeader(locationRow, activityRow);

            // Signatures are enabled only when both a location and an activity row are present.
            if (locationRow != null & activityRow != null)
            {
                foreach (ucSignature s in signatureList)
                {

                    int key = signatureList.IndexOf(s);

                    // Each signature name is its saved option name, an underscore, and the date
                    // key with slashes, spaces and colons removed, so one signature is stored per
                    // date.
                    s.SignatureName = string.Format("{1}_{0}", dateQuery.Replace("/", string.Empty).Replace(" ", string.Empty).Replace(":", string.Empty), SignatureOptions.getSignatureName(key));
                    s.DataRow = this._headerActivityRow;
                    s.Enabled = true;
                }
            }
            else
            {
                // With no location or no row the signatures are refreshed and disabled, bound to
                // whatever the header row is now.
                foreach (ucSignature s in signatureList)
                {
                    int key = signatureList.IndexOf(s);
                    s.DataRow = this._headerActivityRow;
                    s.RefreshSig();
                    s.Disable();
                }
            }
        }

        /// <summary>
        /// Set while the header loads a record and while the ColumnChanged handler runs, so column
        /// events raised by the form's own writes are ignored.
        /// </summary>
        private bool UpdatingActivity = false;
        private void UpdateHeader(DataRow locationRow, DataRow activityRow)
        {
            UpdatingActivity = true;
            _generalDataSectionControl.UpdateForRecord(activityRow);
            // The header section is disabled when the page has no row, so there is nothing to
            // edit.
            _generalDataSectionControl.Enabled = (activityRow != null);
            UpdatingActivity = false;
        }

        /// <summary>
        /// Collects the distinct non-empty status messages of the location's activity rows,
        /// restricted to one date when dateSearch is given and across all dates when it is null.
        /// </summary>
        private void UpdateMessagePanel(DataRow locationRow, string dateSearch = null)
        {
            List<string> statusUnique = new List<string>();
            foreach (DataRow dataRow in GetActivityRows(locationRow))
            {
                if (!dataRow.IsNull(COLUMN_MEASURED_DATE))
                {
                    if (dateSearch == null || dataRow[COLUMN_MEASURED_DATE].Equals(dateSearch))
                    {
                        if (!string.IsNullOrEmpty(dataRow[COLUMN_STATUS_MESSAGE].ToString()) &&
                        !statusUnique.Contains(dataRow[COLUMN_STATUS_MESSAGE].ToString()))
                        {
                            statusUnique.Add(dataRow[COLUMN_STATUS_MESSAGE].ToString());
                        }
                    }
                }
            }
            // The message box is hidden when no message is found; each message is followed by a
            // blank line.
            _messageUltraExpandableGroupBox.Visible = (statusUnique.Count > 0);
            _messageRichTextBox.Clear();
            foreach (string message in statusUnique)
            {
                _messageRichTextBox.AppendText(message + "\n\n");
            }
        }

        /// <summary>
        /// Page numbers are 1-based, so page n binds the n-th date key.
        /// </summary>
        private void PageNavigationControl_PageChange(object sender, NavigationControl.PageChangeEventArgs e)
        {
            _dateQuery = _activitiesDates.Keys.ElementAt(e.PageNumber - 1);
            UpdateForm(_locationRow, _activitiesDates[_dateQuery], _dateQuery);
        }

        private void ActivityForm_RowChanged(object sender, DataRowChangeEventArgs e)
        {
            if (_locationRow != null)
            {
                UpdateMessagePanel(_locationRow, _dateQuery);
            }
        }

        /// <summary>
        /// Builds the form for a format: options, signature panels, activity sections, the section
        /// menu and the General header, then clears the display.
        /// </summary>
        private void SetupForm(Format format)
        {
            this._edgePrintDocument.IgnoreControlList.Add(this.flowLayoutPanel2);
            // Options are rebuilt with the format name so each format keeps its own sections,
            // columns and signature count.
            ActivitiyFormOptions = new FormOptions(this.GetType(), format.FormatName);
            SignatureOptions = new SignatureOptions(ActivitiyFormOptions, SIGNATURE_1_KEY, SIGNATURE_2_KEY);
            // Existing signature group boxes are removed and disposed in reverse order, then
            // recreated from the saved count below.
            List<Infragistics.Win.Misc.UltraExpandableGroupBox> sigs = sigFlowLayoutPanel.Controls.OfType<Infragistics.Win.Misc.UltraExpandableGroupBox>().ToList();
            for (int i = sigs.Count - 1; i >= 0; i--)
            {
                sigFlowLayoutPanel.Controls.Remove(sigs[i]);
                sigs[i].Dispose();
            }
            signatureList.Clear();

            string sigNumber = ActivitiyFormOptions.GetUserOption(SIGNATURE_NUMBER_KEY);
            int sigAdd = 0;
            // A missing or non-numeric count leaves sigAdd at 0, so no signature panels are built.
            int.TryParse(sigNumber, out sigAdd);
            for (int i = 0; i < sigAdd; i++)
            {
                AddSignature();
            }

            //Hide Edit menu
            this.ultraToolbarsManager1.ToolbarSettings.AllowCustomize = Infragistics.Win.DefaultableBoolean.False;
            Helpers.Forms.SetupLogoPictureBox(format, _logoPictureBox);

            // set up signatures
            for (int i = 0; i < signatureList.Count; i++)
            {
                int signatureNumber = i + 1;
                ucSignature signaktureControl = signatureList.ToArray()[i];
                string signaturePanelKey = "signature_panel_" + signatureNumber;
                string signatureNameKey = "signature_name_" + signatureNumber;
                (this.ultraToolbarsManager1.Tools[signaturePanelKey] as Infragistics.Win.UltraWinToolbars.StateButtonTool).Checked = signaktureControl.Parent.Parent.Visible = SignatureOptions.getSignatureVisible(i);
                signaktureControl.RefreshSig();
                (this.ultraToolbarsManager1.Tools[signatureNameKey] as Infragistics.Win.UltraWinToolbars.TextBoxTool).Text = signaktureControl.Parent.Parent.Text = SignatureOptions.getSignatureName(i);
                signaktureControl.SignatureName = SignatureOptions.GetKey(i);
                signaktureControl.EDGEFormat = format;
            }

            //Clear ACTIVITY sections.
            List<ActivityControl> removeControls = this.flowLayoutPanel2.Controls.OfType<ActivityControl>().ToList();
            for (int i = removeControls.Count - 1; i >= 0; i--)
            {
                this.flowLayoutPanel2.Controls.Remove(removeControls[i]);
                removeControls[i].Dispose();
            }

            //Setup activity sections
            string activities = ActivitiyFormOptions.GetUserOption(ACTIVITY_FORM);
            List<string> activityList = new List<string>();
            if (!string.IsNullOrEmpty(activities))
            {
                activityList = activities.CreatSVList('|');
                foreach (string act in activityList)
                {
                    ActivityControl ac = new ActivityControl();
                    // Width 679 matches the other sections on the form; the control is added to
                    // the panel before SetupControl runs.
                    ac.Width = 679;
                    this.flowLayoutPanel2.Controls.Add(ac);
                    ac.MinLabelWidth = 600;
                    string actoptions = ActivitiyFormOptions.GetUserOption("activity_form_" + act);
                    if (!string.IsNullOrEmpty(actoptions))
                    {
                        List<string> settings = actoptions.CreatSVList('|');
                        if (settings.Count == 3)
                        {
                            // Settings index 1 turns on the date-time, measured-by, unit and
                            // remark fields; index 2 adds the code to the section title.
                            if (string.Equals(settings[1], bool.TrueString, StringComparison.CurrentCultureIgnoreCase))
                            {
                                ac.ShowDateTime = ac.ShowMeasuredBy = ac.ShowUnit = ac.ShowRemark = true;
                            }
                            if (string.Equals(settings[2], bool.TrueString, StringComparison.CurrentCultureIgnoreCase))
                            {
                                ac.IncludeCodeInTitle = true;
                            }
                        }
                    }
                    ac.EdgeFormat = format;
                    ac.Activity = act;
                    ac.FormName = this.Name;
                    ac.SetupControl();
                }
            }

            // The "drill_settings" popup is the "Activity Sections" menu; it gets one button per
            // saved section.
            Infragistics.Win.UltraWinToolbars.PopupMenuTool pmt = this.ultraToolbarsManager1.Tools["drill_settings"] as Infragistics.Win.UltraWinToolbars.PopupMenuTool;
            SetupActivityToolbar(activityList, pmt, this.ultraToolbarsManager1);

            string generalcolumns = ActivitiyFormOptions.GetUserOption(ACTIVITIES_GENERAL_KEY);
            // With no saved setting a default is built from the table name, the title "General"
            // and a "¬"-separated list of column names and captions, then saved so later loads
            // reuse it.
            if (string.IsNullOrEmpty(generalcolumns))
            {
                generalcolumns = TABLE_LOC_PARAM + "|" + "General" + "|" + COLUMN_SYS_LOC_CODE + "¬" + "Location" + "¬"
                    + "¬" + "measured_by" + "¬" + "Measured by" + "¬" + "¬"
                    + "measurement_date" + "(" + "Date" + ")" + "¬" + "Date" + "¬"
                    + "¬" + "measurement_date" + "(" + "Time" + ")" + "¬" + "Time" + "¬"
                    + "¬" + "record_owner" + "¬" + "Record Owner" + "¬";
                ActivitiyFormOptions.SetUserOption(ACTIVITIES_GENERAL_KEY, generalcolumns);
            }
            EDGE.CustomForms.Controls.DataSectionControl.SetupDataSectionControl(_generalDataSectionControl, format, TABLE_LOC_PARAM, generalcolumns);

            // Subscribes to column changes of the table; the display is then cleared until a
            // location is chosen.
            format.Edd.Tables[TABLE_LOC_PARAM].ColumnChanged += ActivityForm_ColumnChanged;
            UpdateForLocation(null);
        }

        /// <summary>
        /// Doubles single quotes so a value can sit inside a quoted DataTable filter literal: a'b
        /// becomes a''b.
        /// </summary>
        private static string EscapeFilterValue(string value)
        {
            return value == null ? null : value.Replace("'", "''");
        }

        /// <summary>
        /// Builds a filter such as sys_loc_code = 'L1' and (activity_type = 'A' or activity_type =
        /// 'B') from the current sections and returns matching rows sorted by measurement_date.
        /// </summary>
        private DataRow[] GetActivityRows(DataRow locationRow)
        {
            StringBuilder activityFilter = new StringBuilder();
            foreach (ActivityControl ac in this.flowLayoutPanel2.Controls.OfType<ActivityControl>())
            {
                if (activityFilter.Length == 0)
                {
                    activityFilter.Append(" and (");
                }
                else
                {
                    activityFilter.Append(" or ");
                }
                activityFilter.Append(string.Format("{0} = '{1}'", COLUMN_ACTIVITY_TYPE, EscapeFilterValue(ac.Activity)));
            }
            if (activityFilter.Length > 0)
            {
                activityFilter.Append(")");
            }

            // No rows are returned when the location is missing, its code is blank, or there are
            // no sections to filter on.
            if (locationRow != null &&
                !locationRow.IsNull(COLUMN_SYS_LOC_CODE) &&
                !string.IsNullOrEmpty(locationRow[COLUMN_SYS_LOC_CODE].ToString()) &&
                activityFilter.Length > 0)
            {
                string query = string.Format("{0} = '{1}'{2}", COLUMN_SYS_LOC_CODE, EscapeFilterValue(locationRow[COLUMN_SYS_LOC_CODE].ToString()), activityFilter.ToString());
                return _edgeFormat.Edd.Tables[TABLE_LOC_PARAM].Select(query, COLUMN_MEASURED_DATE);
            }
            return new DataRow[0];
        }

        /// <summary>
        /// Creates activity records for the selected location, asking for a task first when the
        /// options require one, and then shows the newest date page.
        /// </summary>
        private void CreateNewActivity(DataRow locationRow)
        {
            if (locationRow == null)
            {
                MessageBox.Show("Please select or create a location");
            }
            else if (_locationRow.IsNull(COLUMN_SYS_LOC_CODE) ||
                    string.IsNullOrEmpty(_locationRow[COLUMN_SYS_LOC_CODE].ToString()))
            {
                MessageBox.Show("Location row must have a valid sys_loc_code");
            }
            else
            {
                string taskCode = null;
                bool taskCodeRequired = OptionsEdge.GetInstance().EddTaskCodeRequired;
                Task task;
                // If no task is chosen and one is required, the user must pick or create one;
                // cancelling that dialog ends the method without creating anything.
                if (null == (task = Main.GetInstance().GetTaskChooser().GetTask()) &&
                    taskCodeRequired)
                {
                    List<Task> tasks = Main.GetInstance().GetTaskChooser().GetTasks();
                    if (null == (task = SyreRa.EDGE.Helpers.TaskHelper.SelectOrCreate(
                        ref this._edgeFormat, true, "Please select or create a task first.", true, ref tasks)))
                    {
                        return;
                    }
                }
                if (task != null)
                {
                    // Concatenating with "" turns the task code into a string, empty when the code
                    // is null.
                    taskCode = task.TaskCode + "";
                }

                List<ActivityControl> existingActivities = new List<ActivityControl>();
                bool newActivityRecord = false;
                // Sections reporting ActivityActive mark that a record set already exists; the
                // others are collected as missing ones.
                foreach (ActivityControl ac in this.flowLayoutPanel2.Controls.OfType<ActivityControl>())
                {
                    if (ac.ActivityActive)
                    {
                        newActivityRecord = true;
                    }
                    else
                    {
                        existingActivities.Add(ac);
                    }
                }
                bool newNeeded = true;
                // When some sections are active and some are not, answering No adds records only
                // for the missing sections, at the measured date of the current header row.
                if (newActivityRecord &&
                   existingActivities.Count > 0 &&
                   DialogResult.No == MessageBox.Show("Would you like to create a complete new activity record? Clicking no will add the missing activites", "New Activity?", MessageBoxButtons.YesNo))
                {
                    {
                        newNeeded = false;
                        DateTime currentmeasureTime;
                        // The missing records are only added when the header row exists and its
                        // date parses.
                        if (this._headerActivityRow != null && System.DateTime.TryParse(this._headerActivityRow[COLUMN_MEASURED_DATE].ToString(), out currentmeasureTime))
                        {
                            foreach (var existing in existingActivities)
                            {
                                existing.NewActivity(taskCode, currentmeasureTime);
                            }
                        }
                    }
                }
                if (newNeeded)
                {
                    if (this.flowLayoutPanel2.Controls.OfType<ActivityControl>().Count() > 0)
                    {
                        bool newAdded = false;
                        foreach (ActivityControl ac in this.flowLayoutPanel2.Controls.OfType<ActivityControl>())
                        {
                            // NewActivity is called before the OR, so every section is asked even
                            // after one succeeds; the message appears only if none added a record.
                            newAdded = ac.NewActivity(taskCode) || newAdded;
                        }
                        if (!newAdded)
                        {
                            MessageBox.Show(this, "No activity sections present on form", "Unable to create activity");
                        }
                    }
                    else
                    {
                        MessageBox.Show(this, "No activity sections present on form", "Unable to create activity");
                    }
                }
                // Reload with displayFirst false so the last date, normally the new record, is
                // shown.
                UpdateForLocation(locationRow, false);
            }
        }

        /// <summary>
        /// Reacts to edits in the table while a location is shown and the form is not already
        /// updating.
        /// </summary>
        private void ActivityForm_ColumnChanged(object sender, DataColumnChangeEventArgs e)
        {
            if (!UpdatingActivity && _locationRow != null)
            {
                UpdatingActivity = true;
                // A status message change only refreshes the message panel for the current date.
                if (e.Column.ColumnName.Equals(COLUMN_STATUS_MESSAGE))
                {
                    UpdateMessagePanel(_locationRow, _dateQuery);
                }
                else if (e.Row == _headerActivityRow && !e.Column.ColumnName.Equals("parameter_code") && !e.Column.ColumnName.Equals("parameter_value"))
                {
                    foreach (ActivityControl ac in this.flowLayoutPanel2.Controls.OfType<ActivityControl>().ToList())
                    {
                        ac.UpdateValues(e.Column.ColumnName, e.ProposedValue);
                    }

                    // A changed measurement date invalidates the date keys, so the list is rebuilt
                    // the same way UpdateForLocation does it.
                    if (e.Column.ColumnName.Equals(COLUMN_MEASURED_DATE))
                    {
                        this._activitiesDates.Clear();
                    }
                    if (_userHeaderPaging && e.Column.ColumnName.Equals(COLUMN_MEASURED_DATE))
                    {
                        DataRow[] rows = GetActivityRows(_locationRow);
                        _activitiesDates.Clear();
                        foreach (DataRow dataRow in rows)
                        {
                            if (!this._activitiesDates.ContainsKey(dataRow[COLUMN_MEASURED_DATE].ToString()))
                            {
                                if (dataRow["record_owner"].Equals(this.Name) || dataRow["record_owner"].Equals(string.Empty))
                                {
                                    this._activitiesDates.Add(dataRow[COLUMN_MEASURED_DATE].ToString(), dataRow);
                                }
                            }
                        }
                        if (_activitiesDates.Count > 0)
                        {
                            // The current date becomes the last key, and every signature is
                            // renamed and rebound as in UpdateForm.
                            _dateQuery = _activitiesDates.Keys.Last();
                            foreach (ucSignature s in signatureList)
                            {
                                int key = signatureList.IndexOf(s);
                                s.SignatureName = string.Format("{1}_{0}", _dateQuery.Replace("/", string.Empty).Replace(" ", string.Empty).Replace(":", string.Empty), SignatureOptions.getSignatureName(key));
                                s.DataRow = _headerActivityRow;
                            }
                        }
                    }
                }
                UpdatingActivity = false;
            }
        }
        /// <summary>
        /// Removes and disposes section controls whose activity is not in the given list, going in
        /// reverse over a copy of the controls.
        /// </summary>
        public static void RemoveCategoryActivities(System.Windows.Forms.Panel activityPanel, List<string> currentVisableSectionsList)
        {
            List<ActivityControl> ACremoveControls = activityPanel.Controls.OfType<ActivityControl>().ToList();
            for (int i = ACremoveControls.Count - 1; i >= 0; i--)
            {
                if (!currentVisableSectionsList.Contains(ACremoveControls[i].Activity))
                {
                    activityPanel.Controls.Remove(ACremoveControls[i]);
                    ACremoveControls[i].Dispose();
                }
            }
        }
        /// <summary>
        /// Replaces category sections: after dropping unlisted ones, it adds a section for each
        /// rt_group row of type spm_activity owned by the category, skipping names already in the
        /// user list.
        /// </summary>
        public static void UpdateActivitiesByCategory(Format format, System.Windows.Forms.Panel activityPanel, string category, List<string> currentVisableSectionsList)
        {
            #region STAND Alone Activty_Method
            RemoveCategoryActivities(activityPanel, currentVisableSectionsList);
            // Nothing is added when the format, its reference data or the rt_group table is
            // missing.
            if (format != null && format.Rvf != null && format.Rvf.Tables.Contains("rt_group"))
            {
                foreach (DataRow dr in format.Rvf.Tables["rt_group"].Select(string.Format("group_type='spm_activity' and group_owner='{0}'", EscapeFilterValue(category))))
                {
                    if (!currentVisableSectionsList.Contains(dr["group_code"].ToString()))
                    {
                        ActivityControl ac = new ActivityControl();
                        ac.Width = 679;
                        activityPanel.Controls.Add(ac);
                        ac.MinLabelWidth = 600;
                        ac.EdgeFormat = format;
                        ac.Activity = dr["group_code"].ToString();
                        ac.SetupControl();
                    }
                }

            }
            #endregion
        }

        /// <summary>
        /// Sets the Files button caption to the attachment count of the header row, for example
        /// "Files (3)".
        /// </summary>
        private void FileAttachmentUpdate()
        {
            DataRow sample = _edgeFormat.Config.GetFileAttachementInfo(TABLE_LOC_PARAM).FirstOrDefault();
            // Without attachment settings or a header row the caption falls back to "Files (0)"; a
            // null row list leaves the caption unchanged.
            if (sample != null && _headerActivityRow != null)
            {
                DataRow[] rowList = PhotoManager.GetFileRows(this._edgeFormat, _headerActivityRow, sample);
                if (rowList != null)
                {
                    int count = rowList.Count();
                    Infragistics.Win.UltraWinToolbars.ToolBase btn = this.ultraToolbarsManager1.Tools["add_files"];
                    btn.SharedProps.Caption = "Files (" + count + ")";
                }
            }
            else
            {
                Infragistics.Win.UltraWinToolbars.ToolBase btn = this.ultraToolbarsManager1.Tools["add_files"];
                btn.SharedProps.Caption = "Files (0)";
            }
        }

        /// <summary>
        /// Appends one signature panel: a group box holding a panel holding the signature control,
        /// added to sigFlowLayoutPanel and to signatureList.
        /// </summary>
        private void AddSignature()
        {
            Infragistics.Win.Misc.UltraExpandableGroupBox newSig = new Infragistics.Win.Misc.UltraExpandableGroupBox();
            Infragistics.Win.Misc.UltraExpandableGroupBoxPanel newSigPanel = new Infragistics.Win.Misc.UltraExpandableGroupBoxPanel();
            ucSignature newSiguSignature = new ucSignature();
            // Signature numbers shown to the user are 1-based: the first panel added is "Signature
            // 1".
            int newIndex = this.signatureList.Count + 1;
            newSig.Controls.Add(newSigPanel);
            newSig.ExpandedSize = new System.Drawing.Size(679, 185);
            newSig.Location = new System.Drawing.Point(3, 235);
            newSig.Name = "ultraExpandableGroupBox2";
            newSig.Size = new System.Drawing.Size(679, 185);
            newSig.TabIndex = 105;
            newSig.Text = "Signature " + newIndex;
            newSig.Visible = true;
            newSigPanel.Controls.Add(newSiguSignature);
            newSigPanel.Dock = System.Windows.Forms.DockStyle.Fill;
            newSigPanel.Location = new System.Drawing.Point(3, 19);
            newSigPanel.Name = "ultraExpandableGroupBoxPanel2";
            newSigPanel.Size = new System.Drawing.Size(673, 163);
            newSigPanel.TabIndex = 0;
            newSigPanel.Visible = true;
            newSiguSignature.DataRow = this._locationRow;
            newSiguSignature.Dock = System.Windows.Forms.DockStyle.Fill;
            newSiguSignature.EDGEFormat = this._edgeFormat;
            newSiguSignature.Location = new System.Drawing.Point(0, 0);
            newSiguSignature.Name = "ucSignature1";
            newSiguSignature.ShowControlPanel = true;
            newSiguSignature.SignatureAuthor = "";
            newSiguSignature.SignatureDate = new System.DateTime(2015, 8, 14, 22, 25, 18, 333);
            newSiguSignature.SignatureName = "signature_key_" + this.signatureList.Count();
            newSiguSignature.Size = new System.Drawing.Size(673, 163);
            newSiguSignature.TabIndex = 0;
            newSiguSignature.TabName = null;
            newSiguSignature.Visible = true;
            this.sigFlowLayoutPanel.Controls.Add(newSig);
            this.signatureList.Add(newSiguSignature);
            this.SignatureOptions.AddNewSignature("signature_key_" + this.signatureList.Count());
            // The saved count is rewritten each time, so SetupForm can rebuild the same number of
            // panels later.
            this.ActivitiyFormOptions.SetUserOption(SIGNATURE_NUMBER_KEY, this.signatureList.Count().ToString());
            newSiguSignature.RefreshSig();

            // The state button and name box keys end with the new 1-based number, which the
            // dispatcher parses back into a list index.
            Infragistics.Win.UltraWinToolbars.StateButtonTool stb = new Infragistics.Win.UltraWinToolbars.StateButtonTool("signature_panel_" + this.signatureList.Count);
            stb.Checked = true;
            stb.SharedProps.Caption = "Signature " + this.signatureList.Count + ":";
            // Tools are added only if absent, since rebuilding in SetupForm repeats the same keys
            // and the manager allows each key once.
            if (!this.ultraToolbarsManager1.Tools.Exists(stb.Key))
            {
                this.ultraToolbarsManager1.Tools.Add(stb);
            }
            Infragistics.Win.UltraWinToolbars.TextBoxTool ttb = new Infragistics.Win.UltraWinToolbars.TextBoxTool("signature_name_" + this.signatureList.Count);
            ttb.SharedProps.Caption = "Name:";
            if (!this.ultraToolbarsManager1.Tools.Exists(ttb.Key))
            {
                this.ultraToolbarsManager1.Tools.Add(ttb);
            }

            // Both tools are placed in the "signature_panel" popup, captioned "Signatures", once
            // each.
            Infragistics.Win.UltraWinToolbars.PopupMenuTool newmanageSig = this.ultraToolbarsManager1.Tools["signature_panel"] as Infragistics.Win.UltraWinToolbars.PopupMenuTool;
            if (!newmanageSig.Tools.Exists("signature_panel_" + this.signatureList.Count))
            {
                newmanageSig.Tools.AddTool("signature_panel_" + this.signatureList.Count);
            }
            if (!newmanageSig.Tools.Exists("signature_name_" + this.signatureList.Count))
            {
                newmanageSig.Tools.AddTool("signature_name_" + this.signatureList.Count);
            }
        }

        /// <summary>
        /// Forwards to the control's Enabled, which the location handlers check before updating.
        /// </summary>
        bool ITabForm.Enabled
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
        /// The form name also selects the title caption and is matched against record_owner when
        /// grouping dates.
        /// </summary>
        string ITab.Name
        {
            get
            {
                return this.Name;
            }
        }
    }
}
