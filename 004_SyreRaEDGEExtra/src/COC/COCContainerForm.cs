/*
 * Lets the user review and edit the containers recorded for each sample, then writes the edits
 * back into the caller's bottles table when the form closes. InitialiseData flattens the COC
 * sample rows and their matching bottle rows into one grid table. That table holds a bold sample
 * row, one row per existing container with a reference to its bottle row, and a trailing
 * placeholder row for adding a container. The constructor binds and styles this table, and
 * ultraGrid1_CellChange fills the description and count from the reference table as codes are
 * chosen, turning a filled placeholder into a container row with a fresh placeholder.
 * button1_Click then inserts, updates or removes bottle rows according to the grid table's row
 * states.
 */
using Infragistics.Win.UltraWinGrid;
using ColumnStyle = Infragistics.Win.UltraWinGrid.ColumnStyle;
using System;
using System.Collections.Generic;
using System.Data;
using System.Drawing;
using System.Windows.Forms;

namespace SyreRa.EDGE.Extra.COC
{
    public class COCContainerForm : Form
    {
        /// <summary>
        /// Lookup of container codes; the code reads its remark column as the description and its
        /// number_of_containers column as the default count.
        /// </summary>
        private DataTable _containerReferenceTable;
        /// <summary>
        /// Flattened table bound to the grid; it is built by InitialiseData and accepted there, so
        /// later row states reflect only user edits.
        /// </summary>
        private DataTable _containerTable;
        /// <summary>
        /// The caller's ContractMagSPM_Bottles table, matched on sys_sample_code; it is edited in
        /// place and accepted when the form closes, so the caller sees the changes.
        /// </summary>
        private DataTable _sampleContainers;

        private System.ComponentModel.IContainer components;
        private UltraGrid ultraGrid1;
        private Button button1;

        /// <summary>
        /// Prefix that marks COC rows as headers or comments; such rows are skipped when the grid
        /// table is built.
        /// </summary>
        private string _commentIndicator = "#";

        /// <summary>
        /// Kind of each grid row, kept in the hidden row_type column: Sample rows are read-only
        /// headers, Container rows are written back on close, and NewContainer is the placeholder
        /// that becomes a Container once a valid code is chosen.
        /// </summary>
        private enum RowType
        {
            Sample,
            Container,
            NewContainer
        }

        public COCContainerForm(DataSet edpData, DataTable containerReferenceTable, UltraDropDown containerCodeDropDown, string commentIndicator = "#")
        {
            this.InitializeComponent();
            _commentIndicator = commentIndicator;

            _containerReferenceTable = containerReferenceTable;

            // Must be assigned before InitialiseData, which selects container rows from it.
            _sampleContainers = edpData.Tables["ContractMagSPM_Bottles"];
            InitialiseData(edpData);
            ultraGrid1.DataSource = _containerTable;

            // Styling runs after binding, because grid rows exist only once DataSource is set;
            // every non-sample row, placeholder or not, gets the container styling.
            foreach (UltraGridRow currentContainerRow in ultraGrid1.Rows)
            {
                if ((RowType)currentContainerRow.Cells["row_type"].Value == RowType.Sample)
                {
                    currentContainerRow.Appearance.BackColor = Color.LightBlue;
                    currentContainerRow.Appearance.FontData.Bold = Infragistics.Win.DefaultableBoolean.True;
                    currentContainerRow.Appearance.FontData.Italic = Infragistics.Win.DefaultableBoolean.True;
                    currentContainerRow.Activation = Activation.NoEdit;
                }
                else
                {
                    StyleNewContinerRow(currentContainerRow);
                }
            }
            // Only container_code and, once unlocked, container_total stay editable; the
            // bookkeeping columns are hidden.
            ultraGrid1.DisplayLayout.Bands[0].Columns["sample_id"].CellActivation = Activation.NoEdit;
            ultraGrid1.DisplayLayout.Bands[0].Columns["sample_container_total"].CellActivation = Activation.NoEdit;
            ultraGrid1.DisplayLayout.Bands[0].Columns["container_description"].CellActivation = Activation.NoEdit;
            ultraGrid1.DisplayLayout.Bands[0].Columns["row_type"].Hidden = true;
            ultraGrid1.DisplayLayout.Bands[0].Columns["sample_container_row"].Hidden = true;
            ultraGrid1.DisplayLayout.Bands[0].Columns["spm_contract_mag_id"].Hidden = true;
            // DropDownValidate with the supplied drop-down restricts container_code to its list;
            // the resize calls that follow size the drop-down's first two columns to their
            // content.
            ultraGrid1.DisplayLayout.Bands[0].Columns["container_code"].Style = ColumnStyle.DropDownValidate;
            ultraGrid1.DisplayLayout.Bands[0].Columns["container_code"].ValueList = containerCodeDropDown;
            containerCodeDropDown.DisplayLayout.Bands[0].Columns[0].AutoSizeMode = ColumnAutoSizeMode.AllRowsInBand;
            containerCodeDropDown.DisplayLayout.Bands[0].Columns[1].AutoSizeMode = ColumnAutoSizeMode.AllRowsInBand;
            containerCodeDropDown.DisplayLayout.Bands[0].Columns[0].PerformAutoResize();
            containerCodeDropDown.DisplayLayout.Bands[0].Columns[1].PerformAutoResize();
            containerCodeDropDown.DisplayLayout.PerformAutoResizeColumns(false, PerformAutoSizeType.VisibleRows);

            // The ascending sort indicator on the first column, sample_id, orders rows by sample;
            // CellChange sets it again after appending a placeholder.
            ultraGrid1.DisplayLayout.Bands[0].Columns[0].SortIndicator = SortIndicator.Ascending;

            ultraGrid1.DisplayLayout.AutoFitStyle = AutoFitStyle.ExtendLastColumn;
            foreach (UltraGridColumn col in ultraGrid1.DisplayLayout.Bands[0].Columns)
            {
                col.PerformAutoResize();
            }
        }

