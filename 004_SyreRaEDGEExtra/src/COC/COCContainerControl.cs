using SyreRa.EDP;
using SyreRa.EDP.Helpers;
using SyreRa.EDGE.Extra.Extensions;
using SyreRa.EDGE.Extra.Helpers;
using Infragistics.Win;
using Infragistics.Win.UltraWinGrid;
using ColumnStyle = Infragistics.Win.UltraWinGrid.ColumnStyle;
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;
using SyreRa.EDGE.COC;
using static SyreRa.EDGE.Extra.Helpers.LabelPrintingProject;

namespace SyreRa.EDGE.Extra.COC
{
    public partial class COCContainerControl : UserControl
    {
        #region Enums

        /// <summary>
        /// Type of row in the container grid
        /// </summary>
        private enum RowType
        {
            /// <summary> Sample Row </summary>
            Sample,
            /// <summary> Container Row </summary>
            Container,
            /// <summary> New Continer Row </summary>
            NewContainer,
        }
        #endregion

        #region private Variables

        /// <summary> Reference Container Table </summary>
        private DataTable _containerReferenceTable;
        /// <summary> Constructed Container Data Table </summary>
        private DataTable _containerTable;
        /// <summary> Reference Sample Container Table </summary>
        private DataTable _sampleContainers;
        /// <summary> List of Rows to be Deleted </summary>
        private List<DataRow> _rowsToDelete = new List<DataRow>();
        /// <summary> Dictionary used to convert filtered value to string </summary>
        private Dictionary<string, string> filteredDictionary = new Dictionary<string, string>();
        /// <summary> EDD Data Set </summary>
        private DataSet _edpData;
        /// <summary> COC ID Backing Property </summary>
        private string _cocId = string.Empty;
        /// <summary>
        /// Set by AddFilter and cleared by RemoveFilter. RefreshData reads it.
        /// </summary>
        private bool filterBySample = false;
        /// <summary>
        /// Set by FilterSamples only when it is given a single sample code.
        /// </summary>
        private string _lastSampleID = string.Empty;
        /// <summary>
        /// Sample codes given to the last FilterSamples call. RefreshData reads it.
        /// </summary>
        private List<string> _filteredSampleCodes = null;
        private bool _AutoExpandControlHeightToGrid;
        private string _commentIndicator = "#";
        #endregion

        #region Public Properties

        /// <summary>
        /// Display Print Checkbox Column
        /// </summary>
        public bool DisplayPrintCheckbox
        {
            // The column exists only after Initialise has bound _containerTable to the grid.
            get
            {
                return !ultraGrid1.DisplayLayout.Bands[0].Columns["label_print"].Hidden;
            }
            set
            {
                ultraGrid1.DisplayLayout.Bands[0].Columns["label_print"].Hidden = !value;
            }
        }

        /// <summary>
        /// Display Sys Sample ID Column
        /// </summary>
        public bool DisplaySysSampleId
        {
            get
            {
                // The column exists only after Initialise has bound _containerTable to the grid.
                return !ultraGrid1.DisplayLayout.Bands[0].Columns["sample_id"].Hidden;
            }
            set
            {
                ultraGrid1.DisplayLayout.Bands[0].Columns["sample_id"].Hidden = !value;
            }
        }

        /// <summary>
        /// The ID of the current Chain of Custody we are editing...
        /// </summary>
        public string COC_Id
        {
            set
            {
                // Save runs before the id changes so that pending grid edits are written against
                // the rows of the old COC. RefreshData then rebuilds the grid for the new id.
                Save();
                _cocId = value;
                RefreshData();
            }
            get
            {
                return _cocId;
            }
        }


        /// <summary>
        /// Set this true to control the height of the control such that no scroll bars are needed for the grid it hold
        /// The height of the control is set to the size of the grid
        /// </summary>
        public bool AutoExpandControlHeightToGrid
        {
            // The value is read only by UpdateGridSize, so setting it does not resize the control
            // until the next grid change.
            get { return _AutoExpandControlHeightToGrid; }
            set { _AutoExpandControlHeightToGrid = value; }
        }


        #endregion

        #region Constructor

        /// <summary>
        /// Constructor for Container Control
        /// </summary>
        public COCContainerControl()
        {
            InitializeComponent();
        }

        #endregion

        #region Public Methods

