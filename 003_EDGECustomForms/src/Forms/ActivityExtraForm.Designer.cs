namespace EDGE.CustomForms.Forms
{
    partial class ActivityExtraForm
    {
        /// <summary>
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.IContainer components = null;
        private Infragistics.Win.UltraWinToolbars.UltraToolbarsManager ultraToolbarsManager1;
        private System.Windows.Forms.Panel ActivityExtraForm_Fill_Panel;
        private Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea _ActivityExtraForm_Toolbars_Dock_Area_Left;
        private Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea _ActivityExtraForm_Toolbars_Dock_Area_Right;
        private Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea _ActivityExtraForm_Toolbars_Dock_Area_Bottom;
        private Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea _ActivityExtraForm_Toolbars_Dock_Area_Top;
        private System.Windows.Forms.FlowLayoutPanel flowLayoutPanel1;
        private System.Windows.Forms.FlowLayoutPanel flowLayoutPanel2;
        private System.Windows.Forms.Panel panel1;
        private System.Windows.Forms.Label label1;
        private CustomForms.Controls.DataSectionControl _generalDataSectionControl;
        private CustomForms.Controls.DataSectionTableControl dataSectionTableControl1;
        private Infragistics.Win.Misc.UltraExpandableGroupBoxPanel ultraExpandableGroupBoxPanel1;
        private CustomForms.Controls.DataSectionTableControl dataSectionTableControl2;
        private Infragistics.Win.Misc.UltraExpandableGroupBoxPanel ultraExpandableGroupBoxPanel2;
        private System.Windows.Forms.FlowLayoutPanel flowLayoutPanel3;
        private System.Windows.Forms.FlowLayoutPanel flowLayoutPanel4;
        private CustomForms.Controls.NavigationControl navigationControl1;
        private Infragistics.Win.Printing.UltraPrintPreviewDialog ultraPrintPreviewDialog1;
        private SyreRa.EDGE.Extra.Controls.EDGEPrintDocument edgePrintDocument1;
        private System.Windows.Forms.PictureBox _logoPictureBox;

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
            Infragistics.Win.Appearance appearance1 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinToolbars.UltraToolbar ultraToolbar1 = new Infragistics.Win.UltraWinToolbars.UltraToolbar("UltraToolbar1");
            Infragistics.Win.UltraWinToolbars.PopupMenuTool popupMenuTool1 = new Infragistics.Win.UltraWinToolbars.PopupMenuTool("newButton");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool7 = new Infragistics.Win.UltraWinToolbars.ButtonTool("saveButton");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool9 = new Infragistics.Win.UltraWinToolbars.ButtonTool("deleteButton");
            Infragistics.Win.UltraWinToolbars.PopupMenuTool popupMenuTool2 = new Infragistics.Win.UltraWinToolbars.PopupMenuTool("setupButton");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool11 = new Infragistics.Win.UltraWinToolbars.ButtonTool("saveButton");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool12 = new Infragistics.Win.UltraWinToolbars.ButtonTool("deleteButton");
            Infragistics.Win.UltraWinToolbars.PopupMenuTool popupMenuTool5 = new Infragistics.Win.UltraWinToolbars.PopupMenuTool("setupButton");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool13 = new Infragistics.Win.UltraWinToolbars.ButtonTool("generalButton");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool14 = new Infragistics.Win.UltraWinToolbars.ButtonTool("inspectButton");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool15 = new Infragistics.Win.UltraWinToolbars.ButtonTool("prioritybutton");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool16 = new Infragistics.Win.UltraWinToolbars.ButtonTool("newActivityButton");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool17 = new Infragistics.Win.UltraWinToolbars.ButtonTool("activities");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool18 = new Infragistics.Win.UltraWinToolbars.ButtonTool("newActivityButton");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool19 = new Infragistics.Win.UltraWinToolbars.ButtonTool("generalButton");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool20 = new Infragistics.Win.UltraWinToolbars.ButtonTool("inspectButton");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool21 = new Infragistics.Win.UltraWinToolbars.ButtonTool("prioritybutton");
            Infragistics.Win.UltraWinToolbars.PopupMenuTool popupMenuTool3 = new Infragistics.Win.UltraWinToolbars.PopupMenuTool("newButton");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool1 = new Infragistics.Win.UltraWinToolbars.ButtonTool("newForm");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool2 = new Infragistics.Win.UltraWinToolbars.ButtonTool("addInspection");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool3 = new Infragistics.Win.UltraWinToolbars.ButtonTool("newForm");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool4 = new Infragistics.Win.UltraWinToolbars.ButtonTool("addInspection");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool5 = new Infragistics.Win.UltraWinToolbars.ButtonTool("addPriority");
            this.ActivityExtraForm_Fill_Panel = new System.Windows.Forms.Panel();
            this.flowLayoutPanel2 = new System.Windows.Forms.FlowLayoutPanel();
            this.flowLayoutPanel4 = new System.Windows.Forms.FlowLayoutPanel();
            this.flowLayoutPanel3 = new System.Windows.Forms.FlowLayoutPanel();
            this.flowLayoutPanel1 = new System.Windows.Forms.FlowLayoutPanel();
            this.panel1 = new System.Windows.Forms.Panel();
            this._logoPictureBox = new System.Windows.Forms.PictureBox();
            this.label1 = new System.Windows.Forms.Label();
            this._ActivityExtraForm_Toolbars_Dock_Area_Left = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
            this._ActivityExtraForm_Toolbars_Dock_Area_Right = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
            this._ActivityExtraForm_Toolbars_Dock_Area_Top = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
            this._ActivityExtraForm_Toolbars_Dock_Area_Bottom = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
            this.ultraPrintPreviewDialog1 = new Infragistics.Win.Printing.UltraPrintPreviewDialog(this.components);
            this.edgePrintDocument1 = new SyreRa.EDGE.Extra.Controls.EDGEPrintDocument();
            this._generalDataSectionControl = new EDGE.CustomForms.Controls.DataSectionControl();
            this.dataSectionTableControl1 = new EDGE.CustomForms.Controls.DataSectionTableControl();
            this.ultraExpandableGroupBoxPanel1 = new Infragistics.Win.Misc.UltraExpandableGroupBoxPanel();
            this.dataSectionTableControl2 = new EDGE.CustomForms.Controls.DataSectionTableControl();
            this.ultraExpandableGroupBoxPanel2 = new Infragistics.Win.Misc.UltraExpandableGroupBoxPanel();
            this.navigationControl1 = new EDGE.CustomForms.Controls.NavigationControl();
            this.ultraToolbarsManager1 = new Infragistics.Win.UltraWinToolbars.UltraToolbarsManager(this.components);
            this.ActivityExtraForm_Fill_Panel.SuspendLayout();
            this.flowLayoutPanel2.SuspendLayout();
            this.flowLayoutPanel4.SuspendLayout();
            this.flowLayoutPanel3.SuspendLayout();
            this.flowLayoutPanel1.SuspendLayout();
            this.panel1.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this._logoPictureBox)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this._generalDataSectionControl)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.dataSectionTableControl1)).BeginInit();
            this.dataSectionTableControl1.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.dataSectionTableControl2)).BeginInit();
            this.dataSectionTableControl2.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.ultraToolbarsManager1)).BeginInit();
            this.SuspendLayout();
            // 
            // ActivityExtraForm_Fill_Panel
            // 
            this.ActivityExtraForm_Fill_Panel.Controls.Add(this.flowLayoutPanel2);
            this.ActivityExtraForm_Fill_Panel.Controls.Add(this.flowLayoutPanel1);
            this.ActivityExtraForm_Fill_Panel.Cursor = System.Windows.Forms.Cursors.Default;
            this.ActivityExtraForm_Fill_Panel.Dock = System.Windows.Forms.DockStyle.Fill;
            this.ActivityExtraForm_Fill_Panel.Location = new System.Drawing.Point(0, 50);
            this.ActivityExtraForm_Fill_Panel.Name = "ActivityExtraForm_Fill_Panel";
            this.ActivityExtraForm_Fill_Panel.Size = new System.Drawing.Size(685, 627);
            this.ActivityExtraForm_Fill_Panel.TabIndex = 0;
            // 
            // flowLayoutPanel2
            // 
            this.flowLayoutPanel2.AutoScroll = true;
            this.flowLayoutPanel2.AutoSize = true;
            this.flowLayoutPanel2.BackColor = System.Drawing.SystemColors.ControlLightLight;
            this.flowLayoutPanel2.Controls.Add(this.flowLayoutPanel4);
            this.flowLayoutPanel2.Controls.Add(this.flowLayoutPanel3);
            this.flowLayoutPanel2.Dock = System.Windows.Forms.DockStyle.Fill;
            this.flowLayoutPanel2.Location = new System.Drawing.Point(0, 61);
            this.flowLayoutPanel2.Name = "flowLayoutPanel2";
            this.flowLayoutPanel2.Size = new System.Drawing.Size(685, 566);
            this.flowLayoutPanel2.TabIndex = 1;
            // 
            // flowLayoutPanel4
            // 
            this.flowLayoutPanel4.AutoSize = true;
            this.flowLayoutPanel4.Controls.Add(this._generalDataSectionControl);
            this.flowLayoutPanel4.Location = new System.Drawing.Point(3, 3);
            this.flowLayoutPanel4.Name = "flowLayoutPanel4";
            this.flowLayoutPanel4.Size = new System.Drawing.Size(679, 144);
            this.flowLayoutPanel4.TabIndex = 4;
            // 
            // flowLayoutPanel3
            // 
            this.flowLayoutPanel3.AutoSize = true;
            this.flowLayoutPanel3.Controls.Add(this.dataSectionTableControl1);
            this.flowLayoutPanel3.Controls.Add(this.dataSectionTableControl2);
            this.flowLayoutPanel3.Location = new System.Drawing.Point(3, 153);
            this.flowLayoutPanel3.Name = "flowLayoutPanel3";
            this.flowLayoutPanel3.Size = new System.Drawing.Size(679, 171);
            this.flowLayoutPanel3.TabIndex = 3;
            // 
            // flowLayoutPanel1
            // 
            this.flowLayoutPanel1.BackColor = System.Drawing.SystemColors.ControlLightLight;
            this.flowLayoutPanel1.Controls.Add(this.panel1);
            this.flowLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Top;
            this.flowLayoutPanel1.Location = new System.Drawing.Point(0, 0);
            this.flowLayoutPanel1.Name = "flowLayoutPanel1";
            this.flowLayoutPanel1.Size = new System.Drawing.Size(685, 61);
            this.flowLayoutPanel1.TabIndex = 0;
            // 
            // panel1
            // 
            this.panel1.Controls.Add(this._logoPictureBox);
            this.panel1.Controls.Add(this.navigationControl1);
            this.panel1.Controls.Add(this.label1);
            this.panel1.Location = new System.Drawing.Point(3, 3);
            this.panel1.Name = "panel1";
            this.panel1.Size = new System.Drawing.Size(679, 55);
            this.panel1.TabIndex = 0;
            // 
            // _logoPictureBox
            // 
            this._logoPictureBox.Location = new System.Drawing.Point(1, 1);
            this._logoPictureBox.Name = "_logoPictureBox";
            this._logoPictureBox.Size = new System.Drawing.Size(200, 54);
            this._logoPictureBox.TabIndex = 6;
            this._logoPictureBox.TabStop = false;
            // 
            // label1
            // 
            this.label1.AutoSize = true;
            this.label1.Font = new System.Drawing.Font("Microsoft Sans Serif", 14.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.label1.Location = new System.Drawing.Point(274, 15);
            this.label1.Name = "label1";
            this.label1.Size = new System.Drawing.Size(130, 24);
            this.label1.TabIndex = 0;
            this.label1.Text = "Activity Form";
            // 
            // _ActivityExtraForm_Toolbars_Dock_Area_Left
            // 
            this._ActivityExtraForm_Toolbars_Dock_Area_Left.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
            this._ActivityExtraForm_Toolbars_Dock_Area_Left.BackColor = System.Drawing.SystemColors.Control;
            this._ActivityExtraForm_Toolbars_Dock_Area_Left.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Left;
            this._ActivityExtraForm_Toolbars_Dock_Area_Left.ForeColor = System.Drawing.SystemColors.ControlText;
            this._ActivityExtraForm_Toolbars_Dock_Area_Left.Location = new System.Drawing.Point(0, 50);
            this._ActivityExtraForm_Toolbars_Dock_Area_Left.Name = "_ActivityExtraForm_Toolbars_Dock_Area_Left";
            this._ActivityExtraForm_Toolbars_Dock_Area_Left.Size = new System.Drawing.Size(0, 627);
            this._ActivityExtraForm_Toolbars_Dock_Area_Left.ToolbarsManager = this.ultraToolbarsManager1;
            // 
            // _ActivityExtraForm_Toolbars_Dock_Area_Right
            // 
            this._ActivityExtraForm_Toolbars_Dock_Area_Right.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
            this._ActivityExtraForm_Toolbars_Dock_Area_Right.BackColor = System.Drawing.SystemColors.Control;
            this._ActivityExtraForm_Toolbars_Dock_Area_Right.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Right;
            this._ActivityExtraForm_Toolbars_Dock_Area_Right.ForeColor = System.Drawing.SystemColors.ControlText;
            this._ActivityExtraForm_Toolbars_Dock_Area_Right.Location = new System.Drawing.Point(685, 50);
            this._ActivityExtraForm_Toolbars_Dock_Area_Right.Name = "_ActivityExtraForm_Toolbars_Dock_Area_Right";
            this._ActivityExtraForm_Toolbars_Dock_Area_Right.Size = new System.Drawing.Size(0, 627);
            this._ActivityExtraForm_Toolbars_Dock_Area_Right.ToolbarsManager = this.ultraToolbarsManager1;
            // 
            // _ActivityExtraForm_Toolbars_Dock_Area_Top
            // 
            this._ActivityExtraForm_Toolbars_Dock_Area_Top.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
            this._ActivityExtraForm_Toolbars_Dock_Area_Top.BackColor = System.Drawing.SystemColors.Control;
            this._ActivityExtraForm_Toolbars_Dock_Area_Top.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Top;
            this._ActivityExtraForm_Toolbars_Dock_Area_Top.ForeColor = System.Drawing.SystemColors.ControlText;
            this._ActivityExtraForm_Toolbars_Dock_Area_Top.Location = new System.Drawing.Point(0, 0);
            this._ActivityExtraForm_Toolbars_Dock_Area_Top.Name = "_ActivityExtraForm_Toolbars_Dock_Area_Top";
            this._ActivityExtraForm_Toolbars_Dock_Area_Top.Size = new System.Drawing.Size(685, 50);
            this._ActivityExtraForm_Toolbars_Dock_Area_Top.ToolbarsManager = this.ultraToolbarsManager1;
            // 
            // _ActivityExtraForm_Toolbars_Dock_Area_Bottom
            // 
            this._ActivityExtraForm_Toolbars_Dock_Area_Bottom.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
            this._ActivityExtraForm_Toolbars_Dock_Area_Bottom.BackColor = System.Drawing.SystemColors.Control;
            this._ActivityExtraForm_Toolbars_Dock_Area_Bottom.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Bottom;
            this._ActivityExtraForm_Toolbars_Dock_Area_Bottom.ForeColor = System.Drawing.SystemColors.ControlText;
            this._ActivityExtraForm_Toolbars_Dock_Area_Bottom.Location = new System.Drawing.Point(0, 677);
            this._ActivityExtraForm_Toolbars_Dock_Area_Bottom.Name = "_ActivityExtraForm_Toolbars_Dock_Area_Bottom";
            this._ActivityExtraForm_Toolbars_Dock_Area_Bottom.Size = new System.Drawing.Size(685, 0);
            this._ActivityExtraForm_Toolbars_Dock_Area_Bottom.ToolbarsManager = this.ultraToolbarsManager1;
            // 
            // ultraPrintPreviewDialog1
            // 
            this.ultraPrintPreviewDialog1.Document = this.edgePrintDocument1;
            this.ultraPrintPreviewDialog1.Name = "ultraPrintPreviewDialog1";
            // 
            // edgePrintDocument1
            // 
            this.edgePrintDocument1.Control = this.flowLayoutPanel2;
            this.edgePrintDocument1.HorazontalPresentationValue = SyreRa.EDGE.Extra.Controls.EDGEPrintDocument.HorazontalPresentation.RightPageAlignment;
            this.edgePrintDocument1.IgnorePanels = false;
            this.edgePrintDocument1.PageBreakOnControl = false;
            this.edgePrintDocument1.VerticalPresentationValue = SyreRa.EDGE.Extra.Controls.EDGEPrintDocument.VerticalPresentation.TopPageAlignment;
            // 
            // _generalDataSectionControl
            // 
            appearance1.FontData.BoldAsString = "True";
            this._generalDataSectionControl.Appearance = appearance1;
            this._generalDataSectionControl.EdgeFormat = null;
            this._generalDataSectionControl.ExpandedSize = new System.Drawing.Size(673, 138);
            this._generalDataSectionControl.Location = new System.Drawing.Point(3, 3);
            this._generalDataSectionControl.Name = "_generalDataSectionControl";
            this._generalDataSectionControl.NoRowEventHandler = null;
            this._generalDataSectionControl.SectionName = null;
            this._generalDataSectionControl.SectionTitle = "General";
            this._generalDataSectionControl.Size = new System.Drawing.Size(673, 138);
            this._generalDataSectionControl.TabIndex = 0;
            this._generalDataSectionControl.Text = "General";
            this._generalDataSectionControl.VerticleControlSpacing = 28;
            // 
            // dataSectionTableControl1
            // 
            this.dataSectionTableControl1.AutoSizeHeight = true;
            this.dataSectionTableControl1.ColumnAutoFit = Infragistics.Win.UltraWinGrid.AutoFitStyle.None;
            this.dataSectionTableControl1.Controls.Add(this.ultraExpandableGroupBoxPanel1);
            this.dataSectionTableControl1.EdgeFormat = null;
            this.dataSectionTableControl1.ExpandedSize = new System.Drawing.Size(673, 71);
            this.dataSectionTableControl1.Location = new System.Drawing.Point(3, 3);
            this.dataSectionTableControl1.Name = "dataSectionTableControl1";
            this.dataSectionTableControl1.SectionName = null;
            this.dataSectionTableControl1.SectionTitle = "dataSectionTableControl1";
            this.dataSectionTableControl1.ShowAlert = false;
            this.dataSectionTableControl1.Size = new System.Drawing.Size(673, 71);
            this.dataSectionTableControl1.SPMTableDetails = null;
            this.dataSectionTableControl1.TabIndex = 1;
            this.dataSectionTableControl1.Text = "dataSectionTableControl1";
            // 
            // ultraExpandableGroupBoxPanel1
            // 
            this.ultraExpandableGroupBoxPanel1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.ultraExpandableGroupBoxPanel1.Location = new System.Drawing.Point(3, 19);
            this.ultraExpandableGroupBoxPanel1.Name = "ultraExpandableGroupBoxPanel1";
            this.ultraExpandableGroupBoxPanel1.Size = new System.Drawing.Size(667, 49);
            this.ultraExpandableGroupBoxPanel1.TabIndex = 0;
            // 
            // dataSectionTableControl2
            // 
            this.dataSectionTableControl2.AutoSizeHeight = true;
            this.dataSectionTableControl2.ColumnAutoFit = Infragistics.Win.UltraWinGrid.AutoFitStyle.None;
            this.dataSectionTableControl2.Controls.Add(this.ultraExpandableGroupBoxPanel2);
            this.dataSectionTableControl2.EdgeFormat = null;
            this.dataSectionTableControl2.ExpandedSize = new System.Drawing.Size(670, 88);
            this.dataSectionTableControl2.Location = new System.Drawing.Point(3, 80);
            this.dataSectionTableControl2.Name = "dataSectionTableControl2";
            this.dataSectionTableControl2.SectionName = null;
            this.dataSectionTableControl2.SectionTitle = "dataSectionTableControl2";
            this.dataSectionTableControl2.ShowAlert = false;
            this.dataSectionTableControl2.Size = new System.Drawing.Size(670, 88);
            this.dataSectionTableControl2.SPMTableDetails = null;
            this.dataSectionTableControl2.TabIndex = 2;
            this.dataSectionTableControl2.Text = "dataSectionTableControl2";
            // 
            // ultraExpandableGroupBoxPanel2
            // 
            this.ultraExpandableGroupBoxPanel2.Dock = System.Windows.Forms.DockStyle.Fill;
            this.ultraExpandableGroupBoxPanel2.Location = new System.Drawing.Point(3, 19);
            this.ultraExpandableGroupBoxPanel2.Name = "ultraExpandableGroupBoxPanel2";
            this.ultraExpandableGroupBoxPanel2.Size = new System.Drawing.Size(664, 66);
            this.ultraExpandableGroupBoxPanel2.TabIndex = 0;
            // 
            // navigationControl1
            // 
            this.navigationControl1.AutoSize = true;
            this.navigationControl1.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink;
            this.navigationControl1.Location = new System.Drawing.Point(520, 3);
            this.navigationControl1.Name = "navigationControl1";
            this.navigationControl1.PageTotal = 0;
            this.navigationControl1.Size = new System.Drawing.Size(150, 24);
            this.navigationControl1.TabIndex = 5;
            this.navigationControl1.Visible = false;
            this.navigationControl1.PageChange += new System.EventHandler<EDGE.CustomForms.Controls.NavigationControl.PageChangeEventArgs>(this.navigationControl1_PageChange);
            // 
            // ultraToolbarsManager1
            // 
            this.ultraToolbarsManager1.DesignerFlags = 1;
            this.ultraToolbarsManager1.DockWithinContainer = this;
            this.ultraToolbarsManager1.DockWithinContainerBaseType = typeof(System.Windows.Forms.Form);
            ultraToolbar1.DockedColumn = 0;
            ultraToolbar1.DockedRow = 0;
            ultraToolbar1.NonInheritedTools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
            popupMenuTool1,
            buttonTool7,
            buttonTool9,
            popupMenuTool2});
            ultraToolbar1.Text = "UltraToolbar1";
            this.ultraToolbarsManager1.Toolbars.AddRange(new Infragistics.Win.UltraWinToolbars.UltraToolbar[] {
            ultraToolbar1});
            buttonTool11.SharedPropsInternal.Caption = "Save";
            buttonTool11.SharedPropsInternal.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.TextOnlyAlways;
            buttonTool12.SharedPropsInternal.Caption = "Delete";
            buttonTool12.SharedPropsInternal.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.TextOnlyAlways;
            popupMenuTool5.SharedPropsInternal.Caption = "Setup";
            popupMenuTool5.Tools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
            buttonTool13,
            buttonTool14,
            buttonTool15,
            buttonTool16});
            buttonTool17.SharedPropsInternal.Caption = "Activities";
            buttonTool18.SharedPropsInternal.Caption = "New Activity";
            buttonTool19.SharedPropsInternal.Caption = "General";
            buttonTool20.SharedPropsInternal.Caption = "Inspection Findings";
            buttonTool21.SharedPropsInternal.Caption = "Priority";
            popupMenuTool3.SharedPropsInternal.Caption = "New";
            popupMenuTool3.SharedPropsInternal.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.TextOnlyAlways;
            popupMenuTool3.Tools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
            buttonTool1,
            buttonTool2});
            buttonTool3.SharedPropsInternal.Caption = "Activity Form";
            buttonTool4.SharedPropsInternal.Caption = "Inspection";
            buttonTool5.SharedPropsInternal.Caption = "Priority";
            this.ultraToolbarsManager1.Tools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
            buttonTool11,
            buttonTool12,
            popupMenuTool5,
            buttonTool17,
            buttonTool18,
            buttonTool19,
            buttonTool20,
            buttonTool21,
            popupMenuTool3,
            buttonTool3,
            buttonTool4,
            buttonTool5});
            this.ultraToolbarsManager1.ToolClick += new Infragistics.Win.UltraWinToolbars.ToolClickEventHandler(this.ultraToolbarsManager1_ToolClick);
            // 
            // ActivityExtraForm
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(685, 677);
            this.Controls.Add(this.ActivityExtraForm_Fill_Panel);
            this.Controls.Add(this._ActivityExtraForm_Toolbars_Dock_Area_Left);
            this.Controls.Add(this._ActivityExtraForm_Toolbars_Dock_Area_Right);
            this.Controls.Add(this._ActivityExtraForm_Toolbars_Dock_Area_Bottom);
            this.Controls.Add(this._ActivityExtraForm_Toolbars_Dock_Area_Top);
            this.Name = "ActivityExtraForm";
            this.Text = "ActivityExtraForm";
            this.ActivityExtraForm_Fill_Panel.ResumeLayout(false);
            this.ActivityExtraForm_Fill_Panel.PerformLayout();
            this.flowLayoutPanel2.ResumeLayout(false);
            this.flowLayoutPanel2.PerformLayout();
            this.flowLayoutPanel4.ResumeLayout(false);
            this.flowLayoutPanel3.ResumeLayout(false);
            this.flowLayoutPanel1.ResumeLayout(false);
            this.panel1.ResumeLayout(false);
            this.panel1.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this._logoPictureBox)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this._generalDataSectionControl)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.dataSectionTableControl1)).EndInit();
            this.dataSectionTableControl1.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.dataSectionTableControl2)).EndInit();
            this.dataSectionTableControl2.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.ultraToolbarsManager1)).EndInit();
            this.ResumeLayout(false);

        }

        #endregion
    }
}
