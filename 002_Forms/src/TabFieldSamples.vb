' Hosts the field sample tab, where a master grid of field samples drives four detail tabs: water
' level / purge, field chemistry, chain of custody and containers. Most detail controls are
' narrowed to the sample codes that are selected, or else visible, in the master grid, and
' FilterChildren rebuilds that list after selection, edit, filter and EDD events. The ITabForm
' handlers forward format, EDD, filter and tab events to both proxies and the child controls.
' Handler_AfterFormatOpened has to run before an EDD is opened or a sample deleted, because those
' paths read the format it stores. Tab visibility, splitter orientation and splitter distance are
' saved per format through Main's SetValueForFormatTab and read back when a format opens. Edits to
' a sample's code or location are carried into matching water level rows, deleting a sample
' removes its bottle rows, and sensor data and Lite export go through the field chemistry control
' and the samples proxy.
Imports SyreRa.EDGE
Imports SyreRa.EDGE.Forms
Imports Infragistics.Win.UltraWinToolbars

Partial Public Class TabFieldSamples
    Inherits Form
    Implements ITabForm, ITabFormDataStatus, IReceiverSensorData, SyreRa.EDGE.Forms.ITabExporterLite

#Region " Form elements "

    ''' <summary>
    ''' Proxy for the master field sample grid; its selection feeds FilterChildren, and its
    ''' ColumnChanged and RowDeleting events are handled in this class.
    ''' </summary>
    Private dmProxySamples As SyreRa.EDGE.Data.DataTableProxyMulti
    ''' <summary>
    ''' Set by the first Load so that SetGridSamples runs only once; it also stops splitter moves
    ''' from being saved until the form has loaded.
    ''' </summary>
    Private dmLoaded As Boolean = False
    ''' <summary>
    ''' Proxy for the water level / purge grid; its master table is also searched and written
    ''' directly when a sample's code or location is edited.
    ''' </summary>
    Private dmProxyWLPurge As SyreRa.EDGE.Data.DataTableProxyMulti
    ''' <summary>
    ''' Water level rows captured in gridSamples_BeforeCellActivate that still carry the old
    ''' location and sample code; gridSamples_AfterCellUpdate writes the new value into them and
    ''' then clears the array.
    ''' </summary>
    Private listRowsToUpdate As DataRow()
    ''' <summary>
    ''' One menu toggle per detail tab; the Checked state decides tab visibility, whether that tab's
    ''' errors and export data are included, and is saved per format.
    ''' </summary>
    Private dmToolWL As StateButtonTool
    Private dmToolFR As StateButtonTool
    Private dmToolCOC As StateButtonTool
    Private dmToolCont As StateButtonTool

    ''' <summary>
    ''' Positions of the four detail tabs in UltraTabControl1; every visibility, selection and
    ''' error-colour change reaches a tab through these values, so they have to follow that
    ''' control's tab order.
    ''' </summary>
    Private Shared TAB_INDEX_WL As Integer = 0
    Private Shared TAB_INDEX_FR As Integer = 1
    Private Shared TAB_INDEX_COC As Integer = 2
    Private Shared TAB_INDEX_CONT As Integer = 3

#End Region

