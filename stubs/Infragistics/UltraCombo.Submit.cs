// Stand-in for the Infragistics grid combo's bound value (Infragistics.Win.UltraWinGrid.UltraCombo): the display and
// value columns of the bound rows, and the layout event raised when rows are bound.
using System;
using System.Linq;

namespace Infragistics.Win.UltraWinGrid
{
	public partial class UltraCombo
	{
		public event InitializeLayoutEventHandler InitializeLayout;

		public string DisplayMember { get; set; }

		public string ValueMember { get; set; }

		internal override void OnLayoutInitialized()
		{
			InitializeLayout?.Invoke(this, new InitializeLayoutEventArgs(DisplayLayout));
		}

		private UltraGridRow RowOf(string column, object value) => string.IsNullOrEmpty(column) || !DisplayLayout.Bands[0].Columns.Exists(column) ? null
			: Rows.Cast<UltraGridRow>().FirstOrDefault(r => Equals(Convert.ToString(r.Cells[column].Value), Convert.ToString(value)));

		/// <summary>The value column of the row whose display column shows the text; the text when no row does.</summary>
		public object Value
		{
			get { return RowOf(DisplayMember, Text)?.Cells[ValueMember].Value ?? Text; }
			set
			{
				UltraGridRow row = RowOf(ValueMember, value);
				Text = row == null ? Convert.ToString(value) : Convert.ToString(row.Cells[DisplayMember].Value);
			}
		}
	}
}
