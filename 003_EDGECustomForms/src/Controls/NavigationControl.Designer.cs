namespace EDGE.CustomForms.Controls
{
	partial class NavigationControl
	{
		private System.ComponentModel.IContainer components = null;

		protected override void Dispose(bool disposing)
		{
			if (disposing && (components != null))
			{
				components.Dispose();
			}
			base.Dispose(disposing);
		}

		private void InitializeComponent()
		{
			this._leftUltraButton = new Infragistics.Win.Misc.UltraButton();
			this._rightUltraButton = new Infragistics.Win.Misc.UltraButton();
			this.flowLayoutPanel1 = new System.Windows.Forms.FlowLayoutPanel();
			this.flowLayoutPanel1.SuspendLayout();
			this.SuspendLayout();
			// 
			// _leftUltraButton
			// 
			this._leftUltraButton.AutoSize = true;
			this._leftUltraButton.Location = new System.Drawing.Point(0, 0);
			this._leftUltraButton.Margin = new System.Windows.Forms.Padding(0);
			this._leftUltraButton.MinimumSize = new System.Drawing.Size(75, 23);
			this._leftUltraButton.Name = "_leftUltraButton";
			this._leftUltraButton.Size = new System.Drawing.Size(75, 24);
			this._leftUltraButton.TabIndex = 9;
			this._leftUltraButton.Text = "<";
			this._leftUltraButton.Click += new System.EventHandler(this.LeftUltraButton_Click);
			// 
			// _rightUltraButton
			// 
			this._rightUltraButton.AutoSize = true;
			this._rightUltraButton.Location = new System.Drawing.Point(75, 0);
			this._rightUltraButton.Margin = new System.Windows.Forms.Padding(0);
			this._rightUltraButton.MinimumSize = new System.Drawing.Size(75, 23);
			this._rightUltraButton.Name = "_rightUltraButton";
			this._rightUltraButton.Size = new System.Drawing.Size(75, 24);
			this._rightUltraButton.TabIndex = 10;
			this._rightUltraButton.Text = ">";
			this._rightUltraButton.Click += new System.EventHandler(this._rightUltraButton_Click);
			// 
			// flowLayoutPanel1
			// 
			this.flowLayoutPanel1.AutoSize = true;
			this.flowLayoutPanel1.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink;
			this.flowLayoutPanel1.Controls.Add(this._leftUltraButton);
			this.flowLayoutPanel1.Controls.Add(this._rightUltraButton);
			this.flowLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill;
			this.flowLayoutPanel1.Location = new System.Drawing.Point(0, 0);
			this.flowLayoutPanel1.Margin = new System.Windows.Forms.Padding(0);
			this.flowLayoutPanel1.Name = "flowLayoutPanel1";
			this.flowLayoutPanel1.Size = new System.Drawing.Size(150, 24);
			this.flowLayoutPanel1.TabIndex = 11;
			// 
			// NavigationControl
			// 
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None;
			this.AutoSize = true;
			this.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink;
			this.Controls.Add(this.flowLayoutPanel1);
			this.Name = "NavigationControl";
			this.Size = new System.Drawing.Size(150, 24);
			this.flowLayoutPanel1.ResumeLayout(false);
			this.flowLayoutPanel1.PerformLayout();
			this.ResumeLayout(false);
			this.PerformLayout();
		}

		private Infragistics.Win.Misc.UltraButton _leftUltraButton;
		private Infragistics.Win.Misc.UltraButton _rightUltraButton;
		private System.Windows.Forms.FlowLayoutPanel flowLayoutPanel1;
	}
}
