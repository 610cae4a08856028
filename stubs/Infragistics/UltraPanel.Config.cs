// Stand-in for the Infragistics panel (Infragistics.Win.Misc.UltraPanel), built on a Windows Forms Panel.
namespace Infragistics.Win.Misc
{
	public partial class UltraPanel : System.Windows.Forms.Panel
	{
	}
}