        /// <summary>
        /// Intialises the data that will drive the control
        /// </summary>
        /// <param name="edpData">The edd data.</param>
        /// <param name="rvfData">The rvf data.</param>
        /// <param name="commentIndicator">Prefix that marks comment rows.</param>
        public void Initialise(DataSet edpData, DataSet rvfData, string commentIndicator = "#")
        {
            _commentIndicator = commentIndicator;
            //Store the edpData
            _edpData = edpData;
            //Update Sample Containers
            _sampleContainers = edpData.Tables["ContractMagSPM_Bottles"];
            _sampleContainers.ColumnChanged += _sampleContainers_ColumnChanged;
            //Update Reference Container Table
            if (rvfData != null && rvfData.Tables.Contains("rt_spm_container"))
            {
                _containerReferenceTable = rvfData.Tables["rt_spm_container"];
            }
            else
            {
                _containerReferenceTable = null;
            }
            //Update Working Container Table
            InitialiseData(edpData);

            //Set Preservative Column
            ultraGrid1.DisplayLayout.Bands[0].Columns["preservative"].Style = ColumnStyle.DropDownList;
            if (rvfData != null && rvfData.Tables.Contains("rt_preservative"))
            {
                UltraDropDown preservativeDataDropDown = new UltraDropDown();
                preservativeDataDropDown.SetDataBinding(new DataView(rvfData.Tables["rt_preservative"]).ToTable(false, new string[] { "preservative", "preservative_desc" }), null);
                preservativeDataDropDown.ValueMember = preservativeDataDropDown.DisplayMember = "preservative";
                ultraGrid1.DisplayLayout.Bands[0].Columns["preservative"].ValueList = preservativeDataDropDown;
                preservativeDataDropDown.DisplayLayout.PerformAutoResizeColumns(false,PerformAutoSizeType.VisibleRows);
            }

            //Set Container Code Column           
            ultraGrid1.DisplayLayout.Bands[0].Columns["container_code"].Style = ColumnStyle.DropDownList;
           
            if (_containerReferenceTable != null)
            {
                var dv = new DataView(_containerReferenceTable);
                // Sorted by code so that the drop-down lists the codes in order.
                dv.Sort = "container_code";
                DataTable containerDataTable = dv.ToTable(false, new string[] { "container_code", "remark" });
                // "other" is inserted after sorting, at index 0, so it always heads the list. Its
                // two values fill the container_code and remark columns.
                DataRow blankContainerType = containerDataTable.NewRow();
                blankContainerType.ItemArray = new object[] { "other", "other" };
                containerDataTable.Rows.InsertAt(blankContainerType, 0);
                UltraDropDown containerCodeDropDown = new UltraDropDown();
                containerCodeDropDown.SetDataBinding(containerDataTable, null);
                containerCodeDropDown.ValueMember = containerCodeDropDown.DisplayMember = "container_code";
                ultraGrid1.DisplayLayout.Bands[0].Columns["container_code"].ValueList = containerCodeDropDown;
                containerCodeDropDown.DisplayLayout.PerformAutoResizeColumns(false,PerformAutoSizeType.VisibleRows);
            }
            else
            {
                UltraDropDown containerCodeDropDown = new UltraDropDown();
                // Without a reference table, "other" is the only container code offered.
                containerCodeDropDown.SetDataBinding(new List<string>() { "other" }, null);
                ultraGrid1.DisplayLayout.Bands[0].Columns["container_code"].ValueList = containerCodeDropDown;
                containerCodeDropDown.DisplayLayout.PerformAutoResizeColumns(false,PerformAutoSizeType.VisibleRows);
            }

            //Set Filtered Column            
            ultraGrid1.DisplayLayout.Bands[0].Columns["filtered"].Style = ColumnStyle.DropDownList;
            ValueList filteredList = new ValueList();
            // The DBNull entry lets an empty filtered value show as blank.
            filteredList.ValueListItems.Add(DBNull.Value, "");
            filteredList.ValueListItems.Add("F", "Field");
            filteredList.ValueListItems.Add("L", "Lab");
            filteredList.ValueListItems.Add("FL", "Field and Lab");
            filteredList.ValueListItems.Add("N", "None");
            ultraGrid1.DisplayLayout.Bands[0].Columns["filtered"].ValueList = filteredList;
            // Dictionary.Add throws on a duplicate key, so the map is filled only on the first
            // Initialise call and reused after that.
            if (!filteredDictionary.ContainsKey("Field"))
            {
                filteredDictionary.Add("", "");
                filteredDictionary.Add("Field", "F");
                filteredDictionary.Add("Lab", "L");
                filteredDictionary.Add("Field and Lab", "FL");
                filteredDictionary.Add("None", "N");
            }
        }
        /// <summary>
        /// Initialises the data.
        /// </summary>
        private void InitialiseData(DataSet edpData, List<string> filteredSysSampleCodes = null)
        {
            //Initialise Container Table
            if (_containerTable == null)
            {
                _containerTable = CreateContainerTable();
            }
            else
            {
                // Clear keeps the existing schema, so the columns are built only once.
                _containerTable.Clear();
            }

            //Find Samples that Match with the Selected COC
            if (edpData != null && edpData.Tables.Contains("SampleCOCSPM_v1") && !string.IsNullOrEmpty(_cocId))
            {
                DataTable sampleCocTable = edpData.Tables["SampleCOCSPM_v1"];
                DataRow newContainerRow = null;
                // Single quotes are doubled for the DataTable.Select literal, e.g. O'Brien becomes
                // 'O''Brien'.
                string escapedCocId = _cocId.Replace("'", "''");

                //For Each Sample within COC
                foreach (DataRow sampleCocRow in sampleCocTable.Select((string.Format("chain_of_custody = '{0}'", escapedCocId))))
                {
                    // Skip if this is a comment row
                    if (sampleCocRow.IsNull("sys_sample_code") || sampleCocRow["sys_sample_code"].ToString().StartsWith(_commentIndicator) || sampleCocRow.IsNull("method_analyte_group_code"))
                    {
                        continue;
                    }

                    // Skip samples that we do not want to display
                    string sampleSystemCode = sampleCocRow["sys_sample_code"].ToString();
                    // When a filter list is given, a sample must be in the list and must match
                    // exactly one FieldSample_v1 row. Zero matches or several matches both skip
                    // it.
                    if (filteredSysSampleCodes != null && (
                            !filteredSysSampleCodes.Contains(sampleSystemCode) ||
                            edpData.Tables["FieldSample_v1"].Select(String.Format("sys_sample_code = '{0}'", sampleSystemCode.Replace("'", "''"))).Length != 1 // sanity check
                        ))
                    {
                        continue;
                    }
                    #region Add Sample Row

                    //Then Add a Row that will be used as a Header Sample Row                    
                    newContainerRow = _containerTable.NewRow();
                    newContainerRow["label_print"] = false;
                    newContainerRow["sample_id"] = sampleSystemCode;
                    newContainerRow["method_analyte_group"] = sampleCocRow["method_analyte_group_code"];
                    newContainerRow["sample_container_total"] = sampleCocRow["number_of_containers"];
                    newContainerRow["row_type"] = RowType.Sample;
                    _containerTable.Rows.Add(newContainerRow);

                    #endregion

                    #region Add Container Rows

                    //Find Any Matching Containers for the current Sample and COC combination
                    string sampleSelectedFilter = string.Empty;
                    // When the parent FieldSample_v1 row has an spm_sample_id, the container
                    // lookup is narrowed to that sample id.
                    if (!sampleCocRow.IsNull("edge_parent_rowid"))
                    {
                        string parentID = sampleCocRow["edge_parent_rowid"].ToString();
                        DataRow[] sampleRow = edpData.Tables["FieldSample_v1"].Select((string.Format("edge_rowid = '{0}'", parentID)));
                        if (sampleRow.Length > 0 && !sampleRow[0].IsNull("spm_sample_id"))
                        {
                            sampleSelectedFilter = " and sample_id='" + sampleRow[0]["spm_sample_id"].ToString() + "'";
                        }
                    }
                    string filter = string.Format("sys_sample_code = '{0}' and method_analyte_group_code = '{1}' and chain_of_custody = '{2}' and spm_contract_mag_id = '{3}'{4}",
                            sampleCocRow["sys_sample_code"].ToString().Replace("'", "''"),
                            sampleCocRow["method_analyte_group_code"].ToString().Replace("'", "''"),
                            escapedCocId,
                            sampleCocRow["spm_contract_mag_id"].ToString(),
                            sampleSelectedFilter);
                    DataRow[] sampleContainerRows = _sampleContainers.Select(filter);

                    //If we don't have any valid containers then we need to search for containers for display without a magID this could occur if a sample has been assigned to a magID and then the magID has been removed.
                    if (string.IsNullOrEmpty(sampleCocRow["spm_contract_mag_id"].ToString()))
                    {
                        sampleContainerRows = _sampleContainers.Select((string.Format("sys_sample_code = '{0}' and method_analyte_group_code = '{1}' and chain_of_custody = '{2}'",
                            sampleCocRow["sys_sample_code"].ToString().Replace("'", "''"),
                            sampleCocRow["method_analyte_group_code"].ToString().Replace("'", "''"),
                            escapedCocId)));
                    }

                    //For each Matching Container
                    foreach (DataRow sampleContainerRow in sampleContainerRows)
                    {
                        //Add a Row and Populate it with the data from the Located Container
                        newContainerRow = _containerTable.NewRow();
                        newContainerRow["label_print"] = false;
                        newContainerRow["sample_id"] = sampleCocRow["sys_sample_code"];
                        newContainerRow["method_analyte_group"] = sampleCocRow["method_analyte_group_code"];
                        newContainerRow["container_code"] = sampleContainerRow["container_code"];
                        newContainerRow["container_total"] = sampleContainerRow["nbofCont"];
                        newContainerRow["container_description"] = sampleContainerRow["container_desc"];
                        newContainerRow["description"] = sampleContainerRow["MAG"];
                        newContainerRow["barcode"] = sampleContainerRow["barcode"];
                        // The reference description is used only when the container has none of
                        // its own. container_id is always taken from the reference when the code
                        // matches.
                        if (!sampleContainerRow.IsNull("container_code") && _containerReferenceTable != null)
                        {
                            DataRow[] referenceContainerTableRows = _containerReferenceTable.Select("container_code = '" + sampleContainerRow["container_code"].ToString().Replace("'", "''") + "'");
                            if (referenceContainerTableRows.Length > 0)
                            {
                                if (string.IsNullOrEmpty(newContainerRow["container_description"].ToString()))
                                {
                                    newContainerRow["container_description"] = referenceContainerTableRows[0]["remark"];
                                }
                                newContainerRow["container_id"] = referenceContainerTableRows[0]["rt_spm_container_id"];
                            }
                        }
                        newContainerRow["filtered"] = sampleContainerRow["filtered"];
                        newContainerRow["preservative"] = sampleContainerRow["preserv"];
                        newContainerRow["row_type"] = RowType.Container;
                        // This holds a reference to the source DataRow in _sampleContainers. Save,
                        // UpdateContainerCell, deletion and GetSelectedContainerRows all reach the
                        // EDD data through this link.
                        newContainerRow["sample_container_row"] = sampleContainerRow;
                        _containerTable.Rows.Add(newContainerRow);
                    }

                    //Add A Blank Container Row
                    string spmContractMagId = (sampleCocRow.IsNull("spm_contract_mag_id")) ? string.Empty : sampleCocRow["spm_contract_mag_id"].ToString();
                    // Choosing a container code on this placeholder turns it into a Container row,
                    // and another placeholder is added for the pair.
                    CreateNewContinerRow(_containerTable, sampleCocRow["sys_sample_code"].ToString(), spmContractMagId, sampleCocRow["method_analyte_group_code"].ToString());

                    #endregion
                }
            }

            //Accept changes to the Container Table
            _containerTable.AcceptChanges();

            //Set Grid's Data Source
            ultraGrid1.DataSource = _containerTable;
            
            //Initialise the Grid Display
            InitialiseGridDisplay();
        }

