// Stand-in for the Infragistics column header (Infragistics.Win.UltraWinGrid.HeaderBase): whether it shows a check box.
namespace Infragistics.Win.UltraWinGrid
{
	public enum HeaderCheckBoxVisibility { Default, Never, Always, WhenUsingCheckEditor }

	public partial class HeaderBase
	{
		public HeaderCheckBoxVisibility CheckBoxVisibility { get; set; }
	}
}
