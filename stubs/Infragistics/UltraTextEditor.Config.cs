// Stand-in for the Infragistics text editor (Infragistics.Win.UltraWinEditors.UltraTextEditor), built on a Windows Forms TextBox.
using System;

namespace Infragistics.Win.UltraWinEditors
{
	public partial class UltraTextEditor : System.Windows.Forms.TextBox
	{
		public event EventHandler ValueChanged;

		protected override void OnTextChanged(EventArgs e)
		{
			base.OnTextChanged(e);
			ValueChanged?.Invoke(this, e);
		}
	}
}