        /// <summary>
        /// Styles Rows that need to be Styled, Hides unwanted columns and finally sizes the columns to fit the current view.
        /// </summary>
        private void InitialiseGridDisplay()
        {
            using (RowEnumerator rowEnum = ultraGrid1.Rows.GetEnumerator())
            {
                while (rowEnum.MoveNext())
                {
                    UltraGridRow ultraGridRow = rowEnum.Current;

                    switch ((RowType)ultraGridRow.Cells["row_type"].Value)
                    {
                        case RowType.Sample:
                            ultraGridRow.Appearance.BackColor = Color.LightBlue;
                            ultraGridRow.Appearance.FontData.Bold = DefaultableBoolean.True;
                            ultraGridRow.Appearance.FontData.Italic = DefaultableBoolean.True;
                            var sampleIdCell = ultraGridRow.Cells["sample_id"];
                            var methodAnalyteGroupCell = ultraGridRow.Cells["method_analyte_group"];
                            var containerCodeCell = ultraGridRow.Cells["container_code"];
                            var containerTotalCell = ultraGridRow.Cells["container_total"];
                            var filteredCell = ultraGridRow.Cells["filtered"];
                            var preservativeCell = ultraGridRow.Cells["preservative"];
                            var containerDescCell = ultraGridRow.Cells["container_description"];
                            // label_print is left enabled on header rows so that ticking it can
                            // cascade to the pair's container rows.
                            preservativeCell.Activation = containerDescCell.Activation = filteredCell.Activation = containerTotalCell.Activation = containerCodeCell.Activation = methodAnalyteGroupCell.Activation = sampleIdCell.Activation = Activation.Disabled;
                            break;
                        case RowType.NewContainer:
                            StyleNewContinerRow(ultraGridRow);
                            break;
                        default:
                            StyleContinerRow(ultraGridRow);
                            break;
                    }
                }
            }

            ultraGrid1.DisplayLayout.Bands[0].Columns["label_print"].Style = ColumnStyle.CheckBox;
            ultraGrid1.DisplayLayout.Bands[0].Columns["sample_id"].CellActivation = Activation.ActivateOnly;
            ultraGrid1.DisplayLayout.Bands[0].Columns["method_analyte_group"].CellActivation = Activation.ActivateOnly;
            ultraGrid1.DisplayLayout.Bands[0].Columns["sample_container_total"].CellActivation = Activation.ActivateOnly;
            ultraGrid1.DisplayLayout.Bands[0].Columns["container_description"].CellActivation = Activation.AllowEdit;
            ultraGrid1.DisplayLayout.Bands[0].Columns["barcode"].CellActivation = Activation.AllowEdit;

            // Hide columns
            ultraGrid1.DisplayLayout.Bands[0].Columns["row_type"].Hidden = true;
            ultraGrid1.DisplayLayout.Bands[0].Columns["description"].Hidden = false;
            ultraGrid1.DisplayLayout.Bands[0].Columns["sample_container_row"].Hidden = true;
            ultraGrid1.DisplayLayout.Bands[0].Columns["spm_contract_mag_id"].Hidden = true;
            ultraGrid1.DisplayLayout.Bands[0].Columns["sample_container_total"].Hidden = true;
            ultraGrid1.DisplayLayout.Bands[0].Columns["container_id"].Hidden = true;

            // Set default sort for columns
            ultraGrid1.DisplayLayout.Bands[0].Columns["sample_id"].SortIndicator = Infragistics.Win.UltraWinGrid.SortIndicator.Ascending;
            ultraGrid1.DisplayLayout.Bands[0].Columns["method_analyte_group"].SortIndicator = Infragistics.Win.UltraWinGrid.SortIndicator.Ascending;

            ultraGrid1.DisplayLayout.AutoFitStyle = AutoFitStyle.ExtendLastColumn;
            foreach (var column in ultraGrid1.DisplayLayout.Bands[0].Columns)
            {
                column.PerformAutoResize();
            }
            
            UpdateGridSize();
        }

