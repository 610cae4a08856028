/*
 * Shows one safety-meeting record at a time from the open data set, next to the task row whose
 * task_code matches it, in two section controls with a page navigator for moving between records.
 * Handler_AfterFormatOpened stores the Format and builds the sections from saved user options, and
 * Handler_AfterEddOpen picks the first non-comment safety row. Paging, creating and deleting all
 * change _currentSafetyRow, then SetTaskRow and UpdateSections bring the task row, both controls
 * and the page counter back in step. Toolbar commands create, delete, save and print records, and
 * open a column chooser whose choices are saved as user options and applied again. Most methods
 * read dmFormat.Edd, so a format must be opened before data-set events, tab selection or toolbar
 * use.
 */
using SyreRa.EDGE;
using SyreRa.EDGE.Extra.Helpers;
using SyreRa.EDGE.Forms;
using SyreRa.EDGE.Validators;
using SyreRa.EDP;
using EDGE.CustomForms.Controls;
using EDGE.CustomForms.Forms.Dialogs;
using EDGE.CustomForms.Helpers;
using EDGE.CustomForms.Model;
using EDGE.CustomForms.Models;
using Infragistics.Win.Printing;
using Infragistics.Win.UltraWinToolbars;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;
using System.Data;

namespace EDGE.CustomForms.Forms
{
    public class SafetyForm : Form, ITabForm, IFormSnapshot
    {
        FormOptions _sampleFormOptions;
        /// <summary>
        /// Created on first read from the form's runtime type, so every user-option read and write
        /// in this form goes through one FormOptions instance.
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
            set
            {
                _sampleFormOptions = value;
            }
        }

        /// <summary>
        /// Names used to index dmFormat.Edd.Tables; the facility table only receives a blank row in
        /// CreateNewRow.
        /// </summary>
        String SAFETY_TABLE_NAME = "SafetyMeeting";
        String TASK_TABLE_NAME = "Task_v1";
        String FACILITY_TABLE_NAME = "Facility_ReadOnly";
        /// <summary>
        /// Null until Handler_AfterFormatOpened runs; every data access below dereferences it.
        /// </summary>
        Format dmFormat;
        /// <summary>
        /// Set and cleared only in Handler_AfterTabSelected.
        /// </summary>
        bool _tabSelected = false;

        // Customization key settings
        private const String CONTROLS_ORDER_KEY = "CONTROLS_ORDER";
        /// <summary>
        /// Used as user-option keys for the saved section layout; DisplayColumnChooser also stores
        /// key + "_PROPERTIES" for column properties.
        /// </summary>
        private const String SAFETY_SECTION_KEY = "SAFETY";
        private const String TASK_SECTION_KEY = "TASK";
        private const String FACILITY_SECTION_KEY = "FACILITY";

        /// <summary>
        /// The record the form shows and pages from; null means nothing is selected and the safety
        /// section is shown empty.
        /// </summary>
        private DataRow _currentSafetyRow;
        /// <summary>
        /// Derived from the safety row's task_code by SetTaskRow, or taken straight from the chosen
        /// task in CreateNewRow.
        /// </summary>
        private DataRow _currentTaskRow;

        public SafetyForm()
        {
            InitializeComponent();
        }

        /// <summary>
        /// Does nothing for this tab.
        /// </summary>
        public void EnableExportToLite(SyreRa.EDGE.LiteManager liteManager, bool enableFlag)
        {
            //not supported
        }

        public Form Form
        {
            get { return this; }
        }

        public ToolTip GetToolTip()
        {
            return null;
        }


        /// <summary>
        /// Leaves countErrors unchanged.
        /// </summary>
        public void EvaluateErrorCounter(List<DataRow> tabRows, ref int countErrors)
        {
        }

        /// <summary>
        /// Leaves all three ref counters unchanged.
        /// </summary>
        public void EvaluateRowCounters(List<DataRow> tabRows, ref int countSpm, ref int countSpmEdd, ref int countEddAdHoc)
        {
        }

        /// <summary>
        /// Ignores tasks and locationRow and returns the safety table's non-comment rows in table
        /// order, as filtered by GetRows.
        /// </summary>
        public List<DataRow> GetTabDataRows(List<Task> tasks, DataRow locationRow)
        {
            List<DataRow> selectedRows = new List<DataRow>();
            DataSet eddDataSet = dmFormat.Edd;

            // Add the safety records
            DataTable safetyDataTable = eddDataSet.Tables[SAFETY_TABLE_NAME];
            selectedRows = GetRows(safetyDataTable);
            return selectedRows;
        }

        /// <summary>
        /// Walks the whole control tree recursively, so a DataSectionControl nested at any depth
        /// gets Expanded set, not only direct children.
        /// </summary>
        private void ExpandControls(Control BaseControl, bool expand = true)
        {
            if (BaseControl is DataSectionControl)
            {
                ((DataSectionControl)BaseControl).Expanded = expand;
            }

            foreach (Control ctrl in BaseControl.Controls)
            {
                ExpandControls(ctrl, expand);
            }
        }

