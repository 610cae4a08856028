using EDGE.CustomForms.Controls;
using Infragistics.Win.UltraWinToolbars;
using SyreRa.EDGE.Extra.COC;

namespace EDGE.CustomForms.Forms
{
    public partial class FieldSampleForm
    {
        #region Windows Form Designer generated code

        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            Infragistics.Win.UltraWinToolbars.UltraToolbar ultraToolbar1 = new Infragistics.Win.UltraWinToolbars.UltraToolbar("UltraToolbar1");
            Infragistics.Win.UltraWinToolbars.UltraToolbar ultraToolbar2 = new Infragistics.Win.UltraWinToolbars.UltraToolbar("LiteToolbar");
            Infragistics.Win.UltraWinToolbars.UltraToolbar ultraToolbar3 = new Infragistics.Win.UltraWinToolbars.UltraToolbar("CocToolbar");
            Infragistics.Win.UltraWinToolbars.PopupMenuTool popupMenuTool1 = new Infragistics.Win.UltraWinToolbars.PopupMenuTool("setup");
            Infragistics.Win.UltraWinToolbars.PopupMenuTool popupMenuTool2 = new Infragistics.Win.UltraWinToolbars.PopupMenuTool("display");
            Infragistics.Win.UltraWinToolbars.PopupMenuTool popupMenuTool3 = new Infragistics.Win.UltraWinToolbars.PopupMenuTool("SampleID");
            Infragistics.Win.UltraWinToolbars.PopupMenuTool popupMenuTool4 = new Infragistics.Win.UltraWinToolbars.PopupMenuTool("activities");
            Infragistics.Win.UltraWinToolbars.ComboBoxTool comboBoxTool1 = new Infragistics.Win.UltraWinToolbars.ComboBoxTool("current_coc_selected");
            Infragistics.Win.Appearance appearance1 = new Infragistics.Win.Appearance();
            this.ultraToolbarsManager1 = new Infragistics.Win.UltraWinToolbars.UltraToolbarsManager(this.components);
            this._SurfaceWaterMonitoring_Toolbars_Dock_Area_Left = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
            this._SurfaceWaterMonitoring_Toolbars_Dock_Area_Right = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
            this._SurfaceWaterMonitoring_Toolbars_Dock_Area_Bottom = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
            this._SurfaceWaterMonitoring_Toolbars_Dock_Area_Top = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
            this.GroundwaterForm_Fill_Panel = new System.Windows.Forms.Panel();
            this._mainFlowLayoutPanel = new System.Windows.Forms.FlowLayoutPanel();
            this.panel1 = new System.Windows.Forms.Panel();
            this._logoPictureBox = new System.Windows.Forms.PictureBox();
            this._titleLabel = new System.Windows.Forms.Label();
            this.ultraButton1 = new Infragistics.Win.Misc.UltraButton();
            this._spmWorkUltraExpandableGroupBox = new Infragistics.Win.Misc.UltraExpandableGroupBox();
            this.ultraExpandableGroupBoxPanel7 = new Infragistics.Win.Misc.UltraExpandableGroupBoxPanel();
            this.flowLayoutPanel4 = new System.Windows.Forms.FlowLayoutPanel();
            this._activitiesLinkLabel = new System.Windows.Forms.LinkLabel();
            this._waterLevelLinkLabel = new System.Windows.Forms.LinkLabel();
            this._locationDataSectionControl = new EDGE.CustomForms.Controls.DataSectionControl();
            this._sampleDataSectionControl = new EDGE.CustomForms.Controls.DataSectionControl();
            this._climateDataSectionControl = new EDGE.CustomForms.Controls.DataSectionControl();
            this._waterDataSectionControl = new EDGE.CustomForms.Controls.DataSectionControl();
            this._volumnDataSectionControl = new EDGE.CustomForms.Controls.DataSectionControl();
            this._equipmentDataSectionControl = new EDGE.CustomForms.Controls.DataSectionControl();
            this._fieldResultsUltraExpandableGroupBox = new Infragistics.Win.Misc.UltraExpandableGroupBox();
            this.ultraExpandableGroupBoxPanel8 = new Infragistics.Win.Misc.UltraExpandableGroupBoxPanel();
            this._fieldResultsControl1 = new EDGE.CustomForms.Controls.FieldResultsAutoSize();
            this._fieldResults2UltraExpandableGroupBox = new Infragistics.Win.Misc.UltraExpandableGroupBox();
            this.ultraExpandableGroupBoxPanel9 = new Infragistics.Win.Misc.UltraExpandableGroupBoxPanel();
            this._fieldResultsControl2 = new EDGE.CustomForms.Controls.FieldResultsAutoSize();
            this.ultraExpandableGroupBox2 = new Infragistics.Win.Misc.UltraExpandableGroupBox();
            this.ultraExpandableGroupBoxPanel2 = new Infragistics.Win.Misc.UltraExpandableGroupBoxPanel();
            this.ultraExpandableGroupBoxPanel2_Fill_Panel = new System.Windows.Forms.Panel();
            this._cocUltraToolbarsManager = new Infragistics.Win.UltraWinToolbars.UltraToolbarsManager(this.components);
            this._ultraExpandableGroupBoxPanel2_Toolbars_Dock_Area_Left = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
            this._ultraExpandableGroupBoxPanel2_Toolbars_Dock_Area_Right = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
            this._ultraExpandableGroupBoxPanel2_Toolbars_Dock_Area_Bottom = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
            this._ultraExpandableGroupBoxPanel2_Toolbars_Dock_Area_Top = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
            this.flowLayoutPanel2 = new System.Windows.Forms.FlowLayoutPanel();
            this.label1 = new System.Windows.Forms.Label();
            this._labUltraTextEditor = new Infragistics.Win.UltraWinEditors.UltraTextEditor();
            this.cocSelector1 = new EDGE.CustomForms.Controls.COCSelector();
            this.cocContainerControl1 = new SyreRa.EDGE.Extra.COC.COCContainerControl();
            this.ultraExpandableGroupBox5 = new Infragistics.Win.Misc.UltraExpandableGroupBox();
            this.ultraExpandableGroupBoxPanel10 = new Infragistics.Win.Misc.UltraExpandableGroupBoxPanel();
            this._fieldBatchGrid = new Infragistics.Win.UltraWinGrid.UltraGrid();
            this.ultraExpandableGroupBox1 = new Infragistics.Win.Misc.UltraExpandableGroupBox();
            this.ultraExpandableGroupBoxPanel1 = new Infragistics.Win.Misc.UltraExpandableGroupBoxPanel();
            this.ucSignature1 = new SyreRa.EDGE.ucSignature();
            this.ultraExpandableGroupBox4 = new Infragistics.Win.Misc.UltraExpandableGroupBox();
            this.ultraExpandableGroupBoxPanel4 = new Infragistics.Win.Misc.UltraExpandableGroupBoxPanel();
            this.ucSignature2 = new SyreRa.EDGE.ucSignature();
            this.edgePrintDocument1 = new SyreRa.EDGE.Extra.Controls.EDGEPrintDocument();
            this.ultraPrintPreviewDialog1 = new Infragistics.Win.Printing.UltraPrintPreviewDialog(this.components);
            ((System.ComponentModel.ISupportInitialize)(this.ultraToolbarsManager1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this._cocUltraToolbarsManager)).BeginInit();
            this.GroundwaterForm_Fill_Panel.SuspendLayout();
            this._mainFlowLayoutPanel.SuspendLayout();
            this.panel1.SuspendLayout();
            this.SuspendLayout();
            // 
            // ultraToolbarsManager1
            // 
            this.ultraToolbarsManager1.DesignerFlags = 1;
            this.ultraToolbarsManager1.DockWithinContainer = this;
            this.ultraToolbarsManager1.DockWithinContainerBaseType = typeof(System.Windows.Forms.Form);
            this.ultraToolbarsManager1.ShowFullMenusDelay = 500;
            ultraToolbar1.DockedColumn = 0;
            ultraToolbar1.DockedRow = 0;
            ultraToolbar1.NonInheritedTools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
            new ButtonTool("max_restore"),
            new ButtonTool("save"),
            new ButtonTool("new"),
            new ButtonTool("delete"),
            new ButtonTool("print"),
            new ButtonTool("add_files"),
            new PopupMenuTool("SampleID"),
            new PopupMenuTool("activities"),
            new PopupMenuTool("setup"),
            new PopupMenuTool("display")});
            ultraToolbar1.Text = "Field Sample";
            ultraToolbar2.DockedColumn = 1;
            ultraToolbar2.DockedRow = 0;
            ultraToolbar2.NonInheritedTools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
            new ButtonTool("edef.export")});
            ultraToolbar2.Text = "EDGE Lite";
            ultraToolbar2.Visible = false;
            this.ultraToolbarsManager1.Toolbars.AddRange(new Infragistics.Win.UltraWinToolbars.UltraToolbar[] {
            ultraToolbar1,
            ultraToolbar2});
            popupMenuTool1.SharedPropsInternal.Caption = "Setup";
            popupMenuTool1.Tools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
            new ButtonTool("location_columns"),
            new ButtonTool("sample_columns"),
            new ButtonTool("climate_conditions"),
            new ButtonTool("water_level_columns"),
            new ButtonTool("volumne_purge_columns"),
            new ButtonTool("equipment"),
            new ButtonTool("sections_order"),
            new ButtonTool("default_layout")});
            popupMenuTool2.SharedPropsInternal.Caption = "Display";
            popupMenuTool2.Tools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
            new StateButtonTool("results_visibility", ""),
            new StateButtonTool("results2_visibility", ""),
            new StateButtonTool("lab coc  analysis", ""),
            new StateButtonTool("containers_visibility", ""),
            new StateButtonTool("fieldbatchpartnervisibility", ""),
            new StateButtonTool("signature", ""),
            new TextBoxTool("signature_name_1"),
            new StateButtonTool("signature_2", ""),
            new TextBoxTool("signature_name_2")});
            popupMenuTool3.SharedPropsInternal.Caption = "Sample (0)";
            popupMenuTool4.SharedPropsInternal.Caption = "Activities";
            this.ultraToolbarsManager1.Tools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
            Tool(new ButtonTool("max_restore"), "Maximize/Restore"),
            Tool(new ButtonTool("save"), "Save"),
            Tool(new ButtonTool("new"), "New"),
            Tool(new ButtonTool("delete"), "Delete"),
            Tool(new ButtonTool("print"), "Print"),
            Tool(new ButtonTool("add_files"), "Files (0)"),
            Tool(new ButtonTool("default_layout"), "Default Layout"),
            Tool(new ButtonTool("water_level_columns"), "Water Level Columns"),
            Tool(new ButtonTool("volumne_purge_columns"), "Volume Purge Columns"),
            Tool(new ButtonTool("sample_columns"), "Sample Columns"),
            Tool(new ButtonTool("equipment"), "Equipment Columns"),
            Tool(new ButtonTool("location_columns"), "Location Columns"),
            Tool(new ButtonTool("climate_conditions"), "Climate Conditions Columns"),
            Tool(new ButtonTool("sections_order"), "Sections Order"),
            Tool(new ButtonTool("new_activity"), "New Activity Section"),
            Tool(new ButtonTool("edef.export"), "Export to EDGE Lite"),
            popupMenuTool1,
            popupMenuTool2,
            popupMenuTool3,
            popupMenuTool4,
            Tool(new StateButtonTool("signature", ""), "Signature 1"),
            Tool(new StateButtonTool("signature_2", ""), "Signature 2"),
            Tool(new StateButtonTool("results_visibility", "") { Checked = true }, "Field Results"),
            Tool(new StateButtonTool("results2_visibility", "") { Checked = true }, "Field Results 2"),
            Tool(new StateButtonTool("containers_visibility", "") { Checked = true }, "Containers"),
            Tool(new StateButtonTool("lab coc  analysis", "") { Checked = true }, "Lab COC Analysis"),
            Tool(new StateButtonTool("fieldbatchpartnervisibility", "") { Checked = true }, "Field Batch Partner"),
            Tool(new TextBoxTool("signature_name_1"), "Signature 1 Name"),
            Tool(new TextBoxTool("signature_name_2"), "Signature 2 Name")});
            this.ultraToolbarsManager1.ToolClick += new Infragistics.Win.UltraWinToolbars.ToolClickEventHandler(this.UltraToolbarsManagerToolClick);
            this.ultraToolbarsManager1.BeforeToolbarListDropdown += new Infragistics.Win.UltraWinToolbars.BeforeToolbarListDropdownEventHandler(this.ultraToolbarsManager1_BeforeToolbarListDropdown);
            // 
            // Toolbars dock areas
            // 
            this._SurfaceWaterMonitoring_Toolbars_Dock_Area_Left.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Left;
            this._SurfaceWaterMonitoring_Toolbars_Dock_Area_Left.Name = "_SurfaceWaterMonitoring_Toolbars_Dock_Area_Left";
            this._SurfaceWaterMonitoring_Toolbars_Dock_Area_Left.ToolbarsManager = this.ultraToolbarsManager1;
            this._SurfaceWaterMonitoring_Toolbars_Dock_Area_Right.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Right;
            this._SurfaceWaterMonitoring_Toolbars_Dock_Area_Right.Name = "_SurfaceWaterMonitoring_Toolbars_Dock_Area_Right";
            this._SurfaceWaterMonitoring_Toolbars_Dock_Area_Right.ToolbarsManager = this.ultraToolbarsManager1;
            this._SurfaceWaterMonitoring_Toolbars_Dock_Area_Bottom.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Bottom;
            this._SurfaceWaterMonitoring_Toolbars_Dock_Area_Bottom.Name = "_SurfaceWaterMonitoring_Toolbars_Dock_Area_Bottom";
            this._SurfaceWaterMonitoring_Toolbars_Dock_Area_Bottom.ToolbarsManager = this.ultraToolbarsManager1;
            this._SurfaceWaterMonitoring_Toolbars_Dock_Area_Top.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Top;
            this._SurfaceWaterMonitoring_Toolbars_Dock_Area_Top.Name = "_SurfaceWaterMonitoring_Toolbars_Dock_Area_Top";
            this._SurfaceWaterMonitoring_Toolbars_Dock_Area_Top.ToolbarsManager = this.ultraToolbarsManager1;
            // 
            // GroundwaterForm_Fill_Panel
            // 
            this.GroundwaterForm_Fill_Panel.Controls.Add(this._mainFlowLayoutPanel);
            this.GroundwaterForm_Fill_Panel.Controls.Add(this.panel1);
            this.GroundwaterForm_Fill_Panel.Dock = System.Windows.Forms.DockStyle.Fill;
            this.GroundwaterForm_Fill_Panel.Name = "GroundwaterForm_Fill_Panel";
            // 
            // panel1
            // 
            this.panel1.Controls.Add(this.ultraButton1);
            this.panel1.Controls.Add(this._titleLabel);
            this.panel1.Controls.Add(this._logoPictureBox);
            this.panel1.Dock = System.Windows.Forms.DockStyle.Top;
            this.panel1.Name = "panel1";
            this.panel1.Size = new System.Drawing.Size(900, 50);
            this._logoPictureBox.Location = new System.Drawing.Point(1, 1);
            this._logoPictureBox.Name = "_logoPictureBox";
            this._logoPictureBox.Size = new System.Drawing.Size(200, 48);
            this._logoPictureBox.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom;
            this._titleLabel.Font = new System.Drawing.Font("Microsoft Sans Serif", 14.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this._titleLabel.Location = new System.Drawing.Point(201, 0);
            this._titleLabel.Name = "_titleLabel";
            this._titleLabel.Size = new System.Drawing.Size(400, 50);
            this._titleLabel.Text = "Field Sample Form";
            this._titleLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            this.ultraButton1.Location = new System.Drawing.Point(610, 12);
            this.ultraButton1.Name = "ultraButton1";
            this.ultraButton1.Size = new System.Drawing.Size(100, 26);
            this.ultraButton1.Text = "Alerts";
            this.ultraButton1.Visible = false;
            this.ultraButton1.Click += new System.EventHandler(this.ultraButton1_Click);
            // 
            // _mainFlowLayoutPanel
            // 
            this._mainFlowLayoutPanel.AutoScroll = true;
            this._mainFlowLayoutPanel.Controls.Add(this._spmWorkUltraExpandableGroupBox);
            this._mainFlowLayoutPanel.Controls.Add(this._locationDataSectionControl);
            this._mainFlowLayoutPanel.Controls.Add(this._sampleDataSectionControl);
            this._mainFlowLayoutPanel.Controls.Add(this._climateDataSectionControl);
            this._mainFlowLayoutPanel.Controls.Add(this._waterDataSectionControl);
            this._mainFlowLayoutPanel.Controls.Add(this._volumnDataSectionControl);
            this._mainFlowLayoutPanel.Controls.Add(this._equipmentDataSectionControl);
            this._mainFlowLayoutPanel.Controls.Add(this._fieldResultsUltraExpandableGroupBox);
            this._mainFlowLayoutPanel.Controls.Add(this._fieldResults2UltraExpandableGroupBox);
            this._mainFlowLayoutPanel.Controls.Add(this.ultraExpandableGroupBox2);
            this._mainFlowLayoutPanel.Controls.Add(this.cocContainerControl1);
            this._mainFlowLayoutPanel.Controls.Add(this.ultraExpandableGroupBox5);
            this._mainFlowLayoutPanel.Controls.Add(this.ultraExpandableGroupBox1);
            this._mainFlowLayoutPanel.Controls.Add(this.ultraExpandableGroupBox4);
            this._mainFlowLayoutPanel.Dock = System.Windows.Forms.DockStyle.Fill;
            this._mainFlowLayoutPanel.FlowDirection = System.Windows.Forms.FlowDirection.TopDown;
            this._mainFlowLayoutPanel.Name = "_mainFlowLayoutPanel";
            this._mainFlowLayoutPanel.WrapContents = false;
            // 
            // _spmWorkUltraExpandableGroupBox
            // 
            this._spmWorkUltraExpandableGroupBox.Controls.Add(this.ultraExpandableGroupBoxPanel7);
            this._spmWorkUltraExpandableGroupBox.ExpandedSize = new System.Drawing.Size(800, 60);
            this._spmWorkUltraExpandableGroupBox.Name = "_spmWorkUltraExpandableGroupBox";
            this._spmWorkUltraExpandableGroupBox.Size = new System.Drawing.Size(800, 60);
            this._spmWorkUltraExpandableGroupBox.Text = "Scheduled Work";
            this._spmWorkUltraExpandableGroupBox.Visible = false;
            this.ultraExpandableGroupBoxPanel7.Controls.Add(this.flowLayoutPanel4);
            this.ultraExpandableGroupBoxPanel7.Dock = System.Windows.Forms.DockStyle.Fill;
            this.ultraExpandableGroupBoxPanel7.Name = "ultraExpandableGroupBoxPanel7";
            this.flowLayoutPanel4.Controls.Add(this._activitiesLinkLabel);
            this.flowLayoutPanel4.Controls.Add(this._waterLevelLinkLabel);
            this.flowLayoutPanel4.Dock = System.Windows.Forms.DockStyle.Fill;
            this.flowLayoutPanel4.Name = "flowLayoutPanel4";
            this._activitiesLinkLabel.AutoSize = true;
            this._activitiesLinkLabel.Name = "_activitiesLinkLabel";
            this._activitiesLinkLabel.Text = "Activities scheduled";
            this._activitiesLinkLabel.LinkClicked += new System.Windows.Forms.LinkLabelLinkClickedEventHandler(this.linkLabel1_LinkClicked);
            this._waterLevelLinkLabel.AutoSize = true;
            this._waterLevelLinkLabel.Name = "_waterLevelLinkLabel";
            this._waterLevelLinkLabel.Text = "Water level scheduled";
            this._waterLevelLinkLabel.LinkClicked += new System.Windows.Forms.LinkLabelLinkClickedEventHandler(this._waterLevelLinkLabel_LinkClicked);
            // 
            // data sections
            // 
            Section(this._locationDataSectionControl, "_locationDataSectionControl", "Location");
            Section(this._sampleDataSectionControl, "_sampleDataSectionControl", "Sample");
            Section(this._climateDataSectionControl, "_climateDataSectionControl", "Climate Conditions");
            Section(this._waterDataSectionControl, "_waterDataSectionControl", "Water Level");
            Section(this._volumnDataSectionControl, "_volumnDataSectionControl", "Volume Purge");
            Section(this._equipmentDataSectionControl, "_equipmentDataSectionControl", "Equipment");
            // 
            // _fieldResultsUltraExpandableGroupBox
            // 
            this._fieldResultsUltraExpandableGroupBox.Controls.Add(this.ultraExpandableGroupBoxPanel8);
            this._fieldResultsUltraExpandableGroupBox.ExpandedSize = new System.Drawing.Size(800, 250);
            this._fieldResultsUltraExpandableGroupBox.Name = "_fieldResultsUltraExpandableGroupBox";
            this._fieldResultsUltraExpandableGroupBox.Size = new System.Drawing.Size(800, 250);
            this._fieldResultsUltraExpandableGroupBox.Text = "Field Results";
            this.ultraExpandableGroupBoxPanel8.Controls.Add(this._fieldResultsControl1);
            this.ultraExpandableGroupBoxPanel8.Dock = System.Windows.Forms.DockStyle.Fill;
            this.ultraExpandableGroupBoxPanel8.Name = "ultraExpandableGroupBoxPanel8";
            this._fieldResultsControl1.Dock = System.Windows.Forms.DockStyle.Top;
            this._fieldResultsControl1.Name = "_fieldResultsControl1";
            this._fieldResultsControl1.Size = new System.Drawing.Size(790, 200);
            this._fieldResultsControl1.SizeChanged += new System.EventHandler(this.FieldResultsControl1_SizeChanged);
            this._fieldResultsControl1.Enter += new System.EventHandler(this._fieldResultsControl1_Enter);
            this._fieldResultsControl1.Leave += new System.EventHandler(this._fieldResultsControl1_Leave);
            // 
            // _fieldResults2UltraExpandableGroupBox
            // 
            this._fieldResults2UltraExpandableGroupBox.Controls.Add(this.ultraExpandableGroupBoxPanel9);
            this._fieldResults2UltraExpandableGroupBox.ExpandedSize = new System.Drawing.Size(800, 250);
            this._fieldResults2UltraExpandableGroupBox.Name = "_fieldResults2UltraExpandableGroupBox";
            this._fieldResults2UltraExpandableGroupBox.Size = new System.Drawing.Size(800, 250);
            this._fieldResults2UltraExpandableGroupBox.Text = "Field Results 2";
            this.ultraExpandableGroupBoxPanel9.Controls.Add(this._fieldResultsControl2);
            this.ultraExpandableGroupBoxPanel9.Dock = System.Windows.Forms.DockStyle.Fill;
            this.ultraExpandableGroupBoxPanel9.Name = "ultraExpandableGroupBoxPanel9";
            this._fieldResultsControl2.Dock = System.Windows.Forms.DockStyle.Top;
            this._fieldResultsControl2.Name = "_fieldResultsControl2";
            this._fieldResultsControl2.Size = new System.Drawing.Size(790, 200);
            this._fieldResultsControl2.SizeChanged += new System.EventHandler(this.FieldResultsControl2_SizeChanged);
            this._fieldResultsControl2.Enter += new System.EventHandler(this._fieldResultsControl2_Enter);
            this._fieldResultsControl2.Leave += new System.EventHandler(this._fieldResultsControl2_Leave);
            // 
            // ultraExpandableGroupBox2 (lab COC analysis)
            // 
            this.ultraExpandableGroupBox2.Controls.Add(this.ultraExpandableGroupBoxPanel2);
            this.ultraExpandableGroupBox2.ExpandedSize = new System.Drawing.Size(800, 200);
            this.ultraExpandableGroupBox2.Name = "ultraExpandableGroupBox2";
            this.ultraExpandableGroupBox2.Size = new System.Drawing.Size(800, 200);
            this.ultraExpandableGroupBox2.Text = "Lab COC Analysis";
            this.ultraExpandableGroupBoxPanel2.Controls.Add(this.ultraExpandableGroupBoxPanel2_Fill_Panel);
            this.ultraExpandableGroupBoxPanel2.Controls.Add(this._ultraExpandableGroupBoxPanel2_Toolbars_Dock_Area_Left);
            this.ultraExpandableGroupBoxPanel2.Controls.Add(this._ultraExpandableGroupBoxPanel2_Toolbars_Dock_Area_Right);
            this.ultraExpandableGroupBoxPanel2.Controls.Add(this._ultraExpandableGroupBoxPanel2_Toolbars_Dock_Area_Bottom);
            this.ultraExpandableGroupBoxPanel2.Controls.Add(this._ultraExpandableGroupBoxPanel2_Toolbars_Dock_Area_Top);
            this.ultraExpandableGroupBoxPanel2.Dock = System.Windows.Forms.DockStyle.Fill;
            this.ultraExpandableGroupBoxPanel2.Name = "ultraExpandableGroupBoxPanel2";
            this.ultraExpandableGroupBoxPanel2_Fill_Panel.Controls.Add(this.flowLayoutPanel2);
            this.ultraExpandableGroupBoxPanel2_Fill_Panel.Dock = System.Windows.Forms.DockStyle.Fill;
            this.ultraExpandableGroupBoxPanel2_Fill_Panel.Name = "ultraExpandableGroupBoxPanel2_Fill_Panel";
            this.flowLayoutPanel2.AutoSize = true;
            this.flowLayoutPanel2.Controls.Add(this.label1);
            this.flowLayoutPanel2.Controls.Add(this._labUltraTextEditor);
            this.flowLayoutPanel2.Controls.Add(this.cocSelector1);
            this.flowLayoutPanel2.Dock = System.Windows.Forms.DockStyle.Top;
            this.flowLayoutPanel2.Name = "flowLayoutPanel2";
            this.flowLayoutPanel2.SizeChanged += new System.EventHandler(this.flowLayoutPanel2_SizeChanged);
            this.label1.AutoSize = true;
            this.label1.Name = "label1";
            this.label1.Text = "Lab";
            this._labUltraTextEditor.Name = "_labUltraTextEditor";
            this._labUltraTextEditor.ReadOnly = true;
            this._labUltraTextEditor.Size = new System.Drawing.Size(150, 21);
            this.cocSelector1.Name = "cocSelector1";
            this.cocSelector1.Size = new System.Drawing.Size(760, 100);
            // 
            // _cocUltraToolbarsManager
            // 
            this._cocUltraToolbarsManager.DesignerFlags = 1;
            this._cocUltraToolbarsManager.DockWithinContainer = this.ultraExpandableGroupBoxPanel2;
            ultraToolbar3.DockedColumn = 0;
            ultraToolbar3.DockedRow = 0;
            ultraToolbar3.NonInheritedTools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
            new ButtonTool("new_coc"),
            new ComboBoxTool("current_coc_selected"),
            new ButtonTool("coc_manager"),
            new ButtonTool("add_mag_analyte")});
            ultraToolbar3.Text = "COC";
            this._cocUltraToolbarsManager.Toolbars.AddRange(new Infragistics.Win.UltraWinToolbars.UltraToolbar[] {
            ultraToolbar3});
            comboBoxTool1.SharedPropsInternal.Caption = "COC";
            this._cocUltraToolbarsManager.Tools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
            Tool(new ButtonTool("new_coc"), "New COC"),
            comboBoxTool1,
            Tool(new ButtonTool("coc_manager"), "COC Manager"),
            Tool(new ButtonTool("add_mag_analyte"), "Add Analysis")});
            this._cocUltraToolbarsManager.ToolClick += new Infragistics.Win.UltraWinToolbars.ToolClickEventHandler(this._cocUltraToolbarsManager_ToolClick);
            this._ultraExpandableGroupBoxPanel2_Toolbars_Dock_Area_Left.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Left;
            this._ultraExpandableGroupBoxPanel2_Toolbars_Dock_Area_Left.Name = "_ultraExpandableGroupBoxPanel2_Toolbars_Dock_Area_Left";
            this._ultraExpandableGroupBoxPanel2_Toolbars_Dock_Area_Left.ToolbarsManager = this._cocUltraToolbarsManager;
            this._ultraExpandableGroupBoxPanel2_Toolbars_Dock_Area_Right.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Right;
            this._ultraExpandableGroupBoxPanel2_Toolbars_Dock_Area_Right.Name = "_ultraExpandableGroupBoxPanel2_Toolbars_Dock_Area_Right";
            this._ultraExpandableGroupBoxPanel2_Toolbars_Dock_Area_Right.ToolbarsManager = this._cocUltraToolbarsManager;
            this._ultraExpandableGroupBoxPanel2_Toolbars_Dock_Area_Bottom.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Bottom;
            this._ultraExpandableGroupBoxPanel2_Toolbars_Dock_Area_Bottom.Name = "_ultraExpandableGroupBoxPanel2_Toolbars_Dock_Area_Bottom";
            this._ultraExpandableGroupBoxPanel2_Toolbars_Dock_Area_Bottom.ToolbarsManager = this._cocUltraToolbarsManager;
            this._ultraExpandableGroupBoxPanel2_Toolbars_Dock_Area_Top.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Top;
            this._ultraExpandableGroupBoxPanel2_Toolbars_Dock_Area_Top.Name = "_ultraExpandableGroupBoxPanel2_Toolbars_Dock_Area_Top";
            this._ultraExpandableGroupBoxPanel2_Toolbars_Dock_Area_Top.ToolbarsManager = this._cocUltraToolbarsManager;
            // 
            // cocContainerControl1
            // 
            this.cocContainerControl1.Name = "cocContainerControl1";
            this.cocContainerControl1.Size = new System.Drawing.Size(800, 200);
            // 
            // ultraExpandableGroupBox5 (field batch partner)
            // 
            this.ultraExpandableGroupBox5.Controls.Add(this.ultraExpandableGroupBoxPanel10);
            this.ultraExpandableGroupBox5.ExpandedSize = new System.Drawing.Size(800, 150);
            this.ultraExpandableGroupBox5.Name = "ultraExpandableGroupBox5";
            this.ultraExpandableGroupBox5.Size = new System.Drawing.Size(800, 150);
            this.ultraExpandableGroupBox5.Text = "Field Batch Partner";
            this.ultraExpandableGroupBox5.DoubleClick += new System.EventHandler(this.ultraExpandableGroupBox5_DoubleClick);
            this.ultraExpandableGroupBoxPanel10.Controls.Add(this._fieldBatchGrid);
            this.ultraExpandableGroupBoxPanel10.Dock = System.Windows.Forms.DockStyle.Fill;
            this.ultraExpandableGroupBoxPanel10.Name = "ultraExpandableGroupBoxPanel10";
            this._fieldBatchGrid.DisplayLayout.Override.AllowAddNew = Infragistics.Win.UltraWinGrid.AllowAddNew.TemplateOnBottom;
            this._fieldBatchGrid.DisplayLayout.Override.RowSelectors = Infragistics.Win.DefaultableBoolean.True;
            this._fieldBatchGrid.DisplayLayout.Override.CellAppearance = appearance1;
            this._fieldBatchGrid.Dock = System.Windows.Forms.DockStyle.Fill;
            this._fieldBatchGrid.Name = "_fieldBatchGrid";
            this._fieldBatchGrid.BeforeRowInsert += new Infragistics.Win.UltraWinGrid.BeforeRowInsertEventHandler(this._fieldBatchGrid_BeforeRowInsert);
            this._fieldBatchGrid.AfterRowInsert += new Infragistics.Win.UltraWinGrid.RowEventHandler(this._fieldBatchGrid_AfterRowInsert);
            this._fieldBatchGrid.BeforeRowsDeleted += new Infragistics.Win.UltraWinGrid.BeforeRowsDeletedEventHandler(this._fieldBatchGrid_BeforeRowsDeleted);
            this._fieldBatchGrid.BeforeCellListDropDown += new Infragistics.Win.UltraWinGrid.CancelableCellEventHandler(this._fieldBatchGrid_BeforeCellListDropDown);
            // 
            // signatures
            // 
            this.ultraExpandableGroupBox1.Controls.Add(this.ultraExpandableGroupBoxPanel1);
            this.ultraExpandableGroupBox1.ExpandedSize = new System.Drawing.Size(800, 180);
            this.ultraExpandableGroupBox1.Name = "ultraExpandableGroupBox1";
            this.ultraExpandableGroupBox1.Size = new System.Drawing.Size(800, 180);
            this.ultraExpandableGroupBox1.Text = "Signature";
            this.ultraExpandableGroupBoxPanel1.Controls.Add(this.ucSignature1);
            this.ultraExpandableGroupBoxPanel1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.ultraExpandableGroupBoxPanel1.Name = "ultraExpandableGroupBoxPanel1";
            this.ucSignature1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.ucSignature1.Name = "ucSignature1";
            this.ucSignature1.ShowControlPanel = true;
            this.ultraExpandableGroupBox4.Controls.Add(this.ultraExpandableGroupBoxPanel4);
            this.ultraExpandableGroupBox4.ExpandedSize = new System.Drawing.Size(800, 180);
            this.ultraExpandableGroupBox4.Name = "ultraExpandableGroupBox4";
            this.ultraExpandableGroupBox4.Size = new System.Drawing.Size(800, 180);
            this.ultraExpandableGroupBox4.Text = "Signature 2";
            this.ultraExpandableGroupBoxPanel4.Controls.Add(this.ucSignature2);
            this.ultraExpandableGroupBoxPanel4.Dock = System.Windows.Forms.DockStyle.Fill;
            this.ultraExpandableGroupBoxPanel4.Name = "ultraExpandableGroupBoxPanel4";
            this.ucSignature2.Dock = System.Windows.Forms.DockStyle.Fill;
            this.ucSignature2.Name = "ucSignature2";
            this.ucSignature2.ShowControlPanel = true;
            // 
            // edgePrintDocument1
            // 
            this.edgePrintDocument1.Control = this._mainFlowLayoutPanel;
            this.ultraPrintPreviewDialog1.Document = this.edgePrintDocument1;
            this.ultraPrintPreviewDialog1.Name = "ultraPrintPreviewDialog1";
            // 
            // FieldSampleForm
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(900, 700);
            this.Controls.Add(this.GroundwaterForm_Fill_Panel);
            this.Controls.Add(this._SurfaceWaterMonitoring_Toolbars_Dock_Area_Left);
            this.Controls.Add(this._SurfaceWaterMonitoring_Toolbars_Dock_Area_Right);
            this.Controls.Add(this._SurfaceWaterMonitoring_Toolbars_Dock_Area_Bottom);
            this.Controls.Add(this._SurfaceWaterMonitoring_Toolbars_Dock_Area_Top);
            this.Text = "Field Sample";
            this.Load += new System.EventHandler(this.FieldSampleForm_Load);
            ((System.ComponentModel.ISupportInitialize)(this.ultraToolbarsManager1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this._cocUltraToolbarsManager)).EndInit();
            this.panel1.ResumeLayout(false);
            this._mainFlowLayoutPanel.ResumeLayout(false);
            this.GroundwaterForm_Fill_Panel.ResumeLayout(false);
            this.ResumeLayout(false);
        }

        private static ToolBase Tool(ToolBase tool, string caption)
        {
            tool.SharedPropsInternal.Caption = caption;
            return tool;
        }

        private static void Section(DataSectionControl section, string name, string title)
        {
            section.Name = name;
            section.SectionTitle = title;
            section.Text = title;
            section.ExpandedSize = new System.Drawing.Size(800, 150);
            section.Size = new System.Drawing.Size(800, 150);
        }

        #endregion
    }
}
