/*
 * Builds trees of table configurations that say which tables of an EddFormatDefinition to read,
 * which rows to keep through DataTable expression filters, and how EDD columns are renamed on
 * output. Each node holds a filter, field maps and child nodes. A child's filter may hold {0} and
 * {1} placeholders, and its FilterLookup entries name values that an enclosing node keeps through
 * StoreFields. The chain-of-custody builders first call CreateFilters to turn one COC id into lab,
 * sample and task filter strings, then wire nodes from the client down to the sample-level tables.
 * The Excel table builder instead returns a flat list, and excelDynamicMapping adds children to
 * one of its nodes from the data at run time.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Linq;
using System.Text;
using SyreRa.EDP;

namespace SyreRa.EDGE.Extra.COC
{
    /// <summary>
    /// A node in a table tree. EDDName picks the source table, Filter narrows its rows, FieldNames
    /// choose and rename columns, StoreFields keep values for descendant filters, and InnerTables
    /// hold the child nodes nested beneath it. Nodes are plain mutable objects: the builders below
    /// create each one fresh, set its properties, and link children only after every node of the
    /// tree exists.
    /// </summary>
    public class EDDWriterConfiguration
    {
        /// <summary>
        /// Value stored in TableInclusion, and the constructor sets every node to Ignore. In this
        /// file IncludeTable is set on the second Client node and on the Containers and
        /// Field_Results wrapper nodes. IncludeInnerTablessOnly is set only on the Client root of
        /// the Excel COC format.
        /// </summary>
        public enum BlankTableInclusion
        {
            IncludeTable,
            IncludeInnerTablessOnly,
            Ignore
        }

        /// <summary>
        /// Pairs an output name with a column of the EDD table. Because it is a struct, lists hold
        /// it by value, so changing an element read from a list does not change the stored entry.
        /// </summary>
        public struct FieldMap
        {
            /// <summary>
            /// Label used on output, and the key that FilterLookup entries match.
            /// GetDefaultExcelTableFormat uses spaced labels such as "Depth to Rock".
            /// </summary>
            public string Name;
            /// <summary>
            /// Column read from the table named by the node's EDDName, for example address_1 for
            /// the output name address. Several entries in GetDefaultExcelTableFormat set it to an
            /// empty string.
            /// </summary>
            public string EDDName;
        }

        /// <summary>
        /// Table name within EddFormatDefinition.Tables, such as COC_v1. The Containers and
        /// Field_Results nodes leave it null and only wrap one child.
        /// </summary>
        public string EDDName { get; set; }
        /// <summary>
        /// Label matched by SearchInnerTables. It is not unique: both Client nodes share "Client",
        /// and three nodes of the Excel COC format share "Task".
        /// </summary>
        public string DisplayName { get; set; }
        public bool StartGroup { get; set; } // whether to put table in a separate group
        /// <summary>
        /// Row filter in DataTable expression syntax, empty by default. Placeholders {0} and {1}
        /// line up, in order, with the FilterLookup entries, and literal values are passed through
        /// EscapeFilterValue before they are inlined.
        /// </summary>
        public string Filter { get; set; }
        /// <summary>
        /// Names of values kept by an enclosing node's StoreFields, one for each placeholder in
        /// Filter. For example, the sample node lists task_code, which the task node stores.
        /// </summary>
        public List<string> FilterLookup { get; set; }
        /// <summary>
        /// Fields this node keeps for descendant filters, keyed by Name. For example, the point
        /// node stores the Name PointID, read from sys_loc_code, and its children look up PointID.
        /// </summary>
        public List<FieldMap> StoreFields { get; set; }
        public List<FieldMap> FieldNames { get; set; }
        public List<EDDWriterConfiguration> InnerTables { get; set; }
        /// <summary>
        /// Set only on the two lithology component nodes, to depth and sys_loc_code.
        /// </summary>
        public List<string> DistinctColumns { get; set; }
        public BlankTableInclusion TableInclusion { get; set; }

        /// <summary>
        /// Gives every list a fresh empty instance, so builders and collection initializers can
        /// call Add without null checks. GetCOCOptions relies on this, because FieldNames = { ... }
        /// adds to the existing list rather than assigning a new one. EDDName and DisplayName stay
        /// null.
        /// </summary>
        public EDDWriterConfiguration()
        {
            InnerTables = new List<EDDWriterConfiguration>();
            FieldNames = new List<FieldMap>();
            StoreFields = new List<FieldMap>();
            Filter = string.Empty;
            FilterLookup = new List<string>();
            TableInclusion = BlankTableInclusion.Ignore;
            StartGroup = true;
            DistinctColumns = new List<string>();
        }

        /// <summary>
        /// Depth-first, pre-order search for the first node whose DisplayName equals the argument
        /// under ordinal, case-sensitive comparison, returning null when nothing matches. Because
        /// names repeat, the first hit wins: on the Excel COC tree, "Task" returns the Task_v1
        /// node, which is reached before LakeFieldObsrv and StreamFieldObsrv. Every node visited
        /// must have DisplayName set, because it is dereferenced directly.
        /// </summary>
        public EDDWriterConfiguration SearchInnerTables(string tableDisplayName)
        {
            if (DisplayName.Equals(tableDisplayName))
                return this;

            if (InnerTables.Count > 0)
            {
                EDDWriterConfiguration result = null;
                // Children are tried in list order, and the loop stops at the first subtree that
                // yields a node. So earlier siblings shadow later descendants that carry the same
                // name.
                foreach (EDDWriterConfiguration config in InnerTables)
                {
                    result = config.SearchInnerTables(tableDisplayName);
                    if (result != null)
                        return result;
                }
            }

            return null;
        }

        /// <summary>
        /// Prepares a value for a single-quoted DataTable filter literal by doubling each
        /// apostrophe, so O'Brien becomes O''Brien. Null yields an empty string, and DBNull.Value
        /// also becomes an empty string through ToString.
        /// </summary>
        private static string EscapeFilterValue(object value)
        {
            return value == null ? string.Empty : value.ToString().Replace("'", "''");
        }

        /// <summary>
        /// Fills three builders owned by the caller from one COC id. labFilter matches the COC's
        /// lab, sampleFilter lists every sample code linked to the COC, and taskFilter lists the
        /// task codes of those samples. It only appends, so the builders should arrive empty. If
        /// COC_v1 or SampleCOCSPM_v1 is missing, all three stay empty.
        /// </summary>
        private static void CreateFilters(EddFormatDefinition formatDefinition, string cocId, StringBuilder sampleFilter
            , StringBuilder taskFilter, StringBuilder labFilter)
        {
            if (formatDefinition.Tables.Contains("COC_v1")
                && formatDefinition.Tables.Contains("SampleCOCSPM_v1"))
            {

                // Rows of COC_v1 whose chain_of_custody equals the id. The id is escaped so that
                // an apostrophe inside it cannot end the literal early.
                DataRow[] cocRows = formatDefinition.Tables["COC_v1"].Select(string.Format(@"chain_of_custody = '{0}'", EscapeFilterValue(cocId)));
                // Only the first matching COC row supplies lab_code, giving a filter such as
                // company_code = 'LAB1'. With no match, labFilter stays empty.
                if (cocRows.Length > 0)
                    labFilter.Append(string.Format(@"company_code = '{0}'", EscapeFilterValue(cocRows[0]["lab_code"])));

                // Links from the COC to its samples. Each row adds one sys_sample_code term, and a
                // code that appears in several rows is appended each time.
                DataRow[] ccRows = formatDefinition.Tables["SampleCOCSPM_v1"].Select(@"chain_of_custody = '" + EscapeFilterValue(cocId) + @"'");
                for (int i = 0; i < ccRows.Length; i++)
                {
                    // Terms are grouped 100 to a parenthesised block, and the blocks are joined by
                    // or. With 250 rows this gives three blocks holding rows 0–99, 100–199 and
                    // 200–249. With two rows the result is (sys_sample_code = 'A' or
                    // sys_sample_code = 'B').
                    if (i == 0)
                        sampleFilter.Append("(");
                    else if (i%100 == 0)
                        sampleFilter.Append(") or (");
                    else
                        sampleFilter.Append(" or ");
                    sampleFilter.Append(@"sys_sample_code = '" + EscapeFilterValue(ccRows[i]["sys_sample_code"]) + @"'");
                }
                // Closes the last open group. With no rows, nothing was opened and sampleFilter
                // stays empty.
                if (ccRows.Length > 0)
                    sampleFilter.Append(")");

                formatDefinition.Tables["SampleCOCSPM_v1"].Select(sampleFilter.ToString());
                // Task codes come from the FieldSample_v1 rows that pass sampleFilter, so that
                // table must exist. Select with an empty expression returns all rows, so when no
                // samples are linked to the COC, every task code in FieldSample_v1 is collected.
                // Distinct on the boxed strings compares their values.
                var taskCodes = (from r in formatDefinition.Tables["FieldSample_v1"].Select(sampleFilter.ToString()).AsEnumerable()
                    select r["task_code"]).Distinct().ToList();
                foreach (object t in taskCodes)
                {
                    // Skips DBNull, empty strings and any value that is not a string, because the
                    // as cast gives null for non-strings.
                    if (t == DBNull.Value || string.IsNullOrEmpty(t as string)){}
                    else
                    {
                        // Joins task codes with or and no grouping, for example task_code = 'T1'
                        // or task_code = 'T2'.
                        if (taskFilter.Length > 0)
                            taskFilter.Append(@" or ");
                        taskFilter.Append(@"task_code = '" + EscapeFilterValue(t) + @"'");
                    }
                }
            }
        }

        /// <summary>
        /// Creates a default format to be used by the EDF XML passed to the Deployment Analyte Writer.
        /// </summary>
        public static EDDWriterConfiguration GetDefaultXMLCOCFormat(EddFormatDefinition formatDefinition,
            string cocId)
        {
            // Uses facility_readonly when that table exists and holds rows; otherwise the tree
            // reads Facility_v1.
            string siteTable = "Facility_v1";
            if (formatDefinition.Tables.Contains("facility_readonly") && formatDefinition.Tables["facility_readonly"].Rows.Count > 0)
                siteTable = "facility_readonly";

            StringBuilder sampleFilter = new StringBuilder();
            StringBuilder taskFilter = new StringBuilder();
            StringBuilder labFilter = new StringBuilder();

            // The filters must be built before the nodes below, because their strings are copied
            // into Filter properties through ToString at that point.
            CreateFilters(formatDefinition, cocId, sampleFilter, taskFilter, labFilter);

            // Root of the tree: the lab's row of rt_company, chosen by labFilter. When labFilter
            // is empty, this node has no filter.
            EDDWriterConfiguration client = new EDDWriterConfiguration();
            client.DisplayName = "Client";
            client.EDDName = "rt_company";
            client.Filter = labFilter.ToString();
            client.FieldNames.Add(new FieldMap { Name = "client_code", EDDName = "custom_field_4" });

            // A second node also labelled Client, reading the facility table and marked
            // IncludeTable. SearchInnerTables("Client") returns the root, not this node.
            EDDWriterConfiguration clientLocation = new EDDWriterConfiguration();
            clientLocation.TableInclusion = BlankTableInclusion.IncludeTable;
            clientLocation.DisplayName = "Client";
            clientLocation.EDDName = siteTable;
            clientLocation.StartGroup = false; // We want this table to be in with the other client location data
            clientLocation.FieldNames.Add(new FieldMap { Name = "facility_code", EDDName = "facility_code" });
            clientLocation.FieldNames.Add(new FieldMap { Name = "facility_name", EDDName = "facility_name" });
            clientLocation.FieldNames.Add(new FieldMap { Name = "address", EDDName = "address_1" });
            clientLocation.FieldNames.Add(new FieldMap { Name = "city", EDDName = "city" });
            clientLocation.FieldNames.Add(new FieldMap { Name = "county", EDDName = "county" });
            clientLocation.FieldNames.Add(new FieldMap { Name = "state", EDDName = "state" });
            clientLocation.FieldNames.Add(new FieldMap { Name = "postal_code", EDDName = "postal_code" });
            clientLocation.FieldNames.Add(new FieldMap { Name = "email_address", EDDName = "email_address" });
            clientLocation.FieldNames.Add(new FieldMap { Name = "phone", EDDName = "phone_number" });
            clientLocation.FieldNames.Add(new FieldMap { Name = "fax", EDDName = "fax_number" });
            clientLocation.FieldNames.Add(new FieldMap { Name = "contact_name", EDDName = "project_manager" });
            clientLocation.FieldNames.Add(new FieldMap { Name = "remark", EDDName = "remark" });
            clientLocation.FieldNames.Add(new FieldMap { Name = "custom_field_1", EDDName = "custom_field_1" });
            clientLocation.FieldNames.Add(new FieldMap { Name = "custom_field_2", EDDName = "custom_field_2" });
            clientLocation.FieldNames.Add(new FieldMap { Name = "custom_field_3", EDDName = "custom_field_3" });
            clientLocation.FieldNames.Add(new FieldMap { Name = "custom_field_4", EDDName = "custom_field_4" });
            clientLocation.FieldNames.Add(new FieldMap { Name = "custom_field_5", EDDName = "custom_field_5" });

            // Task rows selected by taskFilter. StoreFields keeps task_code so that the sample
            // node's {0} can be filled once for each task.
            EDDWriterConfiguration task = new EDDWriterConfiguration();
            task.DisplayName = "Task";
            task.EDDName = "Task_v1";
            task.Filter = taskFilter.ToString();
            task.StoreFields.Add(new FieldMap { Name = "task_code", EDDName = "task_code" });
            task.FieldNames.Add(new FieldMap { Name = "task_code", EDDName = "task_code" });
            task.FieldNames.Add(new FieldMap { Name = "client", EDDName = "client" });
            task.FieldNames.Add(new FieldMap { Name = "task_desc", EDDName = "task_desc" });
            task.FieldNames.Add(new FieldMap { Name = "start_date", EDDName = "start_date" });
            task.FieldNames.Add(new FieldMap { Name = "end_date", EDDName = "end_date" });
            task.FieldNames.Add(new FieldMap { Name = "monitoring_program", EDDName = "monitoring_program" });

            // The single COC selected by the escaped id. Its maps rename COC_v1 columns to output
            // names, for example shipping_tracking_number becomes ship_track_number.
            EDDWriterConfiguration coc = new EDDWriterConfiguration();
            coc.DisplayName = "COC";
            coc.EDDName = "COC_v1";
            coc.Filter = @"chain_of_custody = '" + EscapeFilterValue(cocId) + @"'";
            coc.FieldNames.Add(new FieldMap { Name = "coc_number", EDDName = "chain_of_custody" });
            coc.FieldNames.Add(new FieldMap { Name = "ship_date", EDDName = "shipping_date" });
            coc.FieldNames.Add(new FieldMap { Name = "ship_track_number", EDDName = "shipping_tracking_number" });
            coc.FieldNames.Add(new FieldMap { Name = "shipping_company", EDDName = "shipping_company" });
            coc.FieldNames.Add(new FieldMap { Name = "contact_name_1", EDDName = "contact_name_1" });
            coc.FieldNames.Add(new FieldMap { Name = "contact_name_2", EDDName = "contact_name_2" });
            coc.FieldNames.Add(new FieldMap { Name = "coc_tat", EDDName = "turn_around_time" });
            coc.FieldNames.Add(new FieldMap { Name = "cooler_temp", EDDName = "cooler_temp" });
            coc.FieldNames.Add(new FieldMap { Name = "project_id", EDDName = "project_ID" });
            coc.FieldNames.Add(new FieldMap { Name = "po_number", EDDName = "po_number" });
            coc.FieldNames.Add(new FieldMap { Name = "quote_nb", EDDName = "quote_number" });
            coc.FieldNames.Add(new FieldMap { Name = "lab_code", EDDName = "lab_code" });
            coc.FieldNames.Add(new FieldMap { Name = "sampler_1", EDDName = "sampler_1" });
            coc.FieldNames.Add(new FieldMap { Name = "sampler_2", EDDName = "sampler_2" });
            coc.FieldNames.Add(new FieldMap { Name = "sampler_3", EDDName = "sampler_3" });
            coc.FieldNames.Add(new FieldMap { Name = "relinquished_by", EDDName = "relinquished_by" });
            coc.FieldNames.Add(new FieldMap { Name = "relinquished_date", EDDName = "relinquished_date" });
            coc.FieldNames.Add(new FieldMap { Name = "invoice_to_email", EDDName = "email_invoice_to" });
            coc.FieldNames.Add(new FieldMap { Name = "report_to_email", EDDName = "email_report_to" });
            coc.FieldNames.Add(new FieldMap { Name = "custom_field_1", EDDName = "custom_field_1" });
            coc.FieldNames.Add(new FieldMap { Name = "custom_field_2", EDDName = "custom_field_2" });
            coc.FieldNames.Add(new FieldMap { Name = "custom_field_3", EDDName = "custom_field_3" });
            coc.FieldNames.Add(new FieldMap { Name = "custom_field_4", EDDName = "custom_field_4" });
            coc.FieldNames.Add(new FieldMap { Name = "custom_field_5", EDDName = "custom_field_5" });
            coc.FieldNames.Add(new FieldMap { Name = "cooler_desc", EDDName = "cooler_desc" });
            coc.FieldNames.Add(new FieldMap { Name = "cooler_count", EDDName = "cooler_count" });
            coc.FieldNames.Add(new FieldMap { Name = "department", EDDName = "department" });
            coc.FieldNames.Add(new FieldMap { Name = "project_manager", EDDName = "project_manager" });
            coc.FieldNames.Add(new FieldMap { Name = "complete", EDDName = "complete_yn" });
            coc.FieldNames.Add(new FieldMap { Name = "remark", EDDName = "remark" });
            coc.FieldNames.Add(new FieldMap { Name = "cooler_id", EDDName = "cooler_id" });

            EDDWriterConfiguration sample = new EDDWriterConfiguration();
            sample.DisplayName = "Sample";
            sample.EDDName = "FieldSample_v1";
            // Template for each task. With T1 in place of {0} and two linked samples, the filter
            // reads task_code = 'T1' and ((sys_sample_code = 'A' or sys_sample_code = 'B')).
            // Without linked samples, only the task condition remains.
            sample.Filter = "task_code = '{0}'";
            if (sampleFilter.Length > 0)
                sample.Filter += " and (" + sampleFilter + ")";
            sample.FilterLookup.Add("task_code");
            // Keeps both the location code and the sample code. sys_sample_code supplies the {0}
            // of every sample-level child below.
            sample.StoreFields.Add(new FieldMap { Name = "sys_loc_code", EDDName = "sys_loc_code" });
            sample.StoreFields.Add(new FieldMap { Name = "sys_sample_code", EDDName = "sys_sample_code" });
            sample.FieldNames.Add(new FieldMap { Name = "sys_sample_code", EDDName = "sys_sample_code" });
            sample.FieldNames.Add(new FieldMap { Name = "medium", EDDName = "medium" });
            sample.FieldNames.Add(new FieldMap { Name = "matrix", EDDName = "sample_matrix_code" });
            sample.FieldNames.Add(new FieldMap { Name = "sample_date", EDDName = "sample_date" });
            sample.FieldNames.Add(new FieldMap { Name = "start_depth", EDDName = "start_depth" });
            sample.FieldNames.Add(new FieldMap { Name = "end_depth", EDDName = "end_depth" });
            sample.FieldNames.Add(new FieldMap { Name = "depth_unit", EDDName = "depth_unit" });
            sample.FieldNames.Add(new FieldMap { Name = "sample_type", EDDName = "sample_type_code" });
            sample.FieldNames.Add(new FieldMap { Name = "sample_comments", EDDName = "comment" });
            sample.FieldNames.Add(new FieldMap { Name = "custom_field_1", EDDName = "custom_field_1" });
            sample.FieldNames.Add(new FieldMap { Name = "custom_field_2", EDDName = "custom_field_2" });
            sample.FieldNames.Add(new FieldMap { Name = "custom_field_3", EDDName = "custom_field_3" });
            sample.FieldNames.Add(new FieldMap { Name = "custom_field_4", EDDName = "custom_field_4" });

            // One row per analysis suite of the sample. The suite code it stores lets the analysis
            // and container children filter on both the sample and the suite.
            EDDWriterConfiguration analysisSuite = new EDDWriterConfiguration();
            analysisSuite.DisplayName = "Analysis_Suite";
            analysisSuite.EDDName = "SampleCOCSPM_v1";
            analysisSuite.Filter = "sys_sample_code = '{0}'";
            analysisSuite.FilterLookup.Add("sys_sample_code");
            analysisSuite.StoreFields.Add(new FieldMap { Name = "method_analyte_group_code", EDDName = "method_analyte_group_code" }); // Passes this value down to inner tables
            analysisSuite.FieldNames.Add(new FieldMap { Name = "name", EDDName = "method_analyte_group_code" });
            analysisSuite.FieldNames.Add(new FieldMap { Name = "remark", EDDName = "remark" });

            EDDWriterConfiguration analysis = new EDDWriterConfiguration();
            analysis.DisplayName = "Analysis";
            analysis.EDDName = "COC_Analysis_v1";
            // {0} takes the sample code stored by the sample node, and {1} takes the suite code
            // stored by the suite node.
            analysis.Filter = "sys_sample_code = '{0}' and method_analyte_group_code = '{1}'";
            analysis.FilterLookup.Add("sys_sample_code");
            analysis.FilterLookup.Add("method_analyte_group_code");
            analysis.FieldNames.Add(new FieldMap { Name = "analysis", EDDName = "cas_rn" });
            analysis.FieldNames.Add(new FieldMap { Name = "analysis_name", EDDName = "chemical_name" });
            analysis.FieldNames.Add(new FieldMap { Name = "analysis_method", EDDName = "analytic_method" });
            analysis.FieldNames.Add(new FieldMap { Name = "fraction", EDDName = "total_or_dissolved" });

            // Wrapper with no EDDName and no filter, marked IncludeTable, whose only child is the
            // container node.
            EDDWriterConfiguration containers = new EDDWriterConfiguration();
            containers.DisplayName = "Containers";
            containers.TableInclusion = BlankTableInclusion.IncludeTable;

            EDDWriterConfiguration container = new EDDWriterConfiguration();
            container.DisplayName = "Container";
            container.EDDName = "ContractMagSPM_Bottles";
            container.Filter = "sys_sample_code = '{0}' and method_analyte_group_code = '{1}'";
            container.FilterLookup.Add("sys_sample_code");
            container.FilterLookup.Add("method_analyte_group_code");
            container.FieldNames.Add(new FieldMap { Name = "container_code", EDDName = "container_code" });
            container.FieldNames.Add(new FieldMap { Name = "nb_of_containers", EDDName = "nbofCont" });
            container.FieldNames.Add(new FieldMap { Name = "container_size", EDDName = "container_size" });

            // The same wrapper pattern, placed around the sample's field results.
            EDDWriterConfiguration fieldResult = new EDDWriterConfiguration();
            fieldResult.DisplayName = "Field_Results";
            fieldResult.TableInclusion = BlankTableInclusion.IncludeTable;

            EDDWriterConfiguration result = new EDDWriterConfiguration();
            result.DisplayName = "Results";
            result.EDDName = "FieldResults_v1";
            result.Filter = "sys_sample_code = '{0}'";
            result.FilterLookup.Add("sys_sample_code");
            result.FieldNames.Add(new FieldMap { Name = "result_date", EDDName = "result_date" });
            result.FieldNames.Add(new FieldMap { Name = "analysis", EDDName = "cas_rn" });
            result.FieldNames.Add(new FieldMap { Name = "analysis_name", EDDName = "chemical_name" });
            result.FieldNames.Add(new FieldMap { Name = "result", EDDName = "result_value" });
            result.FieldNames.Add(new FieldMap { Name = "result_unit", EDDName = "result_unit" });

            // Children are linked only after every node is configured. The resulting chain is
            // Client, second Client, Task, COC, Sample; Sample then holds Analysis_Suite
            // (containing Analysis and Containers) and Field_Results. The order of the Add calls
            // sets child order, which is also the order SearchInnerTables walks.
            containers.InnerTables.Add(container);
            analysisSuite.InnerTables.Add(analysis);
            analysisSuite.InnerTables.Add(containers);
            sample.InnerTables.Add(analysisSuite);
            fieldResult.InnerTables.Add(result);
            sample.InnerTables.Add(fieldResult);
            coc.InnerTables.Add(sample);
            task.InnerTables.Add(coc);
            clientLocation.InnerTables.Add(task);
            client.InnerTables.Add(clientLocation);

            return client;
        }

        /// <summary>
        /// Creates a custom format used by the custom Excel writer. This option guarantees the table ordering
        /// and creates a set of data that Excel can manipulate (columnar).
        /// </summary>
        public static EDDWriterConfiguration GetCOCOptions(EddFormatDefinition formatDefinition, string cocId)
        {
            // A flat, single-node format: only the COC row matching the escaped id. Column names
            // are kept unchanged, and it includes lab receipt and bottle-return fields that the
            // XML COC node lacks. FieldNames = { ... } is a collection initializer, so it adds to
            // the list the constructor created.
            return new EDDWriterConfiguration
                       {
                           DisplayName = "COC_v1",
                           EDDName = "COC_v1",
                           Filter = @"chain_of_custody = '" + EscapeFilterValue(cocId) + @"'",
                           FieldNames =
                               {
                                   new FieldMap { Name = "shipping_date", EDDName = "shipping_date" },
                                   new FieldMap { Name = "shipping_tracking_number", EDDName = "shipping_tracking_number" },
                                   new FieldMap { Name = "shipping_company", EDDName = "shipping_company" },
                                   new FieldMap { Name = "contact_name_1", EDDName = "contact_name_1" },
                                   new FieldMap { Name = "contact_name_2", EDDName = "contact_name_2" },
                                   new FieldMap { Name = "turn_around_time", EDDName = "turn_around_time" },
                                   new FieldMap { Name = "cooler_temp", EDDName = "cooler_temp" },
                                   new FieldMap { Name = "project_ID", EDDName = "project_ID" },
                                   new FieldMap { Name = "po_number", EDDName = "po_number" },
                                   new FieldMap { Name = "quote_number", EDDName = "quote_number" },
                                   new FieldMap { Name = "sampler_1", EDDName = "sampler_1" },
                                   new FieldMap { Name = "sampler_2", EDDName = "sampler_2" },
                                   new FieldMap { Name = "sampler_3", EDDName = "sampler_3" },
                                   new FieldMap { Name = "relinquished_by", EDDName = "relinquished_by" },
                                   new FieldMap { Name = "relinquished_date", EDDName = "relinquished_date" },
                                   new FieldMap { Name = "email_invoice_to", EDDName = "email_invoice_to" },
                                   new FieldMap { Name = "email_report_to", EDDName = "email_report_to" },
                                   new FieldMap { Name = "custom_field_1", EDDName = "custom_field_1" },
                                   new FieldMap { Name = "custom_field_2", EDDName = "custom_field_2" },
                                   new FieldMap { Name = "custom_field_3", EDDName = "custom_field_3" },
                                   new FieldMap { Name = "custom_field_4", EDDName = "custom_field_4" },
                                   new FieldMap { Name = "custom_field_5", EDDName = "custom_field_5" },
                                   new FieldMap { Name = "cooler_desc", EDDName = "cooler_desc" },
                                   new FieldMap { Name = "cooler_count", EDDName = "cooler_count" },
                                   new FieldMap { Name = "department", EDDName = "department" },
                                   new FieldMap { Name = "project_manager", EDDName = "project_manager" },
                                   new FieldMap { Name = "complete_yn", EDDName = "complete_yn" },
                                   new FieldMap { Name = "remark", EDDName = "remark" },
                                   new FieldMap { Name = "cooler_id", EDDName = "cooler_id" },
                                   new FieldMap { Name = "lab_receipt_date", EDDName = "lab_receipt_date" },
                                   new FieldMap { Name = "lab_cooler_count", EDDName = "lab_cooler_count" },
                                   new FieldMap { Name = "lab_cooler_desc", EDDName = "lab_cooler_desc" },
                                   new FieldMap { Name = "lab_security_seal", EDDName = "lab_security_seal" },
                                   new FieldMap { Name = "lab_cooler_temp", EDDName = "lab_cooler_temp" },
                                   new FieldMap { Name = "nb_of_bottles_returned", EDDName = "nb_of_bottles_returned" },
                                   new FieldMap { Name = "bottles_returned_desc", EDDName = "bottles_returned_desc" }
                               }
                       };
        }

        /// <summary>
        /// Creates a default format to be used by the Excel writer. This is a legacy format and is here for completeness.
        /// </summary>
        public static EDDWriterConfiguration GetDefaultExcelCOCFormat(EddFormatDefinition formatDefinition,
            string cocId)
        {
            string siteTable = "Facility_v1";
            if (formatDefinition.Tables.Contains("facility_readonly") && formatDefinition.Tables["facility_readonly"].Rows.Count > 0)
                siteTable = "facility_readonly";

            StringBuilder sampleFilter = new StringBuilder();
            StringBuilder taskFilter = new StringBuilder();
            StringBuilder labFilter = new StringBuilder();

            CreateFilters(formatDefinition, cocId, sampleFilter, taskFilter, labFilter);

            EDDWriterConfiguration client = new EDDWriterConfiguration();
            // The root reads the facility table directly, with no filter, and is marked
            // IncludeInnerTablessOnly. Unlike the XML format, this format has no rt_company node.
            client.TableInclusion = BlankTableInclusion.IncludeInnerTablessOnly;
            client.DisplayName = "Client";
            client.EDDName = siteTable;
            client.FieldNames.Add(new FieldMap { Name = "company_code", EDDName = "facility_code" });
            client.FieldNames.Add(new FieldMap { Name = "company_name", EDDName = "facility_name" });


            EDDWriterConfiguration task = new EDDWriterConfiguration();
            task.DisplayName = "Task";
            task.EDDName = "Task_v1";
            task.Filter = taskFilter.ToString();
            task.StoreFields.Add(new FieldMap { Name = "task_code", EDDName = "task_code" });
            task.FieldNames.Add(new FieldMap { Name = "task_code", EDDName = "task_code" });
            task.FieldNames.Add(new FieldMap { Name = "client", EDDName = "client" });

            EDDWriterConfiguration coc = new EDDWriterConfiguration();
            coc.DisplayName = "COC";
            coc.EDDName = "COC_v1";
            coc.Filter = @"chain_of_custody = '" + EscapeFilterValue(cocId) + @"'";
            coc.FieldNames.Add(new FieldMap { Name = "coc_number", EDDName = "chain_of_custody" });
            coc.FieldNames.Add(new FieldMap { Name = "shipping_company", EDDName = "shipping_company" });
            coc.FieldNames.Add(new FieldMap { Name = "client_contact", EDDName = "contact_name_2" });

            EDDWriterConfiguration sample = new EDDWriterConfiguration();
            sample.DisplayName = "Sample";
            sample.EDDName = "FieldSample_v1";
            // The same template for each task as in the XML format, including the grouped sample
            // list when one exists.
            sample.Filter = "task_code = '{0}'";
            if (sampleFilter.Length > 0)
                sample.Filter += " and (" + sampleFilter + ")";
            sample.FilterLookup.Add("task_code");
            sample.StoreFields.Add(new FieldMap { Name = "sys_sample_code", EDDName = "sys_sample_code" });
            sample.StoreFields.Add(new FieldMap { Name = "sys_loc_code", EDDName = "sys_loc_code" });
            sample.FieldNames.Add(new FieldMap { Name = "sys_sample_code", EDDName = "sys_sample_code" });
            sample.FieldNames.Add(new FieldMap { Name = "medium", EDDName = "medium_code" });
            sample.FieldNames.Add(new FieldMap { Name = "medium", EDDName = "medium" });
            sample.FieldNames.Add(new FieldMap { Name = "matrix", EDDName = "sample_matrix_code" });
            sample.FieldNames.Add(new FieldMap { Name = "sample_date", EDDName = "sample_date" });
            sample.FieldNames.Add(new FieldMap { Name = "start_depth", EDDName = "start_depth" });
            sample.FieldNames.Add(new FieldMap { Name = "end_depth", EDDName = "end_depth" });
            sample.FieldNames.Add(new FieldMap { Name = "depth_unit", EDDName = "depth_unit" });
            sample.FieldNames.Add(new FieldMap { Name = "sample_type", EDDName = "sample_type_code" });
            sample.FieldNames.Add(new FieldMap { Name = "sample_comments", EDDName = "comment" });
            sample.FieldNames.Add(new FieldMap { Name = "composite_yn", EDDName = "composite_yn" });
            sample.FieldNames.Add(new FieldMap { Name = "sampling_method", EDDName = "sampling_method" });            

            EDDWriterConfiguration analysisSuite = new EDDWriterConfiguration();
            analysisSuite.DisplayName = "Analysis_Suite";
            analysisSuite.EDDName = "SampleCOCSPM_v1";
            // Lists only the suite codes. This format stores no suite code, so the container node
            // below filters by sample alone.
            analysisSuite.Filter = "sys_sample_code = '{0}'";
            analysisSuite.FilterLookup.Add("sys_sample_code");
            analysisSuite.FieldNames.Add(new FieldMap { Name = "name", EDDName = "method_analyte_group_code" });

            EDDWriterConfiguration container = new EDDWriterConfiguration();
            container.DisplayName = "Container";
            container.EDDName = "ContractMagSPM_Bottles";
            // Selects the containers of the whole sample rather than of each suite, because the
            // filter has only {0}.
            container.Filter = "sys_sample_code = '{0}'";
            container.FilterLookup.Add("sys_sample_code");
            container.FieldNames.Add(new FieldMap { Name = "container_code", EDDName = "container_code" });
            container.FieldNames.Add(new FieldMap { Name = "nb_of_containers", EDDName = "nbofCont" });

            // Field observation rows for the sample from LakeFieldObsrv, output as
            // project_task_code from projectid. This node and the stream node below reuse the
            // label Task.
            EDDWriterConfiguration lakeField = new EDDWriterConfiguration();
            lakeField.DisplayName = "Task";
            lakeField.EDDName = "LakeFieldObsrv";
            lakeField.Filter = "sys_sample_code = '{0}'";
            lakeField.FilterLookup.Add("sys_sample_code");
            lakeField.FieldNames.Add(new FieldMap { Name = "project_task_code", EDDName = "projectid" });

            EDDWriterConfiguration streamField = new EDDWriterConfiguration();
            streamField.DisplayName = "Task";
            streamField.EDDName = "StreamFieldObsrv";
            streamField.Filter = "sys_sample_code = '{0}'";
            streamField.FilterLookup.Add("sys_sample_code");
            streamField.FieldNames.Add(new FieldMap { Name = "project_task_code", EDDName = "projectid" });

            // All four sample-level nodes are siblings under the sample, in this order.
            sample.InnerTables.Add(analysisSuite);
            sample.InnerTables.Add(container);
            sample.InnerTables.Add(lakeField);
            sample.InnerTables.Add(streamField);
            coc.InnerTables.Add(sample);
            task.InnerTables.Add(coc);
            client.InnerTables.Add(task);

            return client;
        }

        /// <summary>
        /// Returns nine independent top-level configurations rather than one tree, and list order
        /// follows the Add calls. Only point and componentSoil receive children. formatDefinition
        /// is read only by the dynamic soil mapping at the end.
        /// </summary>
        public static List<EDDWriterConfiguration> GetDefaultExcelTableFormat(EddFormatDefinition formatDefinition)
        {
            var tables = new List<EDDWriterConfiguration>();
            // The first three nodes read DrillActivity_v1 with no filter. Each exposes one column
            // under ItemKey, and the drilling-method node also adds a Description.
            EDDWriterConfiguration driller = new EDDWriterConfiguration();
            driller.DisplayName = "Driller";
            driller.EDDName = "DrillActivity_v1";
            driller.FieldNames.Add(new FieldMap { Name = "ItemKey", EDDName = "driller" });
            tables.Add(driller);

            EDDWriterConfiguration drillingMethod = new EDDWriterConfiguration();
            drillingMethod.DisplayName = "Drilling Method";
            drillingMethod.EDDName = "DrillActivity_v1";
            drillingMethod.FieldNames.Add(new FieldMap { Name = "ItemKey", EDDName = "drill_method" });
            drillingMethod.FieldNames.Add(new FieldMap { Name = "Description", EDDName = "custom_field_1" });
            tables.Add(drillingMethod);

            EDDWriterConfiguration loggedBy = new EDDWriterConfiguration();
            loggedBy.DisplayName = "Logged By";
            loggedBy.EDDName = "DrillActivity_v1";
            loggedBy.FieldNames.Add(new FieldMap { Name = "ItemKey", EDDName = "custom_field_2" });
            tables.Add(loggedBy);

            EDDWriterConfiguration point = new EDDWriterConfiguration();
            point.DisplayName = "Point";
            point.EDDName = "Location_v1";
            // Stores sys_loc_code under the Name PointID. The two children below look the value up
            // by that Name, not by the column name.
            point.StoreFields.Add(new FieldMap { Name = "PointID", EDDName = "sys_loc_code" });
            point.FieldNames.Add(new FieldMap { Name = "PointID", EDDName = "sys_loc_code" });
            point.FieldNames.Add(new FieldMap { Name = "Associated Boring Number", EDDName = "" });
            point.FieldNames.Add(new FieldMap { Name = "HoleDepth", EDDName = "total_depth" });
            point.FieldNames.Add(new FieldMap { Name = "Log Page Depth", EDDName = "" });
            point.FieldNames.Add(new FieldMap { Name = "Depth to Rock", EDDName = "depth_to_bedrock" });
            point.FieldNames.Add(new FieldMap { Name = "Hole Type", EDDName = "loc_type" });
            point.FieldNames.Add(new FieldMap { Name = "North", EDDName = ""});
            point.FieldNames.Add(new FieldMap { Name = "East", EDDName = "" });
            point.FieldNames.Add(new FieldMap { Name = "Latitude", EDDName = "y_coord" });
            point.FieldNames.Add(new FieldMap { Name = "Longitude", EDDName = "x_coord" });
            point.FieldNames.Add(new FieldMap { Name = "UTM Zone", EDDName = "coord_type_code" });
            point.FieldNames.Add(new FieldMap { Name = "UTM Northing", EDDName = "" });
            point.FieldNames.Add(new FieldMap { Name = "UTM Easting", EDDName = "" });
            point.FieldNames.Add(new FieldMap { Name = "Elevation", EDDName = "surf_elev" });
            point.FieldNames.Add(new FieldMap { Name = "Plunge", EDDName = "" });
            point.FieldNames.Add(new FieldMap { Name = "Date Started", EDDName = "start_date" });
            // The date and time outputs both read start_date, and the completion pair both read
            // end_date, so one column feeds two outputs.
            point.FieldNames.Add(new FieldMap { Name = "Time Started", EDDName = "start_date" });
            point.FieldNames.Add(new FieldMap { Name = "Date Completed", EDDName = "end_date" });
            point.FieldNames.Add(new FieldMap { Name = "Time Completed", EDDName = "end_date" });
            point.FieldNames.Add(new FieldMap { Name = "Top Casing Elevation", EDDName = "top_casing_elev" });
            point.FieldNames.Add(new FieldMap { Name = "Print Order", EDDName = "" });
            tables.Add(point);

            // Shares the label Drilling Method with the top-level node above. StartGroup is false,
            // so the node is not put in a separate group, and its {0} takes the stored PointID.
            EDDWriterConfiguration drillingMethodPoint = new EDDWriterConfiguration();
            drillingMethodPoint.DisplayName = "Drilling Method";
            drillingMethodPoint.EDDName = "DrillActivity_v1";
            drillingMethodPoint.Filter = "sys_loc_code = '{0}'";
            drillingMethodPoint.FilterLookup.Add("PointID");
            drillingMethodPoint.StartGroup = false;
            drillingMethodPoint.FieldNames.Add(new FieldMap { Name = "Drilling Method", EDDName = "drill_method" });
            drillingMethodPoint.FieldNames.Add(new FieldMap { Name = "Drilling Contractor", EDDName = "drilling_subcontractor" });
            drillingMethodPoint.FieldNames.Add(new FieldMap { Name = "Driller", EDDName = "driller" });
            drillingMethodPoint.FieldNames.Add(new FieldMap { Name = "Drill Rig", EDDName = "rig_desc" });
            drillingMethodPoint.FieldNames.Add(new FieldMap { Name = "Logged By", EDDName = "custom_field_2" });
            drillingMethodPoint.FieldNames.Add(new FieldMap { Name = "Termination Note", EDDName = "observation" });
            drillingMethodPoint.FieldNames.Add(new FieldMap { Name = "Remarks", EDDName = "remark" });
            point.InnerTables.Add(drillingMethodPoint);

            // The same pattern over Lithology_field_geo, for the point's sampling and boring
            // details.
            EDDWriterConfiguration pointLithologyInfo = new EDDWriterConfiguration();
            pointLithologyInfo.DisplayName = "Point Lithology";
            pointLithologyInfo.EDDName = "Lithology_field_geo";
            pointLithologyInfo.Filter = "sys_loc_code = '{0}'";
            pointLithologyInfo.FilterLookup.Add("PointID");
            pointLithologyInfo.StartGroup = false;
            pointLithologyInfo.FieldNames.Add(new FieldMap { Name = "Sampling Method", EDDName = "sampling_method" });
            pointLithologyInfo.FieldNames.Add(new FieldMap { Name = "Weather Conditions", EDDName = "custom_field_1" });
            pointLithologyInfo.FieldNames.Add(new FieldMap { Name = "Reasons for Ending Boring", EDDName = "custom_field_2" });
            point.InnerTables.Add(pointLithologyInfo);

            // Top-level lithology intervals with no filter. Setting StartGroup to true repeats the
            // constructor's default.
            EDDWriterConfiguration component = new EDDWriterConfiguration();
            component.DisplayName = "Lithology";
            component.EDDName = "Lithology_field_geo";
            component.StartGroup = true;
            component.FieldNames.Add(new FieldMap { Name = "PointID", EDDName = "sys_loc_code" });
            component.FieldNames.Add(new FieldMap { Name = "Depth", EDDName = "Depth" });
            component.FieldNames.Add(new FieldMap { Name = "Bottom", EDDName = "End_Depth" });
            component.FieldNames.Add(new FieldMap { Name = "Graphic", EDDName = "material" });
            component.FieldNames.Add(new FieldMap { Name = "Line Type", EDDName = "" });
            component.FieldNames.Add(new FieldMap { Name = "Description", EDDName = "Classifications" });
            component.FieldNames.Add(new FieldMap { Name = "Munsell Color", EDDName = "" });
            tables.Add(component);

            // Reads Lithology_field_geo rows again, this time exposing the recovery, sampling
            // method and blow count columns.
            EDDWriterConfiguration sample = new EDDWriterConfiguration();
            sample.DisplayName = "Sample";
            sample.EDDName = "Lithology_field_geo";
            sample.FieldNames.Add(new FieldMap { Name = "PointID", EDDName = "sys_loc_code" });
            sample.FieldNames.Add(new FieldMap { Name = "Depth", EDDName = "Depth" });
            sample.FieldNames.Add(new FieldMap { Name = "Length", EDDName = "" });
            sample.FieldNames.Add(new FieldMap { Name = "Number", EDDName = "" });
            sample.FieldNames.Add(new FieldMap { Name = "Recovery", EDDName = "recovery_length" });
            sample.FieldNames.Add(new FieldMap { Name = "Recovery Units", EDDName = "" });
            sample.FieldNames.Add(new FieldMap { Name = "Type", EDDName = "sampling_method" });
            sample.FieldNames.Add(new FieldMap { Name = "Blows 1st", EDDName = "blowcount1" });
            sample.FieldNames.Add(new FieldMap { Name = "Blows 2nd", EDDName = "blowcount2" });
            sample.FieldNames.Add(new FieldMap { Name = "Blows 3rd", EDDName = "blowcount3" });
            sample.FieldNames.Add(new FieldMap { Name = "Blows 4th", EDDName = "blowcount4" });
            sample.FieldNames.Add(new FieldMap { Name = "N Value Override", EDDName = "param_1" });
            tables.Add(sample);

            EDDWriterConfiguration waterLevel = new EDDWriterConfiguration();
            waterLevel.DisplayName = "Water Levels";
            waterLevel.EDDName = "WaterTable_v1";
            waterLevel.FieldNames.Add(new FieldMap { Name = "PointID", EDDName = "sys_loc_code" });
            waterLevel.FieldNames.Add(new FieldMap { Name = "ItemKey", EDDName = "" });
            waterLevel.FieldNames.Add(new FieldMap { Name = "Date/Time", EDDName = "date_time" });
            waterLevel.FieldNames.Add(new FieldMap { Name = "Hours After", EDDName = "hours_after" });
            waterLevel.FieldNames.Add(new FieldMap { Name = "Depth", EDDName = "depth" });
            waterLevel.FieldNames.Add(new FieldMap { Name = "Monitoring Point Stickup", EDDName = "reference_point" });
            waterLevel.FieldNames.Add(new FieldMap { Name = "Water Not Encountered", EDDName = "flowing_yn" });
            waterLevel.FieldNames.Add(new FieldMap { Name = "Notes", EDDName = "" });
            waterLevel.FieldNames.Add(new FieldMap { Name = "Show Log Report", EDDName = "" });
            tables.Add(waterLevel);

            // The rock and soil nodes both read lithology_component_geo with DistinctColumns set
            // to depth and sys_loc_code. The rock node stores only Depth and gets no children.
            EDDWriterConfiguration componentRock = new EDDWriterConfiguration();
            componentRock.DisplayName = "Lithology Rock";
            componentRock.EDDName = "lithology_component_geo";
            componentRock.DistinctColumns.Add("depth");
            componentRock.DistinctColumns.Add("sys_loc_code");
            componentRock.StoreFields.Add(new FieldMap { Name = "Depth", EDDName = "depth" });
            componentRock.FieldNames.Add(new FieldMap { Name = "PointID", EDDName = "sys_loc_code" });
            componentRock.FieldNames.Add(new FieldMap { Name = "Depth", EDDName = "depth" });
            tables.Add(componentRock);

            EDDWriterConfiguration componentSoil = new EDDWriterConfiguration();
            componentSoil.DisplayName = "Lithology Soil";
            componentSoil.EDDName = "lithology_component_geo";
            componentSoil.DistinctColumns.Add("depth");
            componentSoil.DistinctColumns.Add("sys_loc_code");
            componentSoil.StoreFields.Add(new FieldMap { Name = "Depth", EDDName = "depth" });
            // Soil stores both Depth and PointID, which the children added by excelDynamicMapping
            // use for {1} and {0}.
            componentSoil.StoreFields.Add(new FieldMap { Name = "PointID", EDDName = "sys_loc_code" });
            componentSoil.FieldNames.Add(new FieldMap { Name = "PointID", EDDName = "sys_loc_code" });
            componentSoil.FieldNames.Add(new FieldMap { Name = "Depth", EDDName = "depth" });
            componentSoil.FieldNames.Add(new FieldMap { Name = "USCS Group Name", EDDName = "material" });

            // Adds one child for each row of lithology_component_geo. The call changes
            // componentSoil itself and returns the same instance.
            componentSoil = excelDynamicMapping(componentSoil, formatDefinition, "lithology_component_geo", "component_code", "Lithology Soil");
            tables.Add(componentSoil);
            return tables;
        }

        /// <summary>
        /// Turns each row of tableName into a child node. The child's output Name is the row's
        /// columnName value, read from the value column, and its filter matches sys_loc_code,
        /// component_code against that value, and depth. Children are appended to writerConfig,
        /// which is changed in place and returned. Rows are not deduplicated: codes clay, sand,
        /// clay add three children, two of them identical. tableName must exist in Tables.
        /// </summary>
        public static EDDWriterConfiguration excelDynamicMapping(EDDWriterConfiguration writerConfig, EddFormatDefinition formatDefinition, string tableName, string columnName, string displayName)
        {
            EDDWriterConfiguration table;
            foreach (DataRow componentRow in formatDefinition.Tables[tableName].Rows)
            {
                table = new EDDWriterConfiguration();
                table.DisplayName = displayName;
                table.EDDName = tableName;
                table.StartGroup = false;
                // {0} and {1} line up with PointID and Depth in FilterLookup. The row value is
                // escaped and inlined, so only those two placeholders remain. The compared column
                // is written into the string as component_code.
                table.Filter = "sys_loc_code = '{0}' AND component_code = '" + EscapeFilterValue(componentRow[columnName]) + "' AND depth = '{1}'    ";
                table.FilterLookup.Add("PointID");
                table.FilterLookup.Add("Depth");
                // DBNull in the column becomes an empty Name through ToString. The Name is not
                // escaped because it is an output label rather than filter text.
                table.FieldNames.Add(new FieldMap { Name = componentRow[columnName].ToString(), EDDName = "value" });
                writerConfig.InnerTables.Add(table);
            }

            return writerConfig;
        }
    }
}
