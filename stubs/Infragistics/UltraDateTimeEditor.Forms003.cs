// Stand-in for the Infragistics date editor (Infragistics.Win.UltraWinEditors.UltraDateTimeEditor), built on a Windows
// Forms text box: the value is the date typed (null when empty or not a date); MaskInput "{date}" shows the date alone.
using System;
using System.Globalization;
using System.Windows.Forms;

namespace Infragistics.Win.UltraWinEditors
{
	public partial class UltraDateTimeEditor : TextBox
	{
		public event EventHandler ValueChanged;

		public string MaskInput { get; set; } = "{date} hh:mm";

		private bool DateOnly => MaskInput != null && !MaskInput.Contains("hh");

		public object Value
		{
			get
			{
				DateTime value;
				return DateTime.TryParse(Text, CultureInfo.CurrentCulture, DateTimeStyles.None, out value) ? (object)value : null;
			}
			set
			{
				if (value == null || value == DBNull.Value)
					Text = string.Empty;
				else
				{
					DateTime date = Convert.ToDateTime(value);
					Text = DateOnly ? date.ToShortDateString() : date.ToShortDateString() + " " + date.ToString("HH:mm");
				}
			}
		}

		protected override void OnTextChanged(EventArgs e)
		{
			base.OnTextChanged(e);
			ValueChanged?.Invoke(this, e);
		}
	}
}
