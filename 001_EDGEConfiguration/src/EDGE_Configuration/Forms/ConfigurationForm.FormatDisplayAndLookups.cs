/*
 * Binds one format configuration table to the format grid and prepares that grid: it adds any
 * missing helper columns, wires the dropdown value lists, and fixes the sort order and column
 * positions. It then fills the format-file controls from the matching EDD table. While the user
 * edits lookup, lookupcolumn, includecolumn or default cells, the after-update handler resets
 * dependent cells in the bound DataRow. It colours those cells blue when they hold the EddColumn's
 * own values and red when the user has overridden them. Per-row flags in _formatLookup remember
 * which state each row is in. formatErrorHandler records rows with a missing lookup column in
 * listErrorTabs, one ErrorLink per table name, and marks the cell with a red background.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Drawing;
using System.Windows.Forms;
using Infragistics.Win.UltraWinCalcManager;
using Infragistics.Win;
using Infragistics.Win.UltraWinGrid;
using ColumnStyle = Infragistics.Win.UltraWinGrid.ColumnStyle;
using Infragistics.Win.UltraWinTree;
using SyreRa.EDGE;
using SyreRa.EDP;
using System.Xml.XPath;
using System.Xml.Xsl;
using System.Data.SqlClient;
using Infragistics.Win.UltraWinEditors;
using Infragistics.Win.Misc;
using Infragistics.Win.UltraWinListView;
using System.Linq;

namespace EDGE_Configuration.Forms
{
    public partial class ConfigurationForm : Form, IEdgeConfigTool
    {
        #region FormatTab
        /// <summary>
        /// Displays the format section based on the format config table name
        /// </summary>
        /// <param name="tableName">Name of format config table to display</param>
        private void DisplayFormatSection(string tableName)
        {
            // The panel is raised and enabled before anything else, and both _currentTable and
            // _lastAccessedTable take the new name, so code elsewhere that reads either field sees
            // this table from here on.
            this.ultraPanel1.BringToFront();
            this.ultraPanel1.Enabled = true;
            this._currentTable = tableName;
            this._lastAccessedTable = tableName;

            // The EDD dataset may have no table of this name, in which case eddTable is null and
            // the format-file controls further down stay disabled.
            DataTable eddTable = this._eddFormat.Tables[this._currentTable];
            if (eddTable != null)
            {
                // eddTable is passed by ref, so AddTable may replace the reference; every later
                // check in this method uses whatever eddTable holds after this call.
                this._edgeFormat.Config.AddTable(ref eddTable);
            }

            // If the config has no table of this name the data source is null, and all column
            // setup below is skipped.
            this._formatUltraGrid.DataSource = this._edgeFormat.Config.Tables[tableName];

            if (this._formatUltraGrid.DataSource != null)
            {
                // don't let users rename the  field name
                this._edgeFormat.Config.Tables[tableName].Columns["name"].ReadOnly = true;
                // Only the first column of each pair is tested, so both columns of a pair are
                // added together on the first display and skipped on later displays of the same
                // table. DataColumnCollection.Add with only a name creates a string column.
                if (!this._edgeFormat.Config.Tables[tableName].Columns.Contains(READ_ONLY_DEFAULT))
                {
                    this._edgeFormat.Config.Tables[tableName].Columns.Add(READ_ONLY_DEFAULT);
                    this._edgeFormat.Config.Tables[tableName].Columns.Add(READ_ONLY_LOOKUP);
                }

                if (!this._edgeFormat.Config.Tables[tableName].Columns.Contains("foreign"))
                {
                    this._edgeFormat.Config.Tables[tableName].Columns.Add("foreign");
                    this._edgeFormat.Config.Tables[tableName].Columns.Add("related");
                }

                if (!this._edgeFormat.Config.Tables[tableName].Columns.Contains(FILTER_COLUMN_2))
                {
                    this._edgeFormat.Config.Tables[tableName].Columns.Add(FILTER_COLUMN_2);
                    this._edgeFormat.Config.Tables[tableName].Columns.Add(FILTER_VALUE_2);
                }
                if (!this._edgeFormat.Config.Tables[tableName].Columns.Contains("filter_operator"))
                {
                    this._edgeFormat.Config.Tables[tableName].Columns.Add("filter_operator");
                }

                // set up the lookup combobox
                this._formatUltraGrid.DisplayLayout.Bands[0].Columns["lookup"].Style = Infragistics.Win.UltraWinGrid.ColumnStyle.DropDownList;
                // The dropdown choices come from the layout's shared "lookup" value list, which is
                // filled elsewhere. This line only attaches that list to the column.
                this._formatUltraGrid.DisplayLayout.Bands[0].Columns["lookup"].ValueList = this._formatUltraGrid.DisplayLayout.ValueLists["lookup"];

                // set up the lookupcolumn combobox
                this._formatUltraGrid.DisplayLayout.Bands[0].Columns["lookupcolumn"].Style = ColumnStyle.DropDownList;
                this._formatUltraGrid.DisplayLayout.Bands[0].Columns["lookupcolumn"].ValueList = this._formatUltraGrid.DisplayLayout.ValueLists["lookupcolumn"];
                this._formatUltraGrid.DisplayLayout.Bands[0].Columns["lookupcolumn"].Header.Caption = "lookup column";

                // set up the filter column combobox
                this._formatUltraGrid.DisplayLayout.Bands[0].Columns["filter_column"].Style = ColumnStyle.DropDownList;
                // filter_column reuses the "lookupcolumn" value list, as do includecolumn and the
                // second filter column below. All four dropdowns therefore offer the same choices,
                // and any change to that list affects them together.
                this._formatUltraGrid.DisplayLayout.Bands[0].Columns["filter_column"].ValueList = this._formatUltraGrid.DisplayLayout.ValueLists["lookupcolumn"];
                this._formatUltraGrid.DisplayLayout.Bands[0].Columns["filter_column"].Header.Caption = "filter column";
                this._formatUltraGrid.DisplayLayout.Bands[0].Columns["filter_value"].Header.Caption = "filter value";

                // setup the include column combobox
                this._formatUltraGrid.DisplayLayout.Bands[0].Columns["includecolumn"].Style = ColumnStyle.DropDownList;
                this._formatUltraGrid.DisplayLayout.Bands[0].Columns["includecolumn"].ValueList = this._formatUltraGrid.DisplayLayout.ValueLists["lookupcolumn"];
                this._formatUltraGrid.DisplayLayout.Bands[0].Columns["includecolumn"].Header.Caption = "include column";

                // setup the foreign filter combobox
                this._formatUltraGrid.DisplayLayout.Bands[0].Columns["foreign"].Style = ColumnStyle.DropDownList;
                // The foreign and related columns were added above only if they were missing, but
                // they exist in every case by now. Each gets its own value list, and its caption
                // comes from a constant rather than a literal.
                this._formatUltraGrid.DisplayLayout.Bands[0].Columns["foreign"].ValueList = this._formatUltraGrid.DisplayLayout.ValueLists["foreign"];
                this._formatUltraGrid.DisplayLayout.Bands[0].Columns["foreign"].Header.Caption = FOREIGN_FILTER;

                // setup the related filter combobox
                this._formatUltraGrid.DisplayLayout.Bands[0].Columns["related"].Style = ColumnStyle.DropDownList;
                this._formatUltraGrid.DisplayLayout.Bands[0].Columns["related"].ValueList = this._formatUltraGrid.DisplayLayout.ValueLists["related"];
                this._formatUltraGrid.DisplayLayout.Bands[0].Columns["related"].Header.Caption = RELATED_FILTER;

                //setup the filter operator combobox
                this._formatUltraGrid.DisplayLayout.Bands[0].Columns["filter_operator"].Style = ColumnStyle.DropDownList;
                this._formatUltraGrid.DisplayLayout.Bands[0].Columns["filter_operator"].ValueList = this._formatUltraGrid.DisplayLayout.ValueLists["filter_operator"];
                this._formatUltraGrid.DisplayLayout.Bands[0].Columns["filter_operator"].Header.Caption = "operator";

                //second filter
                this._formatUltraGrid.DisplayLayout.Bands[0].Columns[FILTER_COLUMN_2].Style = ColumnStyle.DropDownList;
                // The second filter pair uses its constant names as captions, so the header text
                // is exactly the column key.
                this._formatUltraGrid.DisplayLayout.Bands[0].Columns[FILTER_COLUMN_2].ValueList = this._formatUltraGrid.DisplayLayout.ValueLists["lookupcolumn"];
                this._formatUltraGrid.DisplayLayout.Bands[0].Columns[FILTER_COLUMN_2].Header.Caption = FILTER_COLUMN_2;
                this._formatUltraGrid.DisplayLayout.Bands[0].Columns[FILTER_VALUE_2].Header.Caption = FILTER_VALUE_2;

                // order the columns
                this._formatUltraGrid.DisplayLayout.Bands[0].SortedColumns.Clear();
                // Rows are sorted by visible, then order, then name. The false argument means not
                // descending, so every key sorts ascending.
                this._formatUltraGrid.DisplayLayout.Bands[0].SortedColumns.Add(this._formatUltraGrid.DisplayLayout.Bands[0].Columns["visible"], false);
                this._formatUltraGrid.DisplayLayout.Bands[0].SortedColumns.Add(this._formatUltraGrid.DisplayLayout.Bands[0].Columns["order"], false);
                this._formatUltraGrid.DisplayLayout.Bands[0].SortedColumns.Add(this._formatUltraGrid.DisplayLayout.Bands[0].Columns["name"], false);
                // VisiblePosition fixes the on-screen column order from 0 to 16. The visible and
                // order columns are hidden but still drive the row sort set just above.
                this._formatUltraGrid.DisplayLayout.Bands[0].Columns["name"].Header.VisiblePosition = 0;
                this._formatUltraGrid.DisplayLayout.Bands[0].Columns["caption"].Header.VisiblePosition = 1;
                this._formatUltraGrid.DisplayLayout.Bands[0].Columns["visible"].Header.VisiblePosition = 2;
                this._formatUltraGrid.DisplayLayout.Bands[0].Columns["visible"].Hidden = true;
                this._formatUltraGrid.DisplayLayout.Bands[0].Columns["order"].Header.VisiblePosition = 3;
                this._formatUltraGrid.DisplayLayout.Bands[0].Columns["order"].Hidden = true;
                this._formatUltraGrid.DisplayLayout.Bands[0].Columns["default"].Header.VisiblePosition = 4;
                this._formatUltraGrid.DisplayLayout.Bands[0].Columns["lookup"].Header.VisiblePosition = 5;
                this._formatUltraGrid.DisplayLayout.Bands[0].Columns["lookupcolumn"].Header.VisiblePosition = 6;
                this._formatUltraGrid.DisplayLayout.Bands[0].Columns["includecolumn"].Header.VisiblePosition = 7;
                this._formatUltraGrid.DisplayLayout.Bands[0].Columns["filter_column"].Header.VisiblePosition = 8;
                this._formatUltraGrid.DisplayLayout.Bands[0].Columns["filter_value"].Header.VisiblePosition = 9;
                this._formatUltraGrid.DisplayLayout.Bands[0].Columns["filter_operator"].Header.VisiblePosition = 10;
                this._formatUltraGrid.DisplayLayout.Bands[0].Columns[FILTER_COLUMN_2].Header.VisiblePosition = 11;
                this._formatUltraGrid.DisplayLayout.Bands[0].Columns[FILTER_VALUE_2].Header.VisiblePosition = 12;
                this._formatUltraGrid.DisplayLayout.Bands[0].Columns[READ_ONLY_DEFAULT].Header.VisiblePosition = 13;
                this._formatUltraGrid.DisplayLayout.Bands[0].Columns[READ_ONLY_LOOKUP].Header.VisiblePosition = 14;
                this._formatUltraGrid.DisplayLayout.Bands[0].Columns["foreign"].Header.VisiblePosition = 15;
                this._formatUltraGrid.DisplayLayout.Bands[0].Columns["related"].Header.VisiblePosition = 16;
                // Column widths are recalculated only after every caption and position has been
                // set.
                this._formatUltraGrid.DisplayLayout.Bands[0].PerformAutoResizeColumns(false, PerformAutoSizeType.None);
            }

            // The format-file section is enabled only when the format info is file based and the
            // displayed EDD table is not the file's own table returned by GetTableFile. In every
            // other case, including a null eddTable, both controls are disabled.
            IFormatInfoFile FormatFile = _edgeFormat.FormatInfo as IFormatInfoFile;
            if (FormatFile != null && eddTable != null && eddTable.TableName != FormatFile.GetTableFile())
            {
                this.SetupFormatSection(eddTable as EddTable);

                this.ultraPanel2.Enabled = this.ultraCheckEditor1.Enabled = true;
            }
            else
            {
                // Both the panel and the check editor are turned off together through one chained
                // assignment.
                this.ultraPanel2.Enabled = this.ultraCheckEditor1.Enabled = false;
            }

            // if there is a corresponding table in the EDGE format file, select it, otherwise clear the selection
            if (eddTable != null)
            {
                // The handlers are detached so that filling the editors in code does not raise
                // FormatFileValueChanged. Removing a freshly created delegate works because
                // delegates compare equal by target and method.
                this.ultraTextEditor2.ValueChanged -= new EventHandler(FormatFileValueChanged);
                this.ultraComboEditor4.ValueChanged -= new EventHandler(FormatFileValueChanged);
                this.ultraComboEditor1.ValueChanged -= new EventHandler(FormatFileValueChanged);
                this.ultraTextEditor3.ValueChanged -= new EventHandler(FormatFileValueChanged);
                this.ultraOptionSet3.ValueChanged -= new EventHandler(FormatFileValueChanged);
                this.ultraComboEditor4.Items.Clear();
                this.ultraComboEditor1.Items.Clear();
                // Both combo editors receive every column name of the EDD table, with the same
                // string used as the stored value and as the display text.
                foreach (DataColumn column in eddTable.Columns)
                {
                    // add the column to the drop down
                    this.ultraComboEditor4.Items.Add(column.ColumnName, column.ColumnName);
                    this.ultraComboEditor1.Items.Add(column.ColumnName, column.ColumnName);
                }
                // A table with no columns leaves nothing to pick. The section is disabled, and the
                // method returns before the handlers are reattached and before SetupForeignFilters
                // runs.
                if (this.ultraComboEditor4.Items.Count == 0)
                {
                    this.ultraPanel2.Enabled = this.ultraCheckEditor1.Enabled = false;
                    return;
                }

                this.ultraComboEditor4.SortStyle = ValueListSortStyle.Ascending;
                this.ultraComboEditor1.SortStyle = ValueListSortStyle.Ascending;
                // The assignment inside the condition sets the check box to the stored enabled
                // state, and that same value chooses the branch.
                if (this.ultraCheckEditor1.Checked = this._edgeFormat.Config.GetFormatFileEnabled(eddTable.TableName))
                {
                    // Place type, code, sub code and filter are each read from config by the EDD
                    // table's name and copied into their editors.
                    this.ultraTextEditor2.Text = this._edgeFormat.Config.GetFormatFilePlaceType(eddTable.TableName);
                    this.ultraComboEditor4.Text = this._edgeFormat.Config.GetFormatFilePlaceCode(eddTable.TableName);
                    this.ultraComboEditor1.Text = this._edgeFormat.Config.GetFormatFilePlaceSubCode(eddTable.TableName);
                    this.ultraTextEditor3.Text = this._edgeFormat.Config.GetFormatFilePlaceFilter(eddTable.TableName);
                    // A true monitor setting selects the first option and false selects the
                    // second.
                    this.ultraOptionSet3.CheckedItem = this._edgeFormat.Config.GetFormatFileMonitor(eddTable.TableName) ? this.ultraOptionSet3.Items[0] : this.ultraOptionSet3.Items[1];
                    this.ultraPanel2.Enabled = true;
                }
                else
                {
                    // The chained assignment blanks all four editors. The second option becomes
                    // the choice, and the panel stays disabled while the box is unchecked.
                    this.ultraTextEditor2.Text = this.ultraComboEditor4.Text = this.ultraComboEditor1.Text = this.ultraTextEditor3.Text = string.Empty;
                    this.ultraOptionSet3.CheckedItem = this.ultraOptionSet3.Items[1];
                    this.ultraPanel2.Enabled = false;
                }

                // The handlers are reattached only after all the values above are set, so the next
                // change they see comes from the user.
                this.ultraTextEditor2.ValueChanged += new EventHandler(FormatFileValueChanged);
                this.ultraComboEditor4.ValueChanged += new EventHandler(FormatFileValueChanged);
                this.ultraComboEditor1.ValueChanged += new EventHandler(FormatFileValueChanged);
                this.ultraTextEditor3.ValueChanged += new EventHandler(FormatFileValueChanged);
                this.ultraOptionSet3.ValueChanged += new EventHandler(FormatFileValueChanged);
            }

            // Foreign filters are set up whether or not an EDD table exists, but this line is not
            // reached after the early return for a table with no columns.
            this.SetupForeignFilters();
        }

        /// <summary>
        /// After a cell is updated event to clear lookup column if lookup is none or set lookup columns to underlying lookup table columns if lookup is set to default.
        /// </summary>
        private void FormatUltraGridAfterCellUpdate(object sender, CellEventArgs e)
        {
            //if lookup is None clear the lookupcolumn
            if (e.Cell.Column.Key.Equals("lookup") || e.Cell.Column.Key.Equals("lookupcolumn") || e.Cell.Column.Key.Equals("includecolumn"))
            {
                // Changes are written to the DataRow behind the grid row, not through the grid
                // cells, while colours are set on the grid cells themselves.
                DataRow drowOfCellUpdated = (e.Cell.Row.ListObject as DataRowView).Row;

                // Rows present in _formatLookup get default-versus-override colouring and error
                // tracking. Other rows take the simpler branch further down, which only clears
                // dependent fields.
                if (_formatLookup.Keys.Contains(e.Cell.Row))
                {
                    // The row's Tag supplies the EddColumn whose lookup and default values count
                    // as the defaults. The cast yields null if the tag holds anything else.
                    EddColumn column = e.Cell.Row.Tag as EddColumn;

                    //Handles when lookup dropdown is default, underlying values need to be populated
                    if (e.Cell.Column.Key.Equals("lookup") && e.Cell.Value.Equals("(default)"))
                    {
                        // Choosing "(default)" restores the column's own lookup. If the column has
                        // a Lookup, its table name, target column and include columns are copied
                        // in. For example, a lookup on table T with target C writes T and C into
                        // the row, all in blue. Without a Lookup, the element's schema type name
                        // becomes the lookup and the dependent cells are cleared.
                        if (column != null)
                        {
                            if (column.Lookup != null)
                            {
                                drowOfCellUpdated["lookup"] = column.Lookup.Table.TableName;
                                e.Cell.Row.Cells["lookup"].Appearance.ForeColor = Color.Blue;
                                drowOfCellUpdated["lookupcolumn"] = column.Lookup.TargetColumn;
                                e.Cell.Row.Cells["lookupcolumn"].Appearance.ForeColor = Color.Blue;
                                drowOfCellUpdated["includecolumn"] = column.Lookup.IncludeColumns;
                                e.Cell.Row.Cells["includecolumn"].Appearance.ForeColor = Color.Blue;
                                drowOfCellUpdated["filter_column"] = DBNull.Value;
                                e.Cell.Row.Cells["filter_column"].Appearance.ForeColor = Color.Blue;
                            }
                            else
                            {
                                drowOfCellUpdated["lookup"] = column.Element.SchemaTypeName.Name;
                                e.Cell.Row.Cells["lookup"].Appearance.ForeColor = Color.Blue;
                                drowOfCellUpdated["lookupcolumn"] = DBNull.Value;
                                e.Cell.Row.Cells["lookupcolumn"].Appearance.ForeColor = Color.Blue;
                                drowOfCellUpdated["includecolumn"] = DBNull.Value;
                                e.Cell.Row.Cells["includecolumn"].Appearance.ForeColor = Color.Blue;
                                drowOfCellUpdated["filter_column"] = DBNull.Value;
                                e.Cell.Row.Cells["filter_column"].Appearance.ForeColor = Color.Blue;
                            }
                        }
                        else
                        {
                            // With no EddColumn behind the row there is nothing to restore, so all
                            // four fields are cleared and no colours change.
                            drowOfCellUpdated["lookup"] = DBNull.Value;
                            drowOfCellUpdated["lookupcolumn"] = DBNull.Value;
                            drowOfCellUpdated["includecolumn"] = DBNull.Value;
                            drowOfCellUpdated["filter_column"] = DBNull.Value;
                        }

                        // The Lookup flag records that the row now holds default values, so the
                        // next edit of lookupcolumn or includecolumn marks the row red.
                        _formatLookup[e.Cell.Row].Lookup = true;
                        return;
                    }
                    else if (isEqualRow(e, drowOfCellUpdated))
                    {
                        // When isEqualRow holds, a column that has a Lookup only gets its four
                        // cells recoloured blue, with no values written. A column without a Lookup
                        // gets the schema type name written back and its dependent fields cleared.
                        if (column != null)
                        {
                            if (column.Lookup != null)
                            {
                                e.Cell.Row.Cells["lookup"].Appearance.ForeColor = Color.Blue;
                                e.Cell.Row.Cells["lookupcolumn"].Appearance.ForeColor = Color.Blue;
                                e.Cell.Row.Cells["includecolumn"].Appearance.ForeColor = Color.Blue;
                                e.Cell.Row.Cells["filter_column"].Appearance.ForeColor = Color.Blue;
                            }
                            else
                            {
                                drowOfCellUpdated["lookup"] = column.Element.SchemaTypeName.Name;
                                e.Cell.Row.Cells["lookup"].Appearance.ForeColor = Color.Blue;
                                drowOfCellUpdated["lookupcolumn"] = DBNull.Value;
                                e.Cell.Row.Cells["lookupcolumn"].Appearance.ForeColor = Color.Blue;
                                drowOfCellUpdated["includecolumn"] = DBNull.Value;
                                e.Cell.Row.Cells["includecolumn"].Appearance.ForeColor = Color.Blue;
                                drowOfCellUpdated["filter_column"] = DBNull.Value;
                            }
                        }
                        else
                        {
                            drowOfCellUpdated["lookup"] = DBNull.Value;
                            drowOfCellUpdated["lookupcolumn"] = DBNull.Value;
                            drowOfCellUpdated["includecolumn"] = DBNull.Value;
                            drowOfCellUpdated["filter_column"] = DBNull.Value;
                        }
                        // The return leaves the row's Lookup flag unchanged.
                        return;
                    }
                    //updating the lookup cell to not contain underlying values
                    else if (e.Cell.Column.Key.Equals("lookup"))
                    {
                        // A null or "_blank" lookup clears the dependent fields and changes no
                        // colours.
                        if (e.Cell.Value == null || e.Cell.Value.Equals("_blank"))
                        {
                            drowOfCellUpdated["lookupcolumn"] = DBNull.Value;
                            drowOfCellUpdated["includecolumn"] = DBNull.Value;
                            drowOfCellUpdated["filter_column"] = DBNull.Value;
                        }
                        else
                        {
                            // Any other lookup table counts as an override. The dependent fields
                            // are cleared and all four cells turn red.
                            drowOfCellUpdated["lookupcolumn"] = DBNull.Value;
                            drowOfCellUpdated["includecolumn"] = DBNull.Value;
                            drowOfCellUpdated["filter_column"] = DBNull.Value;
                            e.Cell.Row.Cells["lookup"].Appearance.ForeColor = Color.Red;
                            e.Cell.Row.Cells["lookupcolumn"].Appearance.ForeColor = Color.Red;
                            e.Cell.Row.Cells["includecolumn"].Appearance.ForeColor = Color.Red;
                            e.Cell.Row.Cells["filter_column"].Appearance.ForeColor = Color.Red;

                            // A table name starting with "rt_" is recorded as an error at once,
                            // because its lookup column has just been cleared.
                            if (e.Cell.Value.ToString().StartsWith("rt_"))
                            {
                                formatErrorHandler(e, drowOfCellUpdated);
                            }
                        }
                        
                        // After any direct change of the lookup, the row no longer holds default
                        // values.
                        _formatLookup[e.Cell.Row].Lookup = false;
                    }
                    
                    // The flag can only still be true here for lookupcolumn or includecolumn
                    // edits, since a lookup edit has just set it false. Such an edit turns the
                    // row's lookup cells red and clears the flag.
                    if(_formatLookup[e.Cell.Row].Lookup)
                    {
                        e.Cell.Row.Cells["lookup"].Appearance.ForeColor = Color.Red;
                        e.Cell.Row.Cells["lookupcolumn"].Appearance.ForeColor = Color.Red;
                        e.Cell.Row.Cells["includecolumn"].Appearance.ForeColor = Color.Red;
                        e.Cell.Row.Cells["filter_column"].Appearance.ForeColor = Color.Red;
                        _formatLookup[e.Cell.Row].Lookup = false;
                    }

                    // If user is trying to update the lookup column itself handle all the errors
                    if (e.Cell.Column.Key.Equals("lookupcolumn"))
                    {
                        // Editing the lookup column always makes its text red, since it no longer
                        // matches the default.
                        e.Cell.Row.Cells["lookupcolumn"].Appearance.ForeColor = Color.Red;

                        //if the cell is already red remove them from the error list
                        if (e.Cell.Row.Cells["lookupcolumn"].Appearance.BackColor == Color.Red)
                        { 
                            e.Cell.Row.Cells["lookupcolumn"].Appearance.BackColor = Color.White;

                            foreach (ErrorLink link in listErrorTabs)
                            {
                                if (link.tabName.Equals(drowOfCellUpdated.Table.TableName))
                                {  
                                    if (link.rowNames.Contains(e.Cell.Row.Cells["name"].Value.ToString()))
                                    {
                                        link.rowNames.Remove(e.Cell.Row.Cells["name"].Value.ToString());
                                    }
                                }
                            }
                        }
                        //handle the error if the table is changed from default and the lookupcolumn is empty
                        else if (e.Cell.Value.ToString().Equals(String.Empty))
                        {
                            // An empty lookup column on a row without the red mark is registered
                            // as an error.
                            formatErrorHandler(e, drowOfCellUpdated);
                        }
                    }
                }
                else
                {
                    //disables lookup/lookupcolumn/include when the default filter is set to true
                    if (e.Cell.Value.Equals("(default)"))
                    {
                        // On untracked rows, "(default)" clears the lookup itself along with the
                        // three dependent fields, so nothing is stored.
                        drowOfCellUpdated["lookup"] = DBNull.Value;
                        drowOfCellUpdated["lookupcolumn"] = DBNull.Value;
                        drowOfCellUpdated["includecolumn"] = DBNull.Value;
                        drowOfCellUpdated["filter_column"] = DBNull.Value;
                    }
                    else if (e.Cell.Value == null || e.Cell.Value.Equals("_blank"))
                    {
                        // A null or "_blank" value clears only the dependent fields and keeps the
                        // lookup value.
                        drowOfCellUpdated["lookupcolumn"] = DBNull.Value;
                        drowOfCellUpdated["includecolumn"] = DBNull.Value;
                        drowOfCellUpdated["filter_column"] = DBNull.Value;
                    }
                    else if (e.Cell.Column.Key.Equals("lookup"))
                    {
                        // Any other lookup table clears the dependent fields. Other values in
                        // lookupcolumn or includecolumn on untracked rows change nothing.
                        drowOfCellUpdated["lookupcolumn"] = DBNull.Value;
                        drowOfCellUpdated["includecolumn"] = DBNull.Value;
                        drowOfCellUpdated["filter_column"] = DBNull.Value;
                    }
                }
            }
            //this is written to handle setting the default value on click, for example updateedhvlineformat() in formatSql
            //the 'default' value is setting the default in sql and needs to be blue, non nulls turn the cell red
            else if (e.Cell.Column.Key.Equals("default") && _formatLookup.Keys.Contains(e.Cell.Row))
            {
                // An emptied default cell is refilled with the EddColumn's DefaultValue and shown
                // in blue. The DefaultValue flag then records that the row holds the default.
                if (e.Cell.Value == null || e.Cell.Value.ToString().Length == 0)
                {
                    EddColumn column = e.Cell.Row.Tag as EddColumn;
                    DataRow drowOfCellUpdated = (e.Cell.Row.ListObject as DataRowView).Row;
                    if (column != null)
                    {
                        drowOfCellUpdated["default"] = column.DefaultValue;
                        e.Cell.Appearance.ForeColor = Color.Blue;
                    } 
                    else
                    {
                        drowOfCellUpdated["default"] = DBNull.Value;
                    }

                    _formatLookup[e.Cell.Row].DefaultValue = true;
                }
                else
                {
                    // A non-empty value turns red only when it replaces the default. The flag is
                    // then cleared, so later non-empty edits keep whatever colour the cell has.
                    if(_formatLookup[e.Cell.Row].DefaultValue)
                    {
                        e.Cell.Appearance.ForeColor = Color.Red;
                    }

                    _formatLookup[e.Cell.Row].DefaultValue = false;
                }
            }
        }

        /// <summary>
        /// handling the addition of errors to the error list or if the lookup column is reverted back to an empty value
        /// </summary>
        private void formatErrorHandler(CellEventArgs e, DataRow dr)
        {
            // stop becomes true once an ErrorLink for this table name has been found, which
            // prevents a second link being created for the same table.
            bool stop = false;
            
            //logic for formats if there is already an error added, doesn't re-add the table, just add the row.
            if (listErrorTabs.Count > 0)
            {
                // The search looks for the link whose tabName matches this table. The row name is
                // added only if it is missing, the background is set red, and the loop stops after
                // the first addition. A name already listed changes nothing.
                foreach (ErrorLink link in listErrorTabs)
                {
                    if (link.tabName.Equals(dr.Table.TableName))
                    {
                        stop = true;
                        if (!link.rowNames.Contains(e.Cell.Row.Cells["name"].Value.ToString()))
                        {
                            link.rowNames.Add(e.Cell.Row.Cells["name"].Value.ToString());
                            e.Cell.Row.Cells["lookupcolumn"].Appearance.BackColor = Color.Red;
                            break;
                        }
                    }
                }
                if (!stop)
                {
                    // No link exists yet for this table, so a new one is created holding just this
                    // row's name, and its lookup column background turns red.
                    ErrorLink link = new ErrorLink()
                    {
                        tabName = dr.Table.TableName
                    };
                    link.rowNames.Add(e.Cell.Row.Cells["name"].Value.ToString());
                    listErrorTabs.Add(link);
                    e.Cell.Row.Cells["lookupcolumn"].Appearance.BackColor = Color.Red;
                }
            }
            else
            {
                // With an empty error list, the first link is created the same way as for a table
                // that has not been seen before.
                ErrorLink link = new ErrorLink()
                {
                    tabName = dr.Table.TableName
                };
                link.rowNames.Add(e.Cell.Row.Cells["name"].Value.ToString());

                listErrorTabs.Add(link);
                e.Cell.Row.Cells["lookupcolumn"].Appearance.BackColor = Color.Red;
            }
        }
        #endregion FormatTab
    }
}
