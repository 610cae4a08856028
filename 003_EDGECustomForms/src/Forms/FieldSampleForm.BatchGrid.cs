/*
 * Shows and edits the batch-partner rows of the selected field sample. UpdatePartner binds the
 * "FieldBatchPartner" table, sets up its columns and the sys sample code lookup, then hides the
 * rows of other samples. AfterRowInsert stamps each new row with the current sample's code and id,
 * so it passes that row filter. The Enter/Leave handlers make each results control's proxy ignore
 * external detail-table events while the other control has focus. Double-clicking the group box
 * renames it and saves the caption as a user option.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using System.Data;
using System.Linq;
using SyreRa.EDGE;
using SyreRa.EDGE.Controls;
using SyreRa.EDGE.Data;
using SyreRa.EDGE.Extra;
using SyreRa.EDGE.Extra.Helpers;
using EDGE.CustomForms.Helpers;
using Infragistics.Win.UltraWinGrid;
using DataRow = System.Data.DataRow;
using SortOrder = System.Windows.Forms.SortOrder;
using SyreRa.EDGE.Forms;
using _Resources = SyreRa.EDGE.Resources;

namespace EDGE.CustomForms.Forms
{
    public partial class FieldSampleForm : Form, ITabForm, ITabFormDataStatus, ITabExporterLite
    {
        /// <summary>
        /// Loads the pinned.
        /// </summary>
        /// <param name="sender">The sender.</param>
        /// <param name="e">The <see cref="System.Data.DataColumnChangeEventArgs"/> instance containing the event data.</param>
        private void LoadPinned( object sender, DataColumnChangeEventArgs e )
        {
            // Pinned items are reloaded only when the sys sample code column changes and a sample
            // is selected; edits to other columns are ignored.
            if (e.Column.ColumnName.Equals(COLUMN_SYS_SAMPLE_CODE) && _sampleRow != null)
            {
                LoadPinnedItems();
            }
        }

        private void UpdatePartner()
        {
            // Unbinding first drops the previous layout, so the rebind below rebuilds the bands
            // and columns from the current table.
            _fieldBatchGrid.DataSource = null;
            _fieldBatchGrid.DataBind();

            if (_sampleRow != null)
            {
                _fieldBatchGrid.DataSource = _edgeFormat.Edd.Tables["FieldBatchPartner"];
                _fieldBatchGrid.DataBind();
                _fieldBatchGrid.DisplayLayout.Bands[0].ColumnFilters.ClearAllFilters();


                _fieldBatchGrid.DisplayLayout.AutoFitStyle = AutoFitStyle.ResizeAllColumns;
                // The columns are addressed by position, so this relies on the table's column
                // order: the captions below show that column 0 is the QC sample code and column 1
                // the sys sample code.
                _fieldBatchGrid.DisplayLayout.Bands[0].Columns[0].CellActivation = Activation.NoEdit;
                _fieldBatchGrid.DisplayLayout.Bands[0].Columns[2].Hidden = true;

                _fieldBatchGrid.DisplayLayout.Bands[0].Columns[0].Header.Caption = _edgeFormat.Config.GetColumnCaption("FieldBatchPartner", "qc_sys_sample_code");
                _fieldBatchGrid.DisplayLayout.Bands[0].Columns[1].Header.Caption = _edgeFormat.Config.GetColumnCaption("FieldBatchPartner", COLUMN_SYS_SAMPLE_CODE);

                Infragistics.Win.UltraWinGrid.UltraGridColumn col = _fieldBatchGrid.DisplayLayout.Bands[0].Columns[COLUMN_SYS_SAMPLE_CODE];
                // Cell and hot-track text is forced to black so it stays readable while the sample
                // code column is read-only.
                _fieldBatchGrid.DisplayLayout.Bands[0].Columns[0].CellAppearance.ForeColorDisabled = Color.Black;
                _fieldBatchGrid.DisplayLayout.Override.HotTrackRowAppearance.ForeColor = Color.Black;
                _fieldBatchGrid.DisplayLayout.Override.CellAppearance.ForeColor = Color.Black;

                // The dropdown for the sys sample code column comes from the EDD column
                // definition: a lookup narrowed by the configured foreign and related filters, and
                // an enumeration if one is defined.
                SyreRa.EDP.EddColumn eddCol = _edgeFormat.Edd.Tables["FieldBatchPartner"].Columns[COLUMN_SYS_SAMPLE_CODE] as SyreRa.EDP.EddColumn;
                if (eddCol != null)
                {
                    if (eddCol.Lookup != null)
                    {
                        var foreignFilterString = GetForeignFilters(eddCol);
                        var relatedFilterString = GetRelatedFilters(eddCol);

                        DataTableProxyMulti.UpdateEddColumnFromConfigurationLookup(eddCol, col, this, null, foreignFilterString, relatedFilterString);
                    }
                    if (eddCol.Enumeration != null)
                        DataTableProxyMulti.UpdateEddColumnFromConfigurationEnumeration(eddCol, col);
                }
            }
            // The grid takes input only while a sample row is selected.
            _fieldBatchGrid.Enabled = _sampleRow != null;
            // The table holds partner rows for all samples. Only rows whose parent id matches the
            // current sample's id stay visible, compared as text; for example, with sample id 7, a
            // row with parent id 12 is hidden.
            foreach (Infragistics.Win.UltraWinGrid.UltraGridRow row in _fieldBatchGrid.Rows)
            {
                if (!row.Cells[COLUMN_EDGE_PARENT_ID].Value.ToString().Equals(_sampleRow.Row[COLUMN_EDGE_ID].ToString()))
                {
                    row.Hidden = true;
                }
            }
        }

        /// <summary>
        /// Each Enter sets the other results control to ignore external detail events, and the
        /// matching Leave clears the flag, so the two controls do not echo each other's changes
        /// while one is being edited.
        /// </summary>
        private void _fieldResultsControl1_Enter(object sender, EventArgs e)
        {
            _fieldResultsControl2.Proxy.IgnoreEddTableEventsDetail_External = true;
        }

        private void _fieldResultsControl1_Leave(object sender, EventArgs e)
        {
            _fieldResultsControl2.Proxy.IgnoreEddTableEventsDetail_External = false;
        }

        private void _fieldResultsControl2_Enter(object sender, EventArgs e)
        {
            _fieldResultsControl1.Proxy.IgnoreEddTableEventsDetail_External = true;
        }

        private void _fieldResultsControl2_Leave(object sender, EventArgs e)
        {
            _fieldResultsControl1.Proxy.IgnoreEddTableEventsDetail_External = false;
        }

        private void _fieldBatchGrid_BeforeRowInsert(object sender, Infragistics.Win.UltraWinGrid.BeforeRowInsertEventArgs e)
        {
        }

        private void _fieldBatchGrid_AfterRowInsert(object sender, Infragistics.Win.UltraWinGrid.RowEventArgs e)
        {
            if (_sampleRow != null)
            {
                // The new row is linked to the current sample by code and by parent id, which is
                // the key the row filter in UpdatePartner checks.
                e.Row.Cells["qc_sys_sample_code"].Value = _sampleRow.Row[COLUMN_SYS_SAMPLE_CODE];
                e.Row.Cells[COLUMN_EDGE_PARENT_ID].Value = _sampleRow.Row[COLUMN_EDGE_ID];
            }
        }

        private void _fieldBatchGrid_BeforeRowsDeleted(object sender, Infragistics.Win.UltraWinGrid.BeforeRowsDeletedEventArgs e)
        {
            //Would get prompted twice
            e.DisplayPromptMsg = false;
        }

        /// <summary>
        /// Gets the foreign filters.
        /// </summary>
        /// <param name="eddCol">The edd col.</param>
        /// <returns>System.String.</returns>
        public string GetForeignFilters( SyreRa.EDP.EddColumn eddCol )
        {
            // Gives the configured foreign filter for this column's table and name as text, or
            // null when none is set, so it can be passed straight into the lookup setup in
            // UpdatePartner.
            object value = _edgeFormat.Config.GetForeignFilter(eddCol.Table.TableName, eddCol.ColumnName);

            if (value != null && value != String.Empty)
                return value.ToString();
            
            return null;
        }

        /// <summary>
        /// Gets the related filters.
        /// </summary>
        /// <param name="eddCol">The edd col.</param>
        /// <returns>System.String.</returns>
        public string GetRelatedFilters( SyreRa.EDP.EddColumn eddCol )
        {
            // Same pattern as GetForeignFilters, but for the configured related filter.
            object value = _edgeFormat.Config.GetRelatedFilter(eddCol.Table.TableName, eddCol.ColumnName);

            if (value != null && value != String.Empty)
                return value.ToString();

            return null;
        }

        private void _fieldBatchGrid_BeforeCellListDropDown(object sender, Infragistics.Win.UltraWinGrid.CancelableCellEventArgs e)
        {
            // Only dropdown-grid value lists are resized; they are made as wide as the sys sample
            // code column, and their last column stretches to fill that width.
            Infragistics.Win.UltraWinGrid.UltraDropDown ls = e.Cell.Column.ValueList as Infragistics.Win.UltraWinGrid.UltraDropDown;
            if (ls != null)
            {
                ls.DisplayLayout.AutoFitStyle = AutoFitStyle.ExtendLastColumn;
                ls.Width = _fieldBatchGrid.DisplayLayout.Bands[0].Columns[COLUMN_SYS_SAMPLE_CODE].Width;
            }
        }

        /// <summary>
        /// Handles the DoubleClick event of the ultraExpandableGroupBox5 control.
        /// </summary>
        /// <param name="sender">The source of the event.</param>
        /// <param name="e">The <see cref="System.EventArgs"/> instance containing the event data.</param>
        private void ultraExpandableGroupBox5_DoubleClick(object sender, EventArgs e)
        {
            string message = "Please enter caption.";
            string title = "Field Batch Partner";
            string caption = ultraExpandableGroupBox5.Text;

            // The dialog opens with the current caption in caption and returns the edited text
            // through the same ref argument.
            System.Windows.Forms.DialogResult questionResult = General.ShowQuestionDialog(title, message, ref caption);

            if (questionResult.Equals(System.Windows.Forms.DialogResult.Cancel))
            {
                //No change
                return;
            }

            //will reset to the default caption 
            if (string.IsNullOrEmpty(caption))
            {
                // An empty entry shows the caption read back from the stored user option.
                ultraExpandableGroupBox5.Text = SampleFormOptions.GetUserOption(BATCH_TITLE);
            }
            else
            {
                ultraExpandableGroupBox5.Text = caption;
            }

            // The entered text is saved even when it is empty, after the empty case above has
            // already read the old stored value.
            SampleFormOptions.SetUserOption(BATCH_TITLE, caption);
        }

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        /// <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
        protected override void Dispose(bool disposing)
        {
            // Form components are disposed only on an explicit dispose, not from the finalizer
            // path.
            if (disposing && components != null)
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }
    }
}