        /// <summary>
        /// Renders one stream per record by loading each row into the live controls in turn, so
        /// afterwards the sections stay expanded and _currentSafetyRow is left on the last row
        /// printed, not the one the user had selected.
        /// </summary>
        public List<TagMemoryStream> GetStreamsToPrint(DataRow locationRow)
        {
            List<TagMemoryStream> result = new List<TagMemoryStream>();

            //Get current rows
            List<DataRow> currentRows = GetTabDataRows(null, null);

            int i = 0;
            foreach (DataRow dr in currentRows)
            {
                // Rows the data set itself reports as comment rows are skipped and do not advance
                // i.
                if (!dmFormat.Edd.IsCommentRow(dr))
                {
                    ExpandControls(flowLayoutPanel1);
                    _currentSafetyRow = dr;
                    // The task row must be resolved before UpdateSections so the task section
                    // prints the task belonging to this record.
                    SetTaskRow(_currentSafetyRow);
                    UpdateSections();                   
                    String captionTitle = dmFormat.Config != null ? dmFormat.Config.GetTabCaption(this.Name) : this.Name;
                    // Builds names such as "Safety_T01_0" from caption, task code and print
                    // counter; the counter keeps names unique when two records share a task code.
                    String captionWithID = String.Format("{0}_{1}_{2}", captionTitle, dr["task_code"].ToString(), i.ToString());
                    TagMemoryStream stream = SyreRa.EDGE.Extra.Controls.EDGEPrintDocument.GenerateStream(ucEDGEPrintDocument1, OptionsEdge.GetInstance().EdpDefaultImageType, captionWithID);
                    // A null stream is dropped, so the result can hold fewer streams than there
                    // are rows.
                    if (stream != null)
                    {
                        result.Add(stream);
                    }
                    i++;
                }
            }
            return result;
        }

        public void Handler_AfterEddClosed(object sender, EventArgsEdd e)
        {
        }

        public void Handler_AfterEddOpen(object sender, EventArgsEdd e)
        {
            //Enable buttons.        
            this.Enabled = true;

            // Shows the first data row of the newly opened data set. When the table is empty the
            // section is cleared and no row is current, so no row of an earlier data set is kept.
            _currentSafetyRow = null;
            _currentTaskRow = null;
            DataTable safetyDataTable = dmFormat.Edd.Tables[SAFETY_TABLE_NAME];
            List<DataRow> safetyRows = GetRows(safetyDataTable);
            if (safetyRows.Count > 0)
            {
                // Only the safety section is refreshed here; the task section and page navigator
                // change at the next UpdateSections call, such as on tab selection.
                DisplayData(safetyRows[0]);
                _currentSafetyRow = safetyRows[0];
                SetTaskRow(_currentSafetyRow);
            }
            else
            {
                DisplayData(null);
            }

        }

        /// <summary>
        /// dmFormat must be stored before SetupForm, which passes it to the section controls.
        /// </summary>
        public void Handler_AfterFormatOpened(object sender, EventArgsFormat e)
        {
            //Set ref to format manager.
            dmFormat = e.Format;

            SetupForm();

            //Set the title caption
            if (e.Format.Config != null)
            {
                label1.Text = e.Format.Config.GetFormTitleCaption(this.Name);
            }
        }

        private void SetupForm()
        {
            // Turns off the sys_loc_code requirement on both section controls before they are set
            // up.
            safetySectionControl.isSysLocCodeRequired = false;
            taskSectionControl.isSysLocCodeRequired = false;

            //Setup Flowgroup Panels
            SetupSections(dmFormat);
            ultraToolbarsManager1.ToolbarSettings.AllowCustomize = Infragistics.Win.DefaultableBoolean.False;

            //Setup general form settings
            String controlOrderSetting = SampleFormOptions.GetUserOption(CONTROLS_ORDER_KEY);
            controlOrderSetting = ControlOrderDialog.SetupFormOrder(flowLayoutPanel1, controlOrderSetting);
            SampleFormOptions.SetUserOption(CONTROLS_ORDER_KEY, controlOrderSetting);
        }

        private void SetupSections(Format format)
        {
            SetupDataSection(format, SAFETY_SECTION_KEY, SAFETY_TABLE_NAME, safetySectionControl, null);
            SetupDataSection(format, TASK_SECTION_KEY, TASK_TABLE_NAME, taskSectionControl, null);
        }

        private void SetupGrids()
        {
        }

        /// <summary>
        /// testOverride is the saved layout string for the section; the no-row handler and the
        /// extra SetupControl(false) call happen only when a handler is passed, and SetupSections
        /// passes null for both sections.
        /// </summary>
        private void SetupDataSection(Format format, String sectionSettingsKey, String eddSectionName, DataSectionControl dataSectionControl, IControlRowBinder.NoRowPresentForDataEntryEventHandler noRowEventHandler = null)
        {
            String testOverride = SampleFormOptions.GetUserOption(sectionSettingsKey);
            DataSectionControl.SetupDataSectionControl(dataSectionControl, format, eddSectionName, testOverride);
            if (noRowEventHandler != null)
            {
                dataSectionControl.NoRowEventHandler = noRowEventHandler;
                dataSectionControl.SetupControl(false);
            }
        }

        /// <summary>
        /// Falls back to a section named after the table when the saved string does not parse; the
        /// name, title and columns are assigned before SetupControl, which builds the control from
        /// them.
        /// </summary>
        private void SetupGridSection(Format format, String sectionSettingsKey, String eddSectionName, DataSectionTableControl dataSectionTableControl)
        {
            String testOverride = SampleFormOptions.GetUserOption(sectionSettingsKey);
            DataSection section = null;
            if (!DataSection.Parse(testOverride, out section))
            {
                section = new EDGE.CustomForms.Models.DataSection()
                {
                    SectionName = eddSectionName,
                    DisplayName = eddSectionName
                };
            }

            dataSectionTableControl.EdgeFormat = dmFormat;
            dataSectionTableControl.SectionName = section.SectionName;
            dataSectionTableControl.SectionTitle = section.DisplayName;
            dataSectionTableControl.DisplayColumns = section.Columns;            

            dataSectionTableControl.SetupControl();
        }

