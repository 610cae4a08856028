/*
 * Keeps the field sample form in step with the selected location and sample. It rebuilds the
 * sample popup menu and refreshes the data sections, field results, activities, containers,
 * signatures and chain of custody list, and it creates water purge or equipment rows when a bound
 * control is edited while no such row exists. Control starts in UpdateForLocations or
 * UpdateForLocation, which set _locationRow and call UpdateFormSamples; that method picks
 * _sampleRow, and the later refreshes read these two shared fields, so they must be set first.
 * Child rows are found by filtering EDD tables on location plus sample code or the sample's EDGE
 * id, taking the last match.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Linq;
using System.Windows.Forms;
using SyreRa.EDGE;
using SyreRa.EDGE.BindingClasses;
using SyreRa.EDGE.Extra.Helpers;
using SyreRa.EDGE.Forms;
using SyreRa.EDGE.Helpers;
using SyreRa.EDGE.Utils;
using SyreRa.EDP;
using Infragistics.Win;
using Infragistics.Win.UltraWinGrid;
using Infragistics.Win.UltraWinToolbars;
using SyreRa.EDGE.Extra.Controls;
using Infragistics.Win.Misc;
using Control = System.Windows.Forms.Control;
using Panel = System.Windows.Forms.Panel;
using TableLayoutPanel = System.Windows.Forms.TableLayoutPanel;
using UltraComboEditor = Infragistics.Win.UltraWinEditors.UltraComboEditor;
using System.Text;
using EDGE.CustomForms.Controls;
using EDGE.CustomForms.Helpers;
using EDGE.CustomForms.Models;
using EDGE.CustomForms.Models.ControlDataModels;
using EDGE.CustomForms.Models.Enums;
using EDGE.CustomForms.WebApiClient;
using EDGE.CustomForms.WebApi.Dtos.Feature;
using SampleRow = EDGE.CustomForms.Helpers.SPMHelper.SampleRow;

namespace EDGE.CustomForms.Forms
{
    public partial class FieldSampleForm : Form, ITabForm, ITab, IFormSnapshot, ITabFormDataStatus, ITabExporterLite
    {
        #region Control Data Changing
        /// <summary>
        /// Runs when a control in the water or volume section receives a value but no purge row is
        /// shown; it does nothing unless both a location and a sample are selected. If a purge row
        /// already exists for the current location and sample code, the sender writes into the last
        /// such row. Otherwise a new row is keyed by location, sample code and sample date and
        /// filled with the user's default overrides. It is then added to the table, the sender
        /// writes its value and every other control in both sections displays the new row.
        /// </summary>
        private void NoWaterPurgeRowPresent(ref IControlRowBinder sender, string value)
        {
            List<string> propLists = new List<string>();
            if (_locationRow != null && _sampleRow != null)
            {
                var table = (_edgeFormat.Edd as EddDataSet)[WATER_PURGE_TABLE] as EddTable;
                var locationColKey = _edgeFormat.FormatInfo.GetLocationColKey();
                object parMeter = null;
                // For any column other than the purge measurement column the typed value is
                // stored; for the purge measurement column the NOT_TAKEN name of
                // ParameterMeasurementData is stored instead.
                parMeter = (!sender.ColumnName.Equals(COLUMN_PURGE_MEASUREMENT)) ? value : EquipmentControlRelevantDataModel.ParameterMeasurementData.NOT_TAKEN.ToString();
                // Codes are passed through EscapeFilterValue before going inside the quoted
                // DataTable.Select literals, so a code containing a quote does not end the literal
                // early.
                var rows = (_edgeFormat.Edd as EddDataSet)[WATER_PURGE_TABLE].Select($"[{locationColKey}] = '{EscapeFilterValue(_locationRow[locationColKey].ToString())}' and [{COLUMN_SYS_SAMPLE_CODE}] = '{EscapeFilterValue(_sampleRow.Row[COLUMN_SYS_SAMPLE_CODE].ToString())}'");
                if (rows.Length > 0)
                {
                    // An existing row is populated directly and none of the default handling below
                    // runs; with several matches only the last one is written.
                    sender.PopulateRow(ref rows[rows.Length - 1]);
                    return;
                }
                //get location cols and put value in here
                var newPurgeRow = table.NewRow();
                newPurgeRow[_edgeFormat.FormatInfo.GetLocationColKey()] = _locationRow[_edgeFormat.FormatInfo.GetLocationColKey()];
                newPurgeRow[COLUMN_SYS_SAMPLE_CODE] = _sampleRow.Row[COLUMN_SYS_SAMPLE_CODE];
                newPurgeRow[COLUMN_SAMPLE_DATE] = _sampleRow.Row[COLUMN_SAMPLE_DATE];
                // The sender's value is copied here only when the purge table has a column of that
                // name; it is still written later through PopulateRow.
                if (newPurgeRow.Table.Columns.Contains(sender.ColumnName))
                {
                    newPurgeRow[sender.ColumnName] = parMeter;
                }

                table.Rows.Add(newPurgeRow);
                // Both options are parsed the same way. Each property column whose DefaultOverride
                // renders as non-empty text overwrites that column of the new row, so when both
                // options name the same column the water level default, applied second, wins.
                propLists.Add(SampleFormOptions.GetUserOption(VOLUME_PROPERTIES_KEY));
                propLists.Add(SampleFormOptions.GetUserOption(WATER_LEVEL_PROPERTIES_KEY));
                if (newPurgeRow != null)
                {
                    foreach (var varData in propLists)
                    {
                        DataSection defaultDataSection = null;
                        if (DataSection.ParseProperties(varData, out defaultDataSection))
                        {
                            for (int i = 0; i < defaultDataSection.PropertyColumns.Count; i++)
                            {
                                if (!defaultDataSection.PropertyColumns[i].DefaultOverride.ToString().Equals(string.Empty))
                                {
                                    newPurgeRow[defaultDataSection.PropertyColumns[i].ColumnName] = defaultDataSection.PropertyColumns[i].DefaultOverride.ToString();
                                }
                            }
                        }
                    }
                }
                // Only the control whose column matches the sender writes into the row through
                // PopulateRow; the rest just display it. Both sections are walked because the
                // volume and water level controls share this one purge row.
                foreach (var control in _volumnDataSectionControl.GetControls())
                {
                    if (control.ProxyControlRowBinder.ColumnName == sender.ColumnName)
                    {
                        control.ProxyControlRowBinder.PopulateRow(ref newPurgeRow);
                    }
                    else
                    {
                        control.DisplayRow(newPurgeRow);
                    }
                }
                foreach (var control in _waterDataSectionControl.GetControls())
                {
                    if (control.ProxyControlRowBinder.ColumnName == sender.ColumnName)
                    {
                        control.ProxyControlRowBinder.PopulateRow(ref newPurgeRow);
                    }
                    else
                    {
                        control.DisplayRow(newPurgeRow);
                    }
                }
            }
        }
        /// <summary>
        /// Equipment counterpart of the purge handler. CreateNewEquipmentRow is forced with
        /// alwaysCreate true, so it returns the existing row or a newly added one whenever both a
        /// location and a sample are selected. The sender then writes into that row and the other
        /// equipment controls display it.
        /// </summary>
        private void NoEquipmentRowPresent(ref IControlRowBinder sender, string value)
        {
            if (_locationRow != null && _sampleRow != null)
            {
                var newEquipmentRow = CreateNewEquipmentRow(_locationRow, _sampleRow.Row, true);
                foreach (var control in _equipmentDataSectionControl.GetControls())
                {
                    if (control.ProxyControlRowBinder.ColumnName == sender.ColumnName)
                    {
                        control.ProxyControlRowBinder.PopulateRow(ref newEquipmentRow);
                    }
                    else
                    {
                        control.DisplayRow(newEquipmentRow);
                    }
                }
            }
        }

        /// <summary>
        /// Adds an equipment row for a sample only while the equipment section is visible; because
        /// alwaysCreate stays false, a row is added only if copied values or defaults give it data.
        /// </summary>
        private void CheckEquipmentCreate(DataRow locationRow, DataRow sampleRow)
        {
            if (_equipmentDataSectionControl.Visible)
            {
                CreateNewEquipmentRow(locationRow, sampleRow);
            }
        }
        /// <summary>
        /// Returns the last equipment row linked to the current location and the sample's EDGE id,
        /// or builds a new one. A new row copies every set column, apart from the excluded ones,
        /// from the last equipment row that has any such value and is not a comment row. It then
        /// applies the user's equipment default overrides. The result is null when either argument
        /// is null, the equipment table is absent, or nothing was copied or defaulted and
        /// alwaysCreate is false.
        /// </summary>
        private DataRow CreateNewEquipmentRow(DataRow locationRow, DataRow sampleRow, bool alwaysCreate = false)
        {
            DataRow newEquipmentRow = null;
            if (locationRow != null && sampleRow != null)
            {
                var equipmentTable = _edgeFormat.Edd.Tables[EQUIPMENT_TABLE] as EddTable;
                if (equipmentTable != null)
                {
                    var locationColKey = _edgeFormat.FormatInfo.GetLocationColKey();
                    // Equipment rows hang off the sample through the parent id column, which holds
                    // the sample's EDGE id. The filter reads the _locationRow and _sampleRow
                    // fields; the parameters are only checked for null.
                    var rows = equipmentTable.Select($"[{locationColKey}] = '{EscapeFilterValue(_locationRow[locationColKey].ToString())}' and [{COLUMN_EDGE_PARENT_ID}] = '{_sampleRow.Row[COLUMN_EDGE_ID]}'");

                    if (rows.Length > 0)
                    {
                        newEquipmentRow = rows[rows.Length - 1];
                    }
                    else
                    {
                        bool hasData = false;
                        newEquipmentRow = equipmentTable.NewRow();
                        // These columns are left out of both the "has any value" filter and the
                        // copy, so a new row never inherits another row's parent link, location,
                        // datalogger fields, Errors or Line.
                        List<string> nonDefaultFields = new List<string>() { COLUMN_EDGE_PARENT_ID, _edgeFormat.FormatInfo.GetLocationColKey(), "datalogger_present", "datalogger_specific", "Errors", "Line" };
                        List<string> RecordStateList = new List<string>();
                        StringBuilder sb = new StringBuilder();
                        foreach (DataColumn col in equipmentTable.Columns)
                        {
                            if (!nonDefaultFields.Contains(col.ColumnName))
                            {
                                RecordStateList.Add(col.ColumnName);
                                if (sb.Length > 0)
                                {
                                    sb.Append(" or ");
                                }
                                // Example: with columns a and b remaining, the filter becomes
                                // "(not (a IS null)) or (not (b IS null))", which selects rows
                                // where at least one of them is set.
                                sb.Append(string.Format("(not ({0} IS null))", col.ColumnName.ToString()));
                            }
                        }
                        rows = equipmentTable.Select(sb.ToString());

                        // Only the last matching row serves as the template. If that row is a
                        // comment row, nothing is copied and no earlier row is tried.
                        DataRow referenceEquipmentRow = (rows.Length > 0 && !equipmentTable.IsCommentRow(rows[rows.Length - 1])) ? rows[rows.Length - 1] : null;
                        if (referenceEquipmentRow != null)
                        {
                            foreach (var varState in RecordStateList)
                            {
                                if (!referenceEquipmentRow.IsNull(varState))
                                {
                                    // hasData records that at least one value came from the
                                    // template, which later decides whether the row is added.
                                    hasData = true;
                                    newEquipmentRow[varState] = referenceEquipmentRow[varState];
                                }
                            }
                        }
                        // The keys are set after the copy, so the new row always points at the
                        // current location and sample rather than at the template's.
                        newEquipmentRow[_edgeFormat.FormatInfo.GetLocationColKey()] = _locationRow[_edgeFormat.FormatInfo.GetLocationColKey()];
                        newEquipmentRow[COLUMN_EDGE_PARENT_ID] = _sampleRow.Row[COLUMN_EDGE_ID];

                        List<string> RecordStateList2 = new List<string>();
                        // A one-item list walked like the purge defaults; any non-empty default
                        // override also marks the row as having data.
                        RecordStateList2.Add(SampleFormOptions.GetUserOption(EQUIPMENT_PROPERTIES_KEY));
                        if (newEquipmentRow != null)
                        {
                            foreach (var varState in RecordStateList2)
                            {
                                DataSection defaultDataSection = null;
                                if (DataSection.ParseProperties(varState, out defaultDataSection))
                                {
                                    for (int i = 0; i < defaultDataSection.PropertyColumns.Count; i++)
                                    {
                                        if (!defaultDataSection.PropertyColumns[i].DefaultOverride.ToString().Equals(string.Empty))
                                        {
                                            hasData = true;
                                            newEquipmentRow[defaultDataSection.PropertyColumns[i].ColumnName] = defaultDataSection.PropertyColumns[i].DefaultOverride.ToString();
                                        }
                                    }
                                }
                            }
                        }
                        // The row joins the table only when it carries copied or default data, or
                        // when the caller forces creation; otherwise null is returned so callers
                        // see that no row exists.
                        if (hasData || alwaysCreate)
                        {
                            equipmentTable.Rows.Add(newEquipmentRow);
                        }
                        else
                        {
                            newEquipmentRow = null;
                        }
                    }
                }
            }
            return newEquipmentRow;
        }
        #endregion Control Data Changing

        #region Update
        /// <summary>
        /// Update the form for a list of rows
        /// </summary>
        /// <param name="locations">locations</param>
        private void UpdateForLocations(List<DataRow> locations)
        {
            // One location becomes the current row. Several are kept in _locationRowList, but
            // locationRow stays null, so the form shows no single location. A null or empty list
            // leaves _locationRowList untouched and clears the form.
            DataRow locationRow = null;
            if (locations != null && locations.Count == 1)
            {
                locationRow = locations[0];
                _locationRowList = new List<DataRow>(locations);
            }
            else if (locations != null && locations.Count > 1)
            {
                _locationRowList = new List<DataRow>(locations);
            }
            UpdateForLocation(locationRow);
        }
        /// <summary>
        /// Update the form for a row
        /// </summary>
        /// <param name="location">loc code</param>
        private void UpdateForLocation(DataRow location)
        {
            // _locationRow must be set before UpdateFormSamples, which reads it to find samples;
            // passing null there selects the latest sample.
            _locationRow = location;
            UpdateFormSamples(null);
            UpdatedLinkedButton(location);
        }

        /// <summary>
        /// Update the list of samples for a location
        /// </summary>
        /// <param name="sampleIdToDisplay">The sample ID to display</param>
        private void UpdateFormSamples(string sampleIdToDisplay)
        {
            // Each popup button is also a tool in the toolbar manager, so it is removed there,
            // from the last index down, before the popup list is cleared. Without this, the Exists
            // check further down would find the stale tool and skip re-adding the button.
            PopupMenuTool popup = ultraToolbarsManager1.Tools["SampleID"] as PopupMenuTool;
            if (popup != null)
            {
                for (int i = popup.Tools.Count; i > 0; i--)
                {
                    ultraToolbarsManager1.Tools.Remove(popup.Tools[i - 1]);
                }
                popup.Tools.Clear();
                popup.SharedProps.Caption = "Sample (0)";
            }
            // The selection is reset first; if no listed sample matches the code to display,
            // _sampleRow stays null and the form falls into its no-input state below.
            _sampleRow = null;
            sampleRows = new List<SampleRow>();
            if (_locationRow != null)
            {
                var locationColKey = _edgeFormat.FormatInfo.GetLocationColKey();
                var locationCode = _locationRow[locationColKey] as string;
                sampleRows = SPMHelper.GetSampleAndSPMRows(_edgeFormat, locationColKey, locationCode);
                if (sampleRows.Count > 0)
                {
                    // With no explicit id, the last row returned by GetSampleAndSPMRows is shown;
                    // for samples S1, S2, S3 that is S3.
                    string sampleCodeToDisplay = sampleIdToDisplay ?? sampleRows.Last().Row[COLUMN_SYS_SAMPLE_CODE].ToString();
                    foreach (var sampleRow in sampleRows)
                    {
                        string sampleId = sampleRow.Row[COLUMN_SYS_SAMPLE_CODE].ToString();
                        string recordOwner = string.Empty;
                        // SPM rows have no record owner read. A sample is listed only when its
                        // owner is empty or equals the form's trimmed Name, so samples owned under
                        // another name are not offered.
                        if (!sampleRow.SPM)
                        {
                            recordOwner = sampleRow.Row[COLUMN_RECORD_OWNER].ToString();
                        }
                        if (recordOwner.Equals(Name.Trim()) || recordOwner.Equals(string.Empty))
                        {
                            // Tool keys are "SampleID_" plus the sample code, so a repeated code
                            // yields one button, and only the first row with that code can become
                            // the selected sample.
                            if (!ultraToolbarsManager1.Tools.Exists("SampleID_" + sampleId))
                            {
                                ButtonTool btnTool = new ButtonTool("SampleID_" + sampleId);
                                btnTool.Tag = sampleRow;
                                btnTool.SharedProps.Caption = sampleId;
                                if (sampleRow.SPM)
                                {
                                    btnTool.SharedProps.Caption += " SPM";
                                }
                                ultraToolbarsManager1.Tools.Add(btnTool);

                                popup.Tools.AddTool("SampleID_" + sampleId);
                                if (sampleId.Equals(sampleCodeToDisplay))
                                {
                                    _sampleRow = sampleRow;
                                    // Alert count is the number of error columns on the sample row
                                    // minus those whose error parses as DATA_NOT_MIGRATED. For
                                    // example, three error columns with one not-migrated error
                                    // gives "Alerts: 2".
                                    int iIndividualError = 0;
                                    iIndividualError = iIndividualError + _sampleRow.Row.GetColumnsInError().Length;

                                    DataColumn[] cols = _sampleRow.Row.GetColumnsInError();
                                    EddError recColError = new EddError(string.Empty);
                                    for (int i = 0; i < cols.Length; i++)
                                    {
                                        String sErr = _sampleRow.Row.GetColumnError(cols[i].ColumnName);
                                        recColError.Parse(sErr);
                                        if (recColError.Check(EddErrors.DATA_NOT_MIGRATED))
                                        {
                                            iIndividualError = iIndividualError - 1;
                                        }
                                    }

                                    // The assignment sets the button's visibility, and the same
                                    // value decides whether the caption is rewritten; with no
                                    // alerts the button is hidden and its text is left as it was.
                                    if (ultraButton1.Visible = (iIndividualError > 0 && _locationRow != null))
                                    {
                                        ultraButton1.Text = "Alerts: " + iIndividualError.ToString();
                                    }

                                    // Bold marks the button of the sample now on display.
                                    btnTool.SharedProps.AppearancesSmall.Appearance.FontData.Bold = DefaultableBoolean.True;
                                }
                            }
                        }
                    }
                    if (sampleRows.Count > 0)
                    {
                        // The caption counts the buttons actually added after owner filtering and
                        // duplicate codes, not sampleRows.Count.
                        popup.SharedProps.Caption = $"Sample ({popup.Tools.Count.ToString()})";
                    }
                }
            }
            if (_sampleRow == null)
            {
                // A new chain of custody can only be started while a sample is selected.
                _cocUltraToolbarsManager.Tools["new_coc"].SharedProps.Enabled = false;
            }
            else
            {
                _cocUltraToolbarsManager.Tools["new_coc"].SharedProps.Enabled = true;
            }

            if (_sampleRow == null || _sampleRow.SPM)
            //if _sampleRow == null no input mode, if SPM is true is present and disabled
            {
                // No sample: every section is blanked, and the data sections stay enabled without
                // records. SPM sample: the data sections display the SPM row but are disabled, and
                // the chain of custody link is cleared by passing null.
                UpdateContainers(null);
                if (_fieldResultsControl1.Visible)
                {
                    _fieldResultsControl1.UpdateData(null, null, false, false);
                }
                if (_fieldResultsControl2.Visible)
                {
                    _fieldResultsControl2.UpdateData(null, null, false, false);
                }
                UpdateActivitySections(null, null);
                UpdateContainers(null);
                ucSignature1.Enabled = ucSignature2.Enabled = false;
                ucSignature1.DataRow = ucSignature2.DataRow = null;
                if (_sampleRow == null)
                {
                    UpdateDataSections(null, enable: true);
                }
                else
                {
                    UpdateDataSections(_sampleRow.Row, enable: false);
                    SPMHelper.LinkSampleToSPMCOC(_edgeFormat, null);
                }
            }
            else
            {
                // Editable sample: both field result controls get the sample and location with
                // different flags; the first control's last flag follows whether the second
                // control is visible.
                UpdateDataSections(_sampleRow.Row);
                if (_fieldResultsControl1.Visible)
                {
                    _fieldResultsControl1.UpdateData(_sampleRow.Row, _locationRow, false, _fieldResultsControl2.Visible);
                }
                if (_fieldResultsControl2.Visible)
                {
                    _fieldResultsControl2.UpdateData(_sampleRow.Row, _locationRow, true, true);
                }

                UpdateActivitySections(_locationRow, _sampleRow);
                UpdateContainers(_sampleRow.Row[COLUMN_SYS_SAMPLE_CODE].ToString());
                SPMHelper.LinkSampleToSPMCOC(_edgeFormat, _sampleRow.Row);
                ucSignature1.Enabled = ucSignature2.Enabled = true;
                ucSignature1.DataRow = ucSignature2.DataRow = _sampleRow.Row;
            }
            // These follow-ups run for every outcome and read _sampleRow, so they must stay after
            // the selection above. currentPinList becomes a new list copied from previousPinList
            // once LoadPinnedItems has run.
            UpdateCOCMenu();
            LoadPinnedItems();
            currentPinList = previousPinList.ToList();
            FileAttachmentUpdate();
            UpdatePartner();
        }

        /// <summary>
        /// The location section receives the location only when a sample is given, so a null sample
        /// clears every section. The water and volume sections share the row from GetPurgeRow and
        /// are never enabled without a sample. The equipment section is only given a record when
        /// enable is true, so for a disabled SPM sample it is not refreshed, only disabled.
        /// </summary>
        private void UpdateDataSections(DataRow sampleRow, bool enable = true)
        {
            DataRow locationRow = sampleRow != null ? _locationRow : null;
            _locationDataSectionControl.UpdateForLocation(locationRow);
            _locationDataSectionControl.Enabled = enable;
            _sampleDataSectionControl.UpdateForRecord(sampleRow);
            _sampleDataSectionControl.Enabled = enable;
            _climateDataSectionControl.UpdateForRecord(sampleRow);
            _climateDataSectionControl.Enabled = enable;

            DataRow purgeRow = GetPurgeRow(sampleRow);
            _waterDataSectionControl.UpdateForRecord(purgeRow);
            _waterDataSectionControl.Enabled = enable && (sampleRow != null);
            if (_waterDataSectionControl.Enabled && purgeRow != null && !purgeRow.IsNull(COLUMN_VOL_UNIT))
            {
                // Replays a change of the volume unit column through WaterPurgeColumnChanged, so
                // the unit handling is applied to the loaded row as if the value had just been
                // set. This only happens when the water section is enabled and the row has a unit.
                WaterPurgeColumnChanged(this, new DataColumnChangeEventArgs(purgeRow, purgeRow.Table.Columns[COLUMN_VOL_UNIT], purgeRow[COLUMN_VOL_UNIT]));
            }
            // do not create a purge record if none exists
            _volumnDataSectionControl.UpdateForRecord(purgeRow);
            // The volume section displays the existing purge row or nothing; no purge row is
            // created here.
            _volumnDataSectionControl.Enabled = enable && (sampleRow != null);

            if (enable)
            {
                DataRow equipmentRow = GetEquipmentRow(sampleRow);
                _equipmentDataSectionControl.UpdateForRecord(equipmentRow);
            }
            _equipmentDataSectionControl.Enabled = enable && (sampleRow != null);
            _fieldBatchGrid.Enabled = enable;
        }

        /// <summary>
        /// Finds the last purge row matching the sample's own location code and sample code. It
        /// returns null when the sample row is null or either code is empty.
        /// </summary>
        private DataRow GetPurgeRow(DataRow sampleRow)
        {
            DataRow purgeRow = null;
            if (sampleRow != null && !string.IsNullOrEmpty(sampleRow[COLUMN_SYS_LOC_CODE].ToString()) && !string.IsNullOrEmpty(sampleRow[COLUMN_SYS_SAMPLE_CODE].ToString()))
            {
                var rows = (_edgeFormat.Edd as EddDataSet)[WATER_PURGE_TABLE].Select($"[{COLUMN_SYS_LOC_CODE}] = '{EscapeFilterValue(sampleRow[COLUMN_SYS_LOC_CODE].ToString())}' and [{COLUMN_SYS_SAMPLE_CODE}] = '{EscapeFilterValue(sampleRow[COLUMN_SYS_SAMPLE_CODE].ToString())}'");
                if (rows.Length > 0)
                {
                    purgeRow = rows[rows.Length - 1];
                }
            }
            return purgeRow;
        }
        /// <summary>
        /// Matches the parent id to the sample's EDGE id, the same link CreateNewEquipmentRow
        /// writes, so a row created there is found here; the last match wins.
        /// </summary>
        private DataRow GetEquipmentRow(DataRow sampleRow)
        {
            DataRow equipmentRow = null;
            if (sampleRow != null && !string.IsNullOrEmpty(sampleRow[COLUMN_SYS_LOC_CODE].ToString()) && !string.IsNullOrEmpty(sampleRow[COLUMN_EDGE_ID].ToString()))
            {
                var rows = (_edgeFormat.Edd as EddDataSet)[EQUIPMENT_TABLE].Select($"[{COLUMN_SYS_LOC_CODE}] = '{EscapeFilterValue(sampleRow[COLUMN_SYS_LOC_CODE].ToString())}' and [{COLUMN_EDGE_PARENT_ID}] = '{sampleRow[COLUMN_EDGE_ID].ToString()}'");
                if (rows.Length > 0)
                {
                    equipmentRow = rows[rows.Length - 1];
                }
            }
            return equipmentRow;
        }

        /// <summary>
        /// The user option is a '|'-separated list passed as categories to ignore. When the
        /// location carries alert_purge_criteria, activities for that criteria are shown; otherwise
        /// category activities are removed. Each ActivityControl then gets the location and the
        /// sample date, or null for both when there is no sample or it is SPM.
        /// </summary>
        private void UpdateActivitySections(DataRow locationRow, SampleRow sampleRow)
        {
            string activitiesCategories = SampleFormOptions.GetUserOption(ACTIVITIES_SECTION_KEY);
            List<string> ignoreCategories = new List<string>();
            if (!string.IsNullOrEmpty(activitiesCategories))
            {
                ignoreCategories = activitiesCategories.CreatSVList('|', StringSplitOptions.None);
            }

            if (locationRow != null && !locationRow.IsNull("alert_purge_criteria") && !string.IsNullOrEmpty(locationRow["alert_purge_criteria"].ToString()))
            {
                ActivityForm.UpdateActivitiesByCategory(_edgeFormat, _mainFlowLayoutPanel, locationRow["alert_purge_criteria"].ToString(), ignoreCategories);
            }
            else
            {
                ActivityForm.RemoveCategoryActivities(_mainFlowLayoutPanel, ignoreCategories);
            }

            DataRow activityLocationRow = locationRow;
            string actDate = null;
            if (sampleRow != null && !sampleRow.SPM && sampleRow.Row != null)
            {
                actDate = sampleRow.Row[COLUMN_SAMPLE_DATE].ToString();
            }
            else
            {
                activityLocationRow = null;
            }

            foreach (var activityControl in _mainFlowLayoutPanel.Controls.OfType<ActivityControl>())
            {
                activityControl.UpdateForLocation(activityLocationRow, actDate);
            }
        }

        /// <summary>
        /// The activity link shows when some SPM activity at the location, other than water level,
        /// has no location parameter row whose parameter code equals the activity code. The water
        /// level link shows when the location has water level SPM activities but no water level
        /// rows. The group box is visible if either link is shown, and a null location hides all
        /// three.
        /// </summary>
        private void UpdatedLinkedButton(DataRow locationRow)
        {
            bool activityLinkPresent = false;
            bool waterLevelLinkPresent = false;
            if (locationRow != null)
            {
                if ((_edgeFormat.Edd as EddDataSet).Tables.Contains(SPM_ACTIVITY_TABLE) && (_edgeFormat.Edd as EddDataSet).Tables.Contains(LOC_PARAM_TABLE))
                {
                    var rows = (_edgeFormat.Edd as EddDataSet)[SPM_ACTIVITY_TABLE].Select($"{COLUMN_SYS_LOC_CODE} = '{EscapeFilterValue(locationRow[COLUMN_SYS_LOC_CODE].ToString())}' and {COLUMN_ACTIVITY_CODE} <> '{CONST_WATER_LEVEL}'");
                    if (rows.Length > 0)
                    {
                        foreach (var row in rows)
                        {
                            if (!row.IsNull(COLUMN_ACTIVITY_CODE))
                            {
                                // Each pass overwrites the flag, so the break is what keeps a true
                                // result. For example, with activities A and B and a parameter row
                                // only for A, A gives false and B gives true and stops the loop.
                                activityLinkPresent = (_edgeFormat.Edd as EddDataSet)[LOC_PARAM_TABLE].Select($"{COLUMN_SYS_LOC_CODE} = '{EscapeFilterValue(locationRow[COLUMN_SYS_LOC_CODE].ToString())}' and {COLUMN_PARAM_CODE} = '{row[COLUMN_ACTIVITY_CODE]}'").Length == 0;
                                if (activityLinkPresent)
                                {
                                    break;
                                }
                            }
                        }
                    }
                }
                if ((_edgeFormat.Edd as EddDataSet).Tables.Contains(SPM_ACTIVITY_TABLE) && (_edgeFormat.Edd as EddDataSet).Tables.Contains(TABLE_WATER_LEVEL))
                {
                    var rows = (_edgeFormat.Edd as EddDataSet)[SPM_ACTIVITY_TABLE].Select($"{COLUMN_SYS_LOC_CODE} = '{EscapeFilterValue(locationRow[COLUMN_SYS_LOC_CODE].ToString())}' and {COLUMN_ACTIVITY_CODE} = '{CONST_WATER_LEVEL}'");
                    if (rows.Length > 0)
                    {
                        foreach (var row in rows)
                        {
                            if (!row.IsNull(COLUMN_ACTIVITY_CODE))
                            {
                                waterLevelLinkPresent = (_edgeFormat.Edd as EddDataSet)[TABLE_WATER_LEVEL].Select($"{COLUMN_SYS_LOC_CODE} = '{EscapeFilterValue(locationRow[COLUMN_SYS_LOC_CODE].ToString())}'").Length == 0;
                                if (waterLevelLinkPresent)
                                {
                                    break;
                                }
                            }
                        }
                    }
                }
            }

            _activitiesLinkLabel.Visible = activityLinkPresent;
            _waterLevelLinkLabel.Visible = waterLevelLinkPresent;
            _spmWorkUltraExpandableGroupBox.Visible = waterLevelLinkPresent || activityLinkPresent;
        }

        private void FileAttachmentUpdate()
        {
            // Only the first attachment configuration for the sample table is used. When a
            // configuration and a sample exist but no file rows come back, the caption is left
            // unchanged.
            var fileConfig = _edgeFormat.Config.GetFileAttachementInfo(SAMPLE_TABLE).FirstOrDefault();

            if (fileConfig != null && _sampleRow != null)
            {
                var fileRows = PhotoManager.GetFileRows(_edgeFormat, _sampleRow.Row, fileConfig);
                if (fileRows != null)
                {
                    int count = fileRows.Count();
                    ultraToolbarsManager1.Tools["add_files"].SharedProps.Caption = $"Files ({count})";
                }
            }
            else
            {
                ultraToolbarsManager1.Tools["add_files"].SharedProps.Caption = "Files (0)";
            }
        }

        /// <summary>
        /// Rebuilds the sample popup from the cached sampleRows without querying again and keeps
        /// _sampleRow selected. The column name is lowercased before comparison, and the current
        /// sample's button is bolded by matching its present code. The file caption and batch
        /// partner code are then refreshed.
        /// </summary>
        private void SampleListUpdate(object sender, DataColumnChangeEventArgs e)
        {
            //rebuild the list of samples if the sample_id changes
            if (e.Column.ColumnName.ToLower().Equals(COLUMN_SYS_SAMPLE_CODE) && _sampleRow != null && _locationRow != null)
            {
                PopupMenuTool popup = ultraToolbarsManager1.Tools["SampleID"] as PopupMenuTool;
                if (popup != null)
                {
                    for (int i = popup.Tools.Count; i > 0; i--)
                    {
                        ultraToolbarsManager1.Tools.Remove(popup.Tools[i - 1]);
                    }
                    popup.Tools.Clear();
                    popup.SharedProps.Caption = "Sample (0)";
                }
                foreach (SampleRow sampleRow in sampleRows)
                {
                    string sampleId = sampleRow.Row[COLUMN_SYS_SAMPLE_CODE].ToString();
                    string recordOwner = string.Empty;
                    if (!sampleRow.SPM)
                    {
                        recordOwner = sampleRow.Row[COLUMN_RECORD_OWNER].ToString();
                    }
                    if (recordOwner.Equals(Name.Trim()) || recordOwner.Equals(string.Empty))
                    {
                        if (!ultraToolbarsManager1.Tools.Exists("SampleID_" + sampleId))
                        {
                            ButtonTool btnTool = new ButtonTool("SampleID_" + sampleId);
                            btnTool.Tag = sampleRow;
                            btnTool.SharedProps.Caption = sampleId;
                            if (sampleRow.SPM)
                            {
                                btnTool.SharedProps.Caption += " SPM";
                            }
                            ultraToolbarsManager1.Tools.Add(btnTool);

                            popup.Tools.AddTool("SampleID_" + sampleId);
                            if (sampleId.Equals(_sampleRow.Row[COLUMN_SYS_SAMPLE_CODE].ToString()))
                            {
                                btnTool.SharedProps.AppearancesSmall.Appearance.FontData.Bold = DefaultableBoolean.True;
                            }
                        }
                    }
                }
                if (sampleRows.Count > 0)
                {
                    popup.SharedProps.Caption = $"Sample ({popup.Tools.Count.ToString()})";
                }
                FileAttachmentUpdate();
                UpdateSampleCodeForBatchPartner();
            }
        }
        /// <summary>
        /// A null code means no sample: the filter is emptied and the control disabled. Otherwise
        /// the control is enabled and filtered to that single sample code.
        /// </summary>
        private void UpdateContainers(string sysSampleCode)
        {
            if (sysSampleCode != null)
            {
                cocContainerControl1.Enabled = true;
                cocContainerControl1.FilterSamples(new List<string> { sysSampleCode });
            }
            else
            {
                //Dont enable the container control when sample_id is null
                cocContainerControl1.FilterSamples(new List<string>());
                cocContainerControl1.Enabled = false;
            }
        }
        #endregion Update

        #region Chain of Custody
        /// <summary>
        /// Lists every chain of custody row only for a selected non-SPM sample. It selects
        /// cocToShow when found, the last match if repeated; with no cocToShow it selects the last
        /// entry. An unknown cocToShow, or no entries, leaves the index at -1.
        /// </summary>
        private void UpdateCOCMenu(string cocToShow = null)
        {
            ComboBoxTool cocBox = _cocUltraToolbarsManager.Tools["current_coc_selected"] as ComboBoxTool;
            if (cocBox != null)
            {
                cocBox.ValueList.ValueListItems.Clear();
            }
            int selectIndex = -1;
            if (_sampleRow != null && !_sampleRow.SPM)
            {
                foreach (DataRow row in (_edgeFormat.Edd as EddDataSet)[COC_TABLE].Select())
                {
                    cocBox.ValueList.ValueListItems.Add(row["chain_of_custody"].ToString());
                    if (cocToShow != null && row["chain_of_custody"].ToString().Equals(cocToShow))
                    {
                        selectIndex = cocBox.ValueList.ValueListItems.Count - 1;
                    }
                }
                if (cocToShow == null && cocBox.ValueList.ValueListItems.Count > 0)
                {
                    selectIndex = cocBox.ValueList.ValueListItems.Count - 1;
                }
            }

            // When the target index equals the current one, UpdateCOCControl is called directly
            // with the current item, so the control refreshes even though the index does not move;
            // otherwise only the index is set.
            if (cocBox.SelectedIndex == selectIndex)
            {
                string cocNo = null;
                if (cocBox.SelectedItem != null)
                {
                    cocNo = cocBox.SelectedItem.ToString();
                }
                UpdateCOCControl(cocNo);
            }
            cocBox.SelectedIndex = selectIndex;
        }
        private void COCSampleUpdate(object sender, DataColumnChangeEventArgs e)
        {
            // Ignored while _creatingNewData is set. Otherwise the new sample code, with the
            // sample's location code and EDGE id, is passed to cocSelector1, and the containers
            // are filtered to the new code.
            if (!_creatingNewData && e.Column.ColumnName.ToLower().Equals(COLUMN_SYS_SAMPLE_CODE) && _sampleRow != null && _locationRow != null)
            {
                cocSelector1.UpdateSampleCode(_sampleRow.Row[COLUMN_SYS_LOC_CODE].ToString(), _sampleRow.Row[COLUMN_SYS_SAMPLE_CODE].ToString(), _sampleRow.Row[COLUMN_EDGE_ID].ToString());
                UpdateContainers(_sampleRow.Row[COLUMN_SYS_SAMPLE_CODE].ToString());
            }
        }
        #endregion Chain of Custody
    }
}
