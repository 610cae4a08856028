// Stand-in for the Infragistics grid band (Infragistics.Win.UltraWinGrid.UltraGridBand): sizing the band's columns to their content.
namespace Infragistics.Win.UltraWinGrid
{
	public partial class UltraGridBand
	{
		public void PerformAutoResizeColumns(bool sizeHiddenColumns, PerformAutoSizeType autoSizeType)
		{
			foreach (UltraGridColumn column in Columns)
				if (sizeHiddenColumns || !column.Hidden)
					column.PerformAutoResize(autoSizeType);
		}
	}
}
