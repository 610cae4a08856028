' Shows inspection records for locations in an Infragistics grid, through a DataTableProxyMulti
' that maps the inspection master table and location-sample SPM tables onto grid columns. The
' constructor sets up the mappings, visible columns and completeness checks. Load binds the proxy
' to the grid, and InitializeLayout then adds the inspection item drop-down and the sort order.
' When a format opens, activity types from the RVF fill a drop-down that filters the rows, and
' EDD, tab, location and task events are passed to the proxy. Export to Lite uses the LiteManager
' stored by EnableExportToLite.
Option Explicit On
Imports SyreRa.EDGE
Imports SyreRa.EDGE.Forms
Imports SyreRa.EDGE.Data
Imports SyreRa.EDP
Imports Infragistics.Win.UltraWinGrid

Namespace SyreRa.EDGE
Public Class TabInspection
    Implements ITabForm, ITabFormDataStatus, ITabExporterLite

    ' Define DataTableProxy needed to map EDD and RVF data onto Grid
    Private dmProxy As DataTableProxyMulti
    ''' <summary>
    ''' Set only by EnableExportToLite; until then the Lite export handler throws.
    ''' </summary>
    Private dmLiteManager As LiteManager
    ''' <summary>
    ''' Holds the format from the most recent AfterFormatOpened event.
    ''' </summary>
    Private dmFormat As Format

    Public Sub New()
        MyBase.New()
        InitializeComponent()

        '' Initialize Data Handler 
        dmProxy = New DataTableProxyMulti()
        dmProxy.TableNameMaster = FormatInfoEQEDD.Table_Inspection
        dmProxy.TableSpm = DataTableProxyMulti.SpmTables.LocationSample
        dmProxy.TableSpmActivityType = Nothing 'Will be selected based on available/defined data

        ' The second name of each pair is the one the ShowColumnMaster calls below refer to, e.g.
        ' activity_code pairs with parameter_code, which becomes the Inspection Items column.
        dmProxy.AddMappingMaster("sys_loc_code", "sys_loc_code")
        dmProxy.AddMappingMaster("activity_code", "parameter_code")
        dmProxy.AddMappingMaster("scheduled_task_code", "task_code")
        dmProxy.AddMappingMaster("unit", "parameter_unit")
        dmProxy.AddMappingMaster("activity_type", "activity_type")

        dmProxy.ShowColumnMaster("sys_loc_code", GetType(System.String), "Location", True)
        ' Adds a read-only style companion column that looks up the location name key in the
        ' location table for each row's sys_loc_code.
        dmProxy.ShowColumnMaster_RefValue("sys_loc_code", "Location Name", FormatInfoEQEDD.TABLE_Location, FormatInfoEQEDD.FIELD_LocationNameKey)
        dmProxy.ShowColumnMaster("measurement_date", GetType(System.DateTime), "Date", False)

        dmProxy.ShowColumnMaster("parameter_code", GetType(System.String), "Inspection Items", True)
        ' The Value column has no fixed type; its configurator is handed the parameter_code column
        ' name.
        dmProxy.ShowColumnMaster_DynamicColumn("parameter_value", "Value", New ProxyColumnConfigurator_LocationParameterValue("parameter_code"), False)
        dmProxy.ShowColumnMaster("parameter_unit", GetType(System.String), "Unit", False)
        dmProxy.ShowColumnMaster("remark", GetType(System.String), "Sampler/Remark", False)

        ' Location, date and value are the fields registered for the proxy's completeness check on
        ' every row.
        dmProxy.AddCompletnessCheckAll("sys_loc_code")
        dmProxy.AddCompletnessCheckAll("measurement_date")
        dmProxy.AddCompletnessCheckAll("parameter_value")


        '' Assign DataProxy to ucGridMenu. The UcGridMenu provides a toobar with Bulk edit, Copy/Paste, Add/Delete Row etc. 
        UcGridMenu1.AssignProxyMulti(dmProxy)

        '' Tell the menu what functionality should be exposed
        UcGridMenu1.RaiseEventFor(ucGridMenu.GridMenuActions.AddLocation)

        '' Attach to the Event for Add and Save of Records
        AddHandler UcGridMenu1.GridMenuAction, AddressOf Handler_GridMenu_MenuAction

        '' Attach to the Event for EDGE Lite Export
        AddHandler UcGridMenu1.LiteActionAddItemsToExport, AddressOf Handler_Form_LiteToolbar_AddItemsToExport

    End Sub

    'This Sub will be called anytime the user clicks on one of the Operation Buttons (AddLocation, DeleteRow etc) 
    Private Sub Handler_GridMenu_MenuAction(ByVal sender As Object, ByVal action As ucGridMenu.GridMenuActions)
        ' AddLocation is the only action registered through RaiseEventFor, so it is the only case
        ' handled; any other action falls through and does nothing.
        Select Case action
            Case ucGridMenu.GridMenuActions.AddLocation
                ' Adds master rows for the locations currently selected in the location chooser,
                ' tagged with the chooser's task code and the activity type chosen in the
                ' drop-down.
                dmProxy.AddRows_Master_Activity(Main.GetInstance().GetLocationChooser().GetSelectedLocations(), Main.GetInstance().GetTaskChooser().GetTaskCode(), CStr(ddlActivityType.Value))
                Return
        End Select

    End Sub

    Private Sub TabInspection_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        ' Binding happens at Load rather than in the constructor; the proxy gets both the grid and
        ' this form.
        dmProxy.AssignUltraGrid(grid, Me)
    End Sub

    ' Event fired once Grid is set up and ready to be initialized with settings
    Private Sub grid_InitializeLayout(sender As Object, e As InitializeLayoutEventArgs) Handles grid.InitializeLayout
        ' Inspection Items becomes a drop-down that stores param_code and shows param_desc from
        ' rt_location_param_type.
        dmProxy.AddDropDown_FromTable("parameter_code", "rt_location_param_type", "param_code", "param_desc", False)

        ' Sorting is rebuilt each time: by location, then by SPM activity order, both ascending,
        ' because the second argument is the descending flag. Each key is added only if the column
        ' exists, since adding a missing key would fail.
        grid.DisplayLayout.Bands(0).SortedColumns.Clear()
        If grid.DisplayLayout.Bands(0).Columns.Exists("master|LocationParameter_v1|sys_loc_code") Then
            grid.DisplayLayout.Bands(0).SortedColumns.Add("master|LocationParameter_v1|sys_loc_code", False)
        End If
        If grid.DisplayLayout.Bands(0).Columns.Exists("spm|activity_order") Then
            grid.DisplayLayout.Bands(0).SortedColumns.Add("spm|activity_order", False)
        End If
    End Sub

    ' This Sub will be called anytime the user selects an Activity Type from drop-down
    Private Sub UltraComboEditor1_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ddlActivityType.ValueChanged
        ' With SPM data the filter runs on the SPM side by activity type string. Otherwise the
        ' master table is filtered on activity_type with a one-item list, which holds Nothing when
        ' the blank entry is chosen.
        If dmProxy.HasSpmData() Then
            dmProxy.FilterMasterTable_SPM("activity_type", CStr(ddlActivityType.Value))
        Else
            Dim dummyList As New List(Of Object)
            dummyList.Add(ddlActivityType.Value)
            dmProxy.FilterMasterTable_Master("activity_type", dummyList, True)
        End If
    End Sub

