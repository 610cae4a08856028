// Stand-in for the Infragistics grid combo (Infragistics.Win.UltraWinGrid.UltraCombo): its checked-list settings (the column
// holding the ticks).
namespace Infragistics.Win.UltraWinGrid
{
	public partial class UltraCombo
	{
		public Infragistics.Win.UltraWinEditors.CheckedListSettings CheckedListSettings { get; } = new Infragistics.Win.UltraWinEditors.CheckedListSettings();
	}
}

namespace Infragistics.Win.UltraWinEditors
{
	public partial class CheckedListSettings
	{
		public string CheckStateMember { get; set; }
	}
}
