// Stand-in for the Infragistics formula manager (Infragistics.Win.UltraWinCalcManager.UltraCalcManager): a plain component.
namespace Infragistics.Win.UltraWinCalcManager
{
	public partial class UltraCalcManager : System.ComponentModel.Component
	{
		public UltraCalcManager(System.ComponentModel.IContainer container) { container.Add(this); }
	}
}
