/*
 * Shows one calibration record at a time from a general table, together with its child rows in
 * three grid tables (pH/Sp Cond/ORP, turbidity and DO checks), which are linked by each child's
 * EDGE_parent_rowID matching the general row's EDGE_rowID. The host must call
 * Handler_AfterFormatOpened first: it stores the format and sets up every section from saved user
 * options. Handler_AfterEddOpen then displays the first non-comment general row.
 * _currentGeneralRow holds the record on screen and is shared by display, delete, paging and
 * toolbar actions. Toolbar tools add a record with seeded child rows, delete the current record
 * with its children, print, and open column and ordering dialogs whose results are saved through
 * FormOptions.
 */
#region Using Statements
using System;
using System.Collections.Generic;
using System.Data;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;
using SyreRa.EDGE.Helpers;
using EDGE.CustomForms.Controls;
using EDGE.CustomForms.Forms.Dialogs;
using EDGE.CustomForms.Helpers;
using EDGE.CustomForms.Model;
using EDGE.CustomForms.Models;
using SyreRa.EDP;
using SyreRa.EDGE.Forms;
using SyreRa.EDGE.Extra.Helpers;
using SyreRa.EDGE.Extra.Controls;
using EDGE.CustomForms.Forms;
using SyreRa.EDGE;
#endregion

namespace EDGE.CustomForms.Forms
{
    /// <summary>
    /// Custom form developed to support sample YSI Calibrations.
    /// </summary>
    public class OpChecksCalibrationForm : Form, ITabForm, ITab, ITabFormDataStatus, ITabExporterLite, IFormSnapshot
    {
        #region Constants
        /// <summary>
        /// Names of the EDD tables this form reads and writes; the general table has one row per
        /// calibration and the other three hold its child rows.
        /// </summary>
        private const string GENERAL_TABLE_NAME = "Op_Check_General";
        private const string PH_TABLE_NAME = "Op_Check_PH_ORP_COND";
        private const string DO3_TABLE_NAME = "Op_Check_DO";
        private const string TURB_TABLE_NAME = "Op_Check_Turb";
        private const string PROP_STRING = "";
        /// <summary>
        /// Keys under which each section's layout string is stored in the user options;
        /// DisplayColumnChooser also writes a companion key with "_PROPERTIES" appended.
        /// </summary>
        private const string GENERAL_SECTION_KEY = "GENERAL";
        private const string PH_SECTION_KEY = "PH_COND_ORP";

        private const string DO_SECTION_KEY = "DO Calib 1";
        private const string DO2_SECTION_KEY = "DO Calib 2";
        private const string DO3_SECTION_KEY = "DO Checks";
        private const string TURB_SECTION_KEY = "TURB";
        private const string EQUIP_SECTION_KEY = "EQUIP";
        /// <summary>
        /// Key for the saved order of the section controls inside flowLayoutPanel2.
        /// </summary>
        private const string CONTROLS_ORDER_KEY = "CONTROLS_ORDER";
        #endregion Constants

        #region Fields
        /// <summary>
        /// Calibration row currently on screen. DisplayData, CreateNewRows and Delete assign it,
        /// and Delete and the general section refresh read it; it is null until a row is created or
        /// displayed.
        /// </summary>
        private DataRow _currentGeneralRow;
        #endregion Fields
        /// <summary>
        /// Format supplied by Handler_AfterFormatOpened; most methods dereference it without a
        /// check, so they rely on that handler having run first.
        /// </summary>
        private Format dmFormat;
        private FormOptions _sampleFormOptions;
        /// <summary>
        /// True while this form is the selected tab; the value is passed to each grid control on
        /// every tab change.
        /// </summary>
        private bool _tabSelected;

        /// <summary>
        /// Created on first access from this form's runtime type, so no setup order is needed
        /// before options are read.
        /// </summary>
        private FormOptions SampleFormOptions
        {
            get
            {
                if (_sampleFormOptions == null)
                {
                    _sampleFormOptions = new FormOptions(this.GetType());
                }
                return _sampleFormOptions;
            }
            set { _sampleFormOptions = value; }
        }

        #region Constructor
        /// <summary>
        /// Constructor
        /// </summary>
        public OpChecksCalibrationForm()
        {
            InitializeComponent();
        }
        #endregion Constructor

        #region Delegate Handler Methods
        /// <summary>
        /// Delegate handler method for after an eDD is closed.
        /// </summary>
        /// <param name="sender">Sender object.</param>
        /// <param name="e">EventArgsEdd.</param>
        public void Handler_AfterEddClosed(object sender, EventArgsEdd e)
        {
        }

        /// <summary>
        /// Delegate handler method for after an eDD is opened from the database.
        /// </summary>
        /// <param name="sender">Sender object.</param>
        /// <param name="e">EventArgsEdd.</param>
        public void Handler_AfterEddOpen(object sender, EventArgsEdd e)
        {
            Enabled = true;
            // Each grid gets the open event before the general record is displayed, so it is ready
            // when DisplayData hands it child rows.
            phSectionTableControl.AfterEddOpen(e);
            turbSectionTableControl.AfterEddOpen(e);

            doSectionTableControl3.AfterEddOpen(e);

            // GetRows skips comment rows, so the record shown is the first real data row rather
            // than simply the first row of the table.
            EddTable dtGeneral = dmFormat.Edd.Tables[GENERAL_TABLE_NAME] as EddTable;

            // With no data row in the general table the form is cleared. Otherwise the first data
            // row is displayed.
            if (GetRows(dtGeneral).Count > 0)
            {
                DisplayData(GetRows(dtGeneral)[0]);
            }
            else
			{
				DisplayData(null);
			}
        }

        /// <summary>
        /// Delegate handler method for after a Format is opened.
        /// </summary>
        /// <param name="sender">Sender object.</param>
        /// <param name="e">EventArgsFormat.</param>
        public void Handler_AfterFormatOpened(object sender, EventArgsFormat e)
        {
            // Stored before SetupForm because every setup step reads the format through dmFormat.
            dmFormat = e.Format;
            SetupForm();
            // The title is replaced only when the format has a configuration; otherwise the
            // designer caption stays.
            if(e.Format.Config != null)
            {
                label1.Text = e.Format.Config.GetFormTitleCaption(this.Name);
            }
        }

        /// <summary>
        /// Delegate handler method for after a Filter is changed
        /// </summary>
        /// <param name="sender">Sender object.</param>
        /// <param name="e">EventArgsLocationFilter</param>
        public void Handler_AfterLocationFilterChanged(object sender, EventArgsLocationFilter e)
        {
        }

        ///<summary>
        ///Delegate Handler Method to call after a location is selected.
        ///</summary>
        public void Handler_AfterLocationSelected(object sender, IApplicationComponentLocationChooser locationChooser)
        {
        }

        /// <summary>
        /// Delegate Handler Method to call after a tab is selected
        /// </summary>
        /// <param name="sender">Sender For event</param>
        public void Handler_AfterTabSelected(object sender, ITabForm selectedTab)
        {
            // The flag turns true when this form is chosen and false when another tab is chosen
            // after it; the grids then get the same flag so each can react to the change.
            if ((selectedTab).Equals(this))
            {
                _tabSelected = true;
                if (dmFormat != null && dmFormat.Config != null)
                {
                    label1.Text = dmFormat.Config.GetFormTitleCaption(this.Name);
                }
            }
            else if (_tabSelected)
            {
                _tabSelected = false;
            }

            phSectionTableControl.Handler_AfterTabSelected(sender, selectedTab, _tabSelected);
            turbSectionTableControl.Handler_AfterTabSelected(sender, selectedTab, _tabSelected);
            doSectionTableControl3.Handler_AfterTabSelected(sender, selectedTab, _tabSelected);

        }

        ///<summary>
        ///Delegate Handler Method to call after the task filter is changed.
        ///</summary>
        public void Handler_AfterTaskFilterChanged(object sender, EventArgsTaskFilter e)
        {
        }

        /// <summary>
        /// Delegate handler method for before an eDD is opened from the database.
        /// </summary>
        /// <param name="sender">Sender object.</param>
        /// <param name="e">EventArgsEdd.</param>
        public void Handler_BeforeEddOpen(object sender, EventArgsEdd e)
        {
            // Grids are told before the EDD opens; Handler_AfterEddOpen makes the matching
            // after-call to the same three controls.
            phSectionTableControl.BeforeEddOpen(e);
            turbSectionTableControl.BeforeEddOpen(e);

            doSectionTableControl3.BeforeEddOpen(e);

        }

