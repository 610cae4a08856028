' Provides the inspection tab, where measurements are recorded per location in a grid backed by a
' DataTableProxyMulti. The constructor sets up that proxy: its master table, the column mappings
' from the location SPM, the visible columns and the completeness rules. The grid is then bound to
' it on Load. The host application drives the tab through the ITabForm handlers, and most of them
' simply forward to the proxy. Opening a format fills the activity-type drop-down from the RVF
' group table, opening an EDD enables the panel and logs the processing time, and closing it
' disables the panel again. The toolbar, view, navigation and attachment members forward to the
' proxy or to BaseFormMenu, and lite export is offered only when the master table has the needed
' keys.
Imports SyreRa.EDGE
Imports SyreRa.EDGE.Forms
Imports SyreRa.EDGE.Data
Imports SyreRa.EDGE.Enums
Imports SyreRa.EDGE.BaseForms.Forms
Imports SyreRa.EDGE.BaseForms.Interfaces

Namespace Forms
Public Class TabInspection
    Inherits SyreRa.EDGE.BaseForms.Forms.BaseFormMenu
    Implements SyreRa.EDGE.Forms.ITabForm,
               SyreRa.EDGE.Forms.ITabRowsCount, SyreRa.EDGE.Forms.ITabSpmData,
               SyreRa.EDGE.Forms.ITabExporterLite,
               SyreRa.EDGE.BaseForms.Interfaces.ICustomEditForm,
               SyreRa.EDGE.BaseForms.Interfaces.ICustomFileForm,
               SyreRa.EDGE.BaseForms.Interfaces.ICustomGridForm,
               SyreRa.EDGE.BaseForms.Interfaces.ICustomViewForm,
               SyreRa.EDGE.BaseForms.Interfaces.ICustomNavigateForm,
               SyreRa.EDGE.BaseForms.Interfaces.ICustomAttachmentsForm

    ''' <summary>
    ''' Owns the master table, the grid binding, the filtering and all row edits, and nearly every
    ''' member below forwards to it. It must be set up in the constructor before the Load handler
    ''' binds the grid.
    ''' </summary>
    Private dmProxy As DataTableProxyMulti
    ''' <summary>
    ''' Assigned only inside EnableExportToLite while the form is visible and a format is loaded.
    ''' Until then it is Nothing, and adding items to the lite export throws.
    ''' </summary>
    Private dmLiteManager As SyreRa.EDGE.LiteManager
    ''' <summary>
    ''' Captured when a format is opened and passed to the voice and sketch attachment calls. It
    ''' stays Nothing until the first format is opened.
    ''' </summary>
    Private dmFormat As SyreRa.EDGE.Format

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        dmProxy = New DataTableProxyMulti
        ' Activity-type filtering is deliberately left off here, because the drop-down handler
        ' applies it later, either through the SPM or directly on the master table.
        dmProxy.TableNameMaster = FormatInfoEQEDD.Table_Inspection
        dmProxy.TableSpm = DataTableProxyMulti.SpmTables.Location 'use Filter from Location SPM
        dmProxy.TableSpmActivityType = Nothing 'Do not filter by activity Type

        'Define column for spm table
        dmProxy.AddMappingMaster("sys_loc_code", "sys_loc_code")
        ' Each pair links a name on the SPM side to a master column, so SPM activity_code feeds
        ' parameter_code and scheduled_task_code feeds task_code.
        dmProxy.AddMappingMaster("activity_code", "parameter_code")
        dmProxy.AddMappingMaster("scheduled_task_code", "task_code")
        dmProxy.AddMappingMaster("unit", "parameter_unit")
        dmProxy.AddMappingMaster("activity_type", "activity_type")

        'Define column 
        dmProxy.ShowColumnMaster("sys_loc_code", GetType(String), My.Resources.Resources.Location, True)
        ' Adds a looked-up column that shows the location name taken from the location table by
        ' sys_loc_code. Its caption is set again after every format open.
        dmProxy.ShowColumnMaster_RefValue("sys_loc_code", My.Resources.Resources.LocationName, FormatInfoEQEDD.TABLE_Location, FormatInfoEQEDD.FIELD_LocationNameKey)
        dmProxy.ShowColumnMaster("measurement_date", GetType(DateTime), My.Resources.Resources.Dates, False)
        dmProxy.ShowColumnMaster("parameter_code", GetType(String), My.Resources.Resources.InspectionItems, True)
        ' The value column's editor is configured per row from that row's parameter_code, so the
        ' allowed input follows the chosen inspection item.
        dmProxy.ShowColumnMaster_DynamicColumn("parameter_value", My.Resources.Resources.Value, New ProxyColumnConfigurator_LocationParameterValue("parameter_code"), False)
        dmProxy.ShowColumnMaster("parameter_unit", GetType(String), My.Resources.Resources.Unit, False)
        dmProxy.ShowColumnMaster("remark", GetType(String), My.Resources.Resources.SamplerRemark, False)

        'Define Completness check
        dmProxy.AddCompletnessCheckAll("sys_loc_code")
        ' A row counts as incomplete when its location, date or value is missing; parameter_code,
        ' unit and remark are not checked.
        dmProxy.AddCompletnessCheckAll("measurement_date")
        dmProxy.AddCompletnessCheckAll("parameter_value")


        'Removing functions like paste record location.
        HideTool(BaseFormMenu.MenuActions.toolRowCopyPasteLocation)
        'Remove functions like displaying data as View for this Form.
        HideTool(BaseFormMenu.MenuActions.toolViewForms)
        ' Together with the copy-paste-location tool above, these view tools are hidden, so the
        ' matching interface members below are only reached if another caller invokes them.
        HideTool(BaseFormMenu.MenuActions.toolViewText)

    End Sub

    Private Sub TabInspection_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Binding waits for Load so that every column, mapping and completeness rule from the
        ' constructor is already in place when the grid is attached.
        dmProxy.AssignUltraGrid(grid, Me)

    End Sub

    ''' <summary>
    ''' Runs whenever the grid builds its layout: it attaches the inspection-item drop-down and
    ''' resets the sort order.
    ''' </summary>
    Private Sub grid_InitializeLayout(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.InitializeLayoutEventArgs) Handles grid.InitializeLayout

        'Add DropDown Information
        dmProxy.AddDropDown_FromTable("parameter_code", "rt_location_param_type", "param_code", "param_desc", False)


        'Define Sort Order
        grid.DisplayLayout.Bands(0).SortedColumns.Clear()

        ' Column keys carry a source prefix and exist only when the loaded format supplies them,
        ' hence the Exists checks. The False argument sorts ascending, by location first and then
        ' by SPM activity order.
        If grid.DisplayLayout.Bands(0).Columns.Exists("master|LocationParameter_v1|sys_loc_code") Then
            grid.DisplayLayout.Bands(0).SortedColumns.Add("master|LocationParameter_v1|sys_loc_code", False)
        End If

        If grid.DisplayLayout.Bands(0).Columns.Exists("spm|activity_order") Then
            grid.DisplayLayout.Bands(0).SortedColumns.Add("spm|activity_order", False)
        End If

    End Sub

    Private Sub UltraComboEditor1_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ddlActivityType.ValueChanged
        If dmProxy.HasSpmData Then
            ' With SPM data present, rows are filtered through the SPM activity_type. Choosing the
            ' blank entry added when the format opened passes a Nothing value.
            dmProxy.FilterMasterTable_SPM("activity_type", CStr(ddlActivityType.Value)) 'Filter Master Row by activity Type from SPM
        Else
            ' Without SPM data, the master table is filtered on its own activity_type column,
            ' using a list that holds just the selected value.
            Dim listValues As New List(Of Object)
            listValues.Add(ddlActivityType.Value)
            dmProxy.FilterMasterTable_Master("activity_type", listValues, True)
        End If
    End Sub

    Public Sub Handler_AfterFormatOpened(ByVal sender As Object, ByVal e As EventArgsFormat) Implements SyreRa.EDGE.Forms.ITabForm.Handler_AfterFormatOpened
        Try
            dmFormat = e.Format

            ' The list is rebuilt on every format open, so entries from a previous format never
            ' linger.
            ddlActivityType.Items.Clear()
            ' Only rt_group rows of type spm_activity become entries. The description is shown
            ' when present; otherwise, or if converting it throws, the code itself is shown.
            For Each rowSpmActivityType In e.Format.Rvf.Tables("rt_group").Select("group_type='spm_activity'")
                Dim ActivityCode As Object = rowSpmActivityType.Item("group_code")
                Dim ActivityDescription As Object = rowSpmActivityType.Item("group_desc")
                Try
                    If ActivityDescription IsNot DBNull.Value Then
                        ddlActivityType.Items.Add(ActivityCode, CStr(ActivityDescription))
                    Else
                        ddlActivityType.Items.Add(ActivityCode, CStr(ActivityCode))
                    End If
                Catch ex As Exception
                    ddlActivityType.Items.Add(ActivityCode, CStr(ActivityCode))
                End Try
            Next
            'If format is SPM then display the Activitry Types
            ddlActivityType.Items.Add(Nothing, Nothing)
            ddlActivityType.Visible = True
            lblActivityTypeNA.Visible = False
        Catch ex As Exception
            'RVF not valid, this tab should be blocked
            ddlActivityType.Visible = False
            lblActivityTypeNA.Visible = True
        End Try
        ' The proxy is notified even when building the activity list failed, so its format state
        ' always stays in step.
        dmProxy.Handler_AfterFormatOpened(sender, e)
        dmProxy.SetColumnCaption_Master_RefValue("sys_loc_code", My.Resources.Resources.LocationName)
    End Sub

    Public Sub Handler_BeforeEddOpen(ByVal sender As Object, ByVal e As EventArgsEdd) Implements SyreRa.EDGE.Forms.ITabForm.Handler_BeforeEddOpen
        dmProxy.Handler_BeforeEddOpened(sender, e)
    End Sub
    Public Sub Handler_AfterEddOpen(ByVal sender As Object, ByVal e As EventArgsEdd) Implements SyreRa.EDGE.Forms.ITabForm.Handler_AfterEddOpen
        ' Ticks are 100-nanosecond units, so dividing the difference by 10,000,000 gives seconds;
        ' for example, 25,000,000 ticks is logged as 2.50.
        Dim d As Long = DateTime.Now.Ticks
        dmProxy.Handler_AfterEddOpened(sender, e)
        Enabled = True

        ' Two items means one activity type plus the blank entry. Selecting index 0 triggers
        ' ValueChanged, which filters the rows to that single type straight away.
        If ddlActivityType.Items.Count = 2 Then
            ddlActivityType.SelectedIndex = 0
        End If

        Dim timeSpan As Double = (DateTime.Now.Ticks - d) / 10000000.0
        Main.GetInstance.GetIntelligentBar.AddLine(String.Format(My.Resources.intelliTabProcessed, Name, dmProxy.Rows.Count, timeSpan.ToString("N2")))
    End Sub
    Public Sub Handler_AfterEddClosed(ByVal sender As Object, ByVal e As EventArgsEdd) Implements SyreRa.EDGE.Forms.ITabForm.Handler_AfterEddClosed
        ' Only the inner panel is disabled, which blocks editing until the next EDD is opened.
        Enabled = False
    End Sub
    ''' <summary>
    ''' Nothing needs to be done before a save; this stub exists only to satisfy ITabForm.
    ''' </summary>
    Public Sub Handler_BeforeEddSave(ByVal sender As Object, ByVal e As EventArgsEdd) Implements SyreRa.EDGE.Forms.ITabForm.Handler_BeforeEddSave
    End Sub
    Public Sub Handler_AfterTabSelected(ByVal sender As Object, ByVal selectedTab As SyreRa.EDGE.Forms.ITabForm) Implements SyreRa.EDGE.Forms.ITabForm.Handler_AfterTabSelected
        ' Every tab receives this notification, but only the tab that was actually selected
        ' forwards it to its proxy.
        If Me Is selectedTab Then
            dmProxy.Handler_AfterTabSelected(sender, selectedTab, True)
        End If
    End Sub
    Public Sub Handler_AfterLocationFilterChanged(ByVal sender As Object, ByVal e As EventArgsLocationFilter) Implements SyreRa.EDGE.Forms.ITabForm.Handler_AfterLocationFilterChanged
        dmProxy.Handler_AfterLocationFilterChanged(sender, e)
    End Sub
    Public Sub Handler_AfterLocationSelected(ByVal sender As Object, ByVal locationChooser As SyreRa.EDGE.IApplicationComponentLocationChooser) Implements SyreRa.EDGE.Forms.ITabForm.Handler_AfterLocationSelected
        dmProxy.Handler_AfterLocationSelected(sender, locationChooser)
    End Sub
    Public Sub Handler_AfterTaskFilterChanged(ByVal sender As Object, ByVal e As EventArgsTaskFilter) Implements SyreRa.EDGE.Forms.ITabForm.Handler_AfterTaskFilterChanged
        dmProxy.Handler_AfterTaskFilterChanged(sender, e)
    End Sub


