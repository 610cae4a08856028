/*
 * Two EDDWriter implementations turn StartGroup, WriteField and EndGroup calls, framed by
 * StartWriting and EndWriting, into tables of an EddFormatDefinition and save them through
 * ExcelFile.SaveWorkbook. EDDExcelTableWriter gives each group name its own table with one row per
 * group instance, and keeps stacks of parent rows for nested groups. EDDExcelWriter flattens
 * everything into one ECOC table with one row per Sample group, naming columns group_field and
 * copying fields written outside samples into each sample row.
 */
using SyreRa.EDP;
using System;
using System.Collections.Generic;
using System.Data;
using System.Linq;
using System.Runtime.InteropServices;
using SyreRa.EDP.IO;

namespace SyreRa.EDGE.Extra.COC
{
    /// <summary>
    /// Fields are written to a scratch row, _newRow, and copied into the group's real row,
    /// _currentRow, when the group ends; the scratch row is removed before saving. E.g. two
    /// top-level Sample groups with id A and B give a Sample table with rows A and B.
    /// </summary>
    public class EDDExcelTableWriter
      : EDDWriter
    {
        private EDP.EddFormatDefinition _data;
        private DataRow _newRow;
        private DataRow _currentRow;
        private bool _inSampleGroup = false;
        private String _fileName = String.Empty;

        public EDDExcelTableWriter()
        {
        }

        /// <summary>
        /// Names of the open groups; a non-empty stack means a new group is nested.
        /// </summary>
        private Stack<string> _currentGroups = new Stack<string>();
        private string tableName = "TEMP";
        /// <summary>
        /// Scratch and real rows of enclosing groups, pushed on entering a child group and popped
        /// on leaving it.
        /// </summary>
        private Stack<DataRow> _parentNewRows = new Stack<DataRow>();
        private Stack<DataRow> _parentCurrentRows = new Stack<DataRow>();

        public override void StartWriting(string fileName)
        {
            _fileName = fileName;
            _data = new EDP.EddFormatDefinition();
        }

        public override void StartGroup(string groupName)
        {
            // A nested group parks the parent's rows on the stacks and starts with no scratch row,
            // so it creates one in its own table.
            if (_currentGroups.Count > 0)
            {
                // The open parent keeps its rows until it ends; the child gets its own scratch row.
                _parentNewRows.Push(_newRow);
                _parentCurrentRows.Push(_currentRow);
                _newRow = null;
            }

            // At top level, a scratch row left by a group with a different name is removed from
            // its table, while one left by a same-named sibling is cleared and reused.
            if (_newRow != null && tableName != groupName)
            {
                _data.Tables[tableName].Rows.Remove(_newRow);
                _newRow = null;
            }

            _currentGroups.Push(groupName);

            if (_newRow != null)
            {
                foreach (DataColumn col in _data.Tables[tableName].Columns)
                {
                    _newRow[col.ColumnName] = DBNull.Value;
                }
            }

            tableName = groupName;

            if (!_data.Tables.Contains(tableName))
            {
                DataTable newtable = new DataTable(tableName);
                _data.Tables.Add(newtable);
            }

            if (_newRow == null)
            {
                _newRow = _data.Tables[tableName].NewRow();
                _data.Tables[tableName].Rows.Add(_newRow);
            }

            // Each group instance adds one real row, which is filled only when the group ends.
            _currentRow = _data.Tables[tableName].NewRow();
            _data.Tables[tableName].Rows.Add(_currentRow);

        }

        public override void WriteField(string fieldName, string value)
        {
            string colName = fieldName;

            // Columns are created as strings on first use; existing rows get null in them.
            if (!_data.Tables[tableName].Columns.Contains(colName))
            {
                _data.Tables[tableName].Columns.Add(colName, typeof(string));
            }

            _newRow[colName] = value;

        }

        public override void EndGroup()
        {
            _currentGroups.Pop();
            // Copies the scratch values into the group's row; at top level the scratch row stays
            // for the next sibling group or EndWriting to handle.
            _currentRow.ItemArray = _newRow.ItemArray;

            if (_currentGroups.Count > 0)
            {
                // Returning to the parent drops the child's scratch row and restores the parent's
                // table and rows.
                _data.Tables[tableName].Rows.Remove(_newRow);
                tableName = _currentGroups.Peek();
                _newRow = _parentNewRows.Pop();
                _currentRow = _parentCurrentRows.Pop();
            }
        }

        public override void EndWriting()
        {
            if (_newRow != null)
            {
                _data.Tables[tableName].Rows.Remove(_newRow);
            }
            ExcelFile.SaveWorkbook(_fileName, _data, new string[] { "#" }, false, false);
        }
    }