        /// <summary>
        /// Create the container data table to be bound to the ultra grid
        /// </summary>
        private void InitialiseData(DataSet edpData)
        {
            // Each call starts from a new empty table, so nothing remains from an earlier build.
            _containerTable = CreateContainerTable();

            // Without a SampleCOCSPM_v1 table the grid stays empty.
            if (edpData.Tables.Contains("SampleCOCSPM_v1"))
            {
                DataTable copiedTable = edpData.Tables["SampleCOCSPM_v1"];
                // Holds the sample row of the last group, so that consecutive COC rows for the
                // same sample can be merged into it.
                DataRow currentSampleRow = null;
                foreach (DataRow r in copiedTable.Rows)
                {
                    if (!r.IsNull("sys_sample_code"))
                    {
                        //do not continue if COC row is a header or comments
                        if (r["sys_sample_code"].ToString().StartsWith(_commentIndicator)) { continue; }

                        int noOfContainers = 0;
                        // Merges only when the previous group belongs to the same sample and this
                        // row's count parses as an integer; e.g. consecutive rows S1 with 2 and S1
                        // with 3 give one S1 row with total 5. A repeat that is not adjacent, or
                        // whose count is missing or unparsable, starts a new group with its own
                        // container and placeholder rows.
                        if (currentSampleRow != null && object.Equals(currentSampleRow["sample_id"], r["sys_sample_code"]) && !r.IsNull("number_of_containers") && int.TryParse(r["number_of_containers"].ToString(), out noOfContainers))
                        {
                            //increment total
                            if (!currentSampleRow.IsNull("sample_container_total"))
                            {
                                currentSampleRow["sample_container_total"] = (int)currentSampleRow["sample_container_total"] + noOfContainers;
                            }
                            else
                            {
                                currentSampleRow["sample_container_total"] = noOfContainers;
                            }
                        }
                        else
                        {
                            // The first row of a sample stores its count as given and lets the int
                            // column convert it; a null count leaves the total empty until the
                            // merge branch sets it.
                            currentSampleRow = _containerTable.NewRow();
                            currentSampleRow["sample_id"] = r["sys_sample_code"];
                            currentSampleRow["sample_container_total"] = r["number_of_containers"];
                            currentSampleRow["row_type"] = RowType.Sample;

                            _containerTable.Rows.Add(currentSampleRow);

                            //add sample container rows
                            foreach (DataRow currentContainer in _sampleContainers.Select("sys_sample_code = '" + r["sys_sample_code"].ToString().Replace("'", "''") + "'"))
                            {
                                DataRow nextContainerRow = _containerTable.NewRow();
                                nextContainerRow["sample_id"] = r["sys_sample_code"];

                                nextContainerRow["container_code"] = currentContainer["container_code"];
                                nextContainerRow["container_total"] = currentContainer["nbofCont"];

                                // Only bottle rows with a code get a description; a code missing
                                // from the reference table leaves the description empty.
                                if (!currentContainer.IsNull("container_code"))
                                {
                                    var containerFound = _containerReferenceTable.Select("container_code = '" + currentContainer["container_code"].ToString().Replace("'", "''") + "'");
                                    if (containerFound.Length > 0)
                                    {
                                        nextContainerRow["container_description"] = containerFound[0]["remark"];
                                    }
                                }

                                nextContainerRow["row_type"] = RowType.Container;
                                // Keeps a reference to the source bottle row so that button1_Click
                                // can update or remove it instead of adding a duplicate.
                                nextContainerRow["sample_container_row"] = currentContainer;

                                _containerTable.Rows.Add(nextContainerRow);
                            }

                            //add new container row
                            CreateNewContinerRow(_containerTable, r["sys_sample_code"].ToString(), r["spm_contract_mag_id"].ToString());
                        }
                    }
                }
            }

            // Marks every built row Unchanged, so at save time only rows the user edited, added or
            // deleted have another state.
            _containerTable.AcceptChanges();
        }

