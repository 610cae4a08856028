Namespace Forms
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class TabWellConstruction
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim Appearance15 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim OptionSet2 As Infragistics.Win.UltraWinToolbars.OptionSet = New Infragistics.Win.UltraWinToolbars.OptionSet("test")
        Dim RibbonTab2 As Infragistics.Win.UltraWinToolbars.RibbonTab = New Infragistics.Win.UltraWinToolbars.RibbonTab("TabWellConstruction")
        Dim RibbonGroup8 As Infragistics.Win.UltraWinToolbars.RibbonGroup = New Infragistics.Win.UltraWinToolbars.RibbonGroup("ribbonGroup2")
        Dim ButtonTool34 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Record_New")
        Dim ButtonTool35 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Record_Edit")
        Dim ButtonTool36 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Record_Delete")
        Dim ButtonTool44 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Copy")
        Dim ButtonTool45 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Paste")
        Dim RibbonGroup9 As Infragistics.Win.UltraWinToolbars.RibbonGroup = New Infragistics.Win.UltraWinToolbars.RibbonGroup("ribbonGroup1")
        Dim ButtonTool37 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("File_Save")
        Dim ButtonTool38 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("File_Load")
        Dim RibbonGroup10 As Infragistics.Win.UltraWinToolbars.RibbonGroup = New Infragistics.Win.UltraWinToolbars.RibbonGroup("Navigation")
        Dim ButtonTool39 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Navigation_Location")
        Dim RibbonGroup11 As Infragistics.Win.UltraWinToolbars.RibbonGroup = New Infragistics.Win.UltraWinToolbars.RibbonGroup("ribbonGroup3")
        Dim ButtonTool40 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Attachments_File")
        Dim ButtonTool41 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Attachments_Sketch")
        Dim ButtonTool42 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Attachments_Memo")
        Dim ButtonTool43 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Attachments_Sign")
        Dim RibbonGroup12 As Infragistics.Win.UltraWinToolbars.RibbonGroup = New Infragistics.Win.UltraWinToolbars.RibbonGroup("ribbonGroup4")
        Dim ButtonTool46 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Configuration_Max_Restore")
        Dim ButtonTool47 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Configuration_Print")
        Dim ButtonTool1 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Record_New")
        Dim Appearance2 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim ButtonTool7 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Record_Delete")
        Dim Appearance9 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim ButtonTool9 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("File_Save")
        Dim Appearance11 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim LabelTool1 As Infragistics.Win.UltraWinToolbars.LabelTool = New Infragistics.Win.UltraWinToolbars.LabelTool("locationInfo")
        Dim ButtonTool10 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Configuration_Max_Restore")
        Dim Appearance4 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim ButtonTool11 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Configuration_Print")
        Dim Appearance5 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim PopupMenuTool1 As Infragistics.Win.UltraWinToolbars.PopupMenuTool = New Infragistics.Win.UltraWinToolbars.PopupMenuTool("PopupMenuTool1")
        Dim FontListTool1 As Infragistics.Win.UltraWinToolbars.FontListTool = New Infragistics.Win.UltraWinToolbars.FontListTool("FontListTool1")
        Dim ButtonTool13 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Copy")
        Dim Appearance6 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim ButtonTool14 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Paste")
        Dim Appearance7 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim ButtonTool15 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("File_Load")
        Dim Appearance8 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim ButtonTool16 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Navigation_Location")
        Dim Appearance14 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim ButtonTool17 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Navigation_Record")
        Dim Appearance10 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim ButtonTool18 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Attachments_File")
        Dim Appearance13 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim ButtonTool19 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Attachments_Sketch")
        Dim Appearance16 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim ButtonTool20 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Attachments_Memo")
        Dim Appearance17 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim ButtonTool21 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Attachments_Sign")
        Dim Appearance18 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim ButtonTool22 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Record_Edit")
        Dim Appearance3 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(TabWellConstruction))
        Me.ultraToolTipManager = New Infragistics.Win.UltraWinToolTip.UltraToolTipManager(Me.components)
        Me.toolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me._ucGridMenu_Toolbars_Dock_Area_Top = New Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea()
        Me.ultraToolbarsManager = New Infragistics.Win.UltraWinToolbars.UltraToolbarsManager(Me.components)
        Me._ucGridMenu_Toolbars_Dock_Area_Bottom = New Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea()
        Me._ucGridMenu_Toolbars_Dock_Area_Left = New Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea()
        Me._ucGridMenu_Toolbars_Dock_Area_Right = New Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea()
        Me.UltraPrintPreviewDialog1 = New Infragistics.Win.Printing.UltraPrintPreviewDialog(Me.components)
        Me.UcEDGEPrintDocument1 = New SyreRa.EDGE.ucEDGEPrintDocument()
        Me.ucImage = New ucWellConstruction()
        Me.signaturePanel = New System.Windows.Forms.FlowLayoutPanel()
        Me.MainPanel = New System.Windows.Forms.Panel()
        Me.printPanel = New System.Windows.Forms.FlowLayoutPanel()
        CType(Me.ultraToolbarsManager, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.MainPanel.SuspendLayout()
        Me.printPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'ultraToolTipManager
        '
        Me.ultraToolTipManager.ContainingControl = Me
        '
        '_ucGridMenu_Toolbars_Dock_Area_Top
        '
        Me._ucGridMenu_Toolbars_Dock_Area_Top.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping
        Me._ucGridMenu_Toolbars_Dock_Area_Top.BackColor = System.Drawing.Color.FromArgb(CType(CType(191, Byte), Integer), CType(CType(219, Byte), Integer), CType(CType(255, Byte), Integer))
        Me._ucGridMenu_Toolbars_Dock_Area_Top.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Top
        Me._ucGridMenu_Toolbars_Dock_Area_Top.ForeColor = System.Drawing.SystemColors.ControlText
        Me._ucGridMenu_Toolbars_Dock_Area_Top.Location = New System.Drawing.Point(0, 0)
        Me._ucGridMenu_Toolbars_Dock_Area_Top.Name = "_ucGridMenu_Toolbars_Dock_Area_Top"
        Me._ucGridMenu_Toolbars_Dock_Area_Top.Size = New System.Drawing.Size(1012, 193)
        Me._ucGridMenu_Toolbars_Dock_Area_Top.ToolbarsManager = Me.ultraToolbarsManager
        '
        'ultraToolbarsManager
        '
        Appearance15.FontData.BoldAsString = "False"
        Appearance15.FontData.SizeInPoints = 10.0!
        Me.ultraToolbarsManager.Appearance = Appearance15
        Me.ultraToolbarsManager.DesignerFlags = 1
        Me.ultraToolbarsManager.DockWithinContainer = Me
        Me.ultraToolbarsManager.DockWithinContainerBaseType = GetType(System.Windows.Forms.Form)
        Me.ultraToolbarsManager.IsGlassSupported = False
        Me.ultraToolbarsManager.LockToolbars = True
        Me.ultraToolbarsManager.Office2007UICompatibility = False
        Me.ultraToolbarsManager.OptionSets.Add(OptionSet2)
        RibbonTab2.Caption = Global.My.Resources.Resources.Form
        RibbonGroup8.Caption = Global.My.Resources.Resources.RecordList
        RibbonGroup8.PreferredToolSize = Infragistics.Win.UltraWinToolbars.RibbonToolSize.Large
        RibbonGroup8.Tools.AddRange(New Infragistics.Win.UltraWinToolbars.ToolBase() {ButtonTool34, ButtonTool35, ButtonTool36, ButtonTool44, ButtonTool45})
        RibbonGroup9.Caption = Global.My.Resources.Resources.Files
        RibbonGroup9.PreferredToolSize = Infragistics.Win.UltraWinToolbars.RibbonToolSize.Large
        RibbonGroup9.Tools.AddRange(New Infragistics.Win.UltraWinToolbars.ToolBase() {ButtonTool37, ButtonTool38})
        RibbonGroup10.Caption = "Navigation"
        RibbonGroup10.PreferredToolSize = Infragistics.Win.UltraWinToolbars.RibbonToolSize.Large
        RibbonGroup10.Tools.AddRange(New Infragistics.Win.UltraWinToolbars.ToolBase() {ButtonTool39})
        RibbonGroup11.Caption = Global.My.Resources.Resources.Attachments
        RibbonGroup11.PreferredToolSize = Infragistics.Win.UltraWinToolbars.RibbonToolSize.Large
        RibbonGroup11.Tools.AddRange(New Infragistics.Win.UltraWinToolbars.ToolBase() {ButtonTool40, ButtonTool41, ButtonTool42, ButtonTool43})
        RibbonGroup12.Caption = Global.My.Resources.Resources.View
        RibbonGroup12.PreferredToolSize = Infragistics.Win.UltraWinToolbars.RibbonToolSize.Large
        RibbonGroup12.Tools.AddRange(New Infragistics.Win.UltraWinToolbars.ToolBase() {ButtonTool46, ButtonTool47})
        RibbonTab2.Groups.AddRange(New Infragistics.Win.UltraWinToolbars.RibbonGroup() {RibbonGroup8, RibbonGroup9, RibbonGroup10, RibbonGroup11, RibbonGroup12})
        Me.ultraToolbarsManager.Ribbon.NonInheritedRibbonTabs.AddRange(New Infragistics.Win.UltraWinToolbars.RibbonTab() {RibbonTab2})
        Me.ultraToolbarsManager.Ribbon.Visible = True
        Me.ultraToolbarsManager.ShowFullMenusDelay = 500
        Me.ultraToolbarsManager.ShowQuickCustomizeButton = False
        Me.ultraToolbarsManager.Style = Infragistics.Win.UltraWinToolbars.ToolbarStyle.Office2007
        Me.ultraToolbarsManager.ToolbarSettings.AllowCustomize = Infragistics.Win.DefaultableBoolean.[True]
        Appearance2.Image = Global.My.Resources.Resources.Add_New
        ButtonTool1.SharedPropsInternal.AppearancesSmall.Appearance = Appearance2
        ButtonTool1.SharedPropsInternal.Caption = Global.My.Resources.Resources.Add
        ButtonTool1.SharedPropsInternal.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.ImageAndText
        Appearance9.Image = Global.My.Resources.Resources.Delete
        ButtonTool7.SharedPropsInternal.AppearancesSmall.Appearance = Appearance9
        ButtonTool7.SharedPropsInternal.Caption = Global.My.Resources.Resources.Remove
        ButtonTool7.SharedPropsInternal.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.ImageAndText
        Appearance11.Image = Global.My.Resources.Resources.Save1
        ButtonTool9.SharedPropsInternal.AppearancesSmall.Appearance = Appearance11
        ButtonTool9.SharedPropsInternal.Caption = Global.My.Resources.Resources.Save
        ButtonTool9.SharedPropsInternal.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.ImageAndText
        ButtonTool9.SharedPropsInternal.ToolTipText = Global.My.Resources.Resources.SaveChanges
        LabelTool1.SharedPropsInternal.Caption = "locationInfo"
        LabelTool1.SharedPropsInternal.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.TextOnlyAlways
        Appearance4.Image = Global.My.Resources.Resources.MaxIcon
        ButtonTool10.SharedPropsInternal.AppearancesSmall.Appearance = Appearance4
        ButtonTool10.SharedPropsInternal.Caption = Global.My.Resources.Resources.Max_Restore
        ButtonTool10.SharedPropsInternal.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.ImageAndText
        Appearance5.Image = Global.My.Resources.Resources.Print
        ButtonTool11.SharedPropsInternal.AppearancesSmall.Appearance = Appearance5
        ButtonTool11.SharedPropsInternal.Caption = Global.My.Resources.Resources.Prints
        ButtonTool11.SharedPropsInternal.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.TextOnlyAlways
        PopupMenuTool1.SharedPropsInternal.Caption = "PopupMenuTool1"
        FontListTool1.SharedPropsInternal.Caption = "FontListTool1"
        Appearance6.Image = Global.My.Resources.Resources.Copy
        ButtonTool13.SharedPropsInternal.AppearancesSmall.Appearance = Appearance6
        ButtonTool13.SharedPropsInternal.Caption = Global.My.Resources.Resources.Title_Copy
        ButtonTool13.SharedPropsInternal.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.TextOnlyAlways
        Appearance7.Image = Global.My.Resources.Resources.Paste
        ButtonTool14.SharedPropsInternal.AppearancesSmall.Appearance = Appearance7
        ButtonTool14.SharedPropsInternal.Caption = Global.My.Resources.Resources.Pastes
        ButtonTool14.SharedPropsInternal.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.TextOnlyAlways
        Appearance8.Image = Global.My.Resources.Resources.Load
        ButtonTool15.SharedPropsInternal.AppearancesSmall.Appearance = Appearance8
        ButtonTool15.SharedPropsInternal.Caption = Global.My.Resources.Resources.Loads
        Appearance14.Image = Global.My.Resources.Resources.Map_Location
        ButtonTool16.SharedPropsInternal.AppearancesSmall.Appearance = Appearance14
        ButtonTool16.SharedPropsInternal.Caption = Global.My.Resources.Resources.Location
        Appearance10.Image = Global.My.Resources.Resources.Record
        ButtonTool17.SharedPropsInternal.AppearancesSmall.Appearance = Appearance10
        ButtonTool17.SharedPropsInternal.Caption = Global.My.Resources.Resources.RecordList
        Appearance13.Image = Global.My.Resources.Resources.File
        ButtonTool18.SharedPropsInternal.AppearancesSmall.Appearance = Appearance13
        ButtonTool18.SharedPropsInternal.Caption = Global.My.Resources.Resources.Files
        Appearance16.Image = Global.My.Resources.Resources.Sketch
        ButtonTool19.SharedPropsInternal.AppearancesSmall.Appearance = Appearance16
        ButtonTool19.SharedPropsInternal.Caption = Global.My.Resources.Resources.Sketchs
        Appearance17.Image = Global.My.Resources.Resources.voice
        ButtonTool20.SharedPropsInternal.AppearancesSmall.Appearance = Appearance17
        ButtonTool20.SharedPropsInternal.Caption = Global.My.Resources.Resources.Memo
        Appearance18.Image = Global.My.Resources.Resources.signature_01
        ButtonTool21.SharedPropsInternal.AppearancesSmall.Appearance = Appearance18
        ButtonTool21.SharedPropsInternal.Caption = Global.My.Resources.Resources.Sign
        Appearance3.Image = Global.My.Resources.Resources.edit
        ButtonTool22.SharedPropsInternal.AppearancesSmall.Appearance = Appearance3
        ButtonTool22.SharedPropsInternal.Caption = Global.My.Resources.Resources.Edits
        Me.ultraToolbarsManager.Tools.AddRange(New Infragistics.Win.UltraWinToolbars.ToolBase() {ButtonTool1, ButtonTool7, ButtonTool9, LabelTool1, ButtonTool10, ButtonTool11, PopupMenuTool1, FontListTool1, ButtonTool13, ButtonTool14, ButtonTool15, ButtonTool16, ButtonTool17, ButtonTool18, ButtonTool19, ButtonTool20, ButtonTool21, ButtonTool22})
        '
        '_ucGridMenu_Toolbars_Dock_Area_Bottom
        '
        Me._ucGridMenu_Toolbars_Dock_Area_Bottom.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping
        Me._ucGridMenu_Toolbars_Dock_Area_Bottom.BackColor = System.Drawing.Color.FromArgb(CType(CType(191, Byte), Integer), CType(CType(219, Byte), Integer), CType(CType(255, Byte), Integer))
        Me._ucGridMenu_Toolbars_Dock_Area_Bottom.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Bottom
        Me._ucGridMenu_Toolbars_Dock_Area_Bottom.ForeColor = System.Drawing.SystemColors.ControlText
        Me._ucGridMenu_Toolbars_Dock_Area_Bottom.InitialResizeAreaExtent = 4
        Me._ucGridMenu_Toolbars_Dock_Area_Bottom.Location = New System.Drawing.Point(0, 741)
        Me._ucGridMenu_Toolbars_Dock_Area_Bottom.Name = "_ucGridMenu_Toolbars_Dock_Area_Bottom"
        Me._ucGridMenu_Toolbars_Dock_Area_Bottom.Size = New System.Drawing.Size(1012, 4)
        Me._ucGridMenu_Toolbars_Dock_Area_Bottom.ToolbarsManager = Me.ultraToolbarsManager
        '
        '_ucGridMenu_Toolbars_Dock_Area_Left
        '
        Me._ucGridMenu_Toolbars_Dock_Area_Left.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping
        Me._ucGridMenu_Toolbars_Dock_Area_Left.BackColor = System.Drawing.Color.FromArgb(CType(CType(191, Byte), Integer), CType(CType(219, Byte), Integer), CType(CType(255, Byte), Integer))
        Me._ucGridMenu_Toolbars_Dock_Area_Left.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Left
        Me._ucGridMenu_Toolbars_Dock_Area_Left.ForeColor = System.Drawing.SystemColors.ControlText
        Me._ucGridMenu_Toolbars_Dock_Area_Left.InitialResizeAreaExtent = 4
        Me._ucGridMenu_Toolbars_Dock_Area_Left.Location = New System.Drawing.Point(0, 193)
        Me._ucGridMenu_Toolbars_Dock_Area_Left.Name = "_ucGridMenu_Toolbars_Dock_Area_Left"
        Me._ucGridMenu_Toolbars_Dock_Area_Left.Size = New System.Drawing.Size(4, 548)
        Me._ucGridMenu_Toolbars_Dock_Area_Left.ToolbarsManager = Me.ultraToolbarsManager
        '
        '_ucGridMenu_Toolbars_Dock_Area_Right
        '
        Me._ucGridMenu_Toolbars_Dock_Area_Right.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping
        Me._ucGridMenu_Toolbars_Dock_Area_Right.BackColor = System.Drawing.Color.FromArgb(CType(CType(191, Byte), Integer), CType(CType(219, Byte), Integer), CType(CType(255, Byte), Integer))
        Me._ucGridMenu_Toolbars_Dock_Area_Right.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Right
        Me._ucGridMenu_Toolbars_Dock_Area_Right.ForeColor = System.Drawing.SystemColors.ControlText
        Me._ucGridMenu_Toolbars_Dock_Area_Right.InitialResizeAreaExtent = 4
        Me._ucGridMenu_Toolbars_Dock_Area_Right.Location = New System.Drawing.Point(1008, 193)
        Me._ucGridMenu_Toolbars_Dock_Area_Right.Name = "_ucGridMenu_Toolbars_Dock_Area_Right"
        Me._ucGridMenu_Toolbars_Dock_Area_Right.Size = New System.Drawing.Size(4, 548)
        Me._ucGridMenu_Toolbars_Dock_Area_Right.ToolbarsManager = Me.ultraToolbarsManager
        '
        'UltraPrintPreviewDialog1
        '
        Me.UltraPrintPreviewDialog1.Document = Me.UcEDGEPrintDocument1
        Me.UltraPrintPreviewDialog1.Name = "UltraPrintPreviewDialog1"
        '
        'UcEDGEPrintDocument1
        '
        Me.UcEDGEPrintDocument1.Control = Me.ucImage
        Me.UcEDGEPrintDocument1.HorazontalPresentationValue = SyreRa.EDGE.Extra.Controls.EDGEPrintDocument.HorazontalPresentation.FitToWidth
        Me.UcEDGEPrintDocument1.IgnorePanels = False
        Me.UcEDGEPrintDocument1.PageBreakOnControl = False
        Me.UcEDGEPrintDocument1.VerticalPresentationValue = SyreRa.EDGE.Extra.Controls.EDGEPrintDocument.VerticalPresentation.FitToHeight
        '
        'ucImage
        '
        Me.ucImage.AutoScroll = True
        Me.ucImage.AutoSize = True
        Me.ucImage.BackColor = System.Drawing.Color.White
        Me.ucImage.BackgroundImage = CType(resources.GetObject("ucImage.BackgroundImage"), System.Drawing.Image)
        Me.ucImage.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.ucImage.Location = New System.Drawing.Point(3, 3)
        Me.ucImage.Name = "ucImage"
        Me.ucImage.Size = New System.Drawing.Size(960, 1476)
        Me.ucImage.TabIndex = 0
        '
        'signaturePanel
        '
        Me.signaturePanel.BackColor = System.Drawing.Color.White
        Me.signaturePanel.Location = New System.Drawing.Point(3, 1485)
        Me.signaturePanel.Name = "signaturePanel"
        Me.signaturePanel.Size = New System.Drawing.Size(960, 106)
        Me.signaturePanel.TabIndex = 5
        '
        'MainPanel
        '
        Me.MainPanel.AutoScroll = True
        Me.MainPanel.Controls.Add(Me.printPanel)
        Me.MainPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.MainPanel.Location = New System.Drawing.Point(4, 193)
        Me.MainPanel.Name = "MainPanel"
        Me.MainPanel.Size = New System.Drawing.Size(1004, 548)
        Me.MainPanel.TabIndex = 6
        '
        'printPanel
        '
        Me.printPanel.AutoSize = True
        Me.printPanel.Controls.Add(Me.ucImage)
        Me.printPanel.Controls.Add(Me.signaturePanel)
        Me.printPanel.FlowDirection = System.Windows.Forms.FlowDirection.TopDown
        Me.printPanel.Location = New System.Drawing.Point(0, 0)
        Me.printPanel.Name = "printPanel"
        Me.printPanel.Size = New System.Drawing.Size(966, 1594)
        Me.printPanel.TabIndex = 0
        '
        'TabWellConstruction
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1012, 745)
        Me.Controls.Add(Me.MainPanel)
        Me.Controls.Add(Me._ucGridMenu_Toolbars_Dock_Area_Left)
        Me.Controls.Add(Me._ucGridMenu_Toolbars_Dock_Area_Right)
        Me.Controls.Add(Me._ucGridMenu_Toolbars_Dock_Area_Bottom)
        Me.Controls.Add(Me._ucGridMenu_Toolbars_Dock_Area_Top)
        MyBase.Name = "TabWellConstruction"
        Me.Text = "FormImage"
        CType(Me.ultraToolbarsManager, System.ComponentModel.ISupportInitialize).EndInit()
        Me.MainPanel.ResumeLayout(False)
        Me.MainPanel.PerformLayout()
        Me.printPanel.ResumeLayout(False)
        Me.printPanel.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ultraToolTipManager As Infragistics.Win.UltraWinToolTip.UltraToolTipManager
    Friend WithEvents toolTip As System.Windows.Forms.ToolTip
    Friend WithEvents ucImage As ucWellConstruction
    Friend WithEvents _ucGridMenu_Toolbars_Dock_Area_Left As Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea
    Friend WithEvents ultraToolbarsManager As Infragistics.Win.UltraWinToolbars.UltraToolbarsManager
    Friend WithEvents _ucGridMenu_Toolbars_Dock_Area_Right As Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea
    Friend WithEvents _ucGridMenu_Toolbars_Dock_Area_Top As Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea
    Friend WithEvents _ucGridMenu_Toolbars_Dock_Area_Bottom As Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea
    Friend WithEvents UltraPrintPreviewDialog1 As Infragistics.Win.Printing.UltraPrintPreviewDialog
    Friend WithEvents UcEDGEPrintDocument1 As SyreRa.EDGE.ucEDGEPrintDocument
    Friend WithEvents signaturePanel As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents MainPanel As System.Windows.Forms.Panel
    Friend WithEvents printPanel As System.Windows.Forms.FlowLayoutPanel
End Class
End Namespace
