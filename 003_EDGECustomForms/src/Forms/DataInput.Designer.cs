using System;
using System.Data;
using System.Windows.Forms;
using System.Collections.Generic;
using Infragistics.Win.UltraWinGrid;
using SyreRa.EDGE;
using SyreRa.EDGE.Data;
using SyreRa.EDGE.Helpers;
using IA = Infragistics.Win.Appearance;

namespace EDGE.CustomForms.Forms
{
    public partial class DataInput : Form
    {
        #region Field Members

        private const string FIELD_SAMPLE_TABLE = "FieldSample_v1";
        private Format      _edgeFormat;
        private DataRow     _rowToDisplay;
        private DataTableProxyMulti dmProxy = new DataTableProxyMulti();
        private string      _tableName      = string.Empty;
        private List<string> _requiredFields = new List<string>();

        #endregion

        #region Constructors

        public DataInput(Format edgeFormat, string tableName, DataRow rowToDisplay, List<string> requiredFields)
        {
            this._edgeFormat    = edgeFormat;
            this._tableName     = tableName;
            this._rowToDisplay  = rowToDisplay;
            this._requiredFields= requiredFields;

            this.InitializeComponent();
        }

        #endregion

        #region Instance Methods

        private void DataInput_Load(object sender, EventArgs e)
        {
            if (_edgeFormat != null && !string.IsNullOrEmpty(_tableName))
            {
                if (_edgeFormat.FormatInfo is IFormatInfoGeo && _tableName.ToLower().Equals((_edgeFormat.FormatInfo as IFormatInfoGeo).GetTableGeoLithology().ToLower()))
                {
                    this._ultraGrid.BeforeCellActivate += new CancelableCellEventHandler(this._ultraGrid_BeforeCellActivate);
                    this._ultraGrid.AfterCellUpdate += new CellEventHandler(this._ultraGrid_AfterCellUpdate);
                }

                this.dmProxy.PersistColumnOrder = true;
                this.dmProxy.TableNameMaster    = this._tableName;
                this.dmProxy.ShowAllMasterColum = false;
                this.dmProxy.DefaultDeleteAnswerIsYes = false;
                Form frm    = this;
                this.dmProxy.AssignUltraGrid(ref this._ultraGrid, ref frm);
                this.dmProxy.Handler_AfterFormatOpened(this, new SyreRa.EDGE.EventArgsFormat() { Format = this._edgeFormat });
                this.dmProxy.Handler_BeforeEddOpened(this, new EventArgsEdd() { Edd = this._edgeFormat.Edd, Rvf = this._edgeFormat.Rvf });
                this.dmProxy.Handler_AfterEddOpened(this, new EventArgsEdd() { Edd = this._edgeFormat.Edd, Rvf = this._edgeFormat.Rvf });

                this.dmProxy.ShowResultGroup(false);
                this.dmProxy.ShowResultUnit(true);
                this.dmProxy.ShowResultDate(false);

                List<DataRow> rows = new List<DataRow>() { this._rowToDisplay };

                this.dmProxy.FilterMasterTable_EddRows(ref rows);
            }
        }

        private void _viewButton_Click(object sender, EventArgs e)
        {
            if ((sender as Button).Text.Equals("List View"))
            {
                this.dmProxy.DisplayDataAs(Enums.DataDisplayMode.Normal);
                (sender as Button).Text = "Table View";
            }
            else
            {
                this.dmProxy.DisplayDataAs(Enums.DataDisplayMode.Transpose);
                (sender as Button).Text = "List View";
            }
        }

        private void _columnsButton_Click(object sender, EventArgs e)
        {
            this.dmProxy.ColumnChooser();
        }

        private void _deleteButton_Click(object sender, EventArgs e)
        {
            if (DialogResult.Yes == MessageBox.Show("Are you sure?", "Delete record", MessageBoxButtons.YesNo))
            {
                this.DialogResult   = DialogResult.Abort;
                this.Close();
            }
        }

        private void _closeButton_Click(object sender, EventArgs e)
        {
            System.Text.StringBuilder sb    = new System.Text.StringBuilder();

            foreach (string requiredField in _requiredFields)
            {
                if (this._rowToDisplay.IsNull(requiredField) || string.IsNullOrEmpty(this._rowToDisplay[requiredField].ToString()))
                {
                    sb.Append(string.Format(" {0},", requiredField));
                }
            }

            if (sb.Length > 0)
            {
                MessageBox.Show("The following fields are required:" + sb.ToString().TrimEnd(new char[]{','}), "Missing required fields");
                return;
            }

            this.DialogResult   = DialogResult.OK;
            this.Close();
        }

        private void _ultraGrid_BeforeCellActivate(object sender, CancelableCellEventArgs e)
        {
            IFormatInfoGeo igeo     = this._edgeFormat.FormatInfo as IFormatInfoGeo;
            IFormatInfo    info     = this._edgeFormat.FormatInfo;
            SyreRa.EDGE.Helpers.FormatInfoGeo.Handler_Grid_BeforeCellActivate(ref info, ref igeo, ref this.dmProxy, e);
        }

        private void _ultraGrid_AfterCellUpdate(object sender, CellEventArgs e)
        {
            IFormatInfoGeo igeo = this._edgeFormat.FormatInfo as IFormatInfoGeo;
            IFormatInfo    info = this._edgeFormat.FormatInfo;
            SyreRa.EDGE.Helpers.FormatInfoGeo.Handler_Grid_AfterCellUpdate(ref info, ref igeo, ref this.dmProxy, e);
        }

        #endregion
    }
}
