/*
 * Writes DataTable rows to an output as nested groups of named fields, following a tree of
 * EDDWriterConfiguration entries, while subclasses supply the output format through the five
 * abstract hooks. Write brackets the work with StartWriting and EndWriting and sends each
 * top-level configuration to WriteTable. For every selected row, WriteTable opens a group, writes
 * the mapped fields, saves chosen values, and then recurses into the inner tables before closing
 * the group. Saved values are kept in a shared lookup map, which feeds the filters and fields of
 * the tables nested beneath that row.
 */
using System; using System.Data; using System.Collections.Generic; using System.Linq; using System.Text; using SyreRa.EDP; using System.Windows.Forms;

namespace SyreRa.EDGE.Extra.COC
{
    public abstract class EDDWriter
    {
        /// <summary>
        /// Holds values saved from StoreFields, keyed by FieldMap.Name. Only this class can reach
        /// the map and nothing here clears it, so values persist across rows, tables and later
        /// Write calls on the same instance.
        /// </summary>
        Dictionary<string, string> _lookupMap = new Dictionary<string, string>();

        public abstract void StartWriting(string fileName);

        public abstract void StartGroup(string groupName);

        public abstract void WriteField(string fieldName, string value);

        public abstract void EndGroup();

        public abstract void EndWriting();

        /// <summary>
        /// Returns false without touching the output when any argument is null or the list is
        /// empty. Otherwise it returns true, and exceptions from the hooks pass through to the
        /// caller.
        /// </summary>
        public bool Write(EddFormatDefinition formatDefinition, List<EDDWriterConfiguration> writerFormats, string fileName)
        {
            bool result = false;
            if (formatDefinition == null || writerFormats == null || writerFormats.Count <= 0)
            {
                return result;
            }

            StartWriting(fileName);
            foreach (EDDWriterConfiguration writerFormat in writerFormats)
            {
                WriteTable(formatDefinition, writerFormat);
            }

            EndWriting();
            result = true;

            return result;
        }

        public bool Write(EddFormatDefinition formatDefinition, EDDWriterConfiguration writerFormat, string fileName)
        {
            bool result = false;
            if (formatDefinition == null || writerFormat == null)
            {
                return result;
            }

            StartWriting(fileName);
            WriteTable(formatDefinition, writerFormat);
            EndWriting();
            result = true;

            return result;
        }

