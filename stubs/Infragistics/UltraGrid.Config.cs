// Stand-in for the Infragistics grid (Infragistics.Win.UltraWinGrid.UltraGrid): a click on a cell, and a row updated by an edit.
using System;

namespace Infragistics.Win.UltraWinGrid
{
	public partial class ClickCellEventArgs : EventArgs
	{
		public ClickCellEventArgs(UltraGridCell cell) { Cell = cell; }
		public UltraGridCell Cell { get; }
	}

	public delegate void ClickCellEventHandler(object sender, ClickCellEventArgs e);

	public partial class UltraGrid
	{
		private ClickCellEventHandler _clickCell;
		private RowEventHandler _afterRowUpdate;

		public event ClickCellEventHandler ClickCell
		{
			add
			{
				if (_clickCell == null)
					_view.CellClick += (s, e) =>
					{
						UltraGridCell cell = CellAt(e.RowIndex, e.ColumnIndex);
						if (cell != null)
							_clickCell?.Invoke(this, new ClickCellEventArgs(cell));
					};
				_clickCell += value;
			}
			remove { _clickCell -= value; }
		}

		// The stand-in commits each edited cell to its row at once, so the row is updated after each cell update.
		public event RowEventHandler AfterRowUpdate
		{
			add
			{
				if (_afterRowUpdate == null)
					AfterCellUpdate += (s, e) => _afterRowUpdate?.Invoke(this, new RowEventArgs(e.Cell.Row));
				_afterRowUpdate += value;
			}
			remove { _afterRowUpdate -= value; }
		}
	}
}