        public void Handler_AfterLocationFilterChanged(object sender, EventArgsLocationFilter e)
        {
        }

        public void Handler_AfterLocationSelected(object sender, IApplicationComponentLocationChooser locationChooser)
        {
        }

        public void Handler_AfterTabSelected(object sender, ITabForm selectedTab)
        {
            // Only the selected tab refreshes its title; UpdateSections runs for every tab change
            // and reads dmFormat.Edd.
            if (selectedTab.Equals(this))
            {
                //Tab selected
                _tabSelected = true;
                if (dmFormat != null && dmFormat.Config != null)
                {
                    label1.Text = dmFormat.Config.GetFormTitleCaption(this.Name);
                }
            }
            else if (_tabSelected)
            {
                //Tab was disabled.
                _tabSelected = false;
            }

            UpdateSections();
        }

        public void Handler_AfterTaskFilterChanged(object sender, EventArgsTaskFilter e)
        {
            e.Tasks();
        }

        public void Handler_BeforeEddOpen(object sender, EventArgsEdd e)
        {
        }

        public void Handler_BeforeEddSave(object sender, EventArgsEdd e)
        {
        }

        /// <summary>
        /// The preview renders ucEDGEPrintDocument1, which draws flowLayoutPanel2 holding the
        /// title, navigator and both sections.
        /// </summary>
        public void Print()
        {
            this.ultraPrintPreviewDialog1.ShowDialog();
        }

        /// <summary>
        /// Pushes both current rows into their controls and sets the navigator to the 1-based
        /// position of the safety row among non-comment rows; with rows A, B, C and B current, it
        /// shows page 2 of 3, and with no current row, page 1.
        /// </summary>
        private void UpdateSections()
        {
            safetySectionControl.UpdateForRecord(_currentSafetyRow);
            taskSectionControl.UpdateForRecord(_currentTaskRow);

            DataTable safetyDataTable = dmFormat.Edd.Tables[SAFETY_TABLE_NAME];
            List<DataRow> safetyRows = GetRows(safetyDataTable);

            if (_currentSafetyRow != null)
            {
                UpdatePageControl(safetyRows.Count, safetyRows.IndexOf(_currentSafetyRow) + 1);
            }
            else
            {
                UpdatePageControl(safetyRows.Count, 1);
            }
        }

        /// <summary>
        /// Fills only the safety section; passing null clears it.
        /// </summary>
        private void DisplayData(DataRow safetyRow)
        {            
            if (safetyRow != null)
            {
                DataRowCollection safetyRows = dmFormat.Edd.Tables[SAFETY_TABLE_NAME].Rows;

                List<DataRow> dataRows = new List<DataRow>();
                foreach (DataRow dr in safetyRows)
                {
                    dataRows.Add(dr);
                }

                safetySectionControl.UpdateForRecord(safetyRow);
            }
            else
            {
                // No row? Ok, just update control for empty datarow...
                safetySectionControl.UpdateForRecord(null);
            }         
        }

        private void ultraToolbarsManager1_ToolClick(object sender, ToolClickEventArgs e)
        {
            // Keys with no case, such as facilityButton, do nothing.
            switch (e.Tool.Key)
            {
                case "newButton":
                    CreateNewRow();
                    break;
                case "safetyButton":
                    {
                        // These columns are kept out of the chooser for the safety table.
                        List<String> columnsToHide = new List<string>() { "EDGE_parent_rowID" };
                        DisplayColumnChooser(SAFETY_SECTION_KEY, SAFETY_TABLE_NAME, columnsToHide);
                        // The section is rebuilt from the newly saved setting, then the current
                        // row is bound again so the rebuilt controls show data.
                        RefreshDataSections(SAFETY_SECTION_KEY, safetySectionControl);
                        safetySectionControl.UpdateForRecord(_currentSafetyRow);
                    }
                    break;
                case "taskButton":
                    {
                        List<String> columnsToHide = new List<string>() { "task_code", "EDGE_parent_rowID" };
                        DisplayColumnChooser(TASK_SECTION_KEY, TASK_TABLE_NAME, columnsToHide);
                        RefreshDataSections(TASK_SECTION_KEY, taskSectionControl);
                        taskSectionControl.UpdateForRecord(_currentTaskRow);
                    }
                    break;
                case "printButton":
                    Print();
                    break;
                case "deleteButton":
                    // Only a Yes answer deletes; the text is "Deleting record." and the caption
                    // "Are you sure?".
                    if (DialogResult.Yes == MessageBox.Show(this, "Deleting record.", "Are you sure?", MessageBoxButtons.YesNo, MessageBoxIcon.Warning))
                    {
                        Delete();
                    }
                    break;
                case "saveButton":
                    // Saving is left to the application's Main instance.
                    Main.GetInstance().SaveExistingEdd();
                    break;                
            }
        }

