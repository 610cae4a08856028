// Stand-in for the Infragistics grid base (Infragistics.Win.UltraWinGrid.UltraGridBase): binds a DataSet/DataTable/DataView/list and builds bands, columns and rows at once.
using System;
using System.Collections;
using System.ComponentModel;
using System.Data;
using System.Linq;
using System.Windows.Forms;

namespace Infragistics.Win.UltraWinGrid
{
	public abstract partial class UltraGridBase : Control, ISupportInitialize
	{
		private object _dataSource;
		private string _dataMember = "";
		private bool _initializing;
		private RowsCollection _rows;
		private DataTable _boundTable;

		protected UltraGridBase()
		{
			DisplayLayout = new UltraGridLayout(this);
			DisplayLayout.Bands.Add(new UltraGridBand(DisplayLayout, "", null, null));
			_rows = new RowsCollection(null, null, null);
		}

		public UltraGridLayout DisplayLayout { get; }
		public RowsCollection Rows => _rows;

		public object DataSource
		{
			get { return _dataSource; }
			set { SetDataBinding(value, _dataMember); }
		}

		public string DataMember
		{
			get { return _dataMember; }
			set { SetDataBinding(_dataSource, value); }
		}

		public void SetDataBinding(object dataSource, string dataMember) => SetDataBinding(dataSource, dataMember, false);

		/// <summary>
		/// The hideNewColumns argument is ignored in this stub. Columns are rebuilt from the source
		/// whether it is true or false. In the Infragistics grid, passing true hides the columns
		/// that the data source has but the existing layout does not.
		/// </summary>
		public void SetDataBinding(object dataSource, string dataMember, bool hideNewColumns)
		{
			bool sameSource = ReferenceEquals(dataSource, _dataSource) && (dataMember ?? "") == _dataMember && _rows.Band != null;
			_dataSource = dataSource;
			_dataMember = dataMember ?? "";
			if (!_initializing)
				Bind(sameSource);
		}

		public void BeginInit() => _initializing = true;

		public void EndInit()
		{
			_initializing = false;
			if (_dataSource != null && _rows.Band == null)
				Bind(false);
		}

		/// <summary>Builds band 0 from the bound list and a child band for each child relation (list property) below it; the same source again keeps the layout and re-reads the rows.</summary>
		private void Bind(bool keepLayout)
		{
			object source = _dataSource;
			string member = _dataMember;
			if (source is DataSet dataSet)
			{
				DataTable table = string.IsNullOrEmpty(member) ? (dataSet.Tables.Count > 0 ? dataSet.Tables[0] : null) : dataSet.Tables[member];
				source = table?.DefaultView;
				member = "";
			}
			IList list = source == null ? null : ListBindingHelper.GetList(source, member) as IList;
			PropertyDescriptorCollection properties = list == null ? null : ListBindingHelper.GetListItemProperties(list);
			keepLayout = keepLayout && list != null && list == _rows.List && properties.Cast<PropertyDescriptor>().Where(p => !typeof(IList).IsAssignableFrom(p.PropertyType)).Select(p => p.Name)
				.SequenceEqual(DisplayLayout.Bands[0].Columns.Select(c => c.Key));
			DetachRows();
			if (!keepLayout)
			{
				DisplayLayout.Bands.Clear();
				if (list != null)
					AddBand(BandKey(list, member), null, null, properties, list);
				else
					DisplayLayout.Bands.Add(new UltraGridBand(DisplayLayout, "", null, null));
			}
			_rows = new RowsCollection(list == null ? null : DisplayLayout.Bands[0], list, null);
			_boundTable = (list as DataView)?.Table;
			if (_boundTable != null)
				_boundTable.Columns.CollectionChanged += BoundColumnsChanged;
			OnDataBound();
			InvalidateView();
		}

		/// <summary>A column added to the bound table after binding becomes a column of band 0.</summary>
		private void BoundColumnsChanged(object sender, CollectionChangeEventArgs e)
		{
			if (e.Action != CollectionChangeAction.Add || !(e.Element is DataColumn column) || _rows.List == null || DisplayLayout.Bands[0].Columns.Exists(column.ColumnName))
				return;
			PropertyDescriptor property = ListBindingHelper.GetListItemProperties(_rows.List)[column.ColumnName];
			if (property == null)
				return;
			UltraGridColumn added = new UltraGridColumn(DisplayLayout.Bands[0], column.ColumnName, property);
			added.Header.Caption = column.Caption;
			DisplayLayout.Bands[0].Columns.Add(added);
			InvalidateView();
		}