#Region " Setting keywords "

    ''' <summary>
    ''' Keys for settings saved per format through SetValueForFormatTab; the four show keys also
    ''' serve as the keys of the menu toggles that Handler_GridMenu1_ActionCustomTool compares
    ''' against.
    ''' </summary>
    Private Shared ReadOnly VALUE_SPLITTER_ORIENTATION As String = "splitterOrientation"
    Private Shared ReadOnly VALUE_SPLITTER_WIDTH As String = "splitterWidth"
    Private Shared ReadOnly VALUE_SPLITTER_HEIGHT As String = "splitterHeight"
    Private Shared ReadOnly VALUE_SHOW_WL As String = "showWL"
    Private Shared ReadOnly VALUE_SHOW_FR As String = "showFR"
    Private Shared ReadOnly VALUE_SHOW_COC As String = "showCOC"
    Private Shared ReadOnly VALUE_SHOW_CONT As String = "showCont"

#End Region

    ''' <summary>
    ''' Master column name for sys_sample_code as resolved by the samples proxy, compared against in
    ''' SysSampleCodeUpdated.
    ''' </summary>
    Private sysSampleCodeColumn As String = String.Empty
    ''' <summary>
    ''' True only while Handler_AfterEddOpen runs, so column changes made during loading do not each
    ''' trigger FilterChildren.
    ''' </summary>
    Private eddLoading As Boolean = False
    ''' <summary>
    ''' Stays False until the first format has opened; until then, switching a tab on does not
    ''' select it and UpdateTabVisivility does not refresh the location chooser.
    ''' </summary>
    Private dmFormatOpened As Boolean = False
    Private dmHelperSelectionReducerSamples As SyreRa.EDGE.Helpers.UltraGridHelper_SelectionReducer
    ''' <summary>
    ''' Set in Handler_AfterFormatOpened and read by Handler_AfterEddOpen, proxySamples_RowDeleting
    ''' and EnableExportToLite.
    ''' </summary>
    Private dmFormat As Format
    ''' <summary>
    ''' Set in EnableExportToLite and required by Handler_LiteToolbar_AddItemsToExport, which throws
    ''' while it is Nothing.
    ''' </summary>
    Private dmLiteManager As LiteManager

#Region " Constructors "

    ''' <summary>
    ''' Builds both proxies and their grid columns, points the field chemistry control at its
    ''' tables, and sets up both grid menus with the tab toggles, the orientation button and the
    ''' handlers below.
    ''' </summary>
    Public Sub New()
        InitializeComponent()

        ' Selection changes on the samples grid arrive through this reducer rather than straight
        ' from the grid, and each one reruns FilterChildren.
        dmHelperSelectionReducerSamples = New Helpers.UltraGridHelper_SelectionReducer(gridSamples)
        AddHandler dmHelperSelectionReducerSamples.AfterSelectChange, AddressOf gridSamples_AfterSelectChange

        dmProxySamples = New SyreRa.EDGE.Data.DataTableProxyMulti()
        dmProxySamples.TableNameMaster = FormatInfoEQEDD.TABLE_FieldSamples
        dmProxySamples.TableSpm = SyreRa.EDGE.Data.DataTableProxyMulti.SpmTables.contract_field_sample
        ' Each pair links two column names; ShowColumnMaster below and the rest of the class use
        ' the second name, for example sample_matrix_code, task_code and comment.
        dmProxySamples.AddMappingMaster("sys_sample_code", "sys_sample_code")
        dmProxySamples.AddMappingMaster("sample_name", "sample_name")
        dmProxySamples.AddMappingMaster("sys_loc_code", "sys_loc_code")
        dmProxySamples.AddMappingMaster("matrix_code", "sample_matrix_code")
        dmProxySamples.AddMappingMaster("parent_sample_code", "parent_sample_code")
        dmProxySamples.AddMappingMaster("start_depth", "start_depth")
        dmProxySamples.AddMappingMaster("end_depth", "end_depth")
        dmProxySamples.AddMappingMaster("depth_unit", "depth_unit")
        dmProxySamples.AddMappingMaster("composite_yn", "composite_yn")
        dmProxySamples.AddMappingMaster("sample_class", "sample_class")
        dmProxySamples.AddMappingMaster("sampler", "sampler")
        dmProxySamples.AddMappingMaster("sampling_company_code", "sampling_company_code")
        dmProxySamples.AddMappingMaster("sample_source", "sample_source")
        dmProxySamples.AddMappingMaster("sample_type_code", "sample_type_code")
        dmProxySamples.AddMappingMaster("sample_method", "sampling_method")
        dmProxySamples.AddMappingMaster("scheduled_task_code", "task_code")
        dmProxySamples.AddMappingMaster("remark", "comment")
        dmProxySamples.AddMappingMaster("medium_code", "medium")
        dmProxySamples.AddMappingMaster("sample_id", "spm_sample_id")
        dmProxySamples.ShowColumnMaster("sys_sample_code", GetType(String), "Sample ID", False)
        ' Location code column with a location configurator; the next call adds a location name
        ' column that is looked up in the location table by the same sys_loc_code.
        dmProxySamples.ShowColumnMaster_DynamicColumn("sys_loc_code", "Location Code", New ProxyColumnConfigurator_Location(FormatInfo.GetInstance().GetLocationTableKey()), False)
        dmProxySamples.ShowColumnMaster_RefValue("sys_loc_code", "Location Name", FormatInfoEQEDD.TABLE_Location, FormatInfoEQEDD.FIELD_LocationNameKey)
        dmProxySamples.ShowColumnMaster("sampler", GetType(String), "Sampler", False)
        dmProxySamples.ShowColumnMaster("sampling_company_code", GetType(String), "Sampling Company", False)
        dmProxySamples.ShowColumnMaster("sample_date", GetType(Date), "Sampling Date", False)
        dmProxySamples.ShowColumnMaster("sent_to_lab_date", GetType(Date), "Sent to Lab Date", False)
        dmProxySamples.ShowColumnMaster("sample_type_code", GetType(String), "Sample Type", False)
        dmProxySamples.ShowColumnMaster("sample_matrix_code", GetType(String), "Matrix", False)
        dmProxySamples.ShowColumnMaster("start_depth", GetType(String), "Start Depth", False)
        dmProxySamples.ShowColumnMaster("end_depth", GetType(String), "End Depth", False)
        dmProxySamples.ShowColumnMaster("depth_unit", GetType(String), "Depth Unit", False)
        dmProxySamples.ShowColumnMaster("composite_yn", GetType(String), "Composite (Y/N)", False)
        dmProxySamples.ShowColumnMaster("composite_desc", GetType(String), "Composite Description", False)
        ' The parent sample column is configured from the sample, parent and location column names
        ' of the row.
        dmProxySamples.ShowColumnMaster_DynamicColumn("parent_sample_code", "Parent Sample ID", New ProxyColumnConfigurator_ParentSample("sys_sample_code", "parent_sample_code", "sys_loc_code"), False)
        dmProxySamples.ShowColumnMaster("comment", GetType(String), "Remark", False)

        ' These six columns are registered with the proxy's completeness check.
        dmProxySamples.AddCompletnessCheckAll("sys_sample_code")
        dmProxySamples.AddCompletnessCheckAll("sys_loc_code")
        dmProxySamples.AddCompletnessCheckAll("sample_date")
        dmProxySamples.AddCompletnessCheckAll("sample_type_code")
        dmProxySamples.AddCompletnessCheckAll("sample_matrix_code")
        dmProxySamples.AddCompletnessCheckAll("sampler")

        ' sys_sample_code is excluded when rows are copied, so a copy does not take over the
        ' source's sample ID.
        dmProxySamples.DoNotCopyColumnOnCopy("sys_sample_code")

        dmProxySamples.AssignUltraGrid(gridSamples, Me)
        dmProxySamples.DefaultWidthForCardView = 250

        AddHandler gridSamples.InitializeLayout, AddressOf Me.gridSamples_InitializeLayout


        dmProxyWLPurge = New SyreRa.EDGE.Data.DataTableProxyMulti()
        ' No SPM table is linked to the water level / purge data.
        dmProxyWLPurge.TableNameMaster = "WaterLevel_Purge"
        dmProxyWLPurge.TableSpm = SyreRa.EDGE.Data.DataTableProxyMulti.SpmTables.none
        dmProxyWLPurge.AddMappingMaster("sys_loc_code", "sys_loc_code")
        dmProxyWLPurge.AddMappingMaster("scheduled_task_code", "task_code")
        dmProxyWLPurge.ShowColumnMaster("sys_loc_code", GetType(String), "Location Code", True)
        dmProxyWLPurge.ShowColumnMaster("measurement_method", GetType(String), "Measurement Method", False)
        dmProxyWLPurge.ShowColumnMaster("custom_field_1", GetType(String), "Reference Point (TOC or Surf)", False)
        dmProxyWLPurge.ShowColumnMaster("historical_reference_elev", GetType(String), "Historical Reference Elev", False)
        dmProxyWLPurge.ShowColumnMaster("dip_or_elevation", GetType(String), "Dip or Elevation", False)

        dmProxyWLPurge.ShowColumnMaster("measurement_time", GetType(DateTime), "Measurement Time", False)
        dmProxyWLPurge.ShowColumnMaster("lnapl_depth", GetType(Decimal), "Depth to LNAPL", False)
        dmProxyWLPurge.ShowColumnMaster("water_level_depth", GetType(Decimal), "Depth to Water", False)
        dmProxyWLPurge.ShowColumnMaster("dnapl_depth", GetType(Decimal), "Depth to DNAPL", False)
        dmProxyWLPurge.ShowColumnMaster("measured_depth_of_well", GetType(Decimal), "Total Depth of Well", False)
        dmProxyWLPurge.ShowColumnMaster("depth_unit", GetType(String), "Depth Unit", False)
        dmProxyWLPurge.ShowColumnMaster("water_level_elev", GetType(Decimal), "Water level elevation", False)
        dmProxyWLPurge.ShowColumnMaster("lnapl_thickness", GetType(Decimal), "LNAPL Thickness", False)
        dmProxyWLPurge.ShowColumnMaster("dnapl_thickness", GetType(Decimal), "DNAPL Thickness", False)
        dmProxyWLPurge.ShowColumnMaster("length_of_water_column", GetType(Decimal), "Length of Water Column", False)
        dmProxyWLPurge.ShowColumnMaster("well_diameter", GetType(Decimal), "Diameter of Well", False)
        dmProxyWLPurge.ShowColumnMaster("diameter_unit", GetType(String), "Diameter Unit", False)
        dmProxyWLPurge.ShowColumnMaster("well_volume", GetType(Decimal), "Well Volume", False)
        dmProxyWLPurge.ShowColumnMaster("purge_vol_unit", GetType(String), "Volume Unit", False)
        dmProxyWLPurge.ShowColumnMaster("well_volumes_to_purge", GetType(Decimal), "Well Volumes to Purge", False)
        dmProxyWLPurge.ShowColumnMaster("purge_vol_calc", GetType(Decimal), "Calculated Purge Volume", False)
        dmProxyWLPurge.ShowColumnMaster("purge_method", GetType(String), "Purge Method", False)
        dmProxyWLPurge.ShowColumnMaster("purge_vol", GetType(Decimal), "Actual Purge Volume", False)
        dmProxyWLPurge.ShowColumnMaster("controller", GetType(String), "Purge Equipment Code", False)
        dmProxyWLPurge.ShowColumnMaster("remark", GetType(String), "Remarks", False)
        dmProxyWLPurge.ShowColumnMaster("sys_sample_code", GetType(String), "Sample ID", True)
        ' Section headings are placed by number rather than by column name, so adding or
        ' reordering the ShowColumnMaster calls above changes which columns each heading falls on.
        dmProxyWLPurge.ShowColumnMaster_Splitter("Water Level Data", 1)
        dmProxyWLPurge.ShowColumnMaster_Splitter("Volume Calculations", 16)
        dmProxyWLPurge.ShowColumnMaster_Splitter("Purging Data", 22)
        dmProxyWLPurge.DisableProxyColumnFile = True

        dmProxyWLPurge.AssignUltraGrid(gridPurge, Me)
        dmProxyWLPurge.DefaultWidthForCardView = 250

        AddHandler gridPurge.InitializeLayout, AddressOf Me.gridPurge_InitializeLayout

        ' Field chemistry uses the EQEDD field sample and field result tables; sample_matrix_code
        ' and field_lab_name_code are copied from master to detail rows in its proxy.
        ucFieldChemistry.TableNameSample = FormatInfoEQEDD.TABLE_FieldSamples
        ucFieldChemistry.TableNameResult = FormatInfoEQEDD.TABLE_FieldResults
        ucFieldChemistry.TableNameCalibration = FormatInfo.TABLE_Calibration
        ucFieldChemistry.TableNameEquipment = FormatInfo.TABLE_Equipment
        ucFieldChemistry.GetProxy().CopyMasterToDetail("sample_matrix_code")
        ucFieldChemistry.GetProxy().CopyMasterToDetail("field_lab_name_code")

        'add the grid menu
        UcGridMenu1.AssignProxyMulti(dmProxySamples)

        ' The WL toggle carries the showFR key and the FR toggle carries the showWL key.
        ' Handler_GridMenu1_ActionCustomTool and Handler_AfterFormatOpened use the same pairing,
        ' so keys, handler branches and saved settings must be changed together.
        dmToolWL = New StateButtonTool(VALUE_SHOW_FR)
        dmToolWL.SharedProps.Caption = "Show WL"
        dmToolWL.SharedPropsInternal.DisplayStyle = ToolDisplayStyle.TextOnlyAlways
        dmToolWL.Checked = True

        dmToolFR = New StateButtonTool(VALUE_SHOW_WL)
        dmToolFR.SharedProps.Caption = "Show FR"
        dmToolFR.SharedPropsInternal.DisplayStyle = ToolDisplayStyle.TextOnlyAlways
        dmToolFR.Checked = True

        dmToolCOC = New StateButtonTool(VALUE_SHOW_COC)
        dmToolCOC.SharedProps.Caption = "Show COC"
        dmToolCOC.SharedPropsInternal.DisplayStyle = ToolDisplayStyle.TextOnlyAlways
        dmToolCOC.Checked = True

        dmToolCont = New StateButtonTool(VALUE_SHOW_CONT)
        dmToolCont.SharedProps.Caption = "Show Containers"
        dmToolCont.SharedPropsInternal.DisplayStyle = ToolDisplayStyle.TextOnlyAlways
        dmToolCont.Checked = True


        ' A plain button, not a toggle; each click flips the splitter orientation.
        Dim switchPosition As New ButtonTool(VALUE_SPLITTER_ORIENTATION)
        switchPosition.SharedProps.Caption = "Switch Position"
        switchPosition.SharedPropsInternal.DisplayStyle = ToolDisplayStyle.TextOnlyAlways

        AddHandler UcGridMenu1.GridMenuActionCustomTool, AddressOf Handler_GridMenu1_ActionCustomTool
        ' The numbers set each tool's place in the menu, which keeps the four toggles and the
        ' orientation button together.
        UcGridMenu1.AddTool(dmToolCont, 13)
        UcGridMenu1.AddTool(dmToolWL, 14)
        UcGridMenu1.AddTool(dmToolFR, 15)
        UcGridMenu1.AddTool(dmToolCOC, 16)
        UcGridMenu1.AddTool(switchPosition, 17)

        'hide associated toolbar tools
        UcGridMenu1.HideTool(ucGridMenu.GridMenuActions.TOOL_NewParent)
        UcGridMenu1.HideTool(ucGridMenu.GridMenuActions.TOOL_NewChild)

        AddHandler UcGridMenu1.GridMenuAction, AddressOf Handler_GridMenu1_GridMenuAction

        ' Handler_GridMenu1_GridMenuAction handles exactly these three actions and throws
        ' NotSupportedException for any other, so a new RaiseEventFor here needs a matching case
        ' there.
        UcGridMenu1.RaiseEventFor(ucGridMenu.GridMenuActions.TOOL_FilterAll)
        UcGridMenu1.RaiseEventFor(ucGridMenu.GridMenuActions.TOOL_FilterResults)
        UcGridMenu1.RaiseEventFor(ucGridMenu.GridMenuActions.TOOL_FilterSamples)
        AddHandler UcGridMenu1.LiteActionAddItemsToExport, AddressOf Handler_LiteToolbar_AddItemsToExport

        'hide associated toolbar tools
        UcGridMenu2.HideTool(ucGridMenu.GridMenuActions.TOOL_NewWaterLevelPurge)
        UcGridMenu2.HideTool(ucGridMenu.GridMenuActions.TOOL_NewReceiverTestData)
        ' The second menu drives the water level grid; its CopyToChildren action is handled by
        ' Handler_GridMenu2_GridMenuAction.
        UcGridMenu2.AssignProxyMulti(dmProxyWLPurge)
        UcGridMenu2.RaiseEventFor(ucGridMenu.GridMenuActions.TOOL_CopyToChildren)
        AddHandler UcGridMenu2.GridMenuAction, AddressOf Handler_GridMenu2_GridMenuAction

        ' The panels start stacked one above the other; Handler_AfterFormatOpened may switch this
        ' from the saved setting.
        SplitContainer1.Orientation = Orientation.Horizontal
        ' Resolved once, after the mappings are in place, so SysSampleCodeUpdated can compare
        ' names without asking the proxy each time.
        sysSampleCodeColumn = dmProxySamples.GetColumnNameMasterFromEDD("sys_sample_code")
        AddHandler Me.dmProxySamples.ColumnChanged, AddressOf SysSampleCodeUpdated
        AddHandler Me.dmProxySamples.RowDeleting, AddressOf proxySamples_RowDeleting

    End Sub

    ''' <summary>
    ''' For a tab toggle, this reapplies visibility of all tabs, saves that toggle's state under its
    ''' key, and, once a format is open, selects the tab that was just turned on. The orientation
    ''' switch is ignored while the detail panel is collapsed, which happens when all four tabs are
    ''' hidden. Switching to side-by-side panels puts the samples grid into card view and switching
    ''' back restores rows; the saved splitter distance for the new orientation is then applied and
    ''' the orientation saved.
    ''' </summary>
    Private Sub Handler_GridMenu1_ActionCustomTool(ByVal sender As Object, ByVal tool As ToolBase)
        ' String.Compare with True ignores case when matching tool keys.
        If String.Compare(VALUE_SHOW_FR, tool.Key, True) = 0 Then
            UpdateTabVisivility()
            Forms.Main.GetInstance().SetValueForFormatTab(Me, VALUE_SHOW_FR, dmToolWL.Checked)
            If dmFormatOpened AndAlso dmToolWL.Checked Then UltraTabControl1.Tabs(TAB_INDEX_WL).Selected = True
        ElseIf String.Compare(VALUE_SHOW_WL, tool.Key, True) = 0 Then
            UpdateTabVisivility()
            Forms.Main.GetInstance().SetValueForFormatTab(Me, VALUE_SHOW_WL, dmToolFR.Checked)
            If dmFormatOpened AndAlso dmToolFR.Checked Then UltraTabControl1.Tabs(TAB_INDEX_FR).Selected = True
        ElseIf String.Compare(VALUE_SHOW_CONT, tool.Key, True) = 0 Then
            UpdateTabVisivility()
            Forms.Main.GetInstance().SetValueForFormatTab(Me, VALUE_SHOW_CONT, dmToolCont.Checked)
            If dmFormatOpened AndAlso dmToolCont.Checked Then UltraTabControl1.Tabs(TAB_INDEX_CONT).Selected = True
        ElseIf String.Compare(VALUE_SHOW_COC, tool.Key, True) = 0 Then
            UpdateTabVisivility()
            Forms.Main.GetInstance().SetValueForFormatTab(Me, VALUE_SHOW_COC, dmToolCOC.Checked)
            If dmFormatOpened AndAlso dmToolCOC.Checked Then UltraTabControl1.Tabs(TAB_INDEX_COC).Selected = True
        ElseIf tool.Key.StartsWith(VALUE_SPLITTER_ORIENTATION) AndAlso Not SplitContainer1.Panel2Collapsed Then
            ' Horizontal stacks the panels one above the other and Vertical puts them side by
            ' side; side by side, the samples grid is shown as cards.
            If SplitContainer1.Orientation = Orientation.Horizontal Then
                SplitContainer1.Orientation = Orientation.Vertical
                gridSamples.DisplayLayout.Bands(0).CardView = True
                dmProxySamples.CardView(True, True)
            Else
                SplitContainer1.Orientation = Orientation.Horizontal
                gridSamples.DisplayLayout.Bands(0).CardView = False
                dmProxySamples.CardView(False, True)
            End If
            FixSplitterDistance()
            Forms.Main.GetInstance().SetValueForFormatTab(Me, VALUE_SPLITTER_ORIENTATION, SplitContainer1.Orientation)
        End If
    End Sub

    ''' <summary>
    ''' Maps the three filter tools to the proxy's row selection modes: all rows, rows with results,
    ''' or the simple sample filter.
    ''' </summary>
    Private Sub Handler_GridMenu1_GridMenuAction(ByVal sender As Object, ByVal action As ucGridMenu.GridMenuActions)
        Select Case action
            Case ucGridMenu.GridMenuActions.TOOL_FilterAll
                dmProxySamples.SelectRows(Enums.RowSelectionMode.All, True)
            Case ucGridMenu.GridMenuActions.TOOL_FilterResults
                dmProxySamples.SelectRows(Enums.RowSelectionMode.FilterWithResults, True)
            Case ucGridMenu.GridMenuActions.TOOL_FilterSamples
                dmProxySamples.SelectRows(Enums.RowSelectionMode.FilterSimply, True)
            Case Else
                Throw New NotSupportedException("Not supported toolbar action")
        End Select
    End Sub

    ''' <summary>
    ''' CopyToChildren adds water level rows for the selected samples, passing the task_code of the
    ''' active row and the label "Field Sample", and then refreshes the child filters. Without an
    ''' active sample row, only a message is shown. Other actions are ignored.
    ''' </summary>
    Private Sub Handler_GridMenu2_GridMenuAction(ByVal sender As Object, ByVal action As ucGridMenu.GridMenuActions)
        Select Case action
            Case ucGridMenu.GridMenuActions.TOOL_CopyToChildren
                If gridSamples.ActiveRow Is Nothing Then
                    MessageBox.Show("Please select a Sample first.")
                Else
                    dmProxyWLPurge.AddRows(dmProxySamples.GetSelectedRowsEdd(), dmProxySamples.GetValueFromRowMaster(gridSamples.ActiveRow, "task_code"), "Field Sample", True, Nothing)
                    FilterChildren()
                End If
        End Select
    End Sub

    ''' <summary>
    ''' The dmLoaded guard makes the field chemistry control receive the samples grid once, however
    ''' often Load is raised.
    ''' </summary>
    Private Sub TabFieldSamples_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If Not dmLoaded Then
            ucFieldChemistry.SetGridSamples(gridSamples)
            dmLoaded = True
        End If
    End Sub

    ''' <summary>
    ''' Saves the splitter distance under the key for the current orientation (height when stacked,
    ''' width when side by side), but only after Load, so moves made while the form is first laid
    ''' out are not stored.
    ''' </summary>
    Private Sub Handler_SplitterMoved(ByVal sender As Object, ByVal e As System.Windows.Forms.SplitterEventArgs) Handles SplitContainer1.SplitterMoved
        If dmLoaded Then
            If SplitContainer1.Orientation = Orientation.Horizontal Then
                Forms.Main.GetInstance().SetValueForFormatTab(Me, VALUE_SPLITTER_HEIGHT, SplitContainer1.SplitterDistance)
            Else
                Forms.Main.GetInstance().SetValueForFormatTab(Me, VALUE_SPLITTER_WIDTH, SplitContainer1.SplitterDistance)
            End If
        End If
    End Sub

    ''' <summary>
    ''' The purge grid is always in card view, and its card width is set again on every layout
    ''' initialisation.
    ''' </summary>
    Private Sub gridPurge_InitializeLayout(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.InitializeLayoutEventArgs) Handles gridPurge.InitializeLayout
        gridPurge.DisplayLayout.Bands(0).CardView = True
        dmProxyWLPurge.DefaultWidthForCardView = 250
    End Sub

    Private Sub gridSamples_InitializeLayout(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.InitializeLayoutEventArgs) Handles gridSamples.InitializeLayout
        dmProxySamples.DefaultWidthForCardView = 250
    End Sub

    ''' <summary>
    ''' Keeps the container control on the chain of custody chosen in ucFieldCoc.
    ''' </summary>
    Private Sub ucFieldCoc_COCChange(ByVal sender As Object, ByVal e As SyreRa.EDGE.ucFieldCoc.COCEventArgs) Handles ucFieldCoc.COCChange
        Me.CocContainerControl1.COC_Id = e.COCId
    End Sub

#End Region

#Region " Implementation of ITabForm "

    ''' <summary>
    ''' Forwards the opened format to both proxies and the child controls, then restores this tab's
    ''' saved toggles, visibility and orientation. dmFormatOpened is set last, so while the first
    ''' format is being restored UpdateTabVisivility neither selects tabs nor refreshes the location
    ''' chooser.
    ''' </summary>
    Public Sub Handler_AfterFormatOpened(ByVal sender As Object, ByVal e As EventArgsFormat) Implements ITabForm.Handler_AfterFormatOpened
        dmFormat = e.Format
        dmProxySamples.Handler_AfterFormatOpened(sender, e)
        dmProxyWLPurge.Handler_AfterFormatOpened(sender, e)
        ucFieldChemistry.Handler_AfterFormatOpened(sender, e)
        ucFieldCoc.Handler_AfterFormatOpened(sender, e)

        ' Boolean.Parse accepts True or False in any letter case; with no saved value, the default
        ' Boolean.TrueString leaves the tab shown.
        dmToolWL.Checked = Boolean.Parse(Forms.Main.GetInstance().GetValueForFormatTab(Me, VALUE_SHOW_FR, Boolean.TrueString))
        dmToolFR.Checked = Boolean.Parse(Forms.Main.GetInstance().GetValueForFormatTab(Me, VALUE_SHOW_WL, Boolean.TrueString))
        dmToolCOC.Checked = Boolean.Parse(Forms.Main.GetInstance().GetValueForFormatTab(Me, VALUE_SHOW_COC, Boolean.TrueString))
        dmToolCont.Checked = Boolean.Parse(Forms.Main.GetInstance().GetValueForFormatTab(Me, VALUE_SHOW_CONT, Boolean.TrueString))

        UpdateTabVisivility()

        ' VB treats Nothing and an empty string as equal here, so an empty saved value is handled
        ' like a missing one and the current orientation stays.
        Dim sv As String = Forms.Main.GetInstance().GetValueForFormatTab(Me, VALUE_SPLITTER_ORIENTATION, Nothing)
        If sv <> Nothing Then
            ' The parsed integer is assigned straight to the Orientation enum, and the saved
            ' distance for that orientation is applied next.
            SplitContainer1.Orientation = Integer.Parse(sv)
            FixSplitterDistance()
        End If

        'fix event of changing column "RefValue to MasterTable"
        dmProxySamples.SetColumnCaption_Master_RefValue("sys_loc_code", "Location Name")

        dmFormatOpened = True
    End Sub

    ''' <summary>
    ''' Pure forwarding to both proxies and the two child controls; no state of this form changes.
    ''' </summary>
    Public Sub Handler_BeforeEddOpen(ByVal sender As Object, ByVal e As EventArgsEdd) Implements ITabForm.Handler_BeforeEddOpen
        dmProxySamples.Handler_BeforeEddOpened(sender, e)
        dmProxyWLPurge.Handler_BeforeEddOpened(sender, e)
        ucFieldChemistry.Handler_BeforeEddOpened(sender, e)
        ucFieldCoc.Handler_BeforeEddOpened(sender, e)
    End Sub

    ''' <summary>
    ''' Runs with eddLoading True so that column changes made by loading do not each refilter. After
    ''' forwarding, it clears the samples grid's active cell and row, refreshes the child filters,
    ''' initialises the container control and re-enables the panel that Handler_AfterEddClosed
    ''' disabled.
    ''' </summary>
    Public Sub Handler_AfterEddOpen(ByVal sender As Object, ByVal e As EventArgsEdd) Implements ITabForm.Handler_AfterEddOpen
        eddLoading = True
        Dim ticksStart As Long = DateTime.Now.Ticks

        dmProxySamples.Handler_AfterEddOpened(sender, e)
        dmProxyWLPurge.Handler_AfterEddOpened(sender, e)
        ucFieldChemistry.Handler_AfterEddOpened(sender, e)
        ucFieldCoc.Handler_AfterEddOpened(sender, e)

        gridSamples.DisplayLayout.Override.RowSelectors = Infragistics.Win.DefaultableBoolean.True
        ' With no active row, CopyToChildren in the water level menu asks for a sample until the
        ' user picks one.
        gridSamples.ActiveCell = Nothing
        gridSamples.ActiveRow = Nothing

        FilterChildren()

        ' Uses the first entry of the format's CommentIndicator as text, so dmFormat must already
        ' be set by Handler_AfterFormatOpened and that collection must have at least one entry.
        CocContainerControl1.Initialise(e.Edd, e.Rvf, dmFormat.Edd.CommentIndicator(0).ToString)
        Enabled = True

        ' A DateTime tick is 100 nanoseconds, so dividing by 10,000,000 gives seconds; 25,000,000
        ' ticks become 2.5, shown as "2.50" by the N2 format.
        Dim timeSpent As Double = CDbl(DateTime.Now.Ticks - ticksStart) / 10000000

        ' The count covers samples plus field chemistry rows but not water level rows; Me.Name is
        ' this class's Name property, so the tab is reported by its type name.
        SyreRa.EDGE.Forms.Main.GetInstance().GetIntelligentBar().AddLine( _
            String.Format( _
                "Tab {0} processed {1} rows in {2} s", _
                Me.Name, dmProxySamples.Rows.Count + ucFieldChemistry.GetRowCount, timeSpent.ToString("N2")))

        eddLoading = False
    End Sub

    Public Sub Handler_BeforeEddSave(ByVal sender As Object, ByVal e As EventArgsEdd) Implements ITabForm.Handler_BeforeEddSave
    End Sub

    ''' <summary>
    ''' Only the panel is disabled; Handler_AfterEddOpen enables it again.
    ''' </summary>
    Public Sub Handler_AfterEddClosed(ByVal sender As Object, ByVal e As EventArgsEdd) Implements ITabForm.Handler_AfterEddClosed
        Me.Enabled = False
    End Sub

    ''' <summary>
    ''' The proxies refilter first, and FilterChildren then rebuilds the sample code list from what
    ''' is now selected or visible; the location filter handler below follows the same order.
    ''' </summary>
    Public Sub Handler_AfterTaskFilterChanged(ByVal sender As Object, ByVal e As EventArgsTaskFilter) Implements ITabForm.Handler_AfterTaskFilterChanged
        dmProxySamples.Handler_AfterTaskFilterChanged(sender, e)
        dmProxyWLPurge.Handler_AfterTaskFilterChanged(sender, e)
        FilterChildren()
    End Sub

    Public Sub Handler_AfterLocationFilterChanged(ByVal sender As Object, ByVal e As EventArgsLocationFilter) Implements ITabForm.Handler_AfterLocationFilterChanged
        dmProxySamples.Handler_AfterLocationFilterChanged(sender, e)
        dmProxyWLPurge.Handler_AfterLocationFilterChanged(sender, e)
        FilterChildren()
    End Sub

    Public Sub Handler_AfterLocationSelected(ByVal sender As Object, ByVal locationChooser As IApplicationComponentLocationChooser) Implements ITabForm.Handler_AfterLocationSelected
    End Sub

    ''' <summary>
    ''' Enabling and disabling act on panelContainer, not on the form itself.
    ''' </summary>
    Public Property Enabled() As Boolean Implements ITabForm.Enabled
        Get
            Return panelContainer.Enabled
        End Get
        Set(ByVal value As Boolean)
            panelContainer.Enabled = value
        End Set
    End Property

    Public ReadOnly Property Form() As Form Implements ITabForm.Form
        Get
            Return Me
        End Get
    End Property

    ''' <summary>
    ''' Returns the runtime type name rather than the control name, and this is the name used in the
    ''' intelligent bar line and for Lite forms.
    ''' </summary>
    Public ReadOnly Property Name() As String Implements ITabForm.Name
        Get
            Return Me.GetType.Name()
        End Get
    End Property

    Public Function GetToolTip() As ToolTip Implements ITabForm.GetToolTip
        Return Me.toolTip
    End Function

    Public Sub Handler_AfterTabSelected(ByVal sender As Object, ByVal selectedTab As Forms.ITabForm) Implements ITabForm.Handler_AfterTabSelected
        ' Each call passes a flag telling whether this tab is the one now selected.
        dmProxySamples.Handler_AfterTabSelected(sender, selectedTab, selectedTab Is Me)
        ucFieldChemistry.Handler_AfterTabSelected(sender, selectedTab, selectedTab Is Me)
    End Sub

    Public Sub Print() Implements ITabForm.Print
        dmProxySamples.Print()
    End Sub

    ''' <summary>
    ''' Concatenates rows from the samples proxy, the field chemistry proxy and the water level
    ''' proxy, in that order, skipping any that return Nothing. It returns Nothing only when all
    ''' three do. The first list that is not Nothing is extended in place with AddRange rather than
    ''' copied.
    ''' </summary>
    Public Function GetTabDataRows(ByVal tasks As System.Collections.Generic.List(Of SyreRa.EDGE.Task), ByVal locationRow As System.Data.DataRow) As System.Collections.Generic.List(Of System.Data.DataRow) Implements ITabForm.GetTabDataRows
        Dim resultList1 As List(Of DataRow) = dmProxySamples.GetTabDataRows(tasks, locationRow)
        Dim resultList2 As List(Of DataRow) = ucFieldChemistry.GetProxy().GetTabDataRows(tasks, locationRow)
        Dim resultList3 As List(Of DataRow) = dmProxyWLPurge.GetTabDataRows(tasks, locationRow)

        Dim resultList As List(Of DataRow) = Nothing
        If Not resultList1 Is Nothing Then resultList = resultList1
        If Not resultList2 Is Nothing Then
            If resultList Is Nothing Then
                resultList = resultList2
            Else
                resultList.AddRange(resultList2)
            End If
        End If
        If Not resultList3 Is Nothing Then
            If resultList Is Nothing Then
                resultList = resultList3
            Else
                resultList.AddRange(resultList3)
            End If
        End If
        Return resultList
    End Function

    ''' <summary>
    ''' Sample errors are always counted, water level errors only while that tab is shown, and field
    ''' result errors only while theirs is. A detail tab turns red when it has errors and at least
    ''' one location is selected; otherwise its appearance is reset. The sum is added to
    ''' countErrors: 2 passed in, with 1 sample, 3 water level and 0 field result errors, gives 6.
    ''' </summary>
    Public Sub EvaluateErrorCounter(ByVal tabRows As System.Collections.Generic.List(Of System.Data.DataRow), ByRef countErrors As Integer) Implements ITabForm.EvaluateErrorCounter
        Dim countErrors1 As Integer = 0
        Dim countErrors2 As Integer = 0
        Dim countErrors3 As Integer = 0
        dmProxySamples.EvaluateErrorCounter(tabRows, countErrors1)
        If dmToolWL.Checked Then
            dmProxyWLPurge.EvaluateErrorCounter(tabRows, countErrors2)
        End If
        If dmToolFR.Checked Then
            ucFieldChemistry.GetProxy().EvaluateErrorCounter(tabRows, countErrors3)
        End If

        ' Read fresh on each call from Main's location chooser.
        Dim locationCount As Integer = Main.GetInstance().GetLocationChooser().GetSelectedLocations().Count
        If countErrors2 = 0 OrElse locationCount = 0 Then
            UltraTabControl1.Tabs(TAB_INDEX_WL).Appearance.Reset()
        Else
            UltraTabControl1.Tabs(TAB_INDEX_WL).Appearance.BackColor = _
            System.Drawing.Color.Red
        End If

        If countErrors3 = 0 OrElse locationCount = 0 Then
            UltraTabControl1.Tabs(TAB_INDEX_FR).Appearance.Reset()
        Else
            UltraTabControl1.Tabs(TAB_INDEX_FR).Appearance.BackColor = _
            System.Drawing.Color.Red
        End If

        countErrors += countErrors1 + countErrors2 + countErrors3
    End Sub

    Public Sub EvaluateRowCounters(ByVal tabRows As System.Collections.Generic.List(Of System.Data.DataRow), ByRef countSpm As Integer, ByRef countSpmEdd As Integer, ByRef countEddAdHoc As Integer) Implements ITabForm.EvaluateRowCounters
        ' The same ByRef counters pass through all three proxies in turn, whether or not their
        ' tabs are shown.
        dmProxySamples.EvaluateRowCounters(tabRows, countSpm, countSpmEdd, countEddAdHoc)
        dmProxyWLPurge.EvaluateRowCounters(tabRows, countSpm, countSpmEdd, countEddAdHoc)
        ucFieldChemistry.GetProxy().EvaluateRowCounters(tabRows, countSpm, countSpmEdd, countEddAdHoc)
    End Sub