        /// <summary>
        /// Adds a record only when Helpers.Forms.CheckTask yields a task, sets its task_code, adds
        /// a blank facility row alongside, makes the new row current and applies saved default
        /// values before refreshing the sections.
        /// </summary>
        private void CreateNewRow()
        {
            Task task;
            if (Helpers.Forms.CheckTask(dmFormat, out task))
            {
                DataTable safetyDataTable = dmFormat.Edd.Tables[SAFETY_TABLE_NAME];
                DataRow safetyRowNew = safetyDataTable.NewRow();

                DataTable facilityDataTable = dmFormat.Edd.Tables[FACILITY_TABLE_NAME];
                DataRow facilityRowNew = facilityDataTable.NewRow();
                
                // With a null task this stores an empty string instead of DBNull.
                safetyRowNew["task_code"] = task?.TaskCode + "";

                safetyDataTable.Rows.Add(safetyRowNew);
                facilityDataTable.Rows.Add(facilityRowNew);

                _currentSafetyRow = safetyRowNew;
                // Takes the task row from the task itself rather than through SetTaskRow.
                _currentTaskRow = task?.DataRow;
                               
                // Traverse through merged property strings and do a default setups based on previous users settings.
                List<String> propsStrList = new List<string>()
                {
                    SampleFormOptions.GetUserOption("SAFETY_PROPERTIES")
                };

                foreach (String pstring in propsStrList)
                {
                    DataSection section = null;
                    if (DataSection.ParseProperties(pstring, out section))
                    {
                        if (section.PropertyColumns != null)
                        {
                            for (int i = 0; i < section.PropertyColumns.Count; i++)
                            {
                                // Only columns whose DefaultOverride text is not empty are
                                // written, so other columns keep the new row's defaults.
                                if (!section.PropertyColumns[i].DefaultOverride.ToString().Equals(String.Empty))
                                {
                                    _currentSafetyRow[section.PropertyColumns[i].ColumnName] = section.PropertyColumns[i].DefaultOverride.ToString();
                                }
                            }
                        }
                    }
                }

                UpdateSections();               
            }
        }

        /// <summary>
        /// Removes the current safety record and moves the selection to a neighbouring row chosen
        /// by the deleted row's old position.
        /// </summary>
        private void Delete()
        {
            if (_currentSafetyRow != null)
            {
                DataTable eddDataTable = dmFormat.Edd.Tables[SAFETY_TABLE_NAME];

                // The position is taken before the delete, because the row leaves the list
                // afterwards.
                int idx = GetRows(eddDataTable).IndexOf(_currentSafetyRow);

                _currentSafetyRow.Delete();
                // AcceptChanges makes the deletion final in the table, so GetRows no longer
                // returns the row and the page total drops.
                eddDataTable.AcceptChanges();

                // With rows A, B, C: deleting B (index 1) leaves A, C and selects C; deleting C
                // (index 2) leaves A, B and selects B.
                ReassignCurrentDataRow(ref _currentSafetyRow, idx);
                SetTaskRow(_currentSafetyRow);
            }
            
            UpdateSections();
        }

        /// <summary>
        /// Reads the saved section and property strings, merges them when properties parse, and
        /// shows them in the column dialog; only OK saves both strings back, so Cancel keeps the
        /// old settings.
        /// </summary>
        private void DisplayColumnChooser(String key, String eddTableName, List<String> columnsToHide)
        {
            if (!String.IsNullOrEmpty(key) && !String.IsNullOrEmpty(eddTableName))
            {
                //Get user setting.
                String test = SampleFormOptions.GetUserOption(key);
                String properties = SampleFormOptions.GetUserOption(key + "_PROPERTIES");
                DataSection section = null;
                DataSection properSection = null;
                DataSection combinedSection = null;

                // A saved section naming a table the open data set lacks is treated like a parse
                // failure.
                if (!(DataSection.Parse(test, out section) && dmFormat.Edd.Tables.Contains(section.SectionName)))
                {
                    //Something went wrong parsing.. just set to the eddTableName string
                    section = new EDGE.CustomForms.Models.DataSection()
                    {
                        SectionName = eddTableName,
                        DisplayName = eddTableName
                    };
                }

                DataSection.ParseProperties(properties, out properSection);
                if (properSection == null)
                {
                    combinedSection = section;
                }
                else
                {
                    combinedSection = DataSection.MergeDataSections(section, properSection);
                }
                
                // Pull the saved property columns if this data section had settings written.
                DataSectionForm frm = new DataSectionForm(dmFormat, combinedSection, columnsToHide, true);
                frm.DisableRemoveButton = true;
                if (DialogResult.OK == frm.ShowDialog())
                {
                    DataSection settings = frm.Section;
                    SampleFormOptions.SetUserOption(key, settings.ToString());

                    settings = frm.Properties;
                    SampleFormOptions.SetUserOption(key + "_PROPERTIES", settings.PropertyString());
                }
            }
        }

        /// <summary>
        /// Applies the saved section string to the control again; the caller binds the row
        /// afterwards.
        /// </summary>
        private void RefreshDataSections(String sectionSettingsKey, DataSectionControl dataSectionControl)
        {
            String settings = SampleFormOptions.GetUserOption(sectionSettingsKey);
            DataSectionControl.RefreshDataSectionControl(dataSectionControl, settings);
        }

        /// <summary>
        /// Without a parsable saved setting, the control's current SectionName serves as both name
        /// and title.
        /// </summary>
        private void RefreshDataTableSections(String sectionKey, DataSectionTableControl dataSectionTableControl1)
        {
            String settings = SampleFormOptions.GetUserOption(sectionKey);
            DataSection section = null;
            if (!DataSection.Parse(settings, out section))
            {
                //Set it to something default
                section = new DataSection() { SectionName = dataSectionTableControl1.SectionName, DisplayName = dataSectionTableControl1.SectionName };
            }

            dataSectionTableControl1.SectionTitle = section.DisplayName;
            dataSectionTableControl1.DisplayColumns = section.Columns;
        }

        /// <summary>
        /// Cancelling the dropdown blocks the toolbar list menu, matching AllowCustomize being
        /// turned off in SetupForm.
        /// </summary>
        private void ultraToolbarsManager1_BeforeToolbarListDropdown(object sender, BeforeToolbarListDropdownEventArgs e)
        {
            //Disable those features
            e.Cancel = true;
        }

