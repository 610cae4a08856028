// Stand-in for the Infragistics combo box (Infragistics.Win.UltraWinEditors.UltraComboEditor): the checked-list settings
// (the value is the ticked items joined by the separator) and the width of the list.
namespace Infragistics.Win.UltraWinEditors
{
	public partial class UltraComboEditor
	{
		public CheckedListSettings CheckedListSettings { get; } = new CheckedListSettings();

		public int DropDownListWidth
		{
			get { return DropDownWidth; }
			set { if (value > 0) DropDownWidth = value; }
		}
	}

	public partial class CheckedListSettings
	{
		public CheckStyle CheckBoxStyle { get; set; }
		public string ListSeparator { get; set; } = ", ";
		public EditorWithComboValueSource EditorValueSource { get; set; }
	}
}
