/*
 * Drives the field sample form's setup, chain-of-custody display, section visibility, printing and
 * tab-level row and error counting. SetupForm builds the per-format user options first, then
 * configures signatures, toolbars, data sections, activity sections and saved visibility, all of
 * which read or write those options. Chain-of-custody selection flows from the toolbar combo or
 * SetupCOC into the UpdateCOCControl overloads, which look up the COC row and push it into the
 * selector and lab text box. The ITabForm-style members report the rows, input fields, error and
 * SPM counts for the current _sampleRow and location, and GetStreamsToPrint renders one report per
 * sample at a location.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;
using SyreRa.EDGE;
using Infragistics.Win.UltraWinEditors;
using EDGE.CustomForms.Forms.Dialogs;
using SyreRa.EDP;
using System.Data;
using Infragistics.Win.UltraWinToolbars;
using Infragistics.Win.UltraWinGrid;
using SyreRa.EDGE.Extra.Helpers;
using EDGE.CustomForms.Helpers;
using EDGE.CustomForms.Model;
using EDGE.CustomForms.Models;
using EDGE.CustomForms.Controls;

namespace EDGE.CustomForms.Forms {
    public partial class FieldSampleForm : Form, SyreRa.EDGE.Forms.ITabForm, SyreRa.EDGE.Forms.ITab, IFormSnapshot, SyreRa.EDGE.Forms.ITabFormDataStatus, SyreRa.EDGE.Forms.ITabExporterLite {
        #region Private Methods

        private void UpdateCOCControl(DataRow cocRowToShow)
        {
            // Shows the COC only when there is a current sample that is not SPM and the row has a
            // chain_of_custody value; any other case (no sample, SPM sample, null row or null COC)
            // clears both the selector and the lab code.
            if (this._sampleRow != null && !this._sampleRow.SPM && cocRowToShow != null && !cocRowToShow.IsNull("chain_of_custody"))
            {
                this.cocSelector1.DisplayData(cocRowToShow["chain_of_custody"].ToString(), this._sampleRow.Row[COLUMN_SYS_LOC_CODE].ToString(), this._sampleRow.Row[COLUMN_SYS_SAMPLE_CODE].ToString(), this._sampleRow.Row[COLUMN_EDGE_ID].ToString());
                this._labUltraTextEditor.Text = cocRowToShow["lab_code"].ToString();
            }
            else
            {
                // Passing all nulls to DisplayData clears the selector rather than leaving the
                // previous COC visible.
                this.cocSelector1.DisplayData(null, null, null, null);
                this._labUltraTextEditor.Text = string.Empty;
            }
        }

        private void UpdateCOCControl(string cocNumberToShow)
        {
            // Resolves a COC number to its row in the COC table and delegates to the DataRow
            // overload; a null or unmatched number clears the display.
            DataRow cocRowToShow = null;
            if (cocNumberToShow != null)
            {
                // The value goes through EscapeFilterValue because DataTable.Select expressions
                // quote strings with single quotes.
                DataRow[] cocRowsToShow = this._edgeFormat.Edd.Tables[COC_TABLE].Select(string.Format("[chain_of_custody] = '{0}'", EscapeFilterValue(cocNumberToShow)));
                if (cocRowsToShow.Length > 0)
                {
                    // When several rows share the same COC number, the last one returned is shown;
                    // with two matches, index 1 wins.
                    cocRowToShow = cocRowsToShow[cocRowsToShow.Length - 1];
                }
            }
            UpdateCOCControl(cocRowToShow);
        }

        private static string EscapeFilterValue(string value)
        {
            // Doubles single quotes for DataTable.Select string literals, e.g. O'Brien becomes
            // O''Brien; null stays null.
            return value == null ? null : value.Replace("'", "''");
        }

        private void comboBoxTool_ToolValueChanged(object sender, ToolEventArgs e)
        {
            // The handler is wired only to the current_coc_selected combo in SetupCOC, so the tool
            // is a ComboBoxTool here.
            ComboBoxTool comboBoxTool = e.Tool as ComboBoxTool;

            // A cleared selection (null item) is ignored, so the display, container COC id and
            // pinned items keep their previous state.
            if (comboBoxTool.SelectedItem != null)
            {
                UpdateCOCControl(comboBoxTool.SelectedItem.ToString());
                // The container control is pointed at the same COC string after the display
                // update, and pinned items are reloaded last so they reflect the new COC.
                cocContainerControl1.COC_Id = comboBoxTool.SelectedItem.ToString();
                LoadPinnedItems();
            }
        }

        /// <summary>
        /// Updates the batch partner grid with the value of the sample code.
        /// </summary>

        private void UpdateSampleCodeForBatchPartner()
        {
            // Every batch grid row whose parent id equals the current sample's id gets the
            // sample's current code copied into qc_sys_sample_code; other rows are untouched.
            // Requires _sampleRow to be set.
            foreach (UltraGridRow row in this._fieldBatchGrid.Rows)
            {
                if (row.Cells[COLUMN_EDGE_PARENT_ID].Value.ToString().Equals(_sampleRow.Row[COLUMN_EDGE_ID].ToString()))
                {
                    row.Cells["qc_sys_sample_code"].Value = _sampleRow.Row[COLUMN_SYS_SAMPLE_CODE].ToString();
                }
            }
        }

        #endregion

        #region Public Methods

        /// <summary>
        /// wrapper around print button to trigger print preview functionality
        /// </summary>
        public void Print()
        {
            // Each control's visibility is saved before hiding so it can be restored to its own
            // prior value after the modal preview closes.
            bool spmVisibility = this.ultraButton1.Visible;
            bool sigVisibility = this._spmWorkUltraExpandableGroupBox.Visible;

            // The alerts button, the SPM group box and the signature buttons are hidden so they do
            // not appear in the printed preview.
            this._spmWorkUltraExpandableGroupBox.Visible = this.ultraButton1.Visible = false;
            this.ucSignature1.HideButtons(true);
            this.ucSignature2.HideButtons(true);

            // ShowDialog blocks until the preview closes, so the restore steps below run only
            // after printing is done.
            this.ultraPrintPreviewDialog1.ShowDialog();

            this.ucSignature1.HideButtons(false);
            this.ucSignature2.HideButtons(false);
            this.ultraButton1.Visible = spmVisibility;
            this._spmWorkUltraExpandableGroupBox.Visible = sigVisibility;
        }
        #endregion

        #region ITabForm Members

        public System.Windows.Forms.Form Form
        {
            // The form itself is its own hosting Form.
            get { return this; }
        }

        public System.Windows.Forms.ToolTip GetToolTip()
        {
            // No tooltip is supplied for this tab.
            return null;
        }

        public List<IUserInputField> GetUserInputFields()
        {
            // The list is built lazily on first call and cached in dmUserInputFields; later calls
            // return the same list, so proxy controls added to the sections afterwards are not
            // picked up.
            if (dmUserInputFields == null)
            {
                dmUserInputFields = new List<IUserInputField>();
                List<DataSectionControl> controls = new List<DataSectionControl>();
                controls.Add(this._locationDataSectionControl);
                controls.Add(this._sampleDataSectionControl);
                controls.Add(this._climateDataSectionControl);
                controls.Add(this._equipmentDataSectionControl);
                controls.Add(this._waterDataSectionControl);
                controls.Add(this._volumnDataSectionControl);

                // Collects the row binder of every proxy control from the six data sections, in
                // the order the sections were added above.
                foreach (DataSectionControl sc in controls)
                {
                    foreach (ProxyControl pc in sc.GetControls())
                    {
                        dmUserInputFields.Add(pc.ProxyControlRowBinder);
                    }
                }
            }

            return dmUserInputFields;
        }
        #endregion

        #region Events

        /// <summary>
        /// Bootstrapping parameters to initialize FieldSampleForm components
        /// </summary>
        /// <param name="format"></param>
        private void SetupForm(Format format)
        {
            // The options object must exist before anything else, since signature options, batch
            // title, control order and section setup all read from it.
            SampleFormOptions = new FormOptions(this.GetType(), format.FormatName);
            SignatureOptions = new SignatureOptions(SampleFormOptions, SIGNATURE_1_KEY, SIGNATURE_2_KEY);
            EDGE.CustomForms.Helpers.Forms.SetupLogoPictureBox(format, _logoPictureBox);

            ultraToolbarsManager1.ToolbarSettings.AllowCustomize = Infragistics.Win.DefaultableBoolean.False;
            StateButtonTool sig = this.ultraToolbarsManager1.Tools["Signature"] as StateButtonTool;
            StateButtonTool sig2 = this.ultraToolbarsManager1.Tools[SIGNATURE_2_KEY] as StateButtonTool;
            // Each assignment chain sets the toolbar state button and the group box visibility
            // from the same saved signature setting, so the two start in sync.
            sig.Checked = this.ultraExpandableGroupBox1.Visible = _signatureOptions.Signature1Visable;
            sig2.Checked = this.ultraExpandableGroupBox4.Visible = _signatureOptions.Signature2Visable;
            this.ucSignature1.RefreshSig();
            this.ucSignature2.RefreshSig();
            TextBoxTool tool = this.ultraToolbarsManager1.Tools["signature_name_1"] as TextBoxTool;
            TextBoxTool tool2 = this.ultraToolbarsManager1.Tools["signature_name_2"] as TextBoxTool;
            // The toolbar text box and the group box caption both show the saved signature name,
            // while the signature control gets the key under which it stores its data.
            tool.Text = ultraExpandableGroupBox1.Text = _signatureOptions.Signature1Name;
            this.ucSignature1.SignatureName = _signatureOptions.Signature1Key;
            tool2.Text = ultraExpandableGroupBox4.Text = _signatureOptions.Signature2Name;
            this.ucSignature2.SignatureName = _signatureOptions.Signature2Key;
            this.ucSignature1.EDGEFormat = this.ucSignature2.EDGEFormat = format;

            //there is only one COC in a field sample form, turn off the ability to add new one.
            this._cocUltraToolbarsManager.Tools["new_coc"].SharedProps.Enabled = false;

            // An empty or missing batch title option falls back to the default caption "Field
            // Batch Partner".
            if (String.IsNullOrEmpty(SampleFormOptions.GetUserOption(BATCH_TITLE)))
            {
                this.ultraExpandableGroupBox5.Text = "Field Batch Partner";
            }
            else
            {
                this.ultraExpandableGroupBox5.Text = SampleFormOptions.GetUserOption(BATCH_TITLE);
            }

            // Activity sections are added to the main flow panel before the saved control order is
            // applied below, so they take part in that ordering.
            SetupActivitiesSections();

            SetupSections(format);
            RestoreVisibleSections();
            LoadPinnedItems();

            // The saved order is applied to the main panel and the value returned by
            // SetupFormOrder is written back, keeping the stored order in step with the panel.
            string order = SampleFormOptions.GetUserOption(CONTROLS_ORDER_KEY);
            order = ControlOrderDialog.SetupFormOrder(this._mainFlowLayoutPanel, order);
            SampleFormOptions.SetUserOption(CONTROLS_ORDER_KEY, order);

            // With no file attachment configuration for the sample table, the add files tool is
            // disabled and its caption explains how to enable it.
            if (_edgeFormat.Config.GetFileAttachementInfo(SAMPLE_TABLE).FirstOrDefault() == null)
            {
                this.ultraToolbarsManager1.Tools["add_files"].SharedProps.Enabled = false;
                this.ultraToolbarsManager1.Tools["add_files"].CustomizedCaption = "Please enable file attachment in EDGE Configuration to allow adding files.";
            }
        }

        private void SetupActivitiesSections()
        {
            // Builds the activity controls in the main flow panel from the saved options under
            // ACTIVITIES_SECTION_KEY, then fills the activities popup menu from the same key.
            EDGE.CustomForms.Controls.ActivityControl.SetupActivities(this._edgeFormat, this._mainFlowLayoutPanel,
                this.SampleFormOptions, ACTIVITIES_SECTION_KEY, 800, this.Name, null);
            var menu = ultraToolbarsManager1.Tools["activities"] as PopupMenuTool;
            EDGE.CustomForms.Controls.ActivityControl.SetupActivityToolbar(ultraToolbarsManager1, menu,
                this.SampleFormOptions, ACTIVITIES_SECTION_KEY, ACTIVITY_NEW, ACTIVITY_SECTION);
        }

        private void FieldSampleForm_Load(object sender, EventArgs e)
        {
            // Both result controls get the form options before SetupResult, which needs them to
            // load their settings.
            this._fieldResultsControl1.FormOptions = this.SampleFormOptions;
            this._fieldResultsControl1.SetupResult();

            this._fieldResultsControl2.FormOptions = this.SampleFormOptions;
            // The second result control gets its own settings key, apart from the first control's,
            // before it is set up.
            this._fieldResultsControl2.SettingsUniqueKey = "RESULT2";
            this._fieldResultsControl2.SetupResult();
        }

        private void ToggleVisibility(string key, object o)
        {
            // Only StateButtonTool senders are handled; anything else is ignored.
            StateButtonTool tool = o as StateButtonTool;
            if (tool != null)
            {
                // The two signature branches change visibility without saving an option here,
                // while every other branch also writes the new checked state to the user options.
                if (key.Equals(SIGNATURE_1_KEY))
                {
                    this.ultraExpandableGroupBox1.Visible = tool.Checked;
                }
                else if (key.Equals(SIGNATURE_2_KEY))
                {
                    this.ultraExpandableGroupBox4.Visible = tool.Checked;
                }
                else if (key.Equals(COC_ANALYSIS_KEY))
                {
                    this.ultraExpandableGroupBox2.Visible = tool.Checked;
                    SampleFormOptions.SetUserOption(COC_ANALYSIS_KEY, tool.Checked.ToString());
                }
                else if (key.Equals(RESULT_KEY))
                {
                    this._fieldResultsUltraExpandableGroupBox.Visible = tool.Checked;
                    SampleFormOptions.SetUserOption(RESULT_KEY, tool.Checked.ToString());
                }
                else if (key.Equals(RESULT2_KEY))
                {
                    this._fieldResults2UltraExpandableGroupBox.Visible = tool.Checked;
                    SampleFormOptions.SetUserOption(RESULT2_KEY, tool.Checked.ToString());
                }
                else if (key.Equals(CONTAINERS_KEY))
                {
                    this.cocContainerControl1.Visible = tool.Checked;
                    SampleFormOptions.SetUserOption(CONTAINERS_KEY, tool.Checked.ToString());
                }
                else if (key.Equals(BATCH_KEY))
                {
                    this.ultraExpandableGroupBox5.Visible = tool.Checked;
                    SampleFormOptions.SetUserOption(BATCH_KEY, tool.Checked.ToString());
                }
            }
        }

        private void RestoreVisibleSections()
        {
            // Each section's visibility is restored only when its saved option parses as a
            // boolean; a missing or non-boolean value leaves the designer's visibility and the
            // tool state as they are.
            var result1Visible = SampleFormOptions.GetUserOption(RESULT_KEY);
            bool visible = false;

            if (Boolean.TryParse(result1Visible, out visible))
            {
                this._fieldResultsUltraExpandableGroupBox.Visible = visible;
                // The matching toolbar button is updated only if it exists, so the button's
                // checked state mirrors the restored visibility.
                if (this.ultraToolbarsManager1.Tools.Exists(RESULT_KEY))
                {
                    (this.ultraToolbarsManager1.Tools[RESULT_KEY] as StateButtonTool).Checked = visible;
                }
            }

            if (Boolean.TryParse(SampleFormOptions.GetUserOption(RESULT2_KEY), out visible))
            {
                this._fieldResults2UltraExpandableGroupBox.Visible = visible;
                if (this.ultraToolbarsManager1.Tools.Exists(RESULT2_KEY))
                {
                    (this.ultraToolbarsManager1.Tools[RESULT2_KEY] as StateButtonTool).Checked = visible;
                }
            }

            if (Boolean.TryParse(SampleFormOptions.GetUserOption(COC_ANALYSIS_KEY), out visible))
            {
                this.ultraExpandableGroupBox2.Visible = visible;
                if (this.ultraToolbarsManager1.Tools.Exists(COC_ANALYSIS_KEY))
                {
                    (this.ultraToolbarsManager1.Tools[COC_ANALYSIS_KEY] as StateButtonTool).Checked = visible;
                }
            }

            if (Boolean.TryParse(SampleFormOptions.GetUserOption(CONTAINERS_KEY), out visible))
            {
                this.cocContainerControl1.Visible = visible;
                if (this.ultraToolbarsManager1.Tools.Exists(CONTAINERS_KEY))
                {
                    (this.ultraToolbarsManager1.Tools[CONTAINERS_KEY] as StateButtonTool).Checked = visible;
                }
            }

            if (Boolean.TryParse(SampleFormOptions.GetUserOption(BATCH_KEY), out visible))
            {
                this.ultraExpandableGroupBox5.Visible = visible;
                if (this.ultraToolbarsManager1.Tools.Exists(BATCH_KEY))
                {
                    (this.ultraToolbarsManager1.Tools[BATCH_KEY] as StateButtonTool).Checked = visible;
                }
            }
        }

        /// <summary>
        /// Sets up chain of custody controls
        /// </summary>

        private void SetupCOC()
        {
            // The selector is set up with the format before its change event is wired, and both
            // event handlers are attached before the initial display.
            cocSelector1.SetUp(_edgeFormat);
            cocSelector1.COCChanged += new System.EventHandler(this.cocSelector1_COCChanged);
            ((ComboBoxTool)this._cocUltraToolbarsManager.Tools["current_coc_selected"]).ToolValueChanged +=
    new ToolEventHandler(comboBoxTool_ToolValueChanged);

            // A typed DataRow local selects the DataRow overload; a bare null argument would match
            // both overloads. This starts the form with the COC display cleared.
            DataRow cocRow = null;
            this.UpdateCOCControl(cocRow);
        }

        private void cocSelector1_COCChanged(object sender, EventArgs e)
        {
            // Container data is refreshed only when the container control exists and is enabled.
            if (cocContainerControl1 != null && cocContainerControl1.Enabled)
            {
                cocContainerControl1.RefreshData();
            }
        }

        private void SetupSections(Format format)
        {
            // The location section makes the location code and project fields read-only.
            this.SetupDataSections(format, LOCATION_SECTION_KEY, LOCATION_TABLE, this._locationDataSectionControl, null);
            var orignal = new List<string>() { COLUMN_SYS_LOC_CODE, "project", "project_contact", "project_desc" };
            _locationDataSectionControl.ReadOnlyColumns = orignal;

            // The sample section makes only the location code read-only; the climate section below
            // reads from the same sample table.
            this.SetupDataSections(format, SAMPLE_SECTION_KEY, SAMPLE_TABLE, this._sampleDataSectionControl, null);
            var orignal1 = new List<string>() { COLUMN_SYS_LOC_CODE };
            _sampleDataSectionControl.ReadOnlyColumns = orignal1;

            this.SetupDataSections(format, CLIMATE_SECTION_KEY, SAMPLE_TABLE, this._climateDataSectionControl, null);
            // Equipment and both water sections get a handler for when no row exists to edit; the
            // water level and volume purge sections share the water purge table and the same
            // handler.
            this.SetupDataSections(format, EQUIPMENT_SECTION_KEY, EQUIPMENT_TABLE, this._equipmentDataSectionControl, NoEquipmentRowPresent);
            this.SetupDataSections(format, WATER_LEVEL_SECTION_KEY, WATER_PURGE_TABLE, this._waterDataSectionControl, NoWaterPurgeRowPresent);
            this.SetupDataSections(format, VOLUME_PURGE_SECTION_KEY, WATER_PURGE_TABLE, this._volumnDataSectionControl, NoWaterPurgeRowPresent);
        }

        /// <summary>
        /// Applies the section layout saved under sectionSettingsKey to the control for the given
        /// EDD table.
        /// </summary>
        private void SetupDataSections(Format format, string sectionSettingsKey, string eddSectionName, DataSectionControl dataSectionControl, IControlRowBinder.NoRowPresentForDataEntryEventHandler noRowEventHandler = null)
        {
            string sectionString = SampleFormOptions.GetUserOption(sectionSettingsKey);
            DataSectionControl.SetupDataSectionControl(dataSectionControl, format, eddSectionName, sectionString);

            // Only sections given a no-row handler are reconfigured with SetupControl(false) after
            // the handler is assigned.
            if (noRowEventHandler != null)
            {
                dataSectionControl.NoRowEventHandler = noRowEventHandler;
                dataSectionControl.SetupControl(false);
            }
        }

        /// <summary>
        /// Same steps as SetupDataSections: saved layout, then handler and SetupControl(false) only
        /// when a handler is given.
        /// </summary>
        private void SetupPropertySections(Format format, string sectionSettingsKey, string eddSectionName, DataSectionControl dataSectionControl, IControlRowBinder.NoRowPresentForDataEntryEventHandler noRowEventHandler = null)
        {
            string sectionString = SampleFormOptions.GetUserOption(sectionSettingsKey);
            DataSectionControl.SetupDataSectionControl(dataSectionControl, format, eddSectionName, sectionString);

            if (noRowEventHandler != null)
            {
                dataSectionControl.NoRowEventHandler = noRowEventHandler;
                dataSectionControl.SetupControl(false);
            }
        }

        /// <summary>
        /// Re-applies the stored layout string to an already set up section control.
        /// </summary>
        private void RefreshDataSections(string sectionSettingsKey, DataSectionControl dataSectionControl)
        {
            string sectionString = SampleFormOptions.GetUserOption(sectionSettingsKey);
            DataSectionControl.RefreshDataSectionControl(dataSectionControl, sectionString);
        }

        /// <summary>
        /// Launches the Column Chooser form
        /// </summary>
        /// <param name="key">Stores the serialized properties of the Infragistics UltraGrid element this method will manipulate.</param>
        /// <param name="eddTableName">The Edd Table name.</param>
        private void DisplayColumnChooser(string key, string eddTableName)
        {
            // Opens the chooser with no hidden columns.
            DisplayColumnChooser(key, eddTableName, new List<string>());
        }

        /// <summary>
        /// Sets up the column chooser form with original values, if the user preferences have never been set, it
        /// creates user preference values based on the aggregated values of all visible cells in the grid. 
        /// </summary>
        /// <param name="key">Stores the serialized properties of the Infragistics UltraGrid element this method will manipulate.</param>
        /// <param name="eddTableName">The Edd Table name.</param>
        /// <param name="columnsToHide">A list of columns that are not accessible to the user.</param>
        private void DisplayColumnChooser(string key, string eddTableName, List<string> columnsToHide)
        {
            // Nothing happens unless both the key and the table name are non-empty.
            if (!string.IsNullOrEmpty(key) && !string.IsNullOrEmpty(eddTableName))
            {
                string value = SampleFormOptions.GetUserOption(key);
                string propertiesValue = SampleFormOptions.GetUserOption(key + "_PROPERTIES");

                DataSection workingSection = null;
                DataSection workingproperties = null;
                DataSection dataSection;

                // A saved value that fails to parse, or names a table not in the EDD, is replaced
                // by a fresh section named after eddTableName; the short-circuit means Contains is
                // checked only after a successful parse.
                if (!DataSection.Parse(value, out workingSection) || !_edgeFormat.Edd.Tables.Contains(workingSection.SectionName))
                {
                    workingSection = new DataSection() { SectionName = eddTableName, DisplayName = eddTableName };
                }
                // Saved column properties, if any, are merged into the section so the dialog opens
                // with both; with no properties the section is used alone.
                DataSection.ParseProperties(propertiesValue, out workingproperties);
                if (workingproperties == null)
                {
                    dataSection = workingSection;
                }
                else
                {
                    dataSection = DataSection.MergeDataSections(workingSection, workingproperties);
                }

                DataSectionForm dialog = new DataSectionForm(this._edgeFormat, dataSection, columnsToHide, true);
                dialog.DisableRemoveButton = true;
                // On OK, the section layout is stored under the key and the properties under the
                // key plus "_PROPERTIES", e.g. key X writes X and X_PROPERTIES; cancelling changes
                // nothing.
                if (dialog.ShowDialog() == DialogResult.OK)
                {
                    DataSection section = dialog.Section;
                    section.ToString();
                    SampleFormOptions.SetUserOption(key, section.ToString());
                    section = dialog.Properties;
                    SampleFormOptions.SetUserOption(key + "_PROPERTIES", section.PropertyString());
                }
            }
        }

        /// <summary>
        /// Makes all sections visible and prints a report including all 
        /// the data will be generated inside this method (visibility does not matter).
        /// </summary>
        /// <param name="locationRow">Location Row displayed on this form</param>
        /// <returns>memory streams of the reports</returns>
        public List<TagMemoryStream> GetStreamsToPrint(System.Data.DataRow locationRow)
        {
            List<TagMemoryStream> rets = new List<TagMemoryStream>();

            // The form is switched to the given location before its samples are enumerated.
            UpdateForLocation(locationRow);

            var sampleLocationCol = _edgeFormat.FormatInfo.GetLocationColKey();
            var sampleLocation = locationRow[sampleLocationCol] as string;

            var recordOwner = this.Name;
            // Samples at the location are filtered by the format's location column, then kept only
            // if their record owner equals this form's name.
            foreach (DataRow sampleRow in _edgeFormat.Edd.Tables[SAMPLE_TABLE].Select(String.Format("[{0}] = '{1}'", sampleLocationCol, EscapeFilterValue(sampleLocation))))
            {
                if (sampleRow[COLUMN_RECORD_OWNER].ToString().Equals(recordOwner))
                {
                    // Each qualifying sample is loaded into the form and every section, group box
                    // and activity control is expanded so the print includes all data.
                    UpdateFormSamples(sampleRow[COLUMN_SYS_SAMPLE_CODE].ToString());
                    _climateDataSectionControl.Expanded = true;
                    _sampleDataSectionControl.Expanded = true;
                    _volumnDataSectionControl.Expanded = true;
                    _locationDataSectionControl.Expanded = true;
                    _waterDataSectionControl.Expanded = true;
                    _equipmentDataSectionControl.Expanded = true;
                    this.ultraExpandableGroupBox1.Expanded = true;
                    this.ultraExpandableGroupBox2.Expanded = true;
                    this._fieldResultsUltraExpandableGroupBox.Expanded = true;
                    this.ultraExpandableGroupBox4.Expanded = true;
                    this.ultraExpandableGroupBox5.Expanded = true;

                    foreach (ActivityControl control in this._mainFlowLayoutPanel.Controls.OfType<ActivityControl>().ToList())
                    {
                        control.Expanded = true;
                    }

                    string tabCaption = this._edgeFormat.Config.GetTabCaption(this.Name);
                    // Each report is named caption_location_sample, e.g. caption Field, location
                    // MW-1 and sample S1 give Field_MW-1_S1.
                    string uniqueName = String.Format("{0}_{1}_{2}", tabCaption, sampleLocation.ToString(), sampleRow[COLUMN_SYS_SAMPLE_CODE].ToString());
                    TagMemoryStream stream = SyreRa.EDGE.Extra.Controls.EDGEPrintDocument.GenerateStream(this.edgePrintDocument1, OptionsEdge.GetInstance().EdpDefaultImageType, uniqueName);
                    // A null stream is skipped, so the list can be shorter than the number of
                    // matching samples. The form is left showing the last sample printed.
                    if (stream != null)
                        rets.Add(stream);

                }
            }
            return rets;
        }

        public void EvaluateErrorCounter(List<DataRow> tabRows, ref int countErrors)
        {
            // Only rows equal to the current sample row add to the count; each adds its number of
            // error columns.
            if ((tabRows != null) && (tabRows.Count > 0))
            {
                // make sure each row is part of this tab 
                foreach (DataRow row in tabRows)
                {
                    if (_sampleRow != null && row.Equals(_sampleRow.Row))
                    {
                        // add the number of columns in error of the sample row
                        countErrors += row.GetColumnsInError().Length;
                    }
                }
            }

            // Independently of tabRows, one is subtracted for each sample-row column error flagged
            // as SPM. With three error columns of which one is SPM, the first loop adds three and
            // this loop subtracts one.
            if (_sampleRow != null)
            {
                var errors = _sampleRow.Row.GetColumnsInError();
                EddError edderror = new EddError(string.Empty);
                for (int i = 0; i < errors.Length; i++)
                {
                    string errorMessage = _sampleRow.Row.GetColumnError(errors[i].ColumnName);
                    edderror.Parse(errorMessage);
                    if (edderror.Check(EddErrors.SPM))
                        countErrors--;
                }

                // The assignment sets the alerts button visibility to whether errors remain and a
                // location is loaded, and the text is updated only when it becomes visible.
                if (ultraButton1.Visible = (countErrors > 0 && _locationRow != null))
                    this.ultraButton1.Text = "Alerts: " + countErrors.ToString();
            }
        }

        public void EvaluateRowCounters(List<DataRow> tabRows, ref int countSpm, ref int countSpmEdd, ref int countEddAdHoc)
        {
            // make sure each row is part of this tab 
            if ((tabRows != null) && (tabRows.Count > 0))
            {
                foreach (DataRow row in tabRows)
                {
                    // Sample rows are split by the SPM check: SPM samples raise both SPM counters,
                    // other samples count as ad hoc.
                    if (row.Table.TableName.Equals(SAMPLE_TABLE))
                    {
                        if (EDGE.CustomForms.Helpers.SPMHelper.CheckSPMSampleRow(_edgeFormat.Edd, row[COLUMN_SYS_SAMPLE_CODE].ToString()))
                        {
                            //increment the number of spm controls that exist since the control will be shown to the user
                            countSpmEdd++;
                            countSpm++;
                        }
                        else
                        {
                            countEddAdHoc++;
                        }
                    }
                    else if (row.Table.TableName.Equals("SampleSPM_v1"))
                    {
                        //increment the number of spm controls that exist since the control will be shown to the user
                        countSpm++;
                    }
                    else
                    {
                        countEddAdHoc++;
                    }

                }
            }
        }

        public List<DataRow> GetTabDataRows(List<SyreRa.EDGE.Task> tasks, DataRow locationRow)
        {
            List<DataRow> rowsInTab = new List<DataRow>();

            // Rows are returned only with a location row and a current sample row that is neither
            // deleted nor detached; otherwise the list is empty.
            if (locationRow != null && this._sampleRow != null && this._sampleRow.Row.RowState != DataRowState.Deleted
                && this._sampleRow.Row.RowState != DataRowState.Detached)
            {
                rowsInTab.Add(locationRow);

                // The location's sample and SPM rows are also stored in the sampleRows field as
                // well as added to the result.
                sampleRows = EDGE.CustomForms.Helpers.SPMHelper.GetSampleAndSPMRows(this._edgeFormat, COLUMN_SYS_LOC_CODE, locationRow[COLUMN_SYS_LOC_CODE].ToString());
                rowsInTab.AddRange(sampleRows.Select(x => x.Row));

                // Water purge rows must match both the location code taken from the _locationRow
                // field and the current sample code, so _locationRow must be set when this runs.
                DataRow[] watLevels = this._edgeFormat.Edd.Tables[WATER_PURGE_TABLE].Select(
                    String.Format("[{0}] = '{1}' and [{2}] = '{3}'", COLUMN_SYS_LOC_CODE, EscapeFilterValue(this._locationRow[COLUMN_SYS_LOC_CODE].ToString()), COLUMN_SYS_SAMPLE_CODE, EscapeFilterValue(this._sampleRow.Row[COLUMN_SYS_SAMPLE_CODE].ToString())));

                rowsInTab.AddRange(watLevels);
            }

            return rowsInTab;
        }

        #endregion
    }
}
