namespace EDGE.CustomForms.Forms
{
    partial class YSICalibrationForm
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

        #region Windows Form Designer generated code

        private void InitializeComponent()
        {
            Infragistics.Win.Appearance appearance1 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance2 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance3 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance4 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance5 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinToolbars.UltraToolbar ultraToolbar1 = new Infragistics.Win.UltraWinToolbars.UltraToolbar("Add");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool1 = new Infragistics.Win.UltraWinToolbars.ButtonTool("addButton");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool2 = new Infragistics.Win.UltraWinToolbars.ButtonTool("saveButton");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool3 = new Infragistics.Win.UltraWinToolbars.ButtonTool("deleteButton");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool4 = new Infragistics.Win.UltraWinToolbars.ButtonTool("printButton");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool5 = new Infragistics.Win.UltraWinToolbars.ButtonTool("maxButton");
            Infragistics.Win.UltraWinToolbars.PopupMenuTool popupMenuTool1 = new Infragistics.Win.UltraWinToolbars.PopupMenuTool("Setup");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool6 = new Infragistics.Win.UltraWinToolbars.ButtonTool("sections_order");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool7 = new Infragistics.Win.UltraWinToolbars.ButtonTool("addButton");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool8 = new Infragistics.Win.UltraWinToolbars.ButtonTool("saveButton");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool9 = new Infragistics.Win.UltraWinToolbars.ButtonTool("deleteButton");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool10 = new Infragistics.Win.UltraWinToolbars.ButtonTool("printButton");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool11 = new Infragistics.Win.UltraWinToolbars.ButtonTool("maxButton");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool12 = new Infragistics.Win.UltraWinToolbars.ButtonTool("test");
            Infragistics.Win.UltraWinToolbars.PopupMenuTool popupMenuTool2 = new Infragistics.Win.UltraWinToolbars.PopupMenuTool("Setup");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool13 = new Infragistics.Win.UltraWinToolbars.ButtonTool("generalSection");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool14 = new Infragistics.Win.UltraWinToolbars.ButtonTool("spCondSection");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool15 = new Infragistics.Win.UltraWinToolbars.ButtonTool("tempSectionKey");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool16 = new Infragistics.Win.UltraWinToolbars.ButtonTool("ORPSection");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool17 = new Infragistics.Win.UltraWinToolbars.ButtonTool("DOSection");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool18 = new Infragistics.Win.UltraWinToolbars.ButtonTool("PHSection");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool19 = new Infragistics.Win.UltraWinToolbars.ButtonTool("turbSection");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool20 = new Infragistics.Win.UltraWinToolbars.ButtonTool("manfSection");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool21 = new Infragistics.Win.UltraWinToolbars.ButtonTool("presSection");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool22 = new Infragistics.Win.UltraWinToolbars.ButtonTool("generalSection");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool23 = new Infragistics.Win.UltraWinToolbars.ButtonTool("spCondSection");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool24 = new Infragistics.Win.UltraWinToolbars.ButtonTool("tempSectionKey");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool25 = new Infragistics.Win.UltraWinToolbars.ButtonTool("ORPSection");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool26 = new Infragistics.Win.UltraWinToolbars.ButtonTool("DOSection");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool27 = new Infragistics.Win.UltraWinToolbars.ButtonTool("PHSection");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool28 = new Infragistics.Win.UltraWinToolbars.ButtonTool("turbSection");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool29 = new Infragistics.Win.UltraWinToolbars.ButtonTool("manfSection");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool30 = new Infragistics.Win.UltraWinToolbars.ButtonTool("sections_order");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool31 = new Infragistics.Win.UltraWinToolbars.ButtonTool("DO2Section");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool32 = new Infragistics.Win.UltraWinToolbars.ButtonTool("DO3Section");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool33 = new Infragistics.Win.UltraWinToolbars.ButtonTool("equipKey");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool34 = new Infragistics.Win.UltraWinToolbars.ButtonTool("presSection");
            this.panel1 = new System.Windows.Forms.Panel();
            this.flowLayoutPanel1 = new System.Windows.Forms.FlowLayoutPanel();
            this.panel2 = new System.Windows.Forms.Panel();
            this.navigationControl1 = new EDGE.CustomForms.Controls.NavigationControl();
            this.label1 = new System.Windows.Forms.Label();
            this.flowLayoutPanel2 = new System.Windows.Forms.FlowLayoutPanel();
            this.generalSectionControl = new EDGE.CustomForms.Controls.DataSectionControl();
            this.phSectionTableControl = new EDGE.CustomForms.Controls.DataSectionTableControl();
            this.ultraExpandableGroupBoxPanel4 = new Infragistics.Win.Misc.UltraExpandableGroupBoxPanel();
            this.condSectionControl = new EDGE.CustomForms.Controls.DataSectionControl();
            this.tempSectionControl = new EDGE.CustomForms.Controls.DataSectionControl();
            this.orpSectionControl = new EDGE.CustomForms.Controls.DataSectionControl();
            this.doSectionControl = new EDGE.CustomForms.Controls.DataSectionControl();
            this.turbSectionTableControl = new EDGE.CustomForms.Controls.DataSectionTableControl();
            this.ultraExpandableGroupBoxPanel1 = new Infragistics.Win.Misc.UltraExpandableGroupBoxPanel();
            this.presSectionTableControl = new EDGE.CustomForms.Controls.DataSectionTableControl();
            this.ultraExpandableGroupBoxPanel2 = new Infragistics.Win.Misc.UltraExpandableGroupBoxPanel();
            this.manfSectionTableControl = new EDGE.CustomForms.Controls.DataSectionTableControl();
            this.ultraExpandableGroupBoxPanel3 = new Infragistics.Win.Misc.UltraExpandableGroupBoxPanel();
            this._YSICalibrationForm_Toolbars_Dock_Area_Left = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
            this.ultraToolbarsManager1 = new Infragistics.Win.UltraWinToolbars.UltraToolbarsManager();
            this._YSICalibrationForm_Toolbars_Dock_Area_Right = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
            this._YSICalibrationForm_Toolbars_Dock_Area_Top = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
            this._YSICalibrationForm_Toolbars_Dock_Area_Bottom = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
            this.edgePrintDocument1 = new SyreRa.EDGE.Extra.Controls.EDGEPrintDocument();
            this.ultraPrintPreviewDialog1 = new Infragistics.Win.Printing.UltraPrintPreviewDialog();
            this.panel1.SuspendLayout();
            this.flowLayoutPanel1.SuspendLayout();
            this.panel2.SuspendLayout();
            this.flowLayoutPanel2.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.generalSectionControl)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.phSectionTableControl)).BeginInit();
            this.phSectionTableControl.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.condSectionControl)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.tempSectionControl)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.orpSectionControl)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.doSectionControl)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.turbSectionTableControl)).BeginInit();
            this.turbSectionTableControl.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.presSectionTableControl)).BeginInit();
            this.presSectionTableControl.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.manfSectionTableControl)).BeginInit();
            this.manfSectionTableControl.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.ultraToolbarsManager1)).BeginInit();
            this.SuspendLayout();
            // 
            // panel1
            // 
            this.panel1.AutoScroll = true;
            this.panel1.BackColor = System.Drawing.SystemColors.ControlLightLight;
            this.panel1.Controls.Add(this.flowLayoutPanel1);
            this.panel1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.panel1.Location = new System.Drawing.Point(0, 25);
            this.panel1.Name = "panel1";
            this.panel1.Size = new System.Drawing.Size(1074, 674);
            this.panel1.TabIndex = 0;
            // 
            // flowLayoutPanel1
            // 
            this.flowLayoutPanel1.AutoSize = true;
            this.flowLayoutPanel1.Controls.Add(this.panel2);
            this.flowLayoutPanel1.Controls.Add(this.flowLayoutPanel2);
            this.flowLayoutPanel1.FlowDirection = System.Windows.Forms.FlowDirection.TopDown;
            this.flowLayoutPanel1.Location = new System.Drawing.Point(0, 0);
            this.flowLayoutPanel1.Name = "flowLayoutPanel1";
            this.flowLayoutPanel1.Size = new System.Drawing.Size(806, 1152);
            this.flowLayoutPanel1.TabIndex = 4;
            this.flowLayoutPanel1.WrapContents = false;
            // 
            // panel2
            // 
            this.panel2.Controls.Add(this.navigationControl1);
            this.panel2.Controls.Add(this.label1);
            this.panel2.Location = new System.Drawing.Point(3, 3);
            this.panel2.Name = "panel2";
            this.panel2.Size = new System.Drawing.Size(797, 51);
            this.panel2.TabIndex = 0;
            // 
            // navigationControl1
            // 
            this.navigationControl1.AutoSize = true;
            this.navigationControl1.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink;
            this.navigationControl1.Location = new System.Drawing.Point(644, 19);
            this.navigationControl1.Name = "navigationControl1";
            this.navigationControl1.PageTotal = 0;
            this.navigationControl1.Size = new System.Drawing.Size(150, 24);
            this.navigationControl1.TabIndex = 1;
            this.navigationControl1.PageChange += new System.EventHandler<EDGE.CustomForms.Controls.NavigationControl.PageChangeEventArgs>(this.PageNavigationControl_PageChange);
            this.navigationControl1.Load += new System.EventHandler(this.navigationControl1_Load);
            // 
            // label1
            // 
            this.label1.AutoSize = true;
            this.label1.Font = new System.Drawing.Font("Arial Narrow", 27.75F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.label1.Location = new System.Drawing.Point(253, 0);
            this.label1.Name = "label1";
            this.label1.Size = new System.Drawing.Size(292, 43);
            this.label1.TabIndex = 0;
            this.label1.Text = "YSICalibration Form";
            this.label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // flowLayoutPanel2
            // 
            this.flowLayoutPanel2.AutoSize = true;
            this.flowLayoutPanel2.Controls.Add(this.generalSectionControl);
            this.flowLayoutPanel2.Controls.Add(this.phSectionTableControl);
            this.flowLayoutPanel2.Controls.Add(this.condSectionControl);
            this.flowLayoutPanel2.Controls.Add(this.tempSectionControl);
            this.flowLayoutPanel2.Controls.Add(this.orpSectionControl);
            this.flowLayoutPanel2.Controls.Add(this.doSectionControl);
            this.flowLayoutPanel2.Controls.Add(this.turbSectionTableControl);
            this.flowLayoutPanel2.Controls.Add(this.presSectionTableControl);
            this.flowLayoutPanel2.Controls.Add(this.manfSectionTableControl);
            this.flowLayoutPanel2.FlowDirection = System.Windows.Forms.FlowDirection.TopDown;
            this.flowLayoutPanel2.Location = new System.Drawing.Point(3, 60);
            this.flowLayoutPanel2.Name = "flowLayoutPanel2";
            this.flowLayoutPanel2.Size = new System.Drawing.Size(800, 963);
            this.flowLayoutPanel2.TabIndex = 15;
            // 
            // generalSectionControl
            // 
            appearance1.FontData.BoldAsString = "True";
            this.generalSectionControl.Appearance = appearance1;
            this.generalSectionControl.EdgeFormat = null;
            this.generalSectionControl.ExpandedSize = new System.Drawing.Size(794, 34);
            this.generalSectionControl.Location = new System.Drawing.Point(3, 3);
            this.generalSectionControl.Name = "generalSectionControl";
            this.generalSectionControl.NoRowEventHandler = null;
            this.generalSectionControl.SectionName = null;
            this.generalSectionControl.SectionTitle = "General Calibration";
            this.generalSectionControl.Size = new System.Drawing.Size(794, 34);
            this.generalSectionControl.TabIndex = 2;
            this.generalSectionControl.Text = "General Calibration";
            this.generalSectionControl.VerticleControlSpacing = 28;
            // 
            // phSectionTableControl
            // 
            this.phSectionTableControl.AutoSizeHeight = true;
            this.phSectionTableControl.ColumnAutoFit = Infragistics.Win.UltraWinGrid.AutoFitStyle.None;
            this.phSectionTableControl.Controls.Add(this.ultraExpandableGroupBoxPanel4);
            this.phSectionTableControl.EdgeFormat = null;
            this.phSectionTableControl.ExpandedSize = new System.Drawing.Size(794, 165);
            this.phSectionTableControl.Location = new System.Drawing.Point(3, 43);
            this.phSectionTableControl.Name = "phSectionTableControl";
            this.phSectionTableControl.SectionName = null;
            this.phSectionTableControl.SectionTitle = "dataSectionTableControl1";
            this.phSectionTableControl.ShowAlert = false;
            this.phSectionTableControl.Size = new System.Drawing.Size(794, 165);
            this.phSectionTableControl.SPMTableDetails = null;
            this.phSectionTableControl.TabIndex = 12;
            this.phSectionTableControl.Text = "dataSectionTableControl1";
            // 
            // ultraExpandableGroupBoxPanel4
            // 
            this.ultraExpandableGroupBoxPanel4.Dock = System.Windows.Forms.DockStyle.Fill;
            this.ultraExpandableGroupBoxPanel4.Location = new System.Drawing.Point(3, 19);
            this.ultraExpandableGroupBoxPanel4.Name = "ultraExpandableGroupBoxPanel4";
            this.ultraExpandableGroupBoxPanel4.Size = new System.Drawing.Size(788, 143);
            this.ultraExpandableGroupBoxPanel4.TabIndex = 0;
            // 
            // condSectionControl
            // 
            appearance2.FontData.BoldAsString = "True";
            this.condSectionControl.Appearance = appearance2;
            this.condSectionControl.EdgeFormat = null;
            this.condSectionControl.ExpandedSize = new System.Drawing.Size(794, 30);
            this.condSectionControl.Location = new System.Drawing.Point(3, 214);
            this.condSectionControl.Name = "condSectionControl";
            this.condSectionControl.NoRowEventHandler = null;
            this.condSectionControl.SectionName = null;
            this.condSectionControl.SectionTitle = "SP Cond";
            this.condSectionControl.Size = new System.Drawing.Size(794, 30);
            this.condSectionControl.TabIndex = 4;
            this.condSectionControl.Text = "SP Cond";
            this.condSectionControl.VerticleControlSpacing = 28;
            // 
            // tempSectionControl
            // 
            appearance3.FontData.BoldAsString = "True";
            this.tempSectionControl.Appearance = appearance3;
            this.tempSectionControl.EdgeFormat = null;
            this.tempSectionControl.ExpandedSize = new System.Drawing.Size(794, 30);
            this.tempSectionControl.Location = new System.Drawing.Point(3, 250);
            this.tempSectionControl.Name = "tempSectionControl";
            this.tempSectionControl.NoRowEventHandler = null;
            this.tempSectionControl.SectionName = null;
            this.tempSectionControl.SectionTitle = "Temperature";
            this.tempSectionControl.Size = new System.Drawing.Size(794, 30);
            this.tempSectionControl.TabIndex = 5;
            this.tempSectionControl.Text = "Temperature";
            this.tempSectionControl.VerticleControlSpacing = 28;
            // 
            // orpSectionControl
            // 
            appearance4.FontData.BoldAsString = "True";
            this.orpSectionControl.Appearance = appearance4;
            this.orpSectionControl.EdgeFormat = null;
            this.orpSectionControl.ExpandedSize = new System.Drawing.Size(794, 37);
            this.orpSectionControl.Location = new System.Drawing.Point(3, 286);
            this.orpSectionControl.Name = "orpSectionControl";
            this.orpSectionControl.NoRowEventHandler = null;
            this.orpSectionControl.SectionName = null;
            this.orpSectionControl.SectionTitle = "ORP";
            this.orpSectionControl.Size = new System.Drawing.Size(794, 37);
            this.orpSectionControl.TabIndex = 1;
            this.orpSectionControl.Text = "ORP";
            this.orpSectionControl.VerticleControlSpacing = 28;
            // 
            // doSectionControl
            // 
            appearance5.FontData.BoldAsString = "True";
            this.doSectionControl.Appearance = appearance5;
            this.doSectionControl.EdgeFormat = null;
            this.doSectionControl.ExpandedSize = new System.Drawing.Size(794, 35);
            this.doSectionControl.Location = new System.Drawing.Point(3, 329);
            this.doSectionControl.Name = "doSectionControl";
            this.doSectionControl.NoRowEventHandler = null;
            this.doSectionControl.SectionName = null;
            this.doSectionControl.SectionTitle = "DO";
            this.doSectionControl.Size = new System.Drawing.Size(794, 35);
            this.doSectionControl.TabIndex = 6;
            this.doSectionControl.Text = "DO";
            this.doSectionControl.VerticleControlSpacing = 28;
            // 
            // turbSectionTableControl
            // 
            this.turbSectionTableControl.AutoSizeHeight = true;
            this.turbSectionTableControl.ColumnAutoFit = Infragistics.Win.UltraWinGrid.AutoFitStyle.None;
            this.turbSectionTableControl.Controls.Add(this.ultraExpandableGroupBoxPanel1);
            this.turbSectionTableControl.EdgeFormat = null;
            this.turbSectionTableControl.ExpandedSize = new System.Drawing.Size(794, 205);
            this.turbSectionTableControl.Location = new System.Drawing.Point(3, 370);
            this.turbSectionTableControl.Name = "turbSectionTableControl";
            this.turbSectionTableControl.SectionName = null;
            this.turbSectionTableControl.SectionTitle = "dataSectionTableControl2";
            this.turbSectionTableControl.ShowAlert = false;
            this.turbSectionTableControl.Size = new System.Drawing.Size(794, 205);
            this.turbSectionTableControl.SPMTableDetails = null;
            this.turbSectionTableControl.TabIndex = 13;
            this.turbSectionTableControl.Text = "dataSectionTableControl2";
            // 
            // ultraExpandableGroupBoxPanel1
            // 
            this.ultraExpandableGroupBoxPanel1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.ultraExpandableGroupBoxPanel1.Location = new System.Drawing.Point(3, 19);
            this.ultraExpandableGroupBoxPanel1.Name = "ultraExpandableGroupBoxPanel1";
            this.ultraExpandableGroupBoxPanel1.Size = new System.Drawing.Size(788, 183);
            this.ultraExpandableGroupBoxPanel1.TabIndex = 0;
            // 
            // presSectionTableControl
            // 
            this.presSectionTableControl.AutoSizeHeight = true;
            this.presSectionTableControl.ColumnAutoFit = Infragistics.Win.UltraWinGrid.AutoFitStyle.None;
            this.presSectionTableControl.Controls.Add(this.ultraExpandableGroupBoxPanel2);
            this.presSectionTableControl.EdgeFormat = null;
            this.presSectionTableControl.ExpandedSize = new System.Drawing.Size(794, 185);
            this.presSectionTableControl.Location = new System.Drawing.Point(3, 581);
            this.presSectionTableControl.Name = "presSectionTableControl";
            this.presSectionTableControl.SectionName = null;
            this.presSectionTableControl.SectionTitle = "Preservative";
            this.presSectionTableControl.ShowAlert = false;
            this.presSectionTableControl.Size = new System.Drawing.Size(794, 185);
            this.presSectionTableControl.SPMTableDetails = null;
            this.presSectionTableControl.TabIndex = 18;
            this.presSectionTableControl.Text = "Preservative";
            // 
            // ultraExpandableGroupBoxPanel2
            // 
            this.ultraExpandableGroupBoxPanel2.Dock = System.Windows.Forms.DockStyle.Fill;
            this.ultraExpandableGroupBoxPanel2.Location = new System.Drawing.Point(3, 19);
            this.ultraExpandableGroupBoxPanel2.Name = "ultraExpandableGroupBoxPanel2";
            this.ultraExpandableGroupBoxPanel2.Size = new System.Drawing.Size(788, 163);
            this.ultraExpandableGroupBoxPanel2.TabIndex = 0;
            // 
            // manfSectionTableControl
            // 
            this.manfSectionTableControl.AutoSizeHeight = true;
            this.manfSectionTableControl.ColumnAutoFit = Infragistics.Win.UltraWinGrid.AutoFitStyle.None;
            this.manfSectionTableControl.Controls.Add(this.ultraExpandableGroupBoxPanel3);
            this.manfSectionTableControl.EdgeFormat = null;
            this.manfSectionTableControl.ExpandedSize = new System.Drawing.Size(794, 188);
            this.manfSectionTableControl.Location = new System.Drawing.Point(3, 772);
            this.manfSectionTableControl.Name = "manfSectionTableControl";
            this.manfSectionTableControl.SectionName = null;
            this.manfSectionTableControl.SectionTitle = "dataSectionTableControl3";
            this.manfSectionTableControl.ShowAlert = false;
            this.manfSectionTableControl.Size = new System.Drawing.Size(794, 188);
            this.manfSectionTableControl.SPMTableDetails = null;
            this.manfSectionTableControl.TabIndex = 14;
            this.manfSectionTableControl.Text = "dataSectionTableControl3";
            // 
            // ultraExpandableGroupBoxPanel3
            // 
            this.ultraExpandableGroupBoxPanel3.Dock = System.Windows.Forms.DockStyle.Fill;
            this.ultraExpandableGroupBoxPanel3.Location = new System.Drawing.Point(3, 19);
            this.ultraExpandableGroupBoxPanel3.Name = "ultraExpandableGroupBoxPanel3";
            this.ultraExpandableGroupBoxPanel3.Size = new System.Drawing.Size(788, 166);
            this.ultraExpandableGroupBoxPanel3.TabIndex = 0;
            // 
            // _YSICalibrationForm_Toolbars_Dock_Area_Left
            // 
            this._YSICalibrationForm_Toolbars_Dock_Area_Left.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
            this._YSICalibrationForm_Toolbars_Dock_Area_Left.BackColor = System.Drawing.SystemColors.Control;
            this._YSICalibrationForm_Toolbars_Dock_Area_Left.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Left;
            this._YSICalibrationForm_Toolbars_Dock_Area_Left.ForeColor = System.Drawing.SystemColors.ControlText;
            this._YSICalibrationForm_Toolbars_Dock_Area_Left.Location = new System.Drawing.Point(0, 25);
            this._YSICalibrationForm_Toolbars_Dock_Area_Left.Name = "_YSICalibrationForm_Toolbars_Dock_Area_Left";
            this._YSICalibrationForm_Toolbars_Dock_Area_Left.Size = new System.Drawing.Size(0, 674);
            this._YSICalibrationForm_Toolbars_Dock_Area_Left.ToolbarsManager = this.ultraToolbarsManager1;
            // 
            // ultraToolbarsManager1
            // 
            this.ultraToolbarsManager1.DesignerFlags = 1;
            this.ultraToolbarsManager1.DockWithinContainer = this;
            this.ultraToolbarsManager1.DockWithinContainerBaseType = typeof(System.Windows.Forms.Form);
            this.ultraToolbarsManager1.ShowQuickCustomizeButton = false;
            ultraToolbar1.DockedColumn = 0;
            ultraToolbar1.DockedRow = 0;
            ultraToolbar1.NonInheritedTools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
            buttonTool1,
            buttonTool2,
            buttonTool3,
            buttonTool4,
            buttonTool5,
            popupMenuTool1,
            buttonTool6});
            ultraToolbar1.Text = "toolbar";
            this.ultraToolbarsManager1.Toolbars.AddRange(new Infragistics.Win.UltraWinToolbars.UltraToolbar[] {
            ultraToolbar1});
            buttonTool7.SharedPropsInternal.Caption = "New";
            buttonTool7.SharedPropsInternal.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.TextOnlyAlways;
            buttonTool8.SharedPropsInternal.Caption = "Save";
            buttonTool8.SharedPropsInternal.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.TextOnlyAlways;
            buttonTool9.SharedPropsInternal.Caption = "Delete";
            buttonTool9.SharedPropsInternal.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.TextOnlyAlways;
            buttonTool10.SharedPropsInternal.Caption = "Print";
            buttonTool10.SharedPropsInternal.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.TextOnlyAlways;
            buttonTool11.SharedPropsInternal.Caption = "Max/Restore";
            buttonTool11.SharedPropsInternal.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.TextOnlyAlways;
            buttonTool12.SharedPropsInternal.Caption = "Test Sections";
            buttonTool12.SharedPropsInternal.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.TextOnlyAlways;
            popupMenuTool2.SharedPropsInternal.Caption = "Setup";
            popupMenuTool2.Tools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
            buttonTool13,
            buttonTool14,
            buttonTool15,
            buttonTool16,
            buttonTool17,
            buttonTool18,
            buttonTool19,
            buttonTool20,
            buttonTool21});
            buttonTool22.SharedPropsInternal.Caption = "General Section";
            buttonTool23.SharedPropsInternal.Caption = "SP Cond";
            buttonTool24.SharedPropsInternal.Caption = "Temp";
            buttonTool25.SharedPropsInternal.Caption = "ORP";
            buttonTool26.SharedPropsInternal.Caption = "DO";
            buttonTool27.SharedPropsInternal.Caption = "PH";
            buttonTool28.SharedPropsInternal.Caption = "TURB";
            buttonTool29.SharedPropsInternal.Caption = "MANF";
            buttonTool30.SharedPropsInternal.Caption = "Order";
            buttonTool30.SharedPropsInternal.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.TextOnlyAlways;
            buttonTool31.SharedPropsInternal.Caption = "DO2";
            buttonTool32.SharedPropsInternal.Caption = "DO3";
            buttonTool33.SharedPropsInternal.Caption = "EQUIP";
            buttonTool34.SharedPropsInternal.Caption = "PRES";
            this.ultraToolbarsManager1.Tools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
            buttonTool7,
            buttonTool8,
            buttonTool9,
            buttonTool10,
            buttonTool11,
            buttonTool12,
            popupMenuTool2,
            buttonTool22,
            buttonTool23,
            buttonTool24,
            buttonTool25,
            buttonTool26,
            buttonTool27,
            buttonTool28,
            buttonTool29,
            buttonTool30,
            buttonTool31,
            buttonTool32,
            buttonTool33,
            buttonTool34});
            this.ultraToolbarsManager1.BeforeToolbarListDropdown += new Infragistics.Win.UltraWinToolbars.BeforeToolbarListDropdownEventHandler(this.ultraToolbarsManager1_BeforeToolbarListDropdown);
            this.ultraToolbarsManager1.ToolClick += new Infragistics.Win.UltraWinToolbars.ToolClickEventHandler(this.ultraToolbarsManager1_ToolClick);
            // 
            // _YSICalibrationForm_Toolbars_Dock_Area_Right
            // 
            this._YSICalibrationForm_Toolbars_Dock_Area_Right.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
            this._YSICalibrationForm_Toolbars_Dock_Area_Right.BackColor = System.Drawing.SystemColors.Control;
            this._YSICalibrationForm_Toolbars_Dock_Area_Right.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Right;
            this._YSICalibrationForm_Toolbars_Dock_Area_Right.ForeColor = System.Drawing.SystemColors.ControlText;
            this._YSICalibrationForm_Toolbars_Dock_Area_Right.Location = new System.Drawing.Point(1074, 25);
            this._YSICalibrationForm_Toolbars_Dock_Area_Right.Name = "_YSICalibrationForm_Toolbars_Dock_Area_Right";
            this._YSICalibrationForm_Toolbars_Dock_Area_Right.Size = new System.Drawing.Size(0, 674);
            this._YSICalibrationForm_Toolbars_Dock_Area_Right.ToolbarsManager = this.ultraToolbarsManager1;
            // 
            // _YSICalibrationForm_Toolbars_Dock_Area_Top
            // 
            this._YSICalibrationForm_Toolbars_Dock_Area_Top.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
            this._YSICalibrationForm_Toolbars_Dock_Area_Top.BackColor = System.Drawing.SystemColors.Control;
            this._YSICalibrationForm_Toolbars_Dock_Area_Top.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Top;
            this._YSICalibrationForm_Toolbars_Dock_Area_Top.ForeColor = System.Drawing.SystemColors.ControlText;
            this._YSICalibrationForm_Toolbars_Dock_Area_Top.Location = new System.Drawing.Point(0, 0);
            this._YSICalibrationForm_Toolbars_Dock_Area_Top.Name = "_YSICalibrationForm_Toolbars_Dock_Area_Top";
            this._YSICalibrationForm_Toolbars_Dock_Area_Top.Size = new System.Drawing.Size(1074, 25);
            this._YSICalibrationForm_Toolbars_Dock_Area_Top.ToolbarsManager = this.ultraToolbarsManager1;
            // 
            // _YSICalibrationForm_Toolbars_Dock_Area_Bottom
            // 
            this._YSICalibrationForm_Toolbars_Dock_Area_Bottom.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
            this._YSICalibrationForm_Toolbars_Dock_Area_Bottom.BackColor = System.Drawing.SystemColors.Control;
            this._YSICalibrationForm_Toolbars_Dock_Area_Bottom.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Bottom;
            this._YSICalibrationForm_Toolbars_Dock_Area_Bottom.ForeColor = System.Drawing.SystemColors.ControlText;
            this._YSICalibrationForm_Toolbars_Dock_Area_Bottom.Location = new System.Drawing.Point(0, 699);
            this._YSICalibrationForm_Toolbars_Dock_Area_Bottom.Name = "_YSICalibrationForm_Toolbars_Dock_Area_Bottom";
            this._YSICalibrationForm_Toolbars_Dock_Area_Bottom.Size = new System.Drawing.Size(1074, 0);
            this._YSICalibrationForm_Toolbars_Dock_Area_Bottom.ToolbarsManager = this.ultraToolbarsManager1;
            // 
            // edgePrintDocument1
            // 
            this.edgePrintDocument1.Control = this.flowLayoutPanel1;
            this.edgePrintDocument1.HorazontalPresentationValue = SyreRa.EDGE.Extra.Controls.EDGEPrintDocument.HorazontalPresentation.Center;
            this.edgePrintDocument1.IgnorePanels = true;
            this.edgePrintDocument1.PageBreakOnControl = false;
            this.edgePrintDocument1.VerticalPresentationValue = SyreRa.EDGE.Extra.Controls.EDGEPrintDocument.VerticalPresentation.Top;
            // 
            // ultraPrintPreviewDialog1
            // 
            this.ultraPrintPreviewDialog1.Document = this.edgePrintDocument1;
            this.ultraPrintPreviewDialog1.Name = "ultraPrintPreviewDialog1";
            // 
            // YSICalibrationForm
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(1074, 699);
            this.Controls.Add(this.panel1);
            this.Controls.Add(this._YSICalibrationForm_Toolbars_Dock_Area_Left);
            this.Controls.Add(this._YSICalibrationForm_Toolbars_Dock_Area_Right);
            this.Controls.Add(this._YSICalibrationForm_Toolbars_Dock_Area_Bottom);
            this.Controls.Add(this._YSICalibrationForm_Toolbars_Dock_Area_Top);
            this.Name = "YSICalibrationForm";
            this.Text = "YSICalibrationForm";
            this.panel1.ResumeLayout(false);
            this.panel1.PerformLayout();
            this.flowLayoutPanel1.ResumeLayout(false);
            this.flowLayoutPanel1.PerformLayout();
            this.panel2.ResumeLayout(false);
            this.panel2.PerformLayout();
            this.flowLayoutPanel2.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.generalSectionControl)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.phSectionTableControl)).EndInit();
            this.phSectionTableControl.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.condSectionControl)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.tempSectionControl)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.orpSectionControl)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.doSectionControl)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.turbSectionTableControl)).EndInit();
            this.turbSectionTableControl.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.presSectionTableControl)).EndInit();
            this.presSectionTableControl.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.manfSectionTableControl)).EndInit();
            this.manfSectionTableControl.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.ultraToolbarsManager1)).EndInit();
            this.ResumeLayout(false);

        }

        #endregion

        private System.Windows.Forms.Panel panel1;
        private System.Windows.Forms.Panel panel2;
        private System.Windows.Forms.Label label1;
        private Infragistics.Win.UltraWinToolbars.UltraToolbarsManager ultraToolbarsManager1;
        private Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea _YSICalibrationForm_Toolbars_Dock_Area_Left;
        private Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea _YSICalibrationForm_Toolbars_Dock_Area_Right;
        private Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea _YSICalibrationForm_Toolbars_Dock_Area_Bottom;
        private Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea _YSICalibrationForm_Toolbars_Dock_Area_Top;
        private EDGE.CustomForms.Controls.DataSectionControl generalSectionControl;
        private EDGE.CustomForms.Controls.DataSectionControl condSectionControl;
        private System.Windows.Forms.FlowLayoutPanel flowLayoutPanel1;
        private EDGE.CustomForms.Controls.DataSectionControl tempSectionControl;
        private EDGE.CustomForms.Controls.DataSectionControl orpSectionControl;
        private EDGE.CustomForms.Controls.DataSectionControl doSectionControl;
        private EDGE.CustomForms.Controls.DataSectionTableControl phSectionTableControl;
        private Infragistics.Win.Misc.UltraExpandableGroupBoxPanel ultraExpandableGroupBoxPanel4;
        private EDGE.CustomForms.Controls.DataSectionTableControl turbSectionTableControl;
        private Infragistics.Win.Misc.UltraExpandableGroupBoxPanel ultraExpandableGroupBoxPanel1;
        private EDGE.CustomForms.Controls.DataSectionTableControl manfSectionTableControl;
        private Infragistics.Win.Misc.UltraExpandableGroupBoxPanel ultraExpandableGroupBoxPanel3;
        private EDGE.CustomForms.Controls.NavigationControl navigationControl1;
        private SyreRa.EDGE.Extra.Controls.EDGEPrintDocument edgePrintDocument1;
        private Infragistics.Win.Printing.UltraPrintPreviewDialog ultraPrintPreviewDialog1;
        private System.Windows.Forms.FlowLayoutPanel flowLayoutPanel2;
        private EDGE.CustomForms.Controls.DataSectionTableControl presSectionTableControl;
        private Infragistics.Win.Misc.UltraExpandableGroupBoxPanel ultraExpandableGroupBoxPanel2;
    }
}
