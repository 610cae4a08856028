// Stand-in for the Infragistics grid columns (Infragistics.Win.UltraWinGrid.ColumnsCollection): an unbound column added by code.
namespace Infragistics.Win.UltraWinGrid
{
	public partial class ColumnsCollection
	{
		public UltraGridColumn Add()
		{
			UltraGridColumn column = new UltraGridColumn(Band, string.Empty, null);
			Add(column);
			return column;
		}
	}
}