#Region "ITabForm"

    ''' <summary>
    ''' This shadows Form.Enabled and toggles only panelContainer, so the form itself stays enabled
    ''' and visible.
    ''' </summary>
    Public Overloads Property Enabled() As Boolean Implements SyreRa.EDGE.Forms.ITabForm.Enabled
        Get
            Return panelContainer.Enabled
        End Get
        Set(ByVal value As Boolean)
            panelContainer.Enabled = value
        End Set
    End Property

    Overloads ReadOnly Property Form() As System.Windows.Forms.Form Implements SyreRa.EDGE.Forms.ITabForm.Form
        Get
            Return Me
        End Get
    End Property


    ''' <summary>
    ''' Returns the class name, which identifies this tab in the timing log line and in the lite
    ''' forms built for export.
    ''' </summary>
    ReadOnly Property Name() As String Implements SyreRa.EDGE.IApplicationComponent.Name
        Get
            Return Me.GetType.Name
        End Get
    End Property

    Public Function GetToolTip() As System.Windows.Forms.ToolTip Implements SyreRa.EDGE.Forms.ITabForm.GetToolTip
        Return toolTip
    End Function
    Public Sub Print() Implements SyreRa.EDGE.Forms.ITabForm.Print
        dmProxy.Print()
    End Sub

    'For the following List the array List<string> should return a
    'array of String that will be used To check version compatibility, 
    'meaning that this function loads the table from the RVF And indicates 
    'which groups from the RVF are used by this tab.
    'In EDP, a table that has a group_type always exist with the Corresponding 
    'group_id (casing Is important) in global And project

    Function GetUsedTableNames() As List(Of String)
        ' The three RVF tables this tab reads. IsCompatibleFormat passes them to
        ' CheckCompatibleFormat.
        Return New List(Of String) From {"Location_v1", "LocationParameter_v1", "Files_v1"}
    End Function

    Public Function IsCompatibleFormat(ByVal aFormat As SyreRa.EDGE.Format) As Boolean
        Return CheckCompatibleFormat(aFormat, GetUsedTableNames())
    End Function

