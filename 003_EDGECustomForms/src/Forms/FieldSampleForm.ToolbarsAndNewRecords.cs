/*
 * Handles the sample form's two toolbars and builds or removes the records behind the form.
 * UltraToolbarsManagerToolClick lowercases each tool key and branches to layout resets, column
 * choosers, file attachments, activity setup, signature options or sample switching.
 * _cocUltraToolbarsManager_ToolClick does the same for chain-of-custody tools.
 * CreateNewFieldSampleRecord, CreateNewCOC and Delete add or remove rows in _edgeFormat.Edd. They
 * share _sampleRow, _locationRow and the pin lists. Most layout changes follow one order: change
 * the stored option, call UpdateForLocation(null), rebuild the section, then call
 * UpdateForLocations with the location chooser's current selection.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Drawing.Printing;
using System.Linq;
using System.Windows.Forms;
using SyreRa.EDGE;
using SyreRa.EDGE.Forms;
using SyreRa.EDGE.Helpers;
using SyreRa.EDGE.Objects;
using Infragistics.Win.UltraWinToolbars;
using Infragistics.Win.UltraWinGrid;
using SyreRa.EDGE.Controls;
using EDGE.CustomForms.Helpers;
using EDGE.CustomForms.Controls;
using SPMHelper = EDGE.CustomForms.Helpers.SPMHelper;
using EDGE.CustomForms.Forms.Dialogs;
using EDGE.CustomForms.Models;
using SyreRa.EDGE.Objects.EDGE2;
using Sample = SyreRa.EDGE.Objects.EDGE2.Sample;
using Infragistics.Win;

namespace EDGE.CustomForms.Forms
{
	/// <summary>
	/// FieldSampleForm - Sample record form
	/// </summary>
	public partial class FieldSampleForm
	{
        /// <summary>
        /// Handles clicks on the main toolbar. The key is lowercased before matching, so a constant
        /// case label such as ACTIVITY_NEW or RESULT_KEY only matches if its value is lowercase.
        /// Keys that match no case fall to the default branch, which dispatches on prefixes.
        /// </summary>
        private void UltraToolbarsManagerToolClick(object sender, ToolClickEventArgs e)
        {
            switch (e.Tool.Key.ToLower())
            {
                case "max_restore":
                    Main.GetInstance().MaximizeRestore();
                    break;
                case "save":
                    Main.GetInstance().SaveExistingEdd();
                    break;              
                // A new record changes which sample the attachments belong to, so
                // FileAttachmentUpdate runs right after creation.
                case "new":
                    CreateNewFieldSampleRecord();
                    FileAttachmentUpdate();
                    break;
                case "delete":
                    Delete();
                    break;
                case "print":
                    Print();
                    break;
                case "add_files":
                    // This is the first attachment-info row for the sample table, or null if there
                    // is none. The value is passed by ref to ManagePictures as it stands.
                    DataRow dataDictionaryFileAttachmentRow =
                        _edgeFormat.Config.GetFileAttachementInfo(SAMPLE_TABLE).FirstOrDefault();
                 
                    if (_sampleRow != null)
                    {
                        // Attachments are tied to the sample code, so an unnamed sample is refused
                        // and break leaves the switch without touching attachments.
                        if (string.IsNullOrEmpty(_sampleRow.Row[COLUMN_SYS_SAMPLE_CODE].ToString()))
                        {
                            MessageBox.Show("Please name the sys_sample_code.", "Information",
                                MessageBoxButtons.OK, MessageBoxIcon.Information);
                            break;
                        }

                        // The row is copied to a local because ref needs a variable. If
                        // ManagePictures reassigns it, the new row lands only in this local and is
                        // not written back to _sampleRow.
                        DataRow sampleRow = _sampleRow.Row;

                        PhotoManager.ManagePictures(ref _edgeFormat, ref sampleRow, ref dataDictionaryFileAttachmentRow);
                        // After attachments change, the attachment display and both signature
                        // controls are reloaded.
                        FileAttachmentUpdate();
                        ReloadSignatures();
                    }
                    else
                    {
                        MessageBox.Show("Please create/select a field sample record.", "Information",
                            MessageBoxButtons.OK, MessageBoxIcon.Information);
                    }
                    break;

                case "default_layout":
                    // Nothing is reset unless the user answers Yes. The break inside the if and
                    // the break after it both end the case.
                    if (DialogResult.Yes == MessageBox.Show("Are You Sure", "Reset form layout", MessageBoxButtons.YesNo))
                    {
                        UpdateForLocation(null);

                        // Each stored layout string has '|'-separated parts followed by
                        // '¬'-separated entries in pairs, such as "sample_date(Date)" followed by
                        // "Date". Each section's option is written first and the section is
                        // rebuilt from it right after.
                        SampleFormOptions.SetUserOption(SAMPLE_SECTION_KEY,
                                                        "FieldSample_v1|Sample|sys_sample_code¬sys_sample_code¬sample_name¬sample_name¬sample_matrix_code¬sample_matrix_code¬sample_type_code¬sample_type_code¬sample_date(Date)¬Date¬sample_date(Time)¬Time¬sampling_method¬sampling_method¬filter_type¬filter_type¬fld_qualifier¬fld_qualifier¬weather_condition_2¬weather_condition_2¬comment¬comment");
                        RefreshDataSections(SAMPLE_SECTION_KEY, _sampleDataSectionControl);

                        // The purge and climate layouts end with an empty entry part, so those
                        // sections are reset with no stored column entries.
                        SampleFormOptions.SetUserOption(VOLUME_PURGE_SECTION_KEY,
                                                        "WaterLevel_Purge|Purging|");
                        RefreshDataSections(VOLUME_PURGE_SECTION_KEY, _volumnDataSectionControl);


                        SampleFormOptions.SetUserOption(CLIMATE_SECTION_KEY,
                                                        "FieldSample_v1|Climate Conditions|");

                        RefreshDataSections(CLIMATE_SECTION_KEY, _climateDataSectionControl);

                        SampleFormOptions.SetUserOption(LOCATION_SECTION_KEY,
                                                        "Location_v1|Location|project¬project¬sys_loc_code¬sys_loc_code");
                        RefreshDataSections(LOCATION_SECTION_KEY, _locationDataSectionControl);

                        SampleFormOptions.SetUserOption(WATER_LEVEL_SECTION_KEY,
                                                        "WaterLevel_Purge|Water Level|measurement_time¬measurement_time¬historical_reference_elev¬historical_reference_elev¬water_level_depth¬water_level_depth¬measured_depth_of_well¬measured_depth_of_well¬depth_unit¬depth_unit¬calc_vol_purge_method¬calc_vol_purge_method¬length_of_water_column¬length_of_water_column¬well_diameter¬well_diameter¬diameter_unit¬diameter_unit¬well_volume¬well_volume¬well_volumes_to_purge¬well_volumes_to_purge¬purge_vol_calc¬purge_vol_calc¬purge_vol¬purge_vol¬purge_vol_unit¬purge_vol_unit¬flowcell_vol¬flowcell_vol¬historical_range¬historical_range¬pump_vol¬pump_vol¬tubing_diam¬tubing_diam¬tubing_diam_unit¬tubing_diam_unit¬tubing_length¬tubing_length¬overall_flow_rate¬overall_flow_rate¬use_secondary_purge_criteria¬use_secondary_purge_criteria");
                        
                        RefreshDataSections(WATER_LEVEL_SECTION_KEY, _waterDataSectionControl);
                        // Once every section is rebuilt, the form is bound again to the locations
                        // currently selected in the location chooser.
                        UpdateForLocations(Main.GetInstance().GetLocationChooser().GetSelectedLocations());
                        break;
                    }
                    break;
                case "water_level_columns":
                    // Each column-chooser case follows the same order: show the chooser for one
                    // section and table, call UpdateForLocation(null), rebuild that section's
                    // control, then rebind to the selected locations. The list holds columns
                    // passed to the chooser; here it is only the location key.
                    DisplayColumnChooser(WATER_LEVEL_SECTION_KEY, WATER_PURGE_TABLE, new List<string> { COLUMN_SYS_LOC_CODE });
                    UpdateForLocation(null);
                    RefreshDataSections(WATER_LEVEL_SECTION_KEY, _waterDataSectionControl);
                    UpdateForLocations(Main.GetInstance().GetLocationChooser().GetSelectedLocations());

                    break;
                case "volumne_purge_columns":
                    DisplayColumnChooser(VOLUME_PURGE_SECTION_KEY, WATER_PURGE_TABLE,
                                         new List<string> { COLUMN_SYS_LOC_CODE });
                    UpdateForLocation(null);
                    RefreshDataSections(VOLUME_PURGE_SECTION_KEY, _volumnDataSectionControl);
                    UpdateForLocations(Main.GetInstance().GetLocationChooser().GetSelectedLocations());
                    break;

                case "sample_columns":
                    DisplayColumnChooser(SAMPLE_SECTION_KEY, SAMPLE_TABLE);
                    UpdateForLocation(null);

                    RefreshDataSections(SAMPLE_SECTION_KEY, _sampleDataSectionControl);
                    UpdateForLocations(Main.GetInstance().GetLocationChooser().GetSelectedLocations());

                    break;
                case "equipment":
                    DisplayColumnChooser(EQUIPMENT_SECTION_KEY, EQUIPMENT_TABLE,
                                         new List<string> { COLUMN_SYS_LOC_CODE, COLUMN_EDGE_PARENT_ID });
                    UpdateForLocation(null);
                    RefreshDataSections(EQUIPMENT_SECTION_KEY, _equipmentDataSectionControl);
                    UpdateForLocations(Main.GetInstance().GetLocationChooser().GetSelectedLocations());
                    break;
                case "location_columns":
                    DisplayColumnChooser(LOCATION_SECTION_KEY, LOCATION_TABLE);

                    UpdateForLocation(null);
                    RefreshDataSections(LOCATION_SECTION_KEY, _locationDataSectionControl);
                    UpdateForLocations(Main.GetInstance().GetLocationChooser().GetSelectedLocations());
                    break;

                case "climate_conditions":
                    // The climate section draws on the sample table too. This long list of sample
                    // columns is passed as the chooser's third argument, just as the other
                    // sections pass their key columns.
                    List<string> columnsToHide = new List<string>
                                                     {
                                                         COLUMN_SYS_SAMPLE_CODE,
                                                         "sample_name",
                                                         "sample_matrix_code",
                                                         "sample_type_code",
                                                         "sample_source",
                                                         "parent_sample_code",
                                                         "sample_delivery_group",
                                                         COLUMN_SAMPLE_DATE,
                                                         COLUMN_SYS_LOC_CODE,
                                                         "start_depth",
                                                         "end_depth",
                                                         "depth_unit",
                                                         "chain_of_custody",
                                                         "sent_to_lab_date",
                                                         "sample_receipt_date",
                                                         "sampler",
                                                         "sampling_company_code",
                                                         "sampling_reason",
                                                         "sampling_method",
                                                         "task_code",
                                                         "collection_quarter",
                                                         "composite_yn",
                                                         "composite_desc",
                                                         "sample_class",
                                                         "custom_field_1",
                                                         "custom_field_2",
                                                         "custom_field_3",
                                                         "geologic_unit_code",
                                                         "comment",
                                                         "filter_type",
                                                         "custom_field_4",
                                                         "Bottle_ids",
                                                         "equipment_code",
                                                         "weather_condition_1",
                                                         "fld_qualifier",
                                                         "fld_qualifier_note",
                                                         COLUMN_EDGE_ID,
                                                         "sample_start_date",
                                                         "filtered_date",
                                                         "field_lab_name_code",
                                                         "medium",
                                                         "sample_desc"
                                                     };
                    DisplayColumnChooser(CLIMATE_SECTION_KEY, SAMPLE_TABLE, columnsToHide);

                    UpdateForLocation(null);
                    RefreshDataSections(CLIMATE_SECTION_KEY, _climateDataSectionControl);
                    UpdateForLocations(Main.GetInstance().GetLocationChooser().GetSelectedLocations());
                    break;
                case "sections_order":
                    string controlsKeys=string.Empty;
                    // The dialog reorders the sections in _mainFlowLayoutPanel and returns their
                    // keys as one string. That string is stored under CONTROLS_ORDER_KEY whatever
                    // it holds, even if it is empty.
                    ControlOrderDialog.Show(this, _mainFlowLayoutPanel, out controlsKeys);
                    SampleFormOptions.SetUserOption(CONTROLS_ORDER_KEY, controlsKeys);
                    break;
                case ACTIVITY_NEW:
                    // The activity sections are rebuilt only when NewAcitivity returns true.
                    // Otherwise the form is left as it is.
                    if (ActivitySectionSelector.NewAcitivity(_edgeFormat, SampleFormOptions, ACTIVITIES_SECTION_KEY))
                    {
                        UpdateForLocation(null);

                        SetupActivitiesSections();
                        UpdateForLocations(Main.GetInstance().GetLocationChooser().GetSelectedLocations());
                    }
                    break;
                case "edef.export":
                    // The list is cleared before the menu runs, so only entries added by
                    // ShowExportLiteMenu are exported. If the menu adds none, nothing is exported.
                    liteFormList.Clear();
                    ShowExportLiteMenu();
                    if (liteFormList.Count > 0)
							ExportFormDefinition(liteFormList);
                    break;
                case COC_ANALYSIS_KEY:
                    // All five section keys share the same handling: the lowercased key and the
                    // tool go to ToggleVisibility.
                    ToggleVisibility(e.Tool.Key.ToLower(), e.Tool);
                    break;
                case RESULT_KEY:
                    ToggleVisibility(e.Tool.Key.ToLower(), e.Tool);
                    break;
                case RESULT2_KEY:
                    ToggleVisibility(e.Tool.Key.ToLower(), e.Tool);
                    break;
                case CONTAINERS_KEY:
                    ToggleVisibility(e.Tool.Key.ToLower(), e.Tool);
                    break;
                case BATCH_KEY:
                    ToggleVisibility(e.Tool.Key.ToLower(), e.Tool);
                    break;
                default:
                    // Prefixes are tested in order, so a key that starts with "signature_name"
                    // never reaches the SIGNATURE_1_KEY test below.
                    if (e.Tool.Key.ToLower().StartsWith("signature_name"))
                    {
                        var textboxTool = e.Tool as TextBoxTool;
                        if (textboxTool != null)
                        {
                            // Only "signature_name_1" renames the first signature group box. Any
                            // other "signature_name..." key renames the second one,
                            // ultraExpandableGroupBox4. The text is stored in _signatureOptions
                            // and shown as the box caption in one assignment.
                            if (e.Tool.Key.ToLower().Equals("signature_name_1"))
                            {
                                ultraExpandableGroupBox1.Text = _signatureOptions.Signature1Name = textboxTool.Text;
                            }
                            else
                            {
                                ultraExpandableGroupBox4.Text = _signatureOptions.Signature2Name = textboxTool.Text;
                            }
                        }
                    }
                else if (e.Tool.Key.ToLower().StartsWith(SIGNATURE_1_KEY))
                {
                    // A key that exactly equals SIGNATURE_1_KEY sets the first box's visibility. A
                    // longer key with that prefix sets the second box's. In both cases the checked
                    // state goes into _signatureOptions and onto the box.
                    var tool = e.Tool as StateButtonTool;
                    if (tool != null)
                    {
                        if (e.Tool.Key.ToLower().Equals(SIGNATURE_1_KEY))
                        {
                            _signatureOptions.Signature1Visable = ultraExpandableGroupBox1.Visible = tool.Checked;
                        }
                        else
                        {
                            _signatureOptions.Signature2Visable = ultraExpandableGroupBox4.Visible = tool.Checked;
                        }
                    }
                }

                    else if (e.Tool.Key.ToLower().StartsWith("activity_section_"))
                    {

                        // 17 is the length of "activity_section_". The substring is taken from the
                        // key as typed, not the lowercased copy, so the task activity code keeps
                        // its case. For example, "activity_section_Purge" gives "Purge".
                        string taskActivityCode = e.Tool.Key.Substring(17);

                        if (ActivitySectionSelector.UpdateActivity(_edgeFormat, SampleFormOptions,
                                                                   ACTIVITIES_SECTION_KEY,
                                                                   taskActivityCode))
                        {

                            UpdateForLocation(null);

                            SetupActivitiesSections();
                            UpdateForLocations(Main.GetInstance().GetLocationChooser().GetSelectedLocations());
                        }
                    }

                    else if (e.Tool.Key.ToLower().StartsWith("sampleid_"))
                    {
                        // 9 is the length of "sampleid_". The rest of the key as typed is passed
                        // on as the sample code, so "sampleid_MW-01" loads "MW-01".
                        UpdateFormSamples(e.Tool.Key.Substring(9));
                    }
                    
                    break;
            }

        }

        /// <summary>
        /// Reloads both signature controls, which is called after attachments change.
        /// </summary>
        private void ReloadSignatures()
        {
            ucSignature1.LoadSignature();
            ucSignature2.LoadSignature();
        }

        /// <summary>
        /// Handles the chain-of-custody toolbar, using the same lowercased-key dispatch as the main
        /// toolbar.
        /// </summary>
        private void _cocUltraToolbarsManager_ToolClick(object sender, ToolClickEventArgs e)
        {
            switch (e.Tool.Key.ToLower())
            {
                case "new_coc":
                    {
                        CreateNewCOC();
                    }
                    break;
                case "current_coc_selected":
                    ComboBoxTool comboCOC =
                        _cocUltraToolbarsManager.Tools["current_coc_selected"] as ComboBoxTool;

                    if (comboCOC != null)
                    {
                        // The COC chosen in the combo is shown first, and the pinned items are
                        // loaded for it after.
                        UpdateCOCControl(comboCOC.SelectedItem.ToString());
                        LoadPinnedItems();

                    }
                    break;
                case "coc_manager":
                    ComboBoxTool comboBox =
                        _cocUltraToolbarsManager.Tools["current_coc_selected"] as ComboBoxTool;

                    // The selection is saved before the manager opens, since the manager can
                    // change the COC list. The menu is then rebuilt around the saved entry, and
                    // the control is bound again only if the combo still has a selection.
                    string currentSelection = string.Empty;

                    if (comboBox.SelectedItem != null)
                    {
                        currentSelection = comboBox.SelectedItem.ToString();
                    }
                    Main.GetInstance().ShowCocManager();
                    UpdateCOCMenu(currentSelection);

                    if (comboBox.SelectedItem != null)
                    {
                        UpdateCOCControl(comboBox.SelectedItem.ToString());
                    }

                    // The container control is refreshed whether or not a COC is still selected.
                    cocContainerControl1.RefreshData();
                    break;
                case "add_mag_analyte":
                    // Adding analytes needs a current sample with a code and a lab. SPM samples
                    // and samples with no COC id quietly end the case without a message.
                    if (_sampleRow != null)
                    {
                        if (string.IsNullOrEmpty(_sampleRow.Row[COLUMN_SYS_SAMPLE_CODE].ToString()))
                        {
                            MessageBox.Show("Please name the sys_sample_code", "Warning", MessageBoxButtons.OK);
                            break;
                        }
                        else if (_labUltraTextEditor.Text == string.Empty)
                        {
                            MessageBox.Show("Please select a lab from the COC manager", "Warning", MessageBoxButtons.OK);
                            break;
                        }

                        if (_sampleRow.SPM || String.IsNullOrEmpty(cocContainerControl1.COC_Id))
                            break;

                        // The pin list is reset from previousPinList and pinned items are loaded
                        // before the dialog. This gives the baseline that the later set difference
                        // is measured from.
                        currentPinList = previousPinList.ToList();
                        LoadPinnedItems();

                        var x = new AddSaMag(false);

                        if (DialogResult.OK == x.ShowDialog(this))
                        {
                            var mags = x.MAGs;
                            foreach (AddSaMag.AnalysisDetails mag in mags)
                            {
                                // Entries with an empty analyte are skipped. Each of the others
                                // adds one sample/COC row for the current sample code and edge id.
                                if (!string.IsNullOrEmpty(mag.Mag_Analyte))
                                {
                                    COCSelector.AddSampleCOCRow(_edgeFormat, cocContainerControl1.COC_Id,
                                                                _sampleRow.Row[COLUMN_SYS_SAMPLE_CODE].ToString(), mag.Mag_Analyte, mag.ParentMag, string.Empty,
                                                                _sampleRow.Row[COLUMN_EDGE_ID].ToString());

                                }
                            }
                            LoadPinnedItems();

                            // addedMags is the set of names in currentPinList but not in
                            // previousPinList, as the two lists stand after the second
                            // LoadPinnedItems. Only the dialog's analytes whose names appear in
                            // that set have their checkbox removed from cocSelector1.
                            List<string> addedMags = currentPinList.Except(previousPinList).ToList();

                            UpdateCOCControl(cocContainerControl1.COC_Id);
                            cocContainerControl1.RefreshData();

                            foreach (AddSaMag.AnalysisDetails mag in mags)
                            {

                                if (addedMags.Contains(mag.Mag_Analyte))
                                    cocSelector1.RemoveMagCheckBox(mag.Mag_Analyte);
                            }
                        }
                        // The checkbox list is refreshed even when the dialog was cancelled.
                        cocSelector1.RefreshCheckBoxList(currentPinList);
                    }

                    break;
            }

            
        }

        /// <summary>
        /// Builds a new sample row for the current location, or adds only the missing activities to
        /// the current sample. Nothing happens unless CheckLocationTask succeeds. The task it
        /// returns may be null, in which case task columns get null or DBNull.
        /// </summary>
        private void CreateNewFieldSampleRecord()
        {
				Task newOrSelectedTask = null;
			    if (Helpers.Forms.CheckLocationTask(_edgeFormat, _locationRow, out newOrSelectedTask, (_sampleRow != null && _sampleRow.SPM)))
			    {
				    // The flag stays set while the new data is built. It is cleared, and the batch
				    // grid enabled again, only inside this outer if.
				    _creatingNewData = true;
				    bool proceedWithCreate = true;
				    // This prompt only appears for an existing non-SPM sample. If any activity
				    // section is inactive, answering No adds just those activities and skips
				    // creating a sample. With no inactive sections, anything but Yes cancels.
				    if (_sampleRow != null && !_sampleRow.SPM)
				    {
							List<ActivityControl> actvitiyControls =  new List<ActivityControl>();
							foreach (ActivityControl sectionControl in _mainFlowLayoutPanel.Controls.OfType<ActivityControl>())
							{
								
								if(!sectionControl.ActivityActive)
									actvitiyControls.Add(sectionControl);
							}
							if(actvitiyControls.Count>0)
							{
								if (DialogResult.No ==MessageBox.Show("Would you like to create a complete new sample and activity records? Clicking no will add the missing activites", "New Activity?",
							                      MessageBoxButtons.YesNo))
								{
									proceedWithCreate = false;
									DateTime sampleDate;
									// The missing activities take the current sample's date. If
									// that date doesn't parse, no activity is created and no new
									// sample is made either.
									if(DateTime.TryParse(_sampleRow.Row[COLUMN_SAMPLE_DATE].ToString(), out sampleDate))
									{
									foreach(ActivityControl control in actvitiyControls)
									{
										control.NewActivity(newOrSelectedTask!=null?newOrSelectedTask.TaskCode.ToString():null,sampleDate,string.Empty);										
	
									}}							
								}
							}
							else if (DialogResult.Yes !=MessageBox.Show("Create new sample record?", "New Sample?",
						                                MessageBoxButtons.YesNo))
						    {
						        proceedWithCreate = false;
						    }
				    }
				            
				    if (proceedWithCreate)
					    {
					      DataRow newSampleRow = null;
					
					    // An SPM sample is turned into a real row through the sample SPM mapping.
					    // Otherwise a fresh EDD row gets the location key copied from
					    // _locationRow, plus the task code or DBNull.
					    if (_sampleRow != null && _sampleRow.SPM)
					      {
					        newSampleRow = Helpers.SPMHelper.CreateRowFromSPM(_sampleRow.Row, _edgeFormat,
					                                            SAMPLE_TABLE, Helpers.SPMHelper.ReturnSampleSPMMapping());
					      }
					        else
					        {
					            newSampleRow = EDDHelper.CreateEDDRow(_edgeFormat, SAMPLE_TABLE, true);
					            newSampleRow[_edgeFormat.FormatInfo.GetLocationColKey()] =
					                _locationRow[_edgeFormat.FormatInfo.GetLocationColKey()];
					            newSampleRow["task_code"] = newOrSelectedTask != null ? (object)newOrSelectedTask.TaskCode : DBNull.Value;
					        }


					      // The sample date is set in one of three ways. It can be the current
					      // date and time, or today's date followed by " 00:00" when no default
					      // time is set, or the DefaultTimeForProxyMulti text written as it is.
					      if (OptionsEdge.GetInstance().UseCurrentTimeForAutoDate)
					          newSampleRow[COLUMN_SAMPLE_DATE] = DateTime.Now.ToShortDateString() + " " + DateTime.Now.ToShortTimeString();
					      else
					      {
					          if (string.IsNullOrEmpty(OptionsEdge.GetInstance().DefaultTimeForProxyMulti))
					              newSampleRow[COLUMN_SAMPLE_DATE] = DateTime.Now.ToShortDateString() + " 00:00";
					          else
					              newSampleRow[COLUMN_SAMPLE_DATE] = OptionsEdge.GetInstance().DefaultTimeForProxyMulti;
					      }

					        // The record owner is set from Name, trimmed.
					        newSampleRow[COLUMN_RECORD_OWNER] = Name.ToString().Trim();

                           // arrival_start_time is filled with the current time only when the
                           // sample section displays that column. The loop stops at the first
                           // match.
                           foreach(EDGE.CustomForms.Model.SectionColumn sectionColumn in this._sampleDataSectionControl.DisplayColumns)
                           {
                               if (sectionColumn.ColumnName.Equals("arrival_start_time"))
                               {
                                   newSampleRow["arrival_start_time"] =
                                       System.DateTime.Now.ToShortTimeString();
                                   break;
                               }
                               
                           }

					        AddWeather(newSampleRow);

					        if (_locationRow != null)
					        {
					            // Saved location properties with a non-empty DefaultOverride are
					            // written into _locationRow itself, not the new sample row. A
					            // string that fails to parse is skipped.
					            string locationDefaultOptions = SampleFormOptions.GetUserOption(LOCATION_PROPERTIES_KEY);

                                DataSection formSection =null;
                                if (DataSection.ParseProperties(locationDefaultOptions, out formSection))
					            {
                                    if (formSection.PropertyColumns != null)
					                {
                                        for (int k = 0; k < formSection.PropertyColumns.Count; k++)
					                    {
                                            if (!formSection.PropertyColumns[k].DefaultOverride.ToString().Equals(string.Empty))
					                        {
                                                _locationRow[formSection.PropertyColumns[k].ColumnName] = formSection.PropertyColumns[k].DefaultOverride.ToString();
					                            
					                        }
					                    }
					                }
					            }
					        }


					        // The sample and climate property defaults are applied in that order.
					        // If a column has an override in both, the climate value is written
					        // last and wins.
					        List<string> sampleLastAddedList = new List<string>();
					        sampleLastAddedList.Add(SampleFormOptions.GetUserOption(SAMPLE_PROPERTIES_KEY));
					        sampleLastAddedList.Add(SampleFormOptions.GetUserOption(CLIMATE_PROPERTIES_KEY));

					        foreach(string sampleLastAdded in sampleLastAddedList)
					        {
					            DataSection formSection = null;
					            if (DataSection.ParseProperties(sampleLastAdded, out formSection))
					            {
					                if (formSection.PropertyColumns != null)
					                {
					                    for (int k = 0; k < formSection.PropertyColumns.Count; k++)
					                    {
					                        if (!formSection.PropertyColumns[k].DefaultOverride.ToString().Equals(string.Empty))
					                        {
					                            newSampleRow[formSection.PropertyColumns[k].ColumnName] = formSection.PropertyColumns[k].DefaultOverride.ToString();

					                        }
					                    }
					                }
					            }
					        }
					        
					        // _sampleRow must point at the new row before the purge row, activity
					        // sections, activities and equipment are set up, because those steps
					        // work from it.
					        _sampleRow = new SPMHelper.SampleRow(newSampleRow, false);
							GetPurgeRow(_sampleRow.Row);
					        UpdateActivitySections (_locationRow, _sampleRow);
						    DateTime sampleDate;
							if(DateTime.TryParse(_sampleRow.Row[COLUMN_SAMPLE_DATE].ToString(), out sampleDate))
							{
								
							// Every activity section gets a new activity from the sample date. If
							// the date doesn't parse, none is created.
							foreach(ActivityControl control in _mainFlowLayoutPanel.Controls.OfType<ActivityControl>())
							{
								control.NewActivity(newOrSelectedTask!=null?newOrSelectedTask.TaskCode.ToString():null,sampleDate, string.Empty);										
	
							}}						
					        CheckEquipmentCreate (_locationRow, _sampleRow.Row);
					
					        string newSampleCode = newSampleRow[COLUMN_SYS_SAMPLE_CODE].ToString();
							
									// Pinned COC items are reloaded only when the new sample
									// already has a code and the COC table has at least one row.
									if ((!string.IsNullOrEmpty (newSampleCode)) && (_edgeFormat.Edd.Tables[COC_TABLE].Rows.Count > 0))
									{
										LoadPinnedItems();

										currentPinList = previousPinList.ToList();

								        cocSelector1.RefreshCheckBoxList(currentPinList);
									}
					        // Update the form with sample stuff
					        UpdateFormSamples(newSampleCode);
					
							// The location chooser is told that this location's data changed, so
							// its status can be refreshed.
							Main.GetInstance().GetLocationChooser().UpdateDataStatus(_locationRow);
					}
						
				
				_creatingNewData = false;
			    _fieldBatchGrid.Enabled = true;
			}
		}

      

      
        /// <summary>
        /// Creates a COC row from the new-COC dialog and returns it, or returns null if the dialog
        /// isn't confirmed with OK. Values are layered in order: config defaults, then history,
        /// then the dialog's COC id and lab, then fields copied from the matching task row.
        /// </summary>
        private DataRow CreateNewCOC()
        {
            DataRow newCOCRow = null;
            var formCOCNewId = new FormCocNewId();
            formCOCNewId.Text = "Create new COC";
            formCOCNewId.ShowLabSelector();

            formCOCNewId.ShowDialog(ParentForm);
            
            if (formCOCNewId.DialogResult == DialogResult.OK)
            {
                newCOCRow = _edgeFormat.Edd.Tables[COC.TABLE].NewRow();
                string taskKey = string.Empty;
                Task task = Main.GetInstance().GetTaskChooser().GetTask();
                if (task == null)
                    Main.GetInstance().GetTaskChooser().GetTasks();
                // With no current task, taskKey stays empty, so the loop below only matches a
                // Task_v1 row whose task_code is empty.
                if(task!=null)
                    taskKey = task.TaskCode.ToString();
                _edgeFormat.Config.PopulateDefaultValues(ref newCOCRow);

                ControllerManageCOCs.FillCOCFromHistory(ref newCOCRow);
                newCOCRow["chain_of_custody"] = formCOCNewId.CocID;
                newCOCRow[COC.COLUMN_Lab] = formCOCNewId.LabID;

                // The first Task_v1 row whose task_code equals the current task supplies the
                // project, contact, turnaround, PO and quote fields. The loop stops after that
                // row.
                foreach (DataRow dataRow in _edgeFormat.Edd.Tables["Task_v1"].Rows)
                {
                    if (taskKey.Equals(dataRow["task_code"].ToString()))
                    {
                        newCOCRow["project_id"] = dataRow["parent_task_code"].ToString();
                        newCOCRow["project_manager"] = dataRow["contact"].ToString();
                        newCOCRow["turn_around_time"] = dataRow["max_turnaround_days"].ToString();
                        newCOCRow["po_number"] = dataRow["po_number"].ToString();
                        newCOCRow["quote_number"] = dataRow["quote_number"].ToString();
						break;
                    }
                        
                }

                _edgeFormat.Edd.Tables[COC.TABLE].Rows.Add(newCOCRow);

                // The COC menu is rebuilt with the new COC id as its selection.
                UpdateCOCMenu(newCOCRow["chain_of_custody"].ToString());
            }

            return newCOCRow;

        }

        /// <summary>
        /// Deletes the current non-SPM sample and the records tied to it, after a Yes to the
        /// warning. The order is activity records, visible batch rows, COC selection, purge row,
        /// equipment row, then the sample row itself. The form is then reloaded for the same
        /// location.
        /// </summary>
        private void Delete()
        {
            if (_locationRow != null && _sampleRow != null && !_sampleRow.SPM && _sampleRow.Row != null &&
                DialogResult.Yes == MessageBox.Show(this, "Deleting sample record and associated records.",
                                                    "Are you sure?", MessageBoxButtons.YesNo, MessageBoxIcon.Warning))
            {
                foreach (ActivityControl sectionControl in _mainFlowLayoutPanel.Controls.OfType<ActivityControl>())
                {
                 
                    sectionControl.DeleteRecord();
                    
                }
                // Only batch-grid rows that aren't hidden are deleted.
                foreach (UltraGridRow gridRow in _fieldBatchGrid.Rows)
                {
                    if(!gridRow.Hidden)
                         gridRow.Delete();
                }

                cocSelector1.UpdateCOCSelection(false);

                // The purge and equipment rows are found from the sample row, so both lookups
                // happen before the sample row is removed.
                DataRow sampleWaterLevelHistoricalRow = GetPurgeRow(_sampleRow.Row);
                if (sampleWaterLevelHistoricalRow != null)
                {
                    sampleWaterLevelHistoricalRow.Table.Rows.Remove(sampleWaterLevelHistoricalRow);
                    sampleWaterLevelHistoricalRow.Delete();
                }

                DataRow sampleEquipmentRow = GetEquipmentRow(_sampleRow.Row);

                if (sampleEquipmentRow != null)
                {
                    sampleEquipmentRow.Table.Rows.Remove(sampleEquipmentRow);
                    sampleEquipmentRow.Delete();
                }

                _sampleRow.Row.Table.Rows.Remove(_sampleRow.Row);
                _sampleRow.Row.Delete();

                UpdateForLocation(_locationRow);
            }
        }

        /// <summary>
        /// Gives a binder a COC row when it has none. It acts only when a location and sample are
        /// current. If the COC table has rows, the last one returned by Select() is used. Otherwise
        /// a new COC is created through the dialog, and nothing is populated if that is cancelled.
        /// </summary>
        private void NoCocRowPresent(ref IControlRowBinder sender, string value)
        {
            if (_locationRow != null && _sampleRow != null)
            {
                //first check see if there is in fact a COC
                DataRow[] cocRows = _edgeFormat.Edd.Tables[COC.TABLE].Select();

                if (cocRows.Length > 0)
                {
                    sender.PopulateRow(ref cocRows[cocRows.Length - 1]);
                    return;
                }


                DataRow newCOCRow = CreateNewCOC();

                if (newCOCRow != null)
                {
                    sender.PopulateRow(ref newCOCRow);
                }


            }
        }


	}
}