        /// <summary>
        /// Delegate handler method for before an eDD is saved-to the database.
        /// </summary>
        /// <param name="sender">Sender object.</param>
        /// <param name="e">EventArgsEdd.</param>
        public void Handler_BeforeEddSave(object sender, EventArgsEdd e)
        {
        }
        #endregion

        #region Private Event Handlers
        private void ultraToolbarsManager1_BeforeToolbarListDropdown(object sender, Infragistics.Win.UltraWinToolbars.BeforeToolbarListDropdownEventArgs e)
        {
            // Cancelling the event stops the toolbar list dropdown from showing.
            e.Cancel = true;
        }

        public void Print()
        {
            // The print document renders flowLayoutPanel1, which contains the navigator, so the
            // navigator is hidden during the preview and then given back its previous visibility.
            bool currentPageVisible = navigationControl1.Visible;
            navigationControl1.Visible = false;
            ultraPrintPreviewDialog1.ShowDialog();
            navigationControl1.Visible = currentPageVisible;
        }

        /// <summary>
        /// Exposes this form to the host through the interface.
        /// </summary>
        public Form Form
        {
            get { return this; }
        }

        /// <summary>
        /// This form offers no tooltip, so callers get null.
        /// </summary>
        public ToolTip GetToolTip()
        {
            return null;
        }
        #endregion

        #region Printing

        /// <summary>
        /// Walks the control tree depth first and sets Expanded on every DataSectionControl it
        /// meets, so collapsed sections are opened before an image is rendered.
        /// </summary>
        private void ExpandControls(Control BaseControl, bool expand = true)
        {
            if (BaseControl is DataSectionControl)
            {
                (BaseControl as DataSectionControl).Expanded = expand;
            }

            foreach (Control ctrl in BaseControl.Controls)
            {
                ExpandControls(ctrl, expand);
            }
        }

        /// <summary>
        /// For each non-comment general row, the row is displayed and the print document renders
        /// the panel into a stream. Displaying a row changes _currentGeneralRow and the page
        /// counter, so the last printed row stays on screen afterwards.
        /// </summary>
        public List<TagMemoryStream> GetStreamsToPrint(DataRow locationRow)
        {
            var toReturn = new List<TagMemoryStream>();
            var dataRows = this.GetTabDataRows(null, null);
            int counter = 0;
            foreach (var dataRow in dataRows)
            {
                
                if(!dmFormat.Edd.IsCommentRow(dataRow))
                {
                    ExpandControls(flowLayoutPanel1, true);
                    DisplayData(dataRow);
                    // The tag joins multiparameter_id, the Calibration_Date text and a running
                    // counter with underscores; for example, the third printed row ends in "_2",
                    // so two rows with the same id and date still get different tags.
                    string tag = string.Format("{0}_{1}_{2}", dataRow["multiparameter_id"], dataRow["Calibration_Date"].ToString(), counter.ToString());
                    var imgStream = EDGEPrintDocument.GenerateStream(edgePrintDocument1, OptionsEdge.GetInstance().EdpDefaultImageType, tag);
                    // A null stream is left out of the result, but the counter still advances.
                    if (imgStream != null)
                    {
                        toReturn.Add(imgStream);
                    }
                    counter++;
                }
            }
            return toReturn;
        }
        #endregion
        /// <summary>
        /// No error counting is done for this form; countErrors is left as passed in.
        /// </summary>
        public void EvaluateErrorCounter(List<DataRow> tabRows, ref int countErrors)
        {
            return;
        }

        /// <summary>
        /// Row counting is not done for this form; every counter is left as passed in.
        /// </summary>
        public void EvaluateRowCounters(List<DataRow> tabRows, ref int countSpm, ref int countSpmEdd, ref int countEddAdHoc)
        {
            return;
        }

        /// <summary>
        /// Returns every row of the general table, comment rows included, without reading tasks or
        /// locationRow; GetStreamsToPrint filters out the comment rows itself.
        /// </summary>
        public List<DataRow> GetTabDataRows(List<Task> tasks, DataRow locationRow)
        {
            var toReturn = new List<DataRow>();
            EddTable calibrations = dmFormat.Edd.Tables[GENERAL_TABLE_NAME] as SyreRa.EDP.EddTable;
            foreach (DataRow row in calibrations.Rows)
            {
                toReturn.Add(row);
            }
            return toReturn;
        }

        /// <summary>
        /// Export to the lightweight format is not handled by this form; the call returns at once.
        /// </summary>
        public void EnableExportToLite(LiteManager liteManager, bool enableFlag)
        {
            return;
        }

        public void Handler_Form_LiteToolbar_AddItemsToExport(object sender)
        {
        }

        #region Toolbar Methods
        private void ultraToolbarsManager1_ToolClick(object sender, Infragistics.Win.UltraWinToolbars.ToolClickEventArgs e)
        {
            // Tool keys match the ButtonTool keys created in InitializeComponent.
            switch (e.Tool.Key)
            {
                case ("addButton"):     // New Button
                    CreateNewRows();
                    break;
                case ("saveButton"):    // Save Button
                    // Saving is handed to the main application window rather than done on this
                    // form's tables.
                    SyreRa.EDGE.Forms.Main.GetInstance().SaveExistingEdd();
                    break;
                case ("deleteButton"):  // Delete Button
                    if (DialogResult.Yes == MessageBox.Show(this, "Deleting record.", "Are you sure?", MessageBoxButtons.YesNo, MessageBoxIcon.Warning))
                    {
                        Delete();
                    }
                    break;
                case ("printButton"):
                    Print();
                    break;
                case ("maxButton"):     // Maximize/Restore Button
                    Main.GetInstance().MaximizeRestore();
                    break;
                // Each setup case lets the user edit a section's columns and then reapplies the
                // saved layout to the matching control. The hidden column is the key that links
                // rows: EDGE_rowID for the general section and EDGE_parent_rowID for the grids.
                case ("generalSection"):
                    DisplayColumnChooser(GENERAL_SECTION_KEY, GENERAL_TABLE_NAME, new List<string> { "EDGE_rowID" });
                    RefreshDataSections(GENERAL_SECTION_KEY, generalSectionControl);
                    // Rebinding the current row redraws the general section with its new column
                    // set.
                    this.generalSectionControl.UpdateForRecord(this._currentGeneralRow);
                    break;
                case ("PHSection"):
                    DisplayColumnChooser(PH_SECTION_KEY, PH_TABLE_NAME, new List<string> { "EDGE_parent_rowID" });
                    RefreshDataTableSections(PH_SECTION_KEY, phSectionTableControl);
                    // Heights are recomputed because the column change can alter how much room the
                    // grid needs.
                    this.phSectionTableControl.RefreshHeight();
                    break;
                case ("DO3Section"):
                    DisplayColumnChooser(DO3_SECTION_KEY, DO3_TABLE_NAME, new List<string> { "EDGE_parent_rowID" });
                    RefreshDataTableSections(DO3_SECTION_KEY, doSectionTableControl3);
                    this.doSectionTableControl3.RefreshHeight();
                    break;
                case ("turbSection"):
                    DisplayColumnChooser(TURB_SECTION_KEY, TURB_TABLE_NAME, new List<string> { "EDGE_parent_rowID" });
                    RefreshDataTableSections(TURB_SECTION_KEY, turbSectionTableControl);
                    this.turbSectionTableControl.RefreshHeight();
                    break;
                // The order dialog rearranges flowLayoutPanel2 and returns an order string, which
                // is stored so that SetupForm can reapply it the next time a format opens.
                case ("sections_order"):
                    string newOrder = string.Empty;
                    ControlOrderDialog.Show(this, this.flowLayoutPanel2, out newOrder);
                    SampleFormOptions.SetUserOption(CONTROLS_ORDER_KEY, newOrder);
                    break;
                default:
                    break;
            }
        }
        #endregion

