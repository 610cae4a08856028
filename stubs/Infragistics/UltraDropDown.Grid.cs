// Stand-in for the Infragistics drop-down grid (Infragistics.Win.UltraWinGrid.UltraDropDown): a bound list offered as a column's value list.
using System;

namespace Infragistics.Win.UltraWinGrid
{
	public partial class UltraDropDown : UltraGridBase, IValueList
	{
		public UltraDropDown()
		{
			Visible = false;
		}

		public string ValueMember { get; set; }
		public string DisplayMember { get; set; }

		private UltraGridColumn ValueColumn
		{
			get
			{
				ColumnsCollection columns = DisplayLayout.Bands[0].Columns;
				if (!string.IsNullOrEmpty(ValueMember) && columns.Exists(ValueMember))
					return columns[ValueMember];
				return columns.Count > 0 ? columns[0] : null;
			}
		}

		private UltraGridColumn DisplayColumn
		{
			get
			{
				ColumnsCollection columns = DisplayLayout.Bands[0].Columns;
				return !string.IsNullOrEmpty(DisplayMember) && columns.Exists(DisplayMember) ? columns[DisplayMember] : ValueColumn;
			}
		}

		public string GetText(object dataValue, ref int index)
		{
			UltraGridColumn valueColumn = ValueColumn;
			for (index = 0; valueColumn != null && index < Rows.Count; index++)
				if (ValueList.SameValue(Rows[index].Cells[valueColumn].Value, dataValue))
					return Rows[index].Cells[DisplayColumn].Text;
			index = -1;
			return null;
		}

		public object GetValue(string text, ref int index)
		{
			UltraGridColumn displayColumn = DisplayColumn;
			for (index = 0; displayColumn != null && index < Rows.Count; index++)
				if (string.Equals(Rows[index].Cells[displayColumn].Text, text, StringComparison.CurrentCultureIgnoreCase))
					return Rows[index].Cells[ValueColumn].Value;
			index = -1;
			return null;
		}

		public string[] GetTexts()
		{
			UltraGridColumn displayColumn = DisplayColumn;
			string[] texts = new string[displayColumn == null ? 0 : Rows.Count];
			for (int i = 0; i < texts.Length; i++)
				texts[i] = Rows[i].Cells[displayColumn].Text;
			return texts;
		}
	}
}
