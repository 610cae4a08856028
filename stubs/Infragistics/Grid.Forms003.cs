// Stand-in for Infragistics grid, tool bar and editor members the custom data-entry forms set (Infragistics.Win):
// header and row sizing settings (kept; the DataGridView sizes itself), column masks, a combo box tool, rebinding.
using System;
using System.Windows.Forms;
using Infragistics.Win.UltraWinGrid;

namespace Infragistics.Win.UltraWinGrid
{
	public enum RowSizing { Default, Fixed, Free, Sychronized, AutoFixed, AutoFree }

	public partial class UltraGridOverride
	{
		public DefaultableBoolean WrapHeaderText { get; set; }
		public DefaultableBoolean CellMultiLine { get; set; }
		public RowSizing RowSizing { get; set; }
		public int DefaultRowHeight { get; set; }
	}

	public partial class UltraGridBand
	{
		public int ColHeaderLines { get; set; } = 1;
	}

	public partial class HeaderBase
	{
		public int VisiblePosition { get; set; }
	}

	public partial class UltraGridColumn
	{
		public string MaskInput { get; set; }
	}

	public partial class UltraGridLayout
	{
		public void PerformAutoResizeColumns(bool sizeHiddenColumns, PerformAutoSizeType autoSizeType, bool includeHeader)
		{
			PerformAutoResizeColumns(sizeHiddenColumns, autoSizeType == PerformAutoSizeType.None ? PerformAutoSizeType.VisibleRows : autoSizeType);
		}
	}

	public abstract partial class UltraGridBase
	{
		/// <summary>Binds the grid again to its data source.</summary>
		public void DataBind()
		{
			SetDataBinding(DataSource, DataMember);
		}
	}
}

namespace Infragistics.Win.UltraWinToolbars
{
	public partial class ComboBoxTool : ToolBase
	{
		public ComboBoxTool(string key) : base(key) { }

		public ValueList ValueList { get; set; } = new ValueList();

		public object SelectedItem { get; set; }

		public object Value { get; set; }

		internal override ToolStripItem CreateItem(ToolBase owner)
		{
			ComboBoxTool tool = (ComboBoxTool)owner;
			ToolStripComboBox item = new ToolStripComboBox { DropDownStyle = ComboBoxStyle.DropDownList };
			foreach (ValueListItem listItem in tool.ValueList.ValueListItems)
				item.Items.Add(listItem);
			item.SelectedItem = tool.SelectedItem;
			item.SelectedIndexChanged += (s, e) => { tool.SelectedItem = item.SelectedItem; tool.Value = (item.SelectedItem as ValueListItem)?.DataValue; };
			return item;
		}
	}
}

namespace Infragistics.Win.UltraWinEditors
{
	public partial class UltraDateTimeEditor
	{
		/// <summary>The date shown (today when the editor holds none).</summary>
		public DateTime DateTime
		{
			get { return Value is DateTime date ? date : DateTime.Today; }
			set { Value = value; }
		}
	}
}
