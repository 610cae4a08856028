// Stand-in for the host's generic tab (SyreRa.EDGE.GenericForms.Forms.TabGenericProxyMulti) over the format's file
// table: the file column is a cell button whose click goes to the format handler's Grid_ClickCellButton with the EDD row.
using System.Data;
using System.Linq;
using Infragistics.Win.UltraWinGrid;

namespace SyreRa.EDGE.GenericForms.Forms
{
	public partial class TabGenericProxyMulti
	{
		partial void JoinFileButton()
		{
			Grid.InitializeLayout += (s, e) =>
			{
				IFormatInfoFile files = _proxy.GetFormat()?.FormatInfo as IFormatInfoFile;
				UltraGridColumn column = files == null || _proxy.TableNameMaster != files.GetTableFile() ? null
					: Grid.DisplayLayout.Bands[0].Columns.FirstOrDefault(c => c.Key == _proxy.GetColumnNameMasterFromEDD(files.GetColumnFileName()));
				if (column != null)
					column.Style = ColumnStyle.Button;
			};
			Grid.ClickCellButton += Grid_ClickCellButton;
		}

		/// <summary>Hands the click to the format handler with the cell of the EDD row (a grid of the EDD table), not of its proxy copy.</summary>
		private void Grid_ClickCellButton(object sender, CellEventArgs e)
		{
			DataRow proxyRow = ((DataRowView)e.Cell.Row.ListObject).Row;
			DataRow eddRow = _proxy.GetEddMasterRow(ref proxyRow);
			if (eddRow == null)
				return;
			string column = _proxy.GetColumnNameMasterFromProxy(e.Cell.Column.Key);
			using (UltraGrid eddGrid = new UltraGrid { DataSource = new DataView(eddRow.Table) })
			{
				UltraGridCell cell = eddGrid.Rows.First(r => ((DataRowView)r.ListObject).Row == eddRow).Cells[column];
				_proxy.GetFormat().Edd.CustomHandler.Grid_ClickCellButton(Grid, new CellEventArgs(cell), _proxy);
			}
		}
	}
}
