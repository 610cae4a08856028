/*
 * Builds the form definitions for export to the lite tool from the selected locations and their
 * samples, and also holds several UI handlers of the sample form. ShowExportLiteMenu checks the
 * selection and counts samples per location through SPMHelper. It then asks a LiteExportMode
 * dialog for a mode and lets CreateForms call CreateFormDefinition for each location and sample
 * pair it chooses. Each definition gets up to five field groups (location, sample, climate, water
 * level, volume purge), filled by ObtainLiteFields or, for SPM samples, ObtainLiteFieldsFromSPM.
 * The result is stored in liteFormList, and ExportFormDefinition later hands a list to the
 * liteManager set by EnableExportToLite, so that method must run first.
 */
using System;
using System.Xml.Serialization;
using System.Collections.Generic;
using System.Linq;
using System.Drawing.Text;
using System.Data;
using System.Windows.Forms;

using SyreRa.EDGE;
using SyreRa.EDP;
using SyreRa.EDGE.Forms;
using SyreRa.EDGE.Core.WarningSuppression;
using SyreRa.EDGE.Core.Interfaces;

using EDGE.CustomForms.Helpers;
using EDGE.CustomForms.Controls;
using EDGE.CustomForms.Forms.Popups;
using Infragistics.Win.UltraWinEditors;
using Infragistics.Win.Misc;
using EDGE.CustomForms.Models;


namespace EDGE.CustomForms.Forms
{
    public partial class FieldSampleForm : Form, ITabForm, ITab, IFormSnapshot, ITabFormDataStatus, ITabExporterLite
    {
        //************************************
        // EXPORT TO LITE
        //************************************

