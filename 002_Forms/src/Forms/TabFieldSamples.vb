' Implements a tab form for field samples. An upper samples grid is bound through one
' DataTableProxyMulti, and a lower area holds tabs for water level and purge data (a second
' proxy), field results, COC and containers. Selecting or editing samples in the upper grid leads
' to FilterChildren, which passes the chosen sample codes to the lower controls, so many handlers
' end by calling it. The host calls the ITabForm handlers in this order: format opened stores the
' format and restores saved tab visibility and splitter layout, EDD open loads every proxy and
' re-enables the panel, and EDD close disables it. Toolbar and splitter choices are saved per
' format through Main's format-tab values, and most interface members forward to the samples proxy
' or the field chemistry control.
Imports SyreRa.EDGE
Imports SyreRa.EDGE.Forms
Imports SyreRa.EDGE.BaseForms.Forms

Namespace Forms
Public Class TabFieldSamples
    Inherits BaseFormMenu
    Implements SyreRa.EDGE.Forms.ITabForm, SyreRa.EDGE.Forms.ITabRowsCount, SyreRa.EDGE.Forms.ITabSpmData, SyreRa.EDGE.IReceiverSensorData, SyreRa.EDGE.Forms.ITabExporterLite, SyreRa.EDGE.BaseForms.Interfaces.ICustomFileForm, SyreRa.EDGE.BaseForms.Interfaces.ICustomGridForm, SyreRa.EDGE.BaseForms.Interfaces.ICustomViewForm, SyreRa.EDGE.BaseForms.Interfaces.ICustomAttachmentsForm, SyreRa.EDGE.BaseForms.Interfaces.ICustomNavigateForm, SyreRa.EDGE.BaseForms.Interfaces.ICustomEditForm

    ''' <summary>
    ''' Positions of the four lower tabs inside UltraTabControl1; UpdateTabVisivility and the
    ''' custom-tool handler index Tabs with them, so they must follow the designer's tab order.
    ''' </summary>
    Private Shared TAB_INDEX_WL As Integer = 0
    Private Shared TAB_INDEX_FR As Integer = 1
    Private Shared TAB_INDEX_COC As Integer = 2
    Private Shared TAB_INDEX_CONT As Integer = 3

    ''' <summary>
    ''' Proxy that binds the samples grid to the field samples table; FilterChildren reads sample
    ''' codes from its rows, and this form handles its ColumnChanged and RowDeleting events.
    ''' </summary>
    Private dmProxySamples As SyreRa.EDGE.Data.DataTableProxyMulti
    Private dmLoaded As Boolean = False ' this will become true once everything is loaded up, since, the Form load event fires before form data activates.

    ''' <summary>
    ''' Second proxy, for the WaterLevel_Purge table, bound to gridPurge and driven by the bottom
    ''' UcGridMenu2; its rows carry sys_loc_code and sys_sample_code, which link them to a sample.
    ''' </summary>
    Private dmProxyWLPurge As SyreRa.EDGE.Data.DataTableProxyMulti


    ' For updating grid column
    Private listRowsToUpdate() As DataRow

    'toolbar stuff
    Private dmToolWL, dmToolFR, dmToolCOC, dmToolCont As Infragistics.Win.UltraWinToolbars.StateButtonTool
    ''' <summary>
    ''' Keys for per-format settings saved through SetValueForFormatTab and read back in
    ''' Handler_AfterFormatOpened and FixSplitterDistance; the toolbar tools are also created with
    ''' these keys, so the custom-tool handler can match on tool.Key.
    ''' </summary>
    Private Shared ReadOnly VALUE_SPLITTER_ORIENTATION As String = "splitterOrientation"
    Private Shared ReadOnly VALUE_SPLITTER_WIDTH As String = "splitterWidth"
    Private Shared ReadOnly VALUE_SPLITTER_HEIGHT As String = "splitterHeight"
    Private Shared ReadOnly VALUE_SHOW_WL As String = "showWL"
    Private Shared ReadOnly VALUE_SHOW_FR As String = "showFR"
    Private Shared ReadOnly VALUE_SHOW_COC As String = "showCOC"
    Private Shared ReadOnly VALUE_SHOW_CONT As String = "showCont"

    ''' <summary>
    ''' Master column name behind the EDD column sys_sample_code, resolved once in the constructor
    ''' so SysSampleCodeUpdated can compare it with DataColumn names.
    ''' </summary>
    Private sysSampleCodeColumn As String = String.Empty
    ''' <summary>
    ''' True only while Handler_AfterEddOpen runs, so the ColumnChanged events raised while rows
    ''' load do not refilter the lower tabs for every cell.
    ''' </summary>
    Private eddLoading As Boolean = False
    ''' <summary>
    ''' Set at the end of Handler_AfterFormatOpened; until then toolbar clicks do not select tabs
    ''' and UpdateTabVisivility does not touch the location chooser.
    ''' </summary>
    Private dmFormatOpened As Boolean = False
    ''' <summary>
    ''' Wraps gridSamples and raises AfterSelectChange, which this form handles by refiltering the
    ''' lower controls.
    ''' </summary>
    Private dmHelperSelectionReducerSamples As Helpers.UltraGridHelper_SelectionReducer

    ''' <summary>
    ''' Format from the last format-opened event, kept even while the tab is hidden;
    ''' Handler_AfterEddOpen, row deletion, Lite export and voice or sketch attachment read it, so a
    ''' format must have been opened before any of them run.
    ''' </summary>
    Private dmFormat As SyreRa.EDGE.Format
    ''' <summary>
    ''' Assigned by EnableExportToLite and required by Handler_LiteToolbar_AddItemsToExport, which
    ''' throws while it is Nothing.
    ''' </summary>
    Private dmLiteManager As LiteManager

    ''' <summary>
    ''' Wires everything once: both proxies with their columns and grid bindings, the table names of
    ''' the bottom control, the toolbars and the event handlers. Layout stays suspended for the
    ''' whole setup and resumes at the end. No data is loaded here; rows arrive later through
    ''' Handler_AfterEddOpen.
    ''' </summary>
    Public Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
        ' initialized controls, for sure do not recieve window OnLoad event so
        ' we put it here.
        Me.SuspendLayout()

        ' The samples grid reports selection changes through this helper, and each change
        ' refilters the lower tabs.
        Me.dmHelperSelectionReducerSamples = New Helpers.UltraGridHelper_SelectionReducer(Me.gridSamples)
        AddHandler Me.dmHelperSelectionReducerSamples.AfterSelectChange, AddressOf Me.gridSamples_AfterSelectChange

        ' top
        Me.dmProxySamples = New SyreRa.EDGE.Data.DataTableProxyMulti()
        Me.dmProxySamples.TableNameMaster = SyreRa.EDGE.FormatInfoEQEDD.TABLE_FieldSamples
        ' TableSpm links this proxy to the SPM sample table, while the purge proxy below sets
        ' None.
        Me.dmProxySamples.TableSpm = SyreRa.EDGE.Data.DataTableProxyMulti.SpmTables.ContractMagSPM_Samples

        ' setup grid columns
        Me.dmProxySamples.AddMappingMaster("sys_sample_code", "sys_sample_code")
        ' Each call links two column names, and the second name is the one the display,
        ' completeness and lookup calls below use. For example, matrix_code pairs with
        ' sample_matrix_code, shown as Matrix, and scheduled_task_code pairs with task_code, which
        ' is read back when purge lines are added.
        Me.dmProxySamples.AddMappingMaster("sample_name", "sample_name")
        Me.dmProxySamples.AddMappingMaster("sys_loc_code", "sys_loc_code")
        Me.dmProxySamples.AddMappingMaster("matrix_code", "sample_matrix_code")
        Me.dmProxySamples.AddMappingMaster("parent_sample_code", "parent_sample_code")
        Me.dmProxySamples.AddMappingMaster("start_depth", "start_depth")
        Me.dmProxySamples.AddMappingMaster("end_depth", "end_depth")
        Me.dmProxySamples.AddMappingMaster("depth_unit", "depth_unit")
        Me.dmProxySamples.AddMappingMaster("composite_yn", "composite_yn")
        Me.dmProxySamples.AddMappingMaster("sample_class", "sample_class")
        Me.dmProxySamples.AddMappingMaster("sampler", "sampler")
        Me.dmProxySamples.AddMappingMaster("sampling_company_code", "sampling_company_code")
        Me.dmProxySamples.AddMappingMaster("sample_source", "sample_source")
        Me.dmProxySamples.AddMappingMaster("sample_type_code", "sample_type_code")
        Me.dmProxySamples.AddMappingMaster("sample_method", "sampling_method")
        Me.dmProxySamples.AddMappingMaster("scheduled_task_code", "task_code")
        Me.dmProxySamples.AddMappingMaster("remark", "comment")
        Me.dmProxySamples.AddMappingMaster("medium_code", "medium")
        Me.dmProxySamples.AddMappingMaster("sample_id", "spm_sample_id")

        ' setup grid columns
        Me.dmProxySamples.ShowColumnMaster("sys_sample_code", GetType(String), "Sample ID", False)
        ' Location code is a dynamic column configured from the format's location table key. The
        ' next line adds a Location Name column looked up in the location table by the same
        ' sys_loc_code value, and Handler_AfterFormatOpened sets its caption again.
        Me.dmProxySamples.ShowColumnMaster_DynamicColumn("sys_loc_code", "Location Code", New ProxyColumnConfigurator_Location(FormatInfo.GetInstance.GetLocationTableKey()), False)
        Me.dmProxySamples.ShowColumnMaster_RefValue("sys_loc_code", "Location Name", SyreRa.EDGE.FormatInfoEQEDD.TABLE_Location, SyreRa.EDGE.FormatInfoEQEDD.FIELD_LocationNameKey)
        Me.dmProxySamples.ShowColumnMaster("sampler", GetType(String), "Sampler", False)
        Me.dmProxySamples.ShowColumnMaster("sampling_company_code", GetType(String), "Sampling Company", False)
        Me.dmProxySamples.ShowColumnMaster("sample_date", GetType(DateTime), "Sampling Date", False)
        Me.dmProxySamples.ShowColumnMaster("sent_to_lab_date", GetType(DateTime), "Sent to Lab Date", False)
        Me.dmProxySamples.ShowColumnMaster("sample_type_code", GetType(String), "Sample Type", False)
        Me.dmProxySamples.ShowColumnMaster("sample_matrix_code", GetType(String), "Matrix", False)
        Me.dmProxySamples.ShowColumnMaster("start_depth", GetType(String), "Start Depth", False)
        Me.dmProxySamples.ShowColumnMaster("end_depth", GetType(String), "End Depth", False)
        Me.dmProxySamples.ShowColumnMaster("depth_unit", GetType(String), "Depth Unit", False)
        Me.dmProxySamples.ShowColumnMaster("composite_yn", GetType(String), "Composite (Y/N)", False)
        Me.dmProxySamples.ShowColumnMaster("composite_desc", GetType(String), "Composite Description", False)
        ' The parent sample configurator receives the names of the sample, parent and location
        ' columns of this same table.
        Me.dmProxySamples.ShowColumnMaster_DynamicColumn("parent_sample_code", "Parent Sample ID", New ProxyColumnConfigurator_ParentSample("sys_sample_code", "parent_sample_code", "sys_loc_code"), False)
        Me.dmProxySamples.ShowColumnMaster("comment", GetType(String), "Remark", False)

        ' These six columns are registered for the proxy's completeness check of each sample row.
        Me.dmProxySamples.AddCompletnessCheckAll("sys_sample_code")
        Me.dmProxySamples.AddCompletnessCheckAll("sys_loc_code")
        Me.dmProxySamples.AddCompletnessCheckAll("sample_date")
        Me.dmProxySamples.AddCompletnessCheckAll("sample_type_code")
        Me.dmProxySamples.AddCompletnessCheckAll("sample_matrix_code")
        Me.dmProxySamples.AddCompletnessCheckAll("sampler")

        ' Copied rows leave out the sample ID, so RowCopyPaste and RowCopyPasteLocation produce
        ' rows without the source's sys_sample_code.
        Me.dmProxySamples.DoNotCopyColumnOnCopy("sys_sample_code")

        ' Bind grid
        Me.dmProxySamples.AssignUltraGrid(Me.gridSamples, Me)

        ' Card width is set here and again in both InitializeLayout handlers, which run each time
        ' a grid layout is initialised.
        Me.dmProxySamples.DefaultWidthForCardView = 250
        AddHandler Me.gridSamples.InitializeLayout, AddressOf Me.gridSamples_InitializeLayout

        'Left
        dmProxyWLPurge = New SyreRa.EDGE.Data.DataTableProxyMulti()

        ' The purge table has no SPM link, unlike the samples proxy.
        dmProxyWLPurge.TableNameMaster = "WaterLevel_Purge"
        dmProxyWLPurge.TableSpm = SyreRa.EDGE.Data.DataTableProxyMulti.SpmTables.None

        ' setup grid columns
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

        dmProxyWLPurge.ShowColumnMaster_Splitter("Water Level Data", 1)
        dmProxyWLPurge.ShowColumnMaster_Splitter("Volume Calculations", 16)
        dmProxyWLPurge.ShowColumnMaster_Splitter("Purging Data", 22)

        dmProxyWLPurge.DisableProxyColumnFile = True

        dmProxyWLPurge.AssignUltraGrid(Me.gridPurge, Me)

        dmProxyWLPurge.DefaultWidthForCardView = 250
        AddHandler Me.gridPurge.InitializeLayout, AddressOf Me.gridPurge_InitializeLayout

        ' ********************* Bottom *********************
        Me.ucFieldChemistry.TableNameSample = SyreRa.EDGE.FormatInfoEQEDD.TABLE_FieldSamples
        ' The field chemistry control is told which tables hold samples, results, calibration and
        ' equipment; FilterChildren later filters it by sample code.
        Me.ucFieldChemistry.TableNameResult = SyreRa.EDGE.FormatInfoEQEDD.TABLE_FieldResults
        Me.ucFieldChemistry.TableNameCalibration = FormatInfo.TABLE_Calibration
        Me.ucFieldChemistry.TableNameEquipment = FormatInfo.TABLE_Equipment

        ' Field chemistry detail rows take the matrix and field lab name from their sample master
        ' row.
        Me.ucFieldChemistry.GetProxy.CopyMasterToDetail("sample_matrix_code")
        Me.ucFieldChemistry.GetProxy.CopyMasterToDetail("field_lab_name_code")

        ''' ************************ Toolbar Stuff ****************
        Me.dmToolWL = New Infragistics.Win.UltraWinToolbars.StateButtonTool(VALUE_SHOW_FR)
        Me.dmToolWL.SharedProps.Caption = My.Resources.ShowWL
        Me.dmToolWL.SharedPropsInternal.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.TextOnlyAlways
        ' Every show tool starts checked, so all four tabs appear until Handler_AfterFormatOpened
        ' reads the saved choice.
        Me.dmToolWL.Checked = True

        ' The results tool takes the key showWL, while the water-level tool above takes showFR.
        ' Handler_GridMenu1_ActionCustomTool and Handler_AfterFormatOpened match on these same
        ' keys, so the tab shown and the saved setting follow the tool object, and a key change
        ' must be made in all three places.
        Me.dmToolFR = New Infragistics.Win.UltraWinToolbars.StateButtonTool(VALUE_SHOW_WL)
        Me.dmToolFR.SharedProps.Caption = My.Resources.ShowFR
        Me.dmToolFR.SharedPropsInternal.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.TextOnlyAlways
        Me.dmToolFR.Checked = True

        Me.dmToolCOC = New Infragistics.Win.UltraWinToolbars.StateButtonTool(VALUE_SHOW_COC)
        Me.dmToolCOC.SharedProps.Caption = My.Resources.ShowCOC
        Me.dmToolCOC.SharedPropsInternal.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.TextOnlyAlways
        Me.dmToolCOC.Checked = True

        Me.dmToolCont = New Infragistics.Win.UltraWinToolbars.StateButtonTool(VALUE_SHOW_CONT)
        Me.dmToolCont.SharedProps.Caption = My.Resources.ShowContainers
        Me.dmToolCont.SharedPropsInternal.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.TextOnlyAlways
        Me.dmToolCont.Checked = True

        ' The orientation tool is not kept in a field; the handler finds it by key prefix and does
        ' not use its checked state to decide the orientation.
        Dim ToolSwitchOrientation As New Infragistics.Win.UltraWinToolbars.StateButtonTool(VALUE_SPLITTER_ORIENTATION)
        ToolSwitchOrientation.SharedProps.Caption = My.Resources.SwitchPosition
        ToolSwitchOrientation.SharedPropsInternal.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.TextOnlyAlways
        ToolSwitchOrientation.Checked = False
        ' The custom tools added below raise CustomMenuActionExecuted, which
        ' Handler_GridMenu1_ActionCustomTool handles.
        AddHandler Me.CustomMenuActionExecuted, AddressOf Handler_GridMenu1_ActionCustomTool
        ' All five tools go into the Layout group in this order.
        Me.AddTool(Me.dmToolCont, "Layout")
        Me.AddTool(Me.dmToolWL, "Layout")
        Me.AddTool(Me.dmToolFR, "Layout")
        Me.AddTool(Me.dmToolCOC, "Layout")
        Me.AddTool(ToolSwitchOrientation, "Layout")
        ' Setup Toolbars
        Me.HideTool(BaseFormMenu.MenuActions.NextDataMode)
        ' These five standard tools are hidden on the top toolbar.
        Me.HideTool(BaseFormMenu.MenuActions.PreviousDataMode)
        Me.HideTool(BaseFormMenu.MenuActions.ToggleView)
        Me.HideTool(BaseFormMenu.MenuActions.AttachFiles)
        Me.HideTool(BaseFormMenu.MenuActions.Filter)


        ' Only SelectAll, SelectInvert and SelectNone are routed to StandardMenuActionExecuted;
        ' Handler_GridMenu1_GridMenuAction throws for any other action, so registering another one
        ' here needs a matching Case.
        AddHandler Me.StandardMenuActionExecuted, AddressOf Me.Handler_GridMenu1_GridMenuAction
        Me.RaiseEventFor(BaseFormMenu.MenuActions.SelectAll)
        Me.RaiseEventFor(BaseFormMenu.MenuActions.SelectInvert)
        Me.RaiseEventFor(BaseFormMenu.MenuActions.SelectNone)

        ' bottom toolbar
        Me.UcGridMenu2.HideTool(GenericForms.ucGridMenu.GridMenuActions.AttachFile)
        ' The bottom menu acts on the purge proxy, and only AddLine is raised to
        ' Handler_GridMenu2_GridMenuAction.
        Me.UcGridMenu2.HideTool(GenericForms.ucGridMenu.GridMenuActions.FilterToggle)
        Me.UcGridMenu2.AssignProxyMulti(Me.dmProxyWLPurge)
        Me.UcGridMenu2.RaiseEventFor(GenericForms.ucGridMenu.GridMenuActions.AddLine)
        AddHandler Me.UcGridMenu2.GridMenuAction, AddressOf Me.Handler_GridMenu2_GridMenuAction


        ' process with original design
        SplitContainer1.Orientation = Orientation.Horizontal
        ' The column name is fixed here for SysSampleCodeUpdated; the two handlers below keep the
        ' lower tabs in step with edits and deletions in the samples table.
        Me.sysSampleCodeColumn = Me.dmProxySamples.GetColumnNameMasterFromEDD("sys_sample_code")
        AddHandler Me.dmProxySamples.ColumnChanged, AddressOf SysSampleCodeUpdated
        AddHandler Me.dmProxySamples.RowDeleting, AddressOf proxySamples_RowDeleting
        Me.ResumeLayout()
    End Sub

    ''' -----------------------------------------------------------------------------
    ''' 
    ''' Name       :  Handler_GridMenu1_ActionCustomTool
    ''' 
    ''' Description:  Handles actions from toolbar
    ''' 
    ''' Parameters :  sender object instance that called this
    '''               tool is toolbar that was clicked
    ''' 
    ''' Returns    :  nothing
    ''' 
    ''' -----------------------------------------------------------------------------
    Private Sub Handler_GridMenu1_ActionCustomTool(ByVal sender As Object, ByVal tool As Infragistics.Win.UltraWinToolbars.ToolBase)

        ' Each show-tool branch first updates tab visibility, then saves the tool's checked state
        ' under its key, and once a format is open selects the tab just shown; unchecking a tool
        ' only hides its tab. Keys compare case-insensitively.
        If String.Compare(Me.VALUE_SHOW_FR, tool.Key, True) = 0 Then
            Me.UpdateTabVisivility()
            SyreRa.EDGE.Forms.Main.GetInstance.SetValueForFormatTab(Me, Me.VALUE_SHOW_FR, Me.dmToolWL.Checked)
            If dmFormatOpened Then
                If Me.dmToolWL.Checked Then
                    Me.UltraTabControl1.Tabs(TAB_INDEX_WL).Selected = True
                End If
            End If
        ElseIf String.Compare(Me.VALUE_SHOW_WL, tool.Key, True) = 0 Then
            Me.UpdateTabVisivility()
            SyreRa.EDGE.Forms.Main.GetInstance.SetValueForFormatTab(Me, Me.VALUE_SHOW_WL, Me.dmToolFR.Checked)
            If dmFormatOpened Then
                If Me.dmToolFR.Checked Then
                    Me.UltraTabControl1.Tabs(TAB_INDEX_FR).Selected = True
                End If
            End If
        ElseIf String.Compare(Me.VALUE_SHOW_CONT, tool.Key, True) = 0 Then
            Me.UpdateTabVisivility()
            SyreRa.EDGE.Forms.Main.GetInstance.SetValueForFormatTab(Me, Me.VALUE_SHOW_CONT, Me.dmToolCont.Checked)
            If dmFormatOpened Then
                If Me.dmToolCont.Checked Then

                    Me.UltraTabControl1.Tabs(TAB_INDEX_CONT).Selected = True
                End If
            End If

        ElseIf String.Compare(Me.VALUE_SHOW_COC, tool.Key, True) = 0 Then

            Me.UpdateTabVisivility()
            SyreRa.EDGE.Forms.Main.GetInstance.SetValueForFormatTab(Me, Me.VALUE_SHOW_COC, Me.dmToolCOC.Checked)
            If dmFormatOpened Then
                If Me.dmToolCOC.Checked Then
                    Me.UltraTabControl1.Tabs(TAB_INDEX_COC).Selected = True
                End If
            End If
        ElseIf (tool.Key.StartsWith(Me.VALUE_SPLITTER_ORIENTATION) AndAlso Me.SplitContainer1.Panel2Collapsed = False) Then

            ' Side-by-side panes put the samples grid in card view, and stacked panes return it to
            ' rows; the proxy gets the same setting so its card-view handling matches the grid.
            If Me.SplitContainer1.Orientation = Orientation.Horizontal Then
                Me.SplitContainer1.Orientation = Orientation.Vertical
                Me.gridSamples.DisplayLayout.Bands(0).CardView = True
                Me.dmProxySamples.CardView(True, True)
            Else
                Me.SplitContainer1.Orientation = Orientation.Horizontal
                Me.gridSamples.DisplayLayout.Bands(0).CardView = False
                Me.dmProxySamples.CardView(False, True)
            End If
            ' The orientation changes first so that FixSplitterDistance reads the saved height or
            ' width for the new orientation.
            Me.FixSplitterDistance()
            ' Saved as the enum's integer value (Horizontal 0, Vertical 1) and parsed back with
            ' Integer.Parse in Handler_AfterFormatOpened.
            SyreRa.EDGE.Forms.Main.GetInstance.SetValueForFormatTab(Me, Me.VALUE_SPLITTER_ORIENTATION, CInt(Me.SplitContainer1.Orientation))

        End If

    End Sub

    ''' -----------------------------------------------------------------------------
    ''' 
    ''' Name       :  Handler_GridMenu1_GridMenuAction
    ''' 
    ''' Description:  handles actions within the toolbar
    ''' 
    ''' Parameters :  sender instance called this
    '''               action what to do.
    ''' 
    ''' Returns    :  nothing
    ''' 
    ''' -----------------------------------------------------------------------------
    Private Sub Handler_GridMenu1_GridMenuAction(ByVal sender As Object, ByVal action As BaseFormMenu.MenuActions)
        Select Case action
            Case BaseFormMenu.MenuActions.SelectAll
                ' Only this toolbar path passes True as the second argument; the ICustomGridForm
                ' Select methods below call SelectRows without it.
                Me.dmProxySamples.SelectRows(Enums.RowSelectionMode.SelectAll, True)
            Case BaseFormMenu.MenuActions.SelectInvert
                Me.dmProxySamples.SelectRows(Enums.RowSelectionMode.SelectInvert, True)
            Case BaseFormMenu.MenuActions.SelectNone
                Me.dmProxySamples.SelectRows(Enums.RowSelectionMode.SelectNone, True)
            Case Else
                Throw New NotSupportedException("Not supported toolbar action")
        End Select
    End Sub
    ''' -----------------------------------------------------------------------------
    ''' 
    ''' Name       :  Handler_GridMenu2_GridMenuAction
    ''' 
    ''' Description:  hadles actions initiated from grid 1 (bottom grid) toolbar
    ''' 
    ''' Parameters :  sender object that called this (GridMenu)
    '''               action action that was called.
    ''' 
    ''' Returns    :  nothing
    ''' 
    ''' -----------------------------------------------------------------------------
    Private Sub Handler_GridMenu2_GridMenuAction(ByVal sender As Object, ByVal action As GenericForms.ucGridMenu.GridMenuActions)
        Select Case action
            Case GenericForms.ucGridMenu.GridMenuActions.AddLine
                ' Adding a purge line needs an active sample row; without one the user gets a
                ' message and nothing is added.
                If Me.gridSamples.ActiveRow Is Nothing Then
                    MessageBox.Show("Please select a Sample first.")
                Else


                    ' New purge lines are built from the samples proxy's selected EDD rows, but
                    ' the task code is read from the active row only, so a selection that spans
                    ' several tasks still receives the active row's task code.
                    Me.dmProxyWLPurge.AddRows(Me.dmProxySamples.GetSelectedRowsEdd, Me.dmProxySamples.GetValueFromRowMaster(Me.gridSamples.ActiveRow, "task_code"), "Field Sample", True, Nothing)

                    ' Refilters so the lower tabs follow the current selection after the add.
                    Me.FilterChildren()
                End If

        End Select
    End Sub


    ' Loading
    Private Sub TabFieldSamples_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        If Not Me.dmLoaded Then


            ' The field chemistry control receives the samples grid once, on the first Load.
            Me.ucFieldChemistry.SetGridSamples(Me.gridSamples)

            Me.dmLoaded = True
        End If
    End Sub

    ''' <summary>
    ''' Splitter moves are saved only after the first Load, so layout changes made before then are
    ''' not stored. The distance goes under the height key when the panes are stacked and under the
    ''' width key when they sit side by side, matching what FixSplitterDistance reads.
    ''' </summary>
    Private Sub Handler_SplitterMoved(ByVal sender As Object, ByVal e As SplitterEventArgs) Handles SplitContainer1.SplitterMoved
        If Me.dmLoaded Then
            If Me.SplitContainer1.Orientation = Orientation.Horizontal Then
                SyreRa.EDGE.Forms.Main.GetInstance.SetValueForFormatTab(Me, Me.VALUE_SPLITTER_HEIGHT, Me.SplitContainer1.SplitterDistance)
            Else
                SyreRa.EDGE.Forms.Main.GetInstance.SetValueForFormatTab(Me, Me.VALUE_SPLITTER_WIDTH, Me.SplitContainer1.SplitterDistance)
            End If

        End If
    End Sub

    Private Sub gridPurge_InitializeLayout(sender As Object, e As Infragistics.Win.UltraWinGrid.InitializeLayoutEventArgs) Handles gridPurge.InitializeLayout
        ' The purge grid is always in card view, whatever the splitter orientation.
        Me.gridPurge.DisplayLayout.Bands(0).CardView = True
        Me.dmProxyWLPurge.DefaultWidthForCardView = 250
    End Sub

    Private Sub gridSamples_InitializeLayout(sender As Object, e As Infragistics.Win.UltraWinGrid.InitializeLayoutEventArgs) Handles gridSamples.InitializeLayout
        Me.dmProxySamples.DefaultWidthForCardView = 250
    End Sub

    Private Sub ucFieldCoc_COCChange(sender As Object, e As SyreRa.EDGE.ucFieldCoc.COCEventArgs) Handles ucFieldCoc.COCChange
        ' Picking a COC in ucFieldCoc points the container control at that COC id.
        Me.CocContainerControl1.COC_Id = e.COCId
    End Sub
    ''' -----------------------------------------------------------------------------
    ''' 
    ''' Name       :  Handler_AfterFormatOpened
    ''' 
    ''' Description:  handles format opened event
    ''' 
    ''' Parameters :  sender object that called this
    '''               e data for the event
    ''' 
    ''' Returns    :  nothing
    ''' 
    ''' -----------------------------------------------------------------------------
    Public Sub Handler_AfterFormatOpened(ByVal sender As Object, ByVal e As EventArgsFormat) Implements ITabForm.Handler_AfterFormatOpened
        ' The format is stored before the visibility check, so a hidden tab still has it for later
        ' EDD and export calls. A hidden tab skips everything else, and dmFormatOpened stays False
        ' until an opening happens while the tab is visible.
        Me.dmFormat = e.Format
        If Not Me.Visible Then
            Return
        End If

        ' The proxies and child controls receive the event before the saved settings are applied.
        Me.dmProxySamples.Handler_AfterFormatOpened(sender, e)
        Me.dmProxyWLPurge.Handler_AfterFormatOpened(sender, e)
        Me.ucFieldChemistry.Handler_AfterFormatOpened(sender, e)
        Me.ucFieldCoc.Handler_AfterFormatOpened(sender, e)

        ' Saved values default to True, so a new format shows every tab; Boolean.Parse accepts
        ' True or False in any case and throws FormatException on anything else. Each key is read
        ' into the tool created with that key.
        Me.dmToolWL.Checked = Boolean.Parse(SyreRa.EDGE.Forms.Main.GetInstance.GetValueForFormatTab(Me, VALUE_SHOW_FR, Boolean.TrueString))
        Me.dmToolFR.Checked = Boolean.Parse(SyreRa.EDGE.Forms.Main.GetInstance.GetValueForFormatTab(Me, VALUE_SHOW_WL, Boolean.TrueString))
        Me.dmToolCOC.Checked = Boolean.Parse(SyreRa.EDGE.Forms.Main.GetInstance.GetValueForFormatTab(Me, VALUE_SHOW_COC, Boolean.TrueString))
        Me.dmToolCont.Checked = Boolean.Parse(SyreRa.EDGE.Forms.Main.GetInstance.GetValueForFormatTab(Me, VALUE_SHOW_CONT, Boolean.TrueString))
        ' Visibility is applied once, after all four tools are set.
        Me.UpdateTabVisivility()

        ' In VB, both Nothing and an empty string compare equal to Nothing, so either one skips
        ' the orientation restore and the Horizontal orientation set in the constructor stays.
        Dim orientationTxt As String = SyreRa.EDGE.Forms.Main.GetInstance.GetValueForFormatTab(Me, VALUE_SPLITTER_ORIENTATION, Nothing)
        If orientationTxt <> Nothing Then
            Me.SplitContainer1.Orientation = CType(Integer.Parse(orientationTxt), Global.System.Windows.Forms.Orientation)
            Me.FixSplitterDistance()
        End If

        ' The caption is set again after the proxy has processed the new format.
        Me.dmProxySamples.SetColumnCaption_Master_RefValue("sys_loc_code", "Location Name")

        ' Set last, so tab selection and location status updates wait until all settings are in
        ' place.
        Me.dmFormatOpened = True
    End Sub


    ''' -----------------------------------------------------------------------------
    ''' 
    ''' Name       :  Handler_BeforeEddOpen
    ''' 
    ''' Description:  executes logic before edd is open
    ''' 
    ''' Parameters :  sender object that called this
    '''               e data for the event
    ''' 
    ''' Returns    :  nothing
    ''' 
    ''' -----------------------------------------------------------------------------
    Public Sub Handler_BeforeEddOpen(sender As Object, e As EventArgsEdd) Implements ITabForm.Handler_BeforeEddOpen
        ' Components are notified in the same order as for the other EDD events: samples proxy,
        ' purge proxy, field chemistry, COC.
        Me.dmProxySamples.Handler_BeforeEddOpened(sender, e)
        Me.dmProxyWLPurge.Handler_BeforeEddOpened(sender, e)
        Me.ucFieldChemistry.Handler_BeforeEddOpened(sender, e)
        Me.ucFieldCoc.Handler_BeforeEddOpened(sender, e)

    End Sub
    ''' -----------------------------------------------------------------------------
    ''' 
    ''' Name       :  Handler_AfterEddOpen
    ''' 
    ''' Description:  handles logic after edd is opened.
    ''' 
    ''' Parameters :  sender instance that called this
    '''               event data for the event
    ''' 
    ''' Returns    :  nothing
    ''' 
    ''' -----------------------------------------------------------------------------
    Public Sub Handler_AfterEddOpen(sender As Object, e As EventArgsEdd) Implements ITabForm.Handler_AfterEddOpen
        ' Suppresses the refiltering in SysSampleCodeUpdated while the proxies load rows.
        Me.eddLoading = True

        ' DateTime ticks are 100 nanoseconds each, so ten million ticks make one second.
        Dim startTime As Long = DateTime.Now.Ticks
        Me.dmProxySamples.Handler_AfterEddOpened(sender, e)
        Me.dmProxyWLPurge.Handler_AfterEddOpened(sender, e)
        Me.ucFieldChemistry.Handler_AfterEddOpened(sender, e)
        Me.ucFieldCoc.Handler_AfterEddOpened(sender, e)

        ' activating row selector and resetting selection in order to redraw grid bacause of busty
        'bindings (redraw is occuring to early in the process)
        Me.gridSamples.DisplayLayout.Override.RowSelectors = Infragistics.Win.DefaultableBoolean.True
        ' Clearing the active cell and row leaves no sample active, so FilterChildren below uses
        ' all visible rows unless some rows are selected.
        Me.gridSamples.ActiveCell = Nothing
        Me.gridSamples.ActiveRow = Nothing

        Me.FilterChildren()
        ' Initialises the container control with the EDD, Rvf and the first character of the
        ' format's comment indicator; dmFormat must be set and the indicator must not be empty.
        Me.CocContainerControl1.Initialise(e.Edd, e.Rvf, Me.dmFormat.Edd.CommentIndicator(0).ToString())
        ' Re-enables the panel that Handler_AfterEddClosed disabled.
        Me.Enabled = True

        ' Dividing ticks by ten million gives seconds as a Double; 25,000,000 ticks give 2.5,
        ' logged as 2.50 by the N2 format.
        Dim elapsedSecs = (DateTime.Now.Ticks - startTime) / 10000000
        ' The logged row count is the sample rows plus the field chemistry rows; purge rows are
        ' not counted.
        SyreRa.EDGE.Forms.Main.GetInstance().GetIntelligentBar.AddLine(String.Format("Tab {0} processed {1} rows in {2} s", Me.Name, Me.dmProxySamples.Rows.Count + Me.ucFieldChemistry.GetRowCount(), elapsedSecs.ToString("N2")))

        Me.eddLoading = False
    End Sub
    Public Sub Handler_BeforeEddSave(ByVal sender As Object, ByVal e As EventArgsEdd) Implements ITabForm.Handler_BeforeEddSave

    End Sub
    ''' -----------------------------------------------------------------------------
    ''' 
    ''' Name       :  Handler_AfterEddClosed
    ''' 
    ''' Description:  disables the tab once the edd is closed.
    ''' 
    ''' Parameters :  sender object that called this.
    '''               e data for the event.
    ''' 
    ''' Returns    :  nothing
    ''' 
    ''' -----------------------------------------------------------------------------
    Public Sub Handler_AfterEddClosed(ByVal sender As Object, ByVal e As EventArgsEdd) Implements ITabForm.Handler_AfterEddClosed
        ' Disables only the fill panel, through the Enabled property below.
        Me.Enabled = False
    End Sub

    Public Sub Handler_AfterTaskFilterChanged(ByVal sender As Object, ByVal e As EventArgsTaskFilter) Implements ITabForm.Handler_AfterTaskFilterChanged
        ' Both proxies refilter first, so FilterChildren sees the rows left visible by the new
        ' task filter.
        Me.dmProxySamples.Handler_AfterTaskFilterChanged(sender, e)
        Me.dmProxyWLPurge.Handler_AfterTaskFilterChanged(sender, e)
        Me.FilterChildren()
    End Sub

    Public Sub Handler_AfterLocationFilterChanged(ByVal sender As Object, ByVal e As EventArgsLocationFilter) Implements ITabForm.Handler_AfterLocationFilterChanged
        ' Same sequence for a location filter change.
        Me.dmProxySamples.Handler_AfterLocationFilterChanged(sender, e)
        Me.dmProxyWLPurge.Handler_AfterLocationFilterChanged(sender, e)
        Me.FilterChildren()
    End Sub

    Public Sub Handler_AfterLocationSelected(ByVal sender As Object, ByVal locationChooser As SyreRa.EDGE.IApplicationComponentLocationChooser) Implements ITabForm.Handler_AfterLocationSelected

    End Sub

    ''' <summary>
    ''' Hides the form's own Enabled and switches only BaseFormMenu_Fill_Panel, so the form itself
    ''' stays enabled.
    ''' </summary>
    Public Property Enabled() As Boolean Implements ITabForm.Enabled
        Get
            Return Me.BaseFormMenu_Fill_Panel.Enabled
        End Get
        Set(ByVal value As Boolean)
            Me.BaseFormMenu_Fill_Panel.Enabled = value
        End Set
    End Property

    Public ReadOnly Property Form() As System.Windows.Forms.Form Implements ITabForm.Form
        Get
            Return Me
        End Get
    End Property

    ''' <summary>
    ''' Returns the class name, TabFieldSamples, which the load message and GetLiteForms use to
    ''' identify this tab.
    ''' </summary>
    Public ReadOnly Property Name() As String Implements SyreRa.EDGE.Forms.ITabForm.Name
        Get
            Return Me.[GetType]().Name
        End Get
    End Property

    Public Function GetToolTip() As System.Windows.Forms.ToolTip Implements ITabForm.GetToolTip
        Return toolTip
    End Function
    ''' -----------------------------------------------------------------------------
    ''' 
    ''' Name       :  Handler_AfterTabSelected
    ''' 
    ''' Description:  fires when tab is selected
    ''' 
    ''' Parameters :  sender instance that called this
    '''               selectedTab selected tab
    ''' 
    ''' Returns    :  nothing
    ''' 
    ''' -----------------------------------------------------------------------------
    Public Sub Handler_AfterTabSelected(ByVal sender As Object, ByVal selectedTab As SyreRa.EDGE.Forms.ITabForm) Implements SyreRa.EDGE.Forms.ITabForm.Handler_AfterTabSelected
        ' The third argument is True only when this tab is the one selected; the purge proxy and
        ' the COC control are not notified.
        Me.dmProxySamples.Handler_AfterTabSelected(sender, selectedTab, selectedTab Is Me)
        Me.ucFieldChemistry.Handler_AfterTabSelected(sender, selectedTab, selectedTab Is Me)
    End Sub

    ''' <summary>
    ''' Prints the samples grid only; ICustomViewForm_Print routes here as well.
    ''' </summary>
    Public Sub Print() Implements ITabForm.Print
        Me.dmProxySamples.Print()
    End Sub
    ''' -----------------------------------------------------------------------------
    ''' 
    ''' Name       :  GetUsedTableNames
    ''' 
    ''' Description:  for now returns empty list of table names, as a must in oprder to
    '''               comply with interface ( this form does not edit any tables directly)
    ''' 
    ''' Returns    :  list of table names (empty for now)
    ''' 
    ''' -----------------------------------------------------------------------------
    Public Function GetUsedTableNames() As System.Collections.Generic.List(Of String)
        ' IsCompatibleFormat passes this empty list to CheckCompatibleFormat.
        Return New List(Of String)()
    End Function
    ''' -----------------------------------------------------------------------------
    ''' 
    ''' Name       :  IsCompatibleFormat
    ''' 
    ''' Description:  checks wheather format is compatible with this tab
    ''' 
    ''' Parameters :  aFormat edd format
    ''' 
    ''' Returns    :  boolean value if format is/is not compatible
    ''' 
    ''' -----------------------------------------------------------------------------
    Public Function IsCompatibleFormat(ByVal aFormat As SyreRa.EDGE.Format) As Boolean
        Return SyreRa.EDGE.BaseForms.Forms.BaseFormMenu.CheckCompatibleFormat(aFormat, Me.GetUsedTableNames)
    End Function
    ''' -----------------------------------------------------------------------------
    ''' 
    ''' Name       :  handles sysSampleCode updatings.
    ''' 
    ''' Description:  handles sysSampleCode update
    ''' 
    ''' Parameters :  sender instance that called this
    '''               eColumChanged columnChanged event args.
    ''' 
    ''' Returns    :  nothing
    ''' 
    ''' Notes      :  kind of copy/pasted from Water Level Tab
    ''' 
    ''' -----------------------------------------------------------------------------
    Private Sub SysSampleCodeUpdated(ByVal sender As System.Object, ByVal e As System.Data.DataColumnChangeEventArgs)
        ' Column changes during EDD load are ignored; after that, only a change to the sample-code
        ' column refilters the lower tabs, since their filter is keyed on sample codes.
        If Not (Me.eddLoading) Then
            If e.Column.ColumnName.Equals(Me.sysSampleCodeColumn) Then
                Me.FilterChildren()
            End If
        End If
    End Sub

    Private Sub gridSamples_BeforeCellActivate(sender As Object, e As Infragistics.Win.UltraWinGrid.CancelableCellEventArgs) Handles gridSamples.BeforeCellActivate
        ' Refilters on every cell activation, so the lower tabs follow the row being entered even
        ' without a selection change.
        Me.FilterChildren()

        ' store row for update
        Dim colName = Me.dmProxySamples.GetColumnNameMasterFromProxy(e.Cell.Column.Key)
        ' The list is cleared first, so an edit to a non-key column, or to a row without an EDD
        ' master row, leaves nothing for AfterCellUpdate to rewrite.
        Me.listRowsToUpdate = Nothing
        ' Maps the grid row's bound DataRow to the EDD master row; the result is Nothing when
        ' there is no such row.
        Dim row = Me.dmProxySamples.GetEddMasterRow(CType(e.Cell.Row.ListObject, DataRowView).Row)
        If row IsNot Nothing Then
            ' Purge rows linked to this sample are captured before the edit, while the old key
            ' values still match; for a sample at location MW1 with ID S1, the filter finds the
            ' purge rows whose sys_loc_code and sys_sample_code match MW1 and S1.
            If String.Compare(colName, "sys_sample_code", True) = 0 OrElse String.Compare(colName, "sys_loc_code", True) = 0 Then
                Dim locCode As String = String.Empty
                Dim sampleCode As String = String.Empty
                If Not (row.IsNull("sys_loc_code")) Then locCode = row("sys_loc_code")
                If Not (row.IsNull("sys_sample_code")) Then sampleCode = row("sys_sample_code")
                ' The GetEqualsString output is placed directly after the column name in the
                ' Select filter, so it must carry the comparison as well as the value.
                locCode = Helpers.DataRowHelper.GetEqualsString(locCode)
                sampleCode = Helpers.DataRowHelper.GetEqualsString(sampleCode)
                Me.listRowsToUpdate = CType(Me.dmProxyWLPurge.GetTableMaster, DataTable).Select(String.Format("sys_loc_code {0} AND sys_sample_code {1}", locCode, sampleCode))

            End If
        End If
    End Sub

    Private Sub gridSamples_AfterCellUpdate(sender As Object, e As Infragistics.Win.UltraWinGrid.CellEventArgs) Handles gridSamples.AfterCellUpdate
        ' Update stored rows with new value
        If listRowsToUpdate IsNot Nothing AndAlso listRowsToUpdate.Count <> 0 Then
            Dim colName = Me.dmProxySamples.GetColumnNameMasterFromProxy(e.Cell.Column.Key)
            If String.Compare(colName, "sys_sample_code", True) = 0 OrElse String.Compare(colName, "sys_loc_code", True) = 0 Then
                For Each r In Me.listRowsToUpdate
                    ' Writes the cell's display text, a String, under the master column name.
                    r(colName) = e.Cell.Text
                Next
                ' Once cleared, a later update without a new cell activation no longer rewrites
                ' these rows.
                Me.listRowsToUpdate = Nothing
                FilterChildren()
            End If
        End If
    End Sub


    Private Sub gridSamples_AfterSelectChange(sender As Object, e As Infragistics.Win.UltraWinGrid.AfterSelectChangeEventArgs)
        Me.FilterChildren()
    End Sub

    ''' <summary>
    ''' Before a sample row is deleted, rows with the same sys_sample_code are removed from the
    ''' EDD's ContractMagSPM_Bottles table when that table exists.
    ''' </summary>
    Private Sub proxySamples_RowDeleting(sender As Object, e As DataRowChangeEventArgs)
        Dim sampleId As String = ""
        Dim colName = Me.dmProxySamples.GetColumnNameMasterFromEDD("sys_sample_code")
        ' Rows whose sample code is Nothing or DBNull skip the bottle cleanup but still refilter.
        If e.Row(colName) IsNot Nothing AndAlso Not DBNull.Value.Equals(e.Row(colName)) Then
            sampleId = e.Row(colName)
            ' let's see if we hace SPM data in edd (sample data)
            Dim TABLE_ContractMagSPM As String = SyreRa.EDGE.FormatInfoEQEDD.TABLE_ContractMagSPM
            Dim spmSampleTable As DataTable = Me.dmFormat.Edd.Tables("ContractMagSPM_Bottles")
            If spmSampleTable IsNot Nothing Then
                ' Single quotes are doubled for the Select filter, so a code A'1 is matched as
                ' 'A''1'.
                Dim spmSampleRows = spmSampleTable.Select(String.Format("{0} = '{1}'", "sys_sample_code", sampleId.Replace("'", "''")))

                If spmSampleRows.Count > 0 Then
                    For Each row In spmSampleRows
                        spmSampleTable.Rows.Remove(row)
                    Next
                    ' AcceptChanges commits every pending change in that table, not only these
                    ' removals.
                    spmSampleTable.AcceptChanges()
                End If

            End If

        End If

        FilterChildren()
    End Sub