        private void InitialiseGrid()
        {
        }

        /// <summary>
        /// Creates a container table to hold a copy of the SPM_SAMPLES_BOTTLES table and additional meta data
        /// </summary>
        /// <returns></returns>
        private DataTable CreateContainerTable()
        {
            DataTable containerTable = new DataTable("ContainerTable");
            DataColumn containerTableColumn = new DataColumn("sample_id", typeof(string));
            containerTableColumn.Caption = "Sample ID";
            containerTable.Columns.Add(containerTableColumn);

            containerTableColumn = new DataColumn("spm_contract_mag_id", typeof(string));
            containerTableColumn.Caption = "SPM Contract Mag Id";
            containerTable.Columns.Add(containerTableColumn);

            containerTableColumn = new DataColumn("sample_container_total", typeof(int));
            containerTableColumn.Caption = "Total Containers";
            containerTable.Columns.Add(containerTableColumn);

            containerTableColumn = new DataColumn("container_code", typeof(string));
            containerTableColumn.Caption = "Container Code";
            containerTable.Columns.Add(containerTableColumn);

            containerTableColumn = new DataColumn("container_total", typeof(int));
            containerTableColumn.Caption = "Number of containers";
            containerTable.Columns.Add(containerTableColumn);

            containerTableColumn = new DataColumn("container_description", typeof(string));
            containerTableColumn.Caption = "Container Description";
            containerTable.Columns.Add(containerTableColumn);

            containerTableColumn = new DataColumn("row_type", typeof(RowType));
            containerTableColumn.Caption = "Row Type";
            containerTable.Columns.Add(containerTableColumn);

            // Holds the linked bottle DataRow as an object value; this column and row_type are
            // hidden in the grid.
            containerTableColumn = new DataColumn("sample_container_row", typeof(DataRow));
            containerTableColumn.Caption = "Sample Container Row";
            containerTable.Columns.Add(containerTableColumn);

            return containerTable;
        }