        /// <summary>
        /// Creates the container table.
        /// </summary>
        private DataTable CreateContainerTable()
        {
            //Create the Constructed Container Table
            DataTable constructedContainerTable = new DataTable("ContainerTable");

            //Setup Columns

            #region Setup Columns

            //Boolean column for Printing Labels
            DataColumn printCol = new DataColumn("label_print", typeof(bool));            
            printCol.Caption = "Label Print";
            constructedContainerTable.Columns.Add(printCol);
            //String column for Sample ID
            DataColumn sampleIdCol = new DataColumn("sample_id", typeof(string));
            sampleIdCol.Caption = "Sample ID";
            constructedContainerTable.Columns.Add(sampleIdCol);
            //String column for MAG ID
            DataColumn methodAnalyteGroupCol1 = new DataColumn("method_analyte_group", typeof(string));
            methodAnalyteGroupCol1.Caption = "MAG";
            constructedContainerTable.Columns.Add(methodAnalyteGroupCol1);
            //String column for MAG Description
            DataColumn descriptionCol = new DataColumn("description", typeof(string));
            descriptionCol.Caption = "Desc";
            constructedContainerTable.Columns.Add(descriptionCol);
            //String column for SPM Contract Mag ID
            DataColumn spmContractMagId = new DataColumn("spm_contract_mag_id", typeof(string));
            spmContractMagId.Caption = "SPM Contract Mag Id";
            constructedContainerTable.Columns.Add(spmContractMagId);
            //Int column for sample container totals
            DataColumn sampleContainerTotalCol = new DataColumn("sample_container_total", typeof(int));
            sampleContainerTotalCol.Caption = "Total Containers";
            constructedContainerTable.Columns.Add(sampleContainerTotalCol);
            //String column for Container Code
            DataColumn containerCodeCol = new DataColumn("container_code", typeof(string));
            containerCodeCol.Caption = "Container Code";
            constructedContainerTable.Columns.Add(containerCodeCol);
            //Int column for container totals
            DataColumn containerTotalCol = new DataColumn("container_total", typeof(int));
            containerTotalCol.Caption = "Number of containers";
            constructedContainerTable.Columns.Add(containerTotalCol);
            //String column for Filtered
            DataColumn filteredCol = new DataColumn("filtered", typeof(string));
            filteredCol.Caption = "Filtered";
            constructedContainerTable.Columns.Add(filteredCol);
            //String column for Preservative
            DataColumn preservativeCol = new DataColumn("preservative", typeof(string));
            preservativeCol.Caption = "Preservative";
            constructedContainerTable.Columns.Add(preservativeCol);
            //String column for Container Description
            DataColumn containerDesc = new DataColumn("container_description", typeof(string));
            containerDesc.Caption = "Container Description";
            constructedContainerTable.Columns.Add(containerDesc);
            //RowType column for Row Type (enum)
            DataColumn rowTypeCol = new DataColumn("row_type", typeof(RowType));
            rowTypeCol.Caption = "Row Type";
            constructedContainerTable.Columns.Add(rowTypeCol);
            //String column for Sample Container Row (DataRow)
            DataColumn sampleContainerRowCol = new DataColumn("sample_container_row", typeof(DataRow));
            sampleContainerRowCol.Caption = "Sample Container Row";
            constructedContainerTable.Columns.Add(sampleContainerRowCol);
            //String column for Container ID
            DataColumn containerIdCol = new DataColumn("container_id", typeof(string));
            containerIdCol.Caption = "Container ID";
            constructedContainerTable.Columns.Add(containerIdCol);
            //String column for barcode
            DataColumn barcodeCol = new DataColumn("barcode", typeof(String));
            barcodeCol.Caption = "Barcode";
            constructedContainerTable.Columns.Add(barcodeCol);

            #endregion

            //Return constructed Table
            return constructedContainerTable;
        }
        