		private static string BandKey(IList list, string member)
		{
			if (list is DataView view)
				return view.Table.TableName;
			return string.IsNullOrEmpty(member) ? "List" : member;
		}

		private void AddBand(string key, UltraGridBand parent, PropertyDescriptor parentDescriptor, PropertyDescriptorCollection properties, IList list)
		{
			UltraGridBand band = new UltraGridBand(DisplayLayout, key, parent, parentDescriptor);
			DisplayLayout.Bands.Add(band);
			Type itemType = ListBindingHelper.GetListItemType(list);
			if (itemType != null && (itemType.IsPrimitive || itemType == typeof(string) || itemType == typeof(decimal) || itemType == typeof(DateTime)))
			{
				band.Columns.Add(new UltraGridColumn(band, "Value", null));
				return;
			}
			foreach (PropertyDescriptor property in properties)
			{
				if (typeof(IList).IsAssignableFrom(property.PropertyType))
					continue;
				band.Columns.Add(new UltraGridColumn(band, property.Name, property));
				if (list is DataView view && view.Table.Columns.Contains(property.Name))
					band.Columns[band.Columns.Count - 1].Header.Caption = view.Table.Columns[property.Name].Caption;
			}
			// Child bands stop below any parent band whose index is 8 or more, which is a fixed
			// limit in this stub. In the Infragistics grid, the layout's MaxBandDepth property
			// sets how deep the bands go.
			if (parent != null && parent.Index >= 8)
				return;
			foreach (PropertyDescriptor property in properties)
			{
				if (!typeof(IList).IsAssignableFrom(property.PropertyType) || !(list is ITypedList typedList))
					continue;
				PropertyDescriptorCollection childProperties = typedList.GetItemProperties(new[] { property });
				IList childList = list is DataView parentView && parentView.Table.ChildRelations.Contains(property.Name)
					? parentView.Table.ChildRelations[property.Name].ChildTable.DefaultView
					: list;
				AddBand(property.Name, band, property, childProperties, childList);
			}
		}

		/// <summary>Deletes the rows from their lists after BeforeRowsDeleted (which may cancel, or turn off the prompt shown when the grid is on screen).</summary>
		internal bool DeleteRows(UltraGridRow[] rows, bool displayPrompt)
		{
			BeforeRowsDeletedEventArgs e = new BeforeRowsDeletedEventArgs(rows, displayPrompt);
			OnBeforeRowsDeleted(e);
			if (e.Cancel)
				return false;
			if (e.DisplayPromptMsg && Visible && IsHandleCreated
				&& MessageBox.Show(this, "You have selected " + rows.Length + " row(s) for deletion.\nChoose Yes to delete the row(s) or No to exit.", "Delete Rows", MessageBoxButtons.YesNo, MessageBoxIcon.Question) != DialogResult.Yes)
				return false;
			foreach (UltraGridRow row in rows)
				if (row.IsBound)
					row.ParentCollection.Remove(row);
			OnAfterRowsDeleted(EventArgs.Empty);
			InvalidateView();
			return true;
		}

		private void DetachRows()
		{
			if (_boundTable != null)
				_boundTable.Columns.CollectionChanged -= BoundColumnsChanged;
			_boundTable = null;
			foreach (UltraGridBand band in DisplayLayout.Bands)
			{
				foreach (RowsCollection rows in band.RowCollections)
					rows.Detach();
				band.RowCollections.Clear();
			}
			_rows.Detach();
		}

		protected override void Dispose(bool disposing)
		{
			if (disposing)
				DetachRows();
			base.Dispose(disposing);
		}

		internal void RowCreated(UltraGridRow row) => OnRowInitialized(row);

		protected virtual void OnBeforeRowsDeleted(BeforeRowsDeletedEventArgs e) { }
		protected virtual void OnAfterRowsDeleted(EventArgs e) { }
		internal virtual void InvalidateView() { }
		internal virtual string EditText(UltraGridCell cell) => null;
		internal virtual void DiscardEdit(UltraGridCell cell) { }

		partial void OnRowInitialized(UltraGridRow row);
		partial void OnDataBound();
	}
}
