// Stand-in for Infragistics.Win.UltraWinGrid.UltraGridLayout: the layout switches the field results grid sets.
namespace Infragistics.Win.UltraWinGrid
{
	public partial class UltraGridLayout
	{
		public bool UseFixedHeaders { get; set; }
		public ViewStyle ViewStyle { get; set; }
	}
}
