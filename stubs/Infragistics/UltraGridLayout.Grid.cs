// Stand-in for the Infragistics grid layout (Infragistics.Win.UltraWinGrid: UltraGridLayout, bands, columns, headers).
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;

namespace Infragistics.Win.UltraWinGrid
{
	public partial class UltraGridLayout
	{
		internal UltraGridLayout(UltraGridBase grid)
		{
			Grid = grid;
			Bands = new BandsCollection(this);
		}

		internal UltraGridBase Grid { get; }
		/// <summary>
		/// In this stub the layout's appearance, border, caption, group-by box, scroll-region,
		/// scroll and view-style settings are only stored values with no effect of their own,
		/// whereas Infragistics uses them to draw and lay out the grid.
		/// </summary>
		public Appearance Appearance { get; set; } = new Appearance();
		public UIElementBorderStyle BorderStyle { get; set; }
		public DefaultableBoolean CaptionVisible { get; set; }
		public GroupByBox GroupByBox { get; } = new GroupByBox();
		public int MaxColScrollRegions { get; set; }
		public int MaxRowScrollRegions { get; set; }
		public UltraGridOverride Override { get; } = new UltraGridOverride();
		public ScrollBounds ScrollBounds { get; set; }
		public ScrollStyle ScrollStyle { get; set; }
		public ViewStyleBand ViewStyleBand { get; set; }
		public BandsCollection Bands { get; }
		public int InterBandSpacing { get; set; } = 10;

		private AutoFitStyle _autoFitStyle;
		public AutoFitStyle AutoFitStyle
		{
			get { return _autoFitStyle; }
			set { _autoFitStyle = value; Grid.InvalidateView(); }
		}

		public void PerformAutoResizeColumns(bool sizeHiddenColumns, PerformAutoSizeType autoSizeType)
		{
			foreach (UltraGridBand band in Bands)
				foreach (UltraGridColumn column in band.Columns)
					if (sizeHiddenColumns || !column.Hidden)
						column.PerformAutoResize(autoSizeType);
		}
	}

	public partial class UltraGridOverride
	{
		/// <summary>
		/// These override appearances, borders, padding, click actions, header style and row
		/// selectors are likewise only stored here, while Infragistics applies them to the grid's
		/// cells, rows and headers.
		/// </summary>
		public Appearance ActiveCellAppearance { get; set; }
		public Appearance ActiveRowAppearance { get; set; }
		public Appearance CardAreaAppearance { get; set; }
		public Appearance CellAppearance { get; set; }
		public Appearance GroupByRowAppearance { get; set; }
		public Appearance HeaderAppearance { get; set; }
		public Appearance RowAppearance { get; set; }
		public Appearance TemplateAddRowAppearance { get; set; }
		public UIElementBorderStyle BorderStyleCell { get; set; }
		public UIElementBorderStyle BorderStyleRow { get; set; }
		public CellClickAction CellClickAction { get; set; }
		public int CellPadding { get; set; }
		public HeaderClickAction HeaderClickAction { get; set; }
		public HeaderStyle HeaderStyle { get; set; }
		public DefaultableBoolean RowSelectors { get; set; }
	}

	public partial class GroupByBox
	{
		public Appearance Appearance { get; set; }
		public Appearance BandLabelAppearance { get; set; }
		public Appearance PromptAppearance { get; set; }
		public UIElementBorderStyle BorderStyle { get; set; }
		public bool Hidden { get; set; }
		public GroupByBoxStyle Style { get; set; }
	}

	public partial class HeaderBase
	{
		public string Caption { get; set; }
		/// <summary>
		/// The header height here is a fixed stored 20, and SizeResolved only pairs it with the
		/// stored Width, whereas Infragistics resolves the header's size from the layout.
		/// </summary>
		public int Height { get; set; } = 20;
		public Size SizeResolved => new Size(Width, Height);
		internal int Width { get; set; }
	}

	public partial class BandsCollection : IEnumerable<UltraGridBand>
	{
		private readonly List<UltraGridBand> _bands = new List<UltraGridBand>();
		internal BandsCollection(UltraGridLayout layout) { Layout = layout; }

		public UltraGridLayout Layout { get; }
		public int Count => _bands.Count;
		public UltraGridBand this[int index] => _bands[index];
		public UltraGridBand this[string key] => _bands.First(b => b.Key == key);
		public bool Exists(string key) => _bands.Any(b => b.Key == key);
		internal void Clear() => _bands.Clear();
		internal void Add(UltraGridBand band) { band.Index = _bands.Count; _bands.Add(band); }
		public IEnumerator<UltraGridBand> GetEnumerator() => _bands.GetEnumerator();
		IEnumerator IEnumerable.GetEnumerator() => GetEnumerator();
	}

	public partial class UltraGridBand
	{
		public SortedColumnsCollection SortedColumns => _sortedColumns ?? (_sortedColumns = new SortedColumnsCollection(this));
		internal readonly List<RowsCollection> RowCollections = new List<RowsCollection>();
		private ColumnFiltersCollection _columnFilters;

		internal UltraGridBand(UltraGridLayout layout, string key, UltraGridBand parentBand, PropertyDescriptor parentDescriptor)
		{
			Layout = layout;
			Key = key;
			ParentBand = parentBand;
			ParentDescriptor = parentDescriptor;
			Columns = new ColumnsCollection(this);
		}