        public void ObtainLiteFieldsFromSPM(LiteFormFieldGroup group, List<string> columns, string tableName, DataRow eddRow)
        {

            // ord counts every column of the list, including those skipped below, so field order
            // numbers can have gaps where a location code or task_code column stood.
            int ord = 1;

            // Primary key columns come from the results proxy's master table; each one is later
            // translated through the SPM mapping to find where its value sits in eddRow.
            DataColumn[] primKeys = _fieldResultsControl1.Proxy.GetTableMaster().PrimaryKey;
            
            // Indexing here needs a non-null eddRow that has a scheduled_task_code column.
            // CreateFormDefinition only calls this method when the sample row is present and
            // flagged SPM.
            string task_code = eddRow["scheduled_task_code"].ToString();
            string loc_code = eddRow[COLUMN_SYS_LOC_CODE].ToString();
            foreach (string _name in columns)
            {
                string name = _name;
                string label = _edgeFormat.Config.GetColumnCaption(tableName, _name);
                // ord is incremented before the skip test, so with columns [sys_loc_code, a, b]
                // the fields a and b get orders 2 and 3.
                int order = ord++;

                string type = "";
                string length = "255";
                string lookupsTable = "";
                string lookupsCol = "";

                // Location code and task_code get no field in the group; CreateFormDefinition
                // builds the LiteForm itself from the task and location codes.
                if (name.Equals(COLUMN_SYS_LOC_CODE) || name.Equals("task_code"))
                {
                    continue;
                }

                // The EDD format column decides the field's type name and its lookup table and
                // column; the length is always "255" whatever the column type.
                DataColumn formatColumn = _edgeFormat.Edd.Tables[tableName].Columns[_name];

                type = LiteFormField.GetTypeName(formatColumn);
                length = "255";
                LiteFormField.DetermineLookup(formatColumn , ref lookupsTable, ref lookupsCol);

                LiteFormField field = new LiteFormField(group, name, label, order, tableName, _name, type, length, lookupsTable, lookupsCol);


                // Scans the form's groups for one named by the sample section key. A sample code
                // field is tied to that group's sample code field, looked up first under
                // SAMPLE_TABLE and then under "SampleSPM_v1", and is then marked private.
                List<LiteFormFieldGroup> gps = group.Form.GetGroups();

                bool found2 = false;
                foreach (LiteFormFieldGroup gp in gps)
                {
                    if (gp.Name.Equals(SAMPLE_SECTION_KEY) && field.Name.Equals(COLUMN_SYS_SAMPLE_CODE))
                    {
                        LiteFormField smplRecField = LiteFormField.FindFieldForTableColumn(gp.GetFields(), SAMPLE_TABLE, COLUMN_SYS_SAMPLE_CODE);
                        if (smplRecField == null)
                        {
                            smplRecField = LiteFormField.FindFieldForTableColumn(gp.GetFields(), "SampleSPM_v1", COLUMN_SYS_SAMPLE_CODE);
                        }
                        field.AddSourceField(smplRecField);
                        field.IsPrivate = true;
                        found2 = true;
                        break;
                    }
                }

                // Only when no sample section link was made can a location code field of the water
                // purge table be marked private instead.
                if (!found2)
                {
                    if (tableName.Equals(WATER_PURGE_TABLE) && field.Name.Equals(COLUMN_SYS_LOC_CODE))
                    {
                        field.IsPrivate = true;
                    }
                }

                //add the primarykeys from the row into the field - 
                //required for fieldAnalyte objects to create DVs
                List<SyreRa.EDGE.Data.DataTableProxyMulti.Mapping> maps = EDGE.CustomForms.Helpers.SPMHelper.ReturnSampleSPMMapping();
                // Each master key gets a primary value on the field. When the SPM mapping has no
                // entry for the key, the value is DBNull. Otherwise it is read from eddRow under
                // the SPM column name and stored against the EDD column name. For example, if the
                // mapping pairs EDD column A with SPM column B, the field stores eddRow[B] for A.
                foreach (DataColumn key in primKeys)
                {
                    SyreRa.EDGE.Data.DataTableProxyMulti.Mapping map = SyreRa.EDGE.Data.DataTableProxyMulti.Mapping.FindByEddColumn(key.ColumnName, ref maps);
                    if (map == null)
                    {
                        // The key column object is taken from eddRow's own table when a row
                        // exists, else from the EDD format table of the same name.
                        if (eddRow != null)
                        {
                            field.SetPrimaryValue(eddRow.Table.Columns[key.ColumnName], System.DBNull.Value);
                        }
                        else
                        {
                            field.SetPrimaryValue(_edgeFormat.Edd.Tables[tableName].Columns[key.ColumnName], System.DBNull.Value);
                        }
                        continue;
                    }

                    if (eddRow != null)
                    {
                        object val = eddRow[map.SpmColumnName];
                        field.SetPrimaryValue(eddRow.Table.Columns[map.EddColumnName], val);
                    }
                    else
                    {
                        object val = eddRow[map.SpmColumnName];
                        field.SetPrimaryValue(_edgeFormat.Edd.Tables[tableName].Columns[map.EddColumnName], val);
                    }

                }

                // The field's own value is set only when its column appears in the SPM mapping,
                // read under the mapped SPM name; unmapped columns are left without a value.
                SyreRa.EDGE.Data.DataTableProxyMulti.Mapping eddMap = SyreRa.EDGE.Data.DataTableProxyMulti.Mapping.FindByEddColumn(_name, ref maps);
                if (eddMap != null)
                {
                    field.SetFieldValue(eddRow, eddMap.SpmColumnName);
                }

                // Keeps a reference to the source row on every field built from it.
                field.ExportedRow = eddRow;


            }
            
        }
        /// <summary>
        /// Non-SPM version of the field builder. Values are read from eddRow under each column's
        /// own name; with no row, every field gets dummy primary key values. Fields that end up
        /// private are then linked to the sample code field of the sample section group.
        /// </summary>
        private void ObtainLiteFields(LiteFormFieldGroup group, List<string> columns, string tableName, DataRow eddRow)
        {
            int ord = 1;

            // Prepare Dummy Primary Values for Export
            string dummyPrimaryValue = LiteFormField.GetDummyPrimaryValue();
            List<LiteFormFieldGroup> gps = group.Form.GetGroups();
            bool found = false;
            // primKey lives for the whole call, so every field of the group shares one dummy value
            // per key column. The first column fills it, and later Add calls throw
            // ArgumentException, which is ignored. For a table with keys A and B and three
            // columns, two dummy values are made and all three fields get them.
            Dictionary<string, string> primKey = new Dictionary<string, string>();

            foreach (string _name in columns)
            {
                string name = _name;
                string label = _edgeFormat.Config.GetColumnCaption(tableName, _name);
                // As in the SPM variant, skipped columns still consume an order number.
                int order = ord++;

                string type = "";
                string length = "255";
                string lookupsTable = "";
                string lookupsCol = "";

                if (name.Equals(COLUMN_SYS_LOC_CODE) || name.Equals("task_code"))
                {
                    continue;
                }

                DataColumn locationColumn = _edgeFormat.Edd.Tables[tableName].Columns[_name];

                // Type and lookup come from the format column; the variable name does not limit
                // this to location tables, since sample and purge tables also pass through here.
                type = LiteFormField.GetTypeName(locationColumn);
                length = "255";
                LiteFormField.DetermineLookup(locationColumn , ref lookupsTable, ref lookupsCol);


                LiteFormField field = new LiteFormField(group, name, label, order, tableName, _name, type, length, lookupsTable, lookupsCol);


                if (eddRow != null)
                {
                    // With a real row, the field value and ExportedRow come from it, and
                    // SetPrimaryValuesFromPK copies the row's key values onto the field.
                    field.SetFieldValue(eddRow, _name);
                    field.ExportedRow = eddRow;

                    // Set Primary Values from eddRow

                    field.SetPrimaryValuesFromPK(eddRow);
                }
                else
                {
                    // Without a row, the key columns come from the format table, and each one gets
                    // a dummy value that is created once and then reused from primKey.
                    DataColumn[] tablePks = _edgeFormat.Edd.Tables[tableName].PrimaryKey;
                    List<string> dummyPKCols = new List<string>();
                    foreach (DataColumn dummyCol in tablePks)
                    {
                        try
                        {
                            primKey.Add(dummyCol.ColumnName, LiteFormField.GetDummyPrimaryValue());
                        }
                        catch (ArgumentException)
                        {
                            // This column has already been added to primKey
                        }

                    }
                    for (int i = 0; i < tablePks.Length; i++)
                    {
                        field.SetPrimaryValue(tablePks[i], primKey[tablePks[i].ColumnName]);
                    }
                }

                // found is declared once per call and never reset. After the first sample code
                // field in a sample section group is marked private, the water purge location test
                // below is skipped for the remaining columns.
                foreach (LiteFormFieldGroup lfg in gps)
                {
                    if (lfg.Name.Equals(SAMPLE_SECTION_KEY) && field.Name.Equals(COLUMN_SYS_SAMPLE_CODE))
                    {
                        field.IsPrivate = true;
                        found = true;
                        break;
                    }
                }

                if (!found)
                {
                    if (tableName.Equals(WATER_PURGE_TABLE) && field.Name.Equals(COLUMN_SYS_LOC_CODE))
                    {
                        field.IsPrivate = true;
                    }
                }

                // A private field is linked to the sample record's sample code field, searched
                // under SAMPLE_TABLE and then "SampleSPM_v1" in the first sample section group.
                // Its value is copied from that field only when its own value is null or empty.
                if (field.IsPrivate)
                {
                    foreach (LiteFormFieldGroup gp in group.Form.GetGroups())
                    {
                        if (gp.Name.Equals(SAMPLE_SECTION_KEY))
                        {
                            LiteFormField smplRecField = LiteFormField.FindFieldForTableColumn(gp.GetFields(), SAMPLE_TABLE, COLUMN_SYS_SAMPLE_CODE);
                            if (smplRecField == null)
                            {
                                smplRecField = LiteFormField.FindFieldForTableColumn(gp.GetFields(), "SampleSPM_v1", COLUMN_SYS_SAMPLE_CODE);
                            }
                            field.AddSourceField(smplRecField);

                            if (field.GetValue() == null || field.GetValue().Equals(string.Empty))
                            {
                                // The target column is looked up in tableName by the field name,
                                // which equals the column name after the type suffix stripping
                                // done by the caller.
                                field.SetFieldValue(_edgeFormat.Edd.Tables[tableName].Columns[field.Name], smplRecField.GetValue());
                            }
                            break;
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Stores the manager that ExportFormDefinition uses, and shows or hides the second
        /// toolbar, which holds the lite export commands.
        /// </summary>
        public void EnableExportToLite(LiteManager liteManager, bool enableFlag)
        {
            this.liteManager = liteManager;
            ultraToolbarsManager1.Toolbars[1].Visible = enableFlag;
        }

        void ITabExporterLite.Handler_Form_LiteToolbar_AddItemsToExport(object sender)
        {
            // Routes the external request through the same tool click handler as the "edef.export"
            // toolbar button, so both paths behave alike.
            UltraToolbarsManagerToolClick(sender, new Infragistics.Win.UltraWinToolbars.ToolClickEventArgs(ultraToolbarsManager1.Tools["edef.export"]));
        }

        /// <summary>
        /// Depends on EnableExportToLite having set liteManager beforehand.
        /// </summary>
        public void ExportFormDefinition(List<LiteForm> liteFormList)
        {
            liteManager.AddToExport(liteFormList);
        }

        /// <summary>
        /// Checks run in order: at least one location, at least one visible analyte column, then at
        /// least one sample. The first failing check shows a warning and ends the export. The built
        /// forms are stored in the liteFormList field rather than returned.
        /// </summary>
        private void ShowExportLiteMenu()
        {
            //Define if the button is enable
            List<EDGE.CustomForms.Helpers.SPMHelper.SampleRow> sampleList = new List<EDGE.CustomForms.Helpers.SPMHelper.SampleRow>();
            // The mode dialog is primed with sample and location counts through
            // SetRadioButtonsForLocation before GetExportMode reads the user's choice.
            SyreRa.EDGE.Forms.LiteExportMode expMode = new SyreRa.EDGE.Forms.LiteExportMode();
            LiteExportMode.ExportModes mode;
            bool containsSamples = true;

            if (_locationRowList.Count == 0)
            {
                MessageBox.Show("No task or location selected.", "Warning", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                return;
            }
            if (!_fieldResultsControl1.Proxy.IsVisibleResultColumns())
            {
                MessageBox.Show("Export not possible with no visible Analyte Columns.", "No Visible Field Analytes", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                return;
            }
            // With several locations, samples are summed across all of them. For example,
            // locations with 2, 0 and 1 sample rows give count 3 and SetRadioButtonsForLocation(3,
            // 3).
            if (_locationRowList.Count > 1)
            {
                int count = 0;
                foreach (DataRow locationRow in _locationRowList)
                {
                    if (locationRow != null)
                    {
                        string colKey = _edgeFormat.FormatInfo.GetLocationColKey();
                        // The as cast yields null when the location key value is not a string, and
                        // that null is passed on to GetSampleAndSPMRows.
                        string locCode = locationRow[colKey] as string;
                        sampleList = EDGE.CustomForms.Helpers.SPMHelper.GetSampleAndSPMRows(_edgeFormat, colKey, locCode);
                        count = count + sampleList.Count();
                    }
                }
                if (count == 0)
                    containsSamples = false;
                else if (count > 0)
                    expMode.SetRadioButtonsForLocation(count, _locationRowList.Count);
            }
            else if (_locationRowList.Count == 1)
            {
                // With a single location, one or more samples both lead to the same
                // SetRadioButtonsForLocation(count, 1) call; zero samples ends the export below.
                DataRow row = _locationRowList[0];
                if (row != null)
                {
                    string colKey = _edgeFormat.FormatInfo.GetLocationColKey();
                    string locCode = row[colKey] as string;
                    sampleList = EDGE.CustomForms.Helpers.SPMHelper.GetSampleAndSPMRows(_edgeFormat, colKey, locCode);
                    if(sampleList.Count() > 1)
                        expMode.SetRadioButtonsForLocation(sampleList.Count, 1);
                    else if (sampleList.Count() == 1)
                        expMode.SetRadioButtonsForLocation(sampleList.Count, 1);
                    else if (sampleList.Count() == 0)
                        containsSamples = false;
                }
            }

            // The mode is only requested when at least one sample row was found.
            if(containsSamples) 
                mode = expMode.GetExportMode();
            else 
            { 
                MessageBox.Show("Export Failed. No samples found.", "No Samples", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                return;
            }
            
            liteFormList = CreateForms(mode, containsSamples);

        }

        /// <summary>
        /// Chooses which location and sample pairs get a definition; any definition returned as
        /// null by CreateFormDefinition is dropped from the list.
        /// </summary>
        private List<LiteForm> CreateForms(LiteExportMode.ExportModes mode, bool containsSamples)
        {
            List<EDGE.CustomForms.Helpers.SPMHelper.SampleRow> rows = new List<EDGE.CustomForms.Helpers.SPMHelper.SampleRow>();
            LiteForm lf;
            List<LiteForm> sampleLiteForms = new List<LiteForm>();

            //No Samples
            if (!containsSamples)
            {
                // With no samples, each location gets one form whose sample side uses dummy keys.
                foreach (DataRow locationRow in _locationRowList)
                {
                    lf = CreateFormDefinition(locationRow, null);
                    if (lf != null)
                    {
                        sampleLiteForms.Add(lf);
                    }
                }
            }
            //Create for All
            else if (mode.Equals(LiteExportMode.ExportModes.All))
            {
                // All mode builds one form per sample or SPM row of every location; locations
                // without rows add nothing. For example, two locations with 2 and 1 rows give 3
                // forms.
                foreach (DataRow locationRow in _locationRowList)
                {
                    if (locationRow != null)
                    {
                        string colKey = _edgeFormat.FormatInfo.GetLocationColKey();
                        string locCode = locationRow[colKey] as string;
                        rows = EDGE.CustomForms.Helpers.SPMHelper.GetSampleAndSPMRows(_edgeFormat, colKey, locCode);
                        if (rows.Count > 0)
                        {
                            foreach (EDGE.CustomForms.Helpers.SPMHelper.SampleRow sampleRow in rows)
                            {
                                lf = CreateFormDefinition(locationRow, sampleRow);
                                if (lf != null)
                                {
                                    sampleLiteForms.Add(lf);
                                }
                            }
                        }
                    }
                }
            }
            //Create for Single
            else if (mode.Equals(LiteExportMode.ExportModes.Single))
            {
                // Single mode uses the form's current _sampleRow, not the lists from SPMHelper. It
                // yields a form only when exactly one location is selected and the current sample
                // has a DataRow.
                if (_locationRowList.Count == 1)
                {
                    DataRow locationRow = _locationRowList[0];
                    if (_sampleRow != null && _sampleRow.Row != null)
                    {
                        DataRow sampleRow = _sampleRow.Row;
                        lf = CreateFormDefinition(locationRow, _sampleRow);
                        if (lf != null)
                        {
                            sampleLiteForms.Add(lf);
                        }
                    }
                }
            }
            else if (mode.Equals(LiteExportMode.ExportModes.NoSample))
            {
                // NoSample mode builds one sample-less form per selected location; the
                // one-location and many-location branches produce the same result.
                if (_locationRowList.Count == 1)
                {
                    DataRow locationRow = _locationRowList[0];
                    lf = CreateFormDefinition(locationRow, null);
                    if (lf != null)
                    {
                        sampleLiteForms.Add(lf);
                    }
                }
                else if (_locationRowList.Count > 1)
                {
                    foreach (DataRow locationRow in _locationRowList)
                    {
                        lf = CreateFormDefinition(locationRow, null);
                        if (lf != null)
                        {
                            sampleLiteForms.Add(lf);
                        }
                    }
                }
            }

            return sampleLiteForms;

        }


        /// <summary>
        /// Marks key fields as required, locks them when they already hold a value, and sets their
        /// primary value from the row. When no row is given or reading it throws, a dummy value is
        /// used instead. Keys per table: sample code for SAMPLE_TABLE; location code for
        /// LOCATION_TABLE; sample code, measurement_time and location code for WATER_PURGE_TABLE.
        /// </summary>
        private void AttachPKValues(LiteFormField field, string table, DataRow row, LiteFormFieldGroup group)
        {
            string sampleCode = COLUMN_SYS_SAMPLE_CODE;
            string locColCode = COLUMN_SYS_LOC_CODE;
            string measTime = "measurement_time";

            switch (table)
            {
                case SAMPLE_TABLE:
                    {
                        if (field.Name.Equals(sampleCode))
                        {
                            field.IsRequired = true;
                            if (field.HasValue())
                            {
                                field.IsLocked = true;
                            }
                            if (row != null)
                            {
                                // If reading the sample code from the row throws, the field falls
                                // back to a dummy primary value, so export can go on without it.
                                try
                                {
                                    field.SetPrimaryValue(row.Table.Columns[sampleCode], row[sampleCode]);
                                }
                                catch
                                {
                                    field.SetPrimaryValue(row.Table.Columns[sampleCode], LiteFormField.GetDummyPrimaryValue());
                                }
                            }
                            else
                            {
                                field.SetPrimaryValue(_edgeFormat.Edd.Tables[SAMPLE_TABLE].Columns[sampleCode], LiteFormField.GetDummyPrimaryValue());
                            }
                        }
                        break;
                    }

                case LOCATION_TABLE:
                    {
                        if (field.Name.Equals(locColCode))
                        {
                            field.IsRequired = true;
                            if (field.HasValue())
                            {
                                field.IsLocked = true;
                            }
                            
                            if (row != null)
                            {
                                try
                                {
                                    field.SetPrimaryValue(row.Table.Columns[locColCode], row[locColCode]);
                                }
                                catch
                                {
                                    field.SetPrimaryValue(row.Table.Columns[locColCode], LiteFormField.GetDummyPrimaryValue());
                                }
                            }
                            else
                            {
                                field.SetPrimaryValue(_edgeFormat.Edd.Tables[LOCATION_TABLE].Columns[locColCode], LiteFormField.GetDummyPrimaryValue());
                            }
                        }

                        break;
                    }

                case WATER_PURGE_TABLE:
                    {
                        // Sample code and measurement time together identify a purge row, so both
                        // are handled as keys here.
                        if (field.Name.Equals(sampleCode) || field.Name.Equals(measTime))
                        {
                            field.IsRequired = true;
                            if (field.HasValue())
                            {
                                field.IsLocked = true;
                            }
                            
                            if (row != null)
                            {
                                try
                                {
                                    field.SetPrimaryValue(row.Table.Columns[field.Name], row[field.Name]);

                                }
                                catch
                                {
                                    field.SetPrimaryValue(row.Table.Columns[field.Name], LiteFormField.GetDummyPrimaryValue());
                                }
                            }
                            else
                            {
                                field.SetPrimaryValue(_edgeFormat.Edd.Tables[WATER_PURGE_TABLE].Columns[field.Name], LiteFormField.GetDummyPrimaryValue());
                            }
                        }
                        else if (field.Name.Equals(locColCode))
                        {
                            field.IsRequired = true;
                            if (field.HasValue())
                            {
                                field.IsLocked = true;
                            }
                            // The purge location key takes the form's Location value rather than
                            // the row's column value, which keeps it equal to the form's location
                            // code.
                            field.SetPrimaryValue(row.Table.Columns[field.Name], group.Form.Location);
                        }

                        break;
                    }
            }
        }

        /// <summary>
        /// Builds one LiteForm for a location and an optional sample. It returns null when no
        /// locations are selected, when no task code can be found, or when both purge and sample
        /// column lists are empty.
        /// </summary>
        private LiteForm CreateFormDefinition(DataRow locationRow, EDGE.CustomForms.Helpers.SPMHelper.SampleRow sampleRow)
        {
            List<LiteForm> liteFormList = new List<LiteForm>();
            LiteForm liteForm = null;

            DataRow sampleDataRow = sampleRow != null ? sampleRow.Row : null;
            DataRow locationDataRow = locationRow;
            DataRow dataRow = null;

            string task_code = "";
            //If form is null
            if(_locationRowList == null || _locationRowList.Count == 0)
            {
                return null;
            }

            if (locationDataRow != null)
            {
                string colKey = _edgeFormat.FormatInfo.GetLocationColKey();
                string locCode = locationDataRow[colKey] as string;
                // Without a sample, the task code comes from the main window's task chooser; if it
                // holds no tasks, no form is built.
                if (sampleDataRow == null)
                {
                    if (SyreRa.EDGE.Forms.Main.GetInstance().GetTaskChooser().GetTasks().Count >= 1)
                    {
                        task_code = SyreRa.EDGE.Forms.Main.GetInstance().GetTaskChooser().GetTaskCode();
                    }
                    else
                    {
                        return null;
                    }
                }
                else
                {
                    // With a sample, the task code is read under the format's task code key,
                    // falling back to "scheduled_task_code". If both reads throw, the form is
                    // abandoned.
                    try
                    {
                        try
                        {
                            task_code = sampleDataRow[_edgeFormat.FormatInfo.GetTaskCodeKey()].ToString();
                        }
                        catch
                        {
                            task_code = sampleDataRow["scheduled_task_code"].ToString();
                        }

                    }
                    catch
                    {
                        return null;
                    }
                }



                // The form title is the text currently shown in the form's title label.
                string locTitle = _titleLabel.Text;
                liteForm = new LiteForm(task_code, locCode, locTitle);

                //location data

                List<string> locationCols = GetVisableColumns(LOCATION_SECTION_KEY);
                // Removes "(Date)" and "(Time)" suffixes from the saved column names, so that they
                // match EDD column names.
                locationCols = StripTypeNameFromColumn(locationCols);

                if (locationCols.Count > 0)
                {
                    LiteFormFieldGroup firstGroup = new LiteFormFieldGroup(liteForm, LOCATION_SECTION_KEY, LOCATION_SECTION_KEY);
                    // Location values are exported only together with a sample. A sample-less form
                    // gets a null row, so its location fields carry dummy primary keys.
                    if (sampleRow != null)
                    {
                        dataRow = locationDataRow;
                    }
                    else
                    {
                        dataRow = null;
                    }

                    ObtainLiteFields(firstGroup, locationCols, LOCATION_TABLE, dataRow);

                    // The location group is added only if it received fields, since every location
                    // column may have been skipped as a location or task code.
                    if (firstGroup.GetFields().Count > 0 )
                    {
                        liteForm.AddGroup(firstGroup);
                    }
                }



                List<string> sampleCols = GetVisableColumns(SAMPLE_SECTION_KEY);
                List<string> analyteCols = _fieldResultsControl1.Proxy.GetColumnCopyMasterToDetail();

                // Inserting the sample date and then the sample code at index 0 gives [sample
                // code, sample date, ...]. Union keeps the first copy of each name. For example,
                // visible [x, sample code] becomes [sample code, sample date, x] followed by
                // analyte columns not already listed.
                sampleCols.Insert(0, COLUMN_SAMPLE_DATE);
                sampleCols.Insert(0, COLUMN_SYS_SAMPLE_CODE);

                List<string> secGroupColumns = sampleCols.Union(analyteCols).ToList<string>();

                secGroupColumns = StripTypeNameFromColumn(secGroupColumns);


                // The two inserted columns guarantee a non-empty list here, so every form gets a
                // sample group.
                if (secGroupColumns.Count > 0)
                {
                    LiteFormFieldGroup secondGroup = new LiteFormFieldGroup(liteForm, SAMPLE_SECTION_KEY, SAMPLE_SECTION_KEY);

                    if (sampleRow != null)
                    {
                        dataRow = sampleDataRow;
                    }
                    else
                    {
                        dataRow = null;
                    }

                    // Rows flagged SPM use the mapping-based builder; ordinary sample rows and
                    // sample-less forms use the direct one.
                    if (sampleRow != null && sampleRow.SPM)
                    {
                        ObtainLiteFieldsFromSPM(secondGroup, secGroupColumns, SAMPLE_TABLE, dataRow);
                    }
                    else
                    {
                        ObtainLiteFields(secondGroup, secGroupColumns, SAMPLE_TABLE, dataRow);
                    }

                    liteForm.AddGroup(secondGroup);
                }


                // Climate columns are also read from SAMPLE_TABLE and from the same sample row.
                List<string> climateCols = GetVisableColumns(CLIMATE_SECTION_KEY);
                climateCols = StripTypeNameFromColumn(climateCols);
                
                if (climateCols.Count > 0)
                {
                    LiteFormFieldGroup thirdGroup = new LiteFormFieldGroup(liteForm, CLIMATE_SECTION_KEY, CLIMATE_SECTION_KEY);

                    if (sampleRow != null)
                    {
                        dataRow = sampleDataRow;
                    }
                    else
                    {
                        dataRow = null;
                    }

                    if (sampleRow != null && sampleRow.SPM)
                    {
                        ObtainLiteFieldsFromSPM(thirdGroup, climateCols, SAMPLE_TABLE, dataRow);
                    }
                    else
                    {
                        ObtainLiteFields(thirdGroup, climateCols, SAMPLE_TABLE, dataRow);
                    }
                    liteForm.AddGroup(thirdGroup);
                }

                List<string> purgeCols = GetVisableColumns(WATER_LEVEL_SECTION_KEY);
                purgeCols = StripTypeNameFromColumn(purgeCols);

                if (purgeCols.Count == 0 && sampleCols.Count == 0)
                {
                    return null;
                }

                // Putting the sample code first lets the water level fields carry the sample code
                // key of the purge table.
                if (purgeCols.Count != 0)
                {
                    purgeCols.Insert(0, COLUMN_SYS_SAMPLE_CODE);
                }

                if (purgeCols.Count > 0)
                {
                    LiteFormFieldGroup fourthGroup = new LiteFormFieldGroup(liteForm, WATER_LEVEL_SECTION_KEY, WATER_LEVEL_SECTION_KEY);

                    if (sampleRow != null)
                    {
                        // The purge row is the water purge row for this location and this sample.
                        DataRow purgeRow = FindPurgeRow(locCode, sampleDataRow);
                        dataRow = purgeRow;
                    }
                    else
                    {
                        dataRow = null;
                    }

                    ObtainLiteFields(fourthGroup, purgeCols, WATER_PURGE_TABLE, dataRow);

                    liteForm.AddGroup(fourthGroup);
                }

                List<string> volPurgeCols = GetVisableColumns(VOLUME_PURGE_SECTION_KEY);
                volPurgeCols = StripTypeNameFromColumn(volPurgeCols);

                // When both purge groups show measurement_time, it is kept only in the water level
                // group, so the same purge table column is not exported twice.
                if (volPurgeCols.Contains("measurement_time") && purgeCols.Contains("measurement_time"))
                {
                    volPurgeCols.Remove("measurement_time");
                }

                if (volPurgeCols.Count > 0)
                {
                    LiteFormFieldGroup fifthGroup = new LiteFormFieldGroup(liteForm, VOLUME_PURGE_SECTION_KEY, VOLUME_PURGE_SECTION_KEY);

                    if (sampleRow != null)
                    {
                        DataRow purgeRow = FindPurgeRow(locCode, sampleDataRow);

                        dataRow = purgeRow;
                    }
                    else
                    {
                        dataRow = null;
                    }

                    ObtainLiteFields(fifthGroup, volPurgeCols, WATER_PURGE_TABLE, dataRow);



                    liteForm.AddGroup(fifthGroup);
                }

                
                // The field analysis detail section is added only when a real sample row exists.
                if (sampleDataRow != null)
                {
                    _fieldResultsControl1.Proxy.AddToLiteForm_Detail(liteForm, "Field Analysis", true);
                }
            }

            return liteForm;
        }

        private void flowLayoutPanel2_SizeChanged(object sender, EventArgs e)
        {
            // Keeps the expandable group box 80 pixels taller than its flow panel, so the panel
            // stays fully visible as it grows.
            ultraExpandableGroupBox2.Height = 80 + flowLayoutPanel2.Height;
        }

        private void FieldResultsControl1_SizeChanged(object sender, EventArgs e)
        {
            // The results group boxes keep a 50 pixel margin over their results control.
            _fieldResultsUltraExpandableGroupBox.Height = 50 + _fieldResultsControl1.Height;
        }

        private void FieldResultsControl2_SizeChanged(object sender, EventArgs e)
        {
            _fieldResults2UltraExpandableGroupBox.Height = 50 + _fieldResultsControl2.Height;
        }

        private void WaterPurgeColumnChanged(object sender, DataColumnChangeEventArgs e)
        {
            // Units are only pushed for a non-SPM sample with a row and when a remap file is
            // loaded, because the analyte codes come from that remap.
            if (_locationRow != null && _sampleRow != null && !_sampleRow.SPM && _sampleRow.Row != null && _edgeFormat.Rvf != null)
            {
                if (e.Column.ColumnName.Equals(COLUMN_VOL_UNIT))
                {
                    if (!e.Row.IsNull(COLUMN_VOL_UNIT))
                    {
                        string volume_unit = e.Row[COLUMN_VOL_UNIT].ToString();
                        if (!String.IsNullOrEmpty(volume_unit))
                        {
                            // The volume purge analyte in both results grids takes the new volume
                            // unit unchanged.
                            string casRn = EDDHelper.GetRemapInternal("edge_alert_purge", "cas_rn", "VOL_PURGE", _edgeFormat.Rvf);
                            if (!String.IsNullOrEmpty(casRn))
                            {
                                _fieldResultsControl1.Proxy.SetRowUnit(casRn, string.Empty, string.Empty, volume_unit);
                                _fieldResultsControl2.Proxy.SetRowUnit(casRn, string.Empty, string.Empty, volume_unit);
                            }

                            casRn = EDDHelper.GetRemapInternal("edge_alert_purge", "cas_rn", "FLOW_RATE", _edgeFormat.Rvf);
                            if (!String.IsNullOrEmpty(casRn))
                            {
                                string unit = volume_unit.ToLower();
                                // Litre spellings gain an "m" prefix with their casing kept, for
                                // example "Liter" becomes "mLiter" and "l" becomes "ml".
                                if (unit.Equals("liter") || unit.Equals("lit") || unit.Equals("lit.") || unit.Equals("l"))
                                {
                                    volume_unit = "m" + volume_unit; //liter -> mliter
                                }

                                string flowUnit = EDDHelper.GetRemapInternal("edge_alert_purge", "unit", "FLOW_RATE", _edgeFormat.Rvf);

                                // The time part is taken from the remapped flow unit at its first
                                // slash. For example, volume "L" with flow unit "gal/s" gives
                                // "mL/s". A unit with no slash, or one that starts with a slash,
                                // gets "/min" instead, as in "gal" becoming "gal/min".
                                if (flowUnit.IndexOf('/') > 0)
                                {
                                    volume_unit = volume_unit + flowUnit.Substring(flowUnit.IndexOf('/'));
                                }
                                else
                                {
                                    volume_unit = volume_unit + "/min";
                                }
                              
                                _fieldResultsControl1.Proxy.SetRowUnit(casRn, string.Empty, string.Empty, volume_unit); //cas_rn
                                _fieldResultsControl2.Proxy.SetRowUnit(casRn, string.Empty, string.Empty, volume_unit); //cas_rn
                            }
                        }
                    }

               }
            }
        }

        /// <summary>
        /// Opens the alert manager as a modal window at the cursor for the current sample only,
        /// sharing the results proxy by reference; nothing opens when no sample is selected.
        /// </summary>
        private void ultraButton1_Click(object sender, EventArgs e)
        {
            List<DataRow> sampleList = new List<DataRow>();
            if (_sampleRow != null)
            {
                sampleList.Add(_sampleRow.Row);
                SyreRa.EDGE.Data.DataTableProxyMulti dt = _fieldResultsControl1.Proxy;
                AlertErrorManager alertForm = new AlertErrorManager(ref dt, sampleList);
                alertForm.BringToFront();
                alertForm.Location = Cursor.Position;
                alertForm.ShowDialog();
            }

        }

        /// <summary>
        /// True only when the format has the named table, that table has the named column, and the
        /// column is an EddColumn; a null format gives false.
        /// </summary>
        private bool LookupPresent(EddFormatDefinition eddFormat, String ProxySectionName, String ProxySectionField)
        {
            Boolean LookupPresent = false;

            if (eddFormat != null)
            {
                if ((eddFormat.Tables.Contains(ProxySectionName)) && (eddFormat.Tables[ProxySectionName].Columns.Contains(ProxySectionField)))
                {
                    //Verify that the membership is an EDD column.
                    if (eddFormat.Tables[ProxySectionName].Columns[ProxySectionField] is EddColumn)
                    {
                        LookupPresent = true;
                    }
                }
            }
            return LookupPresent;
        }

        private List<String> GetVisableColumns(string sectionKey)
        {
            List<string> columnsV = new List<string>();

            // The section's columns come from the user's saved option string; if it does not
            // parse, the result is an empty list.
            string userOption = SampleFormOptions.GetUserOption(sectionKey);
            DataSection section = null;

            if (DataSection.Parse(userOption, out section))
            {
                columnsV = section.Columns.Select(x => x.ColumnName).ToList();
            }

            return columnsV;
        }

        /// <summary>
        /// Returns the first row of the table whose location key equals the code, or null; rows are
        /// compared as objects, so the stored value must equal the string.
        /// </summary>
        public DataRow FindDataRow(string tableName, string locationCode)
        {
            DataRow returnRow = null;
            foreach (DataRow row in _edgeFormat.Edd.Tables[tableName].Rows)
            {
                if (row[_edgeFormat.FormatInfo.GetLocationColKey()].Equals(locationCode))
                {
                    returnRow = row;
                    break;
                }
            }

            return returnRow;
        }

        /// <summary>
        /// Returns the first purge row matching both the location and the sample's code, or null
        /// when none matches.
        /// </summary>
        private DataRow FindPurgeRow(string locationCode, DataRow sampleDataRow)
        {
            object sampleCode = sampleDataRow[COLUMN_SYS_SAMPLE_CODE];
            foreach (DataRow row in _edgeFormat.Edd.Tables[WATER_PURGE_TABLE].Rows)
            {
                if (row[_edgeFormat.FormatInfo.GetLocationColKey()].Equals(locationCode) && row[COLUMN_SYS_SAMPLE_CODE].Equals(sampleCode))
                {
                    return row;
                }
            }
            return null;
        }
        /// <summary>
        /// Changes the caller's list in place and returns a separate deduplicated copy. Suffixed
        /// names are removed and their trimmed forms appended at the end, so ["a", "b(Date)",
        /// "b(Time)"] becomes ["a", "b"]. Both suffixes are six characters long, hence Length - 6.
        /// </summary>
        public List<string> StripTypeNameFromColumn(List<string> columns)
        {

            List<string> removeNames = new List<string>();
            List<string> newValues = new List<string>();
            List<string> returnList;

            foreach (string str in columns)
            {
                if(str.EndsWith("(Date)") || str.EndsWith("(Time)"))
                {
                    removeNames.Add(str);

                    //CutOff End
                    string newStr = str.Substring(0, str.Length - 6);
                    newValues.Add(newStr);
                }

            }
            foreach (string remove in removeNames)
            {
                columns.Remove(remove);
            }
            foreach (string add in newValues)
            {
                columns.Add(add);
            }

            returnList = columns.Distinct().ToList();
       
            return returnList;

        }

        private void _activitiesUltraButton_Click(object sender, EventArgs e)
        {
            // Switches the main window to the named tab; the link label handlers below do the same
            // for the same two tabs.
            Main.GetInstance().ShowTab("TabInspection");
        }

        private void _waterLevelUltraButton_Click(object sender, EventArgs e)
        {
            Main.GetInstance().ShowTab("TabActivitySPM_Waterlevel");
        }

        private void linkLabel1_LinkClicked(object sender, LinkLabelLinkClickedEventArgs e)
        {
            Main.GetInstance().ShowTab("TabInspection");
        }

        private void _waterLevelLinkLabel_LinkClicked(object sender, LinkLabelLinkClickedEventArgs e)
        {
            Main.GetInstance().ShowTab("TabActivitySPM_Waterlevel");
        }

        /// <summary>
        /// Each saved option is expected as three '|' parts: an id, a task code and a '¬'-separated
        /// list. For groups, each list item is a name; for analytes, each item is split on '└' and
        /// its second piece is used. For example, "P|T|a¬b" pins a and b. Items are pinned only
        /// when a COC id exists and the sample is not SPM.
        /// </summary>
        private void LoadPinnedItems()
        {
            var enumratedGroups = _formUserOptions.GetValue("SavePinnedItemsForGroup");
            var enumratedAnalytes = _formUserOptions.GetValue("SavePinnedItemsForAnalyte");

            string[] groups = enumratedGroups.Split(new char[] { '|' });
            string[] analytes = enumratedAnalytes.Split(new char[] { '|' });
            string[] sample_info;

            if (_sampleRow != null)
            {
                // The previous pin list is rebuilt only when a sample is selected, and it stores
                // names in upper case.
                previousPinList.Clear();

                if (groups.Count() == 3)
                {
                    string nextEDGEPointID = groups[0];
                    string selectedTaskCode = groups[1];
                    sample_info = groups[2].Split(new char[] { '¬' });
                    
                    if (sample_info.Count() > 0 && !String.IsNullOrEmpty(sample_info[0]))
                    {
                        foreach (string item in sample_info)
                        {
                            if (!string.IsNullOrEmpty(item) && !string.IsNullOrEmpty(cocContainerControl1.COC_Id) && !_sampleRow.SPM)
                            {
                                cocSelector1.AddMagCheckBox(item);
                                previousPinList.Add(item.ToUpper());
                            }
                        }
                    }
                }

                if (analytes.Count() == 3)
                {
                    string nextEDGEPointID = analytes[0];
                    string selectedTaskCode = analytes[1];
                    string[] analyte_info = analytes[2].Split(new char[] { '¬' });

                    foreach (string item in analyte_info)
                    {
                        string[] analyte_data = item.Split(new char[] { '└' });

                        if (analyte_data.Count() > 1)
                        {
                            string analyte = analyte_data[1];
                            if (!string.IsNullOrEmpty(analyte) && !string.IsNullOrEmpty(cocContainerControl1.COC_Id) && !_sampleRow.SPM)
                            {
                                cocSelector1.AddMagCheckBox(analyte);
                                previousPinList.Add(analyte.ToUpper());
                            }
                        }

                    }
                }

                // After pinning, the COC control is updated and refreshed, and the current
                // sample's own checkbox is ticked.
                UpdateCOCControl(cocContainerControl1.COC_Id);
                cocContainerControl1.RefreshData();

                if (_sampleRow != null)
                {
                    cocSelector1.CheckTheMagCheckbox(_sampleRow.Row[COLUMN_SYS_SAMPLE_CODE].ToString());
                }
            }
        }
    }

}