        /// <summary>
        /// Handles CellChange Events for the Container Grid to Update Container Data
        /// </summary>
        void ultraGrid1_CellChange(object sender, CellEventArgs e)
        {
            // The grid will be refreshed that's why we need to get position of the horizontal 
            // sroll bar and the position of the active row, we'll need it to set after the refresh
            int horizontalPosition = 0;
            // The active row and the scroll position are captured before anything changes, because
            // CreateNewSampleContainerRow rebuilds and rebinds the whole grid.
            horizontalPosition = ultraGrid1.ActiveColScrollRegion.Position;
            int activeRowIndex = ultraGrid1.ActiveRow.Index;
            // The index after the edited row is kept so that the row below it is activated again
            // after the rebuild.
            activeRowIndex += 1;
            #region Update Container Type
            if (e.Cell.Column.Key.Equals("container_code"))
            {
                string cellValue = e.Cell.Text;
                DataRow[] referenceContainerTableRows = new DataRow[0];//Declared here so it's accessible in all cases
                if (_containerReferenceTable != null)
                {
                    referenceContainerTableRows = _containerReferenceTable.Select("container_code = '" + cellValue.Replace("'", "''") + "'");
                }
                if ((RowType)e.Cell.Row.Cells["row_type"].Value == RowType.NewContainer)//some grid operations were taking long so you want to make sure you're doing it only when needed...
                {
                    if (referenceContainerTableRows.Length > 0)
                    {
                        // TryParse overwrites i, so the starting 1 is never used. If
                        // number_of_containers is null or does not parse, the total falls back to
                        // 1, e.g. a reference value of "3" gives 3 and "" gives 1.
                        double i = 1;
                        if (!referenceContainerTableRows[0].IsNull("number_of_containers") && double.TryParse(referenceContainerTableRows[0]["number_of_containers"].ToString(), out i))
                        {
                            e.Cell.Row.Cells["container_total"].SetValue(i, false);
                        }
                        else
                        {
                            e.Cell.Row.Cells["container_total"].SetValue(1, false);
                        }
                        e.Cell.Row.Cells["container_total"].Activation = Activation.AllowEdit;
                        e.Cell.Row.Cells["container_description"].SetValue(referenceContainerTableRows[0]["remark"], false);
                        e.Cell.Row.Cells["container_id"].SetValue(referenceContainerTableRows[0]["rt_spm_container_id"], false);
                    }
                    else
                    {
                        e.Cell.Row.Cells["container_total"].SetValue(1, false);
                        e.Cell.Row.Cells["container_total"].Activation = Activation.AllowEdit;
                        e.Cell.Row.Cells["container_description"].SetValue(null, false);
                        e.Cell.Row.Cells["container_id"].SetValue(null, false);
                    }
                    e.Cell.Row.Cells["label_print"].SetValue(false, false);
                    // row_type must change before StyleContinerRow runs, because that method hides
                    // label_print only on NewContainer rows.
                    e.Cell.Row.Cells["row_type"].SetValue(RowType.Container, false);
                    StyleContinerRow(e.Cell.Row);

                    CreateNewContinerRow(_containerTable, e.Cell.Row.Cells["sample_id"].Value.ToString(), e.Cell.Row.Cells["spm_contract_mag_id"].Value.ToString(), e.Cell.Row.Cells["method_analyte_group"].Value.ToString());
                    StyleNewContinerRow(ultraGrid1.Rows[ultraGrid1.Rows.Count-1]);
                    
                    // This must run after the row has been turned into a Container row, because it
                    // reads that row's values. It ends in RefreshData, which clears
                    // _containerTable, so e.Cell.Row no longer belongs to the bound rows after
                    // this call. The new row takes chain_of_custody from _cocId and
                    // spm_contract_mag_id from the placeholder, so the rebuild finds it again.
                    CreateNewSampleContainerRow(e.Cell.Row, cellValue);
                    
                    // The sort is applied again so that the rebuilt rows fall back into their
                    // sample and MAG groups, with each header, its containers and its placeholder
                    // kept together.
                    ultraGrid1.DisplayLayout.Bands[0].Columns["sample_id"].SortIndicator = Infragistics.Win.UltraWinGrid.SortIndicator.Ascending;
                    ultraGrid1.DisplayLayout.Bands[0].Columns["method_analyte_group"].SortIndicator = Infragistics.Win.UltraWinGrid.SortIndicator.Ascending;

                    UpdateGridSize();
                    //check and then set the horizontal bar position and the active row
                    ultraGrid1.ActiveColScrollRegion.Position = horizontalPosition;
                    // Any exception from activating the row is ignored, for example when the index
                    // falls past the last row after the rebuild.
                    try
                    {
                        ultraGrid1.Rows[activeRowIndex].Activate();
                    }
                    catch { }
                }
                else
                {
                    //Else is used when we select the container val from the drop down list on existing rows.  
                    // Also used when we refresh a row if the grid is filled we don't want to fill in the container total
                    // field.
                    if (referenceContainerTableRows.Length > 0)
                    {
                        e.Cell.Row.Cells["container_description"].SetValue(referenceContainerTableRows[0]["remark"], false);
                        e.Cell.Row.Cells["container_id"].SetValue(referenceContainerTableRows[0]["rt_spm_container_id"], false);
                        // Picking a code on an existing row takes the reference total as well,
                        // which may be null. Only container_code is then written to the source row
                        // by UpdateContainerCell.
                        e.Cell.Row.Cells["container_total"].SetValue(referenceContainerTableRows[0]["number_of_containers"], false);
                        e.Cell.Row.Cells["container_total"].Activation = Activation.AllowEdit;
                    }
                    UpdateContainerCell(e.Cell);
                    return;
                }
            }
            #endregion
            #region Update Container Total
            //If we have changed the container total 
            else if (e.Cell.Column.Key.Equals("container_total") && (RowType)e.Cell.Row.Cells["row_type"].Value != RowType.NewContainer)
            {
                int containerTotalValue = 0;
                //Check that the value the user has entered is valid if so we have to remove the filtered field etc off the row
                //or if the user has entered a value equal to or less then zero delete the current container row
                if ((e.Cell.Text.Length == 0) || (int.TryParse(e.Cell.Text, out containerTotalValue) && containerTotalValue < 1))
                {
                    //Return if user does not give permission to delete otherwise cancel edit mode and return.
                    if (!e.Cell.Row.Delete())
                    {
                        e.Cell.Value = e.Cell.Value;
                        return;
                    }
                }
                else
                {
                    UpdateContainerCell(e.Cell);
                    return;
                }
            }
            #endregion
            #region Update Print
            else if ((RowType)e.Cell.Row.Cells["row_type"].Value == RowType.Sample)
            {
                bool printLabel = bool.Parse(e.Cell.Row.Cells["label_print"].Text);

                //Deal with the situation when the user edits check box on the sample level row. Navigate through grid and for each Container control row,
                //check if it has the same sample, method code and if so change the check box on that row to be the same as the one on the sample level one.
                foreach (UltraGridRow tempRow in ultraGrid1.Rows)
                {
                    if (tempRow.GetCellValue("sample_id") == e.Cell.Row.Cells["sample_id"].Value && tempRow.GetCellValue("method_analyte_group") == e.Cell.Row.Cells["method_analyte_group"].Value && (RowType)tempRow.GetCellValue("row_type") != RowType.Sample)
                    {
                        tempRow.Cells["label_print"].SetValue(printLabel, false);
                    }
                }
            }
            #endregion
            else
            {
                UpdateContainerCell(e.Cell);
            }
        }

        /// <summary>
        /// handles after rows deleted event
        /// </summary>
        void ultraGrid1_AfterRowsDeleted(object sender, EventArgs e)
        {
            // BeforeRowsDeleted has already captured the linked source rows while the grid rows
            // still existed. Clearing afterwards keeps a later deletion from removing them a
            // second time.
            DeleteContainerRow(_rowsToDelete);
            _rowsToDelete.Clear();
        }

        /// <summary>
        /// Handles before rows deleted.
        /// </summary>        
        void ultraGrid1_BeforeRowsDeleted(object sender, BeforeRowsDeletedEventArgs e)
        {
            // Cleared first so that rows gathered for a deletion that never completed are not
            // removed together with this one.
            _rowsToDelete.Clear();
            foreach (UltraGridRow row in e.Rows)
            {
                DataRowView view = row.ListObject as DataRowView;
                // Only rows linked to a source row are collected. Header rows, placeholder rows
                // and unsaved container rows contribute nothing.
                if (view != null && view.Row != null && !view.Row.IsNull("sample_container_row"))
                {
                    //Get the Container Rows that need to be deleted
                    _rowsToDelete.Add(view.Row["sample_container_row"] as DataRow);
                }                
            }
        }
        /// <summary>
        /// Style The Rows that were created by the user and hide the Container no.
        /// </summary>
        /// <param name="newContainerRow"></param>
        private void StyleContinerRow(UltraGridRow newContainerRow)
        {
            newContainerRow.Cells["sample_id"].Hidden = true;
            newContainerRow.Cells["method_analyte_group"].Hidden = true;
            newContainerRow.Cells["sample_container_total"].Hidden = true;
            //Hide Print if we added a container from new container row
            newContainerRow.Cells["label_print"].Hidden = newContainerRow.Cells["row_type"].Value != DBNull.Value && (RowType)newContainerRow.Cells["row_type"].Value == RowType.NewContainer;

            //Make editable
            UltraGridCell containerCodeCell = newContainerRow.Cells["container_code"];
            UltraGridCell containerTotalCell = newContainerRow.Cells["container_total"];
            UltraGridCell filteredCell = newContainerRow.Cells["filtered"];
            UltraGridCell containerDescCell = newContainerRow.Cells["container_description"];
            UltraGridCell preservativeCell = newContainerRow.Cells["preservative"];
            preservativeCell.Activation = newContainerRow.Cells["container_description"].Activation = filteredCell.Activation = containerTotalCell.Activation = containerCodeCell.Activation = Activation.AllowEdit;
        }

