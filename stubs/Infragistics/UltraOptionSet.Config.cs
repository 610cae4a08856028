// Stand-in for the Infragistics option set (Infragistics.Win.UltraWinEditors.UltraOptionSet): one radio button per item.
using System;
using System.Windows.Forms;

namespace Infragistics.Win.UltraWinEditors
{
	public partial class UltraOptionSet : FlowLayoutPanel
	{
		private ValueListItem _checkedItem;

		public ValueListItemsCollection Items { get; } = new ValueListItemsCollection();

		public ValueListItem CheckedItem
		{
			get { return _checkedItem; }
			set
			{
				if (_checkedItem == value)
					return;
				_checkedItem = value;
				foreach (RadioButton button in Controls)
					button.Checked = button.Tag == value;
				ValueChanged?.Invoke(this, EventArgs.Empty);
			}
		}

		public event EventHandler ValueChanged;

		protected override void OnCreateControl()
		{
			base.OnCreateControl();
			// Buttons are made once, when the control is created, so items added later get no
			// button here, unlike Infragistics.
			foreach (ValueListItem item in Items)
			{
				RadioButton button = new RadioButton { Text = item.DisplayText, Tag = item, AutoSize = true, Checked = item == _checkedItem };
				button.CheckedChanged += (s, e) => { if (button.Checked) CheckedItem = item; };
				Controls.Add(button);
			}
		}
	}
}
