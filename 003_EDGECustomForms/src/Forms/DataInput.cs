/*
 * Builds and disposes the dialog's controls: InitializeComponent creates and styles the grid,
 * places four bottom-anchored buttons wired to their click handlers, and hooks the Load event; the
 * constructor calls it before the form is shown.
 */
using System.ComponentModel;
using System.Windows.Forms;
using Infragistics.Win;
using Infragistics.Win.UltraWinGrid;
using IA = Infragistics.Win.Appearance;

namespace EDGE.CustomForms.Forms
{
    partial class DataInput
    {
        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            // Components are released only when disposing is true; base.Dispose runs in both
            // cases.
            if (disposing && components != null)
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Windows Form Designer generated code

        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            this._ultraGrid     = new UltraGrid();

            IA appearance                           = new IA();
            IA column_DESCRIP_appearance            = new IA();
            IA column_DESCRIP_appearance1           = new IA();
            IA column_GEO_LITH_DESCRIP_appearance   = new IA();
            IA column_DESC_POS_appearance           = new IA();
            IA column_ADTL_DESC_appearance          = new IA();
            IA footerAppearance                     = new IA();
            IA column_ADTL_DESC_appearance1         = new IA();

            ((System.ComponentModel.ISupportInitialize)(this._ultraGrid)).BeginInit();
            this.SuspendLayout();
            // 
            // _ultraGrid
            // 
            this._ultraGrid.Anchor                      = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
            appearance.BackColor                        = System.Drawing.SystemColors.Window;
            appearance.BorderColor                      = System.Drawing.SystemColors.InactiveCaption;
            this._ultraGrid.DisplayLayout.Appearance    = appearance;
            this._ultraGrid.DisplayLayout.BorderStyle   = UIElementBorderStyle.Solid;
            this._ultraGrid.DisplayLayout.CaptionVisible= DefaultableBoolean.False;
            IA appearance3   = new IA();
            appearance3.ForeColor                               = System.Drawing.SystemColors.GrayText;
            this._ultraGrid.DisplayLayout.GroupByBox.BandLabelAppearance    = appearance3;
            IA appearance2   = new IA();
            appearance2.BackColor                               = System.Drawing.SystemColors.ActiveBorder;
            appearance2.BackColor2                              = System.Drawing.SystemColors.ControlDark;
            appearance2.BackGradientStyle                       = Infragistics.Win.GradientStyle.Vertical;
            appearance2.BorderColor                             = System.Drawing.SystemColors.Window;
            this._ultraGrid.DisplayLayout.GroupByBox.Appearance = appearance2;
            this._ultraGrid.DisplayLayout.GroupByBox.BorderStyle = UIElementBorderStyle.Solid;
            IA appearance1   = new IA();
            appearance1.BackColor                               = System.Drawing.SystemColors.ControlLightLight;
            appearance1.BackColor2                              = System.Drawing.SystemColors.Control;
            appearance1.BackGradientStyle                       = Infragistics.Win.GradientStyle.Horizontal;
            appearance1.ForeColor                               = System.Drawing.SystemColors.GrayText;
            this._ultraGrid.DisplayLayout.GroupByBox.PromptAppearance       = appearance1;
            this._ultraGrid.DisplayLayout.MaxColScrollRegions   = 1;
            this._ultraGrid.DisplayLayout.MaxRowScrollRegions   = 1;
            column_DESCRIP_appearance.BackColor                 = System.Drawing.SystemColors.Window;
            column_DESCRIP_appearance.ForeColor                 = System.Drawing.SystemColors.ControlText;
            this._ultraGrid.DisplayLayout.Override.ActiveCellAppearance     = column_DESCRIP_appearance;
            IA column_DESCRIP_appearance3    = new IA();
            column_DESCRIP_appearance3.BackColor                = System.Drawing.SystemColors.Highlight;
            column_DESCRIP_appearance3.ForeColor                = System.Drawing.SystemColors.HighlightText;
            this._ultraGrid.DisplayLayout.Override.ActiveRowAppearance      = column_DESCRIP_appearance3;
            this._ultraGrid.DisplayLayout.Override.BorderStyleCell          = UIElementBorderStyle.Dotted;
            this._ultraGrid.DisplayLayout.Override.BorderStyleRow           = UIElementBorderStyle.Dotted;
            column_DESCRIP_appearance1.BackColor                  = System.Drawing.SystemColors.Window;
            this._ultraGrid.DisplayLayout.Override.CardAreaAppearance       = column_DESCRIP_appearance1;
            column_GEO_LITH_DESCRIP_appearance.BorderColor        = System.Drawing.Color.Silver;
            column_GEO_LITH_DESCRIP_appearance.TextTrimming       = Infragistics.Win.TextTrimming.EllipsisCharacter;
            this._ultraGrid.DisplayLayout.Override.CellAppearance           = column_GEO_LITH_DESCRIP_appearance;
            this._ultraGrid.DisplayLayout.Override.CellClickAction          = CellClickAction.EditAndSelectText;
            this._ultraGrid.DisplayLayout.Override.CellPadding              = 0;
            column_DESC_POS_appearance.BackColor                  = System.Drawing.SystemColors.Control;
            column_DESC_POS_appearance.BackColor2                 = System.Drawing.SystemColors.ControlDark;
            column_DESC_POS_appearance.BackGradientAlignment      = Infragistics.Win.GradientAlignment.Element;
            column_DESC_POS_appearance.BackGradientStyle          = Infragistics.Win.GradientStyle.Horizontal;
            column_DESC_POS_appearance.BorderColor                = System.Drawing.SystemColors.Window;
            this._ultraGrid.DisplayLayout.Override.GroupByRowAppearance     = column_DESC_POS_appearance;
            column_ADTL_DESC_appearance.TextHAlignAsString        = "Left";
            this._ultraGrid.DisplayLayout.Override.HeaderAppearance         = column_ADTL_DESC_appearance;
            this._ultraGrid.DisplayLayout.Override.HeaderClickAction        = HeaderClickAction.SortMulti;
            this._ultraGrid.DisplayLayout.Override.HeaderStyle              = Infragistics.Win.HeaderStyle.WindowsXPCommand;
            column_ADTL_DESC_appearance1.BackColor                = System.Drawing.SystemColors.Window;
            column_ADTL_DESC_appearance1.BorderColor              = System.Drawing.Color.Silver;
            this._ultraGrid.DisplayLayout.Override.RowAppearance            = column_ADTL_DESC_appearance1;
            this._ultraGrid.DisplayLayout.Override.RowSelectors             = DefaultableBoolean.True;
            footerAppearance.BackColor                = System.Drawing.SystemColors.ControlLight;
            this._ultraGrid.DisplayLayout.Override.TemplateAddRowAppearance = footerAppearance;
            this._ultraGrid.DisplayLayout.ScrollBounds          = ScrollBounds.ScrollToFill;
            this._ultraGrid.DisplayLayout.ScrollStyle           = ScrollStyle.Immediate;
            this._ultraGrid.DisplayLayout.UseFixedHeaders       = true;
            this._ultraGrid.DisplayLayout.ViewStyle             = ViewStyle.SingleBand;
            this._ultraGrid.Location = new System.Drawing.Point(12, 12);
            this._ultraGrid.Name = "_ultraGrid";
            this._ultraGrid.Size = new System.Drawing.Size(916, 574);
            this._ultraGrid.TabIndex = 12;
            this._ultraGrid.Text = "UltraGrid1";
            // 
            // _viewButton
            // 
            this._viewButton        = new System.Windows.Forms.Button();
            this._closeButton       = new System.Windows.Forms.Button();
            this._deleteButton      = new System.Windows.Forms.Button();
            this._columnsButton     = new System.Windows.Forms.Button();
            this._viewButton.Anchor = System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left;
            this._viewButton.Location = new System.Drawing.Point(12, 595);
            this._viewButton.Name = "_viewButton";
            this._viewButton.Size = new System.Drawing.Size(75, 23);
            this._viewButton.TabIndex = 13;
            this._viewButton.Text = "List View";
            this._viewButton.UseVisualStyleBackColor = true;
            this._viewButton.Click += new System.EventHandler(this._viewButton_Click);
            // 
            // _closeButton
            // 
            this._closeButton.Anchor = System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right;
            this._closeButton.Location = new System.Drawing.Point(828, 595);
            this._closeButton.Name = "_closeButton";
            this._closeButton.Size = new System.Drawing.Size(100, 23);
            this._closeButton.TabIndex = 14;
            this._closeButton.Text = "Save && Close";
            this._closeButton.UseVisualStyleBackColor = true;
            this._closeButton.Click += new System.EventHandler(this._closeButton_Click);
            // 
            // _deleteButton
            // 
            this._deleteButton.Anchor = System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right;
            this._deleteButton.Location = new System.Drawing.Point(747, 595);
            this._deleteButton.Name = "_deleteButton";
            this._deleteButton.Size = new System.Drawing.Size(75, 23);
            this._deleteButton.TabIndex = 15;
            this._deleteButton.Text = "Delete";
            this._deleteButton.UseVisualStyleBackColor = true;
            this._deleteButton.Click += new System.EventHandler(this._deleteButton_Click);
            // 
            // _columnsButton
            // 
            this._columnsButton.Anchor = System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left;
            this._columnsButton.Location = new System.Drawing.Point(94, 595);
            this._columnsButton.Name = "_columnsButton";
            this._columnsButton.Size = new System.Drawing.Size(75, 23);
            this._columnsButton.TabIndex = 16;
            this._columnsButton.Text = "Columns";
            this._columnsButton.UseVisualStyleBackColor = true;
            this._columnsButton.Click += new System.EventHandler(this._columnsButton_Click);
            // 
            // DataInput
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(940, 630);
            this.Controls.Add(this._columnsButton);
            this.Controls.Add(this._deleteButton);
            this.Controls.Add(this._closeButton);
            this.Controls.Add(this._viewButton);
            this.Controls.Add(this._ultraGrid);
            this.Name = "DataInput";
            this.ShowIcon = false;
            this.ShowInTaskbar = false;
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
            this.Text = "DataInput";
            this.Load += new System.EventHandler(this.DataInput_Load);
            ((System.ComponentModel.ISupportInitialize)(this._ultraGrid)).EndInit();
            this.ResumeLayout(false);

        }

        #endregion

        #region Field Members

        /// <summary>
        /// Declared internal rather than private, so other code in the same assembly can reach the
        /// grid.
        /// </summary>
        internal Infragistics.Win.UltraWinGrid.UltraGrid _ultraGrid;
        private System.Windows.Forms.Button _viewButton;
        private System.Windows.Forms.Button _closeButton;
        private System.Windows.Forms.Button _deleteButton;
        private System.Windows.Forms.Button _columnsButton;
        private IContainer components;

        #endregion
    }
}
