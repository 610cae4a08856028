// Stand-in for the Infragistics value list (Infragistics.Win.ValueList): its sort order; setting it sorts the items.
using System;

namespace Infragistics.Win
{
	public partial class ValueList
	{
		private ValueListSortStyle _sortStyle;

		public ValueListSortStyle SortStyle
		{
			get { return _sortStyle; }
			set
			{
				_sortStyle = value;
				ValueListItems.Sort(value);
			}
		}
	}

	public partial class ValueListItemsCollection
	{
		internal void Sort(ValueListSortStyle style)
		{
			if (style != ValueListSortStyle.None)
				_items.Sort((a, b) => (style == ValueListSortStyle.Descending ? -1 : 1) * string.Compare(a.DisplayText, b.DisplayText, StringComparison.CurrentCulture));
		}
	}
}