        private void WriteTable(EddFormatDefinition formatDefinition, EDDWriterConfiguration writerFormat)
        {
            DataTable table = null;
            // Package tables take precedence. A same-named entry in formatDefinition.Tables is
            // used only if it is an EddTable. If neither matches, the table stays null and is
            // treated as having no rows.
            if (formatDefinition.package.Tables.Contains(writerFormat.EDDName))
            {
                table = formatDefinition.package.Tables[writerFormat.EDDName];
            }
            else if (formatDefinition.Tables.Contains(writerFormat.EDDName)
                && formatDefinition.Tables[writerFormat.EDDName] is EddTable)
            {
                table = formatDefinition.Tables[writerFormat.EDDName];
            }

            DataRow[] rows = new DataRow[0];
            if (table != null)
            {
                if (writerFormat.FilterLookup.Count > 0)
                {
                    List<string> rs = new List<string>();
                    foreach (string fl in writerFormat.FilterLookup)
                    {
                        if (_lookupMap.ContainsKey(fl))
                        {
                            rs.Add(_lookupMap[fl]);
                        }
                        else
                        {
                            //this occurs when looking up a field that has not been populated.
                            rs.Add(string.Empty);
                        }
                    }

                    // Each FilterLookup key fills the matching {n} placeholder. Single quotes are
                    // doubled for DataTable.Select string literals. For example, Filter "SampleID
                    // = '{0}'" with a stored value O'Neil becomes "SampleID = 'O''Neil'". A key
                    // that has not been stored yet yields ''.
                    string filter = string.Format(writerFormat.Filter, rs.Select(v => v.Replace("'", "''")).ToArray());
                    rows = table.Select(filter);
                }
                else
                {
                    rows = table.Select(writerFormat.Filter);
                }
            }


            bool isTableEmpty = false;
            // With no rows, IncludeTable writes an empty group (when StartGroup is set) that
            // contains the inner tables, while IncludeInnerTablessOnly writes the inner tables
            // without a wrapper. Any other setting writes nothing. Clearing isTableEmpty only lets
            // the loop below run over zero rows.
            if (rows.Length <= 0)
            {
                isTableEmpty = true;
                if (writerFormat.TableInclusion == EDDWriterConfiguration.BlankTableInclusion.IncludeTable)
                {
                    if (writerFormat.StartGroup)
                    {
                        StartGroup(writerFormat.DisplayName);
                    }

                    foreach (EDDWriterConfiguration orf in writerFormat.InnerTables)
                    {
                        WriteTable(formatDefinition, orf);
                    }

                    if (writerFormat.StartGroup)
                    {
                        EndGroup();
                    }
                    isTableEmpty = false;
                }
                else if (writerFormat.TableInclusion == EDDWriterConfiguration.BlankTableInclusion.IncludeInnerTablessOnly)
                {
                    foreach (EDDWriterConfiguration innerTable in writerFormat.InnerTables)
                    {
                        WriteTable(formatDefinition, innerTable);
                    }
                    isTableEmpty = false;
                }
            }

            if (!isTableEmpty)
            {
                List<string> distinctValues = new List<string>();
                foreach (DataRow row in rows)
                {
                    // The distinct key is the row's DistinctColumns values joined with no
                    // separator, and later rows with a key already seen are skipped. The key is
                    // recorded before the comment-row check, so a comment row still claims its
                    // key.
                    if (writerFormat.DistinctColumns.Count > 0)
                    {
                        StringBuilder distinctValueString = new StringBuilder();
                        foreach (string distinctColumn in writerFormat.DistinctColumns)
                        {
                            distinctValueString.Append(row[distinctColumn]);
                        }

                        if (distinctValues.Contains(distinctValueString.ToString()))
                        {
                            continue;
                        }
                        distinctValues.Add(distinctValueString.ToString());
                    }

                    if (table is SyreRa.EDP.EddTable && (table as SyreRa.EDP.EddTable).IsCommentRow(row))
                    {
                        continue;
                    }


                    if (writerFormat.StartGroup)
                    {
                        StartGroup(writerFormat.DisplayName);
                    }

                    foreach (EDDWriterConfiguration.FieldMap orf in writerFormat.FieldNames)
                    {
                        if (table.Columns.Contains(orf.EDDName))
                        {
                            WriteField(orf.Name, row[orf.EDDName].ToString());
                        }
                        else if (_lookupMap.ContainsKey(orf.EDDName))
                        {
                            WriteField(orf.Name, _lookupMap[orf.EDDName].ToString());
                        }
                    }

                    // An old entry is removed before the new one is added, so the value is
                    // overwritten rather than duplicated. If the column is missing, the key stays
                    // removed. This runs before the inner tables, so they see this row's values.
                    foreach (EDDWriterConfiguration.FieldMap sf in writerFormat.StoreFields)
                    {
                        if (_lookupMap.ContainsKey(sf.Name))
                        {
                            _lookupMap.Remove(sf.Name);
                        }

                        if (table.Columns.Contains(sf.EDDName))
                        {
                            _lookupMap.Add(sf.Name, row[sf.EDDName].ToString());
                        }
                    }

                    foreach (EDDWriterConfiguration innerTable in writerFormat.InnerTables)
                    {
                        WriteTable(formatDefinition, innerTable);
                    }

                    if (writerFormat.StartGroup)
                    {
                        EndGroup();
                    }
                }
            }
        }

        /// <summary>
        /// A table that is not in formatDefinition.Tables passes without checks. Otherwise, every
        /// FieldMap column must exist, and all inner tables must pass the same test recursively.
        /// </summary>
        private bool ValidateWriterFormat(EddFormatDefinition formatDefinition, EDDWriterConfiguration writerFormat)
        {
            if (formatDefinition.Tables.Contains(writerFormat.EDDName))
            {
                foreach (EDDWriterConfiguration.FieldMap orf in writerFormat.FieldNames)
                {
                    if (!formatDefinition.Tables[writerFormat.EDDName].Columns.Contains(orf.EDDName))
                    {
                        return false;
                    }
                }

                foreach (EDDWriterConfiguration innerTable in writerFormat.InnerTables)
                {
                    if (!ValidateWriterFormat(formatDefinition, innerTable))
                    {
                        return false;
                    }
                }
            }
            return true;
        }
    }
}
