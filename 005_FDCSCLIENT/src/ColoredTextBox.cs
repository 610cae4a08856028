/*
 * A TextBox that keeps one of four color modes and maps each mode to a back and fore color pair:
 * white on black text, the system control colors, or the positive and negative colors read from
 * application settings. Setting TextBoxColorMode stores the mode, applies its colors and repaints
 * at once. UpdateColoredTextBoxColors reapplies the stored mode on demand, and OnPaint applies it
 * again before drawing the text. Enabling a Default box switches it to Neutral, and disabling a
 * Neutral box switches it back to Default; Positive and Negative stay as they are.
 */
namespace FDCS_CLIENT
{
    using System;
    using System.ComponentModel;
    using System.Drawing;
    using System.Windows.Forms;

    internal class ColoredTextBox : TextBox
    {
        /// <summary>
        /// Starts as Default, so a new box shows the system control colors until the mode is set.
        /// </summary>
        private ColorMode MyColorMode = ColorMode.Default;

        public ColoredTextBox()
        {
        }

        protected override void OnEnabledChanged(EventArgs e)
        {
            base.OnEnabledChanged(e);
            // Only the Default/Neutral pair reacts to Enabled. Going through the property rather
            // than the field applies the new colors and repaints.
            if (this.Enabled && (this.MyColorMode == ColorMode.Default))
            {
                this.TextBoxColorMode = ColorMode.Neutral;
            }
            else if (!this.Enabled && (this.MyColorMode == ColorMode.Neutral))
            {
                this.TextBoxColorMode = ColorMode.Default;
            }
        }

        protected override void OnKeyUp(KeyEventArgs e)
        {
            base.OnKeyUp(e);
            // Repaints after every key release so the custom-drawn text follows the current Text.
            base.Refresh();
        }

        protected override void OnPaint(PaintEventArgs e)
        {
            // This is the same mode-to-color mapping as in the property setter and
            // UpdateColoredTextBoxColors, so a color change has to be made in all three switches
            // to stay consistent.
            switch (this.MyColorMode)
            {
                case ColorMode.Neutral:
                    this.BackColor = Color.White;
                    this.ForeColor = Color.Black;
                    break;

                case ColorMode.Default:
                    this.BackColor = SystemColors.Control;
                    this.ForeColor = SystemColors.ControlText;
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
            // Draws the text in the current ForeColor, two pixels left of the client origin, with
            // no wrapping or alignment.
            e.Graphics.DrawString(this.Text, this.Font, new SolidBrush(this.ForeColor), -2f, 0f);
        }

        /// <summary>
        /// Reapplies the colors of the stored mode. Pass AutoRefresh false to leave the repaint to
        /// the caller.
        /// </summary>
        public void UpdateColoredTextBoxColors(bool AutoRefresh)
        {
            switch (this.MyColorMode)
            {
                case ColorMode.Neutral:
                    this.BackColor = Color.White;
                    this.ForeColor = Color.Black;
                    break;

                case ColorMode.Default:
                    this.BackColor = SystemColors.Control;
                    this.ForeColor = SystemColors.ControlText;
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
            if (AutoRefresh)
            {
                base.Refresh();
            }
        }

        /// <summary>
        /// Browsable(true) lists the property in the designer's property grid.
        /// </summary>
        [Browsable(true)]
        public ColorMode TextBoxColorMode
        {
            get
            {
                return this.MyColorMode;
            }
            set
            {
                // The mode is stored before the switch, so the paint triggered by the Refresh
                // below sees the new mode.
                this.MyColorMode = value;
                switch (this.MyColorMode)
                {
                    case ColorMode.Neutral:
                        this.BackColor = Color.White;
                        this.ForeColor = Color.Black;
                        break;

                    case ColorMode.Default:
                        this.BackColor = SystemColors.Control;
                        this.ForeColor = SystemColors.ControlText;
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
                base.Refresh();
            }
        }

        public enum ColorMode
        {
            Neutral,
            Positive,
            Negative,
            Default
        }
    }
}
