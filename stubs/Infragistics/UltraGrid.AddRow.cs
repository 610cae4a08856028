// Stand-in for the Infragistics grid's add-row (Infragistics.Win.UltraWinGrid: AllowAddNew, AfterRowInsert): where
// the layout allows new rows, the grid's context menu adds a row to band 0's list and raises AfterRowInsert.
using System;
using System.ComponentModel;
using System.Linq;
using System.Windows.Forms;

namespace Infragistics.Win.UltraWinGrid
{
	public enum AllowAddNew { Default, No, Yes, TemplateOnBottom, TemplateOnTop, TemplateOnTopWithTabRepeat, FixedAddRowOnTop, FixedAddRowOnBottom }

	public partial class RowEventArgs : EventArgs
	{
		public RowEventArgs(UltraGridRow row) { Row = row; }
		public UltraGridRow Row { get; }
	}

	public delegate void RowEventHandler(object sender, RowEventArgs e);

	public partial class UltraGridOverride
	{
		public AllowAddNew AllowAddNew { get; set; }
	}

	public partial class UltraGrid
	{
		public event RowEventHandler AfterRowInsert;

		/// <summary>Adds a row to band 0's list, raises AfterRowInsert with it and commits it; null when the list takes no new rows.</summary>
		public UltraGridRow AddNewRow()
		{
			if (!(Rows.List is IBindingList list) || !list.AllowNew)
				return null;
			object item = list.AddNew();
			UltraGridRow row = Rows.FirstOrDefault(r => r.ListObject == item);
			AfterRowInsert?.Invoke(this, new RowEventArgs(row));
			(item as IEditableObject)?.EndEdit();
			return Rows.FirstOrDefault(r => r.ListObject == item || r.Key == (item as System.Data.DataRowView)?.Row);
		}

		protected override void OnCreateControl()
		{
			base.OnCreateControl();
			ToolStripMenuItem add = new ToolStripMenuItem("Add row", null, (s, e) => AddNewRow());
			ContextMenuStrip menu = _view.ContextMenuStrip = new ContextMenuStrip();
			// a context menu is a window of its own: it goes with the grid
			Disposed += (s, e) => menu.Dispose();
			_view.ContextMenuStrip.Items.Add(add);
			_view.ContextMenuStrip.Opening += (s, e) => e.Cancel = !Enabled || DisplayLayout.Override.AllowAddNew == AllowAddNew.Default || DisplayLayout.Override.AllowAddNew == AllowAddNew.No;
		}
	}
}

namespace Infragistics.Win.UltraWinGrid.ExcelExport
{
	internal static partial class NamespaceMarker
	{
	}
}
