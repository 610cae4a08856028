/*
 * Defines a form derived from ActivityExtraForm whose constructor sets its Name and Tag and then
 * calls InitializeComponent. InitializeComponent creates the component container and sets the
 * caption and font-based scaling. Dispose releases that container before the base form is
 * disposed.
 */
using SyreRa.EDGE.Forms;
using System.Drawing;
using System.Resources;
using System.Windows.Forms;
using SyreRa.EDP;
using EDGE.CustomForms.Helpers;
using SyreRa.EDGE.Extra;
using SyreRa.EDGE;
using SyreRa.EDGE.Helpers;
using SyreRa.EDGE.Extra.Helpers;

using Infragistics.Shared;
using Infragistics.Win;
using Infragistics.Win.Misc;
using Infragistics.Win.UltraWinGrid;
using Infragistics.Win.UltraWinToolbars;
using Infragistics.Win.UltraWinEditors;

namespace EDGE.CustomForms.Forms
{
    public class ActivityExtraForm2 : ActivityExtraForm
    {
        private System.ComponentModel.IContainer components = null;

        public ActivityExtraForm2()
        {
            this.Name = "ActivityExtraForm2";
            this.Tag = "F21";

            InitializeComponent();
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                // The container is released only on a disposing call; a call with disposing false
                // skips it and goes straight to the base.
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Text = "ActivityExtraForm2";
        }

    }
}
