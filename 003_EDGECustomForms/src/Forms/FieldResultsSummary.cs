/*
 * Shows field sample results in a read-only chemistry user control with a header control above it
 * and a print toolbar. The host's format handler stores the format and installs a default header.
 * EDD-open and tab-selection handlers then call RefreshGrid, which gathers sample codes from the
 * EDD's sample table, filters the grid by them, and updates the header from the selected or last
 * row. RefreshGrid reads the stored format, which only Handler_AfterFormatOpened sets, so that
 * handler has to run before any refresh.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Windows.Forms;
using SyreRa.EDGE;
using SyreRa.EDGE.Controls;
using SyreRa.EDGE.Data;
using SyreRa.EDGE.Forms;
using SyreRa.EDP;
using Infragistics.Win;
using Infragistics.Win.UltraWinGrid;
using Infragistics.Win.UltraWinToolbars;
using Infragistics.Win.Printing;

namespace EDGE.CustomForms.Forms
{
    /// <summary>
    /// Represents the FieldResultsSummary class.
    /// </summary>
    public partial class FieldResultsSummary : Form, ITabForm, ITab, ITabFormHeader
    {
        #region Private Fields
        /// <summary>
        /// Given to the chemistry control and also used by RefreshGrid to find the sample table in
        /// the EDD.
        /// </summary>
        private const string SAMPLE_TABLE = "FieldSample_v1";
        private const string RESULT_TABLE = "FieldResults_v1";

        /// <summary>
        /// Assigned only in Handler_AfterFormatOpened; RefreshGrid reads its Edd tables.
        /// </summary>
        private SyreRa.EDGE.Format _edgeFormat;
        /// <summary>
        /// Stays null until SetHeaderControl gets a non-null control; until then both header update
        /// methods do nothing.
        /// </summary>
        private ITabFormHeaderControl _headerControl;
        #endregion

        #region Constructors
        /// <summary>
        /// FieldResultsSummary constructor
        /// </summary>
        public FieldResultsSummary()
        {
            InitializeComponent();

            // Set after InitializeComponent because the designer assigns null to these table
            // names.
            this.ucFieldChemistry1.TableNameSample = SAMPLE_TABLE;
            this.ucFieldChemistry1.TableNameResult = RESULT_TABLE;

            this.ucFieldChemistry1.GetProxy().CopyMasterToDetail("sample_matrix_code");
            this.ucFieldChemistry1.GetProxy().CopyMasterToDetail("field_lab_name_code");

            // The grid is only displayed here and is never edited.
            this.ucFieldChemistry1.FormReadOnly(true);
        }
        #endregion

        #region Public Methods

        public void Handler_AfterEddClosed(object sender, EventArgsEdd e)
        {
        }

        public void Handler_AfterEddOpen(object sender, EventArgsEdd e)
        {
            // The form is enabled before the refresh so the grid and header are usable once data
            // is loaded.
            Enabled = true;
            ucFieldChemistry1.Handler_AfterEddOpened(sender, e);
            
            RefreshGrid();
        }
        public void Handler_AfterFormatOpened(object sender, EventArgsFormat e)
        {
            ucFieldChemistry1.Handler_AfterFormatOpened(sender, e);
            // Together with the dropdown handler at the end of the class, this keeps users from
            // customizing the toolbar.
            ultraToolbarsManager1.ToolbarSettings.AllowCustomize = DefaultableBoolean.False;

            var header = new EDGE.CustomForms.Controls.DefaultHeader();
            header.HeaderTitle = "Field Results Summary";
            // Adds the header to layout row 0 and hooks the grid's selection event.
            this.SetHeaderControl(header);

            _edgeFormat = e.Format;
        }

        public void Handler_AfterLocationFilterChanged(object sender, EventArgsLocationFilter e)
        { }

        public void Handler_AfterLocationSelected(object sender, IApplicationComponentLocationChooser locationChooser)
        { }

        public void Handler_AfterTabSelected(object sender, ITabForm selectedTab)
        {
            // Refreshes only when this form is the tab that was selected, not when another tab is.
            if (selectedTab.Equals(this))
            {
                this.RefreshGrid();
            }
        }

        public void Handler_AfterTaskFilterChanged(object sender, EventArgsTaskFilter e)
        {
        }

        public void Handler_BeforeEddOpen(object sender, EventArgsEdd e)
        {
            ucFieldChemistry1.Handler_BeforeEddOpened(sender, e);
        }

        public void Handler_BeforeEddSave(object sender, EventArgsEdd e)
        { }

        public void Print()
        {
            // Landscape is set each time just before the preview dialog prints edgePrintDocument1,
            // which renders tableLayoutPanel1.
            this.edgePrintDocument1.DefaultPageSettings.Landscape = true;

            this.ultraPrintPreviewDialog1.ShowDialog();
        }
        #endregion

        #region ITabForm
        /// <summary>
        /// Gets ITabForm form
        /// </summary>
        public Form Form
        {
            get { return this; }
        }

        /// <summary>
        /// Gets the Tooltip
        /// </summary>
        /// <returns>null</returns>
        public ToolTip GetToolTip()
        {
            return null;
        }
        #endregion

        #region Private Methods
        /// <summary>
        /// Optionally filters the field data by selected samples
        /// </summary>
        private void RefreshGrid()
        {
            // The as-cast gives null if the table is missing or is not an EddTable; filtering is
            // then skipped but the header is still updated.
            EddTable sampleTable = _edgeFormat.Edd.Tables[SAMPLE_TABLE] as EddTable;
            if (sampleTable != null)
            {
                List<string> sampleCodes = new List<string>();
                foreach (DataRow row in sampleTable.Rows)
                {
                    // Rows with a null sys_sample_code are skipped, so three sample rows with one
                    // null give a list of two codes.
                    if (!row.IsNull("sys_sample_code"))
                    {
                        sampleCodes.Add(row["sys_sample_code"].ToString());
                    }
                }
                this.ucFieldChemistry1.FilterSamples(ref sampleCodes);
            }
            this.UpdateHeaderControl();
        }

        /// <summary>
        /// Sets the input control as the header control
        /// </summary>
        public void SetHeaderControl(ITabFormHeaderControl headerControl)
        {
            if (headerControl != null)
            {
                this._headerControl = headerControl;
                //Increase the size of the header when all the needed components has been added
                this.tableLayoutPanel1.Controls.Add(headerControl as Control, 0, 0);
                // Row 0 is 0 pixels high in the designer, so it must be resized to the header's
                // height for the header to show.
                this.tableLayoutPanel1.RowStyles[0].SizeType = SizeType.Absolute;
                this.tableLayoutPanel1.RowStyles[0].Height = (float)(headerControl as Control).Height;

                // Each selection change in the grid calls SelectChange, which refreshes the header
                // from the newly selected row.
                this.ucFieldChemistry1.GetChemistryGrid().AfterSelectChange += new AfterSelectChangeEventHandler(SelectChange);
            }
        }

        private void SelectChange(object sender, AfterSelectChangeEventArgs e)
        {
            if (this._headerControl != null)
            {
                DataRow masterRow = null;
                DataTableProxyMulti proxy = this.ucFieldChemistry1.GetProxy();
                Format edggFormat = proxy.GetFormat();
                if (proxy != null)
                {
                    UltraGrid grid = this.ucFieldChemistry1.GetChemistryGrid();
                    // Only the first selected row is mapped to its master row; with no selection
                    // the header receives a null row.
                    List<DataRow> rows = SyreRa.EDGE.Helpers.UltraGridHelper.GetSelectedRowsData(ref grid);
                    if (rows != null && rows.Count > 0)
                    {
                        DataRow originalRow = rows[0];
                        masterRow = proxy.GetEddMasterRow(ref originalRow);
                    }
                }
                this._headerControl.UpdateControl(masterRow, edggFormat);
            }
        }

        /// <summary>
        /// Pass the selected row to the header control.
        /// Should be called each time the grid content changes or the location has been changed in a way it needs to.
        /// </summary>
        private void UpdateHeaderControl()
        {
            if (this._headerControl != null)
            {
                DataRow masterHistoricResultRow = null;
                UltraGrid grid = this.ucFieldChemistry1.GetChemistryGrid();
                DataTableProxyMulti proxy = this.ucFieldChemistry1.GetProxy();

                List<DataRow> rows = SyreRa.EDGE.Helpers.UltraGridHelper.GetSelectedRowsData(ref grid);
                Format edggFormat = proxy.GetFormat();
                // A selected row takes priority; otherwise the proxy's last row is used, so with 5
                // rows and no selection row index 4 is passed.
                if (rows != null && rows.Count > 0)
                {
                    DataRow originalRow = rows[0];
                    masterHistoricResultRow = proxy.GetEddMasterRow(ref originalRow);
                }
                else if (proxy.Rows.Count > 0)
                {
                    DataRow originalRow = proxy.Rows[proxy.Rows.Count - 1];
                    masterHistoricResultRow = proxy.GetEddMasterRow(ref originalRow);
                }
                this._headerControl.UpdateControl(masterHistoricResultRow, edggFormat);
            }
        }
        #endregion

        #region Ultra Toolbars
        private void UltraToolbarsManagerToolClick(object sender, ToolClickEventArgs e)
        {
            // Lowercased so that a key of "print" matches whatever its casing.
            string toolKey = e.Tool.Key.ToLower();
            if (toolKey == "print")
            {
                // print
                Print();
            }
        }
        #endregion
        #region ITab Members

        /// <summary>
        /// Explicit interface implementations that forward to the Form's own Enabled and Name.
        /// </summary>
        bool SyreRa.EDGE.Forms.ITabForm.Enabled
        {
            get
            {
                return this.Enabled;
            }
            set
            {
                this.Enabled = value;
            }
        }

        string SyreRa.EDGE.Forms.ITab.Name
        {
            get
            {
                return this.Name;
            }
        }
        
        #endregion

        private void ultraToolbarsManager1_BeforeToolbarListDropdown(object sender, BeforeToolbarListDropdownEventArgs e)
        {
            // Cancelling the toolbar list dropdown stops users from showing or hiding toolbars.
            e.Cancel = true;
        }
    }
}
