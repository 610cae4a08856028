/*
 * Panel that colors itself by one of three modes. Setting PanelBoxColorMode stores the mode and
 * repaints at once. Each paint then applies that mode's back and fore colors from application
 * settings before the base panel draws.
 */
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace FDCS_CLIENT
{
    class ColoredPanel : Panel
    {
        public ColoredPanel()
        {
            // Double-buffered user painting limits flicker when colors are reassigned inside every
            // paint.
            SetStyle( ControlStyles.UserPaint | ControlStyles.AllPaintingInWmPaint | ControlStyles.DoubleBuffer, true );
        }

        public enum ColorMode
        {
            Neutral,
            Positive,
            Negative
        }

        ColorMode MyColorMode;

        protected override void OnPaint(PaintEventArgs e)
        {
            switch(MyColorMode)
            {
                case ColorMode.Neutral:

                    // Color.Empty lets the panel fall back to its ambient, parent-inherited
                    // colors.
                    this.BackColor = System.Drawing.Color.Empty;
                    this.ForeColor = System.Drawing.Color.Empty;
                    break;
                case ColorMode.Positive:

                    this.BackColor = Properties.Settings.Default.POSTIVE_BACKCOLOR;
                    this.ForeColor = Properties.Settings.Default.POSTIVE_FORECOLOR;

                    break;
                case ColorMode.Negative:

                    this.BackColor = Properties.Settings.Default.NEGATIVE_BACKCOLOR;
                    this.ForeColor = Properties.Settings.Default.NEGATIVE_FORECOLOR;

                    break;
            }

            base.OnPaint(e);
        }

        /// <summary>
        /// Browsable(true) exposes the mode in the designer's property grid.
        /// </summary>
        [Browsable(true)]
        public ColorMode PanelBoxColorMode
        {
            set
            {
                MyColorMode = value;
                // Refresh repaints synchronously, so OnPaint applies the new colors immediately.
                Refresh();
            }

            get
            {
                return MyColorMode;
            }

        }
    }
}