        /// <summary>
        /// Style the New Row that is used to Create new rows from selecting the combo in the container code.
        /// </summary>
        /// <param name="newContainerRow"></param>
        private void StyleNewContinerRow(UltraGridRow newContainerRow)
        {
            newContainerRow.Cells["sample_id"].Hidden = true;
            newContainerRow.Cells["method_analyte_group"].Hidden = true;
            newContainerRow.Cells["sample_container_total"].Hidden = true;
            newContainerRow.Cells["label_print"].Hidden = newContainerRow.Cells["row_type"].Value != DBNull.Value && (RowType)newContainerRow.Cells["row_type"].Value == RowType.NewContainer;

            newContainerRow.Cells["container_code"].Activation = Activation.AllowEdit;
            UltraGridCell containerTotalCell = newContainerRow.Cells["container_total"];
            UltraGridCell filteredCell = newContainerRow.Cells["filtered"];
            UltraGridCell containerDescCell = newContainerRow.Cells["container_description"];
            UltraGridCell preservativeCell = newContainerRow.Cells["preservative"];
            // The chained assignment disables container_description, and the next line enables it
            // again. On a placeholder row, only container_code and container_description end up
            // editable.
            preservativeCell.Activation = newContainerRow.Cells["container_description"].Activation = filteredCell.Activation = containerTotalCell.Activation = Activation.Disabled;
            containerDescCell.Activation = Activation.AllowEdit;
        }

        /// <summary>
        /// Refreshes the view when a sample code changes in the sample container table
        /// </summary>
        void _sampleContainers_ColumnChanged(object sender, DataColumnChangeEventArgs e)
        {
            // _updatingEDDData is set while this control writes to _sampleContainers, so its own
            // writes never trigger a rebuild. Only a sys_sample_code change made from outside
            // does.
            if (!_updatingEDDData && e.Column.ColumnName.Equals("sys_sample_code"))
            {
                // Added, Deleted and Detached rows are ignored. Committing the row first keeps it
                // from staying Modified in the EDD data.
                if (e.Row.RowState == DataRowState.Modified || e.Row.RowState == DataRowState.Unchanged)
                {
                    e.Row.AcceptChanges();
                    RefreshData();// we need to do this because the filtered sampleid is being changed then the row is changed it needs to be removed from the grid.
                }
            }
        }
        #endregion

        #region Data Handling Methods

        /// <summary>
        /// True while this control writes to _sampleContainers; _sampleContainers_ColumnChanged
        /// does nothing during that time.
        /// </summary>
        bool _updatingEDDData = false;
        /// <summary>
        /// Saves the changes from the constructed grid to the EDD data table.
        /// </summary>
        public void Save()
        {
            //Update EDD Data instead of refreshing the View
            _updatingEDDData = true;

            //Force save o grid to container table
            ultraGrid1.UpdateData();
            
            //IF the Container table and SampleContainers table are not null then update the sample Containers data table with the constructed Container.
            if (_containerTable != null && _sampleContainers != null)
            {
                // Only Added or Modified Container rows are written. Header and placeholder rows
                // never reach the EDD table.
                foreach (DataRow constructedRow in _containerTable.Rows)
                {
                    if (constructedRow.RowState == DataRowState.Modified || constructedRow.RowState == DataRowState.Added)
                    {
                        if ((RowType)constructedRow["row_type"] == RowType.Container)
                        {
                            // A row without a link gets a new source row. A linked row is updated
                            // in place.
                            if (constructedRow.IsNull("sample_container_row"))
                            {
                                DataRow newRow = _sampleContainers.NewRow();
                                newRow["sys_sample_code"] = constructedRow["sample_id"];
                                newRow["spm_contract_mag_id"] = constructedRow["spm_contract_mag_id"];
                                newRow["method_analyte_group_code"] = constructedRow["method_analyte_group"];
                                newRow["container_code"] = constructedRow["container_code"];
                                newRow["nbofCont"] = constructedRow["container_total"];
                                newRow["filtered"] = constructedRow["filtered"];
                                newRow["preserv"] = constructedRow["preservative"];
                                newRow["container_desc"] = constructedRow["container_description"];
                                newRow["barcode"] = constructedRow["barcode"];
                                newRow["container_id"] = constructedRow["container_id"];
                                _sampleContainers.Rows.Add(newRow);
                            }
                            else
                            {
                                DataRow sourceRow = constructedRow["sample_container_row"] as DataRow;
                                sourceRow["container_code"] = constructedRow["container_code"];
                                sourceRow["nbofCont"] = constructedRow["container_total"];
                                sourceRow["filtered"] = constructedRow["filtered"];
                                sourceRow["preserv"] = constructedRow["preservative"];
                                sourceRow["container_desc"] = constructedRow["container_description"];
                                sourceRow["barcode"] = constructedRow["barcode"];
                                sourceRow["container_id"] = constructedRow["container_id"];
                            }
                        }
                    }
                }
                //Accept changes and refresh view.
                _sampleContainers.AcceptChanges();
                // Both tables are committed so that the next Save writes only the edits made after
                // this one.
                _containerTable.AcceptChanges();
            }

            _updatingEDDData = false;
        }
        /// <summary>
        /// Create new Sample Container Row for the current container row
        /// </summary>
        /// <param name="ultraGridRow">Ultra Grid Row</param>
        /// <param name="cellValue">Cell Value</param>
        /// <returns>Created DataRow</returns>
        private DataRow CreateNewSampleContainerRow(UltraGridRow ultraGridRow, string cellValue)
        {
            _updatingEDDData = true;
            DataRow newSampleContainerRow = null;
            DataRowView ultraGridRowView = ultraGridRow.ListObject as DataRowView;
            if (ultraGridRowView != null && ultraGridRowView.Row != null)
            {
                newSampleContainerRow = _sampleContainers.NewRow();
                newSampleContainerRow["sys_sample_code"] = ultraGridRowView.Row["sample_id"];
                newSampleContainerRow["spm_contract_mag_id"] = ultraGridRowView.Row["spm_contract_mag_id"];
                newSampleContainerRow["method_analyte_group_code"] = ultraGridRowView.Row["method_analyte_group"];
                newSampleContainerRow["container_code"] = cellValue;
                newSampleContainerRow["nbofCont"] = ultraGridRowView.Row["container_total"];
                newSampleContainerRow["filtered"] = ultraGridRowView.Row["filtered"];
                newSampleContainerRow["preserv"] = ultraGridRowView.Row["preservative"];
                newSampleContainerRow["chain_of_custody"] = this._cocId;
                newSampleContainerRow["container_desc"] = ultraGridRowView.Row["container_description"];
                newSampleContainerRow["barcode"] = ultraGridRowView.Row["barcode"];
                newSampleContainerRow["container_id"] = ultraGridRowView.Row["container_id"];
                _sampleContainers.Rows.Add(newSampleContainerRow);
                //Set New Container Row
                ultraGridRowView.Row["sample_container_row"] = newSampleContainerRow;
                _sampleContainers.AcceptChanges();
                _containerTable.AcceptChanges();
            }
            RefreshData();
            _updatingEDDData = false;
            return newSampleContainerRow;
        }

