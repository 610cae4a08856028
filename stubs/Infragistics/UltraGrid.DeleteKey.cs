// Stand-in for the Infragistics grid's row deletion with the Delete key (Infragistics.Win.UltraWinGrid.UltraGrid). Mono's
// DataGridView removes the selected view rows itself without raising UserDeletingRow: the grid deletes the bound rows here.
using System.Linq;
using System.Windows.Forms;

namespace Infragistics.Win.UltraWinGrid
{
	public partial class UltraGrid
	{
		protected override bool ProcessCmdKey(ref Message msg, Keys keyData)
		{
			if (keyData != Keys.Delete || !_view.AllowUserToDeleteRows || _view.IsCurrentCellInEditMode || _view.SelectedRows.Count == 0)
				return base.ProcessCmdKey(ref msg, keyData);
			UltraGridRow[] rows = _view.SelectedRows.Cast<DataGridViewRow>().Select(r => r.Tag).OfType<UltraGridRow>().Where(r => r.IsBound).ToArray();
			if (rows.Length > 0)
				DeleteRows(rows, true);
			return true;
		}
	}
}
