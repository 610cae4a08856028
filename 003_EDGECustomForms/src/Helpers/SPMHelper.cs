using System;
using System.Collections.Generic;
using System.Linq;

using SyreRa.EDGE;
using SyreRa.EDGE.Data;
using System.Data;
using SyreRa.EDGE.Helpers;
using SyreRa.EDP;

namespace EDGE.CustomForms.Helpers
{
    public class SPMHelper
    {
        public const string SPM_SAMPLE_TABLE = "SampleSPM_v1";
        public const string COLUMN_SYS_LOC_CODE = "sys_loc_code";

        // this is the data row of the work task and service request (not the row containing the location)
        static private DataRow _fieldRow;
        // this is the multiple data rows containing a link to the samples and work that is being linked
        static private DataRow[] _cocRows;

        // this method returns a list of sample or spm data rows for the passed in location
        /// <summary>
        /// returns a list of all the samples in the location, the bool tells you if it is a spm sample
        /// </summary>
        /// <returns></returns>
        public static Dictionary<DataRow, bool> GetSampleAndSPMRowsOld(Format edgeFormat, String locationColumn, String locationCode)
        {
            // Keyed by the row; a row object cannot appear twice.
            Dictionary<DataRow, bool> retList = new Dictionary<DataRow, bool>();
            List<String> sampleList = new List<string>();
  
            // get the regular samples
            DataRow[] sampleRows = ((DataSet)edgeFormat.Edd).Tables["FieldSample_v1"].Select(String.Format("[{0}] = '{1}'", locationColumn, locationCode));
            foreach (DataRow row in sampleRows)
            {
                retList.Add(row, false);
                sampleList.Add(row["sys_sample_code"].ToString().ToUpper());
            }

            // get the spm samples
            DataRow[] spmRows = ((DataSet)edgeFormat.Edd).Tables[SPM_SAMPLE_TABLE].Select(String.Format("[{0}] = '{1}'", locationColumn, locationCode));
            foreach (DataRow row in spmRows)
            {
                // The comparison ignores case, so an SPM row whose code differs only in case from
                // a field sample is left out.
                if (!sampleList.Contains(row["sys_sample_code"].ToString().ToUpper()))
                {
                    retList.Add(row, true);
                }
            }

            return retList;
        }

        // new method that returns a Samplerow object
        /// <summary>
        /// return a generic object containing the samples in a passed in location, the spm variable tells if it is a spm sample
        /// </summary>
        /// <param name="edgeFormat"></param>
        /// <param name="locationColumn"></param>
        /// <param name="locationCode"></param>
        /// <returns></returns>
        public static List<SampleRow> GetSampleAndSPMRows(Format edgeFormat, String locationColumn, String locationCode)
        {
            List<SampleRow> retList = new List<SampleRow>();
            List<String> sampleList = new List<string>();

            // get the regular samples
            DataRow[] sampleRows = ((DataSet)edgeFormat.Edd).Tables["FieldSample_v1"].Select(String.Format("[{0}] = '{1}'", locationColumn, (locationCode ?? string.Empty).Replace("'", "''")));
            foreach (DataRow row in sampleRows)
            {
                retList.Add(new SampleRow(row, false));
                sampleList.Add(row["sys_sample_code"].ToString().ToUpper());
            }

            // get the spm samples
            DataRow[] spmRows = ((DataSet)edgeFormat.Edd).Tables[SPM_SAMPLE_TABLE].Select(String.Format("[{0}] = '{1}'", locationColumn, (locationCode ?? string.Empty).Replace("'", "''")));
            foreach (DataRow row in spmRows)
            {
                if (!sampleList.Contains(row["sys_sample_code"].ToString().ToUpper()))
                {
                    retList.Add(new SampleRow(row, true));
                }
            }

            return retList;
        }