#End Region

    ''' <summary>
    ''' Fires for every column change in the samples proxy; only a change to the sample code column
    ''' refreshes the child filters, and never during EDD loading. The name comparison is
    ''' case-sensitive.
    ''' </summary>
    Private Sub SysSampleCodeUpdated(ByVal sender As Object, ByVal e As System.Data.DataColumnChangeEventArgs)
        If Not eddLoading AndAlso _
            e.Column.ColumnName.Equals(Me.sysSampleCodeColumn) Then

            Me.FilterChildren()
        End If
    End Sub

    ''' <summary>
    ''' Before a samples cell is activated, this refreshes the child filters. If the cell is the
    ''' sample code or location column of a row with an EDD master row, it collects the water level
    ''' rows holding the same location and sample code for gridSamples_AfterCellUpdate. Any other
    ''' cell leaves listRowsToUpdate Nothing, so an earlier capture is never reused.
    ''' </summary>
    Private Sub gridSamples_BeforeCellActivate(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.CancelableCellEventArgs) Handles gridSamples.BeforeCellActivate
        FilterChildren()
        Dim columnNameMaster As String = dmProxySamples.GetColumnNameMasterFromProxy(e.Cell.Column.Key)
        listRowsToUpdate = Nothing
        Dim drEdd As DataRow = dmProxySamples.GetEddMasterRow(DirectCast(e.Cell.Row.ListObject, DataRowView).Row)
        If Not drEdd Is Nothing Then
            If String.Compare(columnNameMaster, "sys_sample_code", True) = 0 _
                OrElse String.Compare(columnNameMaster, "sys_loc_code", True) = 0 _
            Then
                Dim locationCode As String = String.Empty
                Dim sampleCode As String = String.Empty
                ' Null values stay as empty strings before being turned into filter conditions.
                If Not drEdd.IsNull("sys_loc_code") Then
                    locationCode = drEdd.Item("sys_loc_code")
                End If
                If Not drEdd.IsNull("sys_sample_code") Then
                    sampleCode = drEdd.Item("sys_sample_code")
                End If
                ' GetEqualsString produces the comparison that follows each column name in the
                ' Select expression below.
                locationCode = Helpers.DataRowHelper.GetEqualsString(locationCode)
                sampleCode = Helpers.DataRowHelper.GetEqualsString(sampleCode)
                ' Both conditions must hold, so a water level row is picked up only when its
                ' sys_loc_code and sys_sample_code both match the sample's values before the edit.
                listRowsToUpdate = CType(dmProxyWLPurge.GetTableMaster(), DataTable).Select( _
                    String.Format("sys_loc_code {0} AND sys_sample_code {1}", _
                                    locationCode, sampleCode _
                ))
            End If
        End If
    End Sub

    ''' <summary>
    ''' Completes the pair begun in gridSamples_BeforeCellActivate. When rows were captured and the
    ''' updated cell is the sample code or location column, the cell's text goes into the same-named
    ''' column of each captured row. The capture is then cleared so that one edit applies once, and
    ''' the child filters are refreshed.
    ''' </summary>
    Private Sub gridSamples_AfterCellUpdate(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.CellEventArgs) Handles gridSamples.AfterCellUpdate
        'update WL as well
        If Not listRowsToUpdate Is Nothing AndAlso listRowsToUpdate.Count() <> 0 Then
            Dim columnNameMaster As String = dmProxySamples.GetColumnNameMasterFromProxy(e.Cell.Column.Key)
            If String.Compare(columnNameMaster, "sys_sample_code", True) = 0 _
                OrElse String.Compare(columnNameMaster, "sys_loc_code", True) = 0 _
            Then
                For Each drWL As DataRow In listRowsToUpdate
                    ' Writes the text shown in the cell; for example, editing a sample code from
                    ' S1 to S2 sets sys_sample_code to "S2" in every captured water level row.
                    drWL(columnNameMaster) = CType(e.Cell.Text, String)
                Next
                listRowsToUpdate = Nothing
                Me.FilterChildren()
            End If
        End If
    End Sub

    Private Sub gridSamples_AfterSelectChange(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.AfterSelectChangeEventArgs)
        FilterChildren()
    End Sub

    ''' <summary>
    ''' When a sample row is being deleted, rows with the same sys_sample_code are removed from the
    ''' EDD's ContractMagSPM_Bottles table, if that table exists, and the child filters are then
    ''' refreshed. Rows.Remove followed by AcceptChanges takes them out of the table outright rather
    ''' than marking them deleted. A null sample code skips the removal but still refreshes.
    ''' </summary>
    Private Sub proxySamples_RowDeleting(ByVal sender As Object, ByVal e As System.Data.DataRowChangeEventArgs)
        Dim strSampleCode As String = ""

        Dim strSysSampleColName As String = dmProxySamples.GetColumnNameMasterFromEDD("sys_sample_code")

        If Not e.Row.Item(strSysSampleColName) Is Nothing AndAlso Not IsDBNull(e.Row.Item(strSysSampleColName)) Then
            strSampleCode = e.Row.Item(strSysSampleColName)


            Dim tblMS As DataTable = dmFormat.Edd.Tables("ContractMagSPM_Bottles")

            If Not tblMS Is Nothing Then
                Dim dra() As DataRow


                ' Single quotes are doubled for the filter expression, so the code O'B1 is matched
                ' as 'O''B1'.
                dra = tblMS.Select(String.Format("{0} = '{1}'", "sys_sample_code", strSampleCode.Replace("'", "''")))

                If dra.Count > 0 Then
                    ' The loop walks the separate array returned by Select, so removing rows from
                    ' tblMS during the loop does not disturb it.
                    For Each dr As DataRow In dra
                        tblMS.Rows.Remove(dr)
                    Next
                    tblMS.AcceptChanges()
                End If
            End If
        End If


        FilterChildren()
    End Sub

#Region " Implementation of IReceiverSensorData "

    ''' <summary>
    ''' All five sensor data members pass straight to the field chemistry control.
    ''' </summary>
    Public Function IsValidToReceiveSensorData(ByRef notReadyReasonMessage As String) As Boolean _
        Implements IReceiverSensorData.IsValidToReceiveSensorData
        Return Me.ucFieldChemistry.IsValidToReceiveSensorData(notReadyReasonMessage)
    End Function

    Public Sub DisplayData(ByRef ultraGrid As Infragistics.Win.UltraWinGrid.UltraGrid, ByVal displayFlag As Boolean) _
        Implements IReceiverSensorData.DisplayData
        ucFieldChemistry.DisplayData(ultraGrid, displayFlag)
    End Sub

    Public Sub MergeData(ByRef rowEdd As DataRow, ByVal eddColumnName As String, ByVal value As Object) _
        Implements IReceiverSensorData.MergeData
        ucFieldChemistry.MergeData(rowEdd, eddColumnName, value)
    End Sub

    Public Sub ReceiveSensorData(ByRef sd As SensorData) Implements IReceiverSensorData.ReceiveSensorData
        ucFieldChemistry.ReceiveSensorData(sd)
    End Sub

    Public Sub ReceiveSensorDataEntry(ByRef sde As SensorDataEntry) Implements IReceiverSensorData.ReceiveSensorDataEntry
        Me.ucFieldChemistry.ReceiveSensorDataEntry(sde)
    End Sub

