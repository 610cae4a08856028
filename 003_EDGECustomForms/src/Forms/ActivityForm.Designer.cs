namespace EDGE.CustomForms.Forms
{
    partial class ActivityForm
    {
        /// <summary>
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.IContainer components = null;

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        /// <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Component Designer generated code

        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            Infragistics.Win.UltraWinToolbars.UltraToolbar UltraToolbar1 = new Infragistics.Win.UltraWinToolbars.UltraToolbar("UltraToolbar1");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool1 = new Infragistics.Win.UltraWinToolbars.ButtonTool("New");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool2 = new Infragistics.Win.UltraWinToolbars.ButtonTool("Save");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool3 = new Infragistics.Win.UltraWinToolbars.ButtonTool("Delete");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool4 = new Infragistics.Win.UltraWinToolbars.ButtonTool("Print");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool9 = new Infragistics.Win.UltraWinToolbars.ButtonTool("max_restore");
            Infragistics.Win.UltraWinToolbars.PopupMenuTool popupMenuTool1 = new Infragistics.Win.UltraWinToolbars.PopupMenuTool("setup");
            Infragistics.Win.UltraWinToolbars.PopupMenuTool popupMenuTool2 = new Infragistics.Win.UltraWinToolbars.PopupMenuTool("signature_panel");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool11 = new Infragistics.Win.UltraWinToolbars.ButtonTool("add_files");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonToolNew = new Infragistics.Win.UltraWinToolbars.ButtonTool("New");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonToolDelete = new Infragistics.Win.UltraWinToolbars.ButtonTool("Delete");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonToolSave = new Infragistics.Win.UltraWinToolbars.ButtonTool("Save");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonToolPrint = new Infragistics.Win.UltraWinToolbars.ButtonTool("Print");
            Infragistics.Win.UltraWinToolbars.PopupMenuTool popupMenuTool7 = new Infragistics.Win.UltraWinToolbars.PopupMenuTool("SampleID");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool13 = new Infragistics.Win.UltraWinToolbars.ButtonTool("max_restore");
            Infragistics.Win.UltraWinToolbars.LabelTool labelTool9 = new Infragistics.Win.UltraWinToolbars.LabelTool("Parameters");
            Infragistics.Win.UltraWinToolbars.PopupMenuTool popupMenuTool3 = new Infragistics.Win.UltraWinToolbars.PopupMenuTool("Menu.MAG");
            Infragistics.Win.UltraWinToolbars.PopupMenuTool popupMenuTool4 = new Infragistics.Win.UltraWinToolbars.PopupMenuTool("Menu.Analyte");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool16 = new Infragistics.Win.UltraWinToolbars.ButtonTool("new_results");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool18 = new Infragistics.Win.UltraWinToolbars.ButtonTool("lock");
            Infragistics.Win.UltraWinToolbars.LabelTool labelTool10 = new Infragistics.Win.UltraWinToolbars.LabelTool("cocLabel");
            Infragistics.Win.UltraWinToolbars.ComboBoxTool comboBoxTool1 = new Infragistics.Win.UltraWinToolbars.ComboBoxTool("currentCocSelected");
            Infragistics.Win.ValueList valueList1 = new Infragistics.Win.ValueList(0);
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool37 = new Infragistics.Win.UltraWinToolbars.ButtonTool("NEW_COC");
            Infragistics.Win.UltraWinToolbars.PopupMenuTool popupMenuTool8 = new Infragistics.Win.UltraWinToolbars.PopupMenuTool("Water_Purge_Columns");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool39 = new Infragistics.Win.UltraWinToolbars.ButtonTool("LOCATION_COLUMNS");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool40 = new Infragistics.Win.UltraWinToolbars.ButtonTool("SAMPLE_COLUMNS");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool41 = new Infragistics.Win.UltraWinToolbars.ButtonTool("CLIMATE_CONDITIONS");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool36 = new Infragistics.Win.UltraWinToolbars.ButtonTool("WATER_LEVEL_COLUMNS");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool38 = new Infragistics.Win.UltraWinToolbars.ButtonTool("VOLUMNE_PURGE_COLUMNS");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool42 = new Infragistics.Win.UltraWinToolbars.ButtonTool("WATER_LEVEL_COLUMNS");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool43 = new Infragistics.Win.UltraWinToolbars.ButtonTool("VOLUMNE_PURGE_COLUMNS");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool44 = new Infragistics.Win.UltraWinToolbars.ButtonTool("LOCATION_COLUMNS");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool45 = new Infragistics.Win.UltraWinToolbars.ButtonTool("SAMPLE_COLUMNS");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool46 = new Infragistics.Win.UltraWinToolbars.ButtonTool("CLIMATE_CONDITIONS");
            Infragistics.Win.UltraWinToolbars.PopupMenuTool popupMenuTool19 = new Infragistics.Win.UltraWinToolbars.PopupMenuTool("Settings_Tool");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonToolNewDepthCol = new Infragistics.Win.UltraWinToolbars.ButtonTool("new_depth_column");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool47 = new Infragistics.Win.UltraWinToolbars.ButtonTool("new_depth_column");
            Infragistics.Win.UltraWinToolbars.PopupMenuTool popupMenuTool20 = new Infragistics.Win.UltraWinToolbars.PopupMenuTool("drill_settings");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonToolNewSetCol = new Infragistics.Win.UltraWinToolbars.ButtonTool("new_section");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool48 = new Infragistics.Win.UltraWinToolbars.ButtonTool("new_section");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonToolGeneral = new Infragistics.Win.UltraWinToolbars.ButtonTool("GENERAL_COLUMNS");
            Infragistics.Win.UltraWinToolbars.PopupMenuTool popupMenuTool6 = new Infragistics.Win.UltraWinToolbars.PopupMenuTool("setup");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool49 = new Infragistics.Win.UltraWinToolbars.ButtonTool("GENERAL_COLUMNS");
            Infragistics.Win.UltraWinToolbars.PopupMenuTool popupMenuTool21 = new Infragistics.Win.UltraWinToolbars.PopupMenuTool("drill_settings");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool50 = new Infragistics.Win.UltraWinToolbars.ButtonTool("add_files");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool51 = new Infragistics.Win.UltraWinToolbars.ButtonTool("addSignature");
            Infragistics.Win.UltraWinToolbars.PopupMenuTool popupMenuTool22 = new Infragistics.Win.UltraWinToolbars.PopupMenuTool("signature_panel");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool52 = new Infragistics.Win.UltraWinToolbars.ButtonTool("addSignature");
            Infragistics.Win.Appearance appearance1 = new Infragistics.Win.Appearance();
            this.flowLayoutPanel1 = new System.Windows.Forms.FlowLayoutPanel();
            this.panel2 = new System.Windows.Forms.Panel();
            this._logoPictureBox = new System.Windows.Forms.PictureBox();
            this._pageNavigationControl = new EDGE.CustomForms.Controls.NavigationControl();
            this._titleLabel = new System.Windows.Forms.Label();
            this._generalDataSectionControl = new EDGE.CustomForms.Controls.DataSectionControl();
            this.flowLayoutPanel2 = new System.Windows.Forms.FlowLayoutPanel();
            this._messageUltraExpandableGroupBox = new Infragistics.Win.Misc.UltraExpandableGroupBox();
            this.ultraExpandableGroupBoxPanel3 = new Infragistics.Win.Misc.UltraExpandableGroupBoxPanel();
            this._messageRichTextBox = new System.Windows.Forms.RichTextBox();
            this.ultraExpandableGroupBox2 = new Infragistics.Win.Misc.UltraExpandableGroupBox();
            this.ultraExpandableGroupBoxPanel2 = new Infragistics.Win.Misc.UltraExpandableGroupBoxPanel();
            this.ucSignature1 = new SyreRa.EDGE.ucSignature();
            this.ultraExpandableGroupBox3 = new Infragistics.Win.Misc.UltraExpandableGroupBox();
            this.ultraExpandableGroupBoxPanel4 = new Infragistics.Win.Misc.UltraExpandableGroupBoxPanel();
            this.ucSignature2 = new SyreRa.EDGE.ucSignature();
            this.sigFlowLayoutPanel = new System.Windows.Forms.FlowLayoutPanel();
            this._SurfaceWaterMonitoring_Toolbars_Dock_Area_Top = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
            this.ultraToolbarsManager1 = new Infragistics.Win.UltraWinToolbars.UltraToolbarsManager(this.components);
            this._SurfaceWaterMonitoring_Toolbars_Dock_Area_Bottom = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
            this._SurfaceWaterMonitoring_Toolbars_Dock_Area_Left = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
            this._SurfaceWaterMonitoring_Toolbars_Dock_Area_Right = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
            this.ActivityForm_Fill_Panel = new System.Windows.Forms.Panel();
            this._ultraPrintPreviewDialog = new Infragistics.Win.Printing.UltraPrintPreviewDialog(this.components);
            this._edgePrintDocument = new SyreRa.EDGE.Extra.Controls.EDGEPrintDocument();
            this.flowLayoutPanel1.SuspendLayout();
            this.panel2.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this._logoPictureBox)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this._generalDataSectionControl)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this._messageUltraExpandableGroupBox)).BeginInit();
            this._messageUltraExpandableGroupBox.SuspendLayout();
            this.ultraExpandableGroupBoxPanel3.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.ultraExpandableGroupBox2)).BeginInit();
            this.ultraExpandableGroupBox2.SuspendLayout();
            this.ultraExpandableGroupBoxPanel2.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.ultraExpandableGroupBox3)).BeginInit();
            this.ultraExpandableGroupBox3.SuspendLayout();
            this.ultraExpandableGroupBoxPanel4.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.ultraToolbarsManager1)).BeginInit();
            this.ActivityForm_Fill_Panel.SuspendLayout();
            this.SuspendLayout();
            // 
            // flowLayoutPanel1
            // 
            this.flowLayoutPanel1.AutoSize = true;
            this.flowLayoutPanel1.BackColor = System.Drawing.SystemColors.ControlLightLight;
            this.flowLayoutPanel1.Controls.Add(this.panel2);
            this.flowLayoutPanel1.Controls.Add(this._generalDataSectionControl);
            this.flowLayoutPanel1.Controls.Add(this.flowLayoutPanel2);
            this.flowLayoutPanel1.Controls.Add(this._messageUltraExpandableGroupBox);
            this.flowLayoutPanel1.Controls.Add(this.ultraExpandableGroupBox2);
            this.flowLayoutPanel1.Controls.Add(this.ultraExpandableGroupBox3);
            this.flowLayoutPanel1.Controls.Add(this.sigFlowLayoutPanel);
            this.flowLayoutPanel1.FlowDirection = System.Windows.Forms.FlowDirection.TopDown;
            this.flowLayoutPanel1.Location = new System.Drawing.Point(0, 0);
            this.flowLayoutPanel1.Name = "flowLayoutPanel1";
            this.flowLayoutPanel1.Size = new System.Drawing.Size(701, 720);
            this.flowLayoutPanel1.TabIndex = 1;
            // 
            // panel2
            // 
            this.panel2.Controls.Add(this._logoPictureBox);
            this.panel2.Controls.Add(this._pageNavigationControl);
            this.panel2.Controls.Add(this._titleLabel);
            this.panel2.Location = new System.Drawing.Point(3, 3);
            this.panel2.Name = "panel2";
            this.panel2.Size = new System.Drawing.Size(679, 50);
            this.panel2.TabIndex = 104;
            // 
            // _logoPictureBox
            // 
            this._logoPictureBox.ImeMode = System.Windows.Forms.ImeMode.NoControl;
            this._logoPictureBox.Location = new System.Drawing.Point(1, 1);
            this._logoPictureBox.Name = "_logoPictureBox";
            this._logoPictureBox.Size = new System.Drawing.Size(200, 48);
            this._logoPictureBox.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom;
            this._logoPictureBox.TabIndex = 108;
            this._logoPictureBox.TabStop = false;
            // 
            // _pageNavigationControl
            // 
            this._pageNavigationControl.AutoSize = true;
            this._pageNavigationControl.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink;
            this._pageNavigationControl.Location = new System.Drawing.Point(509, 10);
            this._pageNavigationControl.Name = "_pageNavigationControl";
            this._pageNavigationControl.PageTotal = 0;
            this._pageNavigationControl.Size = new System.Drawing.Size(150, 24);
            this._pageNavigationControl.TabIndex = 4;
            this._pageNavigationControl.PageChange += new System.EventHandler<EDGE.CustomForms.Controls.NavigationControl.PageChangeEventArgs>(this.PageNavigationControl_PageChange);
            // 
            // _titleLabel
            // 
            this._titleLabel.BackColor = System.Drawing.Color.Transparent;
            this._titleLabel.Font = new System.Drawing.Font("Microsoft Sans Serif", 14.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this._titleLabel.ImeMode = System.Windows.Forms.ImeMode.NoControl;
            this._titleLabel.Location = new System.Drawing.Point(201, 0);
            this._titleLabel.Name = "_titleLabel";
            this._titleLabel.Size = new System.Drawing.Size(312, 50);
            this._titleLabel.TabIndex = 7;
            this._titleLabel.Text = "Activity Form";
            this._titleLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            // 
            // _generalDataSectionControl
            // 
            appearance1.FontData.BoldAsString = "True";
            this._generalDataSectionControl.Appearance = appearance1;
            this._generalDataSectionControl.EdgeFormat = null;
            this._generalDataSectionControl.ExpandedSize = new System.Drawing.Size(679, 59);
            this._generalDataSectionControl.Location = new System.Drawing.Point(3, 59);
            this._generalDataSectionControl.Name = "_generalDataSectionControl";
            this._generalDataSectionControl.NoRowEventHandler = null;
            this._generalDataSectionControl.SectionName = null;
            this._generalDataSectionControl.SectionTitle = "General";
            this._generalDataSectionControl.Size = new System.Drawing.Size(679, 59);
            this._generalDataSectionControl.TabIndex = 109;
            this._generalDataSectionControl.Text = "General";
            this._generalDataSectionControl.VerticleControlSpacing = 28;
            // 
            // flowLayoutPanel2
            // 
            this.flowLayoutPanel2.AutoSize = true;
            this.flowLayoutPanel2.FlowDirection = System.Windows.Forms.FlowDirection.TopDown;
            this.flowLayoutPanel2.Location = new System.Drawing.Point(3, 124);
            this.flowLayoutPanel2.Name = "flowLayoutPanel2";
            this.flowLayoutPanel2.Size = new System.Drawing.Size(0, 0);
            this.flowLayoutPanel2.TabIndex = 106;
            // 
            // _messageUltraExpandableGroupBox
            // 
            this._messageUltraExpandableGroupBox.Controls.Add(this.ultraExpandableGroupBoxPanel3);
            this._messageUltraExpandableGroupBox.ExpandedSize = new System.Drawing.Size(679, 99);
            this._messageUltraExpandableGroupBox.Location = new System.Drawing.Point(3, 130);
            this._messageUltraExpandableGroupBox.Name = "_messageUltraExpandableGroupBox";
            this._messageUltraExpandableGroupBox.Size = new System.Drawing.Size(679, 99);
            this._messageUltraExpandableGroupBox.TabIndex = 107;
            this._messageUltraExpandableGroupBox.Text = "Message";
            // 
            // ultraExpandableGroupBoxPanel3
            // 
            this.ultraExpandableGroupBoxPanel3.Controls.Add(this._messageRichTextBox);
            this.ultraExpandableGroupBoxPanel3.Dock = System.Windows.Forms.DockStyle.Fill;
            this.ultraExpandableGroupBoxPanel3.Location = new System.Drawing.Point(3, 19);
            this.ultraExpandableGroupBoxPanel3.Name = "ultraExpandableGroupBoxPanel3";
            this.ultraExpandableGroupBoxPanel3.Size = new System.Drawing.Size(673, 77);
            this.ultraExpandableGroupBoxPanel3.TabIndex = 0;
            // 
            // _messageRichTextBox
            // 
            this._messageRichTextBox.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this._messageRichTextBox.Location = new System.Drawing.Point(3, 0);
            this._messageRichTextBox.Name = "_messageRichTextBox";
            this._messageRichTextBox.ReadOnly = true;
            this._messageRichTextBox.Size = new System.Drawing.Size(667, 74);
            this._messageRichTextBox.TabIndex = 0;
            this._messageRichTextBox.Text = "";
            // 
            // ultraExpandableGroupBox2
            // 
            this.ultraExpandableGroupBox2.Controls.Add(this.ultraExpandableGroupBoxPanel2);
            this.ultraExpandableGroupBox2.ExpandedSize = new System.Drawing.Size(679, 185);
            this.ultraExpandableGroupBox2.Location = new System.Drawing.Point(3, 235);
            this.ultraExpandableGroupBox2.Name = "ultraExpandableGroupBox2";
            this.ultraExpandableGroupBox2.Size = new System.Drawing.Size(679, 185);
            this.ultraExpandableGroupBox2.TabIndex = 105;
            this.ultraExpandableGroupBox2.Text = "Signature";
            this.ultraExpandableGroupBox2.Visible = false;
            // 
            // ultraExpandableGroupBoxPanel2
            // 
            this.ultraExpandableGroupBoxPanel2.Controls.Add(this.ucSignature1);
            this.ultraExpandableGroupBoxPanel2.Dock = System.Windows.Forms.DockStyle.Fill;
            this.ultraExpandableGroupBoxPanel2.Location = new System.Drawing.Point(3, 19);
            this.ultraExpandableGroupBoxPanel2.Name = "ultraExpandableGroupBoxPanel2";
            this.ultraExpandableGroupBoxPanel2.Size = new System.Drawing.Size(673, 163);
            this.ultraExpandableGroupBoxPanel2.TabIndex = 0;
            // 
            // ucSignature1
            // 
            this.ucSignature1.DataRow = null;
            this.ucSignature1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.ucSignature1.EDGEFormat = null;
            this.ucSignature1.Location = new System.Drawing.Point(0, 0);
            this.ucSignature1.Name = "ucSignature1";
            this.ucSignature1.ShowControlPanel = true;
            this.ucSignature1.SignatureAuthor = "";
            this.ucSignature1.SignatureDate = new System.DateTime(2015, 8, 14, 22, 25, 18, 333);
            this.ucSignature1.SignatureName = null;
            this.ucSignature1.Size = new System.Drawing.Size(673, 163);
            this.ucSignature1.TabIndex = 0;
            this.ucSignature1.TabName = null;
            // 
            // ultraExpandableGroupBox3
            // 
            this.ultraExpandableGroupBox3.Controls.Add(this.ultraExpandableGroupBoxPanel4);
            this.ultraExpandableGroupBox3.ExpandedSize = new System.Drawing.Size(679, 185);
            this.ultraExpandableGroupBox3.Location = new System.Drawing.Point(3, 426);
            this.ultraExpandableGroupBox3.Name = "ultraExpandableGroupBox3";
            this.ultraExpandableGroupBox3.Size = new System.Drawing.Size(679, 185);
            this.ultraExpandableGroupBox3.TabIndex = 108;
            this.ultraExpandableGroupBox3.Text = "Signature";
            this.ultraExpandableGroupBox3.Visible = false;
            // 
            // ultraExpandableGroupBoxPanel4
            // 
            this.ultraExpandableGroupBoxPanel4.Controls.Add(this.ucSignature2);
            this.ultraExpandableGroupBoxPanel4.Dock = System.Windows.Forms.DockStyle.Fill;
            this.ultraExpandableGroupBoxPanel4.Location = new System.Drawing.Point(3, 19);
            this.ultraExpandableGroupBoxPanel4.Name = "ultraExpandableGroupBoxPanel4";
            this.ultraExpandableGroupBoxPanel4.Size = new System.Drawing.Size(673, 163);
            this.ultraExpandableGroupBoxPanel4.TabIndex = 0;
            // 
            // ucSignature2
            // 
            this.ucSignature2.DataRow = null;
            this.ucSignature2.Dock = System.Windows.Forms.DockStyle.Fill;
            this.ucSignature2.EDGEFormat = null;
            this.ucSignature2.Location = new System.Drawing.Point(0, 0);
            this.ucSignature2.Name = "ucSignature2";
            this.ucSignature2.ShowControlPanel = true;
            this.ucSignature2.SignatureAuthor = "";
            this.ucSignature2.SignatureDate = new System.DateTime(2015, 8, 14, 22, 25, 18, 601);
            this.ucSignature2.SignatureName = null;
            this.ucSignature2.Size = new System.Drawing.Size(673, 163);
            this.ucSignature2.TabIndex = 0;
            this.ucSignature2.TabName = null;
            // 
            // sigFlowLayoutPanel
            // 
            this.sigFlowLayoutPanel.AutoSize = true;
            this.sigFlowLayoutPanel.FlowDirection = System.Windows.Forms.FlowDirection.TopDown;
            this.sigFlowLayoutPanel.Location = new System.Drawing.Point(3, 617);
            this.sigFlowLayoutPanel.Name = "sigFlowLayoutPanel";
            this.sigFlowLayoutPanel.Size = new System.Drawing.Size(0, 0);
            this.sigFlowLayoutPanel.TabIndex = 110;
            // 
            // _SurfaceWaterMonitoring_Toolbars_Dock_Area_Top
            // 
            this._SurfaceWaterMonitoring_Toolbars_Dock_Area_Top.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
            this._SurfaceWaterMonitoring_Toolbars_Dock_Area_Top.BackColor = System.Drawing.SystemColors.Control;
            this._SurfaceWaterMonitoring_Toolbars_Dock_Area_Top.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Top;
            this._SurfaceWaterMonitoring_Toolbars_Dock_Area_Top.ForeColor = System.Drawing.SystemColors.ControlText;
            this._SurfaceWaterMonitoring_Toolbars_Dock_Area_Top.Location = new System.Drawing.Point(0, 0);
            this._SurfaceWaterMonitoring_Toolbars_Dock_Area_Top.Name = "_SurfaceWaterMonitoring_Toolbars_Dock_Area_Top";
            this._SurfaceWaterMonitoring_Toolbars_Dock_Area_Top.Size = new System.Drawing.Size(1016, 25);
            this._SurfaceWaterMonitoring_Toolbars_Dock_Area_Top.ToolbarsManager = this.ultraToolbarsManager1;
            // 
            // ultraToolbarsManager1
            // 
            this.ultraToolbarsManager1.DesignerFlags = 1;
            this.ultraToolbarsManager1.DockWithinContainer = this;
            this.ultraToolbarsManager1.DockWithinContainerBaseType = typeof(System.Windows.Forms.Form);
            this.ultraToolbarsManager1.ShowFullMenusDelay = 500;
            UltraToolbar1.DockedColumn = 0;
            UltraToolbar1.DockedRow = 0;
            UltraToolbar1.FloatingLocation = new System.Drawing.Point(399, 330);
            UltraToolbar1.FloatingSize = new System.Drawing.Size(248, 68);
            popupMenuTool1.InstanceProps.IsFirstInGroup = true;
            UltraToolbar1.NonInheritedTools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
            buttonTool1,
            buttonTool2,
            buttonTool3,
            buttonTool4,
            buttonTool9,
            popupMenuTool1,
            popupMenuTool2,
            buttonTool11});
            UltraToolbar1.Text = "UltraToolbar1";
            this.ultraToolbarsManager1.Toolbars.AddRange(new Infragistics.Win.UltraWinToolbars.UltraToolbar[] {
            UltraToolbar1});
            buttonToolNew.SharedPropsInternal.Caption = "New";
            buttonToolNew.SharedPropsInternal.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.TextOnlyAlways;
            buttonToolDelete.SharedPropsInternal.Caption = "Delete";
            buttonToolDelete.SharedPropsInternal.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.TextOnlyAlways;
            buttonToolSave.SharedPropsInternal.Caption = "Save";
            buttonToolSave.SharedPropsInternal.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.TextOnlyAlways;
            buttonToolPrint.SharedPropsInternal.Caption = "Print";
            buttonToolPrint.SharedPropsInternal.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.TextOnlyAlways;
            popupMenuTool7.SharedPropsInternal.Caption = "Sample:";
            buttonTool13.SharedPropsInternal.Caption = "Max/Restore";
            buttonTool13.SharedPropsInternal.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.TextOnlyAlways;
            labelTool9.SharedPropsInternal.Caption = "Parameters:";
            labelTool9.SharedPropsInternal.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.TextOnlyAlways;
            popupMenuTool3.SharedPropsInternal.Caption = "Group";
            popupMenuTool4.SharedPropsInternal.Caption = "Individual";
            buttonTool16.SharedPropsInternal.Caption = "New Reading";
            buttonTool16.SharedPropsInternal.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.TextOnlyAlways;
            buttonTool18.SharedPropsInternal.Caption = "Lock";
            buttonTool18.SharedPropsInternal.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.TextOnlyAlways;
            labelTool10.SharedPropsInternal.Caption = "Current COC:";
            labelTool10.SharedPropsInternal.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.TextOnlyAlways;
            comboBoxTool1.SharedPropsInternal.Caption = "ComboBoxTool1";
            comboBoxTool1.ValueList = valueList1;
            buttonTool37.SharedPropsInternal.Caption = "New";
            buttonTool37.SharedPropsInternal.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.TextOnlyAlways;
            popupMenuTool8.SharedPropsInternal.Caption = "Columns";
            popupMenuTool8.Tools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
            buttonTool39,
            buttonTool40,
            buttonTool41,
            buttonTool36,
            buttonTool38});
            buttonTool42.SharedPropsInternal.Caption = "Water Level";
            buttonTool43.SharedPropsInternal.Caption = "Volumne & Purge";
            buttonTool44.SharedPropsInternal.Caption = "Location";
            buttonTool45.SharedPropsInternal.Caption = "Sample";
            buttonTool46.SharedPropsInternal.Caption = "Climate Conditions";
            popupMenuTool19.SharedPropsInternal.Caption = "Depth Settings";
            popupMenuTool19.SharedPropsInternal.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.TextOnlyAlways;
            popupMenuTool19.Tools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
            buttonToolNewDepthCol});
            buttonTool47.SharedPropsInternal.Caption = "New Depth Column";
            popupMenuTool20.SharedPropsInternal.Caption = "Activity Sections";
            popupMenuTool20.SharedPropsInternal.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.TextOnlyAlways;
            popupMenuTool20.Tools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
            buttonToolNewSetCol});
            buttonTool48.SharedPropsInternal.Caption = "New Section";
            buttonToolGeneral.SharedPropsInternal.Caption = "General";
            buttonToolGeneral.SharedPropsInternal.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.TextOnlyAlways;
            popupMenuTool6.SharedPropsInternal.Caption = "Setup";
            popupMenuTool6.Tools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
            buttonTool49,
            popupMenuTool21});
            buttonTool50.SharedPropsInternal.Caption = "Files";
            buttonTool50.SharedPropsInternal.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.TextOnlyAlways;
            buttonTool51.SharedPropsInternal.Caption = "Add Signature";
            popupMenuTool22.SharedPropsInternal.Caption = "Signatures";
            popupMenuTool22.Tools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
            buttonTool52});
            this.ultraToolbarsManager1.Tools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
            buttonToolNew,
            buttonToolDelete,
            buttonToolSave,
            buttonToolPrint,
            popupMenuTool7,
            buttonTool13,
            labelTool9,
            popupMenuTool3,
            popupMenuTool4,
            buttonTool16,
            buttonTool18,
            labelTool10,
            comboBoxTool1,
            buttonTool37,
            popupMenuTool8,
            buttonTool42,
            buttonTool43,
            buttonTool44,
            buttonTool45,
            buttonTool46,
            popupMenuTool19,
            buttonTool47,
            popupMenuTool20,
            buttonTool48,
            buttonToolGeneral,
            popupMenuTool6,
            buttonTool50,
            buttonTool51,
            popupMenuTool22});
            this.ultraToolbarsManager1.BeforeToolbarListDropdown += new Infragistics.Win.UltraWinToolbars.BeforeToolbarListDropdownEventHandler(this.ultraToolbarsManager1_BeforeToolbarListDropdown);
            this.ultraToolbarsManager1.ToolClick += new Infragistics.Win.UltraWinToolbars.ToolClickEventHandler(this.UltraToolbarsManager1ToolClick);
            // 
            // _SurfaceWaterMonitoring_Toolbars_Dock_Area_Bottom
            // 
            this._SurfaceWaterMonitoring_Toolbars_Dock_Area_Bottom.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
            this._SurfaceWaterMonitoring_Toolbars_Dock_Area_Bottom.BackColor = System.Drawing.SystemColors.Control;
            this._SurfaceWaterMonitoring_Toolbars_Dock_Area_Bottom.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Bottom;
            this._SurfaceWaterMonitoring_Toolbars_Dock_Area_Bottom.ForeColor = System.Drawing.SystemColors.ControlText;
            this._SurfaceWaterMonitoring_Toolbars_Dock_Area_Bottom.Location = new System.Drawing.Point(0, 501);
            this._SurfaceWaterMonitoring_Toolbars_Dock_Area_Bottom.Name = "_SurfaceWaterMonitoring_Toolbars_Dock_Area_Bottom";
            this._SurfaceWaterMonitoring_Toolbars_Dock_Area_Bottom.Size = new System.Drawing.Size(1016, 0);
            this._SurfaceWaterMonitoring_Toolbars_Dock_Area_Bottom.ToolbarsManager = this.ultraToolbarsManager1;
            // 
            // _SurfaceWaterMonitoring_Toolbars_Dock_Area_Left
            // 
            this._SurfaceWaterMonitoring_Toolbars_Dock_Area_Left.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
            this._SurfaceWaterMonitoring_Toolbars_Dock_Area_Left.BackColor = System.Drawing.SystemColors.Control;
            this._SurfaceWaterMonitoring_Toolbars_Dock_Area_Left.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Left;
            this._SurfaceWaterMonitoring_Toolbars_Dock_Area_Left.ForeColor = System.Drawing.SystemColors.ControlText;
            this._SurfaceWaterMonitoring_Toolbars_Dock_Area_Left.Location = new System.Drawing.Point(0, 25);
            this._SurfaceWaterMonitoring_Toolbars_Dock_Area_Left.Name = "_SurfaceWaterMonitoring_Toolbars_Dock_Area_Left";
            this._SurfaceWaterMonitoring_Toolbars_Dock_Area_Left.Size = new System.Drawing.Size(0, 476);
            this._SurfaceWaterMonitoring_Toolbars_Dock_Area_Left.ToolbarsManager = this.ultraToolbarsManager1;
            // 
            // _SurfaceWaterMonitoring_Toolbars_Dock_Area_Right
            // 
            this._SurfaceWaterMonitoring_Toolbars_Dock_Area_Right.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
            this._SurfaceWaterMonitoring_Toolbars_Dock_Area_Right.BackColor = System.Drawing.SystemColors.Control;
            this._SurfaceWaterMonitoring_Toolbars_Dock_Area_Right.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Right;
            this._SurfaceWaterMonitoring_Toolbars_Dock_Area_Right.ForeColor = System.Drawing.SystemColors.ControlText;
            this._SurfaceWaterMonitoring_Toolbars_Dock_Area_Right.Location = new System.Drawing.Point(1016, 25);
            this._SurfaceWaterMonitoring_Toolbars_Dock_Area_Right.Name = "_SurfaceWaterMonitoring_Toolbars_Dock_Area_Right";
            this._SurfaceWaterMonitoring_Toolbars_Dock_Area_Right.Size = new System.Drawing.Size(0, 476);
            this._SurfaceWaterMonitoring_Toolbars_Dock_Area_Right.ToolbarsManager = this.ultraToolbarsManager1;
            // 
            // ActivityForm_Fill_Panel
            // 
            this.ActivityForm_Fill_Panel.AutoScroll = true;
            this.ActivityForm_Fill_Panel.Controls.Add(this.flowLayoutPanel1);
            this.ActivityForm_Fill_Panel.Cursor = System.Windows.Forms.Cursors.Default;
            this.ActivityForm_Fill_Panel.Dock = System.Windows.Forms.DockStyle.Fill;
            this.ActivityForm_Fill_Panel.Location = new System.Drawing.Point(0, 25);
            this.ActivityForm_Fill_Panel.Name = "ActivityForm_Fill_Panel";
            this.ActivityForm_Fill_Panel.Size = new System.Drawing.Size(1016, 476);
            this.ActivityForm_Fill_Panel.TabIndex = 10;
            // 
            // _ultraPrintPreviewDialog
            // 
            this._ultraPrintPreviewDialog.Document = this._edgePrintDocument;
            this._ultraPrintPreviewDialog.Name = "_ultraPrintPreviewDialog";
            // 
            // _edgePrintDocument
            // 
            this._edgePrintDocument.Control = this.flowLayoutPanel1;
            this._edgePrintDocument.HorazontalPresentationValue = SyreRa.EDGE.Extra.Controls.EDGEPrintDocument.HorazontalPresentation.AsIs;
            this._edgePrintDocument.IgnorePanels = false;
            this._edgePrintDocument.PageBreakOnControl = false;
            this._edgePrintDocument.VerticalPresentationValue = SyreRa.EDGE.Extra.Controls.EDGEPrintDocument.VerticalPresentation.PageAsNecessary;
            // 
            // ActivityForm
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(1016, 501);
            this.Controls.Add(this.ActivityForm_Fill_Panel);
            this.Controls.Add(this._SurfaceWaterMonitoring_Toolbars_Dock_Area_Left);
            this.Controls.Add(this._SurfaceWaterMonitoring_Toolbars_Dock_Area_Right);
            this.Controls.Add(this._SurfaceWaterMonitoring_Toolbars_Dock_Area_Bottom);
            this.Controls.Add(this._SurfaceWaterMonitoring_Toolbars_Dock_Area_Top);
            this.Name = "ActivityForm";
            this.Text = "ActivityForm";
            this.flowLayoutPanel1.ResumeLayout(false);
            this.flowLayoutPanel1.PerformLayout();
            this.panel2.ResumeLayout(false);
            this.panel2.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this._logoPictureBox)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this._generalDataSectionControl)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this._messageUltraExpandableGroupBox)).EndInit();
            this._messageUltraExpandableGroupBox.ResumeLayout(false);
            this.ultraExpandableGroupBoxPanel3.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.ultraExpandableGroupBox2)).EndInit();
            this.ultraExpandableGroupBox2.ResumeLayout(false);
            this.ultraExpandableGroupBoxPanel2.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.ultraExpandableGroupBox3)).EndInit();
            this.ultraExpandableGroupBox3.ResumeLayout(false);
            this.ultraExpandableGroupBoxPanel4.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.ultraToolbarsManager1)).EndInit();
            this.ActivityForm_Fill_Panel.ResumeLayout(false);
            this.ActivityForm_Fill_Panel.PerformLayout();
            this.ResumeLayout(false);

        }

        #endregion

        private System.Windows.Forms.FlowLayoutPanel flowLayoutPanel1;
        private Infragistics.Win.UltraWinToolbars.UltraToolbarsManager ultraToolbarsManager1;
        private System.Windows.Forms.Panel ActivityForm_Fill_Panel;
        private Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea _SurfaceWaterMonitoring_Toolbars_Dock_Area_Left;
        private Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea _SurfaceWaterMonitoring_Toolbars_Dock_Area_Right;
        private Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea _SurfaceWaterMonitoring_Toolbars_Dock_Area_Bottom;
        private Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea _SurfaceWaterMonitoring_Toolbars_Dock_Area_Top;
        private System.Windows.Forms.Panel panel2;
        internal System.Windows.Forms.Label _titleLabel;
        private Infragistics.Win.Misc.UltraExpandableGroupBox ultraExpandableGroupBox2;
        private Infragistics.Win.Misc.UltraExpandableGroupBoxPanel ultraExpandableGroupBoxPanel2;
        private SyreRa.EDGE.ucSignature ucSignature1;
        private Infragistics.Win.Printing.UltraPrintPreviewDialog _ultraPrintPreviewDialog;
        private SyreRa.EDGE.Extra.Controls.EDGEPrintDocument _edgePrintDocument;
        private System.Windows.Forms.FlowLayoutPanel flowLayoutPanel2;
        private Infragistics.Win.Misc.UltraExpandableGroupBox _messageUltraExpandableGroupBox;
        private Infragistics.Win.Misc.UltraExpandableGroupBoxPanel ultraExpandableGroupBoxPanel3;
        private EDGE.CustomForms.Controls.NavigationControl _pageNavigationControl;
        private System.Windows.Forms.RichTextBox _messageRichTextBox;
        internal System.Windows.Forms.PictureBox _logoPictureBox;
        private Infragistics.Win.Misc.UltraExpandableGroupBox ultraExpandableGroupBox3;
        private Infragistics.Win.Misc.UltraExpandableGroupBoxPanel ultraExpandableGroupBoxPanel4;
        private SyreRa.EDGE.ucSignature ucSignature2;
        private EDGE.CustomForms.Controls.DataSectionControl _generalDataSectionControl;
        private System.Windows.Forms.FlowLayoutPanel sigFlowLayoutPanel;
    }
}