        /// <summary>
        /// this method is used to link samples with work and service request records in as coc records
        /// </summary>
        /// <param name="edgeFormat"></param>
        /// <param name="dataRow"></param>
        public static void LinkSampleToSPMCOC(Format edgeFormat, DataRow dataRow)
        {
            // The state is reset before validation, so a row that fails the check leaves nothing
            // linked.
            _fieldRow = null;
            _cocRows = new DataRow[0];

            // check to make sure the passed in service request or work task has a sample and has the location set
            if (dataRow != null && dataRow.Table.Columns.Contains(COLUMN_SYS_LOC_CODE)&& !dataRow.IsNull(COLUMN_SYS_LOC_CODE) && dataRow.Table.Columns.Contains("sys_sample_code") && !dataRow.IsNull("sys_sample_code"))
            {
                _fieldRow = dataRow;
                
                // add the event handler to the service request or work task
                _fieldRow.Table.ColumnChanged -= new DataColumnChangeEventHandler(Table_ColumnChanged);
                _fieldRow.Table.ColumnChanged += new DataColumnChangeEventHandler(Table_ColumnChanged);

                // get the sample code link
                string sampleCode = _fieldRow["sys_sample_code"].ToString();

                // search for any coc records that are linked to the sample
                _cocRows = ((DataSet)edgeFormat.Edd).Tables[edgeFormat.FormatInfo.GetSPMSampleCOCTableKey()].Select(String.Format("[{0}] = '{1}'", "sys_sample_code", sampleCode.Replace("'", "''")));
            }
        }

        // event handlr that changes the sample code link on the coc table
        private static void Table_ColumnChanged(Object sender, DataColumnChangeEventArgs e)
        {
            // check to see what columns was changed
            if (e.Column.ColumnName.Equals("sys_sample_code") && _cocRows.Length > 0)
            {
                foreach (DataRow row in _cocRows)
                {
                    // go through all of the coc record because there could be multiple
                    row[e.Column.ColumnName] = _fieldRow[e.Column.ColumnName];

                }
            }
        }

        /// <summary>
        /// creates a record based on a passed in spm request
        /// returns null if no record is created
        /// </summary>
        /// <param name="spmDataRow"></param>
        /// <returns></returns>
        public static DataRow CreateRowFromSPM(DataRow spmDataRow, Format edgeFormat, string rowTable, List<DataTableProxyMulti.Mapping> dmMappingMasterSpm)
        {
            if (spmDataRow != null)
            {
                DataRow dataRow = ((DataSet)edgeFormat.Edd).Tables[rowTable].NewRow();

                foreach (DataTableProxyMulti.Mapping map in dmMappingMasterSpm)
                {
                    // Every mapped column must exist in both rows, or the indexer throws.
                    dataRow[map.EddColumnName] = spmDataRow[map.SpmColumnName];
                }

                // using the created row make sure default values and unique row keys are set
                foreach (DataColumn dataColumn in dataRow.Table.Columns)
                {
                    object defaultValue = edgeFormat.Config.GetColumnDefaultValue(dataRow.Table.TableName, dataColumn.ColumnName);

                    // Defaults fill only columns that are still null or empty after mapping, so
                    // mapped SPM values take priority.
                    if (defaultValue != null && defaultValue.ToString().Length > 0)
                    {
                        if (dataRow[dataColumn] == DBNull.Value || dataRow[dataColumn].ToString().Length == 0)
                        {
                            dataRow[dataColumn] = defaultValue;
                        }
                    }
                }

                // The ID is set before the row is added, so the table never holds the row without
                // an ID.
                DataRowHelper.SetRowID(ref dataRow);

                ((DataSet)edgeFormat.Edd).Tables[rowTable].Rows.Add(dataRow);

                return dataRow;
            }
            else
            {
                return null;
            }
        }

        /// <summary>
        /// checks to see if a sample exists that has not been linked to a data row
        /// </summary>
        /// <param name="formatDef"></param>
        /// <param name="sysSampleCode"></param>
        /// <returns></returns>
        public static bool CheckSPMSampleRow(EddFormatDefinition formatDef, string sysSampleCode)
        {
            bool exists = false;

            if (((DataSet)formatDef).Tables.Contains(SPM_SAMPLE_TABLE))
            {   // check to see if a sample exists that has not been linked to a data row
                // Single quotes in the code are doubled for the filter literal. Returns false
                // when the SPM table is absent.
                exists = ((DataSet)formatDef).Tables[SPM_SAMPLE_TABLE].Select("sys_sample_code = '" + (sysSampleCode ?? string.Empty).Replace("'", "''") + "'").Length > 0;
            }

            return exists;
        }