#Region "IReceiverSensorData"
    ''' -----------------------------------------------------------------------------
    ''' 
    ''' Name       :  IsVaildToReceiveSensorData
    ''' 
    ''' Description:  returns boolean flag wheater this object accepts sensor data.
    ''' 
    ''' Parameters :  notReadyReasonMessage a string containing a description if obj is not ready
    '''               ready state is flagged as empty string and not ready containing a
    '''               desription of the reasone
    ''' 
    ''' Returns    :  boolean value true of can receive sensor data
    '''               false if not.
    ''' 
    ''' Notes      :  delegates to  the detail proxy
    ''' 
    ''' -----------------------------------------------------------------------------
    Public Function IsValidToReceiveSensorData(ByRef notReadyReasonMessage As String) As Boolean Implements SyreRa.EDGE.IReceiverSensorData.IsValidToReceiveSensorData
        ' Sensor and sample data calls are forwarded to the field chemistry control; this form
        ' keeps no sensor state.
        Return Me.ucFieldChemistry.IsValidToReceiveSensorData(notReadyReasonMessage)
    End Function
    ''' -----------------------------------------------------------------------------
    ''' 
    ''' Name       :  DisplayData
    ''' 
    ''' Description:  Displays data in ultra Grid whit proxy behaviour
    ''' 
    ''' Parameters :  UltraGrid grid
    '''               flag wheather to display flag
    ''' 
    ''' Returns    :  nohting.
    ''' 
    ''' -----------------------------------------------------------------------------
    Public Sub DisplayData(ByRef ultraGrid As Infragistics.Win.UltraWinGrid.UltraGrid, ByVal displayFlag As Boolean)
        Me.ucFieldChemistry.DisplayData(ultraGrid, displayFlag)
    End Sub

    Public Sub MergeData(ByRef rowEdd As System.Data.DataRow, ByVal eddColumnName As String, ByVal value As Object)
        Me.ucFieldChemistry.MergeData(rowEdd, eddColumnName, value)
    End Sub

    ''' -----------------------------------------------------------------------------
    ''' 
    ''' Name       :  ReceiveSensorData
    ''' 
    ''' Description:  delegates sensor data to detail proxy.
    ''' 
    ''' Parameters :  SensorData sd
    ''' 
    ''' Returns    :  nothing.
    ''' 
    ''' -----------------------------------------------------------------------------
    Public Sub ReceiveSensorData(ByRef sd As SensorData)
        Me.ucFieldChemistry.ReceiveSensorData(sd)
    End Sub
    ''' -----------------------------------------------------------------------------
    ''' 
    ''' Name       :  ReceiveSensorDataEntry
    ''' 
    ''' Description:  data for sensorData
    ''' 
    ''' Parameters :  sdEntry 
    ''' 
    ''' Returns    :  nothing. 
    ''' 
    ''' -----------------------------------------------------------------------------
    Public Sub ReceiveSensorDataEntry(ByRef sde As SensorDataEntry) Implements SyreRa.EDGE.IReceiverSensorData.ReceiveSensorDataEntry
        Me.ucFieldChemistry.ReceiveSensorDataEntry(sde)
    End Sub

    Public Sub ReceiveSampleData(ByVal sampleData As Dictionary(Of String, String)) Implements SyreRa.EDGE.IReceiverSensorData.ReceiveSampleData
        Me.ucFieldChemistry.ReceiveSampleData(sampleData)
    End Sub
