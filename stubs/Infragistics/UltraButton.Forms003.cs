// Stand-in for the Infragistics button (Infragistics.Win.Misc.UltraButton): its style, image size and appearance
// (the appearance's image is shown on the button).
using System.Drawing;

namespace Infragistics.Win.Misc
{
	public partial class UltraButton
	{
		private Appearance _appearance = new Appearance();

		public UIElementButtonStyle ButtonStyle { get; set; }

		public Size ImageSize { get; set; }

		public Appearance Appearance
		{
			get { return _appearance; }
			set
			{
				_appearance = value ?? new Appearance();
				Image image = _appearance.Image;
				Image = image != null && !ImageSize.IsEmpty ? new Bitmap(image, ImageSize) : image;
			}
		}
	}
}
