/*
 * Lets the user edit multi-location field sample rows held in the EDD of the current Format,
 * keeping each one linked to a companion field sample row. The host must call
 * Handler_AfterFormatOpened first: it stores the format and builds the sections, grid and
 * signatures from saved user options, and most later handlers read _edgeFormat. While this tab is
 * selected, the form listens to row and column changes on the multi sample table. New or edited
 * rows are mirrored into TABLE_FIELD_SAMPLE through the parent and row id columns. UpdateForm
 * picks an active sample row and drives the grid, buttons, general sections and signatures from
 * it.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;
using SyreRa.EDGE;
using SyreRa.EDGE.Data;
using SyreRa.EDGE.Forms;
using EDGE.CustomForms.Forms.Dialogs;
using EDGE.CustomForms.Helpers;
using Infragistics.Win;
using Infragistics.Win.UltraWinGrid;
using Infragistics.Win.UltraWinToolbars;
using EDGE.CustomForms.Model;
using EDGE.CustomForms.Controls;

namespace EDGE.CustomForms.Forms
{
    public partial class SampleTableForm : Form, ITabForm, ITab, ITabFormDataStatus, IFormSnapshot
    {
        #region Constants

        /// <summary>
        /// TABLE_SAMPLE_MULTI feeds the grid and the sample section, and TABLE_FIELD_SAMPLE holds
        /// the linked rows. SPM_SAMPLE_TABLE is used when the multi table has no usable row, and
        /// when a new row needs matching SPM values.
        /// </summary>
        private const string TABLE_SAMPLE_MULTI = "FieldSample_MultiLocation";
        private const string TABLE_LOCATION = "Location_v1";
        private const string TABLE_FACILITY = "Facility_ReadOnly";
        private const string TABLE_FIELD_SAMPLE = "FieldSample_v1";
        private const string SPM_SAMPLE_TABLE = "SampleSPM_v1";

        private const string COLUMN_TASK = "task_code";
        private const string COLUMN_SAMPLER = "sampler";
        private const string COLUMN_COMPANY_CODE = "sampling_company_code";
        private const string COLUMN_MEASURED_DATE = "measurement_date";
        private const string COLUMN_SAMPLE_DATE = "sample_date";
        private const string COLUMN_STATUS_MESSAGE = "status_message";
        private const string COLUMN_SYS_LOC_CODE = "sys_loc_code";
        private const string COLUMN_SYS_SAMPLE_CODE = "sys_sample_code";
        private const string COLUMN_SPM_TASK = "scheduled_task_code";
        private const string COLUMN_RANK = "rank";
        private const string COLUMN_RECORD_OWNER = "record_owner";
        /// <summary>
        /// Holds the same "rank" value as COLUMN_RANK; it is passed to FindLocationsToCreate as the
        /// location sort column.
        /// </summary>
        private const string COLUMN_LOCATION_SORT = "rank";
        private const string COLUMN_ACTIVITY_CODE = "activity_code";

        /// <summary>
        /// The link pair: a multi sample row's EDGE_parent_rowID holds the EDGE_rowID of its field
        /// sample row. Delete builds its filter from this pair, and UpdateLinkedSample selects on
        /// it.
        /// </summary>
        private const string COLUMN_PARENT_ID = "EDGE_parent_rowID";
        private const string COLUMN_ROW_ID = "EDGE_rowID";

        /// <summary>
        /// Keys into the form's user options: the font size, the two signature slots, and the saved
        /// column chooser settings for the grid, sample and facility sections.
        /// </summary>
        private const string OPTION_KEY_FONT = "font_size";
        private const string SIGNATURE_1_KEY = "signature_1";
        private const string SIGNATURE_2_KEY = "signature_2";
        private const string SAMPLE_TABLE_SECTION_KEY = "SAMPLE_TABLE";
        private const string SAMPLE_SECTION_KEY = "SAMPLE";
        private const string FACILITY_SECTION_KEY = "FACILITY";
        #endregion

        #region ForeientKeyHelper

        /// <summary>
        /// Pairs a data row with a flag telling whether it came from the SPM table. When SPM is
        /// true, the signatures, the Delete and Save buttons and header propagation in UpdateValue
        /// are all disabled for it.
        /// </summary>
        public class SampleRow
        {
            public DataRow Row { get; private set; }
            public bool SPM { get; private set; }
            public SampleRow(DataRow dr, bool spm)
            {
                Row = dr;
                SPM = spm;
            }
        }

        #endregion
        #region Properties

        #region Options

        /// <summary>
        /// Created on first use. SetupForm later replaces both option objects with ones keyed by
        /// the format name, so before a format opens they read type-wide options only.
        /// </summary>
        private SignatureOptions _signatureOptions;

        /// <summary>
        /// Returns and inits a SignatureOptions object
        /// </summary>
        private SignatureOptions SignatureOptions
        {
            get
            {
                if (_signatureOptions == null)
                {
                    _signatureOptions = new SignatureOptions(SampleTableFormOptions, SIGNATURE_1_KEY, SIGNATURE_2_KEY);
                }
                return _signatureOptions;
            }
            set { _signatureOptions = value; }
        }

        private FormOptions _sampleTableFormOptions;
        /// <summary>
        /// Returns and inits a FormOptions object
        /// </summary>
        private FormOptions SampleTableFormOptions
        {
            get
            {
                if (_sampleTableFormOptions == null)
                {
                    _sampleTableFormOptions = new FormOptions(GetType());
                }
                return _sampleTableFormOptions;
            }
            set { _sampleTableFormOptions = value; }
        }

        /// <summary>
        /// Gets or Sets font size
        /// </summary>
        public int FontSize
        {
            get
            {
                // Returns the stored option when it parses as an integer, otherwise 10. For
                // example, a stored "12" gives 12, while a missing value or "abc" gives 10.
                string temp = SampleTableFormOptions.GetUserOption(OPTION_KEY_FONT);
                int size = 0;
                if (!String.IsNullOrEmpty(temp) && Int32.TryParse(temp, out size))
                {
                    return size;
                }
                return 10;
            }
            // Each assignment is written to the user options at once, so every font toolbar click
            // persists the new size.
            set { SampleTableFormOptions.SetUserOption(OPTION_KEY_FONT, value.ToString()); }
        }
        #endregion
        #endregion
        #region Fields
        private Format _edgeFormat;
      /// <summary>
      /// Columns copied from a multi sample row into its linked field sample row by LinkSampleRow,
      /// and kept in step by UpdateLinkedSample. That handler lowercases the changed column name
      /// before the lookup, so entries must stay lower case.
      /// </summary>
      private List<string> _linkedSampleField = new List<string> { COLUMN_TASK, 
                                                                     "sys_loc_code", 
                                                                     "sample_matrix_code", 
                                                                     "sample_type_code", 
                                                                     "sample_date", 
                                                                     "sample_time", 
                                                                     COLUMN_SAMPLER, 
                                                                     COLUMN_COMPANY_CODE, 
                                                                     "equipment_code"};
        /// <summary>
        /// _sampleRow is the active row set by UpdateForm. _tabSelected records whether the table
        /// event handlers are attached. _dataCreating silences those handlers while the form adds
        /// rows itself. Updating blocks UpdateValue while sections load, and stops it from
        /// re-entering itself.
        /// </summary>
        private SampleRow _sampleRow = null;
        private bool _tabSelected;
        private bool _dataCreating = false;
        private bool Updating = false;
        #endregion

        #region Public Functions

        /// <summary>
        /// Inits the Sample Table Form
        /// </summary>
        public SampleTableForm()
        {
            InitializeComponent();
            // Hides the Signatures popup from the toolbar; the signature tools are still
            // configured by SetupSignature.
            this.ultraToolbarsManager1.Tools["signature_panel"].SharedProps.Visible = false;
        }


        public void Handler_AfterEddClosed(object sender, SyreRa.EDGE.EventArgsEdd e) {}

        public void Handler_AfterEddOpen(object sender, SyreRa.EDGE.EventArgsEdd e) {
            // Hands the event to the grid control first, then re-enables the whole form.
            this._dataSectionTableControl.AfterEddOpen(e);
            this.Enabled = true;
        }

        public void Handler_AfterFormatOpened(object sender, SyreRa.EDGE.EventArgsFormat e)
        {
            // The format is stored before SetupForm runs because the setup chain and every later
            // handler read _edgeFormat.
            _edgeFormat = e.Format;
            this.SetupForm(e.Format);
        }

        public void Handler_AfterLocationFilterChanged(object sender, SyreRa.EDGE.EventArgsLocationFilter e) {}

        public void Handler_AfterLocationSelected(object sender, SyreRa.EDGE.IApplicationComponentLocationChooser locationChooser){}

        public void Handler_AfterTabSelected(object sender, SyreRa.EDGE.Forms.ITabForm selectedTab)
        {
            // On selection, the active row is loaded and both table handlers are attached. When
            // another tab takes focus after this one, the form is cleared and the handlers are
            // removed. Removal with a new delegate works because delegates with the same target
            // and method compare equal.
            if (selectedTab.Equals(this))
            {
                _tabSelected = true;
                UpdateForm(false);
                _edgeFormat.Edd.Tables[TABLE_SAMPLE_MULTI].ColumnChanged += new DataColumnChangeEventHandler(UpdateLinkedSample);
                _edgeFormat.Edd.Tables[TABLE_SAMPLE_MULTI].RowChanged += new DataRowChangeEventHandler(SampleTableForm_RowChanged);
            }
            else if (_tabSelected)
            {
                _tabSelected = false;
                UpdateForm(true);
                _edgeFormat.Edd.Tables[TABLE_SAMPLE_MULTI].ColumnChanged -= new DataColumnChangeEventHandler(UpdateLinkedSample);
                _edgeFormat.Edd.Tables[TABLE_SAMPLE_MULTI].RowChanged -= new DataRowChangeEventHandler(SampleTableForm_RowChanged);
            }
            // The grid is told about every tab change, together with the flag as updated above.
            _dataSectionTableControl.Handler_AfterTabSelected(sender, selectedTab, _tabSelected);
        }

        public void Handler_AfterTaskFilterChanged(object sender, SyreRa.EDGE.EventArgsTaskFilter e) { }

        public void Handler_BeforeEddOpen(object sender, SyreRa.EDGE.EventArgsEdd e)
        {
            this._dataSectionTableControl.BeforeEddOpen(e);
            // Clearing a selected tab before a new EDD opens stops the sections and signatures
            // from holding rows of the EDD being replaced.
            if (_tabSelected) UpdateForm(true);
        }

        public void Handler_BeforeEddSave(object sender, SyreRa.EDGE.EventArgsEdd e){ }

        public void Print()
        {
            // The preview dialog is modal, so the print layout stays in place until the user
            // closes it and is then restored.
            PrintSetup(true);
            _ultraPrintPreviewDialog.ShowDialog();
            PrintSetup(false);
        }

        public Form Form
        {
            get { return this; }
        }      

        #endregion

        #region ITabForm Implementation

        public System.Windows.Forms.ToolTip GetToolTip() 
        {
            // Each call returns a new, empty tooltip.
            return new System.Windows.Forms.ToolTip();
        }

        public void PrintSetup(bool setupToPrint)
        {
            // While printing, the panel width is pinned to the sample section width plus 20; for
            // example, a 900-pixel section gives a fixed width of 920. Otherwise the width follows
            // the fill panel, as the resize handler does.
            if (setupToPrint)
            {
                _mainFlowLayoutPanel.MinimumSize = new System.Drawing.Size(_sampleDataSectionControlAutoSize.Width + 20, 0);
                _mainFlowLayoutPanel.MaximumSize = new System.Drawing.Size(_sampleDataSectionControlAutoSize.Width + 20, 0);
            }
            else
            {
                this._mainFlowLayoutPanel.MinimumSize = new System.Drawing.Size(this.ActivityForm_Fill_Panel.Width, 0);
                this._mainFlowLayoutPanel.MaximumSize = new System.Drawing.Size(this.ActivityForm_Fill_Panel.Width, 0);
            }
            this.ucSignature1.HideButtons(setupToPrint);
            this.ucSignature2.HideButtons(setupToPrint);

            // The New, Delete, Save, New Location and General button row is left out of printed
            // output.
            _buttonFlowLayoutPanel.Visible = !setupToPrint;
        }
        public List<SyreRa.EDGE.Extra.Helpers.TagMemoryStream> GetStreamsToPrint(DataRow locationRow)
        {
            List<SyreRa.EDGE.Extra.Helpers.TagMemoryStream> locationActivityStream = new List<SyreRa.EDGE.Extra.Helpers.TagMemoryStream>();
            string locationIdColKey = _edgeFormat.FormatInfo.GetLocationColKey();
            // A stream is produced only for a location row whose location id is not empty;
            // otherwise the list comes back empty. The form loads its active row, expands the
            // signature boxes and any activity controls, and renders an image named "<tab
            // caption>_<location id>". It then restores the screen layout.
            if (locationRow != null && !String.IsNullOrEmpty(locationRow[locationIdColKey].ToString()))
            {
                UpdateForm();
                this.PrintSetup(true);
                this._signature1UltraExpandableGroupBox.Expanded = true;
                this._signature2UltraExpandableGroupBox.Expanded = true;
                foreach (ActivityControl ac in flowLayoutPanel2.Controls.OfType<ActivityControl>().ToList())
                {
                    ac.Expanded = true;
                }
                string locationId = locationRow[locationIdColKey].ToString();
                string tabTitle = this._edgeFormat.Config != null ? this._edgeFormat.Config.GetTabCaption(this.Name) : this.Name;
                string printName = string.Format("{0}_{1}", tabTitle, locationId);
                var tagMemoryStream = SyreRa.EDGE.Extra.Controls.EDGEPrintDocument.GenerateStream(this._edgePrintDocument, SyreRa.EDGE.OptionsEdge.GetInstance().EdpDefaultImageType, printName);
                if (tagMemoryStream != null)
                {
                    locationActivityStream.Add(tagMemoryStream);
                }
                this.PrintSetup(false);
            }

            return locationActivityStream;
        }

        public void EvaluateErrorCounter(List<DataRow> tabRows, ref int countErrors)
        {
        }

        public void EvaluateRowCounters(List<DataRow> tabRows, ref int countSpm, ref int countSpmEdd, ref int countEddAdHoc)
        {
        }

        /// <summary>
        /// Always returns an empty list, whatever tasks or location row are passed.
        /// </summary>
        public List<DataRow> GetTabDataRows(List<Task> tasks, DataRow locationRow)
        {
            var rows = new List<DataRow>();
            return rows;
        }
        #endregion

        #region Handlers

        #region Toolbar handlers

        private void UltraToolbarsManager1ToolClick(object sender, ToolClickEventArgs e)
        {
            // Keys are lowercased so that designer keys such as "Save", "New" and "COLUMN_EDIT"
            // match the lower-case cases below.
            string toolId = e.Tool.Key.ToLower();

            switch (toolId)
            {
                case "max_restore":
                    SyreRa.EDGE.Forms.Main.GetInstance().MaximizeRestore();
                    break;
                case "save":
                    SyreRa.EDGE.Forms.Main.GetInstance().SaveExistingEdd();
                    break;
                case "new":
                    CreateNew();
                    break;
                case "delete":
                    Delete();
                    break;
                case "print":
                    this.Print();
                    break;
                case "font_size_increase":
                {
                    // The new size is persisted first, then every section is rebuilt at that size
                    // by RefreshFonts.
                    this.FontSize++;
                    RefreshFonts(FontSize);
                    break;
                }
                case "fonts_size_decrease":
                {
                    // The size never drops below 1: from 2 it goes to 1, and from 1 it stays at 1,
                    // though fonts are still refreshed.
                    if (this.FontSize > 1)
                    {
                        this.FontSize--;
                    }
                    RefreshFonts(FontSize);
                    break;
                }
                case "facility_column_edit":
                    // After the chooser saves new settings, the form is cleared and the section is
                    // rebuilt from them. It is then reloaded, so the rebuilt controls are bound to
                    // the active record again.
                    DataSectionForm.DisplayColumnChooser(_edgeFormat, SampleTableFormOptions, FACILITY_SECTION_KEY, TABLE_FACILITY);
                    UpdateForm(true);
                    RefreshDataSection(FACILITY_SECTION_KEY, _facilityDataSectionControlAutoSize);
                    UpdateForm(false);
                    break;
                case "sample_column_edit":
                    DataSectionForm.DisplayColumnChooser(_edgeFormat, SampleTableFormOptions, SAMPLE_SECTION_KEY, TABLE_SAMPLE_MULTI);
                    UpdateForm(true);
                    RefreshDataSection(SAMPLE_SECTION_KEY, _sampleDataSectionControlAutoSize);
                    UpdateForm(false);
                    break;
                case "column_edit":
                    // Same clear, rebuild and reload sequence as above, applied to the grid
                    // section with its own settings key.
                    DataSectionForm.DisplayColumnChooser(_edgeFormat, SampleTableFormOptions,
                        SAMPLE_TABLE_SECTION_KEY, TABLE_SAMPLE_MULTI, new List<string>());
                    UpdateForm(true);
                    RefreshDataTableSection(SAMPLE_TABLE_SECTION_KEY, _dataSectionTableControl);
                    UpdateForm(false);
                    break;
                default:
                    string sectionTitle = e.Tool.Key.ToLower();
                    // Any other key is matched by prefix. The signature state buttons set both the
                    // group box visibility and the stored visibility, and the name boxes set both
                    // the box caption and the stored name.
                    if (sectionTitle.StartsWith("signature_panel_"))
                    {//toggle signatures
                        StateButtonTool cb = e.Tool as StateButtonTool;
                        if (cb != null)
                        {
                            if (sectionTitle.Equals("signature_panel_1"))
                            {
                                SignatureOptions.Signature1Visable = _signature1UltraExpandableGroupBox.Visible = cb.Checked;
                            }
                            else
                            {
                                SignatureOptions.Signature2Visable = _signature2UltraExpandableGroupBox.Visible = cb.Checked;
                            }
                        }
                    }
                    else if (sectionTitle.StartsWith("signature_name"))
                    {
                        TextBoxTool tbt = e.Tool as TextBoxTool;
                        if (tbt != null)
                        {
                            if (sectionTitle.Equals("signature_name_1"))
                            {
                                // toolId is reused here to carry the typed name into the options.
                                _signature1UltraExpandableGroupBox.Text = toolId = tbt.Text;
                                SignatureOptions.Signature1Name = toolId;
                            }
                            else
                            {
                                _signature2UltraExpandableGroupBox.Text = toolId = tbt.Text;
                                SignatureOptions.Signature2Name = toolId;
                            }
                        }
                    }
                break;
            }
        }

        private void RefreshDataSection(string sectionSettingsKey, DataSectionControlAutoSize dataSectionTableControl)
        {
            // Reapplies the settings last saved by the column chooser for this key to the given
            // section.
            string settings = SampleTableFormOptions.GetUserOption(sectionSettingsKey);
            DataSectionControlAutoSize.RefreshDataSectionControl(dataSectionTableControl, settings);
        }

        private void RefreshDataTableSection(string sectionSettingsKey, DataSectionTableControl dataSectionTableControl)
        {
            string settings = SampleTableFormOptions.GetUserOption(sectionSettingsKey);
            DataSectionTableControl.RefreshDataSectionControl(dataSectionTableControl, settings);
        }

        private void Delete()
        {
            // ReturnSelected is told whether the grid holds exactly one row. Nothing happens past
            // the message unless at least one row comes back.
            List<DataRow> selectedRows = _dataSectionTableControl.ReturnSelected(_dataSectionTableControl.RowCount() == 1);
            if (selectedRows.Count < 1)
            {
                MessageBox.Show(this, "Please select a row to delete", "Row Selection", MessageBoxButtons.OK);
                return;
            }
            // Deletion continues only when an active sample row exists.
            if (_sampleRow != null && _sampleRow.Row != null )
            {
                if (DialogResult.Yes == MessageBox.Show(this, "Delete selected sample record(s)?", "Are you sure?", MessageBoxButtons.YesNo))
                {
                    System.Text.StringBuilder filter = new System.Text.StringBuilder();
                    // Rows are walked from last to first. Each parent id is read into the filter
                    // before its row is removed. For two rows with parent ids 5 and 7, the filter
                    // becomes "(EDGE_rowID = '7') or (EDGE_rowID = '5')".
                    for (int i = selectedRows.Count - 1; i >= 0; i--)
                    {
                        if (filter.Length > 0)
                        {
                            filter.Append(" or ");
                        }
                        filter.AppendFormat("({0} = '{1}')", COLUMN_ROW_ID, selectedRows[i][COLUMN_PARENT_ID]);
                        selectedRows[i].Table.Rows.Remove(selectedRows[i]);
                        selectedRows[i].Delete();
                    }
                    if (filter.Length > 0 )
                    {
                        // A second confirmation governs the linked field sample rows. If the user
                        // declines, those rows stay in TABLE_FIELD_SAMPLE.
                        if (DialogResult.Yes == MessageBox.Show(this, "Delete linked field sample record(s)?", "Delete linked field sample record(s)?", MessageBoxButtons.YesNo))
                        {
                            DataRow[] removeRows = _edgeFormat.Edd.Tables[TABLE_FIELD_SAMPLE].Select(filter.ToString());
                            for (int i = removeRows.Length - 1; i >= 0; i--)
                            {
                                removeRows[i].Table.Rows.Remove(removeRows[i]);
                                removeRows[i].Delete();
                            }
                        }
                    }
                    // Reloading picks a new active row, since the deleted one may have been it.
                    UpdateForm();
                }
            }
        }

        #region toolbar handlers

        /// <summary>
        /// Hide any toolbar dropdowns.
        /// </summary>
        private void ultraToolbarsManager1_BeforeToolbarListDropdown(object sender, BeforeToolbarListDropdownEventArgs e)
        {
            // Hide list.
            e.Cancel = true;
        }

        #endregion

        #endregion

        #endregion

        #region General Form functions

        /// <summary>
        /// With clearForm true the active row becomes null, which disables the grid, sections,
        /// buttons and signatures. With false the row comes from ReturnSampleRow.
        /// </summary>
        private void UpdateForm(bool clearForm = false)
        {
            SampleRow activeRow = null;
            if (!clearForm)
            {
                activeRow = ReturnSampleRow();
            }
            UpdateForm(activeRow);
        }

        private void UpdateForm(SampleRow sampleRow)
        {
            _sampleRow = sampleRow;
            UpdateGrid(_sampleRow);
            UpdateToolbar(_sampleRow);
            UpdateGeneralSection(_sampleRow);
            // Signatures are editable only for a non-SPM row, and only visible and enabled ones
            // are refreshed. The DataRow binding reads _sampleRow.Row only when Enabled is true,
            // which already implies the row is not null.
            ucSignature1.Enabled = ucSignature2.Enabled = _sampleRow != null && !_sampleRow.SPM;
            if (SignatureOptions.Signature1Visable && this.ucSignature1.Enabled)
            {
                this.ucSignature1.RefreshSig();
            }
            if (SignatureOptions.Signature2Visable && this.ucSignature2.Enabled)
            {
                this.ucSignature2.RefreshSig();
            }
            ucSignature1.DataRow = ucSignature2.DataRow = ucSignature1.Enabled ? _sampleRow.Row : null;
        }


        private void UpdateGrid(SampleRow sampleRow)
        {
            // The grid is disabled when there is no active row, and its height is recalculated in
            // both cases.
            if ( sampleRow == null )
            {
                _dataSectionTableControl.Enabled = false;
            }
            else
            {
                _dataSectionTableControl.Enabled = true;
            }
            _dataSectionTableControl.RefreshHeight();
        }

        private void UpdateToolbar(SampleRow sampleRow)
        {
            // Delete and Save are enabled only for an active non-SPM row.
            bool enableWhenNotSpm = sampleRow != null && !sampleRow.SPM;
            this._deleteUltraButton.Enabled = this._saveUltraButton.Enabled = enableWhenNotSpm;
        }

        private void UpdateGeneralSection(SampleRow sampleRow)
        {
            // Setting Updating first stops the TextChanged and ValueChanged events raised while
            // records load from copying values into other rows via UpdateValue.
            this.Updating = true;
            DataRow sampleDataRow = sampleRow != null ? sampleRow.Row : null;

            DataRow facilityRow = null;
            if (sampleDataRow != null)
            {
                // The facility row is the first row whose first column does not start with the
                // first character of the EDD's comment indicator. If there is none, a blank row is
                // added. The lookup happens only when a sample row is active, so an active sample
                // always has a facility row.
                facilityRow = _edgeFormat.Edd.Tables[TABLE_FACILITY].Select().FirstOrDefault(x => !x[0].ToString().StartsWith(this._edgeFormat.Edd.CommentIndicator[0].ToString()));
                if (facilityRow == null)
                {
                    facilityRow = _edgeFormat.Edd.Tables[TABLE_FACILITY].NewRow();
                    _edgeFormat.Edd.Tables[TABLE_FACILITY].Rows.Add(facilityRow);
                }
            }
            _facilityDataSectionControlAutoSize.UpdateForRecord(facilityRow);
            _facilityDataSectionControlAutoSize.Enabled = sampleDataRow != null;
            _sampleDataSectionControlAutoSize.UpdateForRecord(sampleDataRow);
            _sampleDataSectionControlAutoSize.Enabled = sampleDataRow != null;
            this.Updating = false;
        }

        /// <summary>
        /// Setup the form based on the format
        /// </summary>
        /// <param name="format"></param>
        private void SetupForm(Format format)
        {
            // Order matters here: options keyed by format name must exist before the sections read
            // their saved settings. SignatureOptions is rebuilt over them, and the final
            // UpdateForm(true) leaves the form empty until the tab is selected.
            this.SampleTableFormOptions = new FormOptions(GetType(), format.FormatName);
            this.SignatureOptions = new SignatureOptions(SampleTableFormOptions, SIGNATURE_1_KEY, SIGNATURE_2_KEY);
            // Stops users from customizing the toolbar.
            this.ultraToolbarsManager1.ToolbarSettings.AllowCustomize = DefaultableBoolean.False;
            SetupTitlePanel(format);
            SetupGeneralSection(format);
            SetupGrid(format);
            SetupSignature(format);

            UpdateForm(true);
        }

        private void SetupTitlePanel(Format format)
        {
            Helpers.Forms.SetupLogoPictureBox(format, this._logoPictureBox);
            this._buttonFlowLayoutPanel.Font = new Font(this._buttonFlowLayoutPanel.Font.Name, this.FontSize);
            if (format.Config != null)
            {
                this._titleLabel.Text = format.Config.GetTabCaption(this.Name);
            }
            // The title uses 1.4 times the base size, truncated: 10 gives 14, and 11 gives 15
            // (from 15.4).
            float titleFontSize = (int)(FontSize*1.4);
            this._titleLabel.Font = new Font(_titleLabel.Font.Name, titleFontSize);
        }

        /// <summary>
        /// Setup the Section Panel
        /// </summary>
        /// <param name="format"></param>
        private void SetupGeneralSection(Format format)
        {
            this._sampleDataSectionControlAutoSize.Font = new Font(this._sampleDataSectionControlAutoSize.Font.Name, this.FontSize);
            string settings = SampleTableFormOptions.GetUserOption(SAMPLE_SECTION_KEY);
            DataSectionControlAutoSize.SetupDataSectionControl(_sampleDataSectionControlAutoSize, format, TABLE_SAMPLE_MULTI, settings);

            this._facilityDataSectionControlAutoSize.Font = new Font(this._facilityDataSectionControlAutoSize.Font.Name, this.FontSize);
            settings = SampleTableFormOptions.GetUserOption(FACILITY_SECTION_KEY);
            DataSectionControlAutoSize.SetupDataSectionControl(_facilityDataSectionControlAutoSize, format, TABLE_FACILITY, settings);
            this._facilityDataSectionControlAutoSize.isSysLocCodeRequired = false;

            // Only proxies bound to the multi sample table are hooked. Date editors report through
            // ValueChanged and every other editor through TextChanged, and both routes end in
            // UpdateValue.
            foreach (ProxyControl pc in _sampleDataSectionControlAutoSize.GetControls().OfType<ProxyControl>())
            {
                if (pc.ProxySectionName.Equals(TABLE_SAMPLE_MULTI))
                {
                    if (pc.ProxyFormControl as Infragistics.Win.UltraWinEditors.UltraDateTimeEditor != null)
                    {
                        (pc.ProxyFormControl as Infragistics.Win.UltraWinEditors.UltraDateTimeEditor).ValueChanged += ProxyFormControl_ValueChanged;
                    }
                    else 
                    {
                        pc.ProxyFormControl.TextChanged += ProxyFormControl_TextChanged;
                    }
                }
            }

        }

        /// <summary>
        /// Setup the SPM Grid
        /// </summary>
        /// <param name="format"></param>
        private void SetupGrid(Format format)
        {
            // Tells the grid which activity table it edits, which SPM table links to it, and how
            // SPM columns map onto the multi sample columns.
            _dataSectionTableControl.SPMTableDetails = new SPMTableDetails
            {
                TableSpmActivityType = TABLE_SAMPLE_MULTI,
                SPMLinkTable = DataTableProxyMulti.SpmTables.SampleSpm,
                SPMMapping = EDGE.CustomForms.Helpers.SPMHelper.ReturnMultiSampleSPMMapping()
            };
            string settings = SampleTableFormOptions.GetUserOption(SAMPLE_TABLE_SECTION_KEY);
            DataSectionTableControl.SetupDataSectionTableControl(_dataSectionTableControl, format, TABLE_SAMPLE_MULTI, settings);
            _dataSectionTableControl.Font = new Font(_dataSectionTableControl.Font.Name, this.FontSize);
            // Height auto-sizing is switched on only after setup has built the grid's columns.
            this._dataSectionTableControl.AutoSizeHeight = true;
        }

        /// <summary>
        /// Setup the signature panel
        /// </summary>
        /// <param name="format"></param>
        private void SetupSignature(Format format)
        {
            // The designer registers these keys as a StateButtonTool and a TextBoxTool, so the
            // casts match. Each toggle and its group box are set from the stored visibility.
            StateButtonTool sbt1 = this.ultraToolbarsManager1.Tools["signature_panel_1"] as StateButtonTool;
            StateButtonTool sbt2 = this.ultraToolbarsManager1.Tools["signature_panel_2"] as StateButtonTool;
            sbt1.Checked = _signature1UltraExpandableGroupBox.Visible = SignatureOptions.Signature1Visable;
            sbt2.Checked = _signature2UltraExpandableGroupBox.Visible = SignatureOptions.Signature2Visable;

            this.ucSignature1.RefreshSig();
            this.ucSignature2.RefreshSig();

            TextBoxTool tb1 = this.ultraToolbarsManager1.Tools["signature_name_1"] as TextBoxTool;
            TextBoxTool tb2 = this.ultraToolbarsManager1.Tools["signature_name_2"] as TextBoxTool;
            tb1.Text = _signature1UltraExpandableGroupBox.Text = SignatureOptions.Signature1Name;
            // The signature control gets the option key as its name, while the box caption and
            // name tool show the user's display name.
            ucSignature1.SignatureName = SignatureOptions.Signature1Key;
            tb2.Text = _signature2UltraExpandableGroupBox.Text = SignatureOptions.Signature2Name;
            ucSignature2.SignatureName = SignatureOptions.Signature2Key;
            this.ucSignature1.EDGEFormat = this.ucSignature2.EDGEFormat = format;
            _signature1UltraExpandableGroupBox.Font = new Font(_signature1UltraExpandableGroupBox.Font.Name, this.FontSize);
            _signature2UltraExpandableGroupBox.Font = new Font(_signature1UltraExpandableGroupBox.Font.Name, this.FontSize);
        }
        #endregion

        #region Private Functions

        #region General_Panel

        /// <summary>
        /// Hide/Show general fill panel
        /// </summary>
        private void GeneralHideUltraButton_Click(object sender, EventArgs e)
        {
            // Each section flips on its own. Both start minimized in the designer, so the first
            // click expands both.
            this._facilityDataSectionControlAutoSize.Minimized = !this._facilityDataSectionControlAutoSize.Minimized;
            this._sampleDataSectionControlAutoSize.Minimized = !this._sampleDataSectionControlAutoSize.Minimized;
        }

        #endregion
        #region Buttons_Panel

        /// <summary>
        /// new form
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void _newUltraButton_Click(object sender, EventArgs e)
        {
            // Same path as the toolbar's New tool.
            this.CreateNew();
        }

        /// <summary>
        /// Opens a copy form
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void _copyUltraButton_Click(object sender, EventArgs e)
        {
        }

        /// <summary>
        /// Handle the delete
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void _deleteUltraButton_Click(object sender, EventArgs e)
        {
            // Same path as the toolbar's Delete tool.
            Delete();
        }

        /// <summary>
        /// Save the component
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void _saveUltraButton_Click(object sender, EventArgs e)
        {
            // Saves through the main window, just as the toolbar's Save tool does.
            SyreRa.EDGE.Forms.Main.GetInstance().SaveExistingEdd();
        }

        /// <summary>
        /// Creates a new sample location
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void _newLocationUltraButton_Click(object sender, EventArgs e)
        {
            // The configured caption of the location code column is used in the prompt and in both
            // error messages.
            string locKeyDesc = _edgeFormat.Config.GetColumnCaption(TABLE_LOCATION, COLUMN_SYS_LOC_CODE);
            string newLocationCode = string.Empty;
            if (DialogResult.OK == Dialogs.InputDialog.Show(this, string.Format("Enter a new {0}", locKeyDesc), "New Location", out newLocationCode))
            {
                if (!string.IsNullOrEmpty(newLocationCode))
                {
                    // Quotes are doubled for the select filter. An input of MW'1 becomes
                    // "sys_loc_code = 'MW''1'", so a code containing a quote is still checked for
                    // duplicates.
                    if (_edgeFormat.Edd.Tables[TABLE_LOCATION].Select(string.Format("{0} = '{1}'", COLUMN_SYS_LOC_CODE, newLocationCode.Replace("'", "''"))).Length == 0)
                    {
                        // Only the location code is filled in; the form is then reloaded.
                        DataRow dr = _edgeFormat.Edd.Tables[TABLE_LOCATION].NewRow();
                        dr[COLUMN_SYS_LOC_CODE] = newLocationCode;
                        _edgeFormat.Edd.Tables[TABLE_LOCATION].Rows.Add(dr);
                        UpdateForm();
                    }
                    else
                    {
                        MessageBox.Show(this, string.Format("{0} alread exists", locKeyDesc), "Error", MessageBoxButtons.OK);
                    }
                }
                else
                {
                    MessageBox.Show(this, string.Format("{0} cannot be empty", locKeyDesc), "Error", MessageBoxButtons.OK);
                }
            }
        }

        /// <summary>
        /// Creates a new form using the task and location filters selected
        /// </summary>
        private void CreateNew()
        {
            Task selectedTask; 
            
            // The SPM route is offered when an active row exists and either it is SPM or any SPM
            // sample row is available. Choosing Yes always returns here, even if no rows were
            // available; any other choice falls through to the task route.
            if (_sampleRow != null && (_sampleRow.SPM || EDGE.CustomForms.Helpers.SPMHelper.ReturnFirstAvaliableSPMSampleRow(this._edgeFormat) != null))
            {
                if (Dialogs.MessageDialog.Show(this, "Create data for available SPM rows?", "Create data?", new Dictionary<string, int>(){{"Yes", 0}, {"No", 1}}) == 0)
                {
                    List<DataRow> avaliableSpmRows = EDGE.CustomForms.Helpers.SPMHelper.ReturnAvaliableSPMSampleRow(_edgeFormat);
                    if (avaliableSpmRows.Count > 0)
                    {
                        // _dataCreating stops the RowChanged and ColumnChanged handlers from
                        // linking or mirroring the rows this loop builds.
                        _dataCreating = true;
                        foreach (DataRow dr in avaliableSpmRows)
                        {
                            DateTime dateTime = DateTime.Now;
                            DataRow mutliSampleRow = EDGE.CustomForms.Helpers.SPMHelper.CreateRowFromSPM(dr, _edgeFormat, TABLE_SAMPLE_MULTI,
                                EDGE.CustomForms.Helpers.SPMHelper.ReturnMultiSampleSPMMapping());
                            // The multi row gets the short date ("d") in the current culture. Its
                            // linked field sample row gets date and time ("g") in LinkSampleRow.
                            mutliSampleRow[COLUMN_SAMPLE_DATE] = dateTime.ToString("d");
                            // Header values are copied only from an active non-SPM row, and only
                            // into columns that are still empty.
                            if (_sampleRow != null && !_sampleRow.SPM )
                            {
                                FillRowFromHeader(mutliSampleRow, _sampleRow.Row);
                            }

                            DataRow sampleRow = LinkSampleRow(mutliSampleRow, dateTime, dr);
                            // The parent id is written after linking, because the field sample
                            // row's id exists only then.
                            mutliSampleRow[COLUMN_PARENT_ID] = sampleRow[COLUMN_ROW_ID];
                        }
                        UpdateForm();
                        _dataCreating = false;
                    }
                   return;
                }
            }

            if (Helpers.Forms.CheckTask( _edgeFormat, out selectedTask))
            {
                // One multi sample row is created per chosen location, all sharing one timestamp.
                // selectedTask?.TaskCode + "" turns a missing task into an empty string.
                List<DataRow> selectedLocations = Helpers.Forms.FindLocationsToCreate(this, _edgeFormat, SyreRa.EDGE.Forms.Main.GetInstance().GetLocationChooser(), 
                    TABLE_LOCATION, COLUMN_LOCATION_SORT, TABLE_SAMPLE_MULTI);
                if (selectedLocations.Count > 0)
                {
                    DataRow headerRow = _sampleRow != null ? _sampleRow.Row : null;
                    DateTime dateTime = DateTime.Now;
                    foreach (DataRow dr in selectedLocations)
                    {
                        CreateMultiSampleRow(dr[COLUMN_SYS_LOC_CODE].ToString(), selectedTask?.TaskCode + "", dateTime, headerRow);
                    }
                    // With no prior active row, a full reload is needed to choose one; otherwise
                    // only the grid height changes.
                    if (headerRow == null)
                    {
                        UpdateForm();
                    }
                    else
                    {
                        this._dataSectionTableControl.RefreshHeight();
                    }
                }
            }
        }

        private void CreateMultiSampleRow(string sys_loc_code, string taskCode, DateTime dateTime, DataRow copySampleRow = null)
        {
            // The row is added to the table last, after its parent id is set. Together with
            // _dataCreating, this keeps SampleTableForm_RowChanged from linking it a second time.
            _dataCreating = true;
            DataRow dr = EDDHelper.CreateEDDRow(_edgeFormat, TABLE_SAMPLE_MULTI, false);
            dr[_edgeFormat.FormatInfo.GetLocationColKey()] = sys_loc_code;
            dr[_edgeFormat.FormatInfo.GetTaskCodeKey()] = taskCode;
            dr[COLUMN_SAMPLE_DATE] = dateTime.ToString("d");
            if (copySampleRow != null)
            {
                FillRowFromHeader(dr, copySampleRow);
            }

            DataRow parentSample = LinkSampleRow(dr, dateTime);
            dr[COLUMN_PARENT_ID] = parentSample[COLUMN_ROW_ID];
            _edgeFormat.Edd.Tables[TABLE_SAMPLE_MULTI].Rows.Add(dr);
            _dataCreating = false;
        }

        private void FillRowFromHeader(DataRow row, DataRow headerRow)
        {
            if (headerRow != null)
            {
                //copy value from row selected when adding new multi sample row
                foreach (ProxyControl pc in _sampleDataSectionControlAutoSize.GetControls().OfType<ProxyControl>())
                {
                    // A value is copied only for sample-table proxies where the header has a value
                    // and the new row does not, so defaults already set on the row are kept.
                    if (pc.ProxySectionName.Equals(TABLE_SAMPLE_MULTI) && 
                        !headerRow.IsNull(pc.ProxySectionField) &&
                        row.IsNull(pc.ProxySectionField))
                    {
                        row[pc.ProxySectionField] = headerRow[pc.ProxySectionField];
                    }
                }
            }
        }
        private DataRow LinkSampleRow(DataRow multiSampleRow, DateTime dateTime, DataRow spmRow = null)
        {
            DataRow fieldSampleRow = EDDHelper.CreateEDDRow(_edgeFormat, TABLE_FIELD_SAMPLE, false);
            // This "g" value is kept because the loop below skips sample_date.
            fieldSampleRow[COLUMN_SAMPLE_DATE] = dateTime.ToString("g");

            if (spmRow != null)
            {
                //set values from SPM
                foreach (DataTableProxyMulti.Mapping mapping in EDGE.CustomForms.Helpers.SPMHelper.ReturnSampleSPMMapping())
                {
                    fieldSampleRow[mapping.EddColumnName] = spmRow[mapping.SpmColumnName];
                }
            }


            //set values from samplegrid
            foreach (string column in _linkedSampleField)
            {
                if (!multiSampleRow.IsNull(column) && fieldSampleRow.Table.Columns.Contains(column) && !column.Equals(COLUMN_SAMPLE_DATE))
                {
                    fieldSampleRow[column] = multiSampleRow[column];
                }
            }
            // The row is added before it is returned, so the caller can read its row id.
            _edgeFormat.Edd.Tables[TABLE_FIELD_SAMPLE].Rows.Add(fieldSampleRow);
            return fieldSampleRow;
        }

        private void SampleTableForm_RowChanged(object sender, DataRowChangeEventArgs e)
        {
            // Reacts only to added rows that the form did not create and that have no link yet,
            // such as rows entered in the grid. It applies defaults, links a field sample row
            // (seeded from an SPM row with the same sys_sample_code, compared case-insensitively)
            // and makes the new row active.
            if (e.Action == DataRowAction.Add && !_dataCreating && e.Row != null && e.Row.IsNull(COLUMN_PARENT_ID))
            {
                EDDHelper.SetEDDRowDefaults(_edgeFormat, TABLE_SAMPLE_MULTI, e.Row);

                DateTime dateTime = DateTime.Now;
                // TryParse overwrites dateTime even when it fails, so the current time is assigned
                // again when the date is missing or unreadable.
                if (e.Row.IsNull(COLUMN_SAMPLE_DATE) || !DateTime.TryParse(e.Row[COLUMN_SAMPLE_DATE].ToString(), out dateTime))
                {
                    dateTime = DateTime.Now;
                }

                DataRow spmRow = _edgeFormat.Edd.Tables[SPM_SAMPLE_TABLE].Select().FirstOrDefault(x => 
                    string.Compare( x[COLUMN_SYS_SAMPLE_CODE].ToString(), e.Row[COLUMN_SYS_SAMPLE_CODE].ToString(), true) == 0);

                DataRow sampleRow = LinkSampleRow(e.Row, dateTime, spmRow);
                e.Row[COLUMN_PARENT_ID] = sampleRow[COLUMN_ROW_ID];
                this._sampleRow = new SampleRow(e.Row, false);
                this.UpdateGeneralSection(this._sampleRow);
            }
        }

        /// <summary>
        /// Return the row to select in the tab
        /// </summary>
        /// <returns></returns>
        private SampleRow ReturnSampleRow()
        {
            SampleRow selectedSampleRow = null;
            
            // Rows whose first column starts with the first character of the comment indicator are
            // skipped. The first remaining multi sample row wins; otherwise the first SPM row is
            // used and flagged as SPM; otherwise the result is null.
            DataRow activeRow = _edgeFormat.Edd.Tables[TABLE_SAMPLE_MULTI].Select().FirstOrDefault(x => !x[0].ToString().StartsWith(this._edgeFormat.Edd.CommentIndicator[0].ToString()));
            if ( activeRow != null )
            {
                selectedSampleRow = new SampleRow(activeRow, false);
            }
            else
            {
                activeRow = _edgeFormat.Edd.Tables[SPM_SAMPLE_TABLE].Select().FirstOrDefault(x => !x[0].ToString().StartsWith(this._edgeFormat.Edd.CommentIndicator[0].ToString()));
                if (activeRow != null)
                {
                    selectedSampleRow = new SampleRow(activeRow, true);
                }
            }

            return selectedSampleRow;
        }

        private DataRow ReturnSPMSampleRow()
        {
            return null;
        }

        private List<DataRow> ReturnAllSPMSampleRow()
        {
            return null;
        }




        #endregion

        #region General Form Functions

        private void _sampleDataSectionControlAutoSize_SizeChanged(object sender, EventArgs e)
        {
            // The title, button row minimum, grid and both signature boxes follow the sample
            // section's width.
            this._titlePanel.Width = this._sampleDataSectionControlAutoSize.Width;
            this._buttonFlowLayoutPanel.MinimumSize = new System.Drawing.Size(this._sampleDataSectionControlAutoSize.Width, 0);
            this._dataSectionTableControl.Width = this._sampleDataSectionControlAutoSize.Width;
            this._signature1UltraExpandableGroupBox.Width = this._sampleDataSectionControlAutoSize.Width;
            this._signature2UltraExpandableGroupBox.Width = this._sampleDataSectionControlAutoSize.Width;
        }

        private void RefreshFonts(int fontSize)
        {
            this._buttonFlowLayoutPanel.Font = new Font(this._buttonFlowLayoutPanel.Font.Name, fontSize);
            // Same 1.4 truncation as in SetupTitlePanel. Saved section settings are reapplied so
            // the controls rebuild at the new size, and then the active row is rebound.
            _titleLabel.Font = new Font(_titleLabel.Font.Name, (int)(fontSize * 1.4));
            _dataSectionTableControl.Font = new Font(_dataSectionTableControl.Font.Name, fontSize);

            this._sampleDataSectionControlAutoSize.Font = new Font(this._sampleDataSectionControlAutoSize.Font.Name, fontSize);
            this._facilityDataSectionControlAutoSize.Font = new Font(this._facilityDataSectionControlAutoSize.Font.Name, fontSize);

            this._signature2UltraExpandableGroupBox.Font = new Font(_signature2UltraExpandableGroupBox.Font.Name, fontSize);

            RefreshDataSection(FACILITY_SECTION_KEY, _facilityDataSectionControlAutoSize);
            RefreshDataSection(SAMPLE_SECTION_KEY, _sampleDataSectionControlAutoSize);
            RefreshDataTableSection(SAMPLE_TABLE_SECTION_KEY, _dataSectionTableControl);

            UpdateForm(false);
        }

        private void ProxyFormControl_ValueChanged(object sender, EventArgs e)
        {
            UpdateValue(sender);
        }

        private void ProxyFormControl_TextChanged(object sender, EventArgs e)
        {
            UpdateValue(sender);
        }

        private void UpdateValue(object sender)
        {
            // Updating blocks this handler while sections load records. It also blocks the change
            // events raised by its own writes below.
            if (!Updating && sender is Control)
            {
                Updating = true;
                // The editor that raised the event sits three Parent levels below its
                // ProxyControl.
                ProxyControl pc = (sender as Control).Parent.Parent.Parent as ProxyControl;//get orignal sender
                if (pc != null && _sampleRow != null && !_sampleRow.SPM)
                {
                    string value = string.Empty;
                    if (sender is Infragistics.Win.UltraWinEditors.UltraComboEditor)
                        value = (sender as Infragistics.Win.UltraWinEditors.UltraComboEditor).Text;
                    else if (sender is Infragistics.Win.UltraWinEditors.UltraTextEditor)
                        value = (sender as Infragistics.Win.UltraWinEditors.UltraTextEditor).Text;
                    else if (sender is Infragistics.Win.UltraWinGrid.UltraCombo)
                        value = (sender as Infragistics.Win.UltraWinGrid.UltraCombo).Text;
                    else if (sender is Infragistics.Win.UltraWinEditors.UltraDateTimeEditor)
                        value = Convert.ToString((sender as Infragistics.Win.UltraWinEditors.UltraDateTimeEditor).Value);

                    // Values ending in a space are skipped. Otherwise the value is written to
                    // every row of the proxy's table except the active one. An empty date editor
                    // writes DBNull; other empty editors write an empty string.
                    if (!value.EndsWith(" "))
                    {
                        foreach ( DataRow dr in  _edgeFormat.Edd.Tables[pc.ProxySectionName].Rows)
                        {
                           if ( dr != _sampleRow.Row)
                           {
                               dr[pc.ProxySectionField] = (value.Length == 0 && sender is Infragistics.Win.UltraWinEditors.UltraDateTimeEditor) ? (object)DBNull.Value : value;
                           }
                        }
                    }
                }
                Updating = false;
            }
        }

        private void UpdateLinkedSample(object sender, DataColumnChangeEventArgs e)
        {
            // Only column changes made outside row creation, and only for linked fields, are
            // mirrored. The target is every field sample row whose EDGE_rowID equals the changed
            // row's parent id.
            if (!_dataCreating && this._edgeFormat != null && this._linkedSampleField.Contains(e.Column.ColumnName.ToLower()))
            {
                foreach (DataRow dr in this._edgeFormat.Edd.Tables[TABLE_FIELD_SAMPLE].Select(string.Format("{0} = '{1}'", COLUMN_ROW_ID, e.Row[COLUMN_PARENT_ID])))
                {
                    // A change to the date or the time rebuilds the field sample date from the
                    // multi row's current date and time text in "g" format. If the combined text
                    // does not parse, the linked date is left as it was.
                    if (e.Column.ColumnName.Equals("sample_time") || e.Column.ColumnName.Equals(COLUMN_SAMPLE_DATE))
                    {
                        DateTime dateTime;
                        if (DateTime.TryParse(string.Format("{0} {1}", e.Row[COLUMN_SAMPLE_DATE].ToString(), e.Row["sample_time"].ToString()), out dateTime))
                        {
                            dr[COLUMN_SAMPLE_DATE] = dateTime.ToString("g");
                        }
                    }
                    else
                    {
                        // Every other linked field is copied as is.
                        dr[e.Column.ColumnName] = e.ProposedValue;
                    }
                }
            }
        }

        private void ActivityForm_Fill_Panel_SizeChanged(object sender, EventArgs e)
        {
            // The panel's minimum and maximum width both track the fill panel; a height of 0
            // leaves the height free. Layout is suspended so both bounds change in a single layout
            // pass.
            _mainFlowLayoutPanel.SuspendLayout();
            this._mainFlowLayoutPanel.MaximumSize = this._mainFlowLayoutPanel.MinimumSize = new System.Drawing.Size(this.ActivityForm_Fill_Panel.Width, 0);
            _mainFlowLayoutPanel.ResumeLayout();
        }

        #endregion
        #endregion
    }
}