        #region Helper Methods
        private void SetupForm()
        {
            // Grids are set up before the general section, and the saved order is applied last,
            // after every section control is configured.
            this.SetupGrids();

            this.generalSectionControl.isSysLocCodeRequired = false;
            this.SetupSections(dmFormat);

            // load saved formatting
            var controlOrders = this.SampleFormOptions.GetUserOption(CONTROLS_ORDER_KEY);
            // SetupFormOrder applies the stored order and returns an order string that is saved
            // back, so the stored value matches the order that was applied.
            controlOrders = ControlOrderDialog.SetupFormOrder(this.flowLayoutPanel2, controlOrders);
            this.SampleFormOptions.SetUserOption(CONTROLS_ORDER_KEY, controlOrders);
        }

        private void SetupGrids()
        {
            // Each grid is configured from its own saved layout key and its EDD table name.
            SetupGridSection(
                dmFormat,
                PH_SECTION_KEY,
                PH_TABLE_NAME,
                phSectionTableControl);

            SetupGridSection(
                dmFormat,
                TURB_SECTION_KEY,
                TURB_TABLE_NAME,
                turbSectionTableControl);


            SetupGridSection(
               dmFormat,
               DO3_SECTION_KEY,
               DO3_TABLE_NAME,
               doSectionTableControl3);
        }

        private void SetupSections(SyreRa.EDGE.Format format)
        {
            // Only the general section is a single-record control; the other sections are grids.
            SetupDataSection(
                format,
                GENERAL_SECTION_KEY,
                GENERAL_TABLE_NAME,
                this.generalSectionControl);
        }

        /// <summary>
        /// Reads the saved layout string for the key and passes it, with the format and table name,
        /// to the control. The no-row handler and the second SetupControl call run only when a
        /// handler is supplied, and SetupSections passes none.
        /// </summary>
        private void SetupDataSection(SyreRa.EDGE.Format format, string sectionSettingsKey, string eddSectionName, DataSectionControl dataSectionControl, SyreRa.EDGE.IControlRowBinder.NoRowPresentForDataEntryEventHandler noRowEventHandler = null)
        {

            string sectionString = this.SampleFormOptions.GetUserOption(sectionSettingsKey);

            DataSectionControl.SetupDataSectionControl(dataSectionControl, format, eddSectionName, sectionString);
            if (noRowEventHandler != null)
            {
                dataSectionControl.NoRowEventHandler = noRowEventHandler;
                dataSectionControl.SetupControl(false);
            }

        }

        /// <summary>
        /// When the saved string does not parse, a default section is used with the EDD table name
        /// as both section name and display name, and with the Columns that a new DataSection has.
        /// </summary>
        private void SetupGridSection(SyreRa.EDGE.Format format, string sectionSettingsKey, string eddSectionName, DataSectionTableControl dataSectionTableControl)
        {

            string sectionString = this.SampleFormOptions.GetUserOption(sectionSettingsKey);
            DataSection section;

            if (!DataSection.Parse(sectionString, out section))
            {
                section = new DataSection()
                {
                    SectionName = eddSectionName,
                    DisplayName = eddSectionName
                };
            }

            // The format is set before the section name and columns, and SetupControl runs last,
            // once all of them are in place.
            dataSectionTableControl.EdgeFormat = this.dmFormat;
            dataSectionTableControl.SectionName = section.SectionName;
            dataSectionTableControl.SectionTitle = section.DisplayName;
            dataSectionTableControl.DisplayColumns = section.Columns;
            dataSectionTableControl.SetupControl();

        }

        /// <summary>
        /// Column chooser that hides no columns.
        /// </summary>
        private void DisplayColumnChooser(string key, string eddTableName)
        {
            DisplayColumnChooser(key, eddTableName, new List<string>());
        }

        /// <summary>
        /// Returns without showing a dialog when either argument is null or empty.
        /// </summary>
        private void DisplayColumnChooser(string key, string eddTableName, List<string> columnsToHide)
        {
            if (string.IsNullOrEmpty(key) || string.IsNullOrEmpty(eddTableName))
            {
                return;
            }

            var sectionString = this.SampleFormOptions.GetUserOption(key);
            var propertyString = this.SampleFormOptions.GetUserOption(key + "_PROPERTIES");
            DataSection section = null;
            DataSection properties = null;
            DataSection mergedSection = null;

            // A saved section is discarded when it fails to parse or names a table that is not in
            // the EDD; the default then covers the table given by the caller.
            if (!DataSection.Parse(sectionString, out section) || !dmFormat.Edd.Tables.Contains(section.SectionName))
            {
                section = new DataSection()
                {
                    SectionName = eddTableName,
                    DisplayName = eddTableName
                };
            }

            // Saved per-column properties, when present, are merged into the section so the dialog
            // opens with both.
            DataSection.ParseProperties(propertyString, out properties);
            if (properties == null)
            {
                mergedSection = section;
            }
            else
            {
                mergedSection = DataSection.MergeDataSections(section, properties);
            }

            DataSectionForm dataSectionDialog = new DataSectionForm(this.dmFormat, mergedSection, columnsToHide, true);
            // The remove button is disabled, so the user can change columns but cannot remove the
            // section.
            dataSectionDialog.DisableRemoveButton = true;

            var result = dataSectionDialog.ShowDialog();
            
            // On OK the section and its properties are saved separately under key and key +
            // "_PROPERTIES"; Cancel leaves both stored strings unchanged. The caller refreshes its
            // control afterwards in either case.
            if (System.Windows.Forms.DialogResult.OK == result)
            {
                var editedSection = dataSectionDialog.Section;
                this.SampleFormOptions.SetUserOption(key, editedSection.ToString()); // persist the user change

                editedSection = dataSectionDialog.Properties;
                this.SampleFormOptions.SetUserOption(key+"_PROPERTIES", editedSection.PropertyString()); // persist the user change
            }
        }

        /// <summary>
        /// Reapplies the saved layout string to a single-record section control.
        /// </summary>
        private void RefreshDataSections(string sectionSettingsKey, DataSectionControl dataSectionControl)
        {

            string sectionString = this.SampleFormOptions.GetUserOption(sectionSettingsKey);

            DataSectionControl.RefreshDataSectionControl(dataSectionControl, sectionString);
        }

        /// <summary>
        /// Only the title and columns are updated. Unlike SetupGridSection, the format and section
        /// name are left as they were and SetupControl is not called again; the fallback reuses the
        /// control's current section name.
        /// </summary>
        private void RefreshDataTableSections(string sectionKey, DataSectionTableControl dataSectionTableControl1)
        {
            string sectionString = this.SampleFormOptions.GetUserOption(sectionKey);
            DataSection section;

            if (!DataSection.Parse(sectionString, out section))
            {
                section = new DataSection()
                {
                    SectionName = dataSectionTableControl1.SectionName,
                    DisplayName = dataSectionTableControl1.SectionName
                };

            }

            dataSectionTableControl1.SectionTitle = section.DisplayName;
            dataSectionTableControl1.DisplayColumns = section.Columns;

        }

        /// <summary>
        /// Seeds a new calibration with child rows: three in the pH table (pH, Sp Cond, ORP) with
        /// preset range text, three empty turbidity rows and four empty DO check rows, each tied to
        /// the parent through EDGE_parent_rowID.
        /// </summary>
        private void CreateStartingGridRows(string edgeID)
        {
            DataTable phTable = dmFormat.Edd.Tables[PH_TABLE_NAME];
            DataTable turbTable = dmFormat.Edd.Tables[TURB_TABLE_NAME];
            DataTable do3Table = dmFormat.Edd.Tables[DO3_TABLE_NAME];

            DataRow phDr = phTable.NewRow();
            phDr["Field"] = "pH";
            phDr["range"] = "+-0.2";
            phDr["EDGE_parent_rowID"] = edgeID;

            DataRow condDr = phTable.NewRow();
            condDr["Field"] = "Sp Cond";
            condDr["Buffer"] = "----";
            condDr["range"] = "+-10%";
            condDr["EDGE_parent_rowID"] = edgeID;

            DataRow orpDr = phTable.NewRow();
            orpDr["Field"] = "ORP";
            orpDr["Buffer"] = "----";
            orpDr["range"] = "+-10%";
            orpDr["EDGE_parent_rowID"] = edgeID;

            DataRow turb1 = turbTable.NewRow();
            turb1["EDGE_parent_rowID"] = edgeID;

            DataRow turb2 = turbTable.NewRow();
            turb2["EDGE_parent_rowID"] = edgeID;

            DataRow turb3 = turbTable.NewRow();
            turb3["EDGE_parent_rowID"] = edgeID;

            DataRow do3R1 = do3Table.NewRow();
            do3R1["EDGE_parent_rowID"] = edgeID;

            DataRow do3R2 = do3Table.NewRow();
            do3R2["EDGE_parent_rowID"] = edgeID;

            DataRow do3R3 = do3Table.NewRow();
            do3R3["EDGE_parent_rowID"] = edgeID;

            DataRow do3R4 = do3Table.NewRow();
            do3R4["EDGE_parent_rowID"] = edgeID;

            // Rows are added to their tables only after every row has been built, DO first, then
            // pH, then turbidity; the pH rows keep the order pH, Sp Cond, ORP.
            do3Table.Rows.Add(do3R1);
            do3Table.Rows.Add(do3R2);
            do3Table.Rows.Add(do3R3);
            do3Table.Rows.Add(do3R4);
            phTable.Rows.Add(phDr);
            phTable.Rows.Add(condDr);
            phTable.Rows.Add(orpDr);

            turbTable.Rows.Add(turb1);
            turbTable.Rows.Add(turb2);
            turbTable.Rows.Add(turb3);

        }

