namespace EDGE.CustomForms.Controls
{
    partial class ProxyControl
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

        #region Component Designer generated code

        private void InitializeComponent()
        {
            this._controlPanel = new System.Windows.Forms.Panel();
            this._labelPanel = new System.Windows.Forms.Panel();
            this._label = new System.Windows.Forms.Label();
            this.tableLayoutPanel1 = new System.Windows.Forms.TableLayoutPanel();
            this._labelPanel.SuspendLayout();
            this.tableLayoutPanel1.SuspendLayout();
            this.SuspendLayout();
            // 
            // _controlPanel
            // 
            this._controlPanel.Dock = System.Windows.Forms.DockStyle.Fill;
            this._controlPanel.Location = new System.Drawing.Point(164, 0);
            this._controlPanel.Margin = new System.Windows.Forms.Padding(0);
            this._controlPanel.Name = "_controlPanel";
            this._controlPanel.Size = new System.Drawing.Size(265, 11);
            this._controlPanel.TabIndex = 0;
            // 
            // _labelPanel
            // 
            this._labelPanel.Controls.Add(this._label);
            this._labelPanel.Dock = System.Windows.Forms.DockStyle.Fill;
            this._labelPanel.Location = new System.Drawing.Point(0, 0);
            this._labelPanel.Margin = new System.Windows.Forms.Padding(0);
            this._labelPanel.Name = "_labelPanel";
            this._labelPanel.Size = new System.Drawing.Size(164, 11);
            this._labelPanel.TabIndex = 1;
            // 
            // _label
            // 
            this._label.Dock = System.Windows.Forms.DockStyle.Fill;
            this._label.Location = new System.Drawing.Point(0, 0);
            this._label.Name = "_label";
            this._label.Padding = new System.Windows.Forms.Padding(0, 4, 0, 0);
            this._label.Size = new System.Drawing.Size(164, 11);
            this._label.TabIndex = 0;
            this._label.Text = "label1";
            // 
            // tableLayoutPanel1
            // 
            this.tableLayoutPanel1.ColumnCount = 2;
            this.tableLayoutPanel1.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle());
            this.tableLayoutPanel1.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle());
            this.tableLayoutPanel1.Controls.Add(this._labelPanel, 0, 0);
            this.tableLayoutPanel1.Controls.Add(this._controlPanel, 1, 0);
            this.tableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.tableLayoutPanel1.Location = new System.Drawing.Point(0, 0);
            this.tableLayoutPanel1.Name = "tableLayoutPanel1";
            this.tableLayoutPanel1.RowCount = 2;
            this.tableLayoutPanel1.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50F));
            this.tableLayoutPanel1.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50F));
            this.tableLayoutPanel1.Size = new System.Drawing.Size(429, 22);
            this.tableLayoutPanel1.TabIndex = 2;
            // 
            // ProxyControl
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.tableLayoutPanel1);
            this.Name = "ProxyControl";
            this.Size = new System.Drawing.Size(429, 22);
            this.KeyDown += new System.Windows.Forms.KeyEventHandler(this.ProxyControl_KeyDown);
            this.KeyPress += new System.Windows.Forms.KeyPressEventHandler(this.ProxyControl_KeyPress);
            this._labelPanel.ResumeLayout(false);
            this.tableLayoutPanel1.ResumeLayout(false);
            this.ResumeLayout(false);
        }

        #endregion

        private System.Windows.Forms.Panel _controlPanel;
        private System.Windows.Forms.Panel _labelPanel;
        private System.Windows.Forms.TableLayoutPanel tableLayoutPanel1;
        private System.Windows.Forms.Label _label;
    }
}