        /// <summary>
        /// returns the last sample row from the table based on the passed in sample code
        /// </summary>
        /// <param name="formatDef"></param>
        /// <param name="sysSampleCode"></param>
        /// <returns></returns>
        public static DataRow ReturnSPMSampleRow(EddFormatDefinition formatDef, string sysSampleCode)
        {
            if (((DataSet)formatDef).Tables.Contains(SPM_SAMPLE_TABLE))
            {// get any sample that has not been linked to a data row, if more than one returns the last one
                DataRow[] spmRows = ((DataSet)formatDef).Tables[SPM_SAMPLE_TABLE].Select("sys_sample_code = '" + sysSampleCode + "'");
                if (spmRows.Length > 0)
                {
                    // When several rows share the code, the last one in Select order is returned.
                    return spmRows[spmRows.Length - 1];
                }
            }

            return null;
        }

        /// <summary>
        /// returns the next spm sample that is avaliable to be 'used' in a location
        /// </summary>
        /// <param name="edgeFormat"></param>
        /// <param name="locationCode"></param>
        /// <returns></returns>
        public static DataRow ReturnFirstAvaliableSPMSampleRow(Format edgeFormat, string locationCode = null)
        {
            DataRow firstAvailableRow = null;

            List<string> sampleList = new List<string>();

            // if the location code is passed in will restrict the sample rows to the location
            string locationSearchString = string.Empty;

            // An empty filter passed to Select returns every row, so leaving out the location
            // searches all locations.
            if (!string.IsNullOrEmpty(locationCode))
            {
                locationSearchString = string.Format("[{0}] = '{1}'", COLUMN_SYS_LOC_CODE, locationCode);
            }

            // get the regular samples
            EddTable samples = ((DataSet)edgeFormat.Edd).Tables["FieldSample_v1"] as EddTable;
            foreach (DataRow row in samples.Select(locationSearchString))
            {
                // make sure we arnt looking at a comment
                if (!samples.IsCommentRow(row))
                {
                    sampleList.Add(row["sys_sample_code"].ToString().ToUpper());
                }
            }

            // get the spm request
            EddTable spm = ((DataSet)edgeFormat.Edd).Tables[SPM_SAMPLE_TABLE] as EddTable;
            foreach (DataRow row in spm.Select(locationSearchString))
            {
                // make sure we arnt looking at a comment
                if (!spm.IsCommentRow(row) && !sampleList.Contains(row["sys_sample_code"].ToString().ToUpper()))
                {
                    firstAvailableRow = row;
                    // Returns the first SPM row in table order whose code is not yet used by a
                    // field sample; null if none.
                    break;
                }
            }

            return firstAvailableRow;
        }

        /// <summary>
        /// Same rules as ReturnFirstAvaliableSPMSampleRow but returns every unused SPM row. The
        /// list is empty when none match.
        /// </summary>
        public static List<DataRow> ReturnAvaliableSPMSampleRow(Format edgeFormat, string locationCode = null)
        {
            List<DataRow> avaliableSamples = new List<DataRow>();

            List<string> sampleList = new List<string>();

            // if the location code is passed in will restrict the sample rows to the location
            string locationSearchString = string.Empty;

            if (!string.IsNullOrEmpty(locationCode))
            {
                locationSearchString = string.Format("[{0}] = '{1}'", COLUMN_SYS_LOC_CODE, locationCode);
            }

            // get the regular samples
            EddTable samples = ((DataSet)edgeFormat.Edd).Tables["FieldSample_v1"] as EddTable;
            foreach (DataRow row in samples.Select(locationSearchString))
            {
                // make sure we arnt looking at a comment
                if (!samples.IsCommentRow(row))
                {
                    sampleList.Add(row["sys_sample_code"].ToString().ToUpper());
                }
            }

            // get the spm request
            EddTable spm = ((DataSet)edgeFormat.Edd).Tables[SPM_SAMPLE_TABLE] as EddTable;
            foreach (DataRow row in spm.Select(locationSearchString))
            {
                // make sure we arnt looking at a comment
                if (!spm.IsCommentRow(row) && !sampleList.Contains(row["sys_sample_code"].ToString().ToUpper()))
                {
                    avaliableSamples.Add(row);
                }
            }

            return avaliableSamples;
        }

        #region SPM mappings