        /// <summary>
        /// For edits to container_code, looks up the typed text in the reference table and takes
        /// the description and default count from the first match.
        /// </summary>
        private void ultraGrid1_CellChange(object sender, CellEventArgs e)
        {
            if (e.Cell.Column.Key.Equals("container_code"))
            {
                string code = e.Cell.Text;
                DataRow[] containerCodes = _containerReferenceTable.Select("container_code = '" + (code ?? string.Empty).Replace("'", "''") + "'");
                // On a placeholder, a valid code promotes it to a Container row, unlocks its count
                // and appends a new placeholder for the same sample, so each sample keeps one
                // empty slot.
                if ((RowType)e.Cell.Row.Cells["row_type"].Value == RowType.NewContainer)
                {
                    //if text was valid then create new row
                    if (containerCodes.Length > 0)
                    {
                        //set container description
                        e.Cell.Row.Cells["container_total"].SetValue(containerCodes[0]["number_of_containers"], false);
                        e.Cell.Row.Cells["container_total"].Activation = Activation.AllowEdit;
                        e.Cell.Row.Cells["container_description"].SetValue(containerCodes[0]["remark"], false);
                        e.Cell.Row.Cells["row_type"].SetValue(RowType.Container, false);

                        CreateNewContinerRow(_containerTable, e.Cell.Row.Cells["sample_id"].Value.ToString(), e.Cell.Row.Cells["spm_contract_mag_id"].Value.ToString());
                        // Relies on the just-added placeholder being the last row in the grid's
                        // collection; the sort indicator is then set again to place it among its
                        // sample's rows.
                        StyleNewContinerRow(ultraGrid1.Rows[ultraGrid1.Rows.Count - 1]);
                        ultraGrid1.DisplayLayout.Bands[0].Columns[0].SortIndicator = SortIndicator.Ascending;
                    }
                    else
                    {
                        //clear text if it is incorrect
                        if (e.Cell.Row.Cells["container_total"].Activation != Activation.NoEdit)
                        {
                            e.Cell.Row.Cells["container_total"].SetValue(null, false);
                            e.Cell.Row.Cells["container_total"].Activation = Activation.NoEdit;
                            e.Cell.Row.Cells["container_description"].SetValue(null, false);
                        }
                    }
                }
                else
                {
                    // For an existing container row a valid code replaces description and count;
                    // an invalid one leaves them as they were.
                    if (containerCodes.Length > 0)
                    {
                        //set container description
                        e.Cell.Row.Cells["container_description"].SetValue(containerCodes[0]["remark"], false);
                        e.Cell.Row.Cells["container_total"].SetValue(containerCodes[0]["number_of_containers"], false);
                        e.Cell.Row.Cells["container_total"].Activation = Activation.AllowEdit;
                    }
                }
            }
        }

        /// <summary>
        /// Applied to every non-sample row: the sample columns show only on the sample row, and the
        /// count stays locked until a valid code is chosen in CellChange.
        /// </summary>
        private void StyleNewContinerRow(UltraGridRow newContainerRow)
        {
            newContainerRow.Cells["sample_id"].Hidden = true;
            newContainerRow.Cells["sample_container_total"].Hidden = true;
            newContainerRow.Cells["container_total"].Activation = Activation.NoEdit;
        }

        /// <summary>
        /// Create a new container row to be the last visible row on the grid, allows user to select a new container
        /// </summary>
        private void CreateNewContinerRow(DataTable containerTable, string sysSampleCode, string contractMagId)
        {
            // The row is not accepted, so it is in Added state, but button1_Click ignores it while
            // its row_type is NewContainer; it stays a placeholder until the user picks a code
            // that the reference table contains.
            DataRow newRow = containerTable.NewRow();

            newRow["sample_id"] = sysSampleCode;
            newRow["spm_contract_mag_id"] = contractMagId;
            newRow["container_code"] = "Please select";
            newRow["row_type"] = RowType.NewContainer;

            containerTable.Rows.Add(newRow);
        }

        /// <summary>
        /// Writes grid edits back to _sampleContainers before closing: Container rows without a
        /// linked bottle row are inserted, linked ones are updated, and the linked rows of deleted
        /// grid rows are removed. Sample rows and unused placeholders are skipped by the row_type
        /// check.
        /// </summary>
        private void button1_Click(object sender, EventArgs e)
        {
            foreach (DataRow r in _containerTable.Rows)
            {
                if (r.RowState == DataRowState.Modified || r.RowState == DataRowState.Added)
                {
                    if ((RowType)r["row_type"] == RowType.Container)
                    {
                        if (r.IsNull("sample_container_row"))
                        {
                            DataRow newRow = _sampleContainers.NewRow();

                            newRow["sys_sample_code"] = r["sample_id"];
                            newRow["spm_contract_mag_id"] = r["spm_contract_mag_id"];
                            newRow["container_code"] = r["container_code"];
                            newRow["nbofCont"] = r["container_total"];

                            _sampleContainers.Rows.Add(newRow);
                        }
                        else
                        {
                            DataRow linkedRow = r["sample_container_row"] as DataRow;
                            linkedRow["container_code"] = r["container_code"];
                            linkedRow["nbofCont"] = r["container_total"];
                        }
                    }
                }
            }

            // A view filtered on the Deleted state copies the original values of deleted rows,
            // including the linked bottle row reference, into a separate table that can be read.
            DataTable removedRows = new DataView(_containerTable, null, null, DataViewRowState.Deleted).ToTable();
            if (removedRows != null)
            {
                foreach (DataRow r in removedRows.Rows)
                {
                    if (!r.IsNull("sample_container_row"))
                    {
                        _sampleContainers.Rows.Remove(r["sample_container_row"] as DataRow);
                    }
                }
            }

            // Accepting leaves the inserts, updates and removals in the caller's table as
            // unchanged rows.
            _sampleContainers.AcceptChanges();
            this.Close();
        }