		public UltraGridLayout Layout { get; }
		public string Key { get; }
		public int Index { get; internal set; }
		public UltraGridBand ParentBand { get; }
		internal PropertyDescriptor ParentDescriptor { get; }
		public ColumnsCollection Columns { get; }
		public HeaderBase Header { get; } = new HeaderBase();
		public bool HeaderVisible { get; set; }
		public bool ColHeadersVisible { get; set; } = true;
		public bool Hidden { get; set; }
		public ColumnFiltersCollection ColumnFilters => _columnFilters ?? (_columnFilters = new ColumnFiltersCollection(this));
		internal bool HasFilters => _columnFilters != null && _columnFilters.Any(f => f.FilterConditions.Count > 0);

		internal void Resort()
		{
			foreach (RowsCollection rows in RowCollections)
				rows.Sort();
			Layout.Grid.InvalidateView();
		}

		public override string ToString() => Key;
	}

	public partial class ColumnsCollection : IEnumerable<UltraGridColumn>
	{
		private readonly List<UltraGridColumn> _columns = new List<UltraGridColumn>();
		internal ColumnsCollection(UltraGridBand band) { Band = band; }

		public UltraGridBand Band { get; }
		public int Count => _columns.Count;
		public UltraGridColumn this[int index] => _columns[index];

		public UltraGridColumn this[string key]
		{
			get
			{
				UltraGridColumn column = _columns.FirstOrDefault(c => c.Key == key) ?? _columns.FirstOrDefault(c => string.Equals(c.Key, key, StringComparison.OrdinalIgnoreCase));
				if (column == null)
					throw new ArgumentException("Key not found: " + key, "key");
				return column;
			}
		}

		public bool Exists(string key) => _columns.Any(c => string.Equals(c.Key, key, StringComparison.OrdinalIgnoreCase));
		internal void Add(UltraGridColumn column) { column.Index = _columns.Count; _columns.Add(column); }
		public IEnumerator<UltraGridColumn> GetEnumerator() => _columns.GetEnumerator();
		IEnumerator IEnumerable.GetEnumerator() => GetEnumerator();
	}

	public partial class UltraGridColumn
	{
		private bool _hidden;
		private ColumnStyle _style;
		private IValueList _valueList;
		private Activation _cellActivation;
		private SortIndicator _sortIndicator;
		private int _width;

		internal UltraGridColumn(UltraGridBand band, string key, PropertyDescriptor descriptor)
		{
			Band = band;
			Key = key;
			Descriptor = descriptor;
			Header.Caption = key;
		}

		public UltraGridBand Band { get; }
		public string Key { get; set; }
		public int Index { get; internal set; }
		// Null for a list of plain values, whose one column holds the item itself.
		internal PropertyDescriptor Descriptor { get; }
		// An unbound column (no descriptor) keeps the type it is given.
		private Type _dataType;
		public Type DataType { get { return Descriptor?.PropertyType ?? _dataType ?? typeof(object); } set { _dataType = value; } }
		public HeaderBase Header { get; } = new HeaderBase();
		public ColumnAutoSizeMode AutoSizeMode { get; set; }
		public string Format { get; set; }

		public bool Hidden { get { return _hidden; } set { _hidden = value; Changed(); } }
		public ColumnStyle Style { get { return _style; } set { _style = value; Changed(); } }
		public IValueList ValueList { get { return _valueList; } set { _valueList = value; Changed(); } }
		public Activation CellActivation { get { return _cellActivation; } set { _cellActivation = value; Changed(); } }
		public int Width { get { return _width; } set { _width = value; Header.Width = value; Changed(); } }

		public SortIndicator SortIndicator
		{
			get { return _sortIndicator; }
			set
			{
				_sortIndicator = value;
				Band.SortedColumns.Remove(this);
				if (value == SortIndicator.Ascending || value == SortIndicator.Descending)
					Band.SortedColumns.Add(this);
				Band.Resort();
			}
		}

		internal bool IsButton => _style == ColumnStyle.Button || _style == ColumnStyle.EditButton;
		internal bool IsCheckBox => _style == ColumnStyle.CheckBox || _style == ColumnStyle.TriStateCheckBox || (_style == ColumnStyle.Default && _valueList == null && DataType == typeof(bool));

		public void PerformAutoResize() => PerformAutoResize(PerformAutoSizeType.VisibleRows);

		public void PerformAutoResize(PerformAutoSizeType autoSizeType)
		{
			Font font = Band.Layout.Grid.Font;
			int width = TextRenderer.MeasureText(Header.Caption ?? Key, font).Width;
			foreach (RowsCollection rows in Band.RowCollections)
				foreach (UltraGridRow row in rows)
					if (autoSizeType == PerformAutoSizeType.AllRowsInBand || row.VisibleIndex >= 0)
						width = Math.Max(width, TextRenderer.MeasureText(row.Cells[this].Text, font).Width);
			Width = width + (IsCheckBox ? 8 : _valueList != null ? 28 : 12);
		}

		internal object GetValue(object listObject)
		{
			if (Descriptor == null)
				return listObject;
			return Descriptor.GetValue(listObject) ?? DBNull.Value;
		}

		internal void SetValue(object listObject, object value)
		{
			if (listObject is System.Data.DataRowView view)
				view.Row[Key] = value ?? DBNull.Value;
			else if (Descriptor != null)
				Descriptor.SetValue(listObject, value is DBNull ? null : value);
		}

		private void Changed() => Band.Layout.Grid.InvalidateView();

		public override string ToString() => Key;
	}
}