        private void navigationControl1_Load(object sender, EventArgs e)
        {
        }

        /// <summary>
        /// Moves to the record for the chosen page, then resolves its task and redraws; page 2
        /// gives index 1, the second non-comment row.
        /// </summary>
        private void PageNavigationControl_PageChange(object sender, NavigationControl.PageChangeEventArgs e)
        {
            DataTable dt = dmFormat.Edd.Tables[SAFETY_TABLE_NAME];

            //To get an index within rows - a.count - 1
            List<DataRow> rows = GetRows(dt);

            // The -1 is because e.pagenumber starts at 1 as a "list index".
            int index = e.PageNumber - 1;

            // ReassignCurrentDataRow leaves a null current row unchanged, so paging does nothing
            // when no record is selected.
            ReassignCurrentDataRow(ref _currentSafetyRow, index);    
        
            SetTaskRow(_currentSafetyRow);

            UpdateSections();
        }

        /// <summary>
        /// The navigator is hidden when there is at most one record.
        /// </summary>
        private void UpdatePageControl(int total, int selectedPage)
        {
            navigationControl1.PageTotal = total;

            // Pass in a valid page.
            navigationControl1.Reset(selectedPage);
            navigationControl1.Visible = (total > 1);
        }

        /// <summary>
        /// Moves dr to the row at index within the non-comment rows of dr's table: null stays null,
        /// an empty table gives null, an index in range picks that row, and otherwise a
        /// neighbouring or the first row is chosen. The index must not be negative, because Count
        /// &gt; index is then true and the list indexer throws.
        /// </summary>
        private void ReassignCurrentDataRow(ref DataRow dr, int index)
        {
            if (dr == null)
            {
                return;
            }

            List<DataRow> rows = GetRows(dr.Table);
            if (rows.Count == 0)
            {
                dr = null;
                return;
            }

            if (rows.Count > index)
            {
                dr = rows[index];
            }
            else if (rows.Count >= (index - 1) && index > 0)
            {
                dr = rows[index - 1];
            }
            else
            {
                //If we've deleted the last row.. then display the first row again.
                if (rows.Count > 0)
                {
                    dr = rows[0];
                }
                else
                {
                    dr = null;
                }
            }
        }

        /// <summary>
        /// Finds the first task row with the same task_code; single quotes are doubled for the
        /// DataTable.Select expression, so O'Neil becomes 'O''Neil'. When no task matches,
        /// _currentTaskRow keeps its previous value; only a null safety row clears it.
        /// </summary>
        private void SetTaskRow(DataRow safetyRow)
        {
            if (safetyRow != null)
            {
                String taskCode = safetyRow["task_code"].ToString();
                DataRow[] taskRows = dmFormat.Edd.Tables[TASK_TABLE_NAME].Select(String.Format("task_code = '{0}'", taskCode.Replace("'", "''")));
                if (taskRows.Count() > 0)
                {
                    _currentTaskRow = taskRows[0];
                }
            }
            else
            {

                _currentTaskRow = null;
            }
        }

        /// <summary>
        /// Only an EddTable yields rows; any other DataTable gives an empty list. Table order is
        /// kept, which page numbers and delete positions depend on.
        /// </summary>
        private List<DataRow> GetRows(DataTable dt)
        {
            List<DataRow> rows = new List<DataRow>();

            EddTable edddt = dt as EddTable;
            if (edddt != null)
            {
                //V7 format specific - skip the comment rows.
                foreach (DataRow dr in dt.Rows)
                {
                    if (!edddt.IsCommentRow(dr))
                    {
                        rows.Add(dr);
                    }
                }
            }

            return rows;
        }

