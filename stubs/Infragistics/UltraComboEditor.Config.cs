// Stand-in for the Infragistics combo box (Infragistics.Win.UltraWinEditors.UltraComboEditor), built on a Windows Forms
// ComboBox: the items are pairs of value and text, listed (sorted as asked) when the list drops down.
using System;
using System.Linq;
using System.Windows.Forms;

namespace Infragistics.Win.UltraWinEditors
{
	public partial class UltraComboEditor : ComboBox
	{
		public new ValueListItemsCollection Items { get; } = new ValueListItemsCollection();

		public ValueListSortStyle SortStyle { get; set; }

		public event EventHandler ValueChanged;

		protected override void OnTextChanged(EventArgs e)
		{
			base.OnTextChanged(e);
			ValueChanged?.Invoke(this, e);
		}

		protected override void OnDropDown(EventArgs e)
		{
			string text = Text;
			var items = Items.Select(i => i.DisplayText ?? string.Empty);
			if (SortStyle == ValueListSortStyle.Ascending)
				items = items.OrderBy(t => t);
			else if (SortStyle == ValueListSortStyle.Descending)
				items = items.OrderByDescending(t => t);
			base.Items.Clear();
			base.Items.AddRange(items.ToArray<object>());
			Text = text;
			base.OnDropDown(e);
		}
	}
}