        /// <summary>
        /// Builds and shows a new calibration record together with its seeded child rows.
        /// </summary>
        private void CreateNewRows()
        {
            var generalTable = dmFormat.Edd.Tables[GENERAL_TABLE_NAME];
            DataRow newGeneralRow = _currentGeneralRow = generalTable.NewRow();
            // The row is added to the table before SetRowID is called, and its EDGE_rowID is read
            // afterwards to key the children, so the ID has to be set by then.
            generalTable.Rows.Add(newGeneralRow);
            // SetRowID takes the row by ref; _currentGeneralRow was set from the earlier
            // reference, and DisplayData reassigns it from newGeneralRow.
            DataRowHelper.SetRowID(ref newGeneralRow);

            CreateStartingGridRows(newGeneralRow["EDGE_rowID"].ToString());
            DisplayData(newGeneralRow);
        }

        /// <summary>
        /// Binds the given general row and the child rows whose EDGE_parent_rowID equals its
        /// EDGE_rowID, then updates the paging. A null row clears every section and resets the
        /// navigator to zero pages.
        /// </summary>
        private void DisplayData(DataRow generalRowToDisplay)
        {
            // setup data sections
            if (generalRowToDisplay != null)
            {
                // controls
                this.generalSectionControl.UpdateForRecord(generalRowToDisplay);

                // helpers
                var edgeId = string.Empty;
                if (!string.IsNullOrEmpty(generalRowToDisplay["EDGE_rowID"].ToString()))
                {
                    edgeId = generalRowToDisplay["EDGE_rowID"].ToString();
                }

                // converted sections               
                var generalTable = dmFormat.Edd.Tables[GENERAL_TABLE_NAME];
                var do3Table = dmFormat.Edd.Tables[DO3_TABLE_NAME];
                var phTable = dmFormat.Edd.Tables[PH_TABLE_NAME];
                var turbTable = dmFormat.Edd.Tables[TURB_TABLE_NAME];

                // The ID is placed inside quotes in the filter expression, so it is compared as
                // text.
                DataRow[] phRows = phTable.Select(string.Format("EDGE_parent_rowID = '{0}'", edgeId));
                DataRow[] turbRows = turbTable.Select(string.Format("EDGE_parent_rowID = '{0}'", edgeId));
                DataRow[] do3Rows = do3Table.Select(string.Format("EDGE_parent_rowID = '{0}'", edgeId));

                _currentGeneralRow = generalRowToDisplay;
                phSectionTableControl.UpdateForRecords(phRows.ToList(), "EDGE_parent_rowID");
                turbSectionTableControl.UpdateForRecords(turbRows.ToList(), "EDGE_parent_rowID");

                doSectionTableControl3.UpdateForRecords(do3Rows.ToList(), "EDGE_parent_rowID");

                // update page counters
                List<DataRow> calRows = this.GetRows(generalTable);
                // The page number is the 1-based position among non-comment rows: the third real
                // row of five gives PageTotal 5 and page 3. A row missing from that list gives
                // page 0.
                this.UpdatePageControl(calRows.Count, calRows.IndexOf(generalRowToDisplay) + 1);
            }
            else
            {
                // Clearing does not reset _currentGeneralRow, so Delete and the general section
                // refresh still see the last record shown.
                this.generalSectionControl.UpdateForRecord(null);

                phSectionTableControl.UpdateForRecord(null, "EDGE_parent_rowID");
                turbSectionTableControl.UpdateForRecord(null, "EDGE_parent_rowID");

                doSectionTableControl3.UpdateForRecord(null, "EDGE_parent_rowID");

                // With nothing to show, a total of 0 hides the navigator and page 1 is selected.
                UpdatePageControl(0, 1);
            }
            // Heights are recomputed in both branches because the row counts change how much room
            // each grid needs.
            phSectionTableControl.RefreshHeight();
            turbSectionTableControl.RefreshHeight();
            doSectionTableControl3.RefreshHeight();
        }

        /// <summary>
        /// Binds all the given rows to the grid when there are any; otherwise it clears the grid.
        /// </summary>
        private void UpdateRecordForTableControl(DataSectionTableControl control, List<DataRow> drs, DataRow currentDataRow)
        {
            if (drs.Count() > 0)
            {
                control.UpdateForRecords(drs, "EDGE_parent_rowID");
                currentDataRow = drs[0];
            }
            else
            {
                control.UpdateForRecord(null, "EDGE_parent_rowID");
                currentDataRow = null;
            }
        }

        /// <summary>
        /// Binds only the first row of drs, or clears the control when drs is empty.
        /// </summary>
        private void UpdateRecordForControls(DataSectionControl control, DataRow[] drs, DataRow currentDataRow)
        {
            if (drs.Count() > 0)
            {
                control.UpdateForRecord(drs[0]);
                currentDataRow = drs[0];
            }
            else
            {
                control.UpdateForRecord(null);
                currentDataRow = null;
            }
        }

        /// <summary>
        /// Rebinds the general section to the current row.
        /// </summary>
        private void UpdateDataSections()
        {
            this.generalSectionControl.UpdateForRecord(this._currentGeneralRow);
        }

        /// <summary>
        /// Returns the column names from the saved section string, or an empty list when the string
        /// does not parse.
        /// </summary>
        private List<string> GetVisableColumns(string sectionKey)
        {
            List<string> toReturn = new List<string>();

            var sectionSettings = this.SampleFormOptions.GetUserOption(sectionKey);
            DataSection section = null;
            if (DataSection.Parse(sectionSettings, out section))
            {
                toReturn = section.Columns.Select(x => x.ColumnName).ToList();
            }

            return toReturn;
        }

        /// <summary>
        /// Removes the displayed calibration and all of its child rows, commits each table with
        /// AcceptChanges, and then moves to a neighbouring record. Calling AcceptChanges right
        /// after Delete takes the rows out of the tables entirely, so they are not kept as deleted
        /// rows.
        /// </summary>
        private void Delete()
        {
            if (_currentGeneralRow == null)
            {
                return;
            }

            DataTable generalTable = dmFormat.Edd.Tables[GENERAL_TABLE_NAME];
            DataTable phTable = dmFormat.Edd.Tables[PH_TABLE_NAME];
            DataTable turbTable = dmFormat.Edd.Tables[TURB_TABLE_NAME];
            DataTable do3Table = dmFormat.Edd.Tables[DO3_TABLE_NAME];
            List<DataRow> generalRows = GetRows(generalTable);

            // The position is taken among non-comment rows before anything is deleted;
            // ReassignCurrentDataRow uses it to pick the next record.
            int currentRow = generalRows.IndexOf(_currentGeneralRow);
            string currentEdgeRowID = _currentGeneralRow["EDGE_rowID"].ToString();
            DataRow[] phRows = phTable.Select(string.Format("EDGE_parent_rowID = '{0}'", currentEdgeRowID));
            DataRow[] turbRows = turbTable.Select(string.Format("EDGE_parent_rowID = '{0}'", currentEdgeRowID));
            DataRow[] do3Rows = do3Table.Select(string.Format("EDGE_parent_rowID = '{0}'", currentEdgeRowID));

            DeleteHelper(phRows);
            DeleteHelper(turbRows);
            DeleteHelper(do3Rows);

            if (_currentGeneralRow != null)
            {
                _currentGeneralRow.Delete();
                generalTable.AcceptChanges();
            }

            // The deleted row is passed in, and a replacement is picked from the remaining rows by
            // the old position.
            ReassignCurrentDataRow(ref this._currentGeneralRow, currentRow);

            // check rows
            generalRows = GetRows(generalTable);
            // Example: deleting the 2nd of 3 rows (currentRow 1) leaves 2 rows; 2 >= 1, so the row
            // now at index 1, the former 3rd, is shown.
            if (generalRows.Count == 0)
            {
                DisplayData(null);
            }
            else if (generalRows.Count >= currentRow)
            {
                DisplayData(_currentGeneralRow);
            }
            else
            {
                DisplayData(null);
            }
        }

