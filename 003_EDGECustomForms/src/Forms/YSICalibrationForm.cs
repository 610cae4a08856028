/*
 * Edits calibration records held in the open EDD, each made of one row in the general table plus
 * child rows in eight other tables, linked by setting each child's EDGE_parent_rowID to the
 * general row's EDGE_rowID. The host drives the form through the ITabForm handlers: once a format
 * is opened, the sections and grids are built from per-form user options, and each time an EDD
 * opens the first record is shown. DisplayData is the hub: it binds the chosen general row,
 * selects its children for the five single-record sections and the four grid sections, and updates
 * the page navigator. The _current*Row fields hold the record on screen; the toolbar handlers for
 * adding, deleting, paging and section setup read and reassign them. Section layouts, their
 * display properties and the section order are stored as strings in FormOptions user options under
 * the section keys.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Linq;
using System.Windows.Forms;
using SyreRa.EDGE;
using SyreRa.EDP;
using SyreRa.EDGE.DataAccess;
using Infragistics.Win.UltraWinToolbars;
using SyreRa.EDGE.Resources;
using Infragistics.Win.UltraWinGrid;
using Infragistics.Win.Printing;
using EDGE.CustomForms.Controls;
using SyreRa.EDGE.Forms;
using SyreRa.EDGE.Helpers;
using Infragistics.Win;
using Infragistics.Win.UltraWinGrid.ExcelExport;
using SyreRa.EDGE.Extra.Helpers;
using SyreRa.EDGE.Extra.Controls;

namespace EDGE.CustomForms.Forms
{
    public partial class YSICalibrationForm : Form, ITabForm, ITab, ITabFormDataStatus, ITabExporterLite, IFormSnapshot
    {
        /// <summary>
        /// EDD table names. The general table holds one row per record, and every other table holds
        /// child rows that point back to it through EDGE_parent_rowID.
        /// </summary>
        private const string GENERAL_TABLE_NAME = "YSIPreTripCalib_General";
        private const string COND_TABLE_NAME = "YSIPreTripCalib_SpCond";
        private const string TEMP_TABLE_NAME = "YSIPreTripCalib_Temp";
        private const string ORP_TABLE_NAME = "YSIPreTripCalib_ORP";
        private const string DO_TABLE_NAME = "YSIPreTripCalib_DO";
        private const string PH_TABLE_NAME = "YSIPreTripCalib_PH";
        private const string MANF_TABLE_NAME = "YSIPreTripCalib_MANF";
        private const string TURB_TABLE_NAME = "YSIPreTripCalib_TURB";
        private const string PRES_TABLE_NAME = "YSIPreTripCalib_PRESERVATIVE";
        /// <summary>
        /// Written into the date_hydrated column of each preset buffer row created by
        /// CreateStartingGridRows.
        /// </summary>
        private const string PROP_STRING = "";

        /// <summary>
        /// Keys under which each section's serialized DataSection layout is stored in the user
        /// options. DisplayColumnChooser also stores display properties under the same key with
        /// "_PROPERTIES" appended.
        /// </summary>
        private const string GENERAL_SECTION_KEY = "GENERAL";
        private const string EQUIP_SECTION_KEY = "EQUIP";
        private const string SPCOND_SECTION_KEY = "SPCOND";
        private const string TEMP_SECTION_KEY = "TEMP";
        private const string ORP_SECTION_KEY = "ORP";
        private const string DO_SECTION_KEY = "DO";
        private const string OPDO_SECTION_KEY = "OPDO";
        private const string OPDO2_SECTION_KEY = "OPDO2";
        private const string PRES_SECTION_KEY = "PRES";
        private const string PH_SECTION_KEY = "PH";
        private const string MANF_SECTION_KEY = "MANF";
        private const string TURB_SECTION_KEY = "TURB";
        /// <summary>
        /// User-option key for the serialized order of the section controls inside
        /// flowLayoutPanel2.
        /// </summary>
        private const string CONTROLS_ORDER_KEY = "CONTROLS_ORDER";

        /// <summary>
        /// Rows currently bound to the five single-record sections. Section setup reads them back
        /// when it rebinds a control, and DisplayData, CreateNewRows, Delete and paging reassign
        /// them.
        /// </summary>
        private DataRow _currentGeneralRow;
        private DataRow _currentcondRow;
        private DataRow _currentTempRow;
        private DataRow _currentOrpRow;
        private DataRow _currentDoRow;

        /// <summary>
        /// Set by Handler_AfterFormatOpened. Nearly every method reads dmFormat.Edd, so no other
        /// handler may run before a format has been opened.
        /// </summary>
        private Format dmFormat;
        private EDGE.CustomForms.Model.FormOptions _sampleFormOptions;
        /// <summary>
        /// Created lazily on first use from this form's runtime type, so every read and write of
        /// user options in this form goes through the same instance.
        /// </summary>
        private Model.FormOptions SampleFormOptions
        {
            get { if (_sampleFormOptions == null) { _sampleFormOptions = new Model.FormOptions(GetType()); } return _sampleFormOptions; }
            set { _sampleFormOptions = value; }
        }

        /// <summary>
        /// Tracks whether this form is the selected tab, so that the flag can be cleared when
        /// another tab is selected.
        /// </summary>
        private bool _tabSelected;

        public YSICalibrationForm()
        {
            InitializeComponent();
        }       

        #region ITabform implementation
        public void Handler_AfterEddClosed(object sender, EventArgsEdd e)
        {

        }

        /// <summary>
        /// The four grid controls receive the event first, and only after that is a record bound.
        /// The first non-comment general row is displayed; if there is none, every section is
        /// cleared and the navigator is hidden.
        /// </summary>
        public void Handler_AfterEddOpen(object sender, EventArgsEdd e)
        {
            Enabled = true;
            phSectionTableControl.AfterEddOpen(e);
            turbSectionTableControl.AfterEddOpen(e);
            manfSectionTableControl.AfterEddOpen(e);
            presSectionTableControl.AfterEddOpen(e);

            EddTable dataSet = dmFormat.Edd.Tables[GENERAL_TABLE_NAME] as EddTable;
            // The first data row is shown. With none, every section is cleared.
            if (GetRows(dataSet).Count > 0)
            {
                DisplayData(GetRows(dataSet)[0]);
            }
            else
            {
                DisplayData(null);
            }
        }

        /// <summary>
        /// dmFormat must be assigned before SetupForm, because the grid and section setup reads it.
        /// The title is replaced only when the format carries a config.
        /// </summary>
        public void Handler_AfterFormatOpened(object sender, EventArgsFormat e)
        {
            dmFormat = e.Format;
            SetupForm();
            if (e.Format.Config != null)
            {
                label1.Text = e.Format.Config.GetFormTitleCaption(Name);
            }
        }

        public void Handler_AfterLocationFilterChanged(object sender, EventArgsLocationFilter e)
        {
        }

        public void Handler_AfterLocationSelected(object sender, IApplicationComponentLocationChooser locationChooser)
        {
        }

        /// <summary>
        /// The flag is set when this form is the selected tab and cleared when another tab is
        /// chosen. Every grid control receives the resulting state on every call, selected or not.
        /// </summary>
        public void Handler_AfterTabSelected(object sender, ITabForm selectedTab)
        {
            if (selectedTab.Equals(this))
            {
                _tabSelected = true;
                if (dmFormat != null && dmFormat.Config != null)
                {
                    label1.Text = dmFormat.Config.GetFormTitleCaption(Name);
                }
            }
            else if (_tabSelected == true)
            {
                _tabSelected = false;
            }
            phSectionTableControl.Handler_AfterTabSelected(sender, selectedTab, _tabSelected);
            turbSectionTableControl.Handler_AfterTabSelected(sender, selectedTab, _tabSelected);
            manfSectionTableControl.Handler_AfterTabSelected(sender, selectedTab, _tabSelected);
            presSectionTableControl.Handler_AfterTabSelected(sender, selectedTab, _tabSelected);

        }

        public void Handler_AfterTaskFilterChanged(object sender, EventArgsTaskFilter e)
        {
        }

        /// <summary>
        /// Only the grid controls take part in this event; the single-record sections need no
        /// preparation before an EDD is opened.
        /// </summary>
        public void Handler_BeforeEddOpen(object sender, EventArgsEdd e)
        {
            phSectionTableControl.BeforeEddOpen(e);
            turbSectionTableControl.BeforeEddOpen(e);
            manfSectionTableControl.BeforeEddOpen(e);
            presSectionTableControl.BeforeEddOpen(e);
        }

        public void Handler_BeforeEddSave(object sender, EventArgsEdd e)
        {
        }

        #endregion

        #region Control Events

        /// <summary>
        /// Cancelling this event stops the toolbar manager's list of toolbars from opening.
        /// </summary>
        private void ultraToolbarsManager1_BeforeToolbarListDropdown(object sender, BeforeToolbarListDropdownEventArgs e)
        {
            e.Cancel = true;
        }

        #endregion

        #region IFormSnapshot Implementation

        /// <summary>
        /// The navigator sits inside flowLayoutPanel1, which is the control the print document
        /// renders. It is hidden for the preview, and afterwards its earlier visibility is restored
        /// rather than simply set to visible.
        /// </summary>
        public void Print()
        {
            bool navVisible = navigationControl1.Visible;
            navigationControl1.Visible = false;
            ultraPrintPreviewDialog1.ShowDialog();
            navigationControl1.Visible = navVisible;
        }

        #endregion

        #region ITabExporterLite Implementation

        public Form Form
        {
            get { return this; }
        }

        public ToolTip GetToolTip()
        {
            return null;
        }

        /// <summary>
        /// Walks the whole control tree depth first and sets Expanded on every DataSectionControl
        /// it meets, at any depth, so that collapsed sections are not cut out of a rendered page.
        /// </summary>
        private void ExpandControls(Control BaseControl, bool expand = true)
        {
            if (BaseControl is DataSectionControl)
            {
                (BaseControl as DataSectionControl).Expanded = expand;
            }
            foreach (Control c in BaseControl.Controls)
            {
                ExpandControls(c, expand);
            }
        }

        /// <summary>
        /// Renders one image stream per non-comment general row by binding each row to the form in
        /// turn; locationRow is not used. The tag is multiparameter_id, Calibration_Date and a
        /// running counter joined by underscores, for example "M1_&lt;date&gt;_0" and then
        /// "M1_&lt;date&gt;_1". The counter advances only for non-comment rows, and it advances
        /// even when no stream is produced. When the loop ends, the form is left showing the last
        /// row that was rendered.
        /// </summary>
        public List<TagMemoryStream> GetStreamsToPrint(DataRow locationRow)
        {
            List<TagMemoryStream> returnList = new List<TagMemoryStream>();
            List<DataRow> dataRows = GetTabDataRows(null, null);

            int count = 0;
            foreach (DataRow dr in dataRows)
            {
                if (dmFormat.Edd.IsCommentRow(dr) == false)
                {
                    ExpandControls(flowLayoutPanel1);
                    DisplayData(dr);
                    // The counter keeps tags distinct when two records share an id and a date.
                    string tag = string.Format("{0}_{1}_{2}", dr["multiparameter_id"], dr["Calibration_Date"].ToString(), count.ToString());
                    TagMemoryStream ms = EDGEPrintDocument.GenerateStream(edgePrintDocument1, OptionsEdge.GetInstance().EdpDefaultImageType, tag);
                    if (ms != null)
                    {
                        returnList.Add(ms);
                    }
                    count++;
                }
            }

            return returnList;
        }

        public void EvaluateErrorCounter(List<DataRow> tabRows, ref int countErrors)
        {
        }        
        
        public void EvaluateRowCounters(List<DataRow> tabRows, ref int countSpm, ref int countSpmEdd, ref int countEddAdHoc)
        {
        }
        

        /// <summary>
        /// Both parameters are ignored. Every row of the general table is returned, comment rows
        /// included, whereas GetRows filters them out.
        /// </summary>
        public List<DataRow> GetTabDataRows(List<Task> tasks, DataRow locationRow)
        {
            EddTable dataSet = dmFormat.Edd.Tables[GENERAL_TABLE_NAME] as EddTable;
            List<DataRow> returnList = new List<DataRow>();
            foreach (DataRow r in dataSet.Rows)
            {
                returnList.Add(r);
            }
            
            return returnList;
        }

        public void EnableExportToLite(LiteManager liteManager, bool enableFlag)
        {
        }

        public void Handler_Form_LiteToolbar_AddItemsToExport(object sender)
        {
        }
        #endregion

        #region Toolbar Events
        /// <summary>
        /// Dispatches on the tool key set in the designer. Each section key first opens the column
        /// chooser, then re-applies the saved layout to the control, and then either rebinds the
        /// current row (single-record sections) or recomputes the height (grid sections). Any other
        /// key, including the test, DO2, DO3 and equipment tools, does nothing here.
        /// </summary>
        private void ultraToolbarsManager1_ToolClick(object sender, ToolClickEventArgs e)
        {
            String key = e.Tool.Key;
            switch (key)
            {
                case "addButton":
                    CreateNewRows();
                    break;
                case "saveButton":
                    Main.GetInstance().SaveExistingEdd();
                    break;
                case "deleteButton":
                    // The record is removed only when the user answers Yes.
                    if (DialogResult.Yes == MessageBox.Show(this, "Deleting record.", "Are you sure?", MessageBoxButtons.YesNo, MessageBoxIcon.Warning))
                    {
                        Delete();
                    }
                    break;
                case "printButton":
                    Print();
                    break;
                case "maxButton":
                    Main.GetInstance().MaximizeRestore();
                    break;
                case "generalSection":
                    // EDGE_rowID is hidden from the general chooser, and EDGE_parent_rowID from
                    // each child chooser, so the link columns cannot be picked for display.
                    DisplayColumnChooser(GENERAL_SECTION_KEY, GENERAL_TABLE_NAME, new List<string>(){"EDGE_rowID"});
                    RefreshDataSections(GENERAL_SECTION_KEY, generalSectionControl);
                    generalSectionControl.UpdateForRecord(_currentGeneralRow);
                    break;
                case "spCondSection":
                    DisplayColumnChooser(SPCOND_SECTION_KEY, COND_TABLE_NAME, new List<string>() { "EDGE_parent_rowID"});
                    RefreshDataSections(SPCOND_SECTION_KEY, condSectionControl);
                    condSectionControl.UpdateForRecord(_currentcondRow);
                    break;
                case "tempSectionKey":
                    DisplayColumnChooser(TEMP_SECTION_KEY, TEMP_TABLE_NAME, new List<string>() { "EDGE_parent_rowID" });
                    RefreshDataSections(TEMP_SECTION_KEY, tempSectionControl);
                    tempSectionControl.UpdateForRecord(_currentTempRow);
                    break;
                case "ORPSection":
                    DisplayColumnChooser(ORP_SECTION_KEY, ORP_TABLE_NAME, new List<string>() { "EDGE_parent_rowID" });
                    RefreshDataSections(ORP_SECTION_KEY, orpSectionControl);
                    orpSectionControl.UpdateForRecord(_currentOrpRow);
                    break;
                case "presSection":
                    DisplayColumnChooser(PRES_SECTION_KEY, PRES_TABLE_NAME, new List<string>() { "EDGE_parent_rowID" });
                    RefreshDataTableSections(PRES_SECTION_KEY, presSectionTableControl);
                    presSectionTableControl.RefreshHeight();
                    break;
                case "DOSection":
                    DisplayColumnChooser(DO_SECTION_KEY, DO_TABLE_NAME, new List<string>() { "EDGE_parent_rowID" });
                    RefreshDataSections(DO_SECTION_KEY, doSectionControl);
                    doSectionControl.UpdateForRecord(_currentDoRow);
                    break;
                case "PHSection":
                    DisplayColumnChooser(PH_SECTION_KEY, PH_TABLE_NAME, new List<string>() { "EDGE_parent_rowID" });
                    RefreshDataTableSections(PH_SECTION_KEY, phSectionTableControl);
                    phSectionTableControl.RefreshHeight();
                    break;
                case "turbSection":
                    DisplayColumnChooser(TURB_SECTION_KEY, TURB_TABLE_NAME, new List<string>() { "EDGE_parent_rowID" });
                    RefreshDataTableSections(TURB_SECTION_KEY, turbSectionTableControl);
                    turbSectionTableControl.RefreshHeight();
                    break;
                case "manfSection":
                    DisplayColumnChooser(MANF_SECTION_KEY, MANF_TABLE_NAME, new List<string>() { "EDGE_parent_rowID" });
                    RefreshDataTableSections(MANF_SECTION_KEY, manfSectionTableControl);
                    manfSectionTableControl.RefreshHeight();
                    break;
                // Whatever order string the dialog returns through its out parameter is stored, so
                // the next SetupForm call restores this order.
                case "sections_order":
                    string finalConfig = string.Empty;
                    Dialogs.ControlOrderDialog.Show(this, flowLayoutPanel2, out finalConfig);
                    SampleFormOptions.SetUserOption(CONTROLS_ORDER_KEY, finalConfig);

                    break;
                default:
                    break;
            }
        }
        #endregion

        /// <summary>
        /// Builds the grids first and the single-record sections second. It then applies the stored
        /// section order to flowLayoutPanel2 and stores the normalized order that SetupFormOrder
        /// returns, so the next load starts from a valid value.
        /// </summary>
        private void SetupForm()
        {
            SetupGrids();

            // None of the five single-record sections requires a system location code.
            condSectionControl.isSysLocCodeRequired = false;
            doSectionControl.isSysLocCodeRequired = false;
            generalSectionControl.isSysLocCodeRequired = false;
            tempSectionControl.isSysLocCodeRequired = false;
            orpSectionControl.isSysLocCodeRequired = false;

            SetupSections(dmFormat);

            var order = SampleFormOptions.GetUserOption(CONTROLS_ORDER_KEY);
            order = Dialogs.ControlOrderDialog.SetupFormOrder(flowLayoutPanel2, order);//used to setup the form layout

            SampleFormOptions.SetUserOption(CONTROLS_ORDER_KEY, order);
        }

        private void SetupGrids()
        {
            SetupGridSection(dmFormat, PH_SECTION_KEY, PH_TABLE_NAME, phSectionTableControl);
            SetupGridSection(dmFormat, TURB_SECTION_KEY, TURB_TABLE_NAME, turbSectionTableControl);
            SetupGridSection(dmFormat, MANF_SECTION_KEY, MANF_TABLE_NAME, manfSectionTableControl);
            SetupGridSection(dmFormat, PRES_SECTION_KEY, PRES_TABLE_NAME, presSectionTableControl);
        }

        private void SetupSections(Format format)
        {
            SetupDataSection(format, GENERAL_SECTION_KEY, GENERAL_TABLE_NAME, generalSectionControl);
            SetupDataSection(format, SPCOND_SECTION_KEY, COND_TABLE_NAME, condSectionControl);
            SetupDataSection(format, TEMP_SECTION_KEY, TEMP_TABLE_NAME, tempSectionControl);
            SetupDataSection(format, ORP_SECTION_KEY, ORP_TABLE_NAME, orpSectionControl);
            SetupDataSection(format, DO_SECTION_KEY, DO_TABLE_NAME, doSectionControl);
            
        }

        /// <summary>
        /// Applies the stored layout for one single-record section. The no-row handler is optional:
        /// only when a caller passes one is it attached and the control set up a second time with
        /// SetupControl(false).
        /// </summary>
        private void SetupDataSection(
            Format format,
            string sectionSettingsKey,
            string eddSectionName,
            DataSectionControl dataSectionControl,
            IControlRowBinder.NoRowPresentForDataEntryEventHandler noRowEventHandler = null)
        {
            var sampleSection = SampleFormOptions.GetUserOption(sectionSettingsKey);
            DataSectionControl.SetupDataSectionControl(dataSectionControl, format, eddSectionName, sampleSection);
            if (noRowEventHandler != null)
            {
                dataSectionControl.NoRowEventHandler = noRowEventHandler;
                dataSectionControl.SetupControl(false);
            }
        }

        /// <summary>
        /// When the stored layout does not parse, the whole EDD table is used, with its own name as
        /// the title. The properties are assigned before SetupControl so that the control builds
        /// its grid from them.
        /// </summary>
        private void SetupGridSection(
            Format format,
            string sectionSettingsKey,
            string eddSectionName,
            DataSectionTableControl dataSectionTableControl)
        {
            var sampleSection = SampleFormOptions.GetUserOption(sectionSettingsKey);

            Models.DataSection section;
            if (!EDGE.CustomForms.Models.DataSection.Parse(sampleSection, out section))
            {
                section = new Models.DataSection() { SectionName = eddSectionName, DisplayName = eddSectionName };
            }

            dataSectionTableControl.EdgeFormat = dmFormat;
            dataSectionTableControl.SectionName = section.SectionName;
            dataSectionTableControl.SectionTitle = section.DisplayName;
            dataSectionTableControl.DisplayColumns = section.Columns;

            dataSectionTableControl.SetupControl();
        }

        /// <summary>
        /// Convenience overload that hides no columns.
        /// </summary>
        private void DisplayColumnChooser(string key, string eddTableName)
        {
            DisplayColumnChooser(key, eddTableName, new List<string>());
        }

        /// <summary>
        /// Opens the section editor on the stored layout merged with the stored display properties.
        /// On OK it saves two strings: the chosen layout under key and the chosen properties under
        /// key plus "_PROPERTIES". On cancel nothing is saved.
        /// </summary>
        private void DisplayColumnChooser(string key, string eddTableName, List<string> columnsToHide)
        {
            //when the key or table name is blank or empty just return
            if(string.IsNullOrEmpty(key) || string.IsNullOrEmpty(eddTableName))
            {
                return;
            }

            var userSectionString = SampleFormOptions.GetUserOption(key);
            var userProperties = SampleFormOptions.GetUserOption(key + "_PROPERTIES");

            Models.DataSection orgSection = null;
            Models.DataSection userSection = null;
            Models.DataSection dialogSection = null;

            //parses the sample's setting for how to layout and falls back to the whole table if the section doesn't exist on the form.
            if (!Models.DataSection.Parse(userSectionString, out orgSection) || !dmFormat.Edd.Tables.Contains(orgSection.SectionName))
            {
                orgSection = new Models.DataSection() { SectionName = eddTableName, DisplayName = eddTableName };
            }

            //parse what the user settings were when or if the user made no changes to the config this will be empty
            Models.DataSection.ParseProperties(userProperties, out userSection);

            //when there are no user settings display the orginial
            if (userSection == null)
            {
                dialogSection = orgSection;
            }
            else //otherwise merge them together
            {
                dialogSection = Models.DataSection.MergeDataSections(orgSection, userSection);
            }

            // The final true argument and DisableRemoveButton are passed as they stand. The hidden
            // columns list keeps the link columns out of the chooser.
            var chooserForm = new DataSectionForm(dmFormat, dialogSection, columnsToHide, true);
            chooserForm.DisableRemoveButton = true;
            if (DialogResult.OK == chooserForm.ShowDialog())
            {
                Models.DataSection section = chooserForm.Section;
                //save the users normolized desired state of the form filtering data sections to what they want and didn't want.
                SampleFormOptions.SetUserOption(key, section.ToString());

                //save the users properities for which ui options they wish to display.
                section = chooserForm.Properties;
                SampleFormOptions.SetUserOption(key + "_PROPERTIES", section.PropertyString());
            }
        }

        /// <summary>
        /// Re-applies the stored layout string to a single-record section. Callers rebind the
        /// current row afterwards.
        /// </summary>
        private void RefreshDataSections(string sectionSettingsKey, DataSectionControl dataSectionControl)
        {
            var userSection = SampleFormOptions.GetUserOption(sectionSettingsKey);
            DataSectionControl.RefreshDataSectionControl(dataSectionControl, userSection);
        }

        /// <summary>
        /// Updates only the title and the columns of an already built grid; SetupControl is not
        /// called again. When the stored layout does not parse, the control's current section name
        /// serves as both name and title. Callers follow this with RefreshHeight.
        /// </summary>
        private void RefreshDataTableSections(string sectionKey, DataSectionTableControl dataSectionTableControl1)
        {
            var userSection = SampleFormOptions.GetUserOption(sectionKey);

            Models.DataSection section;
            if (!EDGE.CustomForms.Models.DataSection.Parse(userSection, out section))
            {
                section = new Models.DataSection() { SectionName = dataSectionTableControl1.SectionName, DisplayName = dataSectionTableControl1.SectionName };
            }

            dataSectionTableControl1.SectionTitle = section.DisplayName;
            dataSectionTableControl1.DisplayColumns = section.Columns;
        }

        /// <summary>
        /// Seeds the child grids for a new record with preset rows, all linked to edgeID: three pH
        /// rows for buffers 4, 7 and 10 with fixed range and label text, five buffer and solution
        /// rows, five turbidity rows (the first two with Gelex_post_cal filled in) and five empty
        /// preservative rows. Within each table the rows appear in the order they are added.
        /// </summary>
        void CreateStartingGridRows(string edgeID)
        {
            DataTable phDataTable = dmFormat.Edd.Tables[PH_TABLE_NAME];
            DataTable buffersTable = dmFormat.Edd.Tables[MANF_TABLE_NAME];
            DataTable turbidityTable = dmFormat.Edd.Tables[TURB_TABLE_NAME];
            DataTable presTable = dmFormat.Edd.Tables[PRES_TABLE_NAME];

            DataRow dr1 = phDataTable.NewRow();
            dr1["buffer_ph"] = 4;
            dr1["range"] = "+127 to +227";
            dr1["span_range"] = "165-180";
            dr1["custom_field_1"] = "A=";
            dr1["custom_field_2"] = "A-B=";
            dr1["EDGE_parent_rowID"] = edgeID;

            DataRow dr2 = phDataTable.NewRow();
            dr2["buffer_ph"] = 7;
            dr2["range"] = "-50 to +50";
            dr2["span_range"] = "165-180";
            dr2["custom_field_1"] = "B=";
            dr2["custom_field_2"] = "B-C=";
            dr2["EDGE_parent_rowID"] = edgeID;
            
            DataRow dr3 = phDataTable.NewRow();
            dr3["buffer_ph"] = 10;
            dr3["range"] = "-227 to -127";
            dr3["span_range"] = "----";
            dr3["span"] = "----";
            dr3["custom_field_1"] = "C=";
            dr3["custom_field_2"] = "----";
            dr3["EDGE_parent_rowID"] = edgeID;

            DataRow drb1 = buffersTable.NewRow();
            drb1["Field"] = "pH 4 buffer";
            drb1["date_hydrated"] = PROP_STRING;
            drb1["EDGE_parent_rowID"] = edgeID;

            DataRow drb2 = buffersTable.NewRow();
            drb2["Field"] = "pH 7 buffer";
            drb2["date_hydrated"] = PROP_STRING;
            drb2["EDGE_parent_rowID"] = edgeID;

            DataRow drb3 = buffersTable.NewRow();
            drb3["Field"] = "pH 10 buffer";
            drb3["date_hydrated"] = PROP_STRING;
            drb3["EDGE_parent_rowID"] = edgeID;

            DataRow drb4 = buffersTable.NewRow();
            drb4["Field"] = "Sp Cond Solution";
            drb4["date_hydrated"] = PROP_STRING;
            drb4["EDGE_parent_rowID"] = edgeID;

            DataRow drb5 = buffersTable.NewRow();
            drb5["Field"] = "Zobell Solution";
            drb5["date_hydrated"] = PROP_STRING;
            drb5["EDGE_parent_rowID"] = edgeID;


            DataRow dr4 = turbidityTable.NewRow();
            dr4["Field"] = "Primary Calibration Standards Expiration Date";
            dr4["Gelex_post_cal"] = "----";
            dr4["EDGE_parent_rowID"] = edgeID;

            DataRow dr5 = turbidityTable.NewRow();
            dr5["Field"] = "Date of Primary Calibration";
            dr5["Gelex_post_cal"] = "----";
            dr5["EDGE_parent_rowID"] = edgeID;

            DataRow dr6 = turbidityTable.NewRow();
            dr6["Field"] = "Gelex Assigned Value (1)";
            dr6["EDGE_parent_rowID"] = edgeID;

            DataRow dr7 = turbidityTable.NewRow();
            dr7["Field"] = "Gelex Assigned Value (2)";
            dr7["EDGE_parent_rowID"] = edgeID;

            DataRow dr8 = turbidityTable.NewRow();
            dr8["Field"] = "Gelex Assigned Value (3)";
            dr8["EDGE_parent_rowID"] = edgeID;

            DataRow dr9 = presTable.NewRow();
            dr9["EDGE_parent_rowID"] = edgeID;

            DataRow dr10 = presTable.NewRow();
            dr10["EDGE_parent_rowID"] = edgeID;

            DataRow dr11 = presTable.NewRow();
            dr11["EDGE_parent_rowID"] = edgeID;

            DataRow dr12 = presTable.NewRow();
            dr12["EDGE_parent_rowID"] = edgeID;

            DataRow dr13 = presTable.NewRow();
            dr13["EDGE_parent_rowID"] = edgeID;

            // Every row is filled in before it is added, so each appears in its table already
            // linked to its parent.
            presTable.Rows.Add(dr9);
            presTable.Rows.Add(dr10);
            presTable.Rows.Add(dr11);
            presTable.Rows.Add(dr12);
            presTable.Rows.Add(dr13);

            phDataTable.Rows.Add(dr1);
            phDataTable.Rows.Add(dr2);
            phDataTable.Rows.Add(dr3);
            buffersTable.Rows.Add(drb1);
            buffersTable.Rows.Add(drb2);
            buffersTable.Rows.Add(drb3);
            buffersTable.Rows.Add(drb4);
            buffersTable.Rows.Add(drb5);
            turbidityTable.Rows.Add(dr4);
            turbidityTable.Rows.Add(dr5);
            turbidityTable.Rows.Add(dr6);
            turbidityTable.Rows.Add(dr7);
            turbidityTable.Rows.Add(dr8);
        }

        /// <summary>
        /// Adds one row to each of the five single-record tables and makes those rows current. The
        /// general row receives its ID, each child copies that ID into EDGE_parent_rowID, the grid
        /// rows are seeded, and the new record is displayed, which also moves the navigator to it.
        /// </summary>
        private void CreateNewRows()
        {      
            DataTable generalDataTable = dmFormat.Edd.Tables[GENERAL_TABLE_NAME];
            DataTable condDataTable = dmFormat.Edd.Tables[COND_TABLE_NAME];
            DataTable tempDataTable = dmFormat.Edd.Tables[TEMP_TABLE_NAME];
            DataTable orpDataTable = dmFormat.Edd.Tables[ORP_TABLE_NAME];
            DataTable doDataTable = dmFormat.Edd.Tables[DO_TABLE_NAME];
            

            DataRow drg = _currentGeneralRow = generalDataTable.NewRow();
            generalDataTable.Rows.Add(drg);

            DataRow drc = _currentcondRow = condDataTable.NewRow();
            condDataTable.Rows.Add(drc);

            DataRow drt = _currentTempRow = tempDataTable.NewRow();
            tempDataTable.Rows.Add(drt);

            DataRow dro = _currentOrpRow = orpDataTable.NewRow();
            orpDataTable.Rows.Add(dro);

            DataRow drd = _currentDoRow = doDataTable.NewRow();
            doDataTable.Rows.Add(drd);

            // Must run before the children are linked, because the next lines and
            // CreateStartingGridRows read the general row's EDGE_rowID.
            DataRowHelper.SetRowID(ref drg);

            drc["EDGE_parent_rowID"] = drg["EDGE_rowID"];
            drt["EDGE_parent_rowID"] = drg["EDGE_rowID"];
            dro["EDGE_parent_rowID"] = drg["EDGE_rowID"];
            drd["EDGE_parent_rowID"] = drg["EDGE_rowID"];
            
            CreateStartingGridRows(drg["EDGE_rowID"].ToString());

            DisplayData(drg);

        }

        /// <summary>
        /// Binds one record, or clears everything when passed null, and then resizes the four grids
        /// in either case. The page shown is the row's position in the non-comment general rows
        /// plus one: the third of five rows gives UpdatePageControl(5, 3).
        /// </summary>
        private void DisplayData(DataRow generalRowToDisplay)
        {
            if (generalRowToDisplay != null)
            {

                generalSectionControl.UpdateForRecord(generalRowToDisplay);

                // An empty ID leaves gaugeID empty, so the filters below match only children whose
                // parent ID equals the empty string.
                string gaugeID = string.Empty;
                if (!string.IsNullOrEmpty(generalRowToDisplay["EDGE_rowID"].ToString()))
                {
                    gaugeID = generalRowToDisplay["EDGE_rowID"].ToString();
                }

                DataTable generalDataTable = dmFormat.Edd.Tables[GENERAL_TABLE_NAME];
                DataTable condDataTable = dmFormat.Edd.Tables[COND_TABLE_NAME];
                DataTable tempDataTable = dmFormat.Edd.Tables[TEMP_TABLE_NAME];
                DataTable orpDataTable = dmFormat.Edd.Tables[ORP_TABLE_NAME];
                DataTable doDataTable = dmFormat.Edd.Tables[DO_TABLE_NAME];
                DataTable phDataTable = dmFormat.Edd.Tables[PH_TABLE_NAME];
                DataTable turbDataTable = dmFormat.Edd.Tables[TURB_TABLE_NAME];
                DataTable manfDataTable = dmFormat.Edd.Tables[MANF_TABLE_NAME];
                DataTable presDataTable = dmFormat.Edd.Tables[PRES_TABLE_NAME];

                // The row ID is placed inside single quotes in a DataTable.Select expression, so
                // each array holds every child row of this record in that table.
                DataRow[] condData = condDataTable.Select(string.Format("EDGE_parent_rowID = '{0}'", gaugeID));
                DataRow[] tempData = tempDataTable.Select(string.Format("EDGE_parent_rowID = '{0}'", gaugeID));
                DataRow[] orpData = orpDataTable.Select(string.Format("EDGE_parent_rowID = '{0}'", gaugeID));
                DataRow[] doData = doDataTable.Select(string.Format("EDGE_parent_rowID = '{0}'", gaugeID));
                DataRow[] phData = phDataTable.Select(string.Format("EDGE_parent_rowID = '{0}'", gaugeID));
                DataRow[] turbData = turbDataTable.Select(string.Format("EDGE_parent_rowID = '{0}'", gaugeID));
                DataRow[] manfData = manfDataTable.Select(string.Format("EDGE_parent_rowID = '{0}'", gaugeID));
                DataRow[] presData = presDataTable.Select(string.Format("EDGE_parent_rowID = '{0}'", gaugeID));             

                // Set before the children are bound so that later section refreshes rebind this
                // record.
                _currentGeneralRow = generalRowToDisplay;

                // Each single-record section shows the first matching child, or is cleared when
                // there is none, and the matching _current*Row field follows.
                UpdateRecordForControls(condSectionControl, condData, ref _currentcondRow);
                UpdateRecordForControls(tempSectionControl, tempData, ref _currentTempRow);
                UpdateRecordForControls(orpSectionControl, orpData, ref _currentOrpRow);
                UpdateRecordForControls(doSectionControl, doData, ref _currentDoRow);

                // A grid shows every matching row. Only the pH grid autosizes its columns
                // afterwards.
                phSectionTableControl.UpdateForRecords(phData.ToList(), "EDGE_parent_rowID");
                phSectionTableControl.Grid.DisplayLayout.PerformAutoResizeColumns(true, PerformAutoSizeType.None, true);                
                turbSectionTableControl.UpdateForRecords(turbData.ToList(), "EDGE_parent_rowID");
                manfSectionTableControl.UpdateForRecords(manfData.ToList(), "EDGE_parent_rowID");
                presSectionTableControl.UpdateForRecords(presData.ToList(), "EDGE_parent_rowID");

                List<DataRow> generalRows = GetRows(generalDataTable);
                UpdatePageControl(generalRows.Count, generalRows.IndexOf(generalRowToDisplay) + 1);
            }
            else
            {
                generalSectionControl.UpdateForRecord(null);
                condSectionControl.UpdateForRecord(null);
                tempSectionControl.UpdateForRecord(null);
                orpSectionControl.UpdateForRecord(null);
                doSectionControl.UpdateForRecord(null);
                phSectionTableControl.UpdateForRecord(null, "EDGE_parent_rowID");
                turbSectionTableControl.UpdateForRecord(null, "EDGE_parent_rowID");
                manfSectionTableControl.UpdateForRecord(null, "EDGE_parent_rowID");
                presSectionTableControl.UpdateForRecord(null, "EDGE_parent_rowID");

                // A total of 0 hides the navigator.
                UpdatePageControl(0, 1);
            }
            phSectionTableControl.RefreshHeight();
            turbSectionTableControl.RefreshHeight();
            manfSectionTableControl.RefreshHeight();
            presSectionTableControl.RefreshHeight();
        }


        /// <summary>
        /// Returns the rows of an EddTable that are not comment rows, in table order. Any table
        /// that is not an EddTable produces an empty list.
        /// </summary>
        List<DataRow> GetRows(DataTable dt)
        {
            List<DataRow> returnList = new List<DataRow>();
            EddTable eddtable = dt as EddTable;
            if (eddtable != null)
            {
                foreach (DataRow dr in dt.Rows)
                {
                    if (eddtable.IsCommentRow(dr) == false)
                    {
                        returnList.Add(dr);
                    }
                }
            }
            return returnList;
        }

        /// <summary>
        /// Binds every given row to the grid, or clears it when the list is empty. The
        /// currentDataRow parameter is passed by value.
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
        /// Binds the first of the rows, or null when there are none, and writes the same row back
        /// through ref so that the caller's current-row field matches the control.
        /// </summary>
        private void UpdateRecordForControls(DataSectionControl control, DataRow[] drs, ref DataRow currentDataRow)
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
        /// Rebinds the five single-record sections from the stored current rows without querying
        /// the tables again.
        /// </summary>
        private void UpdateDataSections()
        {
            generalSectionControl.UpdateForRecord(_currentGeneralRow);
            condSectionControl.UpdateForRecord(_currentcondRow);
            tempSectionControl.UpdateForRecord(_currentTempRow);
            orpSectionControl.UpdateForRecord(_currentOrpRow);
            doSectionControl.UpdateForRecord(_currentDoRow);
        }

        /// <summary>
        /// Returns the column names of the stored layout for a section, or an empty list when that
        /// layout does not parse.
        /// </summary>
        private List<string> GetVisableColumns(string sectionKey)
        {
            List<string> returnList = new List<string>();
            var userSectionString = SampleFormOptions.GetUserOption(sectionKey);
            Models.DataSection userSection = null;

            if (EDGE.CustomForms.Models.DataSection.Parse(userSectionString, out userSection))
            {
                returnList = userSection.Columns.Select(x => x.ColumnName).ToList();
            }

            return returnList;
        }

        /// <summary>
        /// Deletes the displayed record and then selects a neighbouring one. Every child row linked
        /// to it is deleted and committed first, then the general row itself. The current rows are
        /// reassigned by the old position: with three records, deleting the second makes the old
        /// third record current at index 1, and deleting the last moves back to the new last
        /// record.
        /// </summary>
        private void Delete()
        {
            if (_currentGeneralRow != null)
            {
                DataTable generalDataTable = dmFormat.Edd.Tables[GENERAL_TABLE_NAME];
                List<DataRow> rows = GetRows(generalDataTable);
                // The position is taken from the non-comment list before deletion, because it is
                // used afterwards to pick the next record.
                int index = rows.IndexOf(_currentGeneralRow);
                string temp = _currentGeneralRow["EDGE_rowID"].ToString();

                DataTable condDataTable = dmFormat.Edd.Tables[COND_TABLE_NAME];
                DataTable tempDataTable = dmFormat.Edd.Tables[TEMP_TABLE_NAME];
                DataTable orpDataTable = dmFormat.Edd.Tables[ORP_TABLE_NAME];
                DataTable doDataTable = dmFormat.Edd.Tables[DO_TABLE_NAME];
                DataTable phDataTable = dmFormat.Edd.Tables[PH_TABLE_NAME];
                DataTable turbDataTable = dmFormat.Edd.Tables[TURB_TABLE_NAME];
                DataTable manfDataTable = dmFormat.Edd.Tables[MANF_TABLE_NAME];
                DataTable presDataTable = dmFormat.Edd.Tables[PRES_TABLE_NAME];

                DataRow[] condData = condDataTable.Select(string.Format("EDGE_parent_rowID = '{0}'", temp));
                DataRow[] tempData = tempDataTable.Select(string.Format("EDGE_parent_rowID = '{0}'", temp));
                DataRow[] orpData = orpDataTable.Select(string.Format("EDGE_parent_rowID = '{0}'", temp));
                DataRow[] doData = doDataTable.Select(string.Format("EDGE_parent_rowID = '{0}'", temp));
                DataRow[] phData = phDataTable.Select(string.Format("EDGE_parent_rowID = '{0}'", temp));
                DataRow[] turbData = turbDataTable.Select(string.Format("EDGE_parent_rowID = '{0}'", temp));
                DataRow[] manfData = manfDataTable.Select(string.Format("EDGE_parent_rowID = '{0}'", temp));
                DataRow[] presData = presDataTable.Select(string.Format("EDGE_parent_rowID = '{0}'", temp));

                DeleteHelper(condData);
                DeleteHelper(tempData);
                DeleteHelper(orpData);
                DeleteHelper(doData);
                DeleteHelper(phData);
                DeleteHelper(turbData);
                DeleteHelper(manfData);
                DeleteHelper(presData);

                // Delete followed by AcceptChanges removes the row from the table outright rather
                // than leaving it marked as deleted.
                _currentGeneralRow.Delete();
                generalDataTable.AcceptChanges();

                ReassignCurrentDataRow(ref _currentGeneralRow, index);
                ReassignCurrentDataRow(ref _currentcondRow, index);
                ReassignCurrentDataRow(ref _currentTempRow, index);
                ReassignCurrentDataRow(ref _currentOrpRow, index);
                ReassignCurrentDataRow(ref _currentDoRow, index);

                // DisplayData rebinds the child sections from the chosen general row, so the child
                // reassignments above only last until this call.
                rows = GetRows(generalDataTable);
                if (rows.Count == 0)
                {
                    DisplayData(null);
                }
                else if (rows.Count >= index)
                {
                    DisplayData(_currentGeneralRow);
                }
                else
                {
                    DisplayData(null);
                }
            }
        }

        /// <summary>
        /// Deletes every given row and commits them through the table of the first row; an empty
        /// array does nothing. All rows must come from one table, as the Select calls in Delete
        /// guarantee.
        /// </summary>
        private void DeleteHelper(DataRow[] drs)
        {
            if (drs.Count() > 0)
            {
                foreach (DataRow dr in drs)
                {
                    dr.Delete();
                }
                drs[0].Table.AcceptChanges();
            }
        }

        /// <summary>
        /// Chooses the row at index in the row's own table among non-comment rows, otherwise the
        /// row just before it, otherwise the first row, and null when the table has no rows left.
        /// For example, with 2 rows: index 1 picks rows[1], and index 2 picks rows[1] through the
        /// index - 1 branch. A null input stays null.
        /// </summary>
        private void ReassignCurrentDataRow(ref DataRow dr, int index)
        {
            if(dr == null)
            {
                return;
            }
            List<DataRow> rows = GetRows(dr.Table);
            if (rows.Count == 0)
            {
                dr = null;
            }
            else if (rows.Count > index)
            {
                dr = rows[index];
            }
            else if (rows.Count > index - 1 && index > 0)
            {
                dr = rows[index - 1];
            }
            else if (rows.Count > 0)
            {
                dr = rows[0];
            }
            else
            {
                dr = null;
            }
        }

        private void navigationControl1_Load(object sender, EventArgs e)
        {

        }

        /// <summary>
        /// The page number is one-based, so page 1 selects row 0 among the non-comment general
        /// rows. The child rows are reassigned by the same index, and DisplayData then rebinds them
        /// from the selected record.
        /// </summary>
        private void PageNavigationControl_PageChange(object sender, NavigationControl.PageChangeEventArgs e)
        {
            DataTable generalDataTable = dmFormat.Edd.Tables[GENERAL_TABLE_NAME];
            List<DataRow> rows = GetRows(generalDataTable);

            int index = e.PageNumber - 1;

            ReassignCurrentDataRow(ref _currentcondRow, index);
            ReassignCurrentDataRow(ref _currentTempRow, index);
            ReassignCurrentDataRow(ref _currentOrpRow, index);
            ReassignCurrentDataRow(ref _currentDoRow, index);

            DisplayData(rows[index]);
        }

        /// <summary>
        /// Resets the navigator to the given page. The navigator is shown only when there is more
        /// than one record; with 0 or 1 it is hidden.
        /// </summary>
        private void UpdatePageControl(int total, int selectedPage)
        {
            navigationControl1.PageTotal = total;
            navigationControl1.Reset(selectedPage);

            if (total > 1)
            {
                navigationControl1.Visible = true;
            }
            else
            {
                navigationControl1.Visible = false;
            }
        }

    }
}