    /// <summary>
    /// Each Sample group starts a row copied from _newRow, which carries the fields written outside
    /// any Sample group, so those values repeat on every sample row.
    /// </summary>
    public class EDDExcelWriter
            : EDDWriter
    {
        private EDP.EddFormatDefinition _data;
        private DataRow _newRow;
        private DataRow _currentRow;
        private bool _inSampleGroup = false;
        private String _fileName = String.Empty;

        public EDDExcelWriter() { }
        public EDDExcelWriter(EDP.EddFormatDefinition eddFormatDefinition)
        {
            _data = eddFormatDefinition;
        }

        private Stack<string> _currentGroups = new Stack<string>();

        public override void StartWriting(string fileName)
        {
            _fileName = fileName;
            _data = new EDP.EddFormatDefinition();
            var newTable = new DataTable("ECOC");
            _data.Tables.Add(newTable);
            _newRow = newTable.NewRow();
            newTable.Rows.Add(_newRow);

        }

        public override void StartGroup(string groupName)
        {
            _currentGroups.Push(groupName);
            if (groupName.Equals("Sample"))
            {
                _inSampleGroup = true;
                _currentRow = _data.Tables["ECOC"].NewRow();
                _data.Tables["ECOC"].Rows.Add(_currentRow);
                _currentRow.ItemArray = _newRow.ItemArray;
            }
        }

        public override void WriteField(string fieldName, string value)
        {
            // Column names join the innermost group and the field, e.g. field code in group
            // Container becomes Container_code.
            string colName = _currentGroups.Peek() + "_" + fieldName;

            if (!_data.Tables["ECOC"].Columns.Contains(colName))
            {
                _data.Tables["ECOC"].Columns.Add(colName, typeof(String));
            }

            if (_inSampleGroup)
            {
                // Inside a sample, Analysis_Suite and Container fields are joined with a pipe so
                // that repeated groups accumulate, e.g. P1 then G2 gives P1|G2; other fields keep
                // the last value.
                if (_currentGroups.Peek().Equals("Analysis_Suite") || _currentGroups.Peek().Equals("Container"))
                {
                    if (_currentRow[colName] != DBNull.Value && _currentRow[colName].ToString().Length > 0)
                    {
                        _currentRow[colName] += "|";
                    }
                    _currentRow[colName] += value;
                }
                else
                {
                    _currentRow[colName] = value;
                }
            }
            else
            {
                _newRow[colName] = value;
            }
        }

        public override void EndGroup()
        {
            var endedItem = _currentGroups.Pop();
            if (endedItem.Equals("Sample"))
            {
                _inSampleGroup = false;
            }
            else if (!_inSampleGroup)
            {
                foreach (DataColumn col in _data.Tables["ECOC"].Columns)
                {
                    if (col.ColumnName.StartsWith(endedItem + "_"))
                    {
                        _newRow[col.ColumnName] = DBNull.Value;
                    }
                }
            }
        }

        public override void EndWriting()
        {
            // The context row serves only as a template for sample rows and is removed before
            // saving.
            _data.Tables["ECOC"].Rows.Remove(_newRow);
            ExcelFile.SaveWorkbook(_fileName, _data, new string[] { "#" }, false, false);
        }
    }
}
