// Stand-in for the Infragistics grid rows and cells (Infragistics.Win.UltraWinGrid: rows, cells, child bands), reading and writing the bound list objects.
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Globalization;
using System.Linq;

namespace Infragistics.Win.UltraWinGrid
{
	public partial class RowsCollection : IEnumerable<UltraGridRow>
	{
		private List<UltraGridRow> _rows = new List<UltraGridRow>();
		private readonly IList _list;

		internal RowsCollection(UltraGridBand band, IList list, UltraGridRow parentRow)
		{
			Band = band;
			_list = list;
			ParentRow = parentRow;
			if (band != null)
				band.RowCollections.Add(this);
			if (list is IBindingList bindingList)
				bindingList.ListChanged += List_ListChanged;
			Sync();
			Sort();
		}

		public UltraGridBand Band { get; }
		public UltraGridRow ParentRow { get; }
		public int Count => _rows.Count;
		public UltraGridRow this[int index] => _rows[index];
		public UltraGridRow[] All => _rows.ToArray();
		public int VisibleRowCount => _rows.Count(r => r.IsVisible);
		public RowEnumerator GetEnumerator() => new RowEnumerator(_rows.ToArray());
		IEnumerator<UltraGridRow> IEnumerable<UltraGridRow>.GetEnumerator() => GetEnumerator();
		IEnumerator IEnumerable.GetEnumerator() => GetEnumerator();

		internal IList List => _list;

		internal void Detach()
		{
			if (_list is IBindingList bindingList)
				bindingList.ListChanged -= List_ListChanged;
			foreach (UltraGridRow row in _rows)
				row.IsBound = false;
		}

		private void List_ListChanged(object sender, ListChangedEventArgs e)
		{
			if (e.ListChangedType != ListChangedType.ItemChanged)
				Sync();
			Band.Layout.Grid.InvalidateView();
		}

		/// <summary>Keeps the rows in step with the list: rows still in it stay where they are, new items are added at the end.</summary>
		internal void Sync()
		{
			if (Band == null)
				return;
			Dictionary<object, object> items = new Dictionary<object, object>();
			List<object> order = new List<object>();
			if (_list != null)
			{
				for (int i = 0; i < _list.Count; i++)
				{
					object item = _list[i];
					object key = KeyOf(item);
					if (key != null && !items.ContainsKey(key))
					{
						items.Add(key, item);
						order.Add(key);
					}
				}
			}
			List<UltraGridRow> rows = new List<UltraGridRow>();
			HashSet<object> kept = new HashSet<object>();
			foreach (UltraGridRow row in _rows)
			{
				object item;
				if (items.TryGetValue(row.Key, out item))
				{
					row.ListObject = item;
					rows.Add(row);
					kept.Add(row.Key);
				}
				else
					row.IsBound = false;
			}
			foreach (object key in order)
			{
				if (!kept.Contains(key))
				{
					UltraGridRow row = new UltraGridRow(this, items[key], key);
					rows.Add(row);
					Band.Layout.Grid.RowCreated(row);
				}
			}
			_rows = rows;
			Reindex();
		}

		private static object KeyOf(object item)
		{
			if (item is DataRowView view)
				return view.Row;
			return item;
		}

		/// <summary>Stable sort on the band's sorted columns (rows with equal keys keep their order).</summary>
		internal void Sort()
		{
			List<UltraGridColumn> columns = Band?.SortedColumns;
			if (columns == null || columns.Count == 0)
				return;
			List<KeyValuePair<UltraGridRow, int>> indexed = _rows.Select((r, i) => new KeyValuePair<UltraGridRow, int>(r, i)).ToList();
			indexed.Sort((a, b) =>
			{
				foreach (UltraGridColumn column in columns)
				{
					int c = Compare(a.Key.Cells[column].Value, b.Key.Cells[column].Value);
					if (c != 0)
						return column.SortIndicator == SortIndicator.Descending ? -c : c;
				}
				return a.Value.CompareTo(b.Value);
			});
			_rows = indexed.Select(p => p.Key).ToList();
			Reindex();
		}

		internal static int Compare(object a, object b)
		{
			bool aNull = a == null || a is DBNull, bNull = b == null || b is DBNull;
			if (aNull || bNull)
				return aNull == bNull ? 0 : aNull ? -1 : 1;
			if (a.GetType() == b.GetType() && a is IComparable comparable)
				return comparable.CompareTo(b);
			return string.Compare(a.ToString(), b.ToString(), StringComparison.CurrentCulture);
		}

