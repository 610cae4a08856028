<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ucWellConstruction
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ucWellConstruction))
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
        Dim Appearance13 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance14 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance15 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance16 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance17 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance18 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance19 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance20 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance21 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance22 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance23 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance24 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance25 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance26 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance27 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance28 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance29 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance30 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance31 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance32 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance33 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance34 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance35 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance36 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance37 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance38 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance39 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance40 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance41 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance42 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Me.txtTopOfGrout = New Infragistics.Win.UltraWinEditors.UltraTextEditor()
        Me.txtSolidWellRiserTop = New Infragistics.Win.UltraWinEditors.UltraTextEditor()
        Me.txtTopOfSeal = New Infragistics.Win.UltraWinEditors.UltraTextEditor()
        Me.txtTopOfFilterPack = New Infragistics.Win.UltraWinEditors.UltraTextEditor()
        Me.txtTopOfScreen = New Infragistics.Win.UltraWinEditors.UltraTextEditor()
        Me.txtBottomOfScreen = New Infragistics.Win.UltraWinEditors.UltraTextEditor()
        Me.txtBottomOfFilterPack = New Infragistics.Win.UltraWinEditors.UltraTextEditor()
        Me.txtBottomOfBoring = New Infragistics.Win.UltraWinEditors.UltraTextEditor()
        Me.cbSolidWellRiserType = New Infragistics.Win.UltraWinEditors.UltraComboEditor()
        Me.cbGroutType = New Infragistics.Win.UltraWinEditors.UltraComboEditor()
        Me.cbSealType = New Infragistics.Win.UltraWinEditors.UltraComboEditor()
        Me.cbFilterType = New Infragistics.Win.UltraWinEditors.UltraComboEditor()
        Me.cbBottomCapType = New Infragistics.Win.UltraWinEditors.UltraComboEditor()
        Me.cbProtectiveCoverType = New Infragistics.Win.UltraWinEditors.UltraComboEditor()
        Me.cbTopCapType = New Infragistics.Win.UltraWinEditors.UltraComboEditor()
        Me.cbScreenType = New Infragistics.Win.UltraWinEditors.UltraComboEditor()
        Me.txtComments = New Infragistics.Win.UltraWinEditors.UltraTextEditor()
        Me.txtTopOfBedrock = New Infragistics.Win.UltraWinEditors.UltraTextEditor()
        Me.txtBottomPipe = New Infragistics.Win.UltraWinEditors.UltraTextEditor()
        Me.cbTopOfCoverUnit = New Infragistics.Win.UltraWinEditors.UltraComboEditor()
        Me.cbSolidWellRiserTopUnit = New Infragistics.Win.UltraWinEditors.UltraComboEditor()
        Me.cbTopOfGroutUnit = New Infragistics.Win.UltraWinEditors.UltraComboEditor()
        Me.cbTopOfBedrockUnit = New Infragistics.Win.UltraWinEditors.UltraComboEditor()
        Me.cbTopOfSealUnit = New Infragistics.Win.UltraWinEditors.UltraComboEditor()
        Me.cbTopOfFilterPackUnit = New Infragistics.Win.UltraWinEditors.UltraComboEditor()
        Me.cbTopOfScreenUnit = New Infragistics.Win.UltraWinEditors.UltraComboEditor()
        Me.cbBottomOfScreenUnit = New Infragistics.Win.UltraWinEditors.UltraComboEditor()
        Me.cbBottomPipeUnit = New Infragistics.Win.UltraWinEditors.UltraComboEditor()
        Me.cbBottomOfFilterPackUnit = New Infragistics.Win.UltraWinEditors.UltraComboEditor()
        Me.cbBottomOfBoringUnit = New Infragistics.Win.UltraWinEditors.UltraComboEditor()
        Me.cbBoreholeDiameterUnit = New Infragistics.Win.UltraWinEditors.UltraComboEditor()
        Me.cbSolidWellRiserDiameterUnit = New Infragistics.Win.UltraWinEditors.UltraComboEditor()
        Me.cbScreenDiameterUnit = New Infragistics.Win.UltraWinEditors.UltraComboEditor()
        Me.cbDefaultUnitDepth = New Infragistics.Win.UltraWinEditors.UltraComboEditor()
        Me.cbDefaultUnitDiameter = New Infragistics.Win.UltraWinEditors.UltraComboEditor()
        Me.cbScreenSlotSizeUnit = New Infragistics.Win.UltraWinEditors.UltraComboEditor()
        Me.cbSlotType = New Infragistics.Win.UltraWinEditors.UltraComboEditor()
        Me.ulabMainForm = New Infragistics.Win.Misc.UltraLabel()
        Me.ulabDefaultUnits = New Infragistics.Win.Misc.UltraLabel()
        Me.ulabDepth = New Infragistics.Win.Misc.UltraLabel()
        Me.ulabDiameter = New Infragistics.Win.Misc.UltraLabel()
        Me.ulabTopProCover = New Infragistics.Win.Misc.UltraLabel()
        Me.ulabTopWellRiser = New Infragistics.Win.Misc.UltraLabel()
        Me.ulabProtectiveCover = New Infragistics.Win.Misc.UltraLabel()
        Me.ulabType1 = New Infragistics.Win.Misc.UltraLabel()
        Me.ulabWellCap = New Infragistics.Win.Misc.UltraLabel()
        Me.ulabType2 = New Infragistics.Win.Misc.UltraLabel()
        Me.ulabTopFill = New Infragistics.Win.Misc.UltraLabel()
        Me.ulabTopBedrock = New Infragistics.Win.Misc.UltraLabel()
        Me.ulabBorehole = New Infragistics.Win.Misc.UltraLabel()
        Me.ulabWellRiser = New Infragistics.Win.Misc.UltraLabel()
        Me.ulabType3 = New Infragistics.Win.Misc.UltraLabel()
        Me.ulabDiameter2 = New Infragistics.Win.Misc.UltraLabel()
        Me.ulabTopSeal = New Infragistics.Win.Misc.UltraLabel()
        Me.ulabTopFilter = New Infragistics.Win.Misc.UltraLabel()
        Me.ulabTopScreen = New Infragistics.Win.Misc.UltraLabel()
        Me.ulabType4 = New Infragistics.Win.Misc.UltraLabel()
        Me.ulabType5 = New Infragistics.Win.Misc.UltraLabel()
        Me.ulabType6 = New Infragistics.Win.Misc.UltraLabel()
        Me.ulabFill = New Infragistics.Win.Misc.UltraLabel()
        Me.ulabSeal = New Infragistics.Win.Misc.UltraLabel()
        Me.ulabFilterPack = New Infragistics.Win.Misc.UltraLabel()
        Me.ulabScreen = New Infragistics.Win.Misc.UltraLabel()
        Me.ulabType7 = New Infragistics.Win.Misc.UltraLabel()
        Me.ulabSlotSize = New Infragistics.Win.Misc.UltraLabel()
        Me.ulabSlotType = New Infragistics.Win.Misc.UltraLabel()
        Me.ulabDiameter3 = New Infragistics.Win.Misc.UltraLabel()
        Me.ulabType8 = New Infragistics.Win.Misc.UltraLabel()
        Me.ulabEndCap = New Infragistics.Win.Misc.UltraLabel()
        Me.ulabBaseFilter = New Infragistics.Win.Misc.UltraLabel()
        Me.ulabBaseSump = New Infragistics.Win.Misc.UltraLabel()
        Me.ulabBaseScreen = New Infragistics.Win.Misc.UltraLabel()
        Me.ulabTotalDepth = New Infragistics.Win.Misc.UltraLabel()
        Me.ulabRemarks = New Infragistics.Win.Misc.UltraLabel()
        Me.ulabDiameter1 = New Infragistics.Win.Misc.UltraLabel()
        Me.txtTopOfCover = New Infragistics.Win.UltraWinEditors.UltraTextEditor()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.cbSumpType = New Infragistics.Win.UltraWinEditors.UltraComboEditor()
        Me.ulabType17 = New Infragistics.Win.Misc.UltraLabel()
        Me.ulabSump = New Infragistics.Win.Misc.UltraLabel()
        Me.UltraLabel1 = New Infragistics.Win.Misc.UltraLabel()
        Me.cbBaseBackfill = New Infragistics.Win.UltraWinEditors.UltraComboEditor()
        Me.txtScreenSlotSize = New Infragistics.Win.UltraWinEditors.UltraTextEditor()
        Me.txtBoreholeDiameter = New Infragistics.Win.UltraWinEditors.UltraTextEditor()
        Me.txtSolidWellRiserDiameter = New Infragistics.Win.UltraWinEditors.UltraTextEditor()
        Me.txtScreenDiameter = New Infragistics.Win.UltraWinEditors.UltraTextEditor()
        Me.cbSysLocCode = New Infragistics.Win.Misc.UltraLabel()
        CType(Me.txtTopOfGrout, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtSolidWellRiserTop, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtTopOfSeal, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtTopOfFilterPack, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtTopOfScreen, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtBottomOfScreen, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtBottomOfFilterPack, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtBottomOfBoring, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cbSolidWellRiserType, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cbGroutType, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cbSealType, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cbFilterType, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cbBottomCapType, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cbProtectiveCoverType, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cbTopCapType, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cbScreenType, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtComments, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtTopOfBedrock, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtBottomPipe, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cbTopOfCoverUnit, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cbSolidWellRiserTopUnit, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cbTopOfGroutUnit, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cbTopOfBedrockUnit, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cbTopOfSealUnit, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cbTopOfFilterPackUnit, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cbTopOfScreenUnit, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cbBottomOfScreenUnit, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cbBottomPipeUnit, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cbBottomOfFilterPackUnit, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cbBottomOfBoringUnit, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cbBoreholeDiameterUnit, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cbSolidWellRiserDiameterUnit, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cbScreenDiameterUnit, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cbDefaultUnitDepth, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cbDefaultUnitDiameter, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cbScreenSlotSizeUnit, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cbSlotType, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtTopOfCover, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel1.SuspendLayout()
        CType(Me.cbSumpType, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cbBaseBackfill, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtScreenSlotSize, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtBoreholeDiameter, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtSolidWellRiserDiameter, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtScreenDiameter, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'txtTopOfGrout
        '
        resources.ApplyResources(Me.txtTopOfGrout, "txtTopOfGrout")
        Me.txtTopOfGrout.Name = "txtTopOfGrout"
        '
        'txtSolidWellRiserTop
        '
        resources.ApplyResources(Me.txtSolidWellRiserTop, "txtSolidWellRiserTop")
        Me.txtSolidWellRiserTop.Name = "txtSolidWellRiserTop"
        '
        'txtTopOfSeal
        '
        resources.ApplyResources(Me.txtTopOfSeal, "txtTopOfSeal")
        Me.txtTopOfSeal.Name = "txtTopOfSeal"
        '
        'txtTopOfFilterPack
        '
        resources.ApplyResources(Me.txtTopOfFilterPack, "txtTopOfFilterPack")
        Me.txtTopOfFilterPack.Name = "txtTopOfFilterPack"
        '
        'txtTopOfScreen
        '
        resources.ApplyResources(Me.txtTopOfScreen, "txtTopOfScreen")
        Me.txtTopOfScreen.Name = "txtTopOfScreen"
        '
        'txtBottomOfScreen
        '
        resources.ApplyResources(Me.txtBottomOfScreen, "txtBottomOfScreen")
        Me.txtBottomOfScreen.Name = "txtBottomOfScreen"
        '
        'txtBottomOfFilterPack
        '
        resources.ApplyResources(Me.txtBottomOfFilterPack, "txtBottomOfFilterPack")
        Me.txtBottomOfFilterPack.Name = "txtBottomOfFilterPack"
        '
        'txtBottomOfBoring
        '
        resources.ApplyResources(Me.txtBottomOfBoring, "txtBottomOfBoring")
        Me.txtBottomOfBoring.Name = "txtBottomOfBoring"
        '
        'cbSolidWellRiserType
        '
        resources.ApplyResources(Me.cbSolidWellRiserType, "cbSolidWellRiserType")
        Me.cbSolidWellRiserType.Name = "cbSolidWellRiserType"
        '
        'cbGroutType
        '
        resources.ApplyResources(Me.cbGroutType, "cbGroutType")
        Me.cbGroutType.Name = "cbGroutType"
        '
        'cbSealType
        '
        resources.ApplyResources(Me.cbSealType, "cbSealType")
        Me.cbSealType.Name = "cbSealType"
        '
        'cbFilterType
        '
        resources.ApplyResources(Me.cbFilterType, "cbFilterType")
        Me.cbFilterType.Name = "cbFilterType"
        '
        'cbBottomCapType
        '
        resources.ApplyResources(Me.cbBottomCapType, "cbBottomCapType")
        Me.cbBottomCapType.Name = "cbBottomCapType"
        '
        'cbProtectiveCoverType
        '
        resources.ApplyResources(Me.cbProtectiveCoverType, "cbProtectiveCoverType")
        Me.cbProtectiveCoverType.Name = "cbProtectiveCoverType"
        '
        'cbTopCapType
        '
        resources.ApplyResources(Me.cbTopCapType, "cbTopCapType")
        Me.cbTopCapType.Name = "cbTopCapType"
        '
        'cbScreenType
        '
        resources.ApplyResources(Me.cbScreenType, "cbScreenType")
        Me.cbScreenType.Name = "cbScreenType"
        '
        'txtComments
        '
        resources.ApplyResources(Me.txtComments, "txtComments")
        Me.txtComments.Name = "txtComments"
        '
        'txtTopOfBedrock
        '
        resources.ApplyResources(Me.txtTopOfBedrock, "txtTopOfBedrock")
        Me.txtTopOfBedrock.Name = "txtTopOfBedrock"
        '
        'txtBottomPipe
        '
        resources.ApplyResources(Me.txtBottomPipe, "txtBottomPipe")
        Me.txtBottomPipe.Name = "txtBottomPipe"
        '
        'cbTopOfCoverUnit
        '
        resources.ApplyResources(Me.cbTopOfCoverUnit, "cbTopOfCoverUnit")
        Me.cbTopOfCoverUnit.Name = "cbTopOfCoverUnit"
        '
        'cbSolidWellRiserTopUnit
        '
        resources.ApplyResources(Me.cbSolidWellRiserTopUnit, "cbSolidWellRiserTopUnit")
        Me.cbSolidWellRiserTopUnit.Name = "cbSolidWellRiserTopUnit"
        '
        'cbTopOfGroutUnit
        '
        resources.ApplyResources(Me.cbTopOfGroutUnit, "cbTopOfGroutUnit")
        Me.cbTopOfGroutUnit.Name = "cbTopOfGroutUnit"
        '
        'cbTopOfBedrockUnit
        '
        resources.ApplyResources(Me.cbTopOfBedrockUnit, "cbTopOfBedrockUnit")
        Me.cbTopOfBedrockUnit.Name = "cbTopOfBedrockUnit"
        '
        'cbTopOfSealUnit
        '
        resources.ApplyResources(Me.cbTopOfSealUnit, "cbTopOfSealUnit")
        Me.cbTopOfSealUnit.Name = "cbTopOfSealUnit"
        '
        'cbTopOfFilterPackUnit
        '
        resources.ApplyResources(Me.cbTopOfFilterPackUnit, "cbTopOfFilterPackUnit")
        Me.cbTopOfFilterPackUnit.Name = "cbTopOfFilterPackUnit"
        '
        'cbTopOfScreenUnit
        '
        resources.ApplyResources(Me.cbTopOfScreenUnit, "cbTopOfScreenUnit")
        Me.cbTopOfScreenUnit.Name = "cbTopOfScreenUnit"
        '
        'cbBottomOfScreenUnit
        '
        resources.ApplyResources(Me.cbBottomOfScreenUnit, "cbBottomOfScreenUnit")
        Me.cbBottomOfScreenUnit.Name = "cbBottomOfScreenUnit"
        '
        'cbBottomPipeUnit
        '
        resources.ApplyResources(Me.cbBottomPipeUnit, "cbBottomPipeUnit")
        Me.cbBottomPipeUnit.Name = "cbBottomPipeUnit"
        '
        'cbBottomOfFilterPackUnit
        '
        resources.ApplyResources(Me.cbBottomOfFilterPackUnit, "cbBottomOfFilterPackUnit")
        Me.cbBottomOfFilterPackUnit.Name = "cbBottomOfFilterPackUnit"
        '
        'cbBottomOfBoringUnit
        '
        resources.ApplyResources(Me.cbBottomOfBoringUnit, "cbBottomOfBoringUnit")
        Me.cbBottomOfBoringUnit.Name = "cbBottomOfBoringUnit"
        '
        'cbBoreholeDiameterUnit
        '
        resources.ApplyResources(Me.cbBoreholeDiameterUnit, "cbBoreholeDiameterUnit")
        Me.cbBoreholeDiameterUnit.Name = "cbBoreholeDiameterUnit"
        '
        'cbSolidWellRiserDiameterUnit
        '
        resources.ApplyResources(Me.cbSolidWellRiserDiameterUnit, "cbSolidWellRiserDiameterUnit")
        Me.cbSolidWellRiserDiameterUnit.Name = "cbSolidWellRiserDiameterUnit"
        '
        'cbScreenDiameterUnit
        '
        resources.ApplyResources(Me.cbScreenDiameterUnit, "cbScreenDiameterUnit")
        Me.cbScreenDiameterUnit.Name = "cbScreenDiameterUnit"
        '
        'cbDefaultUnitDepth
        '
        Me.cbDefaultUnitDepth.DropDownStyle = Infragistics.Win.DropDownStyle.DropDownList
        resources.ApplyResources(Me.cbDefaultUnitDepth, "cbDefaultUnitDepth")
        Me.cbDefaultUnitDepth.Name = "cbDefaultUnitDepth"
        '
        'cbDefaultUnitDiameter
        '
        Me.cbDefaultUnitDiameter.DropDownStyle = Infragistics.Win.DropDownStyle.DropDownList
        resources.ApplyResources(Me.cbDefaultUnitDiameter, "cbDefaultUnitDiameter")
        Me.cbDefaultUnitDiameter.Name = "cbDefaultUnitDiameter"
        '
        'cbScreenSlotSizeUnit
        '
        resources.ApplyResources(Me.cbScreenSlotSizeUnit, "cbScreenSlotSizeUnit")
        Me.cbScreenSlotSizeUnit.Name = "cbScreenSlotSizeUnit"
        '
        'cbSlotType
        '
        resources.ApplyResources(Me.cbSlotType, "cbSlotType")
        Me.cbSlotType.Name = "cbSlotType"
        '
        'ulabMainForm
        '
        Appearance1.BackColor = System.Drawing.Color.White
        Appearance1.FontData.BoldAsString = resources.GetString("resource.BoldAsString")
        Appearance1.FontData.SizeInPoints = CType(resources.GetObject("resource.SizeInPoints"), Single)
        Me.ulabMainForm.Appearance = Appearance1
        resources.ApplyResources(Me.ulabMainForm, "ulabMainForm")
        Me.ulabMainForm.Name = "ulabMainForm"
        Me.ulabMainForm.UseOsThemes = Infragistics.Win.DefaultableBoolean.[False]
        '
        'ulabDefaultUnits
        '
        Appearance2.BackColor = System.Drawing.Color.White
        Appearance2.FontData.BoldAsString = resources.GetString("resource.BoldAsString1")
        Appearance2.FontData.SizeInPoints = CType(resources.GetObject("resource.SizeInPoints1"), Single)
        Me.ulabDefaultUnits.Appearance = Appearance2
        resources.ApplyResources(Me.ulabDefaultUnits, "ulabDefaultUnits")
        Me.ulabDefaultUnits.Name = "ulabDefaultUnits"
        Me.ulabDefaultUnits.UseOsThemes = Infragistics.Win.DefaultableBoolean.[False]
        '
        'ulabDepth
        '
        Appearance3.BackColor = System.Drawing.Color.White
        Appearance3.FontData.BoldAsString = resources.GetString("resource.BoldAsString2")
        Appearance3.FontData.SizeInPoints = CType(resources.GetObject("resource.SizeInPoints2"), Single)
        resources.ApplyResources(Appearance3, "Appearance3")
        Me.ulabDepth.Appearance = Appearance3
        resources.ApplyResources(Me.ulabDepth, "ulabDepth")
        Me.ulabDepth.Name = "ulabDepth"
        Me.ulabDepth.UseOsThemes = Infragistics.Win.DefaultableBoolean.[False]
        '
        'ulabDiameter
        '
        Appearance4.BackColor = System.Drawing.Color.White
        Appearance4.FontData.BoldAsString = resources.GetString("resource.BoldAsString3")
        Appearance4.FontData.SizeInPoints = CType(resources.GetObject("resource.SizeInPoints3"), Single)
        resources.ApplyResources(Appearance4, "Appearance4")
        Me.ulabDiameter.Appearance = Appearance4
        resources.ApplyResources(Me.ulabDiameter, "ulabDiameter")
        Me.ulabDiameter.Name = "ulabDiameter"
        Me.ulabDiameter.UseOsThemes = Infragistics.Win.DefaultableBoolean.[False]
        '
        'ulabTopProCover
        '
        Appearance5.BackColor = System.Drawing.Color.White
        Appearance5.FontData.BoldAsString = resources.GetString("resource.BoldAsString4")
        Appearance5.FontData.SizeInPoints = CType(resources.GetObject("resource.SizeInPoints4"), Single)
        resources.ApplyResources(Appearance5, "Appearance5")
        Me.ulabTopProCover.Appearance = Appearance5
        resources.ApplyResources(Me.ulabTopProCover, "ulabTopProCover")
        Me.ulabTopProCover.Name = "ulabTopProCover"
        Me.ulabTopProCover.UseOsThemes = Infragistics.Win.DefaultableBoolean.[False]
        '
        'ulabTopWellRiser
        '
        Appearance6.BackColor = System.Drawing.Color.White
        Appearance6.FontData.BoldAsString = resources.GetString("resource.BoldAsString5")
        Appearance6.FontData.SizeInPoints = CType(resources.GetObject("resource.SizeInPoints5"), Single)
        resources.ApplyResources(Appearance6, "Appearance6")
        Me.ulabTopWellRiser.Appearance = Appearance6
        resources.ApplyResources(Me.ulabTopWellRiser, "ulabTopWellRiser")
        Me.ulabTopWellRiser.Name = "ulabTopWellRiser"
        Me.ulabTopWellRiser.UseOsThemes = Infragistics.Win.DefaultableBoolean.[False]
        '
        'ulabProtectiveCover
        '
        Appearance7.BackColor = System.Drawing.Color.White
        Appearance7.FontData.BoldAsString = resources.GetString("resource.BoldAsString6")
        Appearance7.FontData.SizeInPoints = CType(resources.GetObject("resource.SizeInPoints6"), Single)
        resources.ApplyResources(Appearance7, "Appearance7")
        Me.ulabProtectiveCover.Appearance = Appearance7
        resources.ApplyResources(Me.ulabProtectiveCover, "ulabProtectiveCover")
        Me.ulabProtectiveCover.Name = "ulabProtectiveCover"
        Me.ulabProtectiveCover.UseOsThemes = Infragistics.Win.DefaultableBoolean.[False]
        '
        'ulabType1
        '
        Appearance8.BackColor = System.Drawing.Color.White
        Appearance8.FontData.BoldAsString = resources.GetString("resource.BoldAsString7")
        Appearance8.FontData.SizeInPoints = CType(resources.GetObject("resource.SizeInPoints7"), Single)
        resources.ApplyResources(Appearance8, "Appearance8")
        Me.ulabType1.Appearance = Appearance8
        resources.ApplyResources(Me.ulabType1, "ulabType1")
        Me.ulabType1.Name = "ulabType1"
        Me.ulabType1.UseOsThemes = Infragistics.Win.DefaultableBoolean.[False]
        '
        'ulabWellCap
        '
        Appearance9.BackColor = System.Drawing.Color.White
        Appearance9.FontData.BoldAsString = resources.GetString("resource.BoldAsString8")
        Appearance9.FontData.SizeInPoints = CType(resources.GetObject("resource.SizeInPoints8"), Single)
        resources.ApplyResources(Appearance9, "Appearance9")
        Me.ulabWellCap.Appearance = Appearance9
        resources.ApplyResources(Me.ulabWellCap, "ulabWellCap")
        Me.ulabWellCap.Name = "ulabWellCap"
        Me.ulabWellCap.UseOsThemes = Infragistics.Win.DefaultableBoolean.[False]
        '
        'ulabType2
        '
        Appearance10.BackColor = System.Drawing.Color.White
        Appearance10.FontData.BoldAsString = resources.GetString("resource.BoldAsString9")
        Appearance10.FontData.SizeInPoints = CType(resources.GetObject("resource.SizeInPoints9"), Single)
        resources.ApplyResources(Appearance10, "Appearance10")
        Me.ulabType2.Appearance = Appearance10
        resources.ApplyResources(Me.ulabType2, "ulabType2")
        Me.ulabType2.Name = "ulabType2"
        Me.ulabType2.UseOsThemes = Infragistics.Win.DefaultableBoolean.[False]
        '
        'ulabTopFill
        '
        Appearance11.BackColor = System.Drawing.Color.White
        Appearance11.FontData.BoldAsString = resources.GetString("resource.BoldAsString10")
        Appearance11.FontData.SizeInPoints = CType(resources.GetObject("resource.SizeInPoints10"), Single)
        resources.ApplyResources(Appearance11, "Appearance11")
        Me.ulabTopFill.Appearance = Appearance11
        resources.ApplyResources(Me.ulabTopFill, "ulabTopFill")
        Me.ulabTopFill.Name = "ulabTopFill"
        Me.ulabTopFill.UseOsThemes = Infragistics.Win.DefaultableBoolean.[False]
        '
        'ulabTopBedrock
        '
        Appearance12.BackColor = System.Drawing.Color.White
        Appearance12.FontData.BoldAsString = resources.GetString("resource.BoldAsString11")
        Appearance12.FontData.SizeInPoints = CType(resources.GetObject("resource.SizeInPoints11"), Single)
        resources.ApplyResources(Appearance12, "Appearance12")
        Me.ulabTopBedrock.Appearance = Appearance12
        resources.ApplyResources(Me.ulabTopBedrock, "ulabTopBedrock")
        Me.ulabTopBedrock.Name = "ulabTopBedrock"
        Me.ulabTopBedrock.UseOsThemes = Infragistics.Win.DefaultableBoolean.[False]
        '
        'ulabBorehole
        '
        Appearance13.BackColor = System.Drawing.Color.White
        Appearance13.FontData.BoldAsString = resources.GetString("resource.BoldAsString12")
        Appearance13.FontData.SizeInPoints = CType(resources.GetObject("resource.SizeInPoints12"), Single)
        resources.ApplyResources(Appearance13, "Appearance13")
        Me.ulabBorehole.Appearance = Appearance13
        resources.ApplyResources(Me.ulabBorehole, "ulabBorehole")
        Me.ulabBorehole.Name = "ulabBorehole"
        Me.ulabBorehole.UseOsThemes = Infragistics.Win.DefaultableBoolean.[False]
        '
        'ulabWellRiser
        '
        Appearance14.BackColor = System.Drawing.Color.White
        Appearance14.FontData.BoldAsString = resources.GetString("resource.BoldAsString13")
        Appearance14.FontData.SizeInPoints = CType(resources.GetObject("resource.SizeInPoints13"), Single)
        resources.ApplyResources(Appearance14, "Appearance14")
        Me.ulabWellRiser.Appearance = Appearance14
        resources.ApplyResources(Me.ulabWellRiser, "ulabWellRiser")
        Me.ulabWellRiser.Name = "ulabWellRiser"
        Me.ulabWellRiser.UseOsThemes = Infragistics.Win.DefaultableBoolean.[False]
        '
        'ulabType3
        '
        Appearance15.BackColor = System.Drawing.Color.White
        Appearance15.FontData.BoldAsString = resources.GetString("resource.BoldAsString14")
        Appearance15.FontData.SizeInPoints = CType(resources.GetObject("resource.SizeInPoints14"), Single)
        resources.ApplyResources(Appearance15, "Appearance15")
        Me.ulabType3.Appearance = Appearance15
        resources.ApplyResources(Me.ulabType3, "ulabType3")
        Me.ulabType3.Name = "ulabType3"
        Me.ulabType3.UseOsThemes = Infragistics.Win.DefaultableBoolean.[False]
        '
        'ulabDiameter2
        '
        Appearance16.BackColor = System.Drawing.Color.White
        Appearance16.FontData.BoldAsString = resources.GetString("resource.BoldAsString15")
        Appearance16.FontData.SizeInPoints = CType(resources.GetObject("resource.SizeInPoints15"), Single)
        resources.ApplyResources(Appearance16, "Appearance16")
        Me.ulabDiameter2.Appearance = Appearance16
        resources.ApplyResources(Me.ulabDiameter2, "ulabDiameter2")
        Me.ulabDiameter2.Name = "ulabDiameter2"
        Me.ulabDiameter2.UseOsThemes = Infragistics.Win.DefaultableBoolean.[False]
        '
        'ulabTopSeal
        '
        Appearance17.BackColor = System.Drawing.Color.White
        Appearance17.FontData.BoldAsString = resources.GetString("resource.BoldAsString16")
        Appearance17.FontData.SizeInPoints = CType(resources.GetObject("resource.SizeInPoints16"), Single)
        resources.ApplyResources(Appearance17, "Appearance17")
        Me.ulabTopSeal.Appearance = Appearance17
        resources.ApplyResources(Me.ulabTopSeal, "ulabTopSeal")
        Me.ulabTopSeal.Name = "ulabTopSeal"
        Me.ulabTopSeal.UseOsThemes = Infragistics.Win.DefaultableBoolean.[False]
        '
        'ulabTopFilter
        '
        Appearance18.BackColor = System.Drawing.Color.White
        Appearance18.FontData.BoldAsString = resources.GetString("resource.BoldAsString17")
        Appearance18.FontData.SizeInPoints = CType(resources.GetObject("resource.SizeInPoints17"), Single)
        resources.ApplyResources(Appearance18, "Appearance18")
        Me.ulabTopFilter.Appearance = Appearance18
        resources.ApplyResources(Me.ulabTopFilter, "ulabTopFilter")
        Me.ulabTopFilter.Name = "ulabTopFilter"
        Me.ulabTopFilter.UseOsThemes = Infragistics.Win.DefaultableBoolean.[False]
        '
        'ulabTopScreen
        '
        Appearance19.BackColor = System.Drawing.Color.White
        Appearance19.FontData.BoldAsString = resources.GetString("resource.BoldAsString18")
        Appearance19.FontData.SizeInPoints = CType(resources.GetObject("resource.SizeInPoints18"), Single)
        resources.ApplyResources(Appearance19, "Appearance19")
        Me.ulabTopScreen.Appearance = Appearance19
        resources.ApplyResources(Me.ulabTopScreen, "ulabTopScreen")
        Me.ulabTopScreen.Name = "ulabTopScreen"
        Me.ulabTopScreen.UseOsThemes = Infragistics.Win.DefaultableBoolean.[False]
        '
        'ulabType4
        '
        Appearance20.BackColor = System.Drawing.Color.White
        Appearance20.FontData.BoldAsString = resources.GetString("resource.BoldAsString19")
        Appearance20.FontData.SizeInPoints = CType(resources.GetObject("resource.SizeInPoints19"), Single)
        resources.ApplyResources(Appearance20, "Appearance20")
        Me.ulabType4.Appearance = Appearance20
        resources.ApplyResources(Me.ulabType4, "ulabType4")
        Me.ulabType4.Name = "ulabType4"
        Me.ulabType4.UseOsThemes = Infragistics.Win.DefaultableBoolean.[False]
        '
        'ulabType5
        '
        Appearance21.BackColor = System.Drawing.Color.White
        Appearance21.FontData.BoldAsString = resources.GetString("resource.BoldAsString20")
        Appearance21.FontData.SizeInPoints = CType(resources.GetObject("resource.SizeInPoints20"), Single)
        resources.ApplyResources(Appearance21, "Appearance21")
        Me.ulabType5.Appearance = Appearance21
        resources.ApplyResources(Me.ulabType5, "ulabType5")
        Me.ulabType5.Name = "ulabType5"
        Me.ulabType5.UseOsThemes = Infragistics.Win.DefaultableBoolean.[False]
        '
        'ulabType6
        '
        Appearance22.BackColor = System.Drawing.Color.White
        Appearance22.FontData.BoldAsString = resources.GetString("resource.BoldAsString21")
        Appearance22.FontData.SizeInPoints = CType(resources.GetObject("resource.SizeInPoints21"), Single)
        resources.ApplyResources(Appearance22, "Appearance22")
        Me.ulabType6.Appearance = Appearance22
        resources.ApplyResources(Me.ulabType6, "ulabType6")
        Me.ulabType6.Name = "ulabType6"
        Me.ulabType6.UseOsThemes = Infragistics.Win.DefaultableBoolean.[False]
        '
        'ulabFill
        '
        Appearance23.BackColor = System.Drawing.Color.White
        Appearance23.FontData.BoldAsString = resources.GetString("resource.BoldAsString22")
        Appearance23.FontData.SizeInPoints = CType(resources.GetObject("resource.SizeInPoints22"), Single)
        resources.ApplyResources(Appearance23, "Appearance23")
        Me.ulabFill.Appearance = Appearance23
        resources.ApplyResources(Me.ulabFill, "ulabFill")
        Me.ulabFill.Name = "ulabFill"
        Me.ulabFill.UseOsThemes = Infragistics.Win.DefaultableBoolean.[False]
        '
        'ulabSeal
        '
        Appearance24.BackColor = System.Drawing.Color.White
        Appearance24.FontData.BoldAsString = resources.GetString("resource.BoldAsString23")
        Appearance24.FontData.SizeInPoints = CType(resources.GetObject("resource.SizeInPoints23"), Single)
        resources.ApplyResources(Appearance24, "Appearance24")
        Me.ulabSeal.Appearance = Appearance24
        resources.ApplyResources(Me.ulabSeal, "ulabSeal")
        Me.ulabSeal.Name = "ulabSeal"
        Me.ulabSeal.UseOsThemes = Infragistics.Win.DefaultableBoolean.[False]
        '
        'ulabFilterPack
        '
        Appearance25.BackColor = System.Drawing.Color.White
        Appearance25.FontData.BoldAsString = resources.GetString("resource.BoldAsString24")
        Appearance25.FontData.SizeInPoints = CType(resources.GetObject("resource.SizeInPoints24"), Single)
        resources.ApplyResources(Appearance25, "Appearance25")
        Me.ulabFilterPack.Appearance = Appearance25
        resources.ApplyResources(Me.ulabFilterPack, "ulabFilterPack")
        Me.ulabFilterPack.Name = "ulabFilterPack"
        Me.ulabFilterPack.UseOsThemes = Infragistics.Win.DefaultableBoolean.[False]
        '
        'ulabScreen
        '
        Appearance26.BackColor = System.Drawing.Color.White
        Appearance26.FontData.BoldAsString = resources.GetString("resource.BoldAsString25")
        Appearance26.FontData.SizeInPoints = CType(resources.GetObject("resource.SizeInPoints25"), Single)
        resources.ApplyResources(Appearance26, "Appearance26")
        Me.ulabScreen.Appearance = Appearance26
        resources.ApplyResources(Me.ulabScreen, "ulabScreen")
        Me.ulabScreen.Name = "ulabScreen"
        Me.ulabScreen.UseOsThemes = Infragistics.Win.DefaultableBoolean.[False]
        '
        'ulabType7
        '
        Appearance27.BackColor = System.Drawing.Color.White
        Appearance27.FontData.BoldAsString = resources.GetString("resource.BoldAsString26")
        Appearance27.FontData.SizeInPoints = CType(resources.GetObject("resource.SizeInPoints26"), Single)
        resources.ApplyResources(Appearance27, "Appearance27")
        Me.ulabType7.Appearance = Appearance27
        resources.ApplyResources(Me.ulabType7, "ulabType7")
        Me.ulabType7.Name = "ulabType7"
        Me.ulabType7.UseOsThemes = Infragistics.Win.DefaultableBoolean.[False]
        '
        'ulabSlotSize
        '
        Appearance28.BackColor = System.Drawing.Color.White
        Appearance28.FontData.BoldAsString = resources.GetString("resource.BoldAsString27")
        Appearance28.FontData.SizeInPoints = CType(resources.GetObject("resource.SizeInPoints27"), Single)
        resources.ApplyResources(Appearance28, "Appearance28")
        Me.ulabSlotSize.Appearance = Appearance28
        resources.ApplyResources(Me.ulabSlotSize, "ulabSlotSize")
        Me.ulabSlotSize.Name = "ulabSlotSize"
        Me.ulabSlotSize.UseOsThemes = Infragistics.Win.DefaultableBoolean.[False]
        '
        'ulabSlotType
        '
        Appearance29.BackColor = System.Drawing.Color.White
        Appearance29.FontData.BoldAsString = resources.GetString("resource.BoldAsString28")
        Appearance29.FontData.SizeInPoints = CType(resources.GetObject("resource.SizeInPoints28"), Single)
        resources.ApplyResources(Appearance29, "Appearance29")
        Me.ulabSlotType.Appearance = Appearance29
        resources.ApplyResources(Me.ulabSlotType, "ulabSlotType")
        Me.ulabSlotType.Name = "ulabSlotType"
        Me.ulabSlotType.UseOsThemes = Infragistics.Win.DefaultableBoolean.[False]
        '
        'ulabDiameter3
        '
        Appearance30.BackColor = System.Drawing.Color.White
        Appearance30.FontData.BoldAsString = resources.GetString("resource.BoldAsString29")
        Appearance30.FontData.SizeInPoints = CType(resources.GetObject("resource.SizeInPoints29"), Single)
        resources.ApplyResources(Appearance30, "Appearance30")
        Me.ulabDiameter3.Appearance = Appearance30
        resources.ApplyResources(Me.ulabDiameter3, "ulabDiameter3")
        Me.ulabDiameter3.Name = "ulabDiameter3"
        Me.ulabDiameter3.UseOsThemes = Infragistics.Win.DefaultableBoolean.[False]
        '
        'ulabType8
        '
        Appearance31.BackColor = System.Drawing.Color.White
        Appearance31.FontData.BoldAsString = resources.GetString("resource.BoldAsString30")
        Appearance31.FontData.SizeInPoints = CType(resources.GetObject("resource.SizeInPoints30"), Single)
        resources.ApplyResources(Appearance31, "Appearance31")
        Me.ulabType8.Appearance = Appearance31
        resources.ApplyResources(Me.ulabType8, "ulabType8")
        Me.ulabType8.Name = "ulabType8"
        Me.ulabType8.UseOsThemes = Infragistics.Win.DefaultableBoolean.[False]
        '
        'ulabEndCap
        '
        Appearance32.BackColor = System.Drawing.Color.White
        Appearance32.FontData.BoldAsString = resources.GetString("resource.BoldAsString31")
        Appearance32.FontData.SizeInPoints = CType(resources.GetObject("resource.SizeInPoints31"), Single)
        resources.ApplyResources(Appearance32, "Appearance32")
        Me.ulabEndCap.Appearance = Appearance32
        resources.ApplyResources(Me.ulabEndCap, "ulabEndCap")
        Me.ulabEndCap.Name = "ulabEndCap"
        Me.ulabEndCap.UseOsThemes = Infragistics.Win.DefaultableBoolean.[False]
        '
        'ulabBaseFilter
        '
        Appearance33.BackColor = System.Drawing.Color.White
        Appearance33.FontData.BoldAsString = resources.GetString("resource.BoldAsString32")
        Appearance33.FontData.SizeInPoints = CType(resources.GetObject("resource.SizeInPoints32"), Single)
        resources.ApplyResources(Appearance33, "Appearance33")
        Me.ulabBaseFilter.Appearance = Appearance33
        resources.ApplyResources(Me.ulabBaseFilter, "ulabBaseFilter")
        Me.ulabBaseFilter.Name = "ulabBaseFilter"
        Me.ulabBaseFilter.UseOsThemes = Infragistics.Win.DefaultableBoolean.[False]
        '
        'ulabBaseSump
        '
        Appearance34.BackColor = System.Drawing.Color.White
        Appearance34.FontData.BoldAsString = resources.GetString("resource.BoldAsString33")
        Appearance34.FontData.SizeInPoints = CType(resources.GetObject("resource.SizeInPoints33"), Single)
        resources.ApplyResources(Appearance34, "Appearance34")
        Me.ulabBaseSump.Appearance = Appearance34
        resources.ApplyResources(Me.ulabBaseSump, "ulabBaseSump")
        Me.ulabBaseSump.Name = "ulabBaseSump"
        Me.ulabBaseSump.UseOsThemes = Infragistics.Win.DefaultableBoolean.[False]
        '
        'ulabBaseScreen
        '
        Appearance35.BackColor = System.Drawing.Color.White
        Appearance35.FontData.BoldAsString = resources.GetString("resource.BoldAsString34")
        Appearance35.FontData.SizeInPoints = CType(resources.GetObject("resource.SizeInPoints34"), Single)
        resources.ApplyResources(Appearance35, "Appearance35")
        Me.ulabBaseScreen.Appearance = Appearance35
        resources.ApplyResources(Me.ulabBaseScreen, "ulabBaseScreen")
        Me.ulabBaseScreen.Name = "ulabBaseScreen"
        Me.ulabBaseScreen.UseOsThemes = Infragistics.Win.DefaultableBoolean.[False]
        '
        'ulabTotalDepth
        '
        Appearance36.BackColor = System.Drawing.Color.White
        Appearance36.FontData.BoldAsString = resources.GetString("resource.BoldAsString35")
        Appearance36.FontData.SizeInPoints = CType(resources.GetObject("resource.SizeInPoints35"), Single)
        resources.ApplyResources(Appearance36, "Appearance36")
        Me.ulabTotalDepth.Appearance = Appearance36
        resources.ApplyResources(Me.ulabTotalDepth, "ulabTotalDepth")
        Me.ulabTotalDepth.Name = "ulabTotalDepth"
        Me.ulabTotalDepth.UseOsThemes = Infragistics.Win.DefaultableBoolean.[False]
        '
        'ulabRemarks
        '
        Appearance37.BackColor = System.Drawing.Color.White
        Appearance37.FontData.BoldAsString = resources.GetString("resource.BoldAsString36")
        Appearance37.FontData.SizeInPoints = CType(resources.GetObject("resource.SizeInPoints36"), Single)
        resources.ApplyResources(Appearance37, "Appearance37")
        Me.ulabRemarks.Appearance = Appearance37
        resources.ApplyResources(Me.ulabRemarks, "ulabRemarks")
        Me.ulabRemarks.Name = "ulabRemarks"
        Me.ulabRemarks.UseOsThemes = Infragistics.Win.DefaultableBoolean.[False]
        '
        'ulabDiameter1
        '
        Appearance38.BackColor = System.Drawing.Color.White
        Appearance38.FontData.BoldAsString = resources.GetString("resource.BoldAsString37")
        Appearance38.FontData.SizeInPoints = CType(resources.GetObject("resource.SizeInPoints37"), Single)
        resources.ApplyResources(Appearance38, "Appearance38")
        Me.ulabDiameter1.Appearance = Appearance38
        resources.ApplyResources(Me.ulabDiameter1, "ulabDiameter1")
        Me.ulabDiameter1.Name = "ulabDiameter1"
        Me.ulabDiameter1.UseOsThemes = Infragistics.Win.DefaultableBoolean.[False]
        '
        'txtTopOfCover
        '
        resources.ApplyResources(Me.txtTopOfCover, "txtTopOfCover")
        Me.txtTopOfCover.Name = "txtTopOfCover"
        '
        'Panel1
        '
        resources.ApplyResources(Me.Panel1, "Panel1")
        Me.Panel1.Controls.Add(Me.cbSumpType)
        Me.Panel1.Controls.Add(Me.ulabType17)
        Me.Panel1.Controls.Add(Me.ulabSump)
        Me.Panel1.Controls.Add(Me.UltraLabel1)
        Me.Panel1.Controls.Add(Me.cbBaseBackfill)
        Me.Panel1.Controls.Add(Me.txtScreenSlotSize)
        Me.Panel1.Controls.Add(Me.txtBoreholeDiameter)
        Me.Panel1.Controls.Add(Me.txtSolidWellRiserDiameter)
        Me.Panel1.Controls.Add(Me.txtScreenDiameter)
        Me.Panel1.Controls.Add(Me.cbSysLocCode)
        Me.Panel1.Controls.Add(Me.ulabRemarks)
        Me.Panel1.Controls.Add(Me.ulabMainForm)
        Me.Panel1.Controls.Add(Me.ulabTotalDepth)
        Me.Panel1.Controls.Add(Me.txtTopOfCover)
        Me.Panel1.Controls.Add(Me.ulabBaseFilter)
        Me.Panel1.Controls.Add(Me.cbTopOfCoverUnit)
        Me.Panel1.Controls.Add(Me.ulabBaseSump)
        Me.Panel1.Controls.Add(Me.ulabDiameter1)
        Me.Panel1.Controls.Add(Me.ulabBaseScreen)
        Me.Panel1.Controls.Add(Me.cbSolidWellRiserTopUnit)
        Me.Panel1.Controls.Add(Me.ulabType8)
        Me.Panel1.Controls.Add(Me.cbTopOfGroutUnit)
        Me.Panel1.Controls.Add(Me.ulabEndCap)
        Me.Panel1.Controls.Add(Me.cbTopOfBedrockUnit)
        Me.Panel1.Controls.Add(Me.ulabDiameter3)
        Me.Panel1.Controls.Add(Me.cbTopOfScreenUnit)
        Me.Panel1.Controls.Add(Me.ulabSlotType)
        Me.Panel1.Controls.Add(Me.cbTopOfFilterPackUnit)
        Me.Panel1.Controls.Add(Me.ulabSlotSize)
        Me.Panel1.Controls.Add(Me.cbTopOfSealUnit)
        Me.Panel1.Controls.Add(Me.ulabType7)
        Me.Panel1.Controls.Add(Me.ulabScreen)
        Me.Panel1.Controls.Add(Me.txtTopOfGrout)
        Me.Panel1.Controls.Add(Me.cbSlotType)
        Me.Panel1.Controls.Add(Me.txtSolidWellRiserTop)
        Me.Panel1.Controls.Add(Me.cbScreenSlotSizeUnit)
        Me.Panel1.Controls.Add(Me.txtTopOfSeal)
        Me.Panel1.Controls.Add(Me.txtTopOfFilterPack)
        Me.Panel1.Controls.Add(Me.cbScreenDiameterUnit)
        Me.Panel1.Controls.Add(Me.txtTopOfScreen)
        Me.Panel1.Controls.Add(Me.txtBottomPipe)
        Me.Panel1.Controls.Add(Me.cbSolidWellRiserType)
        Me.Panel1.Controls.Add(Me.txtComments)
        Me.Panel1.Controls.Add(Me.ulabFilterPack)
        Me.Panel1.Controls.Add(Me.cbScreenType)
        Me.Panel1.Controls.Add(Me.cbGroutType)
        Me.Panel1.Controls.Add(Me.cbBottomCapType)
        Me.Panel1.Controls.Add(Me.ulabSeal)
        Me.Panel1.Controls.Add(Me.txtBottomOfBoring)
        Me.Panel1.Controls.Add(Me.cbSealType)
        Me.Panel1.Controls.Add(Me.txtBottomOfFilterPack)
        Me.Panel1.Controls.Add(Me.ulabFill)
        Me.Panel1.Controls.Add(Me.txtBottomOfScreen)
        Me.Panel1.Controls.Add(Me.cbFilterType)
        Me.Panel1.Controls.Add(Me.cbBottomOfScreenUnit)
        Me.Panel1.Controls.Add(Me.ulabType6)
        Me.Panel1.Controls.Add(Me.cbBottomPipeUnit)
        Me.Panel1.Controls.Add(Me.cbProtectiveCoverType)
        Me.Panel1.Controls.Add(Me.cbBottomOfFilterPackUnit)
        Me.Panel1.Controls.Add(Me.ulabType5)
        Me.Panel1.Controls.Add(Me.cbBottomOfBoringUnit)
        Me.Panel1.Controls.Add(Me.cbTopCapType)
        Me.Panel1.Controls.Add(Me.ulabType4)
        Me.Panel1.Controls.Add(Me.txtTopOfBedrock)
        Me.Panel1.Controls.Add(Me.ulabTopScreen)
        Me.Panel1.Controls.Add(Me.ulabTopFilter)
        Me.Panel1.Controls.Add(Me.cbBoreholeDiameterUnit)
        Me.Panel1.Controls.Add(Me.ulabTopSeal)
        Me.Panel1.Controls.Add(Me.cbSolidWellRiserDiameterUnit)
        Me.Panel1.Controls.Add(Me.ulabDiameter2)
        Me.Panel1.Controls.Add(Me.cbDefaultUnitDepth)
        Me.Panel1.Controls.Add(Me.ulabType3)
        Me.Panel1.Controls.Add(Me.cbDefaultUnitDiameter)
        Me.Panel1.Controls.Add(Me.ulabWellRiser)
        Me.Panel1.Controls.Add(Me.ulabDefaultUnits)
        Me.Panel1.Controls.Add(Me.ulabBorehole)
        Me.Panel1.Controls.Add(Me.ulabDepth)
        Me.Panel1.Controls.Add(Me.ulabTopBedrock)
        Me.Panel1.Controls.Add(Me.ulabDiameter)
        Me.Panel1.Controls.Add(Me.ulabTopFill)
        Me.Panel1.Controls.Add(Me.ulabTopProCover)
        Me.Panel1.Controls.Add(Me.ulabType2)
        Me.Panel1.Controls.Add(Me.ulabTopWellRiser)
        Me.Panel1.Controls.Add(Me.ulabWellCap)
        Me.Panel1.Controls.Add(Me.ulabProtectiveCover)
        Me.Panel1.Controls.Add(Me.ulabType1)
        Me.Panel1.Name = "Panel1"
        '
        'cbSumpType
        '
        resources.ApplyResources(Me.cbSumpType, "cbSumpType")
        Me.cbSumpType.Name = "cbSumpType"
        '
        'ulabType17
        '
        Appearance39.BackColor = System.Drawing.Color.White
        Appearance39.FontData.BoldAsString = resources.GetString("resource.BoldAsString38")
        Appearance39.FontData.SizeInPoints = CType(resources.GetObject("resource.SizeInPoints38"), Single)
        resources.ApplyResources(Appearance39, "Appearance39")
        Me.ulabType17.Appearance = Appearance39
        resources.ApplyResources(Me.ulabType17, "ulabType17")
        Me.ulabType17.Name = "ulabType17"
        Me.ulabType17.UseOsThemes = Infragistics.Win.DefaultableBoolean.[False]
        '
        'ulabSump
        '
        Appearance40.BackColor = System.Drawing.Color.White
        Appearance40.FontData.BoldAsString = resources.GetString("resource.BoldAsString39")
        Appearance40.FontData.SizeInPoints = CType(resources.GetObject("resource.SizeInPoints39"), Single)
        resources.ApplyResources(Appearance40, "Appearance40")
        Me.ulabSump.Appearance = Appearance40
        resources.ApplyResources(Me.ulabSump, "ulabSump")
        Me.ulabSump.Name = "ulabSump"
        Me.ulabSump.UseOsThemes = Infragistics.Win.DefaultableBoolean.[False]
        '
        'UltraLabel1
        '
        Appearance41.BackColor = System.Drawing.Color.White
        Appearance41.FontData.BoldAsString = resources.GetString("resource.BoldAsString40")
        Appearance41.FontData.SizeInPoints = CType(resources.GetObject("resource.SizeInPoints40"), Single)
        resources.ApplyResources(Appearance41, "Appearance41")
        Me.UltraLabel1.Appearance = Appearance41
        resources.ApplyResources(Me.UltraLabel1, "UltraLabel1")
        Me.UltraLabel1.Name = "UltraLabel1"
        Me.UltraLabel1.UseOsThemes = Infragistics.Win.DefaultableBoolean.[False]
        '
        'cbBaseBackfill
        '
        resources.ApplyResources(Me.cbBaseBackfill, "cbBaseBackfill")
        Me.cbBaseBackfill.Name = "cbBaseBackfill"
        '
        'txtScreenSlotSize
        '
        resources.ApplyResources(Me.txtScreenSlotSize, "txtScreenSlotSize")
        Me.txtScreenSlotSize.Name = "txtScreenSlotSize"
        '
        'txtBoreholeDiameter
        '
        resources.ApplyResources(Me.txtBoreholeDiameter, "txtBoreholeDiameter")
        Me.txtBoreholeDiameter.Name = "txtBoreholeDiameter"
        '
        'txtSolidWellRiserDiameter
        '
        resources.ApplyResources(Me.txtSolidWellRiserDiameter, "txtSolidWellRiserDiameter")
        Me.txtSolidWellRiserDiameter.Name = "txtSolidWellRiserDiameter"
        '
        'txtScreenDiameter
        '
        resources.ApplyResources(Me.txtScreenDiameter, "txtScreenDiameter")
        Me.txtScreenDiameter.Name = "txtScreenDiameter"
        '
        'cbSysLocCode
        '
        Appearance42.BackColor = System.Drawing.Color.White
        Me.cbSysLocCode.Appearance = Appearance42
        resources.ApplyResources(Me.cbSysLocCode, "cbSysLocCode")
        Me.cbSysLocCode.Name = "cbSysLocCode"
        '
        'ucWellConstruction
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.Panel1)
        Me.Name = "ucWellConstruction"
        CType(Me.txtTopOfGrout, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtSolidWellRiserTop, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtTopOfSeal, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtTopOfFilterPack, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtTopOfScreen, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtBottomOfScreen, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtBottomOfFilterPack, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtBottomOfBoring, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cbSolidWellRiserType, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cbGroutType, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cbSealType, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cbFilterType, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cbBottomCapType, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cbProtectiveCoverType, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cbTopCapType, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cbScreenType, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtComments, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtTopOfBedrock, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtBottomPipe, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cbTopOfCoverUnit, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cbSolidWellRiserTopUnit, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cbTopOfGroutUnit, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cbTopOfBedrockUnit, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cbTopOfSealUnit, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cbTopOfFilterPackUnit, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cbTopOfScreenUnit, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cbBottomOfScreenUnit, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cbBottomPipeUnit, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cbBottomOfFilterPackUnit, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cbBottomOfBoringUnit, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cbBoreholeDiameterUnit, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cbSolidWellRiserDiameterUnit, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cbScreenDiameterUnit, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cbDefaultUnitDepth, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cbDefaultUnitDiameter, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cbScreenSlotSizeUnit, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cbSlotType, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtTopOfCover, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        CType(Me.cbSumpType, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cbBaseBackfill, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtScreenSlotSize, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtBoreholeDiameter, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtSolidWellRiserDiameter, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtScreenDiameter, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents txtTopOfGrout As Infragistics.Win.UltraWinEditors.UltraTextEditor
    Friend WithEvents txtSolidWellRiserTop As Infragistics.Win.UltraWinEditors.UltraTextEditor
    Friend WithEvents txtTopOfSeal As Infragistics.Win.UltraWinEditors.UltraTextEditor
    Friend WithEvents txtTopOfFilterPack As Infragistics.Win.UltraWinEditors.UltraTextEditor
    Friend WithEvents txtTopOfScreen As Infragistics.Win.UltraWinEditors.UltraTextEditor
    Friend WithEvents txtBottomOfScreen As Infragistics.Win.UltraWinEditors.UltraTextEditor
    Friend WithEvents txtBottomOfFilterPack As Infragistics.Win.UltraWinEditors.UltraTextEditor
    Friend WithEvents txtBottomOfBoring As Infragistics.Win.UltraWinEditors.UltraTextEditor
    Friend WithEvents cbSolidWellRiserType As Infragistics.Win.UltraWinEditors.UltraComboEditor
    Friend WithEvents cbGroutType As Infragistics.Win.UltraWinEditors.UltraComboEditor
    Friend WithEvents cbSealType As Infragistics.Win.UltraWinEditors.UltraComboEditor
    Friend WithEvents cbFilterType As Infragistics.Win.UltraWinEditors.UltraComboEditor
    Friend WithEvents cbBottomCapType As Infragistics.Win.UltraWinEditors.UltraComboEditor
    Friend WithEvents cbProtectiveCoverType As Infragistics.Win.UltraWinEditors.UltraComboEditor
    Friend WithEvents cbTopCapType As Infragistics.Win.UltraWinEditors.UltraComboEditor
    Friend WithEvents cbScreenType As Infragistics.Win.UltraWinEditors.UltraComboEditor
    Friend WithEvents txtComments As Infragistics.Win.UltraWinEditors.UltraTextEditor
    Friend WithEvents txtTopOfBedrock As Infragistics.Win.UltraWinEditors.UltraTextEditor
    Friend WithEvents txtBottomPipe As Infragistics.Win.UltraWinEditors.UltraTextEditor
    Friend WithEvents cbScreenDiameterUnit As Infragistics.Win.UltraWinEditors.UltraComboEditor
    Friend WithEvents cbSolidWellRiserDiameterUnit As Infragistics.Win.UltraWinEditors.UltraComboEditor
    Friend WithEvents cbBoreholeDiameterUnit As Infragistics.Win.UltraWinEditors.UltraComboEditor
    Friend WithEvents cbBottomOfBoringUnit As Infragistics.Win.UltraWinEditors.UltraComboEditor
    Friend WithEvents cbBottomOfFilterPackUnit As Infragistics.Win.UltraWinEditors.UltraComboEditor
    Friend WithEvents cbBottomPipeUnit As Infragistics.Win.UltraWinEditors.UltraComboEditor
    Friend WithEvents cbBottomOfScreenUnit As Infragistics.Win.UltraWinEditors.UltraComboEditor
    Friend WithEvents cbTopOfScreenUnit As Infragistics.Win.UltraWinEditors.UltraComboEditor
    Friend WithEvents cbTopOfFilterPackUnit As Infragistics.Win.UltraWinEditors.UltraComboEditor
    Friend WithEvents cbTopOfSealUnit As Infragistics.Win.UltraWinEditors.UltraComboEditor
    Friend WithEvents cbTopOfBedrockUnit As Infragistics.Win.UltraWinEditors.UltraComboEditor
    Friend WithEvents cbTopOfGroutUnit As Infragistics.Win.UltraWinEditors.UltraComboEditor
    Friend WithEvents cbSolidWellRiserTopUnit As Infragistics.Win.UltraWinEditors.UltraComboEditor
    Friend WithEvents cbTopOfCoverUnit As Infragistics.Win.UltraWinEditors.UltraComboEditor
    Friend WithEvents cbDefaultUnitDiameter As Infragistics.Win.UltraWinEditors.UltraComboEditor
    Friend WithEvents cbDefaultUnitDepth As Infragistics.Win.UltraWinEditors.UltraComboEditor
    Friend WithEvents cbSlotType As Infragistics.Win.UltraWinEditors.UltraComboEditor
    Friend WithEvents cbScreenSlotSizeUnit As Infragistics.Win.UltraWinEditors.UltraComboEditor
    Friend WithEvents ulabType2 As Infragistics.Win.Misc.UltraLabel
    Friend WithEvents ulabWellCap As Infragistics.Win.Misc.UltraLabel
    Friend WithEvents ulabType1 As Infragistics.Win.Misc.UltraLabel
    Friend WithEvents ulabProtectiveCover As Infragistics.Win.Misc.UltraLabel
    Friend WithEvents ulabTopWellRiser As Infragistics.Win.Misc.UltraLabel
    Friend WithEvents ulabTopProCover As Infragistics.Win.Misc.UltraLabel
    Friend WithEvents ulabDiameter As Infragistics.Win.Misc.UltraLabel
    Friend WithEvents ulabDepth As Infragistics.Win.Misc.UltraLabel
    Friend WithEvents ulabDefaultUnits As Infragistics.Win.Misc.UltraLabel
    Friend WithEvents ulabMainForm As Infragistics.Win.Misc.UltraLabel
    Friend WithEvents ulabDiameter2 As Infragistics.Win.Misc.UltraLabel
    Friend WithEvents ulabType3 As Infragistics.Win.Misc.UltraLabel
    Friend WithEvents ulabWellRiser As Infragistics.Win.Misc.UltraLabel
    Friend WithEvents ulabBorehole As Infragistics.Win.Misc.UltraLabel
    Friend WithEvents ulabTopBedrock As Infragistics.Win.Misc.UltraLabel
    Friend WithEvents ulabTopFill As Infragistics.Win.Misc.UltraLabel
    Friend WithEvents ulabType7 As Infragistics.Win.Misc.UltraLabel
    Friend WithEvents ulabScreen As Infragistics.Win.Misc.UltraLabel
    Friend WithEvents ulabFilterPack As Infragistics.Win.Misc.UltraLabel
    Friend WithEvents ulabSeal As Infragistics.Win.Misc.UltraLabel
    Friend WithEvents ulabFill As Infragistics.Win.Misc.UltraLabel
    Friend WithEvents ulabType6 As Infragistics.Win.Misc.UltraLabel
    Friend WithEvents ulabType5 As Infragistics.Win.Misc.UltraLabel
    Friend WithEvents ulabType4 As Infragistics.Win.Misc.UltraLabel
    Friend WithEvents ulabTopScreen As Infragistics.Win.Misc.UltraLabel
    Friend WithEvents ulabTopFilter As Infragistics.Win.Misc.UltraLabel
    Friend WithEvents ulabTopSeal As Infragistics.Win.Misc.UltraLabel
    Friend WithEvents ulabSlotType As Infragistics.Win.Misc.UltraLabel
    Friend WithEvents ulabSlotSize As Infragistics.Win.Misc.UltraLabel
    Friend WithEvents ulabRemarks As Infragistics.Win.Misc.UltraLabel
    Friend WithEvents ulabTotalDepth As Infragistics.Win.Misc.UltraLabel
    Friend WithEvents ulabBaseFilter As Infragistics.Win.Misc.UltraLabel
    Friend WithEvents ulabBaseSump As Infragistics.Win.Misc.UltraLabel
    Friend WithEvents ulabBaseScreen As Infragistics.Win.Misc.UltraLabel
    Friend WithEvents ulabType8 As Infragistics.Win.Misc.UltraLabel
    Friend WithEvents ulabEndCap As Infragistics.Win.Misc.UltraLabel
    Friend WithEvents ulabDiameter3 As Infragistics.Win.Misc.UltraLabel
    Friend WithEvents ulabDiameter1 As Infragistics.Win.Misc.UltraLabel
    Friend WithEvents txtTopOfCover As Infragistics.Win.UltraWinEditors.UltraTextEditor
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents cbSysLocCode As Infragistics.Win.Misc.UltraLabel
    Friend WithEvents txtScreenDiameter As Infragistics.Win.UltraWinEditors.UltraTextEditor
    Friend WithEvents txtSolidWellRiserDiameter As Infragistics.Win.UltraWinEditors.UltraTextEditor
    Friend WithEvents txtBoreholeDiameter As Infragistics.Win.UltraWinEditors.UltraTextEditor
    Friend WithEvents txtScreenSlotSize As Infragistics.Win.UltraWinEditors.UltraTextEditor
    Friend WithEvents UltraLabel1 As Infragistics.Win.Misc.UltraLabel
    Friend WithEvents cbBaseBackfill As Infragistics.Win.UltraWinEditors.UltraComboEditor
    Friend WithEvents cbSumpType As Infragistics.Win.UltraWinEditors.UltraComboEditor
    Friend WithEvents ulabType17 As Infragistics.Win.Misc.UltraLabel
    Friend WithEvents ulabSump As Infragistics.Win.Misc.UltraLabel
End Class
