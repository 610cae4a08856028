namespace EDGE.CustomForms.Forms
{
    partial class WaterLevelForm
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
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool6 = new Infragistics.Win.UltraWinToolbars.ButtonTool("add_files");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool7 = new Infragistics.Win.UltraWinToolbars.ButtonTool("New");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool8 = new Infragistics.Win.UltraWinToolbars.ButtonTool("Delete");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool9 = new Infragistics.Win.UltraWinToolbars.ButtonTool("Save");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool10 = new Infragistics.Win.UltraWinToolbars.ButtonTool("Print");
            Infragistics.Win.UltraWinToolbars.PopupMenuTool popupMenuTool4 = new Infragistics.Win.UltraWinToolbars.PopupMenuTool("SampleID");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool11 = new Infragistics.Win.UltraWinToolbars.ButtonTool("max_restore");
            Infragistics.Win.UltraWinToolbars.LabelTool labelTool1 = new Infragistics.Win.UltraWinToolbars.LabelTool("Parameters");
            Infragistics.Win.UltraWinToolbars.PopupMenuTool popupMenuTool5 = new Infragistics.Win.UltraWinToolbars.PopupMenuTool("Menu.MAG");
            Infragistics.Win.UltraWinToolbars.PopupMenuTool popupMenuTool6 = new Infragistics.Win.UltraWinToolbars.PopupMenuTool("Menu.Analyte");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool12 = new Infragistics.Win.UltraWinToolbars.ButtonTool("new_results");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool13 = new Infragistics.Win.UltraWinToolbars.ButtonTool("lock");
            Infragistics.Win.UltraWinToolbars.LabelTool labelTool2 = new Infragistics.Win.UltraWinToolbars.LabelTool("cocLabel");
            Infragistics.Win.UltraWinToolbars.ComboBoxTool comboBoxTool1 = new Infragistics.Win.UltraWinToolbars.ComboBoxTool("currentCocSelected");
            Infragistics.Win.ValueList valueList1 = new Infragistics.Win.ValueList(0);
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool14 = new Infragistics.Win.UltraWinToolbars.ButtonTool("NEW_COC");
            Infragistics.Win.UltraWinToolbars.PopupMenuTool popupMenuTool7 = new Infragistics.Win.UltraWinToolbars.PopupMenuTool("Water_Purge_Columns");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool15 = new Infragistics.Win.UltraWinToolbars.ButtonTool("LOCATION_COLUMNS");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool16 = new Infragistics.Win.UltraWinToolbars.ButtonTool("SAMPLE_COLUMNS");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool17 = new Infragistics.Win.UltraWinToolbars.ButtonTool("CLIMATE_CONDITIONS");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool18 = new Infragistics.Win.UltraWinToolbars.ButtonTool("WATER_LEVEL_COLUMNS");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool19 = new Infragistics.Win.UltraWinToolbars.ButtonTool("VOLUMNE_PURGE_COLUMNS");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool20 = new Infragistics.Win.UltraWinToolbars.ButtonTool("WATER_LEVEL_COLUMNS");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool21 = new Infragistics.Win.UltraWinToolbars.ButtonTool("VOLUMNE_PURGE_COLUMNS");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool22 = new Infragistics.Win.UltraWinToolbars.ButtonTool("LOCATION_COLUMNS");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool23 = new Infragistics.Win.UltraWinToolbars.ButtonTool("SAMPLE_COLUMNS");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool24 = new Infragistics.Win.UltraWinToolbars.ButtonTool("CLIMATE_CONDITIONS");
            Infragistics.Win.UltraWinToolbars.PopupMenuTool popupMenuTool8 = new Infragistics.Win.UltraWinToolbars.PopupMenuTool("Settings_Tool");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool25 = new Infragistics.Win.UltraWinToolbars.ButtonTool("new_depth_column");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool26 = new Infragistics.Win.UltraWinToolbars.ButtonTool("new_depth_column");
            Infragistics.Win.UltraWinToolbars.PopupMenuTool popupMenuTool9 = new Infragistics.Win.UltraWinToolbars.PopupMenuTool("drill_settings");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool27 = new Infragistics.Win.UltraWinToolbars.ButtonTool("new_section");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool28 = new Infragistics.Win.UltraWinToolbars.ButtonTool("new_section");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool29 = new Infragistics.Win.UltraWinToolbars.ButtonTool("COLUMN_EDIT");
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
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool30 = new Infragistics.Win.UltraWinToolbars.ButtonTool("font_size_increase");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool31 = new Infragistics.Win.UltraWinToolbars.ButtonTool("fonts_size_decrease");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool32 = new Infragistics.Win.UltraWinToolbars.ButtonTool("font_size_increase");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool33 = new Infragistics.Win.UltraWinToolbars.ButtonTool("fonts_size_decrease");
            Infragistics.Win.UltraWinToolbars.PopupMenuTool popupMenuTool12 = new Infragistics.Win.UltraWinToolbars.PopupMenuTool("setup");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool34 = new Infragistics.Win.UltraWinToolbars.ButtonTool("TASK_GENERAL_EDIT");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool35 = new Infragistics.Win.UltraWinToolbars.ButtonTool("WATER_GENERAL_EDIT");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool36 = new Infragistics.Win.UltraWinToolbars.ButtonTool("COLUMN_EDIT");
            Infragistics.Win.UltraWinToolbars.PopupMenuTool popupMenuTool13 = new Infragistics.Win.UltraWinToolbars.PopupMenuTool("drill_settings");
            Infragistics.Win.UltraWinToolbars.PopupMenuTool popupMenuTool14 = new Infragistics.Win.UltraWinToolbars.PopupMenuTool("display");
            Infragistics.Win.UltraWinToolbars.PopupMenuTool popupMenuTool15 = new Infragistics.Win.UltraWinToolbars.PopupMenuTool("fonts");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool37 = new Infragistics.Win.UltraWinToolbars.ButtonTool("WATER_GENERAL_EDIT");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool38 = new Infragistics.Win.UltraWinToolbars.ButtonTool("TASK_GENERAL_EDIT");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool39 = new Infragistics.Win.UltraWinToolbars.ButtonTool("add_files");
            Infragistics.Win.Appearance appearance1 = new Infragistics.Win.Appearance();
            this._mainFlowLayoutPanel = new System.Windows.Forms.FlowLayoutPanel();
            this._titlePanel = new System.Windows.Forms.Panel();
            this._logoPictureBox = new System.Windows.Forms.PictureBox();
            this._titleLabel = new System.Windows.Forms.Label();
            this._buttonFlowLayoutPanel = new System.Windows.Forms.FlowLayoutPanel();
            this._newUltraButton = new Infragistics.Win.Misc.UltraButton();
            this._saveUltraButton = new Infragistics.Win.Misc.UltraButton();
            this._deleteUltraButton = new Infragistics.Win.Misc.UltraButton();
            this._copyUltraButton = new Infragistics.Win.Misc.UltraButton();
            this._newLocationUltraButton = new Infragistics.Win.Misc.UltraButton();
            this._generalHideUltraButton = new Infragistics.Win.Misc.UltraButton();
            this._taskHideUltraButton = new Infragistics.Win.Misc.UltraButton();
            this.flowLayoutPanel2 = new System.Windows.Forms.FlowLayoutPanel();
            this._messageUltraExpandableGroupBox = new Infragistics.Win.Misc.UltraExpandableGroupBox();
            this.ultraExpandableGroupBoxPanel3 = new Infragistics.Win.Misc.UltraExpandableGroupBoxPanel();
            this._messageRichTextBox = new System.Windows.Forms.RichTextBox();
            this._signature1UltraExpandableGroupBox = new Infragistics.Win.Misc.UltraExpandableGroupBox();
            this.ultraExpandableGroupBoxPanel2 = new Infragistics.Win.Misc.UltraExpandableGroupBoxPanel();
            this.ucSignature1 = new SyreRa.EDGE.ucSignature();
            this._signature2UltraExpandableGroupBox = new Infragistics.Win.Misc.UltraExpandableGroupBox();
            this.ultraExpandableGroupBoxPanel4 = new Infragistics.Win.Misc.UltraExpandableGroupBoxPanel();
            this.ucSignature2 = new SyreRa.EDGE.ucSignature();
            this._SurfaceWaterMonitoring_Toolbars_Dock_Area_Top = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
            this._SurfaceWaterMonitoring_Toolbars_Dock_Area_Bottom = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
            this._SurfaceWaterMonitoring_Toolbars_Dock_Area_Left = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
            this._SurfaceWaterMonitoring_Toolbars_Dock_Area_Right = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
            this.ActivityForm_Fill_Panel = new System.Windows.Forms.Panel();
            this._ultraPrintPreviewDialog = new Infragistics.Win.Printing.UltraPrintPreviewDialog(this.components);
            this._edgePrintDocument = new SyreRa.EDGE.Extra.Controls.EDGEPrintDocument();
            this._pageNavigationControl = new EDGE.CustomForms.Controls.NavigationControl();
            this._taskDataSectionControlAutoSize = new EDGE.CustomForms.Controls.DataSectionControlAutoSize();
            this._waterGeneralDataSectionControlAutoSize = new EDGE.CustomForms.Controls.DataSectionControlAutoSize();
            this._waterLevelDataSectionControlAutoSize = new EDGE.CustomForms.Controls.DataSectionControlAutoSize();
            this.ultraToolbarsManager1 = new Infragistics.Win.UltraWinToolbars.UltraToolbarsManager(this.components);
            this._historicalUltraButton = new Infragistics.Win.Misc.UltraButton();
            this._mainFlowLayoutPanel.SuspendLayout();
            this._titlePanel.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this._logoPictureBox)).BeginInit();
            this._buttonFlowLayoutPanel.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this._messageUltraExpandableGroupBox)).BeginInit();
            this._messageUltraExpandableGroupBox.SuspendLayout();
            this.ultraExpandableGroupBoxPanel3.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this._signature1UltraExpandableGroupBox)).BeginInit();
            this._signature1UltraExpandableGroupBox.SuspendLayout();
            this.ultraExpandableGroupBoxPanel2.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this._signature2UltraExpandableGroupBox)).BeginInit();
            this._signature2UltraExpandableGroupBox.SuspendLayout();
            this.ultraExpandableGroupBoxPanel4.SuspendLayout();
            this.ActivityForm_Fill_Panel.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.ultraToolbarsManager1)).BeginInit();
            this.SuspendLayout();
            // 
            // _mainFlowLayoutPanel
            // 
            this._mainFlowLayoutPanel.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left)
            | System.Windows.Forms.AnchorStyles.Right)));
            this._mainFlowLayoutPanel.BackColor = System.Drawing.SystemColors.ControlLightLight;
            this._mainFlowLayoutPanel.Controls.Add(this._titlePanel);
            this._mainFlowLayoutPanel.Controls.Add(this._buttonFlowLayoutPanel);
            this._mainFlowLayoutPanel.Controls.Add(this._taskDataSectionControlAutoSize);
            this._mainFlowLayoutPanel.Controls.Add(this._waterGeneralDataSectionControlAutoSize);
            this._mainFlowLayoutPanel.Controls.Add(this._waterLevelDataSectionControlAutoSize);
            this._mainFlowLayoutPanel.Controls.Add(this.flowLayoutPanel2);
            this._mainFlowLayoutPanel.Controls.Add(this._messageUltraExpandableGroupBox);
            this._mainFlowLayoutPanel.Controls.Add(this._signature1UltraExpandableGroupBox);
            this._mainFlowLayoutPanel.Controls.Add(this._signature2UltraExpandableGroupBox);
            this._mainFlowLayoutPanel.FlowDirection = System.Windows.Forms.FlowDirection.TopDown;
            this._mainFlowLayoutPanel.Location = new System.Drawing.Point(0, 0);
            this._mainFlowLayoutPanel.Name = "_mainFlowLayoutPanel";
            this._mainFlowLayoutPanel.Size = new System.Drawing.Size(1011, 2016);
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
            this._titleLabel.Size = new System.Drawing.Size(654, 50);
            this._titleLabel.TabIndex = 7;
            this._titleLabel.Text = "Water Level Form";
            this._titleLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            // 
            // _buttonFlowLayoutPanel
            // 
            this._buttonFlowLayoutPanel.AutoSize = true;
            this._buttonFlowLayoutPanel.Controls.Add(this._newUltraButton);
            this._buttonFlowLayoutPanel.Controls.Add(this._saveUltraButton);
            this._buttonFlowLayoutPanel.Controls.Add(this._deleteUltraButton);
            this._buttonFlowLayoutPanel.Controls.Add(this._copyUltraButton);
            this._buttonFlowLayoutPanel.Controls.Add(this._newLocationUltraButton);
            this._buttonFlowLayoutPanel.Controls.Add(this._generalHideUltraButton);
            this._buttonFlowLayoutPanel.Controls.Add(this._taskHideUltraButton);
            this._buttonFlowLayoutPanel.Controls.Add(this._historicalUltraButton);
            this._buttonFlowLayoutPanel.Controls.Add(this._pageNavigationControl);
            this._buttonFlowLayoutPanel.Location = new System.Drawing.Point(3, 59);
            this._buttonFlowLayoutPanel.Name = "_buttonFlowLayoutPanel";
            this._buttonFlowLayoutPanel.Size = new System.Drawing.Size(782, 30);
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
            // _copyUltraButton
            // 
            this._copyUltraButton.AutoSize = true;
            this._copyUltraButton.Location = new System.Drawing.Point(225, 3);
            this._copyUltraButton.Margin = new System.Windows.Forms.Padding(0, 3, 0, 3);
            this._copyUltraButton.MinimumSize = new System.Drawing.Size(75, 23);
            this._copyUltraButton.Name = "_copyUltraButton";
            this._copyUltraButton.Size = new System.Drawing.Size(75, 24);
            this._copyUltraButton.TabIndex = 118;
            this._copyUltraButton.Text = "Copy";
            this._copyUltraButton.Visible = false;
            this._copyUltraButton.Click += new System.EventHandler(this._copyUltraButton_Click);
            // 
            // _newLocationUltraButton
            // 
            this._newLocationUltraButton.AutoSize = true;
            this._newLocationUltraButton.Location = new System.Drawing.Point(300, 3);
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
            this._generalHideUltraButton.Location = new System.Drawing.Point(386, 3);
            this._generalHideUltraButton.MinimumSize = new System.Drawing.Size(75, 23);
            this._generalHideUltraButton.Name = "_generalHideUltraButton";
            this._generalHideUltraButton.Size = new System.Drawing.Size(75, 24);
            this._generalHideUltraButton.TabIndex = 117;
            this._generalHideUltraButton.Text = "General";
            this._generalHideUltraButton.Click += new System.EventHandler(this.GeneralHideUltraButton_Click);
            // 
            // _taskHideUltraButton
            // 
            this._taskHideUltraButton.AutoSize = true;
            this._taskHideUltraButton.Location = new System.Drawing.Point(467, 3);
            this._taskHideUltraButton.MinimumSize = new System.Drawing.Size(75, 23);
            this._taskHideUltraButton.Name = "_taskHideUltraButton";
            this._taskHideUltraButton.Size = new System.Drawing.Size(75, 24);
            this._taskHideUltraButton.TabIndex = 123;
            this._taskHideUltraButton.Text = "Task";
            this._taskHideUltraButton.Click += new System.EventHandler(this.TaskHideUltraButton_Click);
            // 
            // flowLayoutPanel2
            // 
            this.flowLayoutPanel2.AutoSize = true;
            this.flowLayoutPanel2.FlowDirection = System.Windows.Forms.FlowDirection.TopDown;
            this.flowLayoutPanel2.Location = new System.Drawing.Point(3, 413);
            this.flowLayoutPanel2.Name = "flowLayoutPanel2";
            this.flowLayoutPanel2.Size = new System.Drawing.Size(0, 0);
            this.flowLayoutPanel2.TabIndex = 106;
            // 
            // _messageUltraExpandableGroupBox
            // 
            this._messageUltraExpandableGroupBox.Controls.Add(this.ultraExpandableGroupBoxPanel3);
            this._messageUltraExpandableGroupBox.ExpandedSize = new System.Drawing.Size(858, 99);
            this._messageUltraExpandableGroupBox.Location = new System.Drawing.Point(3, 419);
            this._messageUltraExpandableGroupBox.Name = "_messageUltraExpandableGroupBox";
            this._messageUltraExpandableGroupBox.Size = new System.Drawing.Size(858, 99);
            this._messageUltraExpandableGroupBox.TabIndex = 107;
            this._messageUltraExpandableGroupBox.Text = "Message";
            // 
            // ultraExpandableGroupBoxPanel3
            // 
            this.ultraExpandableGroupBoxPanel3.Controls.Add(this._messageRichTextBox);
            this.ultraExpandableGroupBoxPanel3.Dock = System.Windows.Forms.DockStyle.Fill;
            this.ultraExpandableGroupBoxPanel3.Location = new System.Drawing.Point(3, 19);
            this.ultraExpandableGroupBoxPanel3.Name = "ultraExpandableGroupBoxPanel3";
            this.ultraExpandableGroupBoxPanel3.Size = new System.Drawing.Size(852, 77);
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
            this._messageRichTextBox.Size = new System.Drawing.Size(846, 74);
            this._messageRichTextBox.TabIndex = 0;
            this._messageRichTextBox.Text = "";
            // 
            // _signature1UltraExpandableGroupBox
            // 
            this._signature1UltraExpandableGroupBox.Controls.Add(this.ultraExpandableGroupBoxPanel2);
            this._signature1UltraExpandableGroupBox.ExpandedSize = new System.Drawing.Size(858, 185);
            this._signature1UltraExpandableGroupBox.Location = new System.Drawing.Point(3, 524);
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
            this.ucSignature1.LockOnSign = true;
            this.ucSignature1.Name = "ucSignature1";
            this.ucSignature1.ShowControlPanel = true;
            this.ucSignature1.SignatureAuthor = "";
            this.ucSignature1.SignatureDate = new System.DateTime(2015, 10, 8, 0, 0, 0, 0);
            this.ucSignature1.SignatureName = null;
            this.ucSignature1.Size = new System.Drawing.Size(852, 163);
            this.ucSignature1.TabIndex = 0;
            this.ucSignature1.TabName = null;
            // 
            // _signature2UltraExpandableGroupBox
            // 
            this._signature2UltraExpandableGroupBox.Controls.Add(this.ultraExpandableGroupBoxPanel4);
            this._signature2UltraExpandableGroupBox.ExpandedSize = new System.Drawing.Size(858, 185);
            this._signature2UltraExpandableGroupBox.Location = new System.Drawing.Point(3, 715);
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
            this.ucSignature2.LockOnSign = true;
            this.ucSignature2.Name = "ucSignature2";
            this.ucSignature2.ShowControlPanel = true;
            this.ucSignature2.SignatureAuthor = "";
            this.ucSignature2.SignatureDate = new System.DateTime(2015, 10, 8, 0, 0, 0, 0);
            this.ucSignature2.SignatureName = null;
            this.ucSignature2.Size = new System.Drawing.Size(852, 163);
            this.ucSignature2.TabIndex = 0;
            this.ucSignature2.TabName = null;
            // 
            // _SurfaceWaterMonitoring_Toolbars_Dock_Area_Top
            // 
            this._SurfaceWaterMonitoring_Toolbars_Dock_Area_Top.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
            this._SurfaceWaterMonitoring_Toolbars_Dock_Area_Top.BackColor = System.Drawing.SystemColors.Control;
            this._SurfaceWaterMonitoring_Toolbars_Dock_Area_Top.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Top;
            this._SurfaceWaterMonitoring_Toolbars_Dock_Area_Top.ForeColor = System.Drawing.SystemColors.ControlText;
            this._SurfaceWaterMonitoring_Toolbars_Dock_Area_Top.Location = new System.Drawing.Point(0, 0);
            this._SurfaceWaterMonitoring_Toolbars_Dock_Area_Top.Name = "_SurfaceWaterMonitoring_Toolbars_Dock_Area_Top";
            this._SurfaceWaterMonitoring_Toolbars_Dock_Area_Top.Size = new System.Drawing.Size(1031, 25);
            this._SurfaceWaterMonitoring_Toolbars_Dock_Area_Top.ToolbarsManager = this.ultraToolbarsManager1;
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
            this._SurfaceWaterMonitoring_Toolbars_Dock_Area_Left.Location = new System.Drawing.Point(0, 25);
            this._SurfaceWaterMonitoring_Toolbars_Dock_Area_Left.Name = "_SurfaceWaterMonitoring_Toolbars_Dock_Area_Left";
            this._SurfaceWaterMonitoring_Toolbars_Dock_Area_Left.Size = new System.Drawing.Size(0, 703);
            this._SurfaceWaterMonitoring_Toolbars_Dock_Area_Left.ToolbarsManager = this.ultraToolbarsManager1;
            // 
            // _SurfaceWaterMonitoring_Toolbars_Dock_Area_Right
            // 
            this._SurfaceWaterMonitoring_Toolbars_Dock_Area_Right.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
            this._SurfaceWaterMonitoring_Toolbars_Dock_Area_Right.BackColor = System.Drawing.SystemColors.Control;
            this._SurfaceWaterMonitoring_Toolbars_Dock_Area_Right.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Right;
            this._SurfaceWaterMonitoring_Toolbars_Dock_Area_Right.ForeColor = System.Drawing.SystemColors.ControlText;
            this._SurfaceWaterMonitoring_Toolbars_Dock_Area_Right.Location = new System.Drawing.Point(1031, 25);
            this._SurfaceWaterMonitoring_Toolbars_Dock_Area_Right.Name = "_SurfaceWaterMonitoring_Toolbars_Dock_Area_Right";
            this._SurfaceWaterMonitoring_Toolbars_Dock_Area_Right.Size = new System.Drawing.Size(0, 703);
            this._SurfaceWaterMonitoring_Toolbars_Dock_Area_Right.ToolbarsManager = this.ultraToolbarsManager1;
            // 
            // ActivityForm_Fill_Panel
            // 
            this.ActivityForm_Fill_Panel.AutoScroll = true;
            this.ActivityForm_Fill_Panel.Controls.Add(this._mainFlowLayoutPanel);
            this.ActivityForm_Fill_Panel.Cursor = System.Windows.Forms.Cursors.Default;
            this.ActivityForm_Fill_Panel.Dock = System.Windows.Forms.DockStyle.Fill;
            this.ActivityForm_Fill_Panel.Location = new System.Drawing.Point(0, 25);
            this.ActivityForm_Fill_Panel.Name = "ActivityForm_Fill_Panel";
            this.ActivityForm_Fill_Panel.Size = new System.Drawing.Size(1031, 703);
            this.ActivityForm_Fill_Panel.TabIndex = 10;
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
            // _pageNavigationControl
            // 
            this._pageNavigationControl.AutoSize = true;
            this._pageNavigationControl.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink;
            this._pageNavigationControl.Location = new System.Drawing.Point(629, 3);
            this._pageNavigationControl.Name = "_pageNavigationControl";
            this._pageNavigationControl.PageTotal = 0;
            this._pageNavigationControl.Size = new System.Drawing.Size(150, 24);
            this._pageNavigationControl.TabIndex = 4;
            this._pageNavigationControl.PageChange += new System.EventHandler<EDGE.CustomForms.Controls.NavigationControl.PageChangeEventArgs>(this.PageNavigationControl_PageChange);
            // 
            // _taskDataSectionControlAutoSize
            // 
            this._taskDataSectionControlAutoSize.EdgeFormat = null;
            this._taskDataSectionControlAutoSize.Location = new System.Drawing.Point(3, 95);
            this._taskDataSectionControlAutoSize.Minimized = true;
            this._taskDataSectionControlAutoSize.Name = "_taskDataSectionControlAutoSize";
            this._taskDataSectionControlAutoSize.NoRowEventHandler = null;
            this._taskDataSectionControlAutoSize.SectionName = "Task_v1";
            this._taskDataSectionControlAutoSize.SectionTitle = "Task";
            this._taskDataSectionControlAutoSize.Size = new System.Drawing.Size(858, 100);
            this._taskDataSectionControlAutoSize.TabIndex = 114;
            this._taskDataSectionControlAutoSize.TabStop = false;
            this._taskDataSectionControlAutoSize.Text = "Task";
            // 
            // _waterGeneralDataSectionControlAutoSize
            // 
            this._waterGeneralDataSectionControlAutoSize.EdgeFormat = null;
            this._waterGeneralDataSectionControlAutoSize.Location = new System.Drawing.Point(3, 201);
            this._waterGeneralDataSectionControlAutoSize.Minimized = true;
            this._waterGeneralDataSectionControlAutoSize.Name = "_waterGeneralDataSectionControlAutoSize";
            this._waterGeneralDataSectionControlAutoSize.NoRowEventHandler = null;
            this._waterGeneralDataSectionControlAutoSize.SectionName = "WaterLevel_v1";
            this._waterGeneralDataSectionControlAutoSize.SectionTitle = "General";
            this._waterGeneralDataSectionControlAutoSize.Size = new System.Drawing.Size(858, 100);
            this._waterGeneralDataSectionControlAutoSize.TabIndex = 113;
            this._waterGeneralDataSectionControlAutoSize.TabStop = false;
            this._waterGeneralDataSectionControlAutoSize.Text = "General";
            // 
            // _waterLevelDataSectionControlAutoSize
            // 
            this._waterLevelDataSectionControlAutoSize.EdgeFormat = null;
            this._waterLevelDataSectionControlAutoSize.Location = new System.Drawing.Point(3, 307);
            this._waterLevelDataSectionControlAutoSize.Minimized = true;
            this._waterLevelDataSectionControlAutoSize.Name = "_waterLevelDataSectionControlAutoSize";
            this._waterLevelDataSectionControlAutoSize.NoRowEventHandler = null;
            this._waterLevelDataSectionControlAutoSize.SectionName = "WaterLevel_v1";
            this._waterLevelDataSectionControlAutoSize.SectionTitle = "Water Level";
            this._waterLevelDataSectionControlAutoSize.Size = new System.Drawing.Size(858, 100);
            this._waterLevelDataSectionControlAutoSize.TabIndex = 112;
            this._waterLevelDataSectionControlAutoSize.TabStop = false;
            this._waterLevelDataSectionControlAutoSize.Text = "Water Level";
            this._waterLevelDataSectionControlAutoSize.SizeChanged += new System.EventHandler(this.WaterLevelDataSectionControlAutoSize_SizeChanged);
            // 
            // ultraToolbarsManager1
            // 
            this.ultraToolbarsManager1.DesignerFlags = 1;
            this.ultraToolbarsManager1.DockWithinContainer = this;
            this.ultraToolbarsManager1.DockWithinContainerBaseType = typeof(System.Windows.Forms.Form);
            ultraToolbar1.DockedColumn = 0;
            ultraToolbar1.DockedRow = 0;
            ultraToolbar1.FloatingLocation = new System.Drawing.Point(404, 407);
            ultraToolbar1.FloatingSize = new System.Drawing.Size(248, 68);
            popupMenuTool1.InstanceProps.IsFirstInGroup = true;
            ultraToolbar1.NonInheritedTools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
            buttonTool1,
            buttonTool2,
            buttonTool3,
            buttonTool4,
            buttonTool5,
            popupMenuTool1,
            popupMenuTool2,
            popupMenuTool3,
            buttonTool6});
            ultraToolbar1.Text = "UltraToolbar1";
            this.ultraToolbarsManager1.Toolbars.AddRange(new Infragistics.Win.UltraWinToolbars.UltraToolbar[] {
            ultraToolbar1});
            buttonTool7.SharedPropsInternal.Caption = "New";
            buttonTool7.SharedPropsInternal.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.TextOnlyAlways;
            buttonTool8.SharedPropsInternal.Caption = "Delete";
            buttonTool8.SharedPropsInternal.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.TextOnlyAlways;
            buttonTool9.SharedPropsInternal.Caption = "Save";
            buttonTool9.SharedPropsInternal.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.TextOnlyAlways;
            buttonTool10.SharedPropsInternal.Caption = "Print";
            buttonTool10.SharedPropsInternal.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.TextOnlyAlways;
            popupMenuTool4.SharedPropsInternal.Caption = "Sample:";
            buttonTool11.SharedPropsInternal.Caption = "Max/Restore";
            buttonTool11.SharedPropsInternal.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.TextOnlyAlways;
            labelTool1.SharedPropsInternal.Caption = "Parameters:";
            labelTool1.SharedPropsInternal.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.TextOnlyAlways;
            popupMenuTool5.SharedPropsInternal.Caption = "Group";
            popupMenuTool6.SharedPropsInternal.Caption = "Individual";
            buttonTool12.SharedPropsInternal.Caption = "New Reading";
            buttonTool12.SharedPropsInternal.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.TextOnlyAlways;
            buttonTool13.SharedPropsInternal.Caption = "Lock";
            buttonTool13.SharedPropsInternal.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.TextOnlyAlways;
            labelTool2.SharedPropsInternal.Caption = "Current COC:";
            labelTool2.SharedPropsInternal.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.TextOnlyAlways;
            comboBoxTool1.SharedPropsInternal.Caption = "ComboBoxTool1";
            comboBoxTool1.ValueList = valueList1;
            buttonTool14.SharedPropsInternal.Caption = "New";
            buttonTool14.SharedPropsInternal.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.TextOnlyAlways;
            popupMenuTool7.SharedPropsInternal.Caption = "Columns";
            popupMenuTool7.Tools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
            buttonTool15,
            buttonTool16,
            buttonTool17,
            buttonTool18,
            buttonTool19});
            buttonTool20.SharedPropsInternal.Caption = "Water Level";
            buttonTool21.SharedPropsInternal.Caption = "Volumne & Purge";
            buttonTool22.SharedPropsInternal.Caption = "Location";
            buttonTool23.SharedPropsInternal.Caption = "Sample";
            buttonTool24.SharedPropsInternal.Caption = "Climate Conditions";
            popupMenuTool8.SharedPropsInternal.Caption = "Depth Settings";
            popupMenuTool8.SharedPropsInternal.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.TextOnlyAlways;
            popupMenuTool8.Tools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
            buttonTool25});
            buttonTool26.SharedPropsInternal.Caption = "New Depth Column";
            popupMenuTool9.SharedPropsInternal.Caption = "Activity Sections";
            popupMenuTool9.SharedPropsInternal.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.TextOnlyAlways;
            popupMenuTool9.Tools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
            buttonTool27});
            buttonTool28.SharedPropsInternal.Caption = "New Section";
            buttonTool29.SharedPropsInternal.Caption = "Water Level";
            buttonTool29.SharedPropsInternal.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.TextOnlyAlways;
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
            buttonTool30,
            buttonTool31});
            buttonTool32.SharedPropsInternal.Caption = "Increase";
            buttonTool33.SharedPropsInternal.Caption = "Decrease";
            popupMenuTool12.SharedPropsInternal.Caption = "Setup Sections";
            popupMenuTool12.Tools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
            buttonTool34,
            buttonTool35,
            buttonTool36,
            popupMenuTool13});
            popupMenuTool14.SharedPropsInternal.Caption = "Display";
            popupMenuTool14.Tools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
            popupMenuTool15});
            buttonTool37.SharedPropsInternal.Caption = "Water Level General";
            buttonTool38.SharedPropsInternal.Caption = "Task General";
            appearance1.Image = global::EDGE.CustomForms.Properties.Resources.End;
            buttonTool39.SharedPropsInternal.AppearancesSmall.Appearance = appearance1;
            buttonTool39.SharedPropsInternal.Caption = "Files";
            buttonTool39.SharedPropsInternal.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.TextOnlyAlways;
            this.ultraToolbarsManager1.Tools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
            buttonTool7,
            buttonTool8,
            buttonTool9,
            buttonTool10,
            popupMenuTool4,
            buttonTool11,
            labelTool1,
            popupMenuTool5,
            popupMenuTool6,
            buttonTool12,
            buttonTool13,
            labelTool2,
            comboBoxTool1,
            buttonTool14,
            popupMenuTool7,
            buttonTool20,
            buttonTool21,
            buttonTool22,
            buttonTool23,
            buttonTool24,
            popupMenuTool8,
            buttonTool26,
            popupMenuTool9,
            buttonTool28,
            buttonTool29,
            popupMenuTool10,
            stateButtonTool3,
            stateButtonTool4,
            textBoxTool3,
            textBoxTool4,
            popupMenuTool11,
            buttonTool32,
            buttonTool33,
            popupMenuTool12,
            popupMenuTool14,
            buttonTool37,
            buttonTool38,
            buttonTool39});
            this.ultraToolbarsManager1.BeforeToolbarListDropdown += new Infragistics.Win.UltraWinToolbars.BeforeToolbarListDropdownEventHandler(this.ultraToolbarsManager1_BeforeToolbarListDropdown);
            this.ultraToolbarsManager1.ToolClick += new Infragistics.Win.UltraWinToolbars.ToolClickEventHandler(this.UltraToolbarsManager1ToolClick);
            // 
            // _historicalUltraButton
            // 
            this._historicalUltraButton.AutoSize = true;
            this._historicalUltraButton.Location = new System.Drawing.Point(548, 3);
            this._historicalUltraButton.MinimumSize = new System.Drawing.Size(75, 23);
            this._historicalUltraButton.Name = "_historicalUltraButton";
            this._historicalUltraButton.Size = new System.Drawing.Size(75, 24);
            this._historicalUltraButton.TabIndex = 126;
            this._historicalUltraButton.Text = "Historical";
            this._historicalUltraButton.Click += new System.EventHandler(this._historicalUltraButton_Click);
            // 
            // WaterLevelForm
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(1031, 728);
            this.Controls.Add(this.ActivityForm_Fill_Panel);
            this.Controls.Add(this._SurfaceWaterMonitoring_Toolbars_Dock_Area_Left);
            this.Controls.Add(this._SurfaceWaterMonitoring_Toolbars_Dock_Area_Right);
            this.Controls.Add(this._SurfaceWaterMonitoring_Toolbars_Dock_Area_Bottom);
            this.Controls.Add(this._SurfaceWaterMonitoring_Toolbars_Dock_Area_Top);
            this.Name = "WaterLevelForm";
            this.Text = "WaterLevelForm";
            this._mainFlowLayoutPanel.ResumeLayout(false);
            this._mainFlowLayoutPanel.PerformLayout();
            this._titlePanel.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this._logoPictureBox)).EndInit();
            this._buttonFlowLayoutPanel.ResumeLayout(false);
            this._buttonFlowLayoutPanel.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this._messageUltraExpandableGroupBox)).EndInit();
            this._messageUltraExpandableGroupBox.ResumeLayout(false);
            this.ultraExpandableGroupBoxPanel3.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this._signature1UltraExpandableGroupBox)).EndInit();
            this._signature1UltraExpandableGroupBox.ResumeLayout(false);
            this.ultraExpandableGroupBoxPanel2.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this._signature2UltraExpandableGroupBox)).EndInit();
            this._signature2UltraExpandableGroupBox.ResumeLayout(false);
            this.ultraExpandableGroupBoxPanel4.ResumeLayout(false);
            this.ActivityForm_Fill_Panel.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.ultraToolbarsManager1)).EndInit();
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
        private Infragistics.Win.Misc.UltraExpandableGroupBox _messageUltraExpandableGroupBox;
        private Infragistics.Win.Misc.UltraExpandableGroupBoxPanel ultraExpandableGroupBoxPanel3;
        private EDGE.CustomForms.Controls.NavigationControl _pageNavigationControl;
        private System.Windows.Forms.RichTextBox _messageRichTextBox;
        internal System.Windows.Forms.PictureBox _logoPictureBox;
        private Infragistics.Win.Misc.UltraExpandableGroupBox _signature2UltraExpandableGroupBox;
        private Infragistics.Win.Misc.UltraExpandableGroupBoxPanel ultraExpandableGroupBoxPanel4;
        private SyreRa.EDGE.ucSignature ucSignature2;
        private System.Windows.Forms.FlowLayoutPanel _buttonFlowLayoutPanel;
        private Infragistics.Win.Misc.UltraButton _generalHideUltraButton;
        private EDGE.CustomForms.Controls.DataSectionControlAutoSize _waterLevelDataSectionControlAutoSize;
        private Infragistics.Win.Misc.UltraButton _newUltraButton;
        private Infragistics.Win.Misc.UltraButton _copyUltraButton;
        private Infragistics.Win.Misc.UltraButton _deleteUltraButton;
        private Infragistics.Win.Misc.UltraButton _saveUltraButton;
        private Infragistics.Win.Misc.UltraButton _newLocationUltraButton;
        private EDGE.CustomForms.Controls.DataSectionControlAutoSize _taskDataSectionControlAutoSize;
        private EDGE.CustomForms.Controls.DataSectionControlAutoSize _waterGeneralDataSectionControlAutoSize;
        private Infragistics.Win.Misc.UltraButton _taskHideUltraButton;
        private Infragistics.Win.Misc.UltraButton _historicalUltraButton;
    }
}