        /// <summary>
        /// Picks the row now at index, else the one before it, else the first, else null. Example:
        /// deleting the last of three rows (index 2) leaves two; 2 &gt; 2 fails, while 2 &gt;= 1
        /// and index &gt; 0 hold, so drs[1], the new last row, is chosen.
        /// </summary>
        private void ReassignCurrentDataRow(ref DataRow dr, int index)
        {
            if (dr == null)
            {
                return;
            }

            List<DataRow> drs = GetRows(dr.Table);
            if (drs.Count == 0)
            {
                dr = null;
                return;
            }

            if (drs.Count > index)
            {
                dr = drs[index];
                return;
            }

            if (drs.Count >= index - 1 && index > 0)
            {
                dr = drs[index - 1];
                return;
            }

            if (drs.Count > 0)
            {
                dr = drs[0];
                return;
            }
            dr = null;
        }

        /// <summary>
        /// Marks each row deleted and commits its table once. An empty array does nothing, and
        /// drs[0] supplies the table because every caller passes rows from a single Select.
        /// </summary>
        private void DeleteHelper(DataRow[] drs)
        {
            if (drs.Count() > 0)
            {
                foreach (var dr in drs)
                {
                    dr.Delete();
                }
                drs[0].Table.AcceptChanges();
            }
        }

        /// <summary>
        /// Returns the table's rows without comment rows; a table that is not an EddTable gives an
        /// empty list.
        /// </summary>
        private List<DataRow> GetRows(DataTable dt)
        {
            List<DataRow> toReturn = new List<DataRow>();
            var eTable = dt as EddTable;
            if (eTable != null)
            {
                foreach (DataRow dr in dt.Rows)
                {
                    if (!eTable.IsCommentRow(dr))
                    {
                        toReturn.Add(dr);
                    }
                }
            }
            return toReturn;
        }

        private void navigationControl1_Load(object sender, EventArgs e)
        {

        }

        /// <summary>
        /// Page numbers start at 1 and the list starts at 0, so page 2 shows calRows[1].
        /// </summary>
        private void PageNavigationControl_PageChange(object sender, EDGE.CustomForms.Controls.NavigationControl.PageChangeEventArgs e)
        {
            var generalTable = dmFormat.Edd.Tables[GENERAL_TABLE_NAME];
            var calRows = this.GetRows(generalTable);
            var selectedIndex = e.PageNumber - 1;
            DisplayData(calRows[selectedIndex]);
        }

        /// <summary>
        /// The navigator is shown only when there is more than one record.
        /// </summary>
        private void UpdatePageControl(int total, int selectedPage)
        {
            this.navigationControl1.PageTotal = total;
            this.navigationControl1.Reset(selectedPage);
            this.navigationControl1.Visible = total > 1;
        }

        #endregion

        #region Designer generated code
        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            // Disposes designer components only during explicit disposal.
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }


        /// <summary>
        /// Builds the layout. flowLayoutPanel1 holds the title panel and flowLayoutPanel2, which
        /// stacks the general section and the three grids; the print document renders
        /// flowLayoutPanel1, and ToolClick and PageChange are wired to the handlers above.
        /// </summary>
        private void InitializeComponent()
        {
            Infragistics.Win.Appearance appearance1 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinToolbars.UltraToolbar ultraToolbar1 = new Infragistics.Win.UltraWinToolbars.UltraToolbar("Add");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool9 = new Infragistics.Win.UltraWinToolbars.ButtonTool("addButton");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool10 = new Infragistics.Win.UltraWinToolbars.ButtonTool("saveButton");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool11 = new Infragistics.Win.UltraWinToolbars.ButtonTool("deleteButton");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool12 = new Infragistics.Win.UltraWinToolbars.ButtonTool("printButton");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool13 = new Infragistics.Win.UltraWinToolbars.ButtonTool("maxButton");
            Infragistics.Win.UltraWinToolbars.PopupMenuTool popupMenuTool2 = new Infragistics.Win.UltraWinToolbars.PopupMenuTool("Setup");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool14 = new Infragistics.Win.UltraWinToolbars.ButtonTool("sections_order");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool15 = new Infragistics.Win.UltraWinToolbars.ButtonTool("addButton");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool16 = new Infragistics.Win.UltraWinToolbars.ButtonTool("saveButton");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool17 = new Infragistics.Win.UltraWinToolbars.ButtonTool("deleteButton");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool18 = new Infragistics.Win.UltraWinToolbars.ButtonTool("printButton");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool19 = new Infragistics.Win.UltraWinToolbars.ButtonTool("maxButton");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool20 = new Infragistics.Win.UltraWinToolbars.ButtonTool("test");
            Infragistics.Win.UltraWinToolbars.PopupMenuTool popupMenuTool3 = new Infragistics.Win.UltraWinToolbars.PopupMenuTool("Setup");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool21 = new Infragistics.Win.UltraWinToolbars.ButtonTool("generalSection");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool22 = new Infragistics.Win.UltraWinToolbars.ButtonTool("PHSection");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool23 = new Infragistics.Win.UltraWinToolbars.ButtonTool("DO3Section");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool24 = new Infragistics.Win.UltraWinToolbars.ButtonTool("turbSection");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool25 = new Infragistics.Win.UltraWinToolbars.ButtonTool("generalSection");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool26 = new Infragistics.Win.UltraWinToolbars.ButtonTool("spCondSection");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool27 = new Infragistics.Win.UltraWinToolbars.ButtonTool("tempSectionKey");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool28 = new Infragistics.Win.UltraWinToolbars.ButtonTool("ORPSection");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool29 = new Infragistics.Win.UltraWinToolbars.ButtonTool("DOSection");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool30 = new Infragistics.Win.UltraWinToolbars.ButtonTool("PHSection");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool31 = new Infragistics.Win.UltraWinToolbars.ButtonTool("turbSection");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool32 = new Infragistics.Win.UltraWinToolbars.ButtonTool("manfSection");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool33 = new Infragistics.Win.UltraWinToolbars.ButtonTool("sections_order");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool34 = new Infragistics.Win.UltraWinToolbars.ButtonTool("DO2Section");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool35 = new Infragistics.Win.UltraWinToolbars.ButtonTool("DO3Section");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool36 = new Infragistics.Win.UltraWinToolbars.ButtonTool("equipKey");
            Infragistics.Win.Appearance appearance4 = new Infragistics.Win.Appearance();
            this.panel1 = new System.Windows.Forms.Panel();
            this.flowLayoutPanel1 = new System.Windows.Forms.FlowLayoutPanel();
            this.panel2 = new System.Windows.Forms.Panel();
            this.navigationControl1 = new EDGE.CustomForms.Controls.NavigationControl();
            this.label1 = new System.Windows.Forms.Label();
            this.flowLayoutPanel2 = new System.Windows.Forms.FlowLayoutPanel();
            this.generalSectionControl = new EDGE.CustomForms.Controls.DataSectionControl();
            this.phSectionTableControl = new EDGE.CustomForms.Controls.DataSectionTableControl();
            this.ultraExpandableGroupBoxPanel4 = new Infragistics.Win.Misc.UltraExpandableGroupBoxPanel();
            this.turbSectionTableControl = new EDGE.CustomForms.Controls.DataSectionTableControl();
            this.ultraExpandableGroupBoxPanel1 = new Infragistics.Win.Misc.UltraExpandableGroupBoxPanel();
            this.doSectionTableControl3 = new EDGE.CustomForms.Controls.DataSectionTableControl();
            this.ultraExpandableGroupBoxPanel2 = new Infragistics.Win.Misc.UltraExpandableGroupBoxPanel();
            this._YSICalibrationForm_Toolbars_Dock_Area_Left = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
            this.ultraToolbarsManager1 = new Infragistics.Win.UltraWinToolbars.UltraToolbarsManager();
            this._YSICalibrationForm_Toolbars_Dock_Area_Right = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
            this._YSICalibrationForm_Toolbars_Dock_Area_Top = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
            this._YSICalibrationForm_Toolbars_Dock_Area_Bottom = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
            this.edgePrintDocument1 = new SyreRa.EDGE.Extra.Controls.EDGEPrintDocument();
            this.ultraPrintPreviewDialog1 = new Infragistics.Win.Printing.UltraPrintPreviewDialog();
            this.dataSectionControl1 = new EDGE.CustomForms.Controls.DataSectionControl();
            this.panel1.SuspendLayout();
            this.flowLayoutPanel1.SuspendLayout();
            this.panel2.SuspendLayout();
            this.flowLayoutPanel2.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.generalSectionControl)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.phSectionTableControl)).BeginInit();
            this.phSectionTableControl.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.turbSectionTableControl)).BeginInit();
            this.turbSectionTableControl.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.doSectionTableControl3)).BeginInit();
            this.doSectionTableControl3.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.ultraToolbarsManager1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.dataSectionControl1)).BeginInit();
            this.SuspendLayout();
            // 
            // panel1
            // 
            this.panel1.AutoScroll = true;
            this.panel1.BackColor = System.Drawing.SystemColors.ControlLightLight;
            this.panel1.Controls.Add(this.flowLayoutPanel1);
            this.panel1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.panel1.Location = new System.Drawing.Point(0, 25);
            this.panel1.Name = "panel1";
            this.panel1.Size = new System.Drawing.Size(1074, 674);
            this.panel1.TabIndex = 0;
            // 
            // flowLayoutPanel1
            // 
            this.flowLayoutPanel1.AutoSize = true;
            this.flowLayoutPanel1.BackColor = System.Drawing.SystemColors.ControlLightLight;
            this.flowLayoutPanel1.Controls.Add(this.panel2);
            this.flowLayoutPanel1.Controls.Add(this.flowLayoutPanel2);
            this.flowLayoutPanel1.FlowDirection = System.Windows.Forms.FlowDirection.TopDown;
            this.flowLayoutPanel1.Location = new System.Drawing.Point(0, 0);
            this.flowLayoutPanel1.Name = "flowLayoutPanel1";
            this.flowLayoutPanel1.Size = new System.Drawing.Size(809, 1060);
            this.flowLayoutPanel1.TabIndex = 4;
            this.flowLayoutPanel1.WrapContents = false;
            // 
            // panel2
            // 
            this.panel2.Controls.Add(this.navigationControl1);
            this.panel2.Controls.Add(this.label1);
            this.panel2.Location = new System.Drawing.Point(3, 3);
            this.panel2.Name = "panel2";
            this.panel2.Size = new System.Drawing.Size(800, 51);
            this.panel2.TabIndex = 0;
            // 
            // navigationControl1
            // 
            this.navigationControl1.AutoSize = true;
            this.navigationControl1.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink;
            this.navigationControl1.Location = new System.Drawing.Point(647, 19);
            this.navigationControl1.Name = "navigationControl1";
            this.navigationControl1.PageTotal = 0;
            this.navigationControl1.Size = new System.Drawing.Size(150, 24);
            this.navigationControl1.TabIndex = 1;
            this.navigationControl1.PageChange += new System.EventHandler<EDGE.CustomForms.Controls.NavigationControl.PageChangeEventArgs>(this.PageNavigationControl_PageChange);
            this.navigationControl1.Load += new System.EventHandler(this.navigationControl1_Load);
            // 
            // label1
            // 
            this.label1.AutoSize = true;
            this.label1.Font = new System.Drawing.Font("Arial Narrow", 27.75F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.label1.Location = new System.Drawing.Point(190, 0);
            this.label1.Name = "label1";
            this.label1.Size = new System.Drawing.Size(394, 43);
            this.label1.TabIndex = 0;
            this.label1.Text = "OpChecks Calibration Form";
            this.label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // flowLayoutPanel2
            // 
            this.flowLayoutPanel2.AutoSize = true;
            this.flowLayoutPanel2.Controls.Add(this.generalSectionControl);
            this.flowLayoutPanel2.Controls.Add(this.phSectionTableControl);
            this.flowLayoutPanel2.Controls.Add(this.turbSectionTableControl);
            this.flowLayoutPanel2.Controls.Add(this.doSectionTableControl3);
            this.flowLayoutPanel2.FlowDirection = System.Windows.Forms.FlowDirection.TopDown;
            this.flowLayoutPanel2.Location = new System.Drawing.Point(3, 60);
            this.flowLayoutPanel2.Name = "flowLayoutPanel2";
            this.flowLayoutPanel2.Size = new System.Drawing.Size(803, 613);
            this.flowLayoutPanel2.TabIndex = 5;
            this.flowLayoutPanel2.WrapContents = false;
            // 
            // generalSectionControl
            // 
            appearance1.FontData.BoldAsString = "True";
            this.generalSectionControl.Appearance = appearance1;
            this.generalSectionControl.EdgeFormat = null;
            this.generalSectionControl.ExpandedSize = new System.Drawing.Size(797, 34);
            this.generalSectionControl.Location = new System.Drawing.Point(3, 3);
            this.generalSectionControl.Name = "generalSectionControl";
            this.generalSectionControl.NoRowEventHandler = null;
            this.generalSectionControl.SectionName = null;
            this.generalSectionControl.SectionTitle = "General Calibration";
            this.generalSectionControl.Size = new System.Drawing.Size(797, 34);
            this.generalSectionControl.TabIndex = 2;
            this.generalSectionControl.Text = "General Calibration";
            this.generalSectionControl.VerticleControlSpacing = 28;
            // 
            // phSectionTableControl
            // 
            this.phSectionTableControl.AutoSizeHeight = true;
            this.phSectionTableControl.ColumnAutoFit = Infragistics.Win.UltraWinGrid.AutoFitStyle.None;
            this.phSectionTableControl.Controls.Add(this.ultraExpandableGroupBoxPanel4);
            this.phSectionTableControl.EdgeFormat = null;
            this.phSectionTableControl.ExpandedSize = new System.Drawing.Size(797, 165);
            this.phSectionTableControl.Location = new System.Drawing.Point(3, 43);
            this.phSectionTableControl.Name = "phSectionTableControl";
            this.phSectionTableControl.SectionName = null;
            this.phSectionTableControl.SectionTitle = "dataSectionTableControl1";
            this.phSectionTableControl.ShowAlert = false;
            this.phSectionTableControl.Size = new System.Drawing.Size(797, 165);
            this.phSectionTableControl.SPMTableDetails = null;
            this.phSectionTableControl.TabIndex = 12;
            this.phSectionTableControl.Text = "dataSectionTableControl1";
            // 
            // ultraExpandableGroupBoxPanel4
            // 
            this.ultraExpandableGroupBoxPanel4.Dock = System.Windows.Forms.DockStyle.Fill;
            this.ultraExpandableGroupBoxPanel4.Location = new System.Drawing.Point(3, 19);
            this.ultraExpandableGroupBoxPanel4.Name = "ultraExpandableGroupBoxPanel4";
            this.ultraExpandableGroupBoxPanel4.Size = new System.Drawing.Size(791, 143);
            this.ultraExpandableGroupBoxPanel4.TabIndex = 0;
            // 
            // turbSectionTableControl
            // 
            this.turbSectionTableControl.AutoSizeHeight = true;
            this.turbSectionTableControl.ColumnAutoFit = Infragistics.Win.UltraWinGrid.AutoFitStyle.None;
            this.turbSectionTableControl.Controls.Add(this.ultraExpandableGroupBoxPanel1);
            this.turbSectionTableControl.EdgeFormat = null;
            this.turbSectionTableControl.ExpandedSize = new System.Drawing.Size(797, 205);
            this.turbSectionTableControl.Location = new System.Drawing.Point(3, 214);
            this.turbSectionTableControl.Name = "turbSectionTableControl";
            this.turbSectionTableControl.SectionName = null;
            this.turbSectionTableControl.SectionTitle = "dataSectionTableControl2";
            this.turbSectionTableControl.ShowAlert = false;
            this.turbSectionTableControl.Size = new System.Drawing.Size(797, 205);
            this.turbSectionTableControl.SPMTableDetails = null;
            this.turbSectionTableControl.TabIndex = 13;
            this.turbSectionTableControl.Text = "dataSectionTableControl2";
            // 
            // ultraExpandableGroupBoxPanel1
            // 
            this.ultraExpandableGroupBoxPanel1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.ultraExpandableGroupBoxPanel1.Location = new System.Drawing.Point(3, 19);
            this.ultraExpandableGroupBoxPanel1.Name = "ultraExpandableGroupBoxPanel1";
            this.ultraExpandableGroupBoxPanel1.Size = new System.Drawing.Size(791, 183);
            this.ultraExpandableGroupBoxPanel1.TabIndex = 0;
            // 
            // doSectionTableControl3
            // 
            this.doSectionTableControl3.AutoSizeHeight = true;
            this.doSectionTableControl3.ColumnAutoFit = Infragistics.Win.UltraWinGrid.AutoFitStyle.None;
            this.doSectionTableControl3.Controls.Add(this.ultraExpandableGroupBoxPanel2);
            this.doSectionTableControl3.EdgeFormat = null;
            this.doSectionTableControl3.ExpandedSize = new System.Drawing.Size(797, 185);
            this.doSectionTableControl3.Location = new System.Drawing.Point(3, 425);
            this.doSectionTableControl3.Name = "doSectionTableControl3";
            this.doSectionTableControl3.SectionName = null;
            this.doSectionTableControl3.SectionTitle = "DO";
            this.doSectionTableControl3.ShowAlert = false;
            this.doSectionTableControl3.Size = new System.Drawing.Size(797, 185);
            this.doSectionTableControl3.SPMTableDetails = null;
            this.doSectionTableControl3.TabIndex = 16;
            this.doSectionTableControl3.Text = "DO";
            // 
            // ultraExpandableGroupBoxPanel2
            // 
            this.ultraExpandableGroupBoxPanel2.Dock = System.Windows.Forms.DockStyle.Fill;
            this.ultraExpandableGroupBoxPanel2.Location = new System.Drawing.Point(3, 19);
            this.ultraExpandableGroupBoxPanel2.Name = "ultraExpandableGroupBoxPanel2";
            this.ultraExpandableGroupBoxPanel2.Size = new System.Drawing.Size(791, 163);
            this.ultraExpandableGroupBoxPanel2.TabIndex = 0;
            // 
            // _YSICalibrationForm_Toolbars_Dock_Area_Left
            // 
            this._YSICalibrationForm_Toolbars_Dock_Area_Left.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
            this._YSICalibrationForm_Toolbars_Dock_Area_Left.BackColor = System.Drawing.SystemColors.Control;
            this._YSICalibrationForm_Toolbars_Dock_Area_Left.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Left;
            this._YSICalibrationForm_Toolbars_Dock_Area_Left.ForeColor = System.Drawing.SystemColors.ControlText;
            this._YSICalibrationForm_Toolbars_Dock_Area_Left.Location = new System.Drawing.Point(0, 25);
            this._YSICalibrationForm_Toolbars_Dock_Area_Left.Name = "_YSICalibrationForm_Toolbars_Dock_Area_Left";
            this._YSICalibrationForm_Toolbars_Dock_Area_Left.Size = new System.Drawing.Size(0, 674);
            this._YSICalibrationForm_Toolbars_Dock_Area_Left.ToolbarsManager = this.ultraToolbarsManager1;
            // 
            // ultraToolbarsManager1
            // 
            this.ultraToolbarsManager1.DesignerFlags = 1;
            this.ultraToolbarsManager1.DockWithinContainer = this;
            this.ultraToolbarsManager1.DockWithinContainerBaseType = typeof(System.Windows.Forms.Form);
            this.ultraToolbarsManager1.ShowQuickCustomizeButton = false;
            ultraToolbar1.DockedColumn = 0;
            ultraToolbar1.DockedRow = 0;
            ultraToolbar1.FloatingLocation = new System.Drawing.Point(392, 414);
            ultraToolbar1.FloatingSize = new System.Drawing.Size(248, 48);
            ultraToolbar1.NonInheritedTools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
            buttonTool9,
            buttonTool10,
            buttonTool11,
            buttonTool12,
            buttonTool13,
            popupMenuTool2,
            buttonTool14});
            ultraToolbar1.Text = "toolbar";
            this.ultraToolbarsManager1.Toolbars.AddRange(new Infragistics.Win.UltraWinToolbars.UltraToolbar[] {
            ultraToolbar1});
            buttonTool15.SharedProps.Caption = "New";
            buttonTool15.SharedProps.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.TextOnlyAlways;
            buttonTool16.SharedProps.Caption = "Save";
            buttonTool16.SharedProps.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.TextOnlyAlways;
            buttonTool17.SharedProps.Caption = "Delete";
            buttonTool17.SharedProps.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.TextOnlyAlways;
            buttonTool18.SharedProps.Caption = "Print";
            buttonTool18.SharedProps.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.TextOnlyAlways;
            buttonTool19.SharedProps.Caption = "Max/Restore";
            buttonTool19.SharedProps.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.TextOnlyAlways;
            buttonTool20.SharedProps.Caption = "Test Sections";
            buttonTool20.SharedProps.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.TextOnlyAlways;
            popupMenuTool3.SharedProps.Caption = "Setup";
            popupMenuTool3.Tools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
            buttonTool21,
            buttonTool22,
            buttonTool23,
            buttonTool24});
            buttonTool25.SharedProps.Caption = "General Section";
            buttonTool26.SharedProps.Caption = "SP Cond";
            buttonTool27.SharedProps.Caption = "Temp";
            buttonTool28.SharedProps.Caption = "ORP";
            buttonTool29.SharedProps.Caption = "DO";
            buttonTool30.SharedProps.Caption = PH_SECTION_KEY;
            buttonTool31.SharedProps.Caption = TURB_SECTION_KEY;
            buttonTool32.SharedProps.Caption = "MANF";
            buttonTool33.SharedProps.Caption = "Order";
            buttonTool33.SharedProps.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.TextOnlyAlways;
            buttonTool34.SharedProps.Caption = "DO2";
            buttonTool35.SharedProps.Caption = "DO";
            buttonTool36.SharedProps.Caption = EQUIP_SECTION_KEY;
            this.ultraToolbarsManager1.Tools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
            buttonTool15,
            buttonTool16,
            buttonTool17,
            buttonTool18,
            buttonTool19,
            buttonTool20,
            popupMenuTool3,
            buttonTool25,
            buttonTool26,
            buttonTool27,
            buttonTool28,
            buttonTool29,
            buttonTool30,
            buttonTool31,
            buttonTool32,
            buttonTool33,
            buttonTool34,
            buttonTool35,
            buttonTool36});
            this.ultraToolbarsManager1.BeforeToolbarListDropdown += new Infragistics.Win.UltraWinToolbars.BeforeToolbarListDropdownEventHandler(this.ultraToolbarsManager1_BeforeToolbarListDropdown);
            this.ultraToolbarsManager1.ToolClick += new Infragistics.Win.UltraWinToolbars.ToolClickEventHandler(this.ultraToolbarsManager1_ToolClick);
            // 
            // _YSICalibrationForm_Toolbars_Dock_Area_Right
            // 
            this._YSICalibrationForm_Toolbars_Dock_Area_Right.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
            this._YSICalibrationForm_Toolbars_Dock_Area_Right.BackColor = System.Drawing.SystemColors.Control;
            this._YSICalibrationForm_Toolbars_Dock_Area_Right.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Right;
            this._YSICalibrationForm_Toolbars_Dock_Area_Right.ForeColor = System.Drawing.SystemColors.ControlText;
            this._YSICalibrationForm_Toolbars_Dock_Area_Right.Location = new System.Drawing.Point(1074, 25);
            this._YSICalibrationForm_Toolbars_Dock_Area_Right.Name = "_YSICalibrationForm_Toolbars_Dock_Area_Right";
            this._YSICalibrationForm_Toolbars_Dock_Area_Right.Size = new System.Drawing.Size(0, 674);
            this._YSICalibrationForm_Toolbars_Dock_Area_Right.ToolbarsManager = this.ultraToolbarsManager1;
            // 
            // _YSICalibrationForm_Toolbars_Dock_Area_Top
            // 
            this._YSICalibrationForm_Toolbars_Dock_Area_Top.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
            this._YSICalibrationForm_Toolbars_Dock_Area_Top.BackColor = System.Drawing.SystemColors.Control;
            this._YSICalibrationForm_Toolbars_Dock_Area_Top.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Top;
            this._YSICalibrationForm_Toolbars_Dock_Area_Top.ForeColor = System.Drawing.SystemColors.ControlText;
            this._YSICalibrationForm_Toolbars_Dock_Area_Top.Location = new System.Drawing.Point(0, 0);
            this._YSICalibrationForm_Toolbars_Dock_Area_Top.Name = "_YSICalibrationForm_Toolbars_Dock_Area_Top";
            this._YSICalibrationForm_Toolbars_Dock_Area_Top.Size = new System.Drawing.Size(1074, 25);
            this._YSICalibrationForm_Toolbars_Dock_Area_Top.ToolbarsManager = this.ultraToolbarsManager1;
            // 
            // _YSICalibrationForm_Toolbars_Dock_Area_Bottom
            // 
            this._YSICalibrationForm_Toolbars_Dock_Area_Bottom.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
            this._YSICalibrationForm_Toolbars_Dock_Area_Bottom.BackColor = System.Drawing.SystemColors.Control;
            this._YSICalibrationForm_Toolbars_Dock_Area_Bottom.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Bottom;
            this._YSICalibrationForm_Toolbars_Dock_Area_Bottom.ForeColor = System.Drawing.SystemColors.ControlText;
            this._YSICalibrationForm_Toolbars_Dock_Area_Bottom.Location = new System.Drawing.Point(0, 699);
            this._YSICalibrationForm_Toolbars_Dock_Area_Bottom.Name = "_YSICalibrationForm_Toolbars_Dock_Area_Bottom";
            this._YSICalibrationForm_Toolbars_Dock_Area_Bottom.Size = new System.Drawing.Size(1074, 0);
            this._YSICalibrationForm_Toolbars_Dock_Area_Bottom.ToolbarsManager = this.ultraToolbarsManager1;
            // 
            // edgePrintDocument1
            // 
            this.edgePrintDocument1.Control = this.flowLayoutPanel1;
            this.edgePrintDocument1.HorazontalPresentationValue = SyreRa.EDGE.Extra.Controls.EDGEPrintDocument.HorazontalPresentation.PageWidth;
            this.edgePrintDocument1.IgnorePanels = true;
            this.edgePrintDocument1.PageBreakOnControl = false;
            this.edgePrintDocument1.VerticalPresentationValue = SyreRa.EDGE.Extra.Controls.EDGEPrintDocument.VerticalPresentation.PageHeight;
            // 
            // ultraPrintPreviewDialog1
            // 
            this.ultraPrintPreviewDialog1.Document = this.edgePrintDocument1;
            this.ultraPrintPreviewDialog1.Name = "ultraPrintPreviewDialog1";
            // 
            // dataSectionControl1
            // 
            appearance4.FontData.BoldAsString = "True";
            this.dataSectionControl1.Appearance = appearance4;
            this.dataSectionControl1.EdgeFormat = null;
            this.dataSectionControl1.ExpandedSize = new System.Drawing.Size(886, 34);
            this.dataSectionControl1.Location = new System.Drawing.Point(3, 427);
            this.dataSectionControl1.Name = "dataSectionControl1";
            this.dataSectionControl1.NoRowEventHandler = null;
            this.dataSectionControl1.SectionName = null;
            this.dataSectionControl1.SectionTitle = "DO2";
            this.dataSectionControl1.Size = new System.Drawing.Size(886, 34);
            this.dataSectionControl1.TabIndex = 15;
            this.dataSectionControl1.Text = "DO2";
            this.dataSectionControl1.VerticleControlSpacing = 28;
            // 
            // OpChecksCalibrationForm
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(1074, 699);
            this.Controls.Add(this.panel1);
            this.Controls.Add(this._YSICalibrationForm_Toolbars_Dock_Area_Left);
            this.Controls.Add(this._YSICalibrationForm_Toolbars_Dock_Area_Right);
            this.Controls.Add(this._YSICalibrationForm_Toolbars_Dock_Area_Bottom);
            this.Controls.Add(this._YSICalibrationForm_Toolbars_Dock_Area_Top);
            this.Name = "OpChecksCalibrationForm";
            this.Text = "OpChecksCalibrationForm";
            this.panel1.ResumeLayout(false);
            this.panel1.PerformLayout();
            this.flowLayoutPanel1.ResumeLayout(false);
            this.flowLayoutPanel1.PerformLayout();
            this.panel2.ResumeLayout(false);
            this.panel2.PerformLayout();
            this.flowLayoutPanel2.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.generalSectionControl)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.phSectionTableControl)).EndInit();
            this.phSectionTableControl.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.turbSectionTableControl)).EndInit();
            this.turbSectionTableControl.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.doSectionTableControl3)).EndInit();
            this.doSectionTableControl3.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.ultraToolbarsManager1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.dataSectionControl1)).EndInit();
            this.ResumeLayout(false);

        }

        /// <summary>
        /// Checked for null in Dispose before it is disposed.
        /// </summary>
        private System.ComponentModel.IContainer components;
        private System.Windows.Forms.Panel panel1;
        private System.Windows.Forms.Panel panel2;
        private System.Windows.Forms.Label label1;
        private Infragistics.Win.UltraWinToolbars.UltraToolbarsManager ultraToolbarsManager1;
        private Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea _YSICalibrationForm_Toolbars_Dock_Area_Left;
        private Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea _YSICalibrationForm_Toolbars_Dock_Area_Right;
        private Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea _YSICalibrationForm_Toolbars_Dock_Area_Bottom;
        private Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea _YSICalibrationForm_Toolbars_Dock_Area_Top;
        private EDGE.CustomForms.Controls.DataSectionControl generalSectionControl;
        private System.Windows.Forms.FlowLayoutPanel flowLayoutPanel1;
        private EDGE.CustomForms.Controls.DataSectionControl do2SectionControl;
        private EDGE.CustomForms.Controls.DataSectionTableControl phSectionTableControl;
        private EDGE.CustomForms.Controls.DataSectionTableControl do3SectionTableControl;
        private Infragistics.Win.Misc.UltraExpandableGroupBoxPanel ultraExpandableGroupBoxPanel4;
        private EDGE.CustomForms.Controls.DataSectionTableControl turbSectionTableControl;
        private Infragistics.Win.Misc.UltraExpandableGroupBoxPanel ultraExpandableGroupBoxPanel1;
        private EDGE.CustomForms.Controls.NavigationControl navigationControl1;
        private SyreRa.EDGE.Extra.Controls.EDGEPrintDocument edgePrintDocument1;
        private Infragistics.Win.Printing.UltraPrintPreviewDialog ultraPrintPreviewDialog1;
        private EDGE.CustomForms.Controls.DataSectionControl dataSectionControl1;
        private EDGE.CustomForms.Controls.DataSectionTableControl doSectionTableControl3;
        private Infragistics.Win.Misc.UltraExpandableGroupBoxPanel ultraExpandableGroupBoxPanel2;
        private System.Windows.Forms.FlowLayoutPanel flowLayoutPanel2;
        #endregion    
        #region ITabForm interface implementation

        /// <summary>
        /// Explicit interface member that forwards to the form's own Enabled property.
        /// </summary>
        bool ITabForm.Enabled
        {
            get { return this.Enabled; }
            set { this.Enabled = value; }
        }

        /// <summary>
        /// The tab name is the form's Name, the same value used to look up the title caption.
        /// </summary>
        string SyreRa.EDGE.Forms.ITab.Name { get { return this.Name; } }

        #endregion
    }
}