        /// <summary>
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.IContainer components = null;

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        /// <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
        protected override void Dispose(bool disposing)
        {
            // Disposes the container holding the toolbar manager and print preview dialog.
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Windows Form Designer generated code

        /// <summary>
        /// Builds the toolbar with New, Save, Delete, Print and a Setup menu that holds the Safety
        /// and Task buttons; captions are set on the manager-level tools that share those keys. It
        /// also wires page changes and tool clicks to the handlers above.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            Infragistics.Win.Appearance appearance1 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance2 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinToolbars.UltraToolbar ultraToolbar1 = new Infragistics.Win.UltraWinToolbars.UltraToolbar("UltraToolbar1");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool1 = new Infragistics.Win.UltraWinToolbars.ButtonTool("newButton");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool2 = new Infragistics.Win.UltraWinToolbars.ButtonTool("saveButton");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool3 = new Infragistics.Win.UltraWinToolbars.ButtonTool("deleteButton");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool4 = new Infragistics.Win.UltraWinToolbars.ButtonTool("printButton");
            Infragistics.Win.UltraWinToolbars.PopupMenuTool popupMenuTool1 = new Infragistics.Win.UltraWinToolbars.PopupMenuTool("Setup");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool5 = new Infragistics.Win.UltraWinToolbars.ButtonTool("newButton");
            Infragistics.Win.UltraWinToolbars.PopupMenuTool popupMenuTool2 = new Infragistics.Win.UltraWinToolbars.PopupMenuTool("Setup");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool6 = new Infragistics.Win.UltraWinToolbars.ButtonTool("safetyButton");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool7 = new Infragistics.Win.UltraWinToolbars.ButtonTool("taskButton");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool8 = new Infragistics.Win.UltraWinToolbars.ButtonTool("safetyButton");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool9 = new Infragistics.Win.UltraWinToolbars.ButtonTool("saveButton");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool10 = new Infragistics.Win.UltraWinToolbars.ButtonTool("printButton");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool11 = new Infragistics.Win.UltraWinToolbars.ButtonTool("deleteButton");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool12 = new Infragistics.Win.UltraWinToolbars.ButtonTool("taskButton");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool13 = new Infragistics.Win.UltraWinToolbars.ButtonTool("facilityButton");
            this.SafetyForm_Fill_Panel = new System.Windows.Forms.Panel();
            this.flowLayoutPanel2 = new System.Windows.Forms.FlowLayoutPanel();
            this.panel1 = new System.Windows.Forms.Panel();
            this.navigationControl1 = new EDGE.CustomForms.Controls.NavigationControl();
            this.label1 = new System.Windows.Forms.Label();
            this.flowLayoutPanel1 = new System.Windows.Forms.FlowLayoutPanel();
            this.taskSectionControl = new EDGE.CustomForms.Controls.DataSectionControl();
            this.safetySectionControl = new EDGE.CustomForms.Controls.DataSectionControl();
            this._SafetyForm_Toolbars_Dock_Area_Left = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
            this.ultraToolbarsManager1 = new Infragistics.Win.UltraWinToolbars.UltraToolbarsManager(this.components);
            this._SafetyForm_Toolbars_Dock_Area_Right = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
            this._SafetyForm_Toolbars_Dock_Area_Top = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
            this._SafetyForm_Toolbars_Dock_Area_Bottom = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
            this.ultraPrintPreviewDialog1 = new Infragistics.Win.Printing.UltraPrintPreviewDialog(this.components);
            this.ucEDGEPrintDocument1 = new SyreRa.EDGE.ucEDGEPrintDocument();
            this.SafetyForm_Fill_Panel.SuspendLayout();
            this.flowLayoutPanel2.SuspendLayout();
            this.panel1.SuspendLayout();
            this.flowLayoutPanel1.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.taskSectionControl)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.safetySectionControl)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ultraToolbarsManager1)).BeginInit();
            this.SuspendLayout();
            // 
            // SafetyForm_Fill_Panel
            // 
            this.SafetyForm_Fill_Panel.AutoScroll = true;
            this.SafetyForm_Fill_Panel.BackColor = System.Drawing.SystemColors.ControlLightLight;
            this.SafetyForm_Fill_Panel.Controls.Add(this.flowLayoutPanel2);
            this.SafetyForm_Fill_Panel.Cursor = System.Windows.Forms.Cursors.Default;
            this.SafetyForm_Fill_Panel.Dock = System.Windows.Forms.DockStyle.Fill;
            this.SafetyForm_Fill_Panel.Location = new System.Drawing.Point(0, 25);
            this.SafetyForm_Fill_Panel.Name = "SafetyForm_Fill_Panel";
            this.SafetyForm_Fill_Panel.Size = new System.Drawing.Size(870, 674);
            this.SafetyForm_Fill_Panel.TabIndex = 0;
            // 
            // flowLayoutPanel2
            // 
            this.flowLayoutPanel2.AutoSize = true;
            this.flowLayoutPanel2.Controls.Add(this.panel1);
            this.flowLayoutPanel2.Controls.Add(this.flowLayoutPanel1);
            this.flowLayoutPanel2.FlowDirection = System.Windows.Forms.FlowDirection.TopDown;
            this.flowLayoutPanel2.Location = new System.Drawing.Point(0, 0);
            this.flowLayoutPanel2.Name = "flowLayoutPanel2";
            this.flowLayoutPanel2.Size = new System.Drawing.Size(819, 1055);
            this.flowLayoutPanel2.TabIndex = 2;
            // 
            // panel1
            // 
            this.panel1.Controls.Add(this.navigationControl1);
            this.panel1.Controls.Add(this.label1);
            this.panel1.Location = new System.Drawing.Point(3, 3);
            this.panel1.Name = "panel1";
            this.panel1.Size = new System.Drawing.Size(813, 49);
            this.panel1.TabIndex = 0;
            // 
            // navigationControl1
            // 
            this.navigationControl1.AutoSize = true;
            this.navigationControl1.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink;
            this.navigationControl1.Location = new System.Drawing.Point(660, 3);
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
            this.label1.Font = new System.Drawing.Font("Arial Narrow", 26.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.label1.Location = new System.Drawing.Point(339, 3);
            this.label1.Name = "label1";
            this.label1.Size = new System.Drawing.Size(175, 42);
            this.label1.TabIndex = 0;
            this.label1.Text = "Safety Form";
            // 
            // flowLayoutPanel1
            // 
            this.flowLayoutPanel1.Controls.Add(this.taskSectionControl);
            this.flowLayoutPanel1.Controls.Add(this.safetySectionControl);
            this.flowLayoutPanel1.Location = new System.Drawing.Point(3, 58);
            this.flowLayoutPanel1.Name = "flowLayoutPanel1";
            this.flowLayoutPanel1.Size = new System.Drawing.Size(813, 994);
            this.flowLayoutPanel1.TabIndex = 1;
            // 
            // taskSectionControl
            // 
            appearance1.FontData.BoldAsString = "True";
            this.taskSectionControl.Appearance = appearance1;
            this.taskSectionControl.EdgeFormat = null;
            this.taskSectionControl.ExpandedSize = new System.Drawing.Size(810, 172);
            this.taskSectionControl.Location = new System.Drawing.Point(3, 3);
            this.taskSectionControl.Name = "taskSectionControl";
            this.taskSectionControl.NoRowEventHandler = null;
            this.taskSectionControl.SectionName = null;
            this.taskSectionControl.SectionTitle = "dataSectionControl1";
            this.taskSectionControl.Size = new System.Drawing.Size(810, 172);
            this.taskSectionControl.TabIndex = 2;
            this.taskSectionControl.Text = "dataSectionControl1";
            this.taskSectionControl.VerticleControlSpacing = 28;
            // 
            // safetySectionControl
            // 
            appearance2.FontData.BoldAsString = "True";
            this.safetySectionControl.Appearance = appearance2;
            this.safetySectionControl.EdgeFormat = null;
            this.safetySectionControl.ExpandedSize = new System.Drawing.Size(810, 187);
            this.safetySectionControl.Location = new System.Drawing.Point(3, 181);
            this.safetySectionControl.Name = "safetySectionControl";
            this.safetySectionControl.NoRowEventHandler = null;
            this.safetySectionControl.SectionName = null;
            this.safetySectionControl.SectionTitle = "dataSectionControl1";
            this.safetySectionControl.Size = new System.Drawing.Size(810, 187);
            this.safetySectionControl.TabIndex = 1;
            this.safetySectionControl.Text = "dataSectionControl1";
            this.safetySectionControl.VerticleControlSpacing = 28;
            // 
            // _SafetyForm_Toolbars_Dock_Area_Left
            // 
            this._SafetyForm_Toolbars_Dock_Area_Left.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
            this._SafetyForm_Toolbars_Dock_Area_Left.BackColor = System.Drawing.SystemColors.Control;
            this._SafetyForm_Toolbars_Dock_Area_Left.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Left;
            this._SafetyForm_Toolbars_Dock_Area_Left.ForeColor = System.Drawing.SystemColors.ControlText;
            this._SafetyForm_Toolbars_Dock_Area_Left.Location = new System.Drawing.Point(0, 25);
            this._SafetyForm_Toolbars_Dock_Area_Left.Name = "_SafetyForm_Toolbars_Dock_Area_Left";
            this._SafetyForm_Toolbars_Dock_Area_Left.Size = new System.Drawing.Size(0, 674);
            this._SafetyForm_Toolbars_Dock_Area_Left.ToolbarsManager = this.ultraToolbarsManager1;
            // 
            // ultraToolbarsManager1
            // 
            this.ultraToolbarsManager1.DesignerFlags = 1;
            this.ultraToolbarsManager1.DockWithinContainer = this;
            this.ultraToolbarsManager1.DockWithinContainerBaseType = typeof(System.Windows.Forms.Form);
            ultraToolbar1.DockedColumn = 0;
            ultraToolbar1.DockedRow = 0;
            ultraToolbar1.NonInheritedTools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
            buttonTool1,
            buttonTool2,
            buttonTool3,
            buttonTool4,
            popupMenuTool1});
            ultraToolbar1.Text = "UltraToolbar1";
            this.ultraToolbarsManager1.Toolbars.AddRange(new Infragistics.Win.UltraWinToolbars.UltraToolbar[] {
            ultraToolbar1});
            buttonTool5.SharedPropsInternal.Caption = "New";
            buttonTool5.SharedPropsInternal.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.TextOnlyAlways;
            popupMenuTool2.SharedPropsInternal.Caption = "Setup";
            popupMenuTool2.SharedPropsInternal.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.TextOnlyAlways;
            popupMenuTool2.Tools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
            buttonTool6,
            buttonTool7});
            buttonTool8.SharedPropsInternal.Caption = "Safety";
            buttonTool9.SharedPropsInternal.Caption = "Save";
            buttonTool9.SharedPropsInternal.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.TextOnlyAlways;
            buttonTool10.SharedPropsInternal.Caption = "Print";
            buttonTool10.SharedPropsInternal.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.TextOnlyAlways;
            buttonTool11.SharedPropsInternal.Caption = "Delete";
            buttonTool11.SharedPropsInternal.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.TextOnlyAlways;
            buttonTool12.SharedPropsInternal.Caption = "Task";
            buttonTool13.SharedPropsInternal.Caption = "Facility";
            this.ultraToolbarsManager1.Tools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
            buttonTool5,
            popupMenuTool2,
            buttonTool8,
            buttonTool9,
            buttonTool10,
            buttonTool11,
            buttonTool12,
            buttonTool13});
            this.ultraToolbarsManager1.BeforeToolbarListDropdown += new Infragistics.Win.UltraWinToolbars.BeforeToolbarListDropdownEventHandler(this.ultraToolbarsManager1_BeforeToolbarListDropdown);
            this.ultraToolbarsManager1.ToolClick += new Infragistics.Win.UltraWinToolbars.ToolClickEventHandler(this.ultraToolbarsManager1_ToolClick);
            // 
            // _SafetyForm_Toolbars_Dock_Area_Right
            // 
            this._SafetyForm_Toolbars_Dock_Area_Right.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
            this._SafetyForm_Toolbars_Dock_Area_Right.BackColor = System.Drawing.SystemColors.Control;
            this._SafetyForm_Toolbars_Dock_Area_Right.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Right;
            this._SafetyForm_Toolbars_Dock_Area_Right.ForeColor = System.Drawing.SystemColors.ControlText;
            this._SafetyForm_Toolbars_Dock_Area_Right.Location = new System.Drawing.Point(870, 25);
            this._SafetyForm_Toolbars_Dock_Area_Right.Name = "_SafetyForm_Toolbars_Dock_Area_Right";
            this._SafetyForm_Toolbars_Dock_Area_Right.Size = new System.Drawing.Size(0, 674);
            this._SafetyForm_Toolbars_Dock_Area_Right.ToolbarsManager = this.ultraToolbarsManager1;
            // 
            // _SafetyForm_Toolbars_Dock_Area_Top
            // 
            this._SafetyForm_Toolbars_Dock_Area_Top.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
            this._SafetyForm_Toolbars_Dock_Area_Top.BackColor = System.Drawing.SystemColors.Control;
            this._SafetyForm_Toolbars_Dock_Area_Top.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Top;
            this._SafetyForm_Toolbars_Dock_Area_Top.ForeColor = System.Drawing.SystemColors.ControlText;
            this._SafetyForm_Toolbars_Dock_Area_Top.Location = new System.Drawing.Point(0, 0);
            this._SafetyForm_Toolbars_Dock_Area_Top.Name = "_SafetyForm_Toolbars_Dock_Area_Top";
            this._SafetyForm_Toolbars_Dock_Area_Top.Size = new System.Drawing.Size(870, 25);
            this._SafetyForm_Toolbars_Dock_Area_Top.ToolbarsManager = this.ultraToolbarsManager1;
            // 
            // _SafetyForm_Toolbars_Dock_Area_Bottom
            // 
            this._SafetyForm_Toolbars_Dock_Area_Bottom.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
            this._SafetyForm_Toolbars_Dock_Area_Bottom.BackColor = System.Drawing.SystemColors.Control;
            this._SafetyForm_Toolbars_Dock_Area_Bottom.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Bottom;
            this._SafetyForm_Toolbars_Dock_Area_Bottom.ForeColor = System.Drawing.SystemColors.ControlText;
            this._SafetyForm_Toolbars_Dock_Area_Bottom.Location = new System.Drawing.Point(0, 699);
            this._SafetyForm_Toolbars_Dock_Area_Bottom.Name = "_SafetyForm_Toolbars_Dock_Area_Bottom";
            this._SafetyForm_Toolbars_Dock_Area_Bottom.Size = new System.Drawing.Size(870, 0);
            this._SafetyForm_Toolbars_Dock_Area_Bottom.ToolbarsManager = this.ultraToolbarsManager1;
            // 
            // ultraPrintPreviewDialog1
            // 
            this.ultraPrintPreviewDialog1.Document = this.ucEDGEPrintDocument1;
            this.ultraPrintPreviewDialog1.Name = "ultraPrintPreviewDialog1";
            // 
            // ucEDGEPrintDocument1
            // 
            this.ucEDGEPrintDocument1.Control = this.flowLayoutPanel2;
            this.ucEDGEPrintDocument1.HorazontalPresentationValue = SyreRa.EDGE.Extra.Controls.EDGEPrintDocument.HorazontalPresentation.Center;
            this.ucEDGEPrintDocument1.IgnorePanels = true;
            this.ucEDGEPrintDocument1.PageBreakOnControl = false;
            this.ucEDGEPrintDocument1.VerticalPresentationValue = SyreRa.EDGE.Extra.Controls.EDGEPrintDocument.VerticalPresentation.Top;
            // 
            // SafetyForm
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(870, 699);
            this.Controls.Add(this.SafetyForm_Fill_Panel);
            this.Controls.Add(this._SafetyForm_Toolbars_Dock_Area_Left);
            this.Controls.Add(this._SafetyForm_Toolbars_Dock_Area_Right);
            this.Controls.Add(this._SafetyForm_Toolbars_Dock_Area_Bottom);
            this.Controls.Add(this._SafetyForm_Toolbars_Dock_Area_Top);
            this.Name = "SafetyForm";
            this.Text = "SafetyForm";
            this.SafetyForm_Fill_Panel.ResumeLayout(false);
            this.SafetyForm_Fill_Panel.PerformLayout();
            this.flowLayoutPanel2.ResumeLayout(false);
            this.panel1.ResumeLayout(false);
            this.panel1.PerformLayout();
            this.flowLayoutPanel1.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.taskSectionControl)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.safetySectionControl)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ultraToolbarsManager1)).EndInit();
            this.ResumeLayout(false);

        }

        #endregion

        private Infragistics.Win.UltraWinToolbars.UltraToolbarsManager ultraToolbarsManager1;
        private System.Windows.Forms.Panel SafetyForm_Fill_Panel;
        private Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea _SafetyForm_Toolbars_Dock_Area_Left;
        private Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea _SafetyForm_Toolbars_Dock_Area_Right;
        private Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea _SafetyForm_Toolbars_Dock_Area_Bottom;
        private Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea _SafetyForm_Toolbars_Dock_Area_Top;
        private System.Windows.Forms.Panel panel1;
        private System.Windows.Forms.Label label1;
        private System.Windows.Forms.FlowLayoutPanel flowLayoutPanel1;
        private Infragistics.Win.Printing.UltraPrintPreviewDialog ultraPrintPreviewDialog1;
        /// <summary>
        /// Draws flowLayoutPanel2 for both the preview dialog and GenerateStream in
        /// GetStreamsToPrint.
        /// </summary>
        private SyreRa.EDGE.ucEDGEPrintDocument ucEDGEPrintDocument1;
        private System.Windows.Forms.FlowLayoutPanel flowLayoutPanel2;
        /// <summary>
        /// Bound to the current safety row; ExpandControls and the column chooser act on it through
        /// its section settings.
        /// </summary>
        private EDGE.CustomForms.Controls.DataSectionControl safetySectionControl;
        private EDGE.CustomForms.Controls.DataSectionControl taskSectionControl;
        /// <summary>
        /// Its PageChange event drives PageNavigationControl_PageChange; UpdatePageControl sets its
        /// total, selected page and visibility.
        /// </summary>
        private EDGE.CustomForms.Controls.NavigationControl navigationControl1;

    }
}
