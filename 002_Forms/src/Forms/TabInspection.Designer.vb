Namespace Forms
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class TabInspection
    Inherits SyreRa.EDGE.BaseForms.Forms.BaseFormMenu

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
        Dim Appearance1 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance2 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance3 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance4 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance5 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance6 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance7 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance8 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance9 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance10 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance11 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance12 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Me.grid = New Infragistics.Win.UltraWinGrid.UltraGrid()
        Me.panelContainer = New Infragistics.Win.Misc.UltraPanel()
        Me.lblActivityTypeNA = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.ddlActivityType = New Infragistics.Win.UltraWinEditors.UltraComboEditor()
        Me.toolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.ultraToolTipManager = New Infragistics.Win.UltraWinToolTip.UltraToolTipManager(Me.components)
        Me.BaseFormMenu_Fill_Panel.ClientArea.SuspendLayout()
        Me.BaseFormMenu_Fill_Panel.SuspendLayout()
        CType(Me.ToolBarManager, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.grid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.panelContainer.ClientArea.SuspendLayout()
        Me.panelContainer.SuspendLayout()
        CType(Me.ddlActivityType, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'BaseFormMenu_Fill_Panel.ClientArea
        '
        Me.BaseFormMenu_Fill_Panel.ClientArea.Controls.Add(Me.grid)
        Me.BaseFormMenu_Fill_Panel.ClientArea.Controls.Add(Me.panelContainer)
        Me.BaseFormMenu_Fill_Panel.Size = New System.Drawing.Size(670, 236)
        '
        '_BaseForm_Toolbars_Dock_Area_Top
        '
        Me._BaseForm_Toolbars_Dock_Area_Top.Size = New System.Drawing.Size(678, 163)
        '
        '_BaseForm_Toolbars_Dock_Area_Bottom
        '
        Me._BaseForm_Toolbars_Dock_Area_Bottom.Location = New System.Drawing.Point(0, 399)
        Me._BaseForm_Toolbars_Dock_Area_Bottom.Size = New System.Drawing.Size(678, 4)
        '
        '_BaseForm_Toolbars_Dock_Area_Right
        '
        Me._BaseForm_Toolbars_Dock_Area_Right.Location = New System.Drawing.Point(674, 163)
        Me._BaseForm_Toolbars_Dock_Area_Right.Size = New System.Drawing.Size(4, 236)
        '
        '_BaseForm_Toolbars_Dock_Area_Left
        '
        Me._BaseForm_Toolbars_Dock_Area_Left.Size = New System.Drawing.Size(4, 236)
        '
        'ToolBarManager
        '
        Me.ToolBarManager.MenuSettings.LabelDisplayStyle = Infragistics.Win.UltraWinToolbars.LabelMenuDisplayStyle.Header
        Me.ToolBarManager.MenuSettings.ToolDisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.ImageAndText
        Me.ToolBarManager.MenuSettings.UseLargeImages = Infragistics.Win.DefaultableBoolean.[True]
        Me.ToolBarManager.Ribbon.QuickAccessToolbar.Visible = False
        Me.ToolBarManager.Ribbon.Visible = True
        Me.ToolBarManager.ToolbarSettings.ForceSerialization = True
        '
        'grid
        '
        Appearance1.BackColor = System.Drawing.SystemColors.Window
        Appearance1.BorderColor = System.Drawing.SystemColors.InactiveCaption
        Me.grid.DisplayLayout.Appearance = Appearance1
        Me.grid.DisplayLayout.AutoFitStyle = Infragistics.Win.UltraWinGrid.AutoFitStyle.ResizeAllColumns
        Me.grid.DisplayLayout.BorderStyle = Infragistics.Win.UIElementBorderStyle.Solid
        Me.grid.DisplayLayout.CaptionVisible = Infragistics.Win.DefaultableBoolean.[False]
        Appearance2.BackColor = System.Drawing.SystemColors.ActiveBorder
        Appearance2.BackColor2 = System.Drawing.SystemColors.ControlDark
        Appearance2.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical
        Appearance2.BorderColor = System.Drawing.SystemColors.Window
        Me.grid.DisplayLayout.GroupByBox.Appearance = Appearance2
        Appearance3.ForeColor = System.Drawing.SystemColors.GrayText
        Me.grid.DisplayLayout.GroupByBox.BandLabelAppearance = Appearance3
        Me.grid.DisplayLayout.GroupByBox.BorderStyle = Infragistics.Win.UIElementBorderStyle.Solid
        Appearance4.BackColor = System.Drawing.SystemColors.ControlLightLight
        Appearance4.BackColor2 = System.Drawing.SystemColors.Control
        Appearance4.BackGradientStyle = Infragistics.Win.GradientStyle.Elliptical
        Appearance4.ForeColor = System.Drawing.SystemColors.GrayText
        Me.grid.DisplayLayout.GroupByBox.PromptAppearance = Appearance4
        Me.grid.DisplayLayout.MaxColScrollRegions = 1
        Me.grid.DisplayLayout.MaxRowScrollRegions = 1
        Appearance5.BackColor = System.Drawing.SystemColors.Window
        Appearance5.ForeColor = System.Drawing.SystemColors.ControlText
        Me.grid.DisplayLayout.Override.ActiveCellAppearance = Appearance5
        Appearance6.BackColor = System.Drawing.SystemColors.Highlight
        Appearance6.ForeColor = System.Drawing.SystemColors.HighlightText
        Me.grid.DisplayLayout.Override.ActiveRowAppearance = Appearance6
        Me.grid.DisplayLayout.Override.BorderStyleCell = Infragistics.Win.UIElementBorderStyle.Dotted
        Me.grid.DisplayLayout.Override.BorderStyleRow = Infragistics.Win.UIElementBorderStyle.Dotted
        Appearance7.BackColor = System.Drawing.SystemColors.Window
        Me.grid.DisplayLayout.Override.CardAreaAppearance = Appearance7
        Appearance8.BorderColor = System.Drawing.Color.Silver
        Appearance8.TextTrimming = Infragistics.Win.TextTrimming.EllipsisCharacter
        Me.grid.DisplayLayout.Override.CellAppearance = Appearance8
        Me.grid.DisplayLayout.Override.CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.EditAndSelectText
        Me.grid.DisplayLayout.Override.CellPadding = 0
        Appearance9.BackColor = System.Drawing.SystemColors.Control
        Appearance9.BackColor2 = System.Drawing.SystemColors.ControlDark
        Appearance9.BackGradientAlignment = Infragistics.Win.GradientAlignment.Element
        Appearance9.BackGradientStyle = Infragistics.Win.GradientStyle.Elliptical
        Appearance9.BorderColor = System.Drawing.SystemColors.Window
        Me.grid.DisplayLayout.Override.GroupByRowAppearance = Appearance9
        Appearance10.TextHAlignAsString = "Left"
        Me.grid.DisplayLayout.Override.HeaderAppearance = Appearance10
        Me.grid.DisplayLayout.Override.HeaderClickAction = Infragistics.Win.UltraWinGrid.HeaderClickAction.SortMulti
        Me.grid.DisplayLayout.Override.HeaderStyle = Infragistics.Win.HeaderStyle.WindowsXPCommand
        Appearance11.BackColor = System.Drawing.SystemColors.Window
        Appearance11.BorderColor = System.Drawing.Color.Silver
        Me.grid.DisplayLayout.Override.RowAppearance = Appearance11
        Me.grid.DisplayLayout.Override.RowSelectors = Infragistics.Win.DefaultableBoolean.[True]
        Me.grid.DisplayLayout.Override.SelectTypeCell = Infragistics.Win.UltraWinGrid.SelectType.None
        Me.grid.DisplayLayout.Override.SelectTypeCol = Infragistics.Win.UltraWinGrid.SelectType.None
        Me.grid.DisplayLayout.Override.SelectTypeRow = Infragistics.Win.UltraWinGrid.SelectType.Extended
        Appearance12.BackColor = System.Drawing.SystemColors.ControlLight
        Me.grid.DisplayLayout.Override.TemplateAddRowAppearance = Appearance12
        Me.grid.DisplayLayout.ScrollBounds = Infragistics.Win.UltraWinGrid.ScrollBounds.ScrollToFill
        Me.grid.DisplayLayout.ScrollStyle = Infragistics.Win.UltraWinGrid.ScrollStyle.Immediate
        Me.grid.DisplayLayout.UseFixedHeaders = True
        Me.grid.DisplayLayout.ViewStyle = Infragistics.Win.UltraWinGrid.ViewStyle.SingleBand
        Me.grid.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grid.Location = New System.Drawing.Point(0, 40)
        Me.grid.Name = "grid"
        Me.grid.Size = New System.Drawing.Size(670, 196)
        Me.grid.TabIndex = 2
        Me.grid.Text = "UltraGrid1"
        '
        'panelContainer
        '
        '
        'panelContainer.ClientArea
        '
        Me.panelContainer.ClientArea.Controls.Add(Me.lblActivityTypeNA)
        Me.panelContainer.ClientArea.Controls.Add(Me.Label1)
        Me.panelContainer.ClientArea.Controls.Add(Me.ddlActivityType)
        Me.panelContainer.Dock = System.Windows.Forms.DockStyle.Top
        Me.panelContainer.Location = New System.Drawing.Point(0, 0)
        Me.panelContainer.Name = "panelContainer"
        Me.panelContainer.Size = New System.Drawing.Size(670, 40)
        Me.panelContainer.TabIndex = 3
        '
        'lblActivityTypeNA
        '
        Me.lblActivityTypeNA.AutoSize = True
        Me.lblActivityTypeNA.Location = New System.Drawing.Point(106, 15)
        Me.lblActivityTypeNA.Name = "lblActivityTypeNA"
        Me.lblActivityTypeNA.Size = New System.Drawing.Size(109, 13)
        Me.lblActivityTypeNA.TabIndex = 2
        Me.lblActivityTypeNA.Text = "N/A due to RVF Error"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(12, 12)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(74, 15)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "Activity Type:"
        '
        'ddlActivityType
        '
        Me.ddlActivityType.DisplayStyle = Infragistics.Win.EmbeddableElementDisplayStyle.Office2007
        Me.ddlActivityType.DropDownStyle = Infragistics.Win.DropDownStyle.DropDown
        Me.ddlActivityType.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ddlActivityType.Location = New System.Drawing.Point(99, 9)
        Me.ddlActivityType.Name = "ddlActivityType"
        Me.ddlActivityType.Size = New System.Drawing.Size(338, 23)
        Me.ddlActivityType.TabIndex = 0
        '
        'ultraToolTipManager
        '
        Me.ultraToolTipManager.ContainingControl = Me
        '
        'TabInspection
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(678, 403)
        MyBase.Name = "TabInspection"
        Me.helpProvider.SetShowHelp(Me, True)
        Me.Text = "TabInspection"
        Me.BaseFormMenu_Fill_Panel.ClientArea.ResumeLayout(False)
        Me.BaseFormMenu_Fill_Panel.ResumeLayout(False)
        CType(Me.ToolBarManager, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.grid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.panelContainer.ClientArea.ResumeLayout(False)
        Me.panelContainer.ClientArea.PerformLayout()
        Me.panelContainer.ResumeLayout(False)
        CType(Me.ddlActivityType, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents grid As Infragistics.Win.UltraWinGrid.UltraGrid
    Friend WithEvents panelContainer As Infragistics.Win.Misc.UltraPanel
    Friend WithEvents lblActivityTypeNA As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents ddlActivityType As Infragistics.Win.UltraWinEditors.UltraComboEditor
    Friend WithEvents toolTip As System.Windows.Forms.ToolTip
    Friend WithEvents ultraToolTipManager As Infragistics.Win.UltraWinToolTip.UltraToolTipManager
End Class
End Namespace
