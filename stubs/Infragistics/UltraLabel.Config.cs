// Stand-in for the Infragistics label (Infragistics.Win.Misc.UltraLabel), built on a Windows Forms Label.
namespace Infragistics.Win.Misc
{
	public partial class UltraLabel : System.Windows.Forms.Label
	{
	}
}
