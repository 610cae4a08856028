namespace EDGE.CustomForms.Forms {
    partial class DepthForm {
        private System.ComponentModel.IContainer components = null;

        protected override void Dispose(bool disposing) {
            if(disposing && (components != null)) {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Windows Form Designer generated code

        private void InitializeComponent() {
            this.components = new System.ComponentModel.Container();
            Infragistics.Win.UltraWinToolbars.UltraToolbar ultraToolbar1 = new Infragistics.Win.UltraWinToolbars.UltraToolbar("UltraToolbar1");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool1 = new Infragistics.Win.UltraWinToolbars.ButtonTool("New");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool2 = new Infragistics.Win.UltraWinToolbars.ButtonTool("Save");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool3 = new Infragistics.Win.UltraWinToolbars.ButtonTool("Print");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool4 = new Infragistics.Win.UltraWinToolbars.ButtonTool("max_restore");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool5 = new Infragistics.Win.UltraWinToolbars.ButtonTool("default_layout");
            Infragistics.Win.UltraWinToolbars.PopupMenuTool popupMenuTool1 = new Infragistics.Win.UltraWinToolbars.PopupMenuTool("drill_settings");
            Infragistics.Win.UltraWinToolbars.PopupMenuTool popupMenuTool2 = new Infragistics.Win.UltraWinToolbars.PopupMenuTool("Settings_Tool");
            Infragistics.Win.UltraWinToolbars.PopupMenuTool popupMenuTool3 = new Infragistics.Win.UltraWinToolbars.PopupMenuTool("signature_panel");
            Infragistics.Win.UltraWinToolbars.PopupMenuTool popupMenuTool4 = new Infragistics.Win.UltraWinToolbars.PopupMenuTool("mapping");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool6 = new Infragistics.Win.UltraWinToolbars.ButtonTool("New");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool7 = new Infragistics.Win.UltraWinToolbars.ButtonTool("Delete");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool8 = new Infragistics.Win.UltraWinToolbars.ButtonTool("Save");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool9 = new Infragistics.Win.UltraWinToolbars.ButtonTool("Print");
            Infragistics.Win.UltraWinToolbars.PopupMenuTool popupMenuTool5 = new Infragistics.Win.UltraWinToolbars.PopupMenuTool("SampleID");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool10 = new Infragistics.Win.UltraWinToolbars.ButtonTool("max_restore");
            Infragistics.Win.UltraWinToolbars.LabelTool labelTool1 = new Infragistics.Win.UltraWinToolbars.LabelTool("Parameters");
            Infragistics.Win.UltraWinToolbars.PopupMenuTool popupMenuTool6 = new Infragistics.Win.UltraWinToolbars.PopupMenuTool("Menu.MAG");
            Infragistics.Win.UltraWinToolbars.PopupMenuTool popupMenuTool7 = new Infragistics.Win.UltraWinToolbars.PopupMenuTool("Menu.Analyte");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool11 = new Infragistics.Win.UltraWinToolbars.ButtonTool("new_results");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool12 = new Infragistics.Win.UltraWinToolbars.ButtonTool("lock");
            Infragistics.Win.UltraWinToolbars.LabelTool labelTool2 = new Infragistics.Win.UltraWinToolbars.LabelTool("cocLabel");
            Infragistics.Win.UltraWinToolbars.ComboBoxTool comboBoxTool1 = new Infragistics.Win.UltraWinToolbars.ComboBoxTool("currentCocSelected");
            Infragistics.Win.ValueList valueList1 = new Infragistics.Win.ValueList(0);
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool13 = new Infragistics.Win.UltraWinToolbars.ButtonTool("NEW_COC");
            Infragistics.Win.UltraWinToolbars.PopupMenuTool popupMenuTool8 = new Infragistics.Win.UltraWinToolbars.PopupMenuTool("Water_Purge_Columns");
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
            Infragistics.Win.UltraWinToolbars.PopupMenuTool popupMenuTool9 = new Infragistics.Win.UltraWinToolbars.PopupMenuTool("Settings_Tool");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool24 = new Infragistics.Win.UltraWinToolbars.ButtonTool("new_depth_column");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool25 = new Infragistics.Win.UltraWinToolbars.ButtonTool("new_depth_column");
            Infragistics.Win.UltraWinToolbars.PopupMenuTool popupMenuTool10 = new Infragistics.Win.UltraWinToolbars.PopupMenuTool("drill_settings");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool26 = new Infragistics.Win.UltraWinToolbars.ButtonTool("new_section");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool27 = new Infragistics.Win.UltraWinToolbars.ButtonTool("new_section");
            Infragistics.Win.UltraWinToolbars.StateButtonTool stateButtonTool1 = new Infragistics.Win.UltraWinToolbars.StateButtonTool("Signature_Button", "");
            Infragistics.Win.UltraWinToolbars.PopupMenuTool popupMenuTool11 = new Infragistics.Win.UltraWinToolbars.PopupMenuTool("signature_panel");
            Infragistics.Win.UltraWinToolbars.StateButtonTool stateButtonTool2 = new Infragistics.Win.UltraWinToolbars.StateButtonTool("signature_panel_1", "");
            Infragistics.Win.UltraWinToolbars.TextBoxTool textBoxTool1 = new Infragistics.Win.UltraWinToolbars.TextBoxTool("signature_name_1");
            Infragistics.Win.UltraWinToolbars.StateButtonTool stateButtonTool3 = new Infragistics.Win.UltraWinToolbars.StateButtonTool("signature_panel_2", "");
            Infragistics.Win.UltraWinToolbars.TextBoxTool textBoxTool2 = new Infragistics.Win.UltraWinToolbars.TextBoxTool("signature_name_2");
            Infragistics.Win.UltraWinToolbars.StateButtonTool stateButtonTool4 = new Infragistics.Win.UltraWinToolbars.StateButtonTool("signature_panel_1", "");
            Infragistics.Win.UltraWinToolbars.StateButtonTool stateButtonTool5 = new Infragistics.Win.UltraWinToolbars.StateButtonTool("signature_panel_2", "");
            Infragistics.Win.UltraWinToolbars.TextBoxTool textBoxTool3 = new Infragistics.Win.UltraWinToolbars.TextBoxTool("signature_name_1");
            Infragistics.Win.UltraWinToolbars.TextBoxTool textBoxTool4 = new Infragistics.Win.UltraWinToolbars.TextBoxTool("signature_name_2");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool28 = new Infragistics.Win.UltraWinToolbars.ButtonTool("default_layout");
            Infragistics.Win.UltraWinToolbars.PopupMenuTool popupMenuTool12 = new Infragistics.Win.UltraWinToolbars.PopupMenuTool("mapping");
            Infragistics.Win.Appearance appearance1 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance2 = new Infragistics.Win.Appearance();
            this._SurfaceWaterMonitoring_Toolbars_Dock_Area_Top = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
            this.ultraToolbarsManager1 = new Infragistics.Win.UltraWinToolbars.UltraToolbarsManager(this.components);
            this._SurfaceWaterMonitoring_Toolbars_Dock_Area_Bottom = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
            this._SurfaceWaterMonitoring_Toolbars_Dock_Area_Left = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
            this._SurfaceWaterMonitoring_Toolbars_Dock_Area_Right = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
            this.GeoForm_Fill_Panel = new System.Windows.Forms.Panel();
            this.flowLayoutPanel1 = new System.Windows.Forms.FlowLayoutPanel();
            this.panel2 = new System.Windows.Forms.Panel();
            this._logoPictureBox = new System.Windows.Forms.PictureBox();
            this.ultraButton1 = new Infragistics.Win.Misc.UltraButton();
            this._titleLabel = new System.Windows.Forms.Label();
            this.flowLayoutPanel2 = new System.Windows.Forms.FlowLayoutPanel();
            this._depthUltraExpandableGroupBox = new Infragistics.Win.Misc.UltraExpandableGroupBox();
            this.ultraExpandableGroupBoxPanel1 = new Infragistics.Win.Misc.UltraExpandableGroupBoxPanel();
            this._depthGridControl = new EDGE.CustomForms.Controls.DepthGridControl();
            this.ultraExpandableGroupBox1 = new Infragistics.Win.Misc.UltraExpandableGroupBox();
            this.ultraExpandableGroupBoxPanel2 = new Infragistics.Win.Misc.UltraExpandableGroupBoxPanel();
            this.ucSignature1 = new SyreRa.EDGE.ucSignature();
            this.ultraExpandableGroupBox2 = new Infragistics.Win.Misc.UltraExpandableGroupBox();
            this.ultraExpandableGroupBoxPanel3 = new Infragistics.Win.Misc.UltraExpandableGroupBoxPanel();
            this.ucSignature2 = new SyreRa.EDGE.ucSignature();
            this._edgePrintDocument = new SyreRa.EDGE.Extra.Controls.EDGEPrintDocument();
            this._ultraPrintPreviewDialog = new Infragistics.Win.Printing.UltraPrintPreviewDialog(this.components);
            ((System.ComponentModel.ISupportInitialize)(this.ultraToolbarsManager1)).BeginInit();
            this.GeoForm_Fill_Panel.SuspendLayout();
            this.flowLayoutPanel1.SuspendLayout();
            this.panel2.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this._logoPictureBox)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this._depthUltraExpandableGroupBox)).BeginInit();
            this._depthUltraExpandableGroupBox.SuspendLayout();
            this.ultraExpandableGroupBoxPanel1.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.ultraExpandableGroupBox1)).BeginInit();
            this.ultraExpandableGroupBox1.SuspendLayout();
            this.ultraExpandableGroupBoxPanel2.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.ultraExpandableGroupBox2)).BeginInit();
            this.ultraExpandableGroupBox2.SuspendLayout();
            this.ultraExpandableGroupBoxPanel3.SuspendLayout();
            this.SuspendLayout();
            // 
            // _SurfaceWaterMonitoring_Toolbars_Dock_Area_Top
            // 
            this._SurfaceWaterMonitoring_Toolbars_Dock_Area_Top.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
            this._SurfaceWaterMonitoring_Toolbars_Dock_Area_Top.BackColor = System.Drawing.SystemColors.Control;
            this._SurfaceWaterMonitoring_Toolbars_Dock_Area_Top.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Top;
            this._SurfaceWaterMonitoring_Toolbars_Dock_Area_Top.ForeColor = System.Drawing.SystemColors.ControlText;
            this._SurfaceWaterMonitoring_Toolbars_Dock_Area_Top.Location = new System.Drawing.Point(0, 0);
            this._SurfaceWaterMonitoring_Toolbars_Dock_Area_Top.Name = "_SurfaceWaterMonitoring_Toolbars_Dock_Area_Top";
            this._SurfaceWaterMonitoring_Toolbars_Dock_Area_Top.Size = new System.Drawing.Size(930, 25);
            this._SurfaceWaterMonitoring_Toolbars_Dock_Area_Top.ToolbarsManager = this.ultraToolbarsManager1;
            // 
            // ultraToolbarsManager1
            // 
            this.ultraToolbarsManager1.DesignerFlags = 1;
            this.ultraToolbarsManager1.DockWithinContainer = this;
            this.ultraToolbarsManager1.DockWithinContainerBaseType = typeof(System.Windows.Forms.Form);
            ultraToolbar1.DockedColumn = 0;
            ultraToolbar1.DockedRow = 0;
            ultraToolbar1.FloatingSize = new System.Drawing.Size(381, 72);
            buttonTool5.InstanceProps.IsFirstInGroup = true;
            ultraToolbar1.NonInheritedTools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
            buttonTool1,
            buttonTool2,
            buttonTool3,
            buttonTool4,
            buttonTool5,
            popupMenuTool1,
            popupMenuTool2,
            popupMenuTool3,
            popupMenuTool4});
            ultraToolbar1.Text = "UltraToolbar1";
            this.ultraToolbarsManager1.Toolbars.AddRange(new Infragistics.Win.UltraWinToolbars.UltraToolbar[] {
            ultraToolbar1});
            buttonTool6.SharedPropsInternal.Caption = "New";
            buttonTool6.SharedPropsInternal.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.ImageAndText;
            buttonTool7.SharedPropsInternal.Caption = "Delete";
            buttonTool7.SharedPropsInternal.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.ImageAndText;
            buttonTool8.SharedPropsInternal.Caption = "Save";
            buttonTool8.SharedPropsInternal.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.ImageAndText;
            buttonTool9.SharedPropsInternal.Caption = "Print";
            buttonTool9.SharedPropsInternal.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.ImageAndText;
            popupMenuTool5.SharedPropsInternal.Caption = "Sample:";
            buttonTool10.SharedPropsInternal.Caption = "Max/Restore";
            buttonTool10.SharedPropsInternal.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.ImageAndText;
            labelTool1.SharedPropsInternal.Caption = "Parameters:";
            labelTool1.SharedPropsInternal.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.ImageAndText;
            popupMenuTool6.SharedPropsInternal.Caption = "Group";
            popupMenuTool7.SharedPropsInternal.Caption = "Individual";
            buttonTool11.SharedPropsInternal.Caption = "New Reading";
            buttonTool11.SharedPropsInternal.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.ImageAndText;
            buttonTool12.SharedPropsInternal.Caption = "Lock";
            buttonTool12.SharedPropsInternal.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.ImageAndText;
            labelTool2.SharedPropsInternal.Caption = "Current COC:";
            labelTool2.SharedPropsInternal.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.ImageAndText;
            comboBoxTool1.SharedPropsInternal.Caption = "ComboBoxTool1";
            comboBoxTool1.ValueList = valueList1;
            buttonTool13.SharedPropsInternal.Caption = "New";
            buttonTool13.SharedPropsInternal.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.ImageAndText;
            popupMenuTool8.SharedPropsInternal.Caption = "Columns";
            popupMenuTool8.Tools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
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
            popupMenuTool9.SharedPropsInternal.Caption = "Setup Depth Sections";
            popupMenuTool9.SharedPropsInternal.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.ImageAndText;
            popupMenuTool9.Tools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
            buttonTool24});
            buttonTool25.SharedPropsInternal.Caption = "New Depth Column";
            popupMenuTool10.SharedPropsInternal.Caption = "Setup Sections";
            popupMenuTool10.SharedPropsInternal.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.ImageAndText;
            popupMenuTool10.Tools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
            buttonTool26});
            buttonTool27.SharedPropsInternal.Caption = "New Section";
            stateButtonTool1.SharedPropsInternal.Caption = "Signature";
            stateButtonTool1.SharedPropsInternal.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.ImageAndText;
            popupMenuTool11.SharedPropsInternal.Caption = "Signatures";
            popupMenuTool11.SharedPropsInternal.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.ImageAndText;
            popupMenuTool11.Tools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
            stateButtonTool2,
            textBoxTool1,
            stateButtonTool3,
            textBoxTool2});
            stateButtonTool4.SharedPropsInternal.Caption = "Signature 1";
            stateButtonTool5.SharedPropsInternal.Caption = "Signature 2";
            textBoxTool3.SharedPropsInternal.Caption = "Name:";
            textBoxTool4.SharedPropsInternal.Caption = "Name:";
            buttonTool28.SharedPropsInternal.Caption = "Default Layout";
            buttonTool28.SharedPropsInternal.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.ImageAndText;
            popupMenuTool12.SharedPropsInternal.Caption = "Mapping";
            this.ultraToolbarsManager1.Tools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
            buttonTool6,
            buttonTool7,
            buttonTool8,
            buttonTool9,
            popupMenuTool5,
            buttonTool10,
            labelTool1,
            popupMenuTool6,
            popupMenuTool7,
            buttonTool11,
            buttonTool12,
            labelTool2,
            comboBoxTool1,
            buttonTool13,
            popupMenuTool8,
            buttonTool19,
            buttonTool20,
            buttonTool21,
            buttonTool22,
            buttonTool23,
            popupMenuTool9,
            buttonTool25,
            popupMenuTool10,
            buttonTool27,
            stateButtonTool1,
            popupMenuTool11,
            stateButtonTool4,
            stateButtonTool5,
            textBoxTool3,
            textBoxTool4,
            buttonTool28,
            popupMenuTool12});
            this.ultraToolbarsManager1.BeforeToolbarListDropdown += new Infragistics.Win.UltraWinToolbars.BeforeToolbarListDropdownEventHandler(this.ultraToolbarsManager1_BeforeToolbarListDropdown);
            this.ultraToolbarsManager1.ToolClick += new Infragistics.Win.UltraWinToolbars.ToolClickEventHandler(this.UltraToolbarsManagerToolClick);
            // 
            // _SurfaceWaterMonitoring_Toolbars_Dock_Area_Bottom
            // 
            this._SurfaceWaterMonitoring_Toolbars_Dock_Area_Bottom.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
            this._SurfaceWaterMonitoring_Toolbars_Dock_Area_Bottom.BackColor = System.Drawing.SystemColors.Control;
            this._SurfaceWaterMonitoring_Toolbars_Dock_Area_Bottom.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Bottom;
            this._SurfaceWaterMonitoring_Toolbars_Dock_Area_Bottom.ForeColor = System.Drawing.SystemColors.ControlText;
            this._SurfaceWaterMonitoring_Toolbars_Dock_Area_Bottom.Location = new System.Drawing.Point(0, 662);
            this._SurfaceWaterMonitoring_Toolbars_Dock_Area_Bottom.Name = "_SurfaceWaterMonitoring_Toolbars_Dock_Area_Bottom";
            this._SurfaceWaterMonitoring_Toolbars_Dock_Area_Bottom.Size = new System.Drawing.Size(930, 0);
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
            this._SurfaceWaterMonitoring_Toolbars_Dock_Area_Left.Size = new System.Drawing.Size(0, 637);
            this._SurfaceWaterMonitoring_Toolbars_Dock_Area_Left.ToolbarsManager = this.ultraToolbarsManager1;
            // 
            // _SurfaceWaterMonitoring_Toolbars_Dock_Area_Right
            // 
            this._SurfaceWaterMonitoring_Toolbars_Dock_Area_Right.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
            this._SurfaceWaterMonitoring_Toolbars_Dock_Area_Right.BackColor = System.Drawing.SystemColors.Control;
            this._SurfaceWaterMonitoring_Toolbars_Dock_Area_Right.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Right;
            this._SurfaceWaterMonitoring_Toolbars_Dock_Area_Right.ForeColor = System.Drawing.SystemColors.ControlText;
            this._SurfaceWaterMonitoring_Toolbars_Dock_Area_Right.Location = new System.Drawing.Point(930, 25);
            this._SurfaceWaterMonitoring_Toolbars_Dock_Area_Right.Name = "_SurfaceWaterMonitoring_Toolbars_Dock_Area_Right";
            this._SurfaceWaterMonitoring_Toolbars_Dock_Area_Right.Size = new System.Drawing.Size(0, 637);
            this._SurfaceWaterMonitoring_Toolbars_Dock_Area_Right.ToolbarsManager = this.ultraToolbarsManager1;
            // 
            // GeoForm_Fill_Panel
            // 
            this.GeoForm_Fill_Panel.AutoScroll = true;
            this.GeoForm_Fill_Panel.BackColor = System.Drawing.SystemColors.ControlLightLight;
            this.GeoForm_Fill_Panel.Controls.Add(this.flowLayoutPanel1);
            this.GeoForm_Fill_Panel.Cursor = System.Windows.Forms.Cursors.Default;
            this.GeoForm_Fill_Panel.Dock = System.Windows.Forms.DockStyle.Fill;
            this.GeoForm_Fill_Panel.Location = new System.Drawing.Point(0, 25);
            this.GeoForm_Fill_Panel.Name = "GeoForm_Fill_Panel";
            this.GeoForm_Fill_Panel.Size = new System.Drawing.Size(930, 637);
            this.GeoForm_Fill_Panel.TabIndex = 9;
            // 
            // flowLayoutPanel1
            // 
            this.flowLayoutPanel1.AutoSize = true;
            this.flowLayoutPanel1.Controls.Add(this.panel2);
            this.flowLayoutPanel1.Controls.Add(this.flowLayoutPanel2);
            this.flowLayoutPanel1.Controls.Add(this._depthUltraExpandableGroupBox);
            this.flowLayoutPanel1.Controls.Add(this.ultraExpandableGroupBox1);
            this.flowLayoutPanel1.Controls.Add(this.ultraExpandableGroupBox2);
            this.flowLayoutPanel1.FlowDirection = System.Windows.Forms.FlowDirection.TopDown;
            this.flowLayoutPanel1.Location = new System.Drawing.Point(0, 0);
            this.flowLayoutPanel1.Name = "flowLayoutPanel1";
            this.flowLayoutPanel1.Size = new System.Drawing.Size(819, 808);
            this.flowLayoutPanel1.TabIndex = 105;
            // 
            // panel2
            // 
            this.panel2.Controls.Add(this._logoPictureBox);
            this.panel2.Controls.Add(this.ultraButton1);
            this.panel2.Controls.Add(this._titleLabel);
            this.panel2.Location = new System.Drawing.Point(3, 3);
            this.panel2.Name = "panel2";
            this.panel2.Size = new System.Drawing.Size(813, 50);
            this.panel2.TabIndex = 103;
            // 
            // _logoPictureBox
            // 
            this._logoPictureBox.ImeMode = System.Windows.Forms.ImeMode.NoControl;
            this._logoPictureBox.Location = new System.Drawing.Point(1, 1);
            this._logoPictureBox.Name = "_logoPictureBox";
            this._logoPictureBox.Size = new System.Drawing.Size(200, 48);
            this._logoPictureBox.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom;
            this._logoPictureBox.TabIndex = 109;
            this._logoPictureBox.TabStop = false;
            // 
            // ultraButton1
            // 
            appearance1.ForeColor = System.Drawing.Color.Red;
            this.ultraButton1.Appearance = appearance1;
            this.ultraButton1.AutoSize = true;
            this.ultraButton1.Location = new System.Drawing.Point(726, 7);
            this.ultraButton1.Name = "ultraButton1";
            this.ultraButton1.Size = new System.Drawing.Size(75, 24);
            this.ultraButton1.TabIndex = 8;
            this.ultraButton1.Text = "ultraButton1";
            this.ultraButton1.Visible = false;
            // 
            // _titleLabel
            // 
            this._titleLabel.Font = new System.Drawing.Font("Microsoft Sans Serif", 14.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this._titleLabel.ImeMode = System.Windows.Forms.ImeMode.NoControl;
            this._titleLabel.Location = new System.Drawing.Point(207, 0);
            this._titleLabel.Name = "_titleLabel";
            this._titleLabel.Size = new System.Drawing.Size(446, 50);
            this._titleLabel.TabIndex = 7;
            this._titleLabel.Text = "Depth Form";
            this._titleLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            // 
            // flowLayoutPanel2
            // 
            this.flowLayoutPanel2.AutoSize = true;
            this.flowLayoutPanel2.FlowDirection = System.Windows.Forms.FlowDirection.TopDown;
            this.flowLayoutPanel2.Location = new System.Drawing.Point(3, 59);
            this.flowLayoutPanel2.Name = "flowLayoutPanel2";
            this.flowLayoutPanel2.Size = new System.Drawing.Size(0, 0);
            this.flowLayoutPanel2.TabIndex = 108;
            // 
            // _depthUltraExpandableGroupBox
            // 
            this._depthUltraExpandableGroupBox.Controls.Add(this.ultraExpandableGroupBoxPanel1);
            this._depthUltraExpandableGroupBox.ExpandedSize = new System.Drawing.Size(807, 302);
            appearance2.FontData.BoldAsString = "True";
            this._depthUltraExpandableGroupBox.HeaderAppearance = appearance2;
            this._depthUltraExpandableGroupBox.Location = new System.Drawing.Point(3, 65);
            this._depthUltraExpandableGroupBox.Name = "_depthUltraExpandableGroupBox";
            this._depthUltraExpandableGroupBox.Size = new System.Drawing.Size(807, 302);
            this._depthUltraExpandableGroupBox.TabIndex = 108;
            this._depthUltraExpandableGroupBox.Text = "Depth Grid";
            // 
            // ultraExpandableGroupBoxPanel1
            // 
            this.ultraExpandableGroupBoxPanel1.Controls.Add(this._depthGridControl);
            this.ultraExpandableGroupBoxPanel1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.ultraExpandableGroupBoxPanel1.Location = new System.Drawing.Point(3, 19);
            this.ultraExpandableGroupBoxPanel1.Name = "ultraExpandableGroupBoxPanel1";
            this.ultraExpandableGroupBoxPanel1.Size = new System.Drawing.Size(801, 280);
            this.ultraExpandableGroupBoxPanel1.TabIndex = 0;
            // 
            // _depthGridControl
            // 
            this._depthGridControl.AutoExpandHeight = false;
            this._depthGridControl.AutoHeightSize = 50;
            this._depthGridControl.DepthWidthPercent = 0;
            this._depthGridControl.EDGEFormat = null;
            this._depthGridControl.Location = new System.Drawing.Point(3, 3);
            this._depthGridControl.Name = "_depthGridControl";
            this._depthGridControl.Size = new System.Drawing.Size(795, 274);
            this._depthGridControl.TabIndex = 107;
            // 
            // ultraExpandableGroupBox1
            // 
            this.ultraExpandableGroupBox1.Controls.Add(this.ultraExpandableGroupBoxPanel2);
            this.ultraExpandableGroupBox1.ExpandedSize = new System.Drawing.Size(807, 213);
            this.ultraExpandableGroupBox1.Location = new System.Drawing.Point(3, 373);
            this.ultraExpandableGroupBox1.Name = "ultraExpandableGroupBox1";
            this.ultraExpandableGroupBox1.Size = new System.Drawing.Size(807, 213);
            this.ultraExpandableGroupBox1.TabIndex = 110;
            this.ultraExpandableGroupBox1.Text = "Signature";
            this.ultraExpandableGroupBox1.Visible = false;
            // 
            // ultraExpandableGroupBoxPanel2
            // 
            this.ultraExpandableGroupBoxPanel2.Controls.Add(this.ucSignature1);
            this.ultraExpandableGroupBoxPanel2.Dock = System.Windows.Forms.DockStyle.Fill;
            this.ultraExpandableGroupBoxPanel2.Location = new System.Drawing.Point(3, 19);
            this.ultraExpandableGroupBoxPanel2.Name = "ultraExpandableGroupBoxPanel2";
            this.ultraExpandableGroupBoxPanel2.Size = new System.Drawing.Size(801, 191);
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
            this.ucSignature1.SignatureName = null;
            this.ucSignature1.Size = new System.Drawing.Size(801, 191);
            this.ucSignature1.TabIndex = 109;
            this.ucSignature1.TabName = null;
            // 
            // ultraExpandableGroupBox2
            // 
            this.ultraExpandableGroupBox2.Controls.Add(this.ultraExpandableGroupBoxPanel3);
            this.ultraExpandableGroupBox2.ExpandedSize = new System.Drawing.Size(807, 213);
            this.ultraExpandableGroupBox2.Location = new System.Drawing.Point(3, 592);
            this.ultraExpandableGroupBox2.Name = "ultraExpandableGroupBox2";
            this.ultraExpandableGroupBox2.Size = new System.Drawing.Size(807, 213);
            this.ultraExpandableGroupBox2.TabIndex = 111;
            this.ultraExpandableGroupBox2.Text = "Signature";
            this.ultraExpandableGroupBox2.Visible = false;
            // 
            // ultraExpandableGroupBoxPanel3
            // 
            this.ultraExpandableGroupBoxPanel3.Controls.Add(this.ucSignature2);
            this.ultraExpandableGroupBoxPanel3.Dock = System.Windows.Forms.DockStyle.Fill;
            this.ultraExpandableGroupBoxPanel3.Location = new System.Drawing.Point(3, 19);
            this.ultraExpandableGroupBoxPanel3.Name = "ultraExpandableGroupBoxPanel3";
            this.ultraExpandableGroupBoxPanel3.Size = new System.Drawing.Size(801, 191);
            this.ultraExpandableGroupBoxPanel3.TabIndex = 0;
            // 
            // ucSignature2
            // 
            this.ucSignature2.DataRow = null;
            this.ucSignature2.Dock = System.Windows.Forms.DockStyle.Fill;
            this.ucSignature2.EDGEFormat = null;
            this.ucSignature2.Location = new System.Drawing.Point(0, 0);
            this.ucSignature2.Name = "ucSignature2";
            this.ucSignature2.ShowControlPanel = true;
            this.ucSignature2.SignatureName = null;
            this.ucSignature2.Size = new System.Drawing.Size(801, 191);
            this.ucSignature2.TabIndex = 109;
            this.ucSignature2.TabName = null;
            // 
            // _edgePrintDocument
            // 
            this._edgePrintDocument.Control = this.flowLayoutPanel1;
            this._edgePrintDocument.HorazontalPresentationValue = SyreRa.EDGE.Extra.Controls.EDGEPrintDocument.HorazontalPresentation.Center;
            this._edgePrintDocument.IgnorePanels = false;
            this._edgePrintDocument.PageBreakOnControl = false;
            this._edgePrintDocument.VerticalPresentationValue = SyreRa.EDGE.Extra.Controls.EDGEPrintDocument.VerticalPresentation.Top;
            // 
            // _ultraPrintPreviewDialog
            // 
            this._ultraPrintPreviewDialog.Document = this._edgePrintDocument;
            this._ultraPrintPreviewDialog.Name = "_ultraPrintPreviewDialog";
            // 
            // DepthForm
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(930, 662);
            this.Controls.Add(this.GeoForm_Fill_Panel);
            this.Controls.Add(this._SurfaceWaterMonitoring_Toolbars_Dock_Area_Left);
            this.Controls.Add(this._SurfaceWaterMonitoring_Toolbars_Dock_Area_Right);
            this.Controls.Add(this._SurfaceWaterMonitoring_Toolbars_Dock_Area_Bottom);
            this.Controls.Add(this._SurfaceWaterMonitoring_Toolbars_Dock_Area_Top);
            this.Name = "DepthForm";
            this.ShowIcon = false;
            this.Text = "GeoForm";
            ((System.ComponentModel.ISupportInitialize)(this.ultraToolbarsManager1)).EndInit();
            this.GeoForm_Fill_Panel.ResumeLayout(false);
            this.GeoForm_Fill_Panel.PerformLayout();
            this.flowLayoutPanel1.ResumeLayout(false);
            this.flowLayoutPanel1.PerformLayout();
            this.panel2.ResumeLayout(false);
            this.panel2.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this._logoPictureBox)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this._depthUltraExpandableGroupBox)).EndInit();
            this._depthUltraExpandableGroupBox.ResumeLayout(false);
            this.ultraExpandableGroupBoxPanel1.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.ultraExpandableGroupBox1)).EndInit();
            this.ultraExpandableGroupBox1.ResumeLayout(false);
            this.ultraExpandableGroupBoxPanel2.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.ultraExpandableGroupBox2)).EndInit();
            this.ultraExpandableGroupBox2.ResumeLayout(false);
            this.ultraExpandableGroupBoxPanel3.ResumeLayout(false);
            this.ResumeLayout(false);
        }

        #endregion

        private Infragistics.Win.UltraWinToolbars.UltraToolbarsManager ultraToolbarsManager1;
        private System.Windows.Forms.Panel GeoForm_Fill_Panel;
        private Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea _SurfaceWaterMonitoring_Toolbars_Dock_Area_Left;
        private Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea _SurfaceWaterMonitoring_Toolbars_Dock_Area_Right;
        private Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea _SurfaceWaterMonitoring_Toolbars_Dock_Area_Bottom;
        private Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea _SurfaceWaterMonitoring_Toolbars_Dock_Area_Top;
        private System.Windows.Forms.Panel panel2;
        private Infragistics.Win.Misc.UltraButton ultraButton1;
        internal System.Windows.Forms.Label _titleLabel;
        private System.Windows.Forms.FlowLayoutPanel flowLayoutPanel1;
        private EDGE.CustomForms.Controls.DepthGridControl _depthGridControl;
        private Infragistics.Win.Misc.UltraExpandableGroupBox _depthUltraExpandableGroupBox;
        private Infragistics.Win.Misc.UltraExpandableGroupBoxPanel ultraExpandableGroupBoxPanel1;
        private SyreRa.EDGE.Extra.Controls.EDGEPrintDocument _edgePrintDocument;
        private Infragistics.Win.Printing.UltraPrintPreviewDialog _ultraPrintPreviewDialog;
        private System.Windows.Forms.FlowLayoutPanel flowLayoutPanel2;
        private SyreRa.EDGE.ucSignature ucSignature1;
        private Infragistics.Win.Misc.UltraExpandableGroupBox ultraExpandableGroupBox1;
        private Infragistics.Win.Misc.UltraExpandableGroupBoxPanel ultraExpandableGroupBoxPanel2;
        internal System.Windows.Forms.PictureBox _logoPictureBox;
        private Infragistics.Win.Misc.UltraExpandableGroupBox ultraExpandableGroupBox2;
        private Infragistics.Win.Misc.UltraExpandableGroupBoxPanel ultraExpandableGroupBoxPanel3;
        private SyreRa.EDGE.ucSignature ucSignature2;
    }
}