        private void button2_Click(object sender, EventArgs e)
        {
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing)
            {
                if (components != null)
                {
                    components.Dispose();
                }
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// Designer layout; it wires CellChange to ultraGrid1_CellChange and the Close button's
        /// Click to button1_Click.
        /// </summary>
        private void InitializeComponent()
        {
            Infragistics.Win.Appearance appearance1 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance2 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance3 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance4 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance5 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance6 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance7 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance8 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance9 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance10 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance11 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance12 = new Infragistics.Win.Appearance();
            this.ultraGrid1 = new Infragistics.Win.UltraWinGrid.UltraGrid();
            this.button1 = new System.Windows.Forms.Button();
            ((System.ComponentModel.ISupportInitialize)(this.ultraGrid1)).BeginInit();
            this.SuspendLayout();
            // 
            // ultraGrid1
            // 
            this.ultraGrid1.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom)
            | System.Windows.Forms.AnchorStyles.Left)
            | System.Windows.Forms.AnchorStyles.Right));
            appearance1.BackColor = System.Drawing.SystemColors.Window;
            appearance1.BorderColor = System.Drawing.SystemColors.InactiveCaption;
            this.ultraGrid1.DisplayLayout.Appearance = appearance1;
            this.ultraGrid1.DisplayLayout.BorderStyle = Infragistics.Win.UIElementBorderStyle.Solid;
            this.ultraGrid1.DisplayLayout.CaptionVisible = Infragistics.Win.DefaultableBoolean.False;
            appearance2.BackColor = System.Drawing.SystemColors.ActiveBorder;
            appearance2.BackColor2 = System.Drawing.SystemColors.ControlDark;
            appearance2.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical;
            appearance2.BorderColor = System.Drawing.SystemColors.Window;
            this.ultraGrid1.DisplayLayout.GroupByBox.Appearance = appearance2;
            appearance3.ForeColor = System.Drawing.SystemColors.GrayText;
            this.ultraGrid1.DisplayLayout.GroupByBox.BandLabelAppearance = appearance3;
            this.ultraGrid1.DisplayLayout.GroupByBox.BorderStyle = Infragistics.Win.UIElementBorderStyle.Solid;
            this.ultraGrid1.DisplayLayout.GroupByBox.Hidden = true;
            appearance4.BackColor = System.Drawing.SystemColors.ControlLightLight;
            appearance4.BackColor2 = System.Drawing.SystemColors.Control;
            appearance4.BackGradientStyle = Infragistics.Win.GradientStyle.ForwardDiagonal;
            appearance4.ForeColor = System.Drawing.SystemColors.GrayText;
            this.ultraGrid1.DisplayLayout.GroupByBox.PromptAppearance = appearance4;
            this.ultraGrid1.DisplayLayout.MaxColScrollRegions = 1;
            this.ultraGrid1.DisplayLayout.MaxRowScrollRegions = 1;
            appearance5.BackColor = System.Drawing.SystemColors.Window;
            appearance5.ForeColor = System.Drawing.SystemColors.ControlText;
            this.ultraGrid1.DisplayLayout.Override.ActiveCellAppearance = appearance5;
            appearance6.BackColor = System.Drawing.SystemColors.Highlight;
            appearance6.ForeColor = System.Drawing.SystemColors.HighlightText;
            this.ultraGrid1.DisplayLayout.Override.ActiveRowAppearance = appearance6;
            this.ultraGrid1.DisplayLayout.Override.BorderStyleCell = Infragistics.Win.UIElementBorderStyle.Dotted;
            this.ultraGrid1.DisplayLayout.Override.BorderStyleRow = Infragistics.Win.UIElementBorderStyle.Dotted;
            appearance7.BackColor = System.Drawing.SystemColors.Window;
            this.ultraGrid1.DisplayLayout.Override.CardAreaAppearance = appearance7;
            appearance8.BorderColor = System.Drawing.Color.Silver;
            appearance8.TextTrimming = Infragistics.Win.TextTrimming.EllipsisCharacter;
            this.ultraGrid1.DisplayLayout.Override.CellAppearance = appearance8;
            this.ultraGrid1.DisplayLayout.Override.CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.EditAndSelectText;
            this.ultraGrid1.DisplayLayout.Override.CellPadding = 0;
            appearance9.BackColor = System.Drawing.SystemColors.Control;
            appearance9.BackColor2 = System.Drawing.SystemColors.ControlDark;
            appearance9.BackGradientAlignment = Infragistics.Win.GradientAlignment.Element;
            appearance9.BackGradientStyle = Infragistics.Win.GradientStyle.ForwardDiagonal;
            appearance9.BorderColor = System.Drawing.SystemColors.Window;
            this.ultraGrid1.DisplayLayout.Override.GroupByRowAppearance = appearance9;
            appearance10.TextHAlignAsString = "Left";
            this.ultraGrid1.DisplayLayout.Override.HeaderAppearance = appearance10;
            this.ultraGrid1.DisplayLayout.Override.HeaderClickAction = Infragistics.Win.UltraWinGrid.HeaderClickAction.SortMulti;
            this.ultraGrid1.DisplayLayout.Override.HeaderStyle = Infragistics.Win.HeaderStyle.WindowsXPCommand;
            appearance11.BackColor = System.Drawing.SystemColors.Window;
            appearance11.BorderColor = System.Drawing.Color.Silver;
            this.ultraGrid1.DisplayLayout.Override.RowAppearance = appearance11;
            this.ultraGrid1.DisplayLayout.Override.RowSelectors = Infragistics.Win.DefaultableBoolean.False;
            appearance12.BackColor = System.Drawing.SystemColors.ControlLight;
            this.ultraGrid1.DisplayLayout.Override.TemplateAddRowAppearance = appearance12;
            this.ultraGrid1.DisplayLayout.ScrollBounds = Infragistics.Win.UltraWinGrid.ScrollBounds.ScrollToFill;
            this.ultraGrid1.DisplayLayout.ScrollStyle = Infragistics.Win.UltraWinGrid.ScrollStyle.Immediate;
            this.ultraGrid1.DisplayLayout.ViewStyleBand = Infragistics.Win.UltraWinGrid.ViewStyleBand.OutlookGroupBy;
            this.ultraGrid1.Location = new System.Drawing.Point(23, 21);
            this.ultraGrid1.Name = "ultraGrid1";
            this.ultraGrid1.Size = new System.Drawing.Size(876, 479);
            this.ultraGrid1.TabIndex = 0;
            this.ultraGrid1.Text = "ultraGrid1";
            this.ultraGrid1.CellChange += new Infragistics.Win.UltraWinGrid.CellEventHandler(this.ultraGrid1_CellChange);
            // 
            // button1
            // 
            this.button1.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.button1.Location = new System.Drawing.Point(824, 510);
            this.button1.Name = "button1";
            this.button1.Size = new System.Drawing.Size(75, 23);
            this.button1.TabIndex = 1;
            this.button1.Text = "Close";
            this.button1.UseVisualStyleBackColor = true;
            this.button1.Click += new System.EventHandler(this.button1_Click);
            // 
            // COCContainerForm
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(911, 545);
            this.Controls.Add(this.button1);
            this.Controls.Add(this.ultraGrid1);
            this.Name = "COCContainerForm";
            this.ShowIcon = false;
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
            this.Text = "Containers";
            ((System.ComponentModel.ISupportInitialize)(this.ultraGrid1)).EndInit();
            this.ResumeLayout(false);
        }
    }
}