        /// <summary>
        /// Update the container data for the current container row
        /// </summary>
        /// <param name="ultraGridRow">Ultra Grid Row</param>
        private void UpdateContainerRow(UltraGridRow ultraGridRow)
        {
            _updatingEDDData = true;
            DataRowView ultraGridRowView = ultraGridRow.ListObject as DataRowView;
            if (ultraGridRowView != null && ultraGridRowView.Row != null && !ultraGridRowView.Row.IsNull("sample_container_row"))
            {
                DataRow sampleContainerRow = ultraGridRowView.Row["sample_container_row"] as DataRow;
                if (sampleContainerRow != null)
                {
                    sampleContainerRow["container_code"] = ultraGridRowView.Row["container_code"];
                    sampleContainerRow["nbofCont"] = ultraGridRowView.Row["container_total"];
                    sampleContainerRow["filtered"] = ultraGridRowView.Row["filtered"];
                    sampleContainerRow["preserv"] = ultraGridRowView.Row["preservative"];
                    _sampleContainers.AcceptChanges();
                    _containerTable.AcceptChanges();
                }
            }
            _updatingEDDData = false;
        }
        /// <summary>
        /// Only the edited column is copied, as cell text, to the linked source row. Rows without a
        /// link are left alone. Columns not listed in the switch still commit both tables.
        /// </summary>
        private void UpdateContainerCell(UltraGridCell ultraGridCell)
        {
            _updatingEDDData = true;
            DataRowView ultraGridRowView = ultraGridCell.Row.ListObject as DataRowView;
            if (ultraGridRowView != null && ultraGridRowView.Row != null && !ultraGridRowView.Row.IsNull("sample_container_row"))
            {
                DataRow sampleContainerRow = ultraGridRowView.Row["sample_container_row"] as DataRow;
                if (sampleContainerRow != null)
                {
                    switch (ultraGridCell.Column.Key)
                    {
                        case "container_code":
                            sampleContainerRow["container_code"] = ultraGridCell.Text;
                            break;
                        case "container_total":
                            sampleContainerRow["nbofCont"] = ultraGridCell.Text;
                            break;
                        case "filtered":
                            // Cell text is the display text ("Field", "Lab", ...), so it is mapped
                            // back to the stored code, e.g. "Field and Lab" becomes "FL". A blank
                            // cell maps to "" rather than DBNull, and any text not among the five
                            // keys throws KeyNotFoundException.
                            sampleContainerRow["filtered"] = filteredDictionary[ultraGridCell.Text];
                            break;
                        case "preservative":
                            sampleContainerRow["preserv"] = ultraGridCell.Text;
                            break;
                        case "container_description":
                            sampleContainerRow["container_desc"] = ultraGridCell.Text;
                            break;
                        case "barcode":
                            sampleContainerRow["barcode"] = ultraGridCell.Text;
                            break;
                        default:
                            break;
                    }
                    _sampleContainers.AcceptChanges();
                    _containerTable.AcceptChanges();
                }
            }
            _updatingEDDData = false;
        }

        /// <summary>
        /// Delete the Rows that are to be deleted from the grid.
        /// </summary>
        /// <param name="containerRows">list of Rows to delete from sample container table</param>
        private void DeleteContainerRow(List<DataRow> containerRows)
        {
            _updatingEDDData = true;
            foreach(DataRow containerRow in containerRows)
            {
                // Remove takes the row out of the table at once instead of marking it Deleted.
                _sampleContainers.Rows.Remove(containerRow);
            }
            _sampleContainers.AcceptChanges();
            UpdateGridSize();
            _updatingEDDData = false;
        }

        /// <summary>
        /// Create a New Container Row to Give Users the Ability to Add More Containers and Persist the Data to the Data Table
        /// </summary>
        /// <param name="containerTable"></param>
        /// <param name="sysSampleCode"></param>
        /// <param name="contractMagId"></param>
        /// <param name="methodAnalyteGroup"></param>
        private void CreateNewContinerRow(DataTable containerTable, string sysSampleCode, string contractMagId, string methodAnalyteGroup)
        {
            DataRow newContainerRow = containerTable.NewRow();
            newContainerRow["sample_id"] = sysSampleCode;            
            newContainerRow["method_analyte_group"] = methodAnalyteGroup;
            newContainerRow["spm_contract_mag_id"] = contractMagId;
            // The placeholder text is not an entry in the drop-down list. It only prompts the user
            // to choose a code.
            newContainerRow["container_code"] = "Please select";
            newContainerRow["row_type"] = RowType.NewContainer;
            containerTable.Rows.Add(newContainerRow);
        }
        #endregion

        #region Drive View Methods

        /// <summary>
        /// Save and Refresh the Data based on the ID's specified for Samples and the Container Reference Table
        /// </summary>
        public void SaveRefreshData()
        {
            Save();
            RefreshData();
        }

        /// <summary>
        /// Refresh the Data based on the ID's specified for Samples and the Container Reference Table
        /// </summary>
        public void RefreshData()
        {
            // With the filter on, a refresh keeps the codes given to the last FilterSamples call,
            // or only _lastSampleID when FilterSamples has not been called.
            if(filterBySample)
            {
                InitialiseData(_edpData, _filteredSampleCodes != null ? new List<string>(_filteredSampleCodes) : new List<string>() { _lastSampleID });
            }
            else
            {
                InitialiseData(_edpData);
            }
            
        }
        #endregion

        #region Utility Methods

