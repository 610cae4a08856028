Partial Class SignSubmit
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Friend WithEvents statusStrip As Infragistics.Win.UltraWinStatusBar.UltraStatusBar
    Friend WithEvents cmbFacility As Infragistics.Win.UltraWinGrid.UltraCombo
    Friend WithEvents lblFacilityCode As System.Windows.Forms.Label
    Friend WithEvents txtUsername As System.Windows.Forms.TextBox
    Friend WithEvents lblUsername As System.Windows.Forms.Label
    Friend WithEvents txtPassword As System.Windows.Forms.TextBox
    Friend WithEvents lblPassword As System.Windows.Forms.Label
    Friend WithEvents chkSavePassword As System.Windows.Forms.CheckBox
    Friend WithEvents btnSubmit As System.Windows.Forms.Button
    Friend WithEvents txtUser As System.Windows.Forms.TextBox
    Friend WithEvents btnSave As System.Windows.Forms.Button
    Friend WithEvents toolTip As System.Windows.Forms.ToolTip

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim UltraStatusPanel1 As Infragistics.Win.UltraWinStatusBar.UltraStatusPanel = New Infragistics.Win.UltraWinStatusBar.UltraStatusPanel
        Dim UltraStatusPanel2 As Infragistics.Win.UltraWinStatusBar.UltraStatusPanel = New Infragistics.Win.UltraWinStatusBar.UltraStatusPanel
        Dim UltraCombo1_DisplayLayout_Appearance As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim UltraCombo1_DisplayLayout_GroupByBox_Appearance As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim UltraCombo1_DisplayLayout_GroupByBox_BandLabelAppearance As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim UltraCombo1_DisplayLayout_GroupByBox_PromptAppearance As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim UltraCombo1_DisplayLayout_Override_ActiveCellAppearance As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim UltraCombo1_DisplayLayout_Override_ActiveRowAppearance As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim UltraCombo1_DisplayLayout_Override_CardAreaAppearance As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim UltraCombo1_DisplayLayout_Override_CellAppearance As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim UltraCombo1_DisplayLayout_Override_GroupByRowAppearance As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim UltraCombo1_DisplayLayout_Override_HeaderAppearance As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim UltraCombo1_DisplayLayout_Override_RowAppearance As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim UltraCombo1_DisplayLayout_Override_TemplateAddRowAppearance As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Me.lblUsername = New System.Windows.Forms.Label
        Me.txtPassword = New System.Windows.Forms.TextBox
        Me.lblPassword = New System.Windows.Forms.Label
        Me.chkSavePassword = New System.Windows.Forms.CheckBox
        Me.btnSubmit = New System.Windows.Forms.Button
        Me.txtUser = New System.Windows.Forms.TextBox
        Me.toolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.btnSave = New System.Windows.Forms.Button
        Me.lblSubmitURL = New System.Windows.Forms.Label
        Me.cmbSubmitURL = New System.Windows.Forms.ComboBox
        Me.BackgroundWorker1 = New System.ComponentModel.BackgroundWorker
        Me.statusStrip = New Infragistics.Win.UltraWinStatusBar.UltraStatusBar
        Me.cmbFacility = New Infragistics.Win.UltraWinGrid.UltraCombo
        Me.lblFacilityCode = New System.Windows.Forms.Label
        CType(Me.statusStrip, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cmbFacility, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lblUsername
        '
        Me.lblUsername.AutoSize = True
        Me.lblUsername.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblUsername.Location = New System.Drawing.Point(43, 15)
        Me.lblUsername.Name = "lblUsername"
        Me.lblUsername.Size = New System.Drawing.Size(88, 18)
        Me.lblUsername.TabIndex = 0
        Me.lblUsername.Text = Global.My.Resources.Resources.UserName
        '
        'txtPassword
        '
        Me.txtPassword.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtPassword.Location = New System.Drawing.Point(137, 49)
        Me.txtPassword.Name = "txtPassword"
        Me.txtPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtPassword.Size = New System.Drawing.Size(382, 24)
        Me.txtPassword.TabIndex = 2
        Me.toolTip.SetToolTip(Me.txtPassword, Global.My.Resources.Resources.EnterPasswordForSubmitter)
        '
        'lblPassword
        '
        Me.lblPassword.AutoSize = True
        Me.lblPassword.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblPassword.Location = New System.Drawing.Point(52, 53)
        Me.lblPassword.Name = "lblPassword"
        Me.lblPassword.Size = New System.Drawing.Size(79, 18)
        Me.lblPassword.TabIndex = 0
        Me.lblPassword.Text = Global.My.Resources.Resources.Password
        '
        'chkSavePassword
        '
        Me.chkSavePassword.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkSavePassword.Location = New System.Drawing.Point(22, 184)
        Me.chkSavePassword.Name = "chkSavePassword"
        Me.chkSavePassword.Size = New System.Drawing.Size(134, 23)
        Me.chkSavePassword.TabIndex = 6
        Me.chkSavePassword.Text = Global.My.Resources.Resources.SavePassword
        '
        'btnSubmit
        '
        Me.btnSubmit.Font = New System.Drawing.Font("Tahoma", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnSubmit.Location = New System.Drawing.Point(444, 172)
        Me.btnSubmit.Name = "btnSubmit"
        Me.btnSubmit.Size = New System.Drawing.Size(75, 35)
        Me.btnSubmit.TabIndex = 8
        Me.btnSubmit.Text = Global.My.Resources.Resources.Submit
        '
        'txtUser
        '
        Me.txtUser.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtUser.Location = New System.Drawing.Point(137, 12)
        Me.txtUser.Name = "txtUser"
        Me.txtUser.Size = New System.Drawing.Size(382, 24)
        Me.txtUser.TabIndex = 1
        Me.toolTip.SetToolTip(Me.txtUser, Global.My.Resources.Resources.EnterPasswordForSubmitterAcct)
        '
        'btnSave
        '
        Me.btnSave.Font = New System.Drawing.Font("Tahoma", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnSave.Location = New System.Drawing.Point(363, 172)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(75, 35)
        Me.btnSave.TabIndex = 7
        Me.btnSave.Text = Global.My.Resources.Resources.Save
        Me.toolTip.SetToolTip(Me.btnSave, Global.My.Resources.Resources.ClickToSaveEdd)
        '
        'lblSubmitURL
        '
        Me.lblSubmitURL.AutoSize = True
        Me.lblSubmitURL.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSubmitURL.Location = New System.Drawing.Point(6, 130)
        Me.lblSubmitURL.Name = "lblSubmitURL"
        Me.lblSubmitURL.Size = New System.Drawing.Size(125, 18)
        Me.lblSubmitURL.TabIndex = 0
        Me.lblSubmitURL.Text = Global.My.Resources.Resources.UploadUrlFtp
        '
        'cmbSubmitURL
        '
        Me.cmbSubmitURL.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbSubmitURL.FormattingEnabled = True
        Me.cmbSubmitURL.Location = New System.Drawing.Point(137, 127)
        Me.cmbSubmitURL.Name = "cmbSubmitURL"
        Me.cmbSubmitURL.Size = New System.Drawing.Size(382, 26)
        Me.cmbSubmitURL.TabIndex = 5
        '
        'BackgroundWorker1
        '
        Me.BackgroundWorker1.WorkerReportsProgress = True
        Me.BackgroundWorker1.WorkerSupportsCancellation = True
        '
        'statusStrip
        '
        Me.statusStrip.Location = New System.Drawing.Point(0, 226)
        Me.statusStrip.Name = "statusStrip"
        UltraStatusPanel1.Key = "statusText"
        UltraStatusPanel1.Width = 350
        UltraStatusPanel2.Key = "progressBar"
        UltraStatusPanel2.Style = Infragistics.Win.UltraWinStatusBar.PanelStyle.Progress
        Me.statusStrip.Panels.AddRange(New Infragistics.Win.UltraWinStatusBar.UltraStatusPanel() {UltraStatusPanel1, UltraStatusPanel2})
        Me.statusStrip.Size = New System.Drawing.Size(531, 23)
        Me.statusStrip.TabIndex = 0
        '
        'cmbFacility
        '
        UltraCombo1_DisplayLayout_Appearance.BackColor = System.Drawing.SystemColors.Window
        UltraCombo1_DisplayLayout_Appearance.BorderColor = System.Drawing.SystemColors.InactiveCaption
        Me.cmbFacility.DisplayLayout.Appearance = UltraCombo1_DisplayLayout_Appearance
        Me.cmbFacility.DisplayLayout.AutoFitStyle = Infragistics.Win.UltraWinGrid.AutoFitStyle.ExtendLastColumn
        Me.cmbFacility.DisplayLayout.BorderStyle = Infragistics.Win.UIElementBorderStyle.Solid
        Me.cmbFacility.DisplayLayout.CaptionVisible = Infragistics.Win.DefaultableBoolean.[True]
        UltraCombo1_DisplayLayout_GroupByBox_Appearance.BackColor = System.Drawing.SystemColors.ActiveBorder
        UltraCombo1_DisplayLayout_GroupByBox_Appearance.BackColor2 = System.Drawing.SystemColors.ControlDark
        UltraCombo1_DisplayLayout_GroupByBox_Appearance.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical
        UltraCombo1_DisplayLayout_GroupByBox_Appearance.BorderColor = System.Drawing.SystemColors.Window
        Me.cmbFacility.DisplayLayout.GroupByBox.Appearance = UltraCombo1_DisplayLayout_GroupByBox_Appearance
        UltraCombo1_DisplayLayout_GroupByBox_BandLabelAppearance.ForeColor = System.Drawing.SystemColors.GrayText
        Me.cmbFacility.DisplayLayout.GroupByBox.BandLabelAppearance = UltraCombo1_DisplayLayout_GroupByBox_BandLabelAppearance
        Me.cmbFacility.DisplayLayout.GroupByBox.BorderStyle = Infragistics.Win.UIElementBorderStyle.Solid
        UltraCombo1_DisplayLayout_GroupByBox_PromptAppearance.BackColor = System.Drawing.SystemColors.ControlLightLight
        UltraCombo1_DisplayLayout_GroupByBox_PromptAppearance.BackColor2 = System.Drawing.SystemColors.Control
        UltraCombo1_DisplayLayout_GroupByBox_PromptAppearance.BackGradientStyle = Infragistics.Win.GradientStyle.Horizontal
        UltraCombo1_DisplayLayout_GroupByBox_PromptAppearance.ForeColor = System.Drawing.SystemColors.GrayText
        Me.cmbFacility.DisplayLayout.GroupByBox.PromptAppearance = UltraCombo1_DisplayLayout_GroupByBox_PromptAppearance
        Me.cmbFacility.DisplayLayout.MaxColScrollRegions = 1
        Me.cmbFacility.DisplayLayout.MaxRowScrollRegions = 1
        UltraCombo1_DisplayLayout_Override_ActiveCellAppearance.BackColor = System.Drawing.SystemColors.Window
        UltraCombo1_DisplayLayout_Override_ActiveCellAppearance.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmbFacility.DisplayLayout.Override.ActiveCellAppearance = UltraCombo1_DisplayLayout_Override_ActiveCellAppearance
        UltraCombo1_DisplayLayout_Override_ActiveRowAppearance.BackColor = System.Drawing.SystemColors.Highlight
        UltraCombo1_DisplayLayout_Override_ActiveRowAppearance.ForeColor = System.Drawing.SystemColors.HighlightText
        Me.cmbFacility.DisplayLayout.Override.ActiveRowAppearance = UltraCombo1_DisplayLayout_Override_ActiveRowAppearance
        Me.cmbFacility.DisplayLayout.Override.BorderStyleCell = Infragistics.Win.UIElementBorderStyle.Dotted
        Me.cmbFacility.DisplayLayout.Override.BorderStyleRow = Infragistics.Win.UIElementBorderStyle.Dotted
        UltraCombo1_DisplayLayout_Override_CardAreaAppearance.BackColor = System.Drawing.SystemColors.Window
        Me.cmbFacility.DisplayLayout.Override.CardAreaAppearance = UltraCombo1_DisplayLayout_Override_CardAreaAppearance
        UltraCombo1_DisplayLayout_Override_CellAppearance.BorderColor = System.Drawing.Color.Silver
        UltraCombo1_DisplayLayout_Override_CellAppearance.TextTrimming = Infragistics.Win.TextTrimming.EllipsisCharacter
        Me.cmbFacility.DisplayLayout.Override.CellAppearance = UltraCombo1_DisplayLayout_Override_CellAppearance
        Me.cmbFacility.DisplayLayout.Override.CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.EditAndSelectText
        Me.cmbFacility.DisplayLayout.Override.CellPadding = 0
        UltraCombo1_DisplayLayout_Override_GroupByRowAppearance.BackColor = System.Drawing.SystemColors.Control
        UltraCombo1_DisplayLayout_Override_GroupByRowAppearance.BackColor2 = System.Drawing.SystemColors.ControlDark
        UltraCombo1_DisplayLayout_Override_GroupByRowAppearance.BackGradientAlignment = Infragistics.Win.GradientAlignment.Element
        UltraCombo1_DisplayLayout_Override_GroupByRowAppearance.BackGradientStyle = Infragistics.Win.GradientStyle.Horizontal
        UltraCombo1_DisplayLayout_Override_GroupByRowAppearance.BorderColor = System.Drawing.SystemColors.Window
        Me.cmbFacility.DisplayLayout.Override.GroupByRowAppearance = UltraCombo1_DisplayLayout_Override_GroupByRowAppearance
        UltraCombo1_DisplayLayout_Override_HeaderAppearance.TextHAlignAsString = "Left"
        Me.cmbFacility.DisplayLayout.Override.HeaderAppearance = UltraCombo1_DisplayLayout_Override_HeaderAppearance
        Me.cmbFacility.DisplayLayout.Override.HeaderClickAction = Infragistics.Win.UltraWinGrid.HeaderClickAction.SortMulti
        Me.cmbFacility.DisplayLayout.Override.HeaderStyle = Infragistics.Win.HeaderStyle.WindowsXPCommand
        UltraCombo1_DisplayLayout_Override_RowAppearance.BackColor = System.Drawing.SystemColors.Window
        UltraCombo1_DisplayLayout_Override_RowAppearance.BorderColor = System.Drawing.Color.Silver
        Me.cmbFacility.DisplayLayout.Override.RowAppearance = UltraCombo1_DisplayLayout_Override_RowAppearance
        Me.cmbFacility.DisplayLayout.Override.RowSelectors = Infragistics.Win.DefaultableBoolean.[False]
        UltraCombo1_DisplayLayout_Override_TemplateAddRowAppearance.BackColor = System.Drawing.SystemColors.ControlLight
        Me.cmbFacility.DisplayLayout.Override.TemplateAddRowAppearance = UltraCombo1_DisplayLayout_Override_TemplateAddRowAppearance
        Me.cmbFacility.DisplayLayout.Override.TipStyleCell = Infragistics.Win.UltraWinGrid.TipStyle.Show
        Me.cmbFacility.DisplayLayout.ScrollBounds = Infragistics.Win.UltraWinGrid.ScrollBounds.ScrollToLastItem
        Me.cmbFacility.DisplayLayout.ScrollStyle = Infragistics.Win.UltraWinGrid.ScrollStyle.Immediate
        Me.cmbFacility.DisplayLayout.ViewStyleBand = Infragistics.Win.UltraWinGrid.ViewStyleBand.OutlookGroupBy
        Me.cmbFacility.Font = New System.Drawing.Font("Tahoma", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbFacility.Location = New System.Drawing.Point(137, 86)
        Me.cmbFacility.Name = "cmbFacility"
        Me.cmbFacility.Size = New System.Drawing.Size(382, 28)
        Me.cmbFacility.TabIndex = 15
        '
        'lblFacilityCode
        '
        Me.lblFacilityCode.AutoSize = True
        Me.lblFacilityCode.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblFacilityCode.Location = New System.Drawing.Point(74, 86)
        Me.lblFacilityCode.Name = "lblFacilityCode"
        Me.lblFacilityCode.Size = New System.Drawing.Size(57, 18)
        Me.lblFacilityCode.TabIndex = 14
        Me.lblFacilityCode.Text = Global.My.Resources.Resources.Facility
        '
        'SignSubmit
        '
        Me.AcceptButton = Me.btnSubmit
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 14)
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(531, 249)
        Me.Controls.Add(Me.cmbFacility)
        Me.Controls.Add(Me.lblFacilityCode)
        Me.Controls.Add(Me.statusStrip)
        Me.Controls.Add(Me.cmbSubmitURL)
        Me.Controls.Add(Me.lblSubmitURL)
        Me.Controls.Add(Me.btnSave)
        Me.Controls.Add(Me.btnSubmit)
        Me.Controls.Add(Me.chkSavePassword)
        Me.Controls.Add(Me.txtPassword)
        Me.Controls.Add(Me.lblUsername)
        Me.Controls.Add(Me.txtUser)
        Me.Controls.Add(Me.lblPassword)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "SignSubmit"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = Global.My.Resources.Resources.SignAndSubmit
        CType(Me.statusStrip, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cmbFacility, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblSubmitURL As System.Windows.Forms.Label
    Friend WithEvents BackgroundWorker1 As System.ComponentModel.BackgroundWorker
    Friend WithEvents cmbSubmitURL As System.Windows.Forms.ComboBox
End Class