        public static List<DataTableProxyMulti.Mapping> ReturnSampleSPMMapping()
        {          
            // Pairs of a data-row column and an SPM column, read by CreateRowFromSPM. Some names
            // differ, for example matrix_code becomes sample_matrix_code and scheduled_task_code
            // becomes task_code.
            return new List<DataTableProxyMulti.Mapping>(){new DataTableProxyMulti.Mapping() { EddColumnName="sys_sample_code", SpmColumnName="sys_sample_code"},
                                                            new DataTableProxyMulti.Mapping() { EddColumnName="sample_name", SpmColumnName="sample_name"},
                                                            new DataTableProxyMulti.Mapping() { EddColumnName="sys_loc_code", SpmColumnName="sys_loc_code"},
                                                            new DataTableProxyMulti.Mapping() { EddColumnName="sample_matrix_code", SpmColumnName="matrix_code"},
                                                            new DataTableProxyMulti.Mapping() { EddColumnName="parent_sample_code", SpmColumnName="parent_sample_code"},
                                          
                                                            new DataTableProxyMulti.Mapping() { EddColumnName="start_depth", SpmColumnName="start_depth"},
                                                            new DataTableProxyMulti.Mapping() { EddColumnName="end_depth", SpmColumnName="end_depth"},
                                                            new DataTableProxyMulti.Mapping() { EddColumnName="depth_unit", SpmColumnName="depth_unit"},
                                          
                                                            new DataTableProxyMulti.Mapping() { EddColumnName="composite_yn", SpmColumnName="composite_yn"},
                                                            new DataTableProxyMulti.Mapping() { EddColumnName="sample_class", SpmColumnName="sample_class"},

                                                            new DataTableProxyMulti.Mapping() { EddColumnName="sampler", SpmColumnName="sampler"},
                                                            new DataTableProxyMulti.Mapping() { EddColumnName="sampling_company_code", SpmColumnName="sampling_company_code"},
                                          
                                                            new DataTableProxyMulti.Mapping() { EddColumnName="sample_source", SpmColumnName="sample_source"},
                                                            new DataTableProxyMulti.Mapping() { EddColumnName="sample_type_code", SpmColumnName="sample_type_code"},
                                                            new DataTableProxyMulti.Mapping() { EddColumnName="sampling_method", SpmColumnName="sample_method"},
                                          
                                                            new DataTableProxyMulti.Mapping() { EddColumnName="task_code", SpmColumnName="scheduled_task_code"}};
        }

        // the same as the other mapping but without the spatial so that it will open the multi data form
        public static List<DataTableProxyMulti.Mapping> ReturnMultiSampleSPMMapping()
        {
            // A reduced set of the sample mapping used for the multi data form.
            return new List<DataTableProxyMulti.Mapping>(){new DataTableProxyMulti.Mapping() { EddColumnName="sys_sample_code", SpmColumnName="sys_sample_code"},
                                                            new DataTableProxyMulti.Mapping() { EddColumnName="sys_loc_code", SpmColumnName="sys_loc_code"},
                                                            new DataTableProxyMulti.Mapping() { EddColumnName="task_code", SpmColumnName="scheduled_task_code"},
                                                            new DataTableProxyMulti.Mapping() { EddColumnName="sample_matrix_code", SpmColumnName="matrix_code"},
                                                            new DataTableProxyMulti.Mapping() { EddColumnName="sample_type_code", SpmColumnName="sample_type_code"}};
        }

        public static List<DataTableProxyMulti.Mapping> ReturnWaterLevelSPMMapping()
        {
            // The SPM sampler fills technician, and unit fills depth_unit.
            return new List<DataTableProxyMulti.Mapping>(){new DataTableProxyMulti.Mapping() { EddColumnName="sys_loc_code", SpmColumnName="sys_loc_code"},
                                                            new DataTableProxyMulti.Mapping() { EddColumnName="task_code", SpmColumnName="scheduled_task_code"},
                                                            new DataTableProxyMulti.Mapping() { EddColumnName="technician", SpmColumnName="sampler"},
                                                            new DataTableProxyMulti.Mapping() { EddColumnName="depth_unit", SpmColumnName="unit"}};
        }

        #endregion

        /// <summary>
        /// since we are finding nonspatial samples and service requests we need a way to store them that allow the spm stuff to work
        /// </summary>
        public class SampleRow
        {
            /// <summary>
            /// SPM is true only for SPM rows that have no matching field sample code.
            /// </summary>
            public DataRow Row { get; private set; }
            public bool SPM { get; private set; }
            public SampleRow(DataRow dr, bool spm)
            {
                this.Row = dr;
                this.SPM = spm;
            }
        }

    }
}
