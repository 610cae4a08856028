// Stand-in for the Infragistics sort columns (Infragistics.Win.UltraWinGrid.SortedColumnsCollection): sorting on a column given itself.
namespace Infragistics.Win.UltraWinGrid
{
	public partial class SortedColumnsCollection
	{
		public void Add(UltraGridColumn column, bool descending) => Add(column.Key, descending);
	}
}