#End Region

#Region " Sample data "

    ' Receives a dictionary of column names and values representing valid
    ' sample data for the form.
    '
    ' Arguments include:
    '   sampleData - Sample data.
    '
    ' Returns nothing.
    Public Sub ReceiveSampleData(ByVal sampleData As Dictionary(Of String, String))
        ucFieldChemistry.ReceiveSampleData(sampleData)
    End Sub

#End Region

#Region " Private methods "

    ''' <summary>
    ''' Collects the distinct sample codes that the detail controls should show. Codes come from the
    ''' selected rows of the samples grid, or, when none are selected, from every row that is not
    ''' hidden. Selected rows S1, S1 and S2 give [S1, S2]; with no selection, visible S1 and S2 plus
    ''' a hidden S3 also give [S1, S2]. Field chemistry, COC and containers all receive the same
    ''' list, while the water level grid is not filtered here.
    ''' </summary>
    Private Sub FilterChildren()
        Dim SampleCodes As New List(Of String)
        Dim rows As List(Of Infragistics.Win.UltraWinGrid.UltraGridRow) = Helpers.UltraGridHelper.GetSelectedRowsUltra(gridSamples)
        For Each r As Infragistics.Win.UltraWinGrid.UltraGridRow In rows
            Dim CurSampleCode As String = CStr(dmProxySamples.GetValueFromRowMaster(r, FormatInfoEQEDD.FIELD_FieldSampleCode))
            If Not SampleCodes.Contains(CurSampleCode) Then
                SampleCodes.Add(CurSampleCode)
            End If
        Next
        If rows.Count = 0 Then
            For Each dgr As Infragistics.Win.UltraWinGrid.UltraGridRow In gridSamples.Rows
                ' A row counts only when neither Hidden nor HiddenResolved is True.
                If (dgr.Hidden Or dgr.HiddenResolved) = False Then
                    Dim CurSampleCode As String = CStr(dmProxySamples.GetValueFromRowMaster(dgr, FormatInfoEQEDD.FIELD_FieldSampleCode))
                    If Not SampleCodes.Contains(CurSampleCode) Then
                        SampleCodes.Add(CurSampleCode)
                    End If
                End If
            Next
        End If

        ucFieldChemistry.FilterSamples(SampleCodes)
        ucFieldCoc.FilterSamples(SampleCodes)

        CocContainerControl1.FilterSamples(SampleCodes)
    End Sub

    ''' <summary>
    ''' Applies the saved distance for the current orientation: height when stacked, width when side
    ''' by side. A missing or non-numeric value makes Integer.Parse throw, and that case, like a
    ''' saved 0, falls back to half the container. The half is computed with / and converted to
    ''' Integer with VB rounding to even, so a height of 301 gives 150.5 and is set as 150.
    ''' </summary>
    Private Sub FixSplitterDistance()
        If SplitContainer1.Orientation = Orientation.Horizontal Then
            Dim sv As String = Forms.Main.GetInstance().GetValueForFormatTab(Me, VALUE_SPLITTER_HEIGHT, Nothing)
            Try
                Dim value As Integer = Integer.Parse(sv)
                If value = 0 Then
                    SplitContainer1.SplitterDistance = SplitContainer1.Height / 2
                Else
                    SplitContainer1.SplitterDistance = value
                End If
            Catch ex As Exception
                SplitContainer1.SplitterDistance = SplitContainer1.Height / 2
            End Try
        ElseIf SplitContainer1.Orientation = Orientation.Vertical Then
            Dim sv As String = Forms.Main.GetInstance().GetValueForFormatTab(Me, VALUE_SPLITTER_WIDTH, Nothing)
            Try
                Dim value As Integer = Integer.Parse(sv)
                If value = 0 Then
                    SplitContainer1.SplitterDistance = SplitContainer1.Width / 2
                Else
                    SplitContainer1.SplitterDistance = value
                End If
            Catch ex As Exception
                SplitContainer1.SplitterDistance = SplitContainer1.Width / 2
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Shows each detail tab according to its toggle and collapses the detail panel only when all
    ''' four are off, which is also when the orientation switch is ignored. Once a format is open,
    ''' the location chooser's data status is refreshed; EvaluateErrorCounter's totals depend on
    ''' these same toggles.
    ''' </summary>
    Private Sub UpdateTabVisivility()
        UltraTabControl1.Tabs(TAB_INDEX_WL).Visible = dmToolWL.Checked
        UltraTabControl1.Tabs(TAB_INDEX_FR).Visible = dmToolFR.Checked
        UltraTabControl1.Tabs(TAB_INDEX_COC).Visible = dmToolCOC.Checked
        UltraTabControl1.Tabs(TAB_INDEX_CONT).Visible = dmToolCont.Checked

        SplitContainer1.Panel2Collapsed = Not dmToolWL.Checked AndAlso Not dmToolFR.Checked AndAlso Not dmToolCOC.Checked AndAlso Not dmToolCont.Checked

        If dmFormatOpened Then
            SyreRa.EDGE.Forms.Main.GetInstance.GetLocationChooser.UpdateDataStatus(Nothing)
        End If
    End Sub

#Region "Implementation of ITabExporterLite"

    ''' <summary>
    ''' Does nothing unless the samples proxy, the field chemistry proxy and the samples proxy's
    ''' format all exist. The manager is stored even when it is Nothing, and asking to enable
    ''' without a manager hides the toolbar and throws. Export is possible only when the samples
    ''' master table has the format's task column, its location column and a primary key. The
    ''' toolbar shows only when export is both possible and requested, and the "Export Enabled"
    ''' message appears only in that case.
    ''' </summary>
    Public Sub EnableExportToLite(ByVal liteManager As LiteManager, ByVal enableFlag As Boolean) Implements ITabExporterLite.EnableExportToLite
        If Not dmProxySamples Is Nothing AndAlso Not ucFieldChemistry.GetProxy() Is Nothing AndAlso Not dmProxySamples.GetFormat() Is Nothing Then
            dmLiteManager = liteManager
            If enableFlag = True AndAlso dmLiteManager Is Nothing Then
                UcGridMenu1.SetToolbarVisibility(False)
                Throw New NotSupportedException("Unable to enable EDGE Lite functionality, EDGE Lite manager is not assigned.")
            End If
            Dim sKeyTaskEDGE As String = dmFormat.FormatInfo.GetTaskCodeKey()
            Dim sKeyLocationEDGE As String = dmFormat.FormatInfo.GetLocationColKey()
            Dim tblFieldSample As DataTable = dmProxySamples.GetTableMaster()
            Dim bTaskColExists As Boolean = tblFieldSample.Columns.Contains(sKeyTaskEDGE)
            Dim bLocColExists As Boolean = tblFieldSample.Columns.Contains(sKeyLocationEDGE)
            ' A table with no primary key has an empty PrimaryKey array, which leaves export
            ' unavailable.
            Dim bKeyFieldExist As Boolean = tblFieldSample.PrimaryKey.Length > 0
            Dim bEnabled As Boolean = False
            If bTaskColExists AndAlso bLocColExists Then
                bEnabled = bKeyFieldExist
            End If
            UcGridMenu1.SetToolbarVisibility(If(bEnabled, enableFlag, False))
            If bEnabled AndAlso enableFlag Then
                UcGridMenu1.SetToolbarMessageInfo("Export Enabled")
            Else
                UcGridMenu1.SetToolbarMessageInfo(String.Empty)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Builds Lite forms from the samples proxy, adds sections for the shown detail tabs and hands
    ''' the forms to the manager. When no forms come back, the proxy's message is shown and nothing
    ''' is exported. With the field results tab shown, a lack of visible result columns stops the
    ''' whole export, not just that section.
    ''' </summary>
    Public Sub Handler_LiteToolbar_AddItemsToExport(ByVal sender As Object)
        If dmLiteManager Is Nothing Then Throw New NotSupportedException("EDGE Lite Export is not possible, EDGE Lite Manager is not set.")
        Dim strMessage As String = String.Empty
        Dim listLiteForms As List(Of LiteForm) = dmProxySamples.GetLiteForms(Me.Name, strMessage)
        If listLiteForms Is Nothing OrElse listLiteForms.Count = 0 Then
            MessageBox.Show(strMessage, "Unable to export data.", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return
        End If
        If dmToolFR.Checked Then
            If ucFieldChemistry.GetProxy().IsVisibleResultColumns() = False Then
                MessageBox.Show("Unable to export data." & vbCrLf & vbCrLf & "There are no visible field results.", "Information", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return
            End If
            With ucFieldChemistry.GetProxy()
                For Each liteFormItem As LiteForm In listLiteForms
                    .AddToLiteForm_Detail(liteFormItem, "Field Results", False)
                Next
            End With
        End If
        ' Water level data goes into every form as a master section, while COC and container data
        ' are never added.
        If dmToolWL.Checked Then
            For Each liteFormItem As LiteForm In listLiteForms
                dmProxyWLPurge.AddToLiteForm_Master(liteFormItem, "Water Level / Purge")
            Next
        End If

        dmLiteManager.AddToExport(listLiteForms)
    End Sub

#End Region

#End Region

End Class