#End Region


    ''' <summary>
    ''' Builds a distinct list of sample codes and passes the same list to all three lower controls.
    ''' The codes come from the selected sample rows or, when none are selected, from every row that
    ''' is neither hidden directly nor hidden by filtering. Selected rows with codes S1, S1, S2 give
    ''' S1 and S2.
    ''' </summary>
    Private Sub FilterChildren()
        Dim sampleCodes As New List(Of String)
        Dim sampleRows = Helpers.UltraGridHelper.GetSelectedRowsUltra(Me.gridSamples)
        For Each r In sampleRows
            Dim sid As String = Me.dmProxySamples.GetValueFromRowMaster(r, FormatInfoEQEDD.FIELD_FieldSampleCode)
            If Not sampleCodes.Contains(sid) Then
                sampleCodes.Add(sid)
            End If
        Next

        ' no row selected, add all
        If sampleRows.Count = 0 Then
            For Each r In Me.gridSamples.Rows
                ' Or evaluates both flags, and a row counts only when neither flag is set.
                If Not (r.Hidden Or r.HiddenResolved) Then
                    Dim sid As String = Me.dmProxySamples.GetValueFromRowMaster(r, FormatInfoEQEDD.FIELD_FieldSampleCode)
                    If Not sampleCodes.Contains(sid) Then
                        sampleCodes.Add(sid)
                    End If
                End If

            Next
        End If

        ' An empty list is passed on when no rows are selected or visible.
        Me.ucFieldChemistry.FilterSamples(sampleCodes)
        Me.ucFieldCoc.FilterSamples(sampleCodes)
        Me.CocContainerControl1.FilterSamples(sampleCodes)
    End Sub

    ''' -----------------------------------------------------------------------------
    ''' 
    ''' Name       :  FixSplitterDistance
    ''' 
    ''' Description:  sets sp[itter distance from info obtained from STA
    ''' 
    ''' Parameters :  nothing
    ''' 
    ''' Returns    :  nothing
    ''' 
    ''' Notes      :  moved from main form to here. 
    ''' 
    ''' -----------------------------------------------------------------------------
    Private Sub FixSplitterDistance()
        ' Reads the saved distance for the current orientation and applies it, falling back to
        ' half the container's height or width.
        Dim splitterHeightText As String
        If (Me.SplitContainer1.Orientation = Orientation.Horizontal) Then
            splitterHeightText = SyreRa.EDGE.Forms.Main.GetInstance().GetValueForFormatTab(Me, Me.VALUE_SPLITTER_HEIGHT, Nothing)
            Dim splitterHeight As Integer
            Try
                splitterHeight = Integer.Parse(splitterHeightText)

                ' An Integer compared with Nothing is compared with 0, so a saved 0 also means
                ' half.
                If splitterHeight = Nothing Then
                    ' Half the height is a Double converted to Integer with banker's rounding: a
                    ' height of 600 gives 300, and 601 gives 300.5, which becomes 300.
                    Me.SplitContainer1.SplitterDistance = Me.SplitContainer1.Height / 2
                Else
                    Me.SplitContainer1.SplitterDistance = splitterHeight
                End If
            Catch ex As Exception
                ' A missing key makes Integer.Parse throw on Nothing, and an out-of-range distance
                ' can make the assignment throw; both cases end here.
                Me.SplitContainer1.SplitterDistance = Me.SplitContainer1.Height / 2
            End Try

        ElseIf (Me.SplitContainer1.Orientation = Orientation.Vertical) Then
            ' The same fallback applies to side-by-side panes, using the saved width.
            Dim splitterWidthText As String = SyreRa.EDGE.Forms.Main.GetInstance().GetValueForFormatTab(Me, Me.VALUE_SPLITTER_WIDTH, Nothing)
            Try
                Dim splitterWidth As Integer = Integer.Parse(splitterWidthText)
                If splitterWidth = Nothing Then
                    Me.SplitContainer1.SplitterDistance = Me.SplitContainer1.Width / 2
                Else
                    Me.SplitContainer1.SplitterDistance = splitterWidth
                End If
            Catch ex As Exception
                Me.SplitContainer1.SplitterDistance = Me.SplitContainer1.Width / 2
            End Try

        End If

    End Sub

    Private Sub UpdateTabVisivility()

        ' Each lower tab is shown exactly when its toolbar tool is checked.
        Me.UltraTabControl1.Tabs(TAB_INDEX_WL).Visible = Me.dmToolWL.Checked
        Me.UltraTabControl1.Tabs(TAB_INDEX_FR).Visible = Me.dmToolFR.Checked
        Me.UltraTabControl1.Tabs(TAB_INDEX_COC).Visible = Me.dmToolCOC.Checked
        Me.UltraTabControl1.Tabs(TAB_INDEX_CONT).Visible = Me.dmToolCont.Checked

        ' Panel2 collapses only when all four tools are unchecked, which also blocks the
        ' orientation switch.
        Me.SplitContainer1.Panel2Collapsed = (Me.dmToolWL.Checked = False AndAlso Me.dmToolFR.Checked = False AndAlso Me.dmToolCOC.Checked = False AndAlso dmToolCont.Checked = False)
        If dmFormatOpened Then
            ' Once a format is open, the location chooser is asked to update its data status, with
            ' Nothing passed.
            SyreRa.EDGE.Forms.Main.GetInstance().GetLocationChooser().UpdateDataStatus(Nothing)
        End If


    End Sub

    ' EDGE Lite
    Public Sub EnableExportToLite(ByVal liteManager As SyreRa.EDGE.LiteManager, ByVal enableFlag As Boolean) Implements SyreRa.EDGE.Forms.ITabExporterLite.EnableExportToLite


        ' Does nothing unless the tab is visible and both the samples proxy, with its format, and
        ' the field chemistry proxy are present.
        If Not (Me.Visible AndAlso Me.dmProxySamples IsNot Nothing AndAlso Me.ucFieldChemistry.GetProxy IsNot Nothing AndAlso Me.dmProxySamples.GetFormat IsNot Nothing) Then
            Return
        End If

        ' The manager is stored before the check, so a Nothing manager is kept even when
        ' enableFlag is True and the method throws after hiding the toolbar.
        Me.dmLiteManager = liteManager
        If enableFlag AndAlso Me.dmLiteManager Is Nothing Then
            Me.SetToolbarVisibility(False)
            Throw New NotSupportedException("Unable to enable EDGE Lite functionality, EDGE Lite manager is not assigned.")
        End If

        ' The task and location column keys come from dmFormat, while the table checked is the
        ' samples master table.
        Dim taskCodeCol As String = Me.dmFormat.FormatInfo.GetTaskCodeKey()
        Dim locationCol As String = Me.dmFormat.FormatInfo.GetLocationColKey()

        Dim fsTable As SyreRa.EDP.EddTable = Me.dmProxySamples.GetTableMaster()
        Dim taskColExists As Boolean = fsTable.Columns.Contains(taskCodeCol)
        Dim locColExists As Boolean = fsTable.Columns.Contains(locationCol)
        Dim hasPk As Boolean = fsTable.PrimaryKey.Length > 0 ' we're cutting some slack

        ' Export needs all three: the task column, the location column and a primary key. For
        ' example, both columns present but no primary key gives canEnable False.
        Dim canEnable As Boolean = True
        If Not taskColExists Then
            canEnable = False
        End If

        If Not locColExists Then
            canEnable = False
        End If

        If canEnable Then
            canEnable = hasPk
        End If

        ' The toolbar is shown only when canEnable and enableFlag are both True; the message reads
        ' Export Enabled in that case and is cleared otherwise.
        If canEnable Then
            Me.SetToolbarVisibility(enableFlag)
        Else
            Me.SetToolbarVisibility(False)
        End If

        If canEnable Then
            If enableFlag Then
                Me.SetToolbarMessageInfo("Export Enabled")
            Else
                Me.SetToolbarMessageInfo(String.Empty)
            End If
        Else
            Me.SetToolbarMessageInfo(String.Empty)
        End If
    End Sub

    Public Sub Handler_LiteToolbar_AddItemsToExport(ByVal sender As Object) Implements SyreRa.EDGE.Forms.ITabExporterLite.Handler_Form_LiteToolbar_AddItemsToExport
        ' EnableExportToLite must have assigned a manager first.
        If Me.dmLiteManager Is Nothing Then
            Throw New NotSupportedException("EDGE Lite Export is not possible, EDGE Lite Manager is not set.")
        End If
        Dim errorMsg As String = String.Empty
        ' When GetLiteForms returns no forms, its errorMsg text is shown as the reason.
        Dim _LiteFormList As List(Of LiteForm) = Me.dmProxySamples.GetLiteForms(Me.Name, errorMsg)
        If _LiteFormList Is Nothing OrElse _LiteFormList.Count = 0 Then
            MessageBox.Show(errorMsg, "Unable to export data.", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return
        End If

        ' Field results are added only while their tab is shown; with no visible result columns
        ' the whole export stops, the water level part included, and nothing reaches the manager.
        If Me.dmToolFR.Checked Then
            ' Detail Proxy..
            If Not Me.ucFieldChemistry.GetProxy.IsVisibleResultColumns Then
                MessageBox.Show("Unable to export data." & vbNewLine & vbNewLine & "There are no visible field results.", "Information", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return
            End If
            With Me.ucFieldChemistry.GetProxy
                For Each liteFormItem In _LiteFormList
                    .AddToLiteForm_Detail(liteFormItem, "Field Results", False)
                Next
            End With

        End If
        ' Water level and purge rows join each form only while that tab is shown; COC and
        ' container data are not exported here.
        If Me.dmToolWL.Checked Then
            ' Water level / purge proxy..
            For Each liteFormItem In _LiteFormList
                dmProxyWLPurge.AddToLiteForm_Master(liteFormItem, "Water Level / Purge")
            Next
        End If
        Me.dmLiteManager.AddToExport(_LiteFormList)
    End Sub

    Public Function TabRowsCount(ByVal locationRow As System.Data.DataRow) As Integer Implements SyreRa.EDGE.Forms.ITabRowsCount.TabRowsCount
        ' Row counts per location come from the samples proxy alone.
        Return Me.dmProxySamples.TabRowsCount(locationRow)
    End Function
    Public Function HasSPMRows(ByVal locationRow As System.Data.DataRow) As Boolean Implements SyreRa.EDGE.Forms.ITabSpmData.HasSPMRows
        Return CBool(Me.dmProxySamples.HasSPMRows(locationRow))
    End Function
    Public Function TabInError(ByVal locationRow As System.Data.DataRow) As Boolean
        ' The leading False OrElse has no effect; the tab is in error when either proxy reports an
        ' error, and OrElse skips the purge check once the samples proxy reports one.
        Return False OrElse Me.dmProxySamples.TabInError(locationRow) OrElse dmProxyWLPurge.TabInError(locationRow)
    End Function


    ''' -----------------------------------------------------------------------------
    ''' 
    ''' Name       :  SyreRa.EDGE.BaseForms.Interfaces.ICustomFileForm.LoadEDD
    ''' 
    ''' Description:  delegates loading to the base form.
    ''' 
    ''' Returns    :  always false.
    ''' 
    ''' -----------------------------------------------------------------------------
    Private Function ICustomFileForm_LoadEDD() As Boolean Implements BaseForms.Interfaces.ICustomFileForm.LoadEDD
        SyreRa.EDGE.BaseForms.Forms.BaseFormMenu.loadEdd()
    End Function
    ''' -----------------------------------------------------------------------------
    ''' 
    ''' Name       :  SyreRa.EDGE.BaseForms.Interfaces.ICustomFileForm.SaveEDD
    ''' 
    ''' Description:  delegates saving to the base form.
    ''' 
    ''' Parameters :  nothing 
    ''' 
    ''' Returns    :  always false.
    ''' 
    ''' -----------------------------------------------------------------------------
    Private Function ICustomFileForm_SaveEDD() As Boolean Implements BaseForms.Interfaces.ICustomFileForm.SaveEDD
        SyreRa.EDGE.BaseForms.Forms.BaseFormMenu.saveEdd()
    End Function

    ''' <summary>
    ''' Grid commands from the base form act on the samples proxy only; the purge grid has its own
    ''' bottom menu.
    ''' </summary>
    Public Sub ColumnChooser() Implements BaseForms.Interfaces.ICustomGridForm.ColumnChooser
        Me.dmProxySamples.ColumnChooser()
    End Sub

    Public Sub ExcelCopy() Implements BaseForms.Interfaces.ICustomGridForm.ExcelCopy
        Me.dmProxySamples.ExcelCopy()
    End Sub

    Public Sub ExcelPaste() Implements BaseForms.Interfaces.ICustomGridForm.ExcelPaste
        Me.dmProxySamples.ExcelPaste()
    End Sub

    Public Sub ExcelUndo() Implements BaseForms.Interfaces.ICustomGridForm.ExcelUndo
        Me.dmProxySamples.ExcelUndo()
    End Sub

    Public Sub Filter() Implements BaseForms.Interfaces.ICustomGridForm.Filter
        Me.dmProxySamples.FilteringOnOff()
    End Sub

    Public Sub RowCopyPaste() Implements BaseForms.Interfaces.ICustomGridForm.RowCopyPaste
        ' Copy then paste duplicates the selected sample rows; the only difference from
        ' RowCopyPasteLocation is the False passed here where that method passes True.
        Me.dmProxySamples.CopyRows()
        Me.dmProxySamples.PasteRows(False)
    End Sub

    Public Sub RowCopyPasteLocation() Implements BaseForms.Interfaces.ICustomGridForm.RowCopyPasteLocation
        Me.dmProxySamples.CopyRows()
        Me.dmProxySamples.PasteRows(True)
    End Sub

    Public Sub SelectAll() Implements BaseForms.Interfaces.ICustomGridForm.SelectAll
        Me.dmProxySamples.SelectRows(Enums.RowSelectionMode.SelectAll)
    End Sub

    Public Sub SelectInvert() Implements BaseForms.Interfaces.ICustomGridForm.SelectInvert
        Me.dmProxySamples.SelectRows(Enums.RowSelectionMode.SelectInvert)
    End Sub

    Public Sub SelectNone() Implements BaseForms.Interfaces.ICustomGridForm.SelectNone
        Me.dmProxySamples.SelectRows(Enums.RowSelectionMode.SelectNone)
    End Sub

    Public Sub RefreshAll() Implements BaseForms.Interfaces.ICustomGridForm.RefreshAll
        ' RefreshAll refreshes the whole table with True, while RefreshSelected refreshes only the
        ' rows.
        Me.dmProxySamples.RefreshTable(True)
    End Sub

    Public Sub RefreshSelected() Implements BaseForms.Interfaces.ICustomGridForm.RefreshSelected
        Me.dmProxySamples.RefreshRows()
    End Sub

    Public Sub AutoFill() Implements BaseForms.Interfaces.ICustomViewForm.AutoFill
        Me.dmProxySamples.AutoFill()
    End Sub

    Public Sub ToggleView(ByVal DisplayMode As Enums.DataDisplayMode) Implements BaseForms.Interfaces.ICustomGridForm.ToggleView
        Me.dmProxySamples.DisplayDataAs(DisplayMode)
    End Sub

    Public Function Config() As Boolean Implements BaseForms.Interfaces.ICustomViewForm.Config
        Throw New NotImplementedException()
    End Function

    Private Sub ICustomViewForm_MaxRestore() Implements BaseForms.Interfaces.ICustomViewForm.MaxRestore
        SyreRa.EDGE.BaseForms.Forms.BaseFormMenu.MaxRestore()
    End Sub

    Private Sub ICustomViewForm_Print() Implements BaseForms.Interfaces.ICustomViewForm.Print
        Me.Print()
    End Sub

    Public Sub AttachFile() Implements BaseForms.Interfaces.ICustomAttachmentsForm.AttachFile
        Me.dmProxySamples.AttachFile()
    End Sub

    Public Function currentTask() As String
        ' The task code comes from the application's task chooser, not from a grid row.
        Return SyreRa.EDGE.Forms.Main.GetInstance.GetTaskChooser.GetTaskCode()

    End Function
    Public Function currentLocation() As String
        ' Only the first selected location counts; with none selected, an empty string is
        ' returned.
        Dim loc0 As List(Of DataRow) = SyreRa.EDGE.Forms.Main.GetInstance.GetLocationChooser.GetSelectedLocations()
        Dim locStr As String

        If loc0.Count > 0 Then
            locStr = loc0(0).Item("sys_loc_code")
        Else
            locStr = ""
        End If

        Return locStr

    End Function


    Public Function currentDate() As String
        Dim no0 As DateTime = DateAndTime.Now()
        Dim date0 As String

        ' The date part is eight digits, year, month and day, without separators.
        date0 = no0.ToString("yyyyMMdd")

        Return date0
    End Function

    Public Sub AttachVoice() Implements BaseForms.Interfaces.ICustomAttachmentsForm.AttachVoice


        Dim file As DataRow = Nothing
        Dim photoType As DataRow = Nothing


        ' Stops when GetAttachmentData returns False.
        If Not Me.dmProxySamples.GetAttachmentData(file, photoType) Then
            Return
        End If

        ' File name will be the current location and task selected in the app
        Dim fileName As String = SyreRa.EDGE.Forms.PhotoManager.CleanFileName(Me.currentLocation + "_" + Me.currentTask + "_" + Me.currentDate) + ".mp3"

        ' Location MW1 and task T1 give MW1_T1_ followed by the eight date digits; this goes
        ' through CleanFileName, and .mp3 is added after cleaning.
        SyreRa.EDGE.BaseForms.Forms.BaseFormMenu.AttachVoice(Me.FileTool, Me.dmFormat, file, photoType, fileName)

    End Sub
    Public Sub Sign() Implements BaseForms.Interfaces.ICustomAttachmentsForm.Sign
        Throw New NotImplementedException()
    End Sub

    Public Sub AttachSketch() Implements BaseForms.Interfaces.ICustomAttachmentsForm.AttachSketch
        Dim photoType As DataRow = Nothing
        Dim file As DataRow = Nothing

        ' Stops when GetAttachmentData returns False; otherwise a 640 by 480 sketch is attached
        ' through FileTool.
        If Not Me.dmProxySamples.GetAttachmentData(file, photoType) Then Return


        SyreRa.EDGE.BaseForms.Forms.BaseFormMenu.AttachSketch(Me.FileTool, Me.dmFormat, file, 640, 480)

    End Sub
#Region "ICustomNavigateForm Interface"
    Public Function SelectRecord() As Boolean Implements SyreRa.EDGE.BaseForms.Interfaces.ICustomNavigateForm.SelectRecord
        Throw New NotImplementedException

    End Function

    Public Function FirstRecord() As Boolean Implements SyreRa.EDGE.BaseForms.Interfaces.ICustomNavigateForm.FirstRecord
        Throw New NotImplementedException

    End Function

    Public Function NextRecord() As Boolean Implements SyreRa.EDGE.BaseForms.Interfaces.ICustomNavigateForm.NextRecord
        Throw New NotImplementedException

    End Function

    Public Function PrevRecord() As Boolean Implements SyreRa.EDGE.BaseForms.Interfaces.ICustomNavigateForm.PrevRecord
        Throw New NotImplementedException

    End Function

    Public Function LastRecord() As Boolean Implements SyreRa.EDGE.BaseForms.Interfaces.ICustomNavigateForm.LastRecord

        Throw New NotImplementedException

    End Function
    ''' -----------------------------------------------------------------------------
    ''' 
    ''' Name       :  SyreRa.EDGE.BaseForms.Interfaces.ICustomNavigateForm.SelectLocation
    ''' 
    ''' Returns    :  true if the location could be selected
    ''' 
    ''' -----------------------------------------------------------------------------
    Private Function ICustomNavigateForm_SelectLocation() As Boolean Implements SyreRa.EDGE.BaseForms.Interfaces.ICustomNavigateForm.SelectLocation
        ' Any exception from the base SelectLocation becomes False and is not rethrown.
        Try
            SyreRa.EDGE.BaseForms.Forms.BaseFormMenu.SelectLocation()
            Return True
        Catch ex As Exception
            Return False
        End Try

    End Function

#End Region

    Public Function AddRecord() As Boolean Implements SyreRa.EDGE.BaseForms.Interfaces.ICustomEditForm.AddRecord

        Try
            With SyreRa.EDGE.Forms.Main.GetInstance

                ' Adds sample rows for every location selected in the location chooser, with the
                ' chooser's current task code; returns True when at least one row is added, and
                ' False when none is added or an exception occurs.
                Dim rows As List(Of DataRow) = Me.dmProxySamples.AddRows(.GetLocationChooser.GetSelectedLocations(), .GetTaskChooser.GetTaskCode(), "location", True, Nothing)

                Return rows.Count > 0

            End With
        Catch ex As Exception

            Return False
        End Try
    End Function

    Public Function DelRecord() As Boolean Implements SyreRa.EDGE.BaseForms.Interfaces.ICustomEditForm.DelRecord

        Try
            ' Returns True unless RemoveRows throws.
            Me.dmProxySamples.RemoveRows()
            Return True
        Catch ex As Exception

            Return False
        End Try
    End Function

    Public Sub DeleteSignatures() Implements BaseForms.Interfaces.ICustomEditForm.DeleteSignatures
        Throw New NotImplementedException()
    End Sub
End Class
End Namespace