#Region "ITabExporter"
    Public Sub EnableExportToLite(ByVal liteManager As SyreRa.EDGE.LiteManager, ByVal enableFlag As Boolean) Implements SyreRa.EDGE.Forms.ITabExporterLite.EnableExportToLite
        ' The method does nothing while the tab is hidden or no format is loaded. The manager is
        ' stored before the flag check, so a Nothing manager passed with enableFlag False simply
        ' clears it.
        If Me.Visible AndAlso (dmProxy.GetFormat IsNot Nothing) Then
            dmLiteManager = liteManager
            ' Asking to enable export without a manager hides the lite toolbar first and then
            ' throws.
            If (enableFlag = True) AndAlso (dmLiteManager Is Nothing) Then
                Me.SetToolbarVisibility(False)
                Throw New NotSupportedException(My.Resources.msg_NoLiteManager)
            End If

            Dim taskKey As String = dmProxy.GetFormat.FormatInfo.GetTaskCodeKey
            Dim locationKey As String = dmProxy.GetFormat.FormatInfo.GetLocationColKey
            Dim daMaster As DataTable = CType(dmProxy.GetTableMaster, DataTable)
            Dim taskAvailableInMaster As Boolean = daMaster.Columns.Contains(taskKey)
            Dim locationAvailableInMaster As Boolean = daMaster.Columns.Contains(locationKey)
            Dim masterHasPK As Boolean = daMaster.PrimaryKey.Length > 0
            ' Export is offered only when the master table has both the task and location key
            ' columns and a primary key, and enabling was requested. If any of these is missing,
            ' the toolbar is hidden and its message cleared.
            Dim availableForLite As Boolean = (taskAvailableInMaster AndAlso locationAvailableInMaster AndAlso masterHasPK) AndAlso enableFlag

            Me.SetToolbarVisibility(availableForLite)

            If availableForLite Then
                Me.SetToolbarMessageInfo(My.Resources.msg_ExportEnabled)
            Else
                Me.SetToolbarMessageInfo(String.Empty)
            End If
        End If
    End Sub

    Public Sub Handler_Form_LiteToolbar_AddItemsToExport(ByVal sender As Object) Implements SyreRa.EDGE.Forms.ITabExporterLite.Handler_Form_LiteToolbar_AddItemsToExport
        ' This requires an earlier EnableExportToLite call to have stored a manager.
        If dmLiteManager Is Nothing Then Throw New NotSupportedException(My.Resources.LiteExportImpossible)
        Dim msg As String = String.Empty

        ' When the proxy returns no forms, the text in msg is shown below the standard message and
        ' nothing is added to the export.
        Dim forms As List(Of LiteForm) = dmProxy.GetLiteForms(Name, msg)
        If forms Is Nothing OrElse forms.Count = 0 Then
            'cannot export to lite, inform the user
            MessageBox.Show(My.Resources.msg_UnableToExportToLite & ControlChars.CrLf & ControlChars.CrLf & msg, My.Resources.Title_Information, MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return
        End If
        dmLiteManager.AddToExport(forms)

    End Sub
#End Region

#Region "ITabRowsSignedOFf"

    ''' <summary>
    ''' Counts this tab's rows for the given location row; the proxy does the counting.
    ''' </summary>
    Public Function TabRowsCount(ByVal locationRow As DataRow) As Integer Implements SyreRa.EDGE.Forms.ITabRowsCount.TabRowsCount
        Return dmProxy.TabRowsCount(locationRow)
    End Function

#End Region

#Region "ITabSpmDataSPM"
    ''' <summary>
    ''' Get Info if Location row is in Spm.
    ''' </summary>
    ''' <param name="locationRow"></param>
    ''' <returns></returns>
    ''' <remarks>
    ''' Return true if location row is available or linked to SpmTable.
    ''' </remarks>
    Public Function HasSPMRows(ByVal locationRow As DataRow) As Boolean Implements SyreRa.EDGE.Forms.ITabSpmData.HasSPMRows
        ' The answer comes entirely from the proxy's SPM link for the given location row.
        Return dmProxy.HasSPMRows(locationRow)
    End Function

#End Region

#Region "ITabFormDataStatus"

    ''' <summary>
    ''' Error state per location row is decided by the proxy.
    ''' </summary>
    Public Function TabInError(ByVal locationRow As DataRow) As Boolean
        Return dmProxy.TabInError(locationRow)
    End Function

#End Region

#End Region

#Region "ICustomViewForm"

    Public Sub ColumnChooser() Implements SyreRa.EDGE.BaseForms.Interfaces.ICustomViewForm.ColumnChooser
        dmProxy.ColumnChooser()
    End Sub

    Public Sub ExcelCopy() Implements SyreRa.EDGE.BaseForms.Interfaces.ICustomViewForm.ExcelCopy
        dmProxy.ExcelCopy()
    End Sub

    Public Sub ExcelPaste() Implements SyreRa.EDGE.BaseForms.Interfaces.ICustomViewForm.ExcelPaste
        dmProxy.ExcelPaste()
    End Sub

    Public Sub ExcelUndo() Implements SyreRa.EDGE.BaseForms.Interfaces.ICustomViewForm.ExcelUndo
        dmProxy.ExcelUndo()
    End Sub

    Public Sub Filter() Implements SyreRa.EDGE.BaseForms.Interfaces.ICustomViewForm.Filter
        dmProxy.FilteringOnOff()
    End Sub

    Public Sub RowCopyPaste() Implements SyreRa.EDGE.BaseForms.Interfaces.ICustomViewForm.RowCopyPaste
        ' The selected rows are copied and pasted straight back. The False argument here and the
        ' True argument in RowCopyPasteLocation are the only difference between the two members.
        dmProxy.CopyRows()
        dmProxy.PasteRows(False)
    End Sub

    Public Sub RowCopyPasteLocation() Implements SyreRa.EDGE.BaseForms.Interfaces.ICustomViewForm.RowCopyPasteLocation
        dmProxy.CopyRows()
        dmProxy.PasteRows(True)
    End Sub

    Public Sub SelectAll() Implements SyreRa.EDGE.BaseForms.Interfaces.ICustomViewForm.SelectAll
        dmProxy.SelectRows(RowSelectionMode.SelectAllRows)
    End Sub

    Public Sub SelectInvert() Implements SyreRa.EDGE.BaseForms.Interfaces.ICustomViewForm.SelectInvert
        dmProxy.SelectRows(RowSelectionMode.SelectInvert)
    End Sub

    Public Sub SelectNone() Implements SyreRa.EDGE.BaseForms.Interfaces.ICustomViewForm.SelectNone
        dmProxy.SelectRows(RowSelectionMode.SelectNone)
    End Sub

    Public Sub RefreshAll() Implements SyreRa.EDGE.BaseForms.Interfaces.ICustomViewForm.RefreshAll
        ' True is passed for a full refresh, while RefreshSelected below reloads only the selected
        ' rows.
        dmProxy.RefreshTable(True)
    End Sub

    Public Sub RefreshSelected() Implements SyreRa.EDGE.BaseForms.Interfaces.ICustomViewForm.RefreshSelected
        dmProxy.RefreshRows()
    End Sub

    Public Sub AutoFill() Implements SyreRa.EDGE.BaseForms.Interfaces.ICustomViewForm.AutoFill
        dmProxy.AutoFill()
    End Sub

    ''' <summary>
    ''' Simple delegation.
    ''' </summary>
    Public Function LoadEDD() As Boolean Implements SyreRa.EDGE.BaseForms.Interfaces.ICustomEditForm.LoadEDD
        ' Any exception from the base load is swallowed and reported as False, so callers see only
        ' success or failure.
        Try
            BaseFormMenu.loadEdd()
            Return True
        Catch
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Simple delegation.
    ''' </summary>
    Public Function SaveEDD() As Boolean Implements SyreRa.EDGE.BaseForms.Interfaces.ICustomEditForm.SaveEDD
        Try
            ' As with LoadEDD, a failed save is reported as False and not rethrown.
            BaseFormMenu.saveEdd()
            Return True
        Catch
            Return False
        End Try
    End Function

    Public Function Config() As Boolean Implements SyreRa.EDGE.BaseForms.Interfaces.ICustomEditForm.Config
    End Function

    Public Sub MaxRestore() Implements SyreRa.EDGE.BaseForms.Interfaces.ICustomEditForm.MaxRestore
        ' Maximising and restoring is handled entirely by the base menu form.
        BaseFormMenu.MaxRestore()
    End Sub

#End Region

#Region "ICustomFileForm"

    ''' <summary>
    ''' A private, explicit ICustomViewForm.Print that prints through the proxy, the same as the
    ''' public ITabForm Print.
    ''' </summary>
    Private Sub ICustomViewForm_Print() Implements SyreRa.EDGE.BaseForms.Interfaces.ICustomViewForm.Print
        dmProxy.Print()
    End Sub

    Public Sub ToggleView(ByVal DisplayMode As SyreRa.EDGE.Enums.DataDisplayMode) Implements SyreRa.EDGE.BaseForms.Interfaces.ICustomViewForm.ToggleView
        ' Switches how the proxy displays the data, using the given display mode.
        dmProxy.DisplayDataAs(DisplayMode)
    End Sub

#End Region

#Region "ICustomAttachmentsForm"

    Public Sub AttachFile() Implements SyreRa.EDGE.BaseForms.Interfaces.ICustomAttachmentsForm.AttachFile

        dmProxy.AttachFile()
    End Sub

    ''' <summary>
    ''' Reads the task code from the application's task chooser. It is used as the middle part of
    ''' the voice file name.
    ''' </summary>
    Public Function currentTask() As String
        currentTask = Main.GetInstance().GetTaskChooser().GetTaskCode()
    End Function

    Public Function currentLocation() As String
        ' Only the first selected location is used. When no location is selected the result is an
        ' empty string, so the file name then starts with an underscore.
        Dim locs As List(Of DataRow) = Main.GetInstance().GetLocationChooser().GetSelectedLocations()
        If locs.Count > 0 Then
            currentLocation = CStr(locs.Item(0).Item("sys_loc_code"))
        Else
            currentLocation = ""
        End If
    End Function

    Public Function currentDate() As String
        ' Formats the current local date as an eight-digit year-month-day string, which becomes
        ' the last part of the voice file name.
        currentDate = Now.ToString("yyyyMMdd")
    End Function

    Public Sub AttachVoice() Implements SyreRa.EDGE.BaseForms.Interfaces.ICustomAttachmentsForm.AttachVoice

        Dim locRo As DataRow = Nothing
        Dim locRw As DataRow = Nothing

        ' The proxy fills both rows by reference. A False result stops the attachment before any
        ' tool is opened.
        If Not dmProxy.GetAttachmentData(locRo, locRw) Then
            Return
        End If
        ' The file name is built as location_task_date, passed through CleanFileName and given an
        ' .mp3 extension.
        BaseFormMenu.AttachVoice(Me.FileTool, dmFormat, locRo, locRw, PhotoManager.CleanFileName(currentLocation() & "_" & currentTask() & "_" & currentDate()) & ".mp3")


    End Sub
    Public Sub Sign() Implements SyreRa.EDGE.BaseForms.Interfaces.ICustomAttachmentsForm.Sign
    End Sub

    Public Sub AttachSketch() Implements SyreRa.EDGE.BaseForms.Interfaces.ICustomAttachmentsForm.AttachSketch
        Dim locRo As DataRow = Nothing
        Dim locRw As DataRow = Nothing

        If Not dmProxy.GetAttachmentData(locRo, locRw) Then
            Return
        End If

        ' The sketch is opened at 640 by 480 and receives only the first row that
        ' GetAttachmentData returned.
        BaseFormMenu.AttachSketch(Me.FileTool, dmFormat, locRo, 640, 480)

    End Sub

#End Region

#Region "ICustomNavigateForm"

    Public Function SelectRecord() As Boolean Implements SyreRa.EDGE.BaseForms.Interfaces.ICustomNavigateForm.SelectRecord
    End Function

    Public Function FirstRecord() As Boolean Implements SyreRa.EDGE.BaseForms.Interfaces.ICustomNavigateForm.FirstRecord
    End Function

    Public Function NextRecord() As Boolean Implements SyreRa.EDGE.BaseForms.Interfaces.ICustomNavigateForm.NextRecord
    End Function

    Public Function PrevRecord() As Boolean Implements SyreRa.EDGE.BaseForms.Interfaces.ICustomNavigateForm.PrevRecord
    End Function

    Public Function LastRecord() As Boolean Implements SyreRa.EDGE.BaseForms.Interfaces.ICustomNavigateForm.LastRecord
    End Function

    Public Function SelectLocation() As Boolean Implements SyreRa.EDGE.BaseForms.Interfaces.ICustomNavigateForm.SelectLocation
        Try
            ' A failed location selection is reported as False and not rethrown.
            BaseFormMenu.SelectLocation()
            Return True
        Catch
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Rows are added depending on the selected locations.
    ''' </summary>
    Public Function AddRecord() As Boolean Implements SyreRa.EDGE.BaseForms.Interfaces.ICustomNavigateForm.AddRecord
        Try
            ' New rows are created for every location currently selected in the chooser, each
            ' carrying the current task code and the activity type chosen in the drop-down.
            dmProxy.AddRows_Master_Activity(Main.GetInstance.GetLocationChooser().GetSelectedLocations(), Main.GetInstance().GetTaskChooser().GetTaskCode(), CStr(ddlActivityType.Value))
            Return True
        Catch
            Return False
        End Try
    End Function

    Public Function DelRecord() As Boolean Implements SyreRa.EDGE.BaseForms.Interfaces.ICustomNavigateForm.DelRecord
        Try
            ' Row removal is left to the proxy, and any exception it raises becomes a False
            ' result.
            dmProxy.RemoveRows()
            Return True
        Catch
            Return False
        End Try
    End Function
#End Region

#Region "Appeareance and Appearance Tools"
    Public Sub DeleteSignatures() Implements SyreRa.EDGE.BaseForms.Interfaces.ICustomAttachmentsForm.DeleteSignatures
    End Sub

    Public Overrides Sub UpdateMenu()
        ' Only the base menu update runs; this tab adds nothing of its own to it.
        MyBase.UpdateMenu()
    End Sub

#End Region

End Class
End Namespace
