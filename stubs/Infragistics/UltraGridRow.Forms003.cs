// Stand-in for Infragistics.Win.UltraWinGrid.UltraGridRow: a row's selection, read from and written to the grid's view.
using System.Linq;
using System.Windows.Forms;

namespace Infragistics.Win.UltraWinGrid
{
	public partial class UltraGridRow
	{
		public bool Selected
		{
			get { return (Band.Layout.Grid as UltraGrid)?.ViewRow(this)?.Selected ?? false; }
			set
			{
				DataGridViewRow viewRow = (Band.Layout.Grid as UltraGrid)?.ViewRow(this);
				if (viewRow != null)
					viewRow.Selected = value;
			}
		}
	}

	public partial class UltraGrid
	{
		internal DataGridViewRow ViewRow(UltraGridRow row) => _view.Rows.Cast<DataGridViewRow>().FirstOrDefault(r => r.Tag == row);
	}
}
