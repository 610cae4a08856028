// Stand-in for Infragistics members the field sample form uses (Infragistics.Win.UltraWinToolbars,
// Infragistics.Win.UltraWinGrid): the combo box tool's selected index and value-changed event, and the grid's
// BeforeRowInsert and BeforeCellListDropDown events, a column's cell appearance, the hot-tracked row's appearance and
// the fore colour of disabled cells.
using System;
using System.ComponentModel;
using System.Drawing;
using System.Linq;

namespace Infragistics.Win.UltraWinToolbars
{
	public partial class ToolEventArgs : EventArgs
	{
		public ToolEventArgs(ToolBase tool) { Tool = tool; }
		public ToolBase Tool { get; }
	}

	public delegate void ToolEventHandler(object sender, ToolEventArgs e);

	public partial class ComboBoxTool
	{
		public event ToolEventHandler ToolValueChanged;

		/// <summary>The index of the selected item in the value list (-1 for none); setting it raises ToolValueChanged.</summary>
		public int SelectedIndex
		{
			get { return ValueList.ValueListItems.ToList().IndexOf(SelectedItem as ValueListItem); }
			set
			{
				SelectedItem = value < 0 || value >= ValueList.ValueListItems.Count ? null : ValueList.ValueListItems[value];
				Value = (SelectedItem as ValueListItem)?.DataValue;
				ToolValueChanged?.Invoke(this, new ToolEventArgs(this));
				Manager?.Refresh();
			}
		}
	}
}

namespace Infragistics.Win.UltraWinGrid
{
	public partial class BeforeRowInsertEventArgs : CancelEventArgs
	{
		public BeforeRowInsertEventArgs(UltraGridBand band) { Band = band; }
		public UltraGridBand Band { get; }
	}

	public delegate void BeforeRowInsertEventHandler(object sender, BeforeRowInsertEventArgs e);

	public partial class UltraGrid
	{
		public event BeforeRowInsertEventHandler BeforeRowInsert;

		public event CancelableCellEventHandler BeforeCellListDropDown;
	}

	public partial class UltraGridColumn
	{
		public Appearance CellAppearance { get; set; } = new Appearance();
	}

	public partial class UltraGridOverride
	{
		public Appearance HotTrackRowAppearance { get; set; } = new Appearance();
	}
}

namespace Infragistics.Win
{
	public partial class Appearance
	{
		public Color ForeColorDisabled { get; set; }
	}
}
