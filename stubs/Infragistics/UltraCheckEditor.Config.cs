// Stand-in for the Infragistics check box (Infragistics.Win.UltraWinEditors.UltraCheckEditor), built on a Windows Forms CheckBox.
namespace Infragistics.Win.UltraWinEditors
{
	public partial class UltraCheckEditor : System.Windows.Forms.CheckBox
	{
	}
}
