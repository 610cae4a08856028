using System;
using System.Drawing;
using System.Windows.Forms;

namespace EDGE.CustomForms.Controls
{
    /// <summary>
    /// A data section that holds its ProxyControls directly, sizes them to its font and grows to fit them; it can be
    /// minimized to its title.
    /// </summary>
    public class DataSectionControlAutoSize : DataSectionControl
    {
        private bool _minimized;

        protected override Control ProxyContainer
        {
            get { return this; }
        }

        protected override int ProxyControlTop
        {
            get { return DisplayRectangle.Top; }
        }

        public bool Minimized
        {
            get { return _minimized; }
            set
            {
                _minimized = value;
                foreach (ProxyControl pc in GetControls())
                {
                    pc.Visible = value;
                }
                LayoutProxyControls();
            }
        }

        /// <summary>
        /// The size of one ProxyControl (caption and editor side by side) in the given font.
        /// </summary>
        public static Size CalculateControlSize(Font font)
        {
            return new Size((int)Math.Ceiling(font.Size * 40), font.Height + 12);
        }

        protected override Size ProxyControlSize(int containerWidth)
        {
            Size size = CalculateControlSize(Font);
            int perRow = Math.Max(1, containerWidth / size.Width);
            return new Size(containerWidth / perRow, size.Height);
        }

        protected override void FitHeight(int height)
        {
            Height = _minimized ? height : Height - DisplayRectangle.Height + 2;
        }

        public void SetReadOnly()
        {
            foreach (ProxyControl pc in GetControls())
            {
                pc.ReadOnly = true;
            }
        }
    }
}
