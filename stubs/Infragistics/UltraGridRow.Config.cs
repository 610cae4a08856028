// Stand-in for the Infragistics grid row and column (Infragistics.Win.UltraWinGrid): the row's tag and the column's editor.
namespace Infragistics.Win.UltraWinGrid
{
	public partial class UltraGridRow
	{
		public object Tag { get; set; }
	}

	public partial class UltraGridColumn
	{
		public object EditorComponent { get; set; }
	}
}
