/*
 * Builds chain-of-custody rows in SampleCOCSPM_v1 for one field-sample row by following links
 * across SPM tables. Results of the SPM sample give contract MAG ids, each MAG gives its contract,
 * and the contract's contractor code picks a COC by lab code. Every lookup is a DataTable.Select
 * filter whose values pass through Escape. New rows carry the field sample's edge_rowid as
 * edge_parent_rowid, the same key removeExisting uses to clear earlier rows.
 */
using System;
using System.Data;
using System.Linq;
using SyreRa.EDP;

namespace SyreRa.EDGE.Extra.COC
{
    public static class COCHelpers
    {
        /// <summary>
        /// Creates the chain of custody records (SampleCOCSPM_v1) of a field sample from its SPM
        /// sample: one per contract MAG named by the SPM results of spm_sample_id, under the COC
        /// whose lab is the contractor of that MAG's contract. A record that already exists for the
        /// sample, MAG and COC is not added again. With removeExisting, the records made earlier
        /// for this field sample are removed first.
        /// </summary>
        public static void GenerateCOCRecordsForSample(EddFormatDefinition formatDefinition, DataRow fieldSampleRow, bool removeExisting)
        {
            string[] tables = { "SampleCOCSPM_v1", "SampleSPM_v1", "ResultsSPM_v1", "ContractMagSPM_v1", "ContractSPM_v1", "COC_v1" };
            // If either argument is null or any of the six tables is missing, nothing is done.
            if (formatDefinition == null || fieldSampleRow == null || tables.Any(t => !formatDefinition.Tables.Contains(t)))
            {
                return;
            }

            DataTable sampleCocTable = formatDefinition.Tables["SampleCOCSPM_v1"];
            string parentRowId = fieldSampleRow["edge_rowid"].ToString();
            // A sample without an edge_rowid removes nothing. Rows.Remove drops rows outright
            // rather than marking them deleted.
            if (removeExisting && parentRowId.Length > 0)
            {
                foreach (DataRow row in sampleCocTable.Select(string.Format("edge_parent_rowid = '{0}'", Escape(parentRowId))))
                {
                    sampleCocTable.Rows.Remove(row);
                }
            }

            string spmSampleId = fieldSampleRow["spm_sample_id"].ToString();
            string sysSampleCode = fieldSampleRow["sys_sample_code"].ToString();
            // This check comes after the removal, so removeExisting still clears rows for a sample
            // lacking these values.
            if (spmSampleId.Length == 0 || sysSampleCode.Length == 0)
            {
                return;
            }

            // Distinct handles a MAG named by several results only once; blank ids are skipped.
            var magIds = formatDefinition.Tables["ResultsSPM_v1"].Select(string.Format("sample_id = '{0}'", Escape(spmSampleId)))
                .Select(r => r["spm_contract_mag_id"].ToString()).Where(m => m.Length > 0).Distinct();
            foreach (string magId in magIds)
            {
                foreach (DataRow magRow in formatDefinition.Tables["ContractMagSPM_v1"].Select(string.Format("spm_contract_mag_id = '{0}'", Escape(magId))))
                {
                    DataRow[] contractRows = formatDefinition.Tables["ContractSPM_v1"].Select(string.Format("spm_contract_id = '{0}'", Escape(magRow["spm_contract_id"].ToString())));
                    // A MAG without a group code, or with no contract row, gives no record; only
                    // the first contract row is used.
                    if (magRow.IsNull("method_analyte_group_code") || contractRows.Length == 0)
                    {
                        continue;
                    }
                    // Only the first COC with the contractor's lab code is used; no match skips
                    // this MAG.
                    DataRow[] cocRows = formatDefinition.Tables["COC_v1"].Select(string.Format("lab_code = '{0}'", Escape(contractRows[0]["contractor_code"].ToString())));
                    if (cocRows.Length == 0)
                    {
                        continue;
                    }
                    string cocId = cocRows[0]["chain_of_custody"].ToString();
                    string mag = magRow["method_analyte_group_code"].ToString();
                    // The match is on sample code, MAG code, COC and MAG id together; an existing
                    // match is left unchanged.
                    if (sampleCocTable.Select(string.Format("sys_sample_code = '{0}' and method_analyte_group_code = '{1}' and chain_of_custody = '{2}' and spm_contract_mag_id = '{3}'",
                        Escape(sysSampleCode), Escape(mag), Escape(cocId), Escape(magId))).Length == 0)
                    {
                        DataRow newRow = sampleCocTable.NewRow();
                        newRow["edge_parent_rowid"] = parentRowId;
                        newRow["chain_of_custody"] = cocId;
                        newRow["sys_sample_code"] = sysSampleCode;
                        newRow["method_analyte_group_code"] = mag;
                        newRow["spm_contract_mag_id"] = magId;
                        sampleCocTable.Rows.Add(newRow);
                    }
                }
            }
        }

        /// <summary>
        /// Doubles single quotes so a value stays inside its quoted filter literal, e.g. O'Neil
        /// becomes O''Neil.
        /// </summary>
        private static string Escape(string value)
        {
            return value.Replace("'", "''");
        }
    }
}
