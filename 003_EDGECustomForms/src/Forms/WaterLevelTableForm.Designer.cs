namespace EDGE.CustomForms.Forms
{
    partial class WaterLevelTableForm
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

        #region Windows Form Designer generated code

        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            Infragistics.Win.UltraWinToolbars.UltraToolbar ultraToolbar1 = new Infragistics.Win.UltraWinToolbars.UltraToolbar("UltraToolbar1");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool1 = new Infragistics.Win.UltraWinToolbars.ButtonTool("New");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool2 = new Infragistics.Win.UltraWinToolbars.ButtonTool("Save");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool3 = new Infragistics.Win.UltraWinToolbars.ButtonTool("Delete");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool4 = new Infragistics.Win.UltraWinToolbars.ButtonTool("Print");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool5 = new Infragistics.Win.UltraWinToolbars.ButtonTool("max_restore");
            Infragistics.Win.UltraWinToolbars.PopupMenuTool popupMenuTool1 = new Infragistics.Win.UltraWinToolbars.PopupMenuTool("setup");
            Infragistics.Win.UltraWinToolbars.PopupMenuTool popupMenuTool2 = new Infragistics.Win.UltraWinToolbars.PopupMenuTool("signature_panel");
            Infragistics.Win.UltraWinToolbars.PopupMenuTool popupMenuTool3 = new Infragistics.Win.UltraWinToolbars.PopupMenuTool("display");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool6 = new Infragistics.Win.UltraWinToolbars.ButtonTool("New");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool7 = new Infragistics.Win.UltraWinToolbars.ButtonTool("Delete");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool8 = new Infragistics.Win.UltraWinToolbars.ButtonTool("Save");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool9 = new Infragistics.Win.UltraWinToolbars.ButtonTool("Print");
            Infragistics.Win.UltraWinToolbars.PopupMenuTool popupMenuTool4 = new Infragistics.Win.UltraWinToolbars.PopupMenuTool("SampleID");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool10 = new Infragistics.Win.UltraWinToolbars.ButtonTool("max_restore");
            Infragistics.Win.UltraWinToolbars.LabelTool labelTool1 = new Infragistics.Win.UltraWinToolbars.LabelTool("Parameters");
            Infragistics.Win.UltraWinToolbars.PopupMenuTool popupMenuTool5 = new Infragistics.Win.UltraWinToolbars.PopupMenuTool("Menu.MAG");
            Infragistics.Win.UltraWinToolbars.PopupMenuTool popupMenuTool6 = new Infragistics.Win.UltraWinToolbars.PopupMenuTool("Menu.Analyte");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool11 = new Infragistics.Win.UltraWinToolbars.ButtonTool("new_results");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool12 = new Infragistics.Win.UltraWinToolbars.ButtonTool("lock");
            Infragistics.Win.UltraWinToolbars.LabelTool labelTool2 = new Infragistics.Win.UltraWinToolbars.LabelTool("cocLabel");
            Infragistics.Win.UltraWinToolbars.ComboBoxTool comboBoxTool1 = new Infragistics.Win.UltraWinToolbars.ComboBoxTool("currentCocSelected");
            Infragistics.Win.ValueList valueList1 = new Infragistics.Win.ValueList(0);
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool13 = new Infragistics.Win.UltraWinToolbars.ButtonTool("NEW_COC");
            Infragistics.Win.UltraWinToolbars.PopupMenuTool popupMenuTool7 = new Infragistics.Win.UltraWinToolbars.PopupMenuTool("Water_Purge_Columns");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool14 = new Infragistics.Win.UltraWinToolbars.ButtonTool("LOCATION_COLUMNS");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool15 = new Infragistics.Win.UltraWinToolbars.ButtonTool("SAMPLE_COLUMNS");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool16 = new Infragistics.Win.UltraWinToolbars.ButtonTool("CLIMATE_CONDITIONS");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool17 = new Infragistics.Win.UltraWinToolbars.ButtonTool("WATER_LEVEL_COLUMNS");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool18 = new Infragistics.Win.UltraWinToolbars.ButtonTool("VOLUMNE_PURGE_COLUMNS");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool19 = new Infragistics.Win.UltraWinToolbars.ButtonTool("WATER_LEVEL_COLUMNS");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool20 = new Infragistics.Win.UltraWinToolbars.ButtonTool("VOLUMNE_PURGE_COLUMNS");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool21 = new Infragistics.Win.UltraWinToolbars.ButtonTool("LOCATION_COLUMNS");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool22 = new Infragistics.Win.UltraWinToolbars.ButtonTool("SAMPLE_COLUMNS");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool23 = new Infragistics.Win.UltraWinToolbars.ButtonTool("CLIMATE_CONDITIONS");
            Infragistics.Win.UltraWinToolbars.PopupMenuTool popupMenuTool8 = new Infragistics.Win.UltraWinToolbars.PopupMenuTool("Settings_Tool");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool24 = new Infragistics.Win.UltraWinToolbars.ButtonTool("new_depth_column");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool25 = new Infragistics.Win.UltraWinToolbars.ButtonTool("new_depth_column");
            Infragistics.Win.UltraWinToolbars.PopupMenuTool popupMenuTool9 = new Infragistics.Win.UltraWinToolbars.PopupMenuTool("drill_settings");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool26 = new Infragistics.Win.UltraWinToolbars.ButtonTool("new_section");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool27 = new Infragistics.Win.UltraWinToolbars.ButtonTool("new_section");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool28 = new Infragistics.Win.UltraWinToolbars.ButtonTool("COLUMN_EDIT");
            Infragistics.Win.UltraWinToolbars.PopupMenuTool popupMenuTool10 = new Infragistics.Win.UltraWinToolbars.PopupMenuTool("signature_panel");
            Infragistics.Win.UltraWinToolbars.StateButtonTool stateButtonTool1 = new Infragistics.Win.UltraWinToolbars.StateButtonTool("signature_panel_1", "");
            Infragistics.Win.UltraWinToolbars.TextBoxTool textBoxTool1 = new Infragistics.Win.UltraWinToolbars.TextBoxTool("signature_name_1");
            Infragistics.Win.UltraWinToolbars.StateButtonTool stateButtonTool2 = new Infragistics.Win.UltraWinToolbars.StateButtonTool("signature_panel_2", "");
            Infragistics.Win.UltraWinToolbars.TextBoxTool textBoxTool2 = new Infragistics.Win.UltraWinToolbars.TextBoxTool("signature_name_2");
            Infragistics.Win.UltraWinToolbars.StateButtonTool stateButtonTool3 = new Infragistics.Win.UltraWinToolbars.StateButtonTool("signature_panel_1", "");
            Infragistics.Win.UltraWinToolbars.StateButtonTool stateButtonTool4 = new Infragistics.Win.UltraWinToolbars.StateButtonTool("signature_panel_2", "");
            Infragistics.Win.UltraWinToolbars.TextBoxTool textBoxTool3 = new Infragistics.Win.UltraWinToolbars.TextBoxTool("signature_name_1");
            Infragistics.Win.UltraWinToolbars.TextBoxTool textBoxTool4 = new Infragistics.Win.UltraWinToolbars.TextBoxTool("signature_name_2");
            Infragistics.Win.UltraWinToolbars.PopupMenuTool popupMenuTool11 = new Infragistics.Win.UltraWinToolbars.PopupMenuTool("fonts");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool29 = new Infragistics.Win.UltraWinToolbars.ButtonTool("font_size_increase");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool30 = new Infragistics.Win.UltraWinToolbars.ButtonTool("fonts_size_decrease");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool31 = new Infragistics.Win.UltraWinToolbars.ButtonTool("font_size_increase");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool32 = new Infragistics.Win.UltraWinToolbars.ButtonTool("fonts_size_decrease");
            Infragistics.Win.UltraWinToolbars.PopupMenuTool popupMenuTool12 = new Infragistics.Win.UltraWinToolbars.PopupMenuTool("setup");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool33 = new Infragistics.Win.UltraWinToolbars.ButtonTool("FACILITY_COLUMN_EDIT");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool34 = new Infragistics.Win.UltraWinToolbars.ButtonTool("WATER_LEVEL_COLUMN_EDIT");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool35 = new Infragistics.Win.UltraWinToolbars.ButtonTool("COLUMN_EDIT");
            Infragistics.Win.UltraWinToolbars.PopupMenuTool popupMenuTool13 = new Infragistics.Win.UltraWinToolbars.PopupMenuTool("display");
            Infragistics.Win.UltraWinToolbars.PopupMenuTool popupMenuTool14 = new Infragistics.Win.UltraWinToolbars.PopupMenuTool("fonts");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool36 = new Infragistics.Win.UltraWinToolbars.ButtonTool("WATER_LEVEL_COLUMN_EDIT");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool37 = new Infragistics.Win.UltraWinToolbars.ButtonTool("FACILITY_COLUMN_EDIT");
            this._mainFlowLayoutPanel = new System.Windows.Forms.FlowLayoutPanel();
            this._titlePanel = new System.Windows.Forms.Panel();
            this._logoPictureBox = new System.Windows.Forms.PictureBox();
            this._titleLabel = new System.Windows.Forms.Label();
            this._buttonFlowLayoutPanel = new System.Windows.Forms.FlowLayoutPanel();
            this._newUltraButton = new Infragistics.Win.Misc.UltraButton();
            this._saveUltraButton = new Infragistics.Win.Misc.UltraButton();
            this._deleteUltraButton = new Infragistics.Win.Misc.UltraButton();
            this._newLocationUltraButton = new Infragistics.Win.Misc.UltraButton();
            this._generalHideUltraButton = new Infragistics.Win.Misc.UltraButton();
            this.flowLayoutPanel2 = new System.Windows.Forms.FlowLayoutPanel();
            this._facilityDataSectionControlAutoSize = new EDGE.CustomForms.Controls.DataSectionControlAutoSize();
            this._waterLevelDataSectionControlAutoSize = new EDGE.CustomForms.Controls.DataSectionControlAutoSize();
            this._dataSectionTableControl = new EDGE.CustomForms.Controls.DataSectionTableControl();
            this.ultraExpandableGroupBoxPanel5 = new Infragistics.Win.Misc.UltraExpandableGroupBoxPanel();
            this._signature1UltraExpandableGroupBox = new Infragistics.Win.Misc.UltraExpandableGroupBox();
            this.ultraExpandableGroupBoxPanel2 = new Infragistics.Win.Misc.UltraExpandableGroupBoxPanel();
            this.ucSignature1 = new SyreRa.EDGE.ucSignature();
            this._signature2UltraExpandableGroupBox = new Infragistics.Win.Misc.UltraExpandableGroupBox();
            this.ultraExpandableGroupBoxPanel4 = new Infragistics.Win.Misc.UltraExpandableGroupBoxPanel();
            this.ucSignature2 = new SyreRa.EDGE.ucSignature();
            this._taskDescProxyControl = new EDGE.CustomForms.Controls.ProxyControl();
            this.ultraExpandableGroupBoxPanel7 = new Infragistics.Win.Misc.UltraExpandableGroupBoxPanel();
            this._SurfaceWaterMonitoring_Toolbars_Dock_Area_Top = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
            this.ultraToolbarsManager1 = new Infragistics.Win.UltraWinToolbars.UltraToolbarsManager(this.components);
            this._SurfaceWaterMonitoring_Toolbars_Dock_Area_Bottom = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
            this._SurfaceWaterMonitoring_Toolbars_Dock_Area_Left = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
            this._SurfaceWaterMonitoring_Toolbars_Dock_Area_Right = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
            this.ActivityForm_Fill_Panel = new System.Windows.Forms.Panel();
            this._ultraPrintPreviewDialog = new Infragistics.Win.Printing.UltraPrintPreviewDialog(this.components);
            this._edgePrintDocument = new SyreRa.EDGE.Extra.Controls.EDGEPrintDocument();
            this.ultraExpandableGroupBoxPanel1 = new Infragistics.Win.Misc.UltraExpandableGroupBoxPanel();
            this._waterTableControl = new Infragistics.Win.Misc.UltraExpandableGroupBoxPanel();
            this._taskProxyControl = new EDGE.CustomForms.Controls.ProxyControl();
            this.dataSectionControlAutoSize1 = new EDGE.CustomForms.Controls.DataSectionControlAutoSize();
            this.dataSectionControlAutoSize2 = new EDGE.CustomForms.Controls.DataSectionControlAutoSize();
            this._mainFlowLayoutPanel.SuspendLayout();
            this._titlePanel.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this._logoPictureBox)).BeginInit();
            this._buttonFlowLayoutPanel.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this._dataSectionTableControl)).BeginInit();
            this._dataSectionTableControl.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this._signature1UltraExpandableGroupBox)).BeginInit();
            this._signature1UltraExpandableGroupBox.SuspendLayout();
            this.ultraExpandableGroupBoxPanel2.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this._signature2UltraExpandableGroupBox)).BeginInit();
            this._signature2UltraExpandableGroupBox.SuspendLayout();
            this.ultraExpandableGroupBoxPanel4.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.ultraToolbarsManager1)).BeginInit();
            this.ActivityForm_Fill_Panel.SuspendLayout();
            this.SuspendLayout();
            // 
            // _mainFlowLayoutPanel
            // 
            this._mainFlowLayoutPanel.AutoSize = true;
            this._mainFlowLayoutPanel.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink;
            this._mainFlowLayoutPanel.BackColor = System.Drawing.SystemColors.ControlLightLight;
            this._mainFlowLayoutPanel.Controls.Add(this._titlePanel);
            this._mainFlowLayoutPanel.Controls.Add(this._buttonFlowLayoutPanel);
            this._mainFlowLayoutPanel.Controls.Add(this.flowLayoutPanel2);
            this._mainFlowLayoutPanel.Controls.Add(this._facilityDataSectionControlAutoSize);
            this._mainFlowLayoutPanel.Controls.Add(this._waterLevelDataSectionControlAutoSize);
            this._mainFlowLayoutPanel.Controls.Add(this._dataSectionTableControl);
            this._mainFlowLayoutPanel.Controls.Add(this._signature1UltraExpandableGroupBox);
            this._mainFlowLayoutPanel.Controls.Add(this._signature2UltraExpandableGroupBox);
            this._mainFlowLayoutPanel.FlowDirection = System.Windows.Forms.FlowDirection.TopDown;
            this._mainFlowLayoutPanel.Location = new System.Drawing.Point(0, 1);
            this._mainFlowLayoutPanel.MaximumSize = new System.Drawing.Size(981, 0);
            this._mainFlowLayoutPanel.MinimumSize = new System.Drawing.Size(981, 0);
            this._mainFlowLayoutPanel.Name = "_mainFlowLayoutPanel";
            this._mainFlowLayoutPanel.Size = new System.Drawing.Size(981, 811);
            this._mainFlowLayoutPanel.TabIndex = 1;
            // 
            // _titlePanel
            // 
            this._titlePanel.Controls.Add(this._logoPictureBox);
            this._titlePanel.Controls.Add(this._titleLabel);
            this._titlePanel.Location = new System.Drawing.Point(3, 3);
            this._titlePanel.Name = "_titlePanel";
            this._titlePanel.Size = new System.Drawing.Size(858, 50);
            this._titlePanel.TabIndex = 104;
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
            // _titleLabel
            // 
            this._titleLabel.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this._titleLabel.BackColor = System.Drawing.Color.Transparent;
            this._titleLabel.Font = new System.Drawing.Font("Microsoft Sans Serif", 14.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this._titleLabel.ImeMode = System.Windows.Forms.ImeMode.NoControl;
            this._titleLabel.Location = new System.Drawing.Point(201, 0);
            this._titleLabel.Name = "_titleLabel";
            this._titleLabel.Size = new System.Drawing.Size(468, 50);
            this._titleLabel.TabIndex = 7;
            this._titleLabel.Text = "Water Level Table Form";
            this._titleLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            // 
            // _buttonFlowLayoutPanel
            // 
            this._buttonFlowLayoutPanel.AutoSize = true;
            this._buttonFlowLayoutPanel.Controls.Add(this._newUltraButton);
            this._buttonFlowLayoutPanel.Controls.Add(this._saveUltraButton);
            this._buttonFlowLayoutPanel.Controls.Add(this._deleteUltraButton);
            this._buttonFlowLayoutPanel.Controls.Add(this._newLocationUltraButton);
            this._buttonFlowLayoutPanel.Controls.Add(this._generalHideUltraButton);
            this._buttonFlowLayoutPanel.Location = new System.Drawing.Point(3, 59);
            this._buttonFlowLayoutPanel.Name = "_buttonFlowLayoutPanel";
            this._buttonFlowLayoutPanel.Size = new System.Drawing.Size(389, 30);
            this._buttonFlowLayoutPanel.TabIndex = 111;
            // 
            // _newUltraButton
            // 
            this._newUltraButton.AutoSize = true;
            this._newUltraButton.Location = new System.Drawing.Point(0, 3);
            this._newUltraButton.Margin = new System.Windows.Forms.Padding(0, 3, 0, 3);
            this._newUltraButton.MinimumSize = new System.Drawing.Size(75, 23);
            this._newUltraButton.Name = "_newUltraButton";
            this._newUltraButton.Size = new System.Drawing.Size(75, 24);
            this._newUltraButton.TabIndex = 119;
            this._newUltraButton.Text = "New";
            this._newUltraButton.Click += new System.EventHandler(this._newUltraButton_Click);
            // 
            // _saveUltraButton
            // 
            this._saveUltraButton.AutoSize = true;
            this._saveUltraButton.Location = new System.Drawing.Point(75, 3);
            this._saveUltraButton.Margin = new System.Windows.Forms.Padding(0, 3, 0, 3);
            this._saveUltraButton.MinimumSize = new System.Drawing.Size(75, 23);
            this._saveUltraButton.Name = "_saveUltraButton";
            this._saveUltraButton.Size = new System.Drawing.Size(75, 24);
            this._saveUltraButton.TabIndex = 120;
            this._saveUltraButton.Text = "Save";
            this._saveUltraButton.Click += new System.EventHandler(this._saveUltraButton_Click);
            // 
            // _deleteUltraButton
            // 
            this._deleteUltraButton.AutoSize = true;
            this._deleteUltraButton.Location = new System.Drawing.Point(150, 3);
            this._deleteUltraButton.Margin = new System.Windows.Forms.Padding(0, 3, 0, 3);
            this._deleteUltraButton.MinimumSize = new System.Drawing.Size(75, 23);
            this._deleteUltraButton.Name = "_deleteUltraButton";
            this._deleteUltraButton.Size = new System.Drawing.Size(75, 24);
            this._deleteUltraButton.TabIndex = 122;
            this._deleteUltraButton.Text = "Delete";
            this._deleteUltraButton.Click += new System.EventHandler(this._deleteUltraButton_Click);
            // 
            // _newLocationUltraButton
            // 
            this._newLocationUltraButton.AutoSize = true;
            this._newLocationUltraButton.Location = new System.Drawing.Point(225, 3);
            this._newLocationUltraButton.Margin = new System.Windows.Forms.Padding(0, 3, 0, 3);
            this._newLocationUltraButton.MinimumSize = new System.Drawing.Size(75, 23);
            this._newLocationUltraButton.Name = "_newLocationUltraButton";
            this._newLocationUltraButton.Size = new System.Drawing.Size(83, 24);
            this._newLocationUltraButton.TabIndex = 121;
            this._newLocationUltraButton.Text = "New Location";
            this._newLocationUltraButton.Click += new System.EventHandler(this._newLocationUltraButton_Click);
            // 
            // _generalHideUltraButton
            // 
            this._generalHideUltraButton.AutoSize = true;
            this._generalHideUltraButton.Location = new System.Drawing.Point(311, 3);
            this._generalHideUltraButton.MinimumSize = new System.Drawing.Size(75, 23);
            this._generalHideUltraButton.Name = "_generalHideUltraButton";
            this._generalHideUltraButton.Size = new System.Drawing.Size(75, 24);
            this._generalHideUltraButton.TabIndex = 117;
            this._generalHideUltraButton.Text = "General";
            this._generalHideUltraButton.Click += new System.EventHandler(this.GeneralHideUltraButton_Click);
            // 
            // flowLayoutPanel2
            // 
            this.flowLayoutPanel2.AutoSize = true;
            this.flowLayoutPanel2.FlowDirection = System.Windows.Forms.FlowDirection.TopDown;
            this.flowLayoutPanel2.Location = new System.Drawing.Point(3, 95);
            this.flowLayoutPanel2.Name = "flowLayoutPanel2";
            this.flowLayoutPanel2.Size = new System.Drawing.Size(0, 0);
            this.flowLayoutPanel2.TabIndex = 106;
            // 
            // _facilityDataSectionControlAutoSize
            // 
            this._facilityDataSectionControlAutoSize.EdgeFormat = null;
            this._facilityDataSectionControlAutoSize.Location = new System.Drawing.Point(3, 101);
            this._facilityDataSectionControlAutoSize.Minimized = true;
            this._facilityDataSectionControlAutoSize.Name = "_facilityDataSectionControlAutoSize";
            this._facilityDataSectionControlAutoSize.NoRowEventHandler = null;
            this._facilityDataSectionControlAutoSize.SectionName = null;
            this._facilityDataSectionControlAutoSize.SectionTitle = "dataSectionControlAutoSize1";
            this._facilityDataSectionControlAutoSize.Size = new System.Drawing.Size(499, 100);
            this._facilityDataSectionControlAutoSize.TabIndex = 114;
            this._facilityDataSectionControlAutoSize.TabStop = false;
            this._facilityDataSectionControlAutoSize.Text = "dataSectionControlAutoSize1";
            // 
            // _waterLevelDataSectionControlAutoSize
            // 
            this._waterLevelDataSectionControlAutoSize.EdgeFormat = null;
            this._waterLevelDataSectionControlAutoSize.Location = new System.Drawing.Point(3, 207);
            this._waterLevelDataSectionControlAutoSize.Minimized = true;
            this._waterLevelDataSectionControlAutoSize.Name = "_waterLevelDataSectionControlAutoSize";
            this._waterLevelDataSectionControlAutoSize.NoRowEventHandler = null;
            this._waterLevelDataSectionControlAutoSize.SectionName = null;
            this._waterLevelDataSectionControlAutoSize.SectionTitle = "dataSectionControlAutoSize2";
            this._waterLevelDataSectionControlAutoSize.Size = new System.Drawing.Size(499, 100);
            this._waterLevelDataSectionControlAutoSize.TabIndex = 115;
            this._waterLevelDataSectionControlAutoSize.TabStop = false;
            this._waterLevelDataSectionControlAutoSize.Text = "dataSectionControlAutoSize2";
            this._waterLevelDataSectionControlAutoSize.SizeChanged += new System.EventHandler(this._waterLevelDataSectionControlAutoSize_SizeChanged);
            // 
            // _dataSectionTableControl
            // 
            this._dataSectionTableControl.AutoSizeHeight = false;
            this._dataSectionTableControl.ColumnAutoFit = Infragistics.Win.UltraWinGrid.AutoFitStyle.None;
            this._dataSectionTableControl.Controls.Add(this.ultraExpandableGroupBoxPanel5);
            this._dataSectionTableControl.EdgeFormat = null;
            this._dataSectionTableControl.ExpandedSize = new System.Drawing.Size(858, 113);
            this._dataSectionTableControl.Location = new System.Drawing.Point(3, 313);
            this._dataSectionTableControl.Name = "_dataSectionTableControl";
            this._dataSectionTableControl.SectionName = null;
            this._dataSectionTableControl.SectionTitle = "Water Level";
            this._dataSectionTableControl.ShowAlert = false;
            this._dataSectionTableControl.Size = new System.Drawing.Size(858, 113);
            this._dataSectionTableControl.SPMTableDetails = null;
            this._dataSectionTableControl.TabIndex = 113;
            this._dataSectionTableControl.Text = "Water Level";
            // 
            // ultraExpandableGroupBoxPanel5
            // 
            this.ultraExpandableGroupBoxPanel5.Dock = System.Windows.Forms.DockStyle.Fill;
            this.ultraExpandableGroupBoxPanel5.Location = new System.Drawing.Point(3, 19);
            this.ultraExpandableGroupBoxPanel5.Name = "ultraExpandableGroupBoxPanel5";
            this.ultraExpandableGroupBoxPanel5.Size = new System.Drawing.Size(852, 91);
            this.ultraExpandableGroupBoxPanel5.TabIndex = 0;
            // 
            // _signature1UltraExpandableGroupBox
            // 
            this._signature1UltraExpandableGroupBox.Controls.Add(this.ultraExpandableGroupBoxPanel2);
            this._signature1UltraExpandableGroupBox.ExpandedSize = new System.Drawing.Size(858, 185);
            this._signature1UltraExpandableGroupBox.Location = new System.Drawing.Point(3, 432);
            this._signature1UltraExpandableGroupBox.Name = "_signature1UltraExpandableGroupBox";
            this._signature1UltraExpandableGroupBox.Size = new System.Drawing.Size(858, 185);
            this._signature1UltraExpandableGroupBox.TabIndex = 105;
            this._signature1UltraExpandableGroupBox.Text = "Signature";
            this._signature1UltraExpandableGroupBox.Visible = false;
            // 
            // ultraExpandableGroupBoxPanel2
            // 
            this.ultraExpandableGroupBoxPanel2.Controls.Add(this.ucSignature1);
            this.ultraExpandableGroupBoxPanel2.Dock = System.Windows.Forms.DockStyle.Fill;
            this.ultraExpandableGroupBoxPanel2.Location = new System.Drawing.Point(3, 19);
            this.ultraExpandableGroupBoxPanel2.Name = "ultraExpandableGroupBoxPanel2";
            this.ultraExpandableGroupBoxPanel2.Size = new System.Drawing.Size(852, 163);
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
            this.ucSignature1.SignatureDate = new System.DateTime(2015, 9, 15, 11, 48, 42, 781);
            this.ucSignature1.SignatureName = null;
            this.ucSignature1.Size = new System.Drawing.Size(852, 163);
            this.ucSignature1.TabIndex = 0;
            this.ucSignature1.TabName = null;
            // 
            // _signature2UltraExpandableGroupBox
            // 
            this._signature2UltraExpandableGroupBox.Controls.Add(this.ultraExpandableGroupBoxPanel4);
            this._signature2UltraExpandableGroupBox.ExpandedSize = new System.Drawing.Size(858, 185);
            this._signature2UltraExpandableGroupBox.Location = new System.Drawing.Point(3, 623);
            this._signature2UltraExpandableGroupBox.Name = "_signature2UltraExpandableGroupBox";
            this._signature2UltraExpandableGroupBox.Size = new System.Drawing.Size(858, 185);
            this._signature2UltraExpandableGroupBox.TabIndex = 109;
            this._signature2UltraExpandableGroupBox.Text = "Signature";
            this._signature2UltraExpandableGroupBox.Visible = false;
            // 
            // ultraExpandableGroupBoxPanel4
            // 
            this.ultraExpandableGroupBoxPanel4.Controls.Add(this.ucSignature2);
            this.ultraExpandableGroupBoxPanel4.Dock = System.Windows.Forms.DockStyle.Fill;
            this.ultraExpandableGroupBoxPanel4.Location = new System.Drawing.Point(3, 19);
            this.ultraExpandableGroupBoxPanel4.Name = "ultraExpandableGroupBoxPanel4";
            this.ultraExpandableGroupBoxPanel4.Size = new System.Drawing.Size(852, 163);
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
            this.ucSignature2.SignatureDate = new System.DateTime(2015, 9, 15, 11, 48, 43, 350);
            this.ucSignature2.SignatureName = null;
            this.ucSignature2.Size = new System.Drawing.Size(852, 163);
            this.ucSignature2.TabIndex = 0;
            this.ucSignature2.TabName = null;
            // 
            // _taskDescProxyControl
            // 
            this._taskDescProxyControl.EdgeFormat = null;
            this._taskDescProxyControl.Location = new System.Drawing.Point(251, 2);
            this._taskDescProxyControl.Margin = new System.Windows.Forms.Padding(2);
            this._taskDescProxyControl.Name = "_taskDescProxyControl";
            this._taskDescProxyControl.ProxyCommentTextboxWidth = null;
            this._taskDescProxyControl.ProxyControlSpacing = 5;
            this._taskDescProxyControl.ProxyControlType = EDGE.CustomForms.Controls.ProxyControl.ControlType.TextBoxDropDown;
            this._taskDescProxyControl.ProxyDefaultTextboxWidth = null;
            this._taskDescProxyControl.ProxyFixedWidth = 40;
            this._taskDescProxyControl.ProxyLabelOverride = null;
            this._taskDescProxyControl.ProxyLayout = EDGE.CustomForms.Controls.ProxyControl.Layout.SideBySide;
            this._taskDescProxyControl.ProxyListOverride = null;
            this._taskDescProxyControl.ProxyListOverrideSeperator = null;
            this._taskDescProxyControl.ProxyMultiLineTextBox = false;
            this._taskDescProxyControl.ProxySectionField = "facility_name";
            this._taskDescProxyControl.ProxySectionName = "Facility_ReadOnly";
            this._taskDescProxyControl.ProxySizeMethod = EDGE.CustomForms.Controls.ProxyControl.SizeMethod.Auto;
            this._taskDescProxyControl.RadioCheckDisplayText = true;
            this._taskDescProxyControl.RadioCheckTextAbove = false;
            this._taskDescProxyControl.ReadOnly = false;
            this._taskDescProxyControl.Size = new System.Drawing.Size(245, 26);
            this._taskDescProxyControl.TabIndex = 1;
            this._taskDescProxyControl.ToggleButtonLeftToRightFlow = true;
            // 
            // ultraExpandableGroupBoxPanel7
            // 
            this.ultraExpandableGroupBoxPanel7.Dock = System.Windows.Forms.DockStyle.Fill;
            this.ultraExpandableGroupBoxPanel7.Location = new System.Drawing.Point(3, 19);
            this.ultraExpandableGroupBoxPanel7.Name = "ultraExpandableGroupBoxPanel7";
            this.ultraExpandableGroupBoxPanel7.Size = new System.Drawing.Size(852, 163);
            this.ultraExpandableGroupBoxPanel7.TabIndex = 0;
            // 
            // _SurfaceWaterMonitoring_Toolbars_Dock_Area_Top
            // 
            this._SurfaceWaterMonitoring_Toolbars_Dock_Area_Top.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
            this._SurfaceWaterMonitoring_Toolbars_Dock_Area_Top.BackColor = System.Drawing.SystemColors.Control;
            this._SurfaceWaterMonitoring_Toolbars_Dock_Area_Top.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Top;
            this._SurfaceWaterMonitoring_Toolbars_Dock_Area_Top.ForeColor = System.Drawing.SystemColors.ControlText;
            this._SurfaceWaterMonitoring_Toolbars_Dock_Area_Top.Location = new System.Drawing.Point(0, 0);
            this._SurfaceWaterMonitoring_Toolbars_Dock_Area_Top.Name = "_SurfaceWaterMonitoring_Toolbars_Dock_Area_Top";
            this._SurfaceWaterMonitoring_Toolbars_Dock_Area_Top.Size = new System.Drawing.Size(1031, 50);
            this._SurfaceWaterMonitoring_Toolbars_Dock_Area_Top.ToolbarsManager = this.ultraToolbarsManager1;
            // 
            // ultraToolbarsManager1
            // 
            this.ultraToolbarsManager1.DesignerFlags = 1;
            this.ultraToolbarsManager1.DockWithinContainer = this;
            this.ultraToolbarsManager1.DockWithinContainerBaseType = typeof(System.Windows.Forms.Form);
            ultraToolbar1.DockedColumn = 0;
            ultraToolbar1.DockedRow = 0;
            ultraToolbar1.FloatingSize = new System.Drawing.Size(248, 48);
            popupMenuTool1.InstanceProps.IsFirstInGroup = true;
            ultraToolbar1.NonInheritedTools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
            buttonTool1,
            buttonTool2,
            buttonTool3,
            buttonTool4,
            buttonTool5,
            popupMenuTool1,
            popupMenuTool2,
            popupMenuTool3});
            ultraToolbar1.Text = "UltraToolbar1";
            this.ultraToolbarsManager1.Toolbars.AddRange(new Infragistics.Win.UltraWinToolbars.UltraToolbar[] {
            ultraToolbar1});
            buttonTool6.SharedPropsInternal.Caption = "New";
            buttonTool6.SharedPropsInternal.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.TextOnlyAlways;
            buttonTool7.SharedPropsInternal.Caption = "Delete";
            buttonTool7.SharedPropsInternal.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.TextOnlyAlways;
            buttonTool8.SharedPropsInternal.Caption = "Save";
            buttonTool8.SharedPropsInternal.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.TextOnlyAlways;
            buttonTool9.SharedPropsInternal.Caption = "Print";
            buttonTool9.SharedPropsInternal.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.TextOnlyAlways;
            popupMenuTool4.SharedPropsInternal.Caption = "Sample:";
            buttonTool10.SharedPropsInternal.Caption = "Max/Restore";
            buttonTool10.SharedPropsInternal.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.TextOnlyAlways;
            labelTool1.SharedPropsInternal.Caption = "Parameters:";
            labelTool1.SharedPropsInternal.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.TextOnlyAlways;
            popupMenuTool5.SharedPropsInternal.Caption = "Group";
            popupMenuTool6.SharedPropsInternal.Caption = "Individual";
            buttonTool11.SharedPropsInternal.Caption = "New Reading";
            buttonTool11.SharedPropsInternal.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.TextOnlyAlways;
            buttonTool12.SharedPropsInternal.Caption = "Lock";
            buttonTool12.SharedPropsInternal.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.TextOnlyAlways;
            labelTool2.SharedPropsInternal.Caption = "Current COC:";
            labelTool2.SharedPropsInternal.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.TextOnlyAlways;
            comboBoxTool1.SharedPropsInternal.Caption = "ComboBoxTool1";
            comboBoxTool1.ValueList = valueList1;
            buttonTool13.SharedPropsInternal.Caption = "New";
            buttonTool13.SharedPropsInternal.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.TextOnlyAlways;
            popupMenuTool7.SharedPropsInternal.Caption = "Columns";
            popupMenuTool7.Tools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
            buttonTool14,
            buttonTool15,
            buttonTool16,
            buttonTool17,
            buttonTool18});
            buttonTool19.SharedPropsInternal.Caption = "Water Level";
            buttonTool20.SharedPropsInternal.Caption = "Volumne & Purge";
            buttonTool21.SharedPropsInternal.Caption = "Location";
            buttonTool22.SharedPropsInternal.Caption = "Sample";
            buttonTool23.SharedPropsInternal.Caption = "Climate Conditions";
            popupMenuTool8.SharedPropsInternal.Caption = "Depth Settings";
            popupMenuTool8.SharedPropsInternal.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.TextOnlyAlways;
            popupMenuTool8.Tools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
            buttonTool24});
            buttonTool25.SharedPropsInternal.Caption = "New Depth Column";
            popupMenuTool9.SharedPropsInternal.Caption = "Activity Sections";
            popupMenuTool9.SharedPropsInternal.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.TextOnlyAlways;
            popupMenuTool9.Tools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
            buttonTool26});
            buttonTool27.SharedPropsInternal.Caption = "New Section";
            buttonTool28.SharedPropsInternal.Caption = "Water Level Table";
            buttonTool28.SharedPropsInternal.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.TextOnlyAlways;
            popupMenuTool10.SharedPropsInternal.Caption = "Signatures";
            popupMenuTool10.SharedPropsInternal.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.TextOnlyAlways;
            popupMenuTool10.Tools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
            stateButtonTool1,
            textBoxTool1,
            stateButtonTool2,
            textBoxTool2});
            stateButtonTool3.SharedPropsInternal.Caption = "Signature 1";
            stateButtonTool4.SharedPropsInternal.Caption = "Signature 2";
            textBoxTool3.SharedPropsInternal.Caption = "Name:";
            textBoxTool4.SharedPropsInternal.Caption = "Name:";
            popupMenuTool11.SharedPropsInternal.Caption = "Fonts";
            popupMenuTool11.Tools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
            buttonTool29,
            buttonTool30});
            buttonTool31.SharedPropsInternal.Caption = "Increase";
            buttonTool32.SharedPropsInternal.Caption = "Decrease";
            popupMenuTool12.SharedPropsInternal.Caption = "Setup Sections";
            popupMenuTool12.Tools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
            buttonTool33,
            buttonTool34,
            buttonTool35});
            popupMenuTool13.SharedPropsInternal.Caption = "Display";
            popupMenuTool13.Tools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
            popupMenuTool14});
            buttonTool36.SharedPropsInternal.Caption = "Water Level General";
            buttonTool37.SharedPropsInternal.Caption = "Facility General";
            this.ultraToolbarsManager1.Tools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
            buttonTool6,
            buttonTool7,
            buttonTool8,
            buttonTool9,
            popupMenuTool4,
            buttonTool10,
            labelTool1,
            popupMenuTool5,
            popupMenuTool6,
            buttonTool11,
            buttonTool12,
            labelTool2,
            comboBoxTool1,
            buttonTool13,
            popupMenuTool7,
            buttonTool19,
            buttonTool20,
            buttonTool21,
            buttonTool22,
            buttonTool23,
            popupMenuTool8,
            buttonTool25,
            popupMenuTool9,
            buttonTool27,
            buttonTool28,
            popupMenuTool10,
            stateButtonTool3,
            stateButtonTool4,
            textBoxTool3,
            textBoxTool4,
            popupMenuTool11,
            buttonTool31,
            buttonTool32,
            popupMenuTool12,
            popupMenuTool13,
            buttonTool36,
            buttonTool37});
            this.ultraToolbarsManager1.BeforeToolbarListDropdown += new Infragistics.Win.UltraWinToolbars.BeforeToolbarListDropdownEventHandler(this.ultraToolbarsManager1_BeforeToolbarListDropdown);
            this.ultraToolbarsManager1.ToolClick += new Infragistics.Win.UltraWinToolbars.ToolClickEventHandler(this.UltraToolbarsManager1ToolClick);
            // 
            // _SurfaceWaterMonitoring_Toolbars_Dock_Area_Bottom
            // 
            this._SurfaceWaterMonitoring_Toolbars_Dock_Area_Bottom.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
            this._SurfaceWaterMonitoring_Toolbars_Dock_Area_Bottom.BackColor = System.Drawing.SystemColors.Control;
            this._SurfaceWaterMonitoring_Toolbars_Dock_Area_Bottom.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Bottom;
            this._SurfaceWaterMonitoring_Toolbars_Dock_Area_Bottom.ForeColor = System.Drawing.SystemColors.ControlText;
            this._SurfaceWaterMonitoring_Toolbars_Dock_Area_Bottom.Location = new System.Drawing.Point(0, 728);
            this._SurfaceWaterMonitoring_Toolbars_Dock_Area_Bottom.Name = "_SurfaceWaterMonitoring_Toolbars_Dock_Area_Bottom";
            this._SurfaceWaterMonitoring_Toolbars_Dock_Area_Bottom.Size = new System.Drawing.Size(1031, 0);
            this._SurfaceWaterMonitoring_Toolbars_Dock_Area_Bottom.ToolbarsManager = this.ultraToolbarsManager1;
            // 
            // _SurfaceWaterMonitoring_Toolbars_Dock_Area_Left
            // 
            this._SurfaceWaterMonitoring_Toolbars_Dock_Area_Left.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
            this._SurfaceWaterMonitoring_Toolbars_Dock_Area_Left.BackColor = System.Drawing.SystemColors.Control;
            this._SurfaceWaterMonitoring_Toolbars_Dock_Area_Left.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Left;
            this._SurfaceWaterMonitoring_Toolbars_Dock_Area_Left.ForeColor = System.Drawing.SystemColors.ControlText;
            this._SurfaceWaterMonitoring_Toolbars_Dock_Area_Left.Location = new System.Drawing.Point(0, 50);
            this._SurfaceWaterMonitoring_Toolbars_Dock_Area_Left.Name = "_SurfaceWaterMonitoring_Toolbars_Dock_Area_Left";
            this._SurfaceWaterMonitoring_Toolbars_Dock_Area_Left.Size = new System.Drawing.Size(0, 678);
            this._SurfaceWaterMonitoring_Toolbars_Dock_Area_Left.ToolbarsManager = this.ultraToolbarsManager1;
            // 
            // _SurfaceWaterMonitoring_Toolbars_Dock_Area_Right
            // 
            this._SurfaceWaterMonitoring_Toolbars_Dock_Area_Right.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
            this._SurfaceWaterMonitoring_Toolbars_Dock_Area_Right.BackColor = System.Drawing.SystemColors.Control;
            this._SurfaceWaterMonitoring_Toolbars_Dock_Area_Right.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Right;
            this._SurfaceWaterMonitoring_Toolbars_Dock_Area_Right.ForeColor = System.Drawing.SystemColors.ControlText;
            this._SurfaceWaterMonitoring_Toolbars_Dock_Area_Right.Location = new System.Drawing.Point(1031, 50);
            this._SurfaceWaterMonitoring_Toolbars_Dock_Area_Right.Name = "_SurfaceWaterMonitoring_Toolbars_Dock_Area_Right";
            this._SurfaceWaterMonitoring_Toolbars_Dock_Area_Right.Size = new System.Drawing.Size(0, 678);
            this._SurfaceWaterMonitoring_Toolbars_Dock_Area_Right.ToolbarsManager = this.ultraToolbarsManager1;
            // 
            // ActivityForm_Fill_Panel
            // 
            this.ActivityForm_Fill_Panel.AutoScroll = true;
            this.ActivityForm_Fill_Panel.BackColor = System.Drawing.SystemColors.ControlLightLight;
            this.ActivityForm_Fill_Panel.Controls.Add(this._mainFlowLayoutPanel);
            this.ActivityForm_Fill_Panel.Cursor = System.Windows.Forms.Cursors.Default;
            this.ActivityForm_Fill_Panel.Dock = System.Windows.Forms.DockStyle.Fill;
            this.ActivityForm_Fill_Panel.Location = new System.Drawing.Point(0, 50);
            this.ActivityForm_Fill_Panel.Name = "ActivityForm_Fill_Panel";
            this.ActivityForm_Fill_Panel.Size = new System.Drawing.Size(1031, 678);
            this.ActivityForm_Fill_Panel.TabIndex = 10;
            this.ActivityForm_Fill_Panel.SizeChanged += new System.EventHandler(this.ActivityForm_Fill_Panel_SizeChanged);
            // 
            // _ultraPrintPreviewDialog
            // 
            this._ultraPrintPreviewDialog.Document = this._edgePrintDocument;
            this._ultraPrintPreviewDialog.Name = "_ultraPrintPreviewDialog";
            // 
            // _edgePrintDocument
            // 
            this._edgePrintDocument.Control = this._mainFlowLayoutPanel;
            this._edgePrintDocument.HorazontalPresentationValue = SyreRa.EDGE.Extra.Controls.EDGEPrintDocument.HorazontalPresentation.Center;
            this._edgePrintDocument.IgnorePanels = false;
            this._edgePrintDocument.PageBreakOnControl = false;
            this._edgePrintDocument.VerticalPresentationValue = SyreRa.EDGE.Extra.Controls.EDGEPrintDocument.VerticalPresentation.Top;
            // 
            // ultraExpandableGroupBoxPanel1
            // 
            this.ultraExpandableGroupBoxPanel1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.ultraExpandableGroupBoxPanel1.Location = new System.Drawing.Point(3, 19);
            this.ultraExpandableGroupBoxPanel1.Name = "ultraExpandableGroupBoxPanel1";
            this.ultraExpandableGroupBoxPanel1.Size = new System.Drawing.Size(852, 163);
            this.ultraExpandableGroupBoxPanel1.TabIndex = 0;
            // 
            // _waterTableControl
            // 
            this._waterTableControl.Dock = System.Windows.Forms.DockStyle.Fill;
            this._waterTableControl.Location = new System.Drawing.Point(3, 19);
            this._waterTableControl.Name = "_waterTableControl";
            this._waterTableControl.Size = new System.Drawing.Size(852, 163);
            this._waterTableControl.TabIndex = 0;
            // 
            // _taskProxyControl
            // 
            this._taskProxyControl.EdgeFormat = null;
            this._taskProxyControl.Location = new System.Drawing.Point(2, 2);
            this._taskProxyControl.Margin = new System.Windows.Forms.Padding(2);
            this._taskProxyControl.Name = "_taskProxyControl";
            this._taskProxyControl.ProxyCommentTextboxWidth = null;
            this._taskProxyControl.ProxyControlSpacing = 5;
            this._taskProxyControl.ProxyControlType = EDGE.CustomForms.Controls.ProxyControl.ControlType.TextBoxDropDown;
            this._taskProxyControl.ProxyDefaultTextboxWidth = null;
            this._taskProxyControl.ProxyFixedWidth = 40;
            this._taskProxyControl.ProxyLabelOverride = null;
            this._taskProxyControl.ProxyLayout = EDGE.CustomForms.Controls.ProxyControl.Layout.SideBySide;
            this._taskProxyControl.ProxyListOverride = null;
            this._taskProxyControl.ProxyListOverrideSeperator = null;
            this._taskProxyControl.ProxyMultiLineTextBox = false;
            this._taskProxyControl.ProxySectionField = "task_code";
            this._taskProxyControl.ProxySectionName = "Task_v1";
            this._taskProxyControl.ProxySizeMethod = EDGE.CustomForms.Controls.ProxyControl.SizeMethod.Auto;
            this._taskProxyControl.RadioCheckDisplayText = true;
            this._taskProxyControl.RadioCheckTextAbove = false;
            this._taskProxyControl.ReadOnly = false;
            this._taskProxyControl.Size = new System.Drawing.Size(245, 26);
            this._taskProxyControl.TabIndex = 0;
            this._taskProxyControl.ToggleButtonLeftToRightFlow = true;
            // 
            // dataSectionControlAutoSize1
            // 
            this.dataSectionControlAutoSize1.EdgeFormat = null;
            this.dataSectionControlAutoSize1.Location = new System.Drawing.Point(3, 188);
            this.dataSectionControlAutoSize1.Minimized = true;
            this.dataSectionControlAutoSize1.Name = "dataSectionControlAutoSize1";
            this.dataSectionControlAutoSize1.NoRowEventHandler = null;
            this.dataSectionControlAutoSize1.SectionName = null;
            this.dataSectionControlAutoSize1.SectionTitle = "dataSectionControlAutoSize1";
            this.dataSectionControlAutoSize1.Size = new System.Drawing.Size(499, 100);
            this.dataSectionControlAutoSize1.TabIndex = 114;
            this.dataSectionControlAutoSize1.TabStop = false;
            this.dataSectionControlAutoSize1.Text = "dataSectionControlAutoSize1";
            // 
            // dataSectionControlAutoSize2
            // 
            this.dataSectionControlAutoSize2.EdgeFormat = null;
            this.dataSectionControlAutoSize2.Location = new System.Drawing.Point(3, 294);
            this.dataSectionControlAutoSize2.Minimized = true;
            this.dataSectionControlAutoSize2.Name = "dataSectionControlAutoSize2";
            this.dataSectionControlAutoSize2.NoRowEventHandler = null;
            this.dataSectionControlAutoSize2.SectionName = null;
            this.dataSectionControlAutoSize2.SectionTitle = "dataSectionControlAutoSize2";
            this.dataSectionControlAutoSize2.Size = new System.Drawing.Size(499, 100);
            this.dataSectionControlAutoSize2.TabIndex = 115;
            this.dataSectionControlAutoSize2.TabStop = false;
            this.dataSectionControlAutoSize2.Text = "dataSectionControlAutoSize2";
            // 
            // WaterLevelTableForm
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(1031, 728);
            this.Controls.Add(this.ActivityForm_Fill_Panel);
            this.Controls.Add(this._SurfaceWaterMonitoring_Toolbars_Dock_Area_Left);
            this.Controls.Add(this._SurfaceWaterMonitoring_Toolbars_Dock_Area_Right);
            this.Controls.Add(this._SurfaceWaterMonitoring_Toolbars_Dock_Area_Bottom);
            this.Controls.Add(this._SurfaceWaterMonitoring_Toolbars_Dock_Area_Top);
            this.Name = "WaterLevelTableForm";
            this.Text = "WaterLevelTableForm";
            this._mainFlowLayoutPanel.ResumeLayout(false);
            this._mainFlowLayoutPanel.PerformLayout();
            this._titlePanel.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this._logoPictureBox)).EndInit();
            this._buttonFlowLayoutPanel.ResumeLayout(false);
            this._buttonFlowLayoutPanel.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this._dataSectionTableControl)).EndInit();
            this._dataSectionTableControl.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this._signature1UltraExpandableGroupBox)).EndInit();
            this._signature1UltraExpandableGroupBox.ResumeLayout(false);
            this.ultraExpandableGroupBoxPanel2.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this._signature2UltraExpandableGroupBox)).EndInit();
            this._signature2UltraExpandableGroupBox.ResumeLayout(false);
            this.ultraExpandableGroupBoxPanel4.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.ultraToolbarsManager1)).EndInit();
            this.ActivityForm_Fill_Panel.ResumeLayout(false);
            this.ActivityForm_Fill_Panel.PerformLayout();
            this.ResumeLayout(false);

        }

        #endregion

        private System.Windows.Forms.FlowLayoutPanel _mainFlowLayoutPanel;
        private Infragistics.Win.UltraWinToolbars.UltraToolbarsManager ultraToolbarsManager1;
        private System.Windows.Forms.Panel ActivityForm_Fill_Panel;
        private Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea _SurfaceWaterMonitoring_Toolbars_Dock_Area_Left;
        private Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea _SurfaceWaterMonitoring_Toolbars_Dock_Area_Right;
        private Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea _SurfaceWaterMonitoring_Toolbars_Dock_Area_Bottom;
        private Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea _SurfaceWaterMonitoring_Toolbars_Dock_Area_Top;
        private System.Windows.Forms.Panel _titlePanel;
        internal System.Windows.Forms.Label _titleLabel;
        private Infragistics.Win.Misc.UltraExpandableGroupBox _signature1UltraExpandableGroupBox;
        private Infragistics.Win.Misc.UltraExpandableGroupBoxPanel ultraExpandableGroupBoxPanel2;
        private SyreRa.EDGE.ucSignature ucSignature1;
        private Infragistics.Win.Printing.UltraPrintPreviewDialog _ultraPrintPreviewDialog;
        private SyreRa.EDGE.Extra.Controls.EDGEPrintDocument _edgePrintDocument;
        private System.Windows.Forms.FlowLayoutPanel flowLayoutPanel2;
        internal System.Windows.Forms.PictureBox _logoPictureBox;
        private Infragistics.Win.Misc.UltraExpandableGroupBox _signature2UltraExpandableGroupBox;
        private Infragistics.Win.Misc.UltraExpandableGroupBoxPanel ultraExpandableGroupBoxPanel4;
        private SyreRa.EDGE.ucSignature ucSignature2;
        private System.Windows.Forms.FlowLayoutPanel _buttonFlowLayoutPanel;
        private Infragistics.Win.Misc.UltraButton _generalHideUltraButton;
        private Infragistics.Win.Misc.UltraButton _newUltraButton;
        private Infragistics.Win.Misc.UltraButton _deleteUltraButton;
        private Infragistics.Win.Misc.UltraButton _saveUltraButton;
        private Infragistics.Win.Misc.UltraButton _newLocationUltraButton;
        private EDGE.CustomForms.Controls.DataSectionTableControl _dataSectionTableControl;
        private Infragistics.Win.Misc.UltraExpandableGroupBoxPanel ultraExpandableGroupBoxPanel7;
        private Infragistics.Win.Misc.UltraExpandableGroupBoxPanel ultraExpandableGroupBoxPanel1;
        private Infragistics.Win.Misc.UltraExpandableGroupBoxPanel _waterTableControl;
        private Infragistics.Win.Misc.UltraExpandableGroupBoxPanel ultraExpandableGroupBoxPanel5;
        private EDGE.CustomForms.Controls.ProxyControl _taskDescProxyControl;
        private EDGE.CustomForms.Controls.ProxyControl _taskProxyControl;
        private EDGE.CustomForms.Controls.DataSectionControlAutoSize _facilityDataSectionControlAutoSize;
        private EDGE.CustomForms.Controls.DataSectionControlAutoSize _waterLevelDataSectionControlAutoSize;
        private EDGE.CustomForms.Controls.DataSectionControlAutoSize dataSectionControlAutoSize1;
        private EDGE.CustomForms.Controls.DataSectionControlAutoSize dataSectionControlAutoSize2;
    }
}
