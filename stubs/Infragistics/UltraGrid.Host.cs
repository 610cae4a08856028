// Stand-in for the Infragistics grid (Infragistics.Win.UltraWinGrid.UltraGrid): the layout, activation, update and
// selection events, the selected rows and the card view switch the format's tabs use.
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Linq;
using System.Windows.Forms;

namespace Infragistics.Win.UltraWinGrid
{
	public enum SelectType { Default, None, Single, Extended, SingleAutoDrag, ExtendedAutoDrag }
	public enum TipStyle { Default, Show, Hide }

	public partial class InitializeLayoutEventArgs : EventArgs
	{
		public InitializeLayoutEventArgs(UltraGridLayout layout)
		{
			Layout = layout;
		}

		public UltraGridLayout Layout { get; }
	}

	public delegate void InitializeLayoutEventHandler(object sender, InitializeLayoutEventArgs e);

	public partial class CancelableCellEventArgs : CancelEventArgs
	{
		public CancelableCellEventArgs(UltraGridCell cell)
		{
			Cell = cell;
		}

		public UltraGridCell Cell { get; }
	}

	public delegate void CancelableCellEventHandler(object sender, CancelableCellEventArgs e);

	public partial class AfterSelectChangeEventArgs : EventArgs
	{
		public AfterSelectChangeEventArgs(Type type)
		{
			Type = type;
		}

		public Type Type { get; }
	}

	public delegate void AfterSelectChangeEventHandler(object sender, AfterSelectChangeEventArgs e);

	public partial class UltraGridOverride
	{
		public SelectType SelectTypeRow { get; set; }
		public SelectType SelectTypeCell { get; set; }
		public SelectType SelectTypeCol { get; set; }
		public DefaultableBoolean TipStyleCellValue { get; set; }
		public TipStyle TipStyleCell { get; set; }
	}

	public partial class UltraGridBand
	{
		/// <summary>Shows the rows as cards (the stand-in keeps the rows view).</summary>
		public bool CardView { get; set; }
	}

	public partial class SelectedRowsCollection : IEnumerable<UltraGridRow>
	{
		private readonly UltraGrid _grid;

		internal SelectedRowsCollection(UltraGrid grid)
		{
			_grid = grid;
		}

		/// <summary>
		/// A row whose cells alone are selected counts here, where Infragistics lists selected
		/// cells apart, under Selected.Cells, and not as selected rows.
		/// </summary>
		private List<UltraGridRow> Rows => _grid.Rows.Where(r => _grid.IsSelected(r)).ToList();

		public int Count => Rows.Count;

		public UltraGridRow this[int index] => Rows[index];

		public void Clear() => _grid.ClearSelection();

		public IEnumerator<UltraGridRow> GetEnumerator() => Rows.GetEnumerator();
		IEnumerator IEnumerable.GetEnumerator() => GetEnumerator();
	}

	public partial class Selected
	{
		internal Selected(UltraGrid grid)
		{
			Rows = new SelectedRowsCollection(grid);
		}

		public SelectedRowsCollection Rows { get; }
	}

	public partial class UltraGridRow
	{
		public bool HiddenResolved => !IsVisible;
	}

	public abstract partial class UltraGridBase
	{
		partial void OnDataBound() => OnLayoutInitialized();

		internal virtual void OnLayoutInitialized() { }
	}

	public partial class UltraGrid
	{
		private Selected _selectedObject;

		public event InitializeLayoutEventHandler InitializeLayout;
		public event CancelableCellEventHandler BeforeCellActivate;
		public event CellEventHandler AfterCellUpdate;
		public event AfterSelectChangeEventHandler AfterSelectChange;

		public Selected Selected => _selectedObject ?? (_selectedObject = new Selected(this));

		internal override void OnLayoutInitialized()
		{
			InitializeLayout?.Invoke(this, new InitializeLayoutEventArgs(DisplayLayout));
		}

		partial void OnCellUpdated(UltraGridCell cell) => AfterCellUpdate?.Invoke(this, new CellEventArgs(cell));

		partial void OnViewCreated()
		{
			_view.CellEnter += (s, e) =>
			{
				UltraGridCell cell = _building ? null : CellAt(e.RowIndex, e.ColumnIndex);
				// The handler cannot stop the activation: Cancel is never read after the call,
				// where Infragistics keeps a cancelled cell from becoming active.
				if (cell != null)
					BeforeCellActivate?.Invoke(this, new CancelableCellEventArgs(cell));
			};
			_view.SelectionChanged += (s, e) =>
			{
				if (_building)
					return;
				// Each change, also one of selected cells only, is reported with the row type,
				// where Infragistics passes the type of the objects whose selection changed.
				AfterSelectChange?.Invoke(this, new AfterSelectChangeEventArgs(typeof(UltraGridRow)));
			};
		}

		/// <summary>A row is selected when its row or one of its cells is selected in the view.</summary>
		internal bool IsSelected(UltraGridRow row)
		{
			DataGridViewRow viewRow = ViewRow(row);
			return viewRow != null && (viewRow.Selected || viewRow.Cells.Cast<DataGridViewCell>().Any(c => c.Selected));
		}

		internal void ClearSelection()
		{
			_view.ClearSelection();
			AfterSelectChange?.Invoke(this, new AfterSelectChangeEventArgs(typeof(UltraGridRow)));
		}
	}
}

namespace Infragistics.Win.UltraWinGrid
{
	public partial class UltraGridBand
	{
		private SortedColumnsCollection _sortedColumns;
	}

	/// <summary>The band's sort columns, in sort order.</summary>
	public partial class SortedColumnsCollection : List<UltraGridColumn>
	{
		private readonly UltraGridBand _band;

		internal SortedColumnsCollection(UltraGridBand band)
		{
			_band = band;
		}

		public void Add(string key, bool descending)
		{
			UltraGridColumn column = _band.Columns.FirstOrDefault(c => c.Key == key);
			if (column != null)
				column.SortIndicator = descending ? SortIndicator.Descending : SortIndicator.Ascending;
		}

		public new void Clear()
		{
			foreach (UltraGridColumn column in ToArray())
				column.SortIndicator = SortIndicator.None;
		}
	}
}