#Region "ITabForm"
    Public Sub Handler_AfterFormatOpened(ByVal sender As Object, ByVal e As EventArgsFormat) Implements ITabForm.Handler_AfterFormatOpened
        '' Initialize Activity Types from RVF (needed to populate dropdown)
        Try
            dmFormat = e.Format
            ' Cleared first so that opening another format does not append duplicate activity
            ' types.
            ddlActivityType.Items.Clear()

            ' Only rt_group rows with group_type spm_activity become choices. The group code is
            ' the value, and the description is the text, falling back to the code when the
            ' description is null or cannot be converted.
            For Each row As DataRow In e.Format.Rvf.Tables("rt_group").[Select]("group_type='spm_activity'")
                Dim group_code As Object = row("group_code")
                Dim group_desc As Object = row("group_desc")
                Try
                    If group_desc IsNot DBNull.Value Then
                        ddlActivityType.Items.Add(group_code, CStr(group_desc))
                    Else
                        ddlActivityType.Items.Add(group_code, CStr(group_code))
                    End If
                Catch exception As Exception
                    ddlActivityType.Items.Add(group_code, CStr(group_code))
                End Try
            Next
            ' A blank entry is always appended last. This lets the user clear the filter, and it
            ' is why the EDD handler tests for a count of 2.
            ddlActivityType.Items.Add(Nothing, Nothing)
            ddlActivityType.Visible = True
            lblActivityTypeNA.Visible = False

        Catch exception As Exception
            ddlActivityType.Visible = False
            lblActivityTypeNA.Visible = True
        End Try

        '' Let the Data Handers handle their part
        dmProxy.Handler_AfterFormatOpened(sender, e)
        dmProxy.SetColumnCaption_Master_RefValue("sys_loc_code", "Location Name")
    End Sub