		private void Reindex()
		{
			for (int i = 0; i < _rows.Count; i++)
				_rows[i].Index = i;
		}

		internal void Remove(UltraGridRow row)
		{
			if (row.ListObject is DataRowView view)
				view.Delete();
			else if (_list != null && !_list.IsFixedSize && !_list.IsReadOnly)
				_list.Remove(row.ListObject);
			Sync();
		}
	}

	public partial class RowEnumerator : IEnumerator<UltraGridRow>
	{
		private readonly UltraGridRow[] _rows;
		private int _position = -1;
		internal RowEnumerator(UltraGridRow[] rows) { _rows = rows; }
		public UltraGridRow Current => _rows[_position];
		object IEnumerator.Current => Current;
		public bool MoveNext() => ++_position < _rows.Length;
		public void Reset() => _position = -1;
		public void Dispose() { }
	}

	public partial class UltraGridRow
	{
		private Appearance _appearance;
		private Activation _activation;
		private bool _hidden;
		private CellsCollection _cells;
		private ChildBandsCollection _childBands;

		internal UltraGridRow(RowsCollection parentCollection, object listObject, object key)
		{
			ParentCollection = parentCollection;
			ListObject = listObject;
			Key = key;
			IsBound = true;
		}

		internal RowsCollection ParentCollection { get; }
		internal object Key { get; }
		internal bool IsBound { get; set; }
		internal bool IsVisible => !_hidden && !IsFilteredOut;
		public object ListObject { get; internal set; }
		public UltraGridBand Band => ParentCollection.Band;
		public UltraGridRow ParentRow => ParentCollection.ParentRow;
		public int Index { get; internal set; }
		public int Height { get; set; } = 20;
		public bool IsDeleted => !IsBound;
		public CellsCollection Cells => _cells ?? (_cells = new CellsCollection(this));
		public bool HasChild() => ChildBands.Any(b => b.Rows.Count > 0);

		public int VisibleIndex
		{
			get
			{
				if (!IsBound || !IsVisible)
					return -1;
				int index = 0;
				foreach (UltraGridRow row in ParentCollection.All)
				{
					if (row == this)
						return index;
					if (row.IsVisible)
						index++;
				}
				return -1;
			}
		}

		public Appearance Appearance
		{
			get
			{
				if (_appearance == null)
					_appearance = new Appearance { Changed = Band.Layout.Grid.InvalidateView };
				return _appearance;
			}
			set { _appearance = value; Band.Layout.Grid.InvalidateView(); }
		}

		internal bool HasAppearance => _appearance != null;

		public Activation Activation { get { return _activation; } set { _activation = value; Band.Layout.Grid.InvalidateView(); } }
		public bool Hidden { get { return _hidden; } set { _hidden = value; Band.Layout.Grid.InvalidateView(); } }

		public bool IsFilteredOut
		{
			get
			{
				if (!Band.HasFilters)
					return false;
				foreach (ColumnFilter filter in Band.ColumnFilters)
					if (!filter.Passes(this))
						return true;
				return false;
			}
		}

		public ChildBandsCollection ChildBands => _childBands ?? (_childBands = new ChildBandsCollection(this));

		public object GetCellValue(UltraGridColumn column) => Cells[column].Value;

		public bool Delete() => Delete(true);

		public bool Delete(bool displayPrompt) => Band.Layout.Grid.DeleteRows(new[] { this }, displayPrompt);

		public bool Activate()
		{
			if (Band.Layout.Grid is UltraGrid grid)
			{
				grid.ActiveRow = this;
				return grid.ActiveRow == this;
			}
			return false;
		}

		public void Refresh() => Band.Layout.Grid.InvalidateView();
	}

	public partial class CellsCollection : IEnumerable<UltraGridCell>
	{
		private readonly Dictionary<UltraGridColumn, UltraGridCell> _cells = new Dictionary<UltraGridColumn, UltraGridCell>();
		internal CellsCollection(UltraGridRow row) { Row = row; }

		public UltraGridRow Row { get; }
		public int Count => Row.Band.Columns.Count;
		public UltraGridCell this[int index] => this[Row.Band.Columns[index]];
		public UltraGridCell this[string key] => this[Row.Band.Columns[key]];

		public UltraGridCell this[UltraGridColumn column]
		{
			get
			{
				UltraGridCell cell;
				if (!_cells.TryGetValue(column, out cell))
					_cells.Add(column, cell = new UltraGridCell(Row, column));
				return cell;
			}
		}

