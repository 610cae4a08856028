// Stand-in for the Infragistics button (Infragistics.Win.Misc.UltraButton), built on a Windows Forms Button.
namespace Infragistics.Win.Misc
{
	public partial class UltraButton : System.Windows.Forms.Button
	{
	}
}