        /// <summary>
        /// Get Selected Container Rows
        /// </summary>
        /// <returns></returns>
        public List<DataRow> GetSelectedContainerRows()
        {
            List<DataRow> selectedRows = new List<DataRow>();
            List<DataRow> notSelectedRows = new List<DataRow>();
            DataRow selectedDataRow = null;
            ultraGrid1.UpdateData();
            foreach (UltraGridRow row in ultraGrid1.Rows)
            {
                selectedDataRow = row.GetCellValue("sample_container_row") as DataRow;
                if(selectedDataRow != null)
                {
                    // Equals(true) treats a DBNull checkbox the same as unticked.
                    if (row.GetCellValue("label_print").Equals(true))
                    {
                        selectedRows.Add(selectedDataRow);
                    }
                    else
                    {
                        notSelectedRows.Add(selectedDataRow);
                    }
                }                
            }
            // When no linked row is ticked, every linked row is returned, so printing with nothing
            // checked covers all containers. Header and placeholder rows are never included.
            if(selectedRows.Count > 0)
            {
                return selectedRows;
            }
            else
            {
                return notSelectedRows;
            }
            
        }
        /// <summary>
        /// Filter samples based on an input list of sample codes
        /// </summary>
        /// <param name="filteredSysSampleCodes"></param>
        public void FilterSamples(List<string> filteredSysSampleCodes)
        {
            //If there are filtered codes then refresh the data based upon the input (none shows no sample)
            if (filteredSysSampleCodes != null)
            {
                AddFilter();
                _filteredSampleCodes = new List<string>(filteredSysSampleCodes);
                InitialiseData(_edpData, filteredSysSampleCodes);
                if(filteredSysSampleCodes.Count == 1)
                {
                    _lastSampleID = filteredSysSampleCodes[0];
                }                
            }
        }
        /// <summary>
        /// Apply Filter
        /// </summary>
        public void AddFilter()
        {
            this.filterBySample = true;
        }
        /// <summary>
        /// Remove Filter
        /// </summary>
        public void RemoveFilter()
        {
            this.filterBySample = false;
        }
        #region Grid Sizing Methods

        /// <summary>
        /// Update Grid Size based on Current Container Rows and Rows with Content + the Header,  if the user sets this property to dynamically update the grid control size
        /// </summary>
        private void UpdateGridSize()
        {
            if (AutoExpandControlHeightToGrid)
            {
                // The control takes its height from GridSizer.GetGridSize for the current grid.
                int i = SyreRa.EDGE.Extra.Helpers.GridSizer.GetGridSize(this.ultraGrid1);
                this.Height = i;
            }
        }
        #endregion
        
        #region Label Printing Methods

        /// <summary>
        /// creates the datatable in the correct format to pass to the ExcelLabelWriter to create barcodes
        /// </summary>
        /// <param name="_cocContainerControl">The control containing the grid which needs the barcode</param>
        /// <returns>The compatible datatable to be passed into the ExcelLabelWriter</returns>
        public DataTable CreateLabelData(COCContainerControl _cocContainerControl)
        {
            DataTable labelData = new DataTable("LabelData");

            #region column creation
            labelData.Columns.Add("task");
            labelData.Columns.Add("sampleid");
            labelData.Columns.Add("mag");
            labelData.Columns.Add("fraction");
            labelData.Columns.Add("method");
            labelData.Columns.Add("tat_days");
            labelData.Columns.Add("hold_yn");
            labelData.Columns.Add("lab");
            labelData.Columns.Add("location");
            labelData.Columns.Add("sampler");
            labelData.Columns.Add("matrix");
            labelData.Columns.Add("facility");
            labelData.Columns.Add("preserv");
            labelData.Columns.Add("filtered");
            labelData.Columns.Add("sampleType");
            labelData.Columns.Add("sampleDate");

            #endregion

            // Every row of _sampleContainers is used, not only the rows for this COC or the rows
            // shown in the grid.
            foreach (DataRow sampleContainerRow in _sampleContainers.Rows)
            {
                DataRow containerRow = labelData.NewRow();

                containerRow["task"] = sampleContainerRow["task"];
                containerRow["sampleid"] = sampleContainerRow["sys_sample_code"];
                containerRow["mag"] = sampleContainerRow["method_analyte_group_code"];
                containerRow["fraction"] = sampleContainerRow["fraction"];
                containerRow["tat_days"] = sampleContainerRow["tat_days"];
                containerRow["hold_yn"] = sampleContainerRow["hold_yn"];
                containerRow["method"] = sampleContainerRow["Method"];
                containerRow["lab"] = sampleContainerRow["lab"];
                containerRow["facility"] = sampleContainerRow["facility"];
                containerRow["preserv"] = sampleContainerRow["preserv"];
                containerRow["filtered"] = sampleContainerRow["filtered"];

                DataRow[] edpSampl = _edpData.Tables["FieldSample_v1"].Select(string.Format("sys_sample_code = '{0}'", sampleContainerRow["sys_sample_code"].ToString().Replace("'", "''")));
                if(edpSampl.Count() > 0)
                {
                    containerRow["sampler"] = edpSampl[0]["sampler"];
                    containerRow["location"] = edpSampl[0]["sys_loc_code"];
                    // DataRow column lookup ignores case when the name is unique, so "sampletype"
                    // reaches the sampleType column.
                    containerRow["sampletype"] = edpSampl[0]["sample_type_code"];
                    containerRow["matrix"] = edpSampl[0]["sample_matrix_code"];
                    containerRow["sampleDate"] = edpSampl[0]["sample_date"];
                }

                int nbOfCont = 0;
                bool parsable = int.TryParse(sampleContainerRow["nbofCont"].ToString(), out nbOfCont);
                if (parsable)
                {
                    // One label row is produced per container. For example, nbofCont 3 gives three
                    // identical rows, while a value of 0, a negative value or one that does not
                    // parse gives none.
                    for (int i = 1; i <= nbOfCont; ++i)
                    {
                        // The ItemArray copy creates a fresh row on each pass. containerRow itself
                        // is never added to the table.
                        labelData.Rows.Add(containerRow.ItemArray);
                    }
                }
            }
            return labelData;
        }

        /// <summary>
        /// creates the barcode and saves it in the container control
        /// </summary>
        public void addBarcodeDataToGrid()
        {
            DataTable labelData = CreateLabelData(this);

            if (labelData != null)
            {
                ExcelLabelWriter excelWriter = new ExcelLabelWriter(labelData.Rows, _edpData as EddFormatDefinition,ExcelLabelWriter.BarcodeType.TwoD,false);

                Dictionary<DataRow, string> barcodeDictionary = excelWriter.getBarcodeDictionary();

                if (barcodeDictionary.Keys.Count > 0)
                {
                    foreach (DataRow containerRow in _containerTable.Rows)
                    {
                        // The is-check skips rows whose row_type is DBNull before the cast.
                        if (containerRow["row_type"] is RowType && (RowType)containerRow["row_type"] == RowType.Container && !containerRow["sample_id"].Equals(System.DBNull.Value))
                        {
                            foreach (DataRow labelRow in labelData.Rows)
                            {
                                // Matching is by sample id only. Each match overwrites the last
                                // one, so a container row ends up with the code of the last label
                                // row for its sample that has a barcode.
                                if (labelRow["sampleid"].Equals(containerRow["sample_id"]) && barcodeDictionary.ContainsKey(labelRow))
                                {
                                    string code = barcodeDictionary[labelRow];
                                    // This writes only to _containerTable. The row becomes
                                    // Modified, and Save copies the barcode into the linked source
                                    // row.
                                    containerRow["barcode"] = code;
                                }
                            }
                        }
                    }
                }
            }
        }

        #endregion

        #endregion
    }
}
