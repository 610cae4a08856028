// Stand-in for the Infragistics text editor (Infragistics.Win.UltraWinEditors.UltraTextEditor): the designer's BeginInit/EndInit.
using System.ComponentModel;

namespace Infragistics.Win.UltraWinEditors
{
	public partial class UltraTextEditor : ISupportInitialize
	{
		public void BeginInit() { }
		public void EndInit() { }
	}
}
