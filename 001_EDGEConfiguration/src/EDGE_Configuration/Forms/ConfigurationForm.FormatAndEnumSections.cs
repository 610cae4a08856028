namespace 
	EDGE_Configuration.Forms
{
	using System;
	using System.Collections.Generic;
	using System.ComponentModel;
	using System.Data;
	using System.Drawing;
	using System.IO;
	using System.Linq;
	using System.Windows.Forms;
	using MessageBox = SyreRa.EDGE.Helpers.MessageBoxHelper;
	using System.Xml;
	using System.Xml.Schema;

	using SyreRa.EDP;
	using SyreRa.EDGE;
	using SyreRa.EDGE.Forms;

	using Infragistics.Shared;
	using Infragistics.Win;
	using Infragistics.Win.UltraWinEditors;
	using Infragistics.Win.UltraWinGrid;
	using Infragistics.Win.UltraWinListView;
	using Infragistics.Win.UltraWinTree;

	public partial class ConfigurationForm : Form, IEdgeConfigTool
	{
		#region Format
        /// <summary>
        /// True only when the edited cell's new value and the row's other two lookup fields
        /// together equal the lookup defined in the EDD. The row Tag must hold the EddColumn set by
        /// SetupFormatSection. Any other column key, or a column without a lookup, gives false.
        /// </summary>
        private bool isEqualRow(CellEventArgs e, DataRow dr)
        {
            EddColumn eddColumn = e.Cell.Row.Tag as EddColumn;
            if (e.Cell.Column.Key.Equals("lookup"))
            {
                if (eddColumn.Lookup == null)
                    return false;
                if (e.Cell.Value.Equals(eddColumn.Lookup.Table.TableName) && dr["lookupcolumn"].Equals(eddColumn.Lookup.TargetColumn)
                    && dr["includecolumn"].Equals(eddColumn.Lookup.IncludeColumns))
                    return true;
            }
            else if (e.Cell.Column.Key.Equals("lookupcolumn"))
            {
                if (eddColumn.Lookup == null)
                    return false;
                if (dr["lookup"].Equals(eddColumn.Lookup.Table.TableName) && e.Cell.Value.Equals(eddColumn.Lookup.TargetColumn)
                    && dr["includecolumn"].Equals(eddColumn.Lookup.IncludeColumns))
                    return true;
            }
            else if (e.Cell.Column.Key.Equals("includecolumn"))
            {
                if (eddColumn.Lookup == null)
                    return false;
                if(dr["lookup"].Equals(eddColumn.Lookup.Table.TableName) && dr["lookupcolumn"].Equals(eddColumn.Lookup.TargetColumn)
                    && e.Cell.Value.Equals(eddColumn.Lookup.IncludeColumns))
                    return true;
            }
            return false;
        }

		/// <summary>
        /// Sets up the values for a table in the DefaultFormat window.
        /// If any required or identifier is checked it is set to true in the DataSet.
        /// If there is a content list or identifier list value setup in the xml file, it is
        /// set in the table below the enum list.
        /// If a lookup is setup in the xml file, set in the table below it.
        /// Also, if a required column has no identifier, content list or lookup/default value this will be indicated.
        /// 
        /// Backcolor:	Blue - value already exists	  Red - value has changed
        /// Active:		 True - cell is changeable	   False - cell is read-only
        /// </summary>
        /// <param name="eddTable">lookup source for the format table</param>
        private void SetupFormatSection(EddTable eddTable)
        {
            // Despite its name, this flag is true when the format row has no value of its own and
            // the EDD value is copied in. It is then stored in _formatLookup so
            // CloseLookupFormatSection can clear those copied values before saving.
            bool lookupAlreadyExists = false;
            
            // make sure that lookup is not set as readonly
            this._edgeFormat.Config.Tables[this._lastAccessedTable].Columns[ConfigurationForm.READ_ONLY_LOOKUP].ReadOnly = false;

            // setup required, lookup and default
            foreach (EddColumn eddColumn in eddTable.Columns.OfType<EddColumn>())
            {
                // find row that matches column
                UltraGridRow gridRow = this._formatUltraGrid.Rows.FirstOrDefault(x => x.Cells["name"].Text.Equals(eddColumn.ColumnName));

                if (gridRow != null)
                {
                    // set EDD column as the tag so that the lookup can be retrieved later
                    gridRow.Tag = eddColumn;

                    // get format data row corresponding to EDD row
                    DataRow dataRow = (gridRow.ListObject as DataRowView).Row;
                    // A table lookup takes precedence, so a column that has both a lookup and an
                    // enumeration shows only the table lookup.
                    if (eddColumn.Lookup != null)
                    {
						// notify if lookup is setup 
						lookupAlreadyExists = dataRow.IsNull("lookup") || dataRow["lookup"].ToString().Length == 0;
						// Blue marks values copied from the EDD. Red marks the format's own value,
						// which is kept instead of the EDD one.
						if (lookupAlreadyExists)
						{
							dataRow[ConfigurationForm.READ_ONLY_LOOKUP] = eddColumn.Lookup.Table.TableName;
							gridRow.Cells[ConfigurationForm.READ_ONLY_LOOKUP].Appearance.ForeColor = System.Drawing.Color.Blue;

							dataRow["lookup"] = eddColumn.Lookup.Table.TableName;
							gridRow.Cells["lookup"].Appearance.ForeColor = System.Drawing.Color.Blue;

							dataRow["lookupcolumn"] = eddColumn.Lookup.TargetColumn;
							gridRow.Cells["lookupcolumn"].Appearance.ForeColor = System.Drawing.Color.Blue;

							dataRow["includecolumn"] = eddColumn.Lookup.IncludeColumns;
							gridRow.Cells["includecolumn"].Appearance.ForeColor = System.Drawing.Color.Blue;

						}
						else
						{
							gridRow.Cells["lookup"].Appearance.ForeColor = System.Drawing.Color.Red;
							gridRow.Cells["lookupcolumn"].Appearance.ForeColor = System.Drawing.Color.Red;
							gridRow.Cells["includecolumn"].Appearance.ForeColor = System.Drawing.Color.Red;
						}

						// Keyed by grid row. When a row already has an entry, it is updated in
						// place so the lookup and default flags for that row share one settings
						// object.
						if (!this._formatLookup.ContainsKey(gridRow))
						{
							this._formatLookup.Add(gridRow, new DefaultFormatSettings { Lookup = lookupAlreadyExists });
						}
						else
						{
							this._formatLookup[gridRow].Lookup = lookupAlreadyExists;
						}
					}
					// enum lookups
                    else if (eddColumn.Enumeration != null)
                    {
						lookupAlreadyExists = dataRow.IsNull("lookup") || dataRow["lookup"].ToString().Length == 0;
						if (lookupAlreadyExists)
						{
							// Enumeration lookups use the schema type name as the lookup.
							// lookupcolumn and includecolumn are only coloured and keep their
							// values.
							dataRow[ConfigurationForm.READ_ONLY_LOOKUP] = eddColumn.Element.SchemaTypeName.Name;
							gridRow.Cells[ConfigurationForm.READ_ONLY_LOOKUP].Appearance.ForeColor = System.Drawing.Color.Blue;

							dataRow["lookup"] = eddColumn.Element.SchemaTypeName.Name;
							gridRow.Cells["lookup"].Appearance.ForeColor = System.Drawing.Color.Blue;

							// nothing to setup for these columns
							gridRow.Cells["lookupcolumn"].Appearance.ForeColor = System.Drawing.Color.Blue;
							gridRow.Cells["includecolumn"].Appearance.ForeColor = System.Drawing.Color.Blue;
						}
						else
						{
							gridRow.Cells["lookup"].Appearance.ForeColor = System.Drawing.Color.Red;
							gridRow.Cells["lookupcolumn"].Appearance.ForeColor = System.Drawing.Color.Red;
							gridRow.Cells["includecolumn"].Appearance.ForeColor = System.Drawing.Color.Red;
						}

						if (!this._formatLookup.ContainsKey(gridRow))
						{
							this._formatLookup.Add(gridRow, new DefaultFormatSettings { Lookup = lookupAlreadyExists });
						}
						else
						{
							this._formatLookup[gridRow].Lookup = lookupAlreadyExists;
						}
					}

                    // set the required value
                    if (eddColumn.IsRequired)
                    {
						dataRow["required"] = eddColumn.IsRequired;
						// only allow the user to set up requireds that are not already required elsewhere in the XML
						gridRow.Cells["required"].Appearance.BackColor = System.Drawing.Color.Blue;
						// ActivateOnly lets the cell take focus but not be edited, so a column
						// required by the EDD cannot be made optional here.
						gridRow.Cells["required"].Activation = Activation.ActivateOnly;
					}
                    else if (dataRow.IsNull("required"))
                    {
                        // A null required value becomes false, so the checkbox always has a
                        // definite value.
                        dataRow["required"] = false;
                    }

                    // default
                    if (eddColumn.DefaultValue != null && eddColumn.DefaultValue.ToString().Length > 0)
                    {
						// done to notify the user that a lookup/default value column has been setup
						lookupAlreadyExists = dataRow.IsNull("default") || dataRow["default"].ToString().Length == 0;
						// The flag is reused here and now refers to the default value only.
						if (lookupAlreadyExists)
						{
							dataRow["default"] = eddColumn.DefaultValue;
							gridRow.Cells["default"].Appearance.ForeColor = System.Drawing.Color.Blue;

							// set it to read only
							dataRow[ConfigurationForm.READ_ONLY_DEFAULT] = eddColumn.DefaultValue;
							gridRow.Cells[ConfigurationForm.READ_ONLY_DEFAULT].Appearance.ForeColor = System.Drawing.Color.Blue;
						}
						else
						{
							gridRow.Cells["default"].Appearance.ForeColor = System.Drawing.Color.Red;
						}

						if(!this._formatLookup.ContainsKey(gridRow))
						{
							this._formatLookup.Add(gridRow, new DefaultFormatSettings { DefaultValue = lookupAlreadyExists });
						}
						else
						{
							this._formatLookup[gridRow].DefaultValue = lookupAlreadyExists;
						}
					}
				}
			}

			// The handler is attached only after the copied values are written, so those writes do
			// not count as user edits. Each call must be paired with CloseLookupFormatSection,
			// which detaches it, or the handler runs more than once per edit.
			this._formatUltraGrid.AfterCellUpdate += new CellEventHandler(this.FormatUltraGridAfterCellUpdate);

			// The read-only lookup column is writable only while this method fills it.
			// DataColumn.ReadOnly makes an assignment throw, so it is switched back on only after
			// every row is set.
			this._edgeFormat.Config.Tables[this._lastAccessedTable].Columns[ConfigurationForm.READ_ONLY_LOOKUP].ReadOnly = true;
		}

		/// <summary>
		/// Closes the format section by removing values setup because of lookups
		/// </summary>
		private void CloseLookupFormatSection()
		{
			//prevent change!
			this._formatUltraGrid.AfterCellUpdate -= new CellEventHandler(this.FormatUltraGridAfterCellUpdate);

			// Removes only the values copied from the EDD, so the format file keeps just what the
			// user set. Required flags set from the EDD are not tracked here and stay in the row.
			foreach (UltraGridRow gridRow in this._formatLookup.Keys)
			{
				DataRow dataRow = (gridRow.ListObject as DataRowView).Row;

				if (this._formatLookup[gridRow].Lookup)
				{
					dataRow["lookup"] = DBNull.Value;
					dataRow["lookupcolumn"] = DBNull.Value;
					dataRow["includecolumn"] = DBNull.Value;
				}

				if (this._formatLookup[gridRow].DefaultValue)
				{
					dataRow["default"] = DBNull.Value;
				}
			}

			this._formatLookup.Clear();
		}

		/// <summary>
		/// Closes the format section
		/// </summary>
		private void CloseFormatSection()
		{
			// With no table open, nothing is written, but the grid and panel are still reset.
			if (this._currentTable != null && this._currentTable.Length > 0)
			{
				this.CloseLookupFormatSection();
				
				this._edgeFormat.Config.UpdateFormatFileConfig(
					this._currentTable,
					this.ultraCheckEditor1.Checked,
					this.ultraTextEditor2.Text,
					this.ultraComboEditor4.Text,
					this.ultraComboEditor1.Text,
					this.ultraOptionSet3.CheckedItem == this.ultraOptionSet3.Items[0],
					this.ultraTextEditor3.Text);

				// Clearing the table makes later Close and Save calls skip the config write.
				this._currentTable = null;
			}

			this._formatUltraGrid.DataSource = null;

			this.ultraPanel1.Enabled = false;

			// hooked to seting the flag that save is required
			this.ultraTextEditor2.ValueChanged -= FormatFileValueChanged;
			// These handlers are attached each time a table opens, so they must be removed here or
			// one change would fire them several times.
			this.ultraComboEditor4.ValueChanged -= FormatFileValueChanged;
			this.ultraComboEditor1.ValueChanged -= FormatFileValueChanged;
			this.ultraTextEditor3.ValueChanged -= FormatFileValueChanged;
		}

		/// <summary>
		/// Saves the format section
		/// </summary>
		private void SaveFormatSection()
		{
			if (this._currentTable != null && this._currentTable.Length > 0)
			{
				this._edgeFormat.Config.UpdateFormatFileConfig(
					this._currentTable,
					this.ultraCheckEditor1.Checked,
					this.ultraTextEditor2.Text,
					this.ultraComboEditor4.Text,
					this.ultraComboEditor1.Text,
					this.ultraOptionSet3.CheckedItem == this.ultraOptionSet3.Items[0],
					this.ultraTextEditor3.Text);

				// Copied EDD values must be cleared before AcceptChanges and Save, or they would
				// be written into the format file as if the user had entered them.
				CloseLookupFormatSection();
                
                // accept changes before saving because of the lookup test in the DataTool
                // otherwise it messes up the check in the DataTool
                this._edgeFormat.Config.AcceptChanges();
				this._edgeFormat.Config.Save();

                // reset lookup and default values
                DataTable dt = this._eddFormat.Tables[this._lastAccessedTable];
                // Runs setup again so the EDD values and colours reappear after saving. This also
                // re-attaches the AfterCellUpdate handler that CloseLookupFormatSection removed.
                if (dt != null)
                    this.SetupFormatSection(dt as EddTable);
            }
		}
		#endregion

		#region Format panel
		/// <summary>
		/// Enables the textboxes under the checkbox if checked
		/// </summary>
		/// <param name="sender">not used</param>
		/// <param name="e">not used</param>
		private void FileAttachUltraCheckEditorCheckedChanged(object sender, EventArgs e)
		{
			this.ultraPanel2.Enabled = this.ultraCheckEditor1.Checked;
		}

		/// <summary>
		/// Show a warning when capitalize key values is unchecked
		/// </summary>
		/// <param name="sender">not used</param>
		/// <param name="e">not used</param>
		private void upperCaseKeyValuesCheckBox_CheckedChanged(object sender, EventArgs e)
		{
			// Warns only on unchecking. Checking the box shows nothing.
			if (!this.upperCaseKeyValuesCheckBox.Checked)
			{
				MessageBox.Show(My.Resources.msg_OracleWarning,My.Resources.Title_Warning,MessageBoxButtons.OK,MessageBoxIcon.Warning);
			}
		}

		/// <summary>
		/// Saves the values in the format panel after changed
		/// </summary>
		/// <param name="sender">not used</param>
		/// <param name="e">not used</param>
		private void FormatFileValueChanged(object sender, EventArgs e)
		{
			// only set one flag save required
			this._saveRequired = true;
		}
		#endregion

		#region Format grid
		/// <summary>
		/// On click on the the lookup columns,
		/// this function loads the columns of the lookup table into the
		/// lookup column value list
		/// </summary>
		/// <param name="sender">not used</param>
		/// <param name="e">active cell</param>
		private void FormatUltraGridClickCell(object sender, Infragistics.Win.UltraWinGrid.ClickCellEventArgs e)
		{
			// Performing actions when lookup table or target related columns are clicked
			if (e.Cell.Column.Key.Equals("lookupcolumn")
				|| e.Cell.Column.Key.Equals("filter_column")
				|| e.Cell.Column.Key.Equals(ConfigurationForm.FILTER_COLUMN_2)
				|| e.Cell.Column.Key.Equals("includecolumn"))
			{
				//clear the look up column values
				this._formatUltraGrid.DisplayLayout.ValueLists["lookupcolumn"].ValueListItems.Clear();
				// A DBNull cell gives null here and shows the message. An empty string finds no
				// table and leaves the list empty.
				string lookupTable = e.Cell.Row.Cells["lookup"].Value as string;

				if (lookupTable != null)
				{
					//this must be a lookup from tables
					if (this._edgeFormat.Rvf.Tables.Contains(lookupTable))
					{
						// The leading empty entry lets the user clear the choice. ebatch and
						// status_flag are never offered.
						this._formatUltraGrid.DisplayLayout.ValueLists["lookupcolumn"].ValueListItems.Add(string.Empty);
						foreach (DataColumn currentLookupColumn in this._edgeFormat.Rvf.Tables[lookupTable].Columns)
						{
							if ((!currentLookupColumn.ColumnName.Equals("ebatch"))
								&& (!currentLookupColumn.ColumnName.Equals("status_flag")))
							{
								this._formatUltraGrid.DisplayLayout.ValueLists["lookupcolumn"].ValueListItems.Add(currentLookupColumn.ColumnName, currentLookupColumn.ColumnName);
							}
						}
						this._formatUltraGrid.DisplayLayout.ValueLists["lookupcolumn"].SortStyle = ValueListSortStyle.Ascending;
						return;
					}
						//this must be a lookup from edd
					else if (this._edgeFormat.Edd.Tables.Contains(lookupTable))
					{
						this._formatUltraGrid.DisplayLayout.ValueLists["lookupcolumn"].ValueListItems.Add(string.Empty);
						foreach (DataColumn currentLookupColumn in this._edgeFormat.Edd.Tables[lookupTable].Columns)
						{
							if ((!currentLookupColumn.ColumnName.Equals("ebatch"))
								&& (!currentLookupColumn.ColumnName.Equals("status_flag")))
							{
								this._formatUltraGrid.DisplayLayout.ValueLists["lookupcolumn"].ValueListItems.Add(currentLookupColumn.ColumnName, currentLookupColumn.ColumnName);
							}
						}
						this._formatUltraGrid.DisplayLayout.ValueLists["lookupcolumn"].SortStyle = ValueListSortStyle.Ascending;
						return;												
					}
				}
				else
				{
					MessageBox.Show(My.Resources.msg_SelectLookupValue);
					return;
				}
			}
			else if (e.Cell.Column.Key.Equals("filter_value"))
			{
				// if no lookup value is seen - raise a message asking user to select a lookup table
				string lookupTable = e.Cell.Row.Cells["lookup"].Value as string;
				string lookupTableColumn = e.Cell.Row.Cells["lookupcolumn"].Value as string;

				// Count refers to the list as last filled by a click on a lookup-related cell. An
				// empty list, as for enumeration lookups, needs no lookup column.
				if (lookupTable == null || (lookupTableColumn == null && this._formatUltraGrid.DisplayLayout.ValueLists["lookupcolumn"].ValueListItems.Count > 0))
				{
					MessageBox.Show(My.Resources.msg_SelectLookupValueColumn);
				}
				return;
			}
			else if (e.Cell.Column.Key.Equals("related"))
			{
				this._formatUltraGrid.DisplayLayout.ValueLists["related"].ValueListItems.Clear();
				string lookupTable = e.Cell.Row.Cells["lookup"].Value as string;
				// Only Rvf tables fill the related list. For an EDD lookup, the list stays empty.
				if (this._edgeFormat.Rvf.Tables.Contains(lookupTable))
				{
					this._formatUltraGrid.DisplayLayout.ValueLists["related"].ValueListItems.Add(string.Empty);
					foreach (DataColumn currentLookupColumn in this._edgeFormat.Rvf.Tables[lookupTable].Columns)
					{
						if ((!currentLookupColumn.ColumnName.Equals("ebatch"))
							&& (!currentLookupColumn.ColumnName.Equals("status_flag")))
						{
							this._formatUltraGrid.DisplayLayout.ValueLists["related"].ValueListItems.Add(currentLookupColumn.ColumnName, currentLookupColumn.ColumnName);
						}
					}
					this._formatUltraGrid.DisplayLayout.ValueLists["related"].SortStyle = ValueListSortStyle.Ascending;
				}
			}
		}
		
		/// <summary>
		/// Visible column header click events
		/// Sets all columns visible or hidden
		/// </summary>
		/// <param name="sender">not used</param>
		/// <param name="e">toolstrip item clicked</param>
		private void FormatUltraGridContextMenuStripItemClicked(object sender, ToolStripItemClickedEventArgs e)
		{
			SetVisible(e.ClickedItem.Text);
		}

		/// <summary>
		/// Visible column header click events
		/// Sets all columns visible or hidden
		/// </summary>
		/// <param name="sender">toolstrip item clicked</param>
		/// <param name="e">not used</param>
		private void ToolStripVisibleClick(object sender, EventArgs e)
		{
			SetVisible((sender as ToolStripButton).Text);
		}

		/// <summary>
		/// Sets all columns visible or hidden
		/// </summary>
		/// <param name="text">Setting to set it</param>
		private void SetVisible(string text)
		{
			// The item text must be exactly "Set all visible". Any other text hides every column.
			bool visible = text.Equals("Set all visible");
			// Valid only while a table is bound to the grid.
			foreach (DataRow dr in (this._formatUltraGrid.DataSource as DataTable).Rows)
			{
				dr["visible"] = visible;
			}
		}

		/// <summary>
		/// Simply notifies whether the file needs to be save before
		/// exiting the program
		/// </summary>
		/// <param name="sender">not used</param>
		/// <param name="e">not used</param>
		private void FormatUltraGridAfterRowUpdate(object sender, RowEventArgs e)
		{
			this._saveRequired = true;
		}
		#endregion

		#region Enum Panel
		/// <summary>
		/// Helper function for displaying enums
		/// </summary>
		/// <param name="enumSchemaType">enum schema type to display</param>
		private void DisplayEnumSection(XmlSchemaSimpleType enumSchemaType)
		{
			this._enumUltraPanel.BringToFront();
			// The list and separator are cleared even when no type is given. The panel is only
			// disabled in that case.
			this._enumUltraPanel.Enabled = enumSchemaType != null;

			this._enumUltraListView.Items.Clear();
			this._separatorUltraTextEditor.Tag = null;
			this._separatorUltraTextEditor.Text = string.Empty;

			if (enumSchemaType != null)
			{
				// Only restriction types are added to the tree, so the content is expected to be a
				// restriction.
				XmlSchemaSimpleTypeRestriction sstr = enumSchemaType.Content as XmlSchemaSimpleTypeRestriction;

				foreach (XmlSchemaEnumerationFacet xsef in sstr.Facets.OfType<XmlSchemaEnumerationFacet>())
				{
					UltraListViewItem ulvi = new UltraListViewItem(xsef.Value, new object[] { xsef.Value });
					ulvi.Tag = xsef;
					this._enumUltraListView.Items.Add(ulvi);

					// check separator here
					if (xsef.UnhandledAttributes != null)
					{
						// The attribute name is compared case-insensitively. The break leaves only
						// the inner loop, so the last facet that carries a separator wins.
						foreach (XmlAttribute xa in xsef.UnhandledAttributes)
						{
							if (xa.LocalName.ToLower().Equals("separator"))
							{
								this._separatorUltraTextEditor.Text = xa.Value;
								break;
							}
						}
					}
				}

#region Check/Uncheck enum separator checkbox
				// Sets the checkbox to match whether a separator was found. If it already matches,
				// CheckedChanged would not fire, so the handler is called directly so the
				// dependent controls update either way.
				if (this._separatorUltraCheckEditor.Checked
					!= this._separatorUltraTextEditor.Text.Length > 0)
				{
					this._separatorUltraCheckEditor.Checked
						= !this._separatorUltraCheckEditor.Checked;
				}
				else
				{
					this._separatorUltraCheckEditor_CheckedChanged(this._separatorUltraCheckEditor, new EventArgs());
				}
#endregion

				IEnumerable<XmlSchemaMaxLengthFacet> list = sstr.Facets.OfType<XmlSchemaMaxLengthFacet>();
				// Only the first maxLength facet is used. If it is absent or not an integer, the
				// limit is 40. For example, "20" gives 20 and "abc" gives 40.
				if (list.Count() > 0 && int.TryParse(list.ElementAt(0).Value, out _currentEnumMaxLength))
				{
					// if above succeeded then we do nothing
				}
				else
				{
					// this handles all other cases
					this._currentEnumMaxLength = 40;
				}
			}
		}

		/// <summary>
		/// Helper function for closing enums
		/// </summary>
		private void CloseEnumSection()
		{
			this._enumUltraPanel.Enabled = false;
		}

		/// <summary>
		/// The edit and delete button panels are enabled only if an item is selected in the ultra list view
		/// </summary>
		/// <param name="sender">not used</param>
		/// <param name="e">selected items</param>
		private void EnumUltraListViewItemSelectionChanged(object sender, ItemSelectionChangedEventArgs e)
		{
			this._deleteEnumUltraButton.Enabled =
				this._editEnumUltraButton.Enabled = e.SelectedItems.Count > 0;
		}
		
		/// <summary>
		/// Deletes a value from the enum schema type
		/// </summary>
		/// <param name="sender">not used</param>
		/// <param name="e">not used</param>
		private void DeleteEnumUltraButtonClick(object sender, EventArgs e)
		{
			// The ConvertKeyFieldsToUpper enum must not change. It is matched by node text, and a
			// node must be selected.
			if (this._categoryUltraTree.SelectedNodes[0].Text.Equals("ConvertKeyFieldsToUpper"))
			{
				MessageBox.Show(My.Resources.msg_KeyFieldsUpperCannotBeEdited, My.Resources.Title_Warning, MessageBoxButtons.OK, MessageBoxIcon.Warning);
				return;
			}

			// Deleting works only when exactly one item is selected.
			if (this._enumUltraListView.SelectedItems.Count == 1)
			{
				if (System.Windows.Forms.DialogResult.Yes
					== MessageBox.Show(this, My.Resources.msg_AreYouSure, My.Resources.Title_Delete, MessageBoxButtons.YesNo))
				{
					((this._categoryUltraTree.SelectedNodes[0].Tag as XmlSchemaSimpleType).Content as XmlSchemaSimpleTypeRestriction).Facets
						.Remove(this._enumUltraListView.SelectedItems[0].Tag as XmlSchemaEnumerationFacet);

					// The item's Tag links it to the facet, so the schema and the list must always
					// be changed together.
					this._enumUltraListView.Items.Remove(this._enumUltraListView.SelectedItems[0]);

					this._saveRequired = true;
					
					// notify user that enums have changed
					this._enumChanged = true;
				}
			}
		}

		/// <summary>
		/// Edits a value showing the question enum dialog
		/// Makes sure that the new value does not exist right now
		/// Updates the schema object and the list view
		/// </summary>
		/// <param name="sender">not used</param>
		/// <param name="e">not used</param>
		private void EditEnumUltraButtonClick(object sender, EventArgs e)
		{
			if (this._categoryUltraTree.SelectedNodes[0].Text.Equals("ConvertKeyFieldsToUpper"))
			{
				MessageBox.Show(My.Resources.msg_KeyFieldsUpperCannotBeEdited, My.Resources.Title_Warning, MessageBoxButtons.OK, MessageBoxIcon.Warning);
				return;
			}

			bool editedValueExist = false;

			if (this._enumUltraListView.SelectedItems.Count == 1)
			{
				string value = (this._enumUltraListView.SelectedItems[0].Tag as XmlSchemaEnumerationFacet).Value;

				if (System.Windows.Forms.DialogResult.OK
					== QuestionDialog.ShowQuestionDialog(My.Resources.Title_Enum, My.Resources.msg_UpdateEnumValue, ref value, this._currentEnumMaxLength))
				{
					// user did not change the value
					if ((this._enumUltraListView.SelectedItems[0].Tag as XmlSchemaEnumerationFacet).Value == value)
					{
						// An unchanged value is treated as existing, so nothing is updated and no
						// save is flagged, and no message is shown.
						editedValueExist = true;
					}

					// user changed the value, check if new value already exists
					if (!editedValueExist)
					{
						foreach (UltraListViewItem ulvi in this._enumUltraListView.Items)
						{
							// Equals is case-sensitive, so "ABC" and "abc" can both exist.
							if (ulvi.Value.Equals(value))
							{
								MessageBox.Show(My.Resources.msg_EnumValueExist, My.Resources.Title_Warning, MessageBoxButtons.OK, MessageBoxIcon.Warning);
								editedValueExist = true;
								break;
							}
						}
					}

					if (!editedValueExist)
					{
						(this._enumUltraListView.SelectedItems[0].Tag as XmlSchemaEnumerationFacet).Value = value;
						// The facet is changed in place, so its position in the schema stays the
						// same. The list item is replaced at the same index and selected again,
						// keeping the list order and leaving edit and delete enabled.
						int index =
							this._enumUltraListView.Items.IndexOf(this._enumUltraListView.SelectedItems[0]);

						UltraListViewItem ulvi = new UltraListViewItem(value, new object[] { value });
						ulvi.Tag = this._enumUltraListView.SelectedItems[0].Tag;
						this._enumUltraListView.Items.Remove(this._enumUltraListView.SelectedItems[0]);
						this._enumUltraListView.Items.Insert(
							index,
							ulvi);

						this._enumUltraListView.SelectedItems.Clear();
						this._enumUltraListView.SelectedItems.Add(ulvi);

						this._saveRequired = true;

						// notify user that enums have changed
						this._enumChanged = true;
					}
				}
			}
		}

		/// <summary>
		/// Shows question dialog with text box entry
		/// Makes sure that new item doesn't already exist.
		/// If not then the new item is added and notifies the user the file needs to be saved.
		/// </summary>
		/// <param name="sender">not used</param>
		/// <param name="e">not used</param>
		private void AddEnumUltraButtonultraButtonClick(object sender, EventArgs e)
		{
			string value = string.Empty;
			bool valueExists = false;

			if (this._categoryUltraTree.SelectedNodes[0].Text.Equals("ConvertKeyFieldsToUpper"))
			{
				MessageBox.Show(My.Resources.msg_KeyFieldsUpperCannotBeEdited, My.Resources.Title_Warning, MessageBoxButtons.OK, MessageBoxIcon.Warning);
				return;
			}

			if (System.Windows.Forms.DialogResult.OK == QuestionDialog.ShowQuestionDialog(My.Resources.Title_Enum, My.Resources.msg_EnterNewEnum, ref value, this._currentEnumMaxLength))
			{
				foreach (UltraListViewItem ulvi in this._enumUltraListView.Items)
				{
					if (ulvi.Value.Equals(value))
					{
						MessageBox.Show(My.Resources.msg_EnumValueExist, My.Resources.Title_Enum, MessageBoxButtons.OK, MessageBoxIcon.Warning);
						valueExists = true;
						break;
					}
				}

				if (!valueExists)
				{
					// The new facet is appended after any existing facets in the restriction.
					XmlSchemaEnumerationFacet xsef = new XmlSchemaEnumerationFacet();

					// add to schema object
					xsef.Value = value;
					((this._categoryUltraTree.SelectedNodes[0].Tag as XmlSchemaSimpleType).Content as XmlSchemaSimpleTypeRestriction).Facets
						.Add(xsef);

					// add to list view enum
					UltraListViewItem ulvi = new UltraListViewItem(value, new object[] { value });
					ulvi.Tag = xsef;
					this._enumUltraListView.Items.Add(ulvi);

					this._saveRequired = true;

					// notify user that enums have changed
					this._enumChanged = true;
				}
			}
		}

		/// <summary>
		/// Load default format enums into the tree
		/// </summary>
		private void LoadEnumNames()
		{
			// path to format enum file
			this._enumXmlPath =
				Path.Combine(
					this._edgeFormat.FormatFolder,
					this._edgeFormat.FormatName + "-enum.xml");

			// Without the enum file, no enum nodes are added and _enumSchema is left as it was.
			if (File.Exists(this._enumXmlPath))
			{
				// get enums from xml file
				XmlTextReader xtr = new XmlTextReader(this._enumXmlPath);
				// With no resolver, external DTDs and entities are not fetched while reading the
				// enum file.
				xtr.XmlResolver = null;
				// Because a handler is passed, schema errors go to the empty callback instead of
				// throwing, so a schema with errors still loads as far as it can.
				this._enumSchema = XmlSchema.Read(xtr, new ValidationEventHandler(ValidationCallback));
				xtr.Close();

				foreach (XmlSchemaSimpleType xsst in this._enumSchema.Items.OfType<XmlSchemaSimpleType>())
				{
					if (xsst.Content is XmlSchemaSimpleTypeRestriction)
					{
						// The "Enum_" prefix keeps these node keys apart from other keys in the
						// tree. The Tag holds the simple type that add, edit and delete change.
						UltraTreeNode un = new UltraTreeNode("Enum_" + xsst.Name, xsst.Name);
						un.Tag = xsst;
						// An "Enum" node must already exist in the tree.
						this._categoryUltraTree.Nodes["Enum"].Nodes.Add(un);
					}
				}
			}
		}

		/// <summary>
		/// Validation callback used when reading the enum schema
		/// </summary>
		/// <param name="sender">not used</param>
		/// <param name="args">not used</param>
		private static void ValidationCallback(object sender, ValidationEventArgs args)
		{
		}
		#endregion
	}
}