#End Region


#Region "ITabFormDataStatus"

    Public Sub Handler_BeforeEddOpen(ByVal sender As Object, ByVal e As EventArgsEdd) Implements ITabFormDataStatus.Handler_BeforeEddOpen
        dmProxy.Handler_BeforeEddOpened(sender, e)
    End Sub

    Public Sub Handler_AfterEddOpen(ByVal sender As Object, ByVal e As EventArgsEdd) Implements ITabFormDataStatus.Handler_AfterEddOpen
        Dim ticksStart As Long = System.DateTime.Now.Ticks


        ' After the proxy loads the EDD rows, the tab's panel is enabled again; AfterEddClosed
        ' disables it.
        dmProxy.Handler_AfterEddOpened(sender, e)
        Me.Enabled = True

        ' select the first activity type if there are any
        If (ddlActivityType.Items.Count = 2) Then
            ddlActivityType.SelectedIndex = 0
        End If

        Dim ticksEnd As Long = System.DateTime.Now.Ticks
        ' Ticks are 100 ns units, so dividing by 10,000,000 gives seconds; e.g. 25,000,000 ticks
        ' gives 2.5, shown as 2.50.
        Dim timeElaped As Double = (ticksEnd - ticksStart) / 10000000
        Main.GetInstance().GetIntelligentBar().AddLine(String.Format("Tab {0} processed {1} rows in {2} s", Me.Name, dmProxy.Rows.Count, timeElaped.ToString("N2")))
    End Sub

    Public Sub Handler_AfterEddClosed(sender As Object, e As EventArgsEdd) Implements ITabFormDataStatus.Handler_AfterEddClosed
        Me.Enabled = False
    End Sub

    Public Sub Handler_BeforeEddSave(ByVal sender As Object, ByVal e As EventArgsEdd) Implements ITabFormDataStatus.Handler_BeforeEddSave
        'do nothing
    End Sub

    Public Sub Handler_AfterTabSelected(ByVal sender As Object, ByVal selectedTab As ITabForm) Implements ITabFormDataStatus.Handler_AfterTabSelected
        ' Every tab receives this event; only the tab that was selected forwards it to the proxy.
        If Me Is selectedTab Then
            dmProxy.Handler_AfterTabSelected(sender, selectedTab, True)
        End If
    End Sub

    Public Sub Handler_AfterLocationFilterChanged(ByVal sender As Object, ByVal e As EventArgsLocationFilter) Implements ITabFormDataStatus.Handler_AfterLocationFilterChanged
        dmProxy.Handler_AfterLocationFilterChanged(sender, e)
    End Sub

    Public Sub Handler_AfterLocationSelected(ByVal sender As Object, ByVal locationChooser As IApplicationComponentLocationChooser) Implements ITabFormDataStatus.Handler_AfterLocationSelected
        dmProxy.Handler_AfterLocationSelected(sender, locationChooser)
    End Sub

    Public Sub Handler_AfterTaskFilterChanged(ByVal sender As Object, ByVal e As EventArgsTaskFilter) Implements ITabFormDataStatus.Handler_AfterTaskFilterChanged
        dmProxy.Handler_AfterTaskFilterChanged(sender, e)
    End Sub

    ''' <summary>
    ''' Declared here, this property hides the form's own Enabled. Me.Enabled in this class toggles
    ''' only panelContainer, so the form itself stays enabled.
    ''' </summary>
    Public Property Enabled() As Boolean Implements ITabFormDataStatus.Enabled
        Get
            Return Me.panelContainer.Enabled
        End Get
        Set(ByVal value As Boolean)
            Me.panelContainer.Enabled = value
        End Set
    End Property

    Public ReadOnly Property Form() As System.Windows.Forms.Form Implements ITabFormDataStatus.Form
        Get
            Return Me
        End Get
    End Property

    ''' <summary>
    ''' Returns the class name, which is used in the timing message and as the form name for Lite
    ''' export.
    ''' </summary>
    Public ReadOnly Property Name() As String
        Get
            Return Me.GetType().Name
        End Get
    End Property

    ' return Form's Tooltip, the tooltips are set up in the Designer
    Public Function GetToolTip() As System.Windows.Forms.ToolTip Implements ITabFormDataStatus.GetToolTip
        Return Me.toolTip
    End Function

    'Prompt for print option for the data grid in the current tab
    Public Sub Print() Implements ITabFormDataStatus.Print
        dmProxy.Print()
    End Sub


    ''' <summary>
    ''' countErrors is passed ByRef so the proxy's count reaches the caller.
    ''' </summary>
    Public Sub EvaluateErrorCounter(ByVal tabRows As System.Collections.Generic.List(Of System.Data.DataRow), ByRef countErrors As Integer) Implements ITabFormDataStatus.EvaluateErrorCounter
        dmProxy.EvaluateErrorCounter(tabRows, countErrors)
    End Sub

    Public Sub EvaluateRowCounters(ByVal tabRows As System.Collections.Generic.List(Of System.Data.DataRow), ByRef countSpm As Integer, ByRef countSpmEdd As Integer, ByRef countEddAdHoc As Integer) Implements ITabFormDataStatus.EvaluateRowCounters
        dmProxy.EvaluateRowCounters(tabRows, countSpm, countSpmEdd, countEddAdHoc)
    End Sub

    Public Function GetTabDataRows(ByVal tasks As System.Collections.Generic.List(Of Task), ByVal locationRow As System.Data.DataRow) As System.Collections.Generic.List(Of System.Data.DataRow) Implements ITabFormDataStatus.GetTabDataRows
        Return dmProxy.GetTabDataRows(tasks, locationRow)
    End Function

#End Region

#Region "ITabExporterLite"
    ''' <summary>
    ''' Called when the Application is entering or exiting a mode where exporting tabs to open in Lite is possible (e.g. entering or exiting Max mode)
    ''' enables or disables the Export to Lite toolbar button
    ''' </summary>
    Public Sub EnableExportToLite(ByVal liteManager As SyreRa.EDGE.LiteManager, ByVal enableFlag As Boolean) Implements ITabExporterLite.EnableExportToLite
        ' With no format opened yet, nothing is stored or changed and the toolbar is left as it
        ' is.
        Dim currentFormat As Format = dmProxy.GetFormat()
        If currentFormat Is Nothing Then Return

        dmLiteManager = liteManager
        ' Asking to enable without a manager hides the toolbar before throwing.
        If enableFlag AndAlso dmLiteManager Is Nothing Then
            UcGridMenu1.SetToolbarVisibility(False)
            Throw New NotSupportedException("Unable to enable EDGE Lite functionality, EDGE Lite manager is not assigned.")
        End If

        ' must have a task code column
        ' must have a location id column
        ' must have a primary key
        Dim taskKey As String = currentFormat.FormatInfo.GetTaskCodeKey()
        Dim locationIdKey As String = currentFormat.FormatInfo.GetLocationColKey()

        Dim masterDt As DataTable = CType(dmProxy.GetTableMaster(), DataTable)
        Dim hasTaskColumn As Boolean = masterDt.Columns.Contains(taskKey)
        Dim hasLocationColumn As Boolean = masterDt.Columns.Contains(locationIdKey)
        Dim hasPrimaryKey As Boolean = masterDt.PrimaryKey.Length > 0
        ' Export is enabled only if the flag is set and the master table has the task column, the
        ' location column and a primary key. For example, a master table with no primary key keeps
        ' the toolbar hidden even when enableFlag is True.
        Dim enable As Boolean = If(hasTaskColumn AndAlso hasLocationColumn AndAlso hasPrimaryKey, enableFlag, False)
        UcGridMenu1.SetToolbarVisibility(enable)
        If enable Then
            UcGridMenu1.SetToolbarMessageInfo("Export Enabled")
        Else
            UcGridMenu1.SetToolbarMessageInfo(String.Empty)
        End If
    End Sub

    ''' <summary>
    ''' Called when the user clicks the Export to Lite button
    ''' Must add the Lite tabs to the LiteManager
    ''' </summary>
    Public Sub Handler_Form_LiteToolbar_AddItemsToExport(ByVal sender As Object) Implements ITabExporterLite.Handler_Form_LiteToolbar_AddItemsToExport
        If dmLiteManager Is Nothing Then
            Throw New NotSupportedException("EDGE Lite Export is not possible, EDGE Lite Manager is not set.")
        End If

        Dim formName As String = String.Empty
        ' formName starts empty and is shown in the information message when the proxy returns no
        ' forms.
        Dim liteForms As List(Of LiteForm) = dmProxy.GetLiteForms(Name, formName)
        If liteForms Is Nothing OrElse liteForms.Count = 0 Then
            MessageBox.Show(String.Concat("Unable to export data to Lite.", ControlChars.CrLf, ControlChars.CrLf, formName), "Information", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return
        End If
        ' Export goes ahead only when at least one Lite form was built; otherwise the method
        ' returns after the message.
        dmLiteManager.AddToExport(liteForms)
    End Sub
#End Region

End Class
End Namespace
