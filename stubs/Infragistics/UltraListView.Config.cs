// Stand-in for the Infragistics list view (Infragistics.Win.UltraWinListView.UltraListView), built on a Windows Forms ListView.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;

namespace Infragistics.Win.UltraWinListView
{
	public partial class UltraListView : ListView
	{
		public UltraListView()
		{
			View = View.Details;
			FullRowSelect = true;
			HideSelection = false;
			MultiSelect = false;
			// Only this one column is made, so sub item values are kept on each item but the
			// ListView shows just the main text, unlike the Infragistics list view, which can show
			// sub item columns.
			Columns.Add("Value", 300);
		}

		public new UltraListViewItemsCollection Items => new UltraListViewItemsCollection(base.Items);

		public new UltraListViewSelectedItemsCollection SelectedItems => new UltraListViewSelectedItemsCollection(this);

		public UltraListViewDetailsViewSettings ViewSettingsDetails { get; } = new UltraListViewDetailsViewSettings();

		public new event ItemSelectionChangedEventHandler ItemSelectionChanged;

		protected override void OnSelectedIndexChanged(EventArgs e)
		{
			base.OnSelectedIndexChanged(e);
			ItemSelectionChanged?.Invoke(this, new ItemSelectionChangedEventArgs(SelectedItems));
		}

		internal IEnumerable<UltraListViewItem> Selected => base.Items.Cast<UltraListViewItem>().Where(i => i.Selected);
	}

	public partial class UltraListViewDetailsViewSettings
	{
		/// <summary>
		/// ImageSize is only stored in this stub; no item draws an image.
		/// </summary>
		public Size ImageSize { get; set; }
	}

	public partial class UltraListViewItem : ListViewItem
	{
		public UltraListViewItem(object value, object[] subItemValues) : base(Convert.ToString(value))
		{
			Value = value;
			if (subItemValues != null)
				foreach (object subItem in subItemValues)
					SubItems.Add(Convert.ToString(subItem));
		}

		public object Value { get; }
	}

	public partial class UltraListViewItemsCollection : IEnumerable<UltraListViewItem>
	{
		private readonly ListView.ListViewItemCollection _items;
		public UltraListViewItemsCollection(ListView.ListViewItemCollection items) { _items = items; }
		public int Count => _items.Count;
		public UltraListViewItem this[int index] => (UltraListViewItem)_items[index];
		public void Add(UltraListViewItem item) { _items.Add(item); }
		public void Insert(int index, UltraListViewItem item) { _items.Insert(index, item); }
		public void Remove(UltraListViewItem item) { _items.Remove(item); }
		public int IndexOf(UltraListViewItem item) => _items.IndexOf(item);
		public void Clear() { _items.Clear(); }
		public IEnumerator<UltraListViewItem> GetEnumerator() => _items.Cast<UltraListViewItem>().GetEnumerator();
		IEnumerator IEnumerable.GetEnumerator() => GetEnumerator();
	}

	public partial class UltraListViewSelectedItemsCollection : IEnumerable<UltraListViewItem>
	{
		private readonly UltraListView _owner;
		public UltraListViewSelectedItemsCollection(UltraListView owner) { _owner = owner; }
		public int Count => _owner.Selected.Count();
		public UltraListViewItem this[int index] => _owner.Selected.ElementAt(index);
		public void Add(UltraListViewItem item) { item.Selected = true; }
		public void Clear() { foreach (UltraListViewItem item in _owner.Selected.ToList()) item.Selected = false; }
		public IEnumerator<UltraListViewItem> GetEnumerator() => _owner.Selected.GetEnumerator();
		IEnumerator IEnumerable.GetEnumerator() => GetEnumerator();
	}

	public delegate void ItemSelectionChangedEventHandler(object sender, ItemSelectionChangedEventArgs e);

	public partial class ItemSelectionChangedEventArgs : EventArgs
	{
		public ItemSelectionChangedEventArgs(UltraListViewSelectedItemsCollection selectedItems) { SelectedItems = selectedItems; }
		public UltraListViewSelectedItemsCollection SelectedItems { get; }
	}
}