		public bool Exists(string key) => Row.Band.Columns.Exists(key);
		public IEnumerator<UltraGridCell> GetEnumerator() => Row.Band.Columns.Select(c => this[c]).GetEnumerator();
		IEnumerator IEnumerable.GetEnumerator() => GetEnumerator();
	}

	public partial class UltraGridCell
	{
		private Activation _activation;
		private bool _hidden;
		private Appearance _appearance;

		internal UltraGridCell(UltraGridRow row, UltraGridColumn column)
		{
			Row = row;
			Column = column;
		}

		public UltraGridRow Row { get; }
		public UltraGridColumn Column { get; }
		public UltraGridBand Band => Column.Band;
		public Activation Activation { get { return _activation; } set { _activation = value; Column.Band.Layout.Grid.InvalidateView(); } }
		public bool Hidden { get { return _hidden; } set { _hidden = value; Column.Band.Layout.Grid.InvalidateView(); } }

		public Appearance Appearance
		{
			get
			{
				if (_appearance == null)
					_appearance = new Appearance { Changed = Band.Layout.Grid.InvalidateView };
				return _appearance;
			}
			set { _appearance = value; Band.Layout.Grid.InvalidateView(); }
		}

		internal bool HasAppearance => _appearance != null;

		/// <summary>The most restrictive of the row's, the column's and the cell's own activation.</summary>
		internal Activation ActivationResolved => (Activation)Math.Max((int)_activation, Math.Max((int)Row.Activation, (int)Column.CellActivation));

		public object Value
		{
			get { return Column.GetValue(Row.ListObject); }
			set { SetValue(value, false); }
		}

		/// <summary>
		/// The undo flag is ignored in this stub, and the value is written straight to the list
		/// object. The Infragistics grid records the change on its undo stack when the flag is
		/// true.
		/// </summary>
		public void SetValue(object value, bool storeInUndoStatck)
		{
			UltraGridBase grid = Band.Layout.Grid;
			grid.DiscardEdit(this);
			Column.SetValue(Row.ListObject, value);
			grid.InvalidateView();
		}

		/// <summary>The editor's text while the cell is being edited; otherwise the value's text (the value list's text where there is one).</summary>
		public string Text
		{
			get
			{
				string editText = Band.Layout.Grid.EditText(this);
				if (editText != null)
					return editText;
				object value = Value;
				if (Column.ValueList != null)
				{
					int index = -1;
					string text = Column.ValueList.GetText(value, ref index);
					if (index >= 0)
						return text ?? "";
				}
				if (value == null || value is DBNull)
					return "";
				if (value is IFormattable formattable && !string.IsNullOrEmpty(Column.Format))
					return formattable.ToString(Column.Format, CultureInfo.CurrentCulture);
				return Convert.ToString(value, CultureInfo.CurrentCulture);
			}
		}

		public bool Activate()
		{
			if (Band.Layout.Grid is UltraGrid grid)
			{
				grid.ActiveCell = this;
				return grid.ActiveCell == this;
			}
			return false;
		}

		public override string ToString() => Text;
	}

	public partial class ChildBandsCollection : IEnumerable<UltraGridChildBand>
	{
		private readonly List<UltraGridChildBand> _bands = new List<UltraGridChildBand>();

		internal ChildBandsCollection(UltraGridRow row)
		{
			foreach (UltraGridBand band in row.Band.Layout.Bands)
				if (band.ParentBand == row.Band)
					_bands.Add(new UltraGridChildBand(band, row));
		}

		public int Count => _bands.Count;
		public UltraGridChildBand this[int index] => _bands[index];
		public UltraGridChildBand this[string key] => _bands.First(b => b.Band.Key == key);
		public UltraGridChildBand this[UltraGridBand band] => _bands.First(b => b.Band == band);
		public IEnumerator<UltraGridChildBand> GetEnumerator() => _bands.GetEnumerator();
		IEnumerator IEnumerable.GetEnumerator() => GetEnumerator();
	}

	public partial class UltraGridChildBand
	{
		private RowsCollection _rows;

		internal UltraGridChildBand(UltraGridBand band, UltraGridRow parentRow)
		{
			Band = band;
			ParentRow = parentRow;
		}

		public UltraGridBand Band { get; }
		public UltraGridRow ParentRow { get; }
		public RowsCollection Rows => _rows ?? (_rows = new RowsCollection(Band, Band.ParentDescriptor.GetValue(ParentRow.ListObject) as IList, ParentRow));
		public string Key => Band.Key;
	}
}
