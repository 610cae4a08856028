' Shows and edits the well-construction record of one selected location by binding the controls of
' ucImage to rows of the Well, Location and WellConstruction tables of the open EDD. Host events
' must come in order: Handler_AfterFormatOpened stores dmFormat and builds the binders, and
' Handler_AfterEddOpen stores dmEdd. Location events then go through UpdateForLocations and
' UpdateForLocation, which fill or reset every binder from dmRowLocation. Toolbar commands add or
' remove the Well row, or copy and paste a whole construction between locations, and each is
' followed by UpdateMenu. Segment rows are told apart by segment_type values mapped through
' GetClientSegmentType.
Imports SyreRa.EDGE
Imports SyreRa.EDGE.BaseForms.Forms
Imports System.ComponentModel
Imports SyreRa.EDP
Imports SyreRa.EDGE.Extra.Controls
Imports SyreRa.EDGE.Extra.Helpers
Imports SyreRa.EDGE.Helpers

Namespace Forms
Public Class TabWellConstruction
    Implements SyreRa.EDGE.Forms.ITabForm
    Implements SyreRa.EDGE.ITabFormTouchUI
    Implements SyreRa.EDGE.IFormSnapshot

    ''' <summary>
    ''' Open EDD dataset, set in Handler_AfterEddOpen. AddRows, UpdateForLocation, GetRowsForWell
    ''' and the row-creating handlers all read its tables, so none of them can run before an EDD is
    ''' open.
    ''' </summary>
    Private dmEdd As EddFormatDefinition
    ''' <summary>
    ''' Format set in Handler_AfterFormatOpened. It supplies the location key column, the Edd the
    ''' binders are bound to, and the reference values (Rvf) used for unit lists and segment remaps.
    ''' UpdateForLocations reads it first thing, even when it is only clearing the display.
    ''' </summary>
    Private dmFormat As SyreRa.EDGE.Format
    ''' <summary>
    ''' The single location row currently shown. It is Nothing when no location, several locations
    ''' or a keyless location is selected, and RemoveRows, the generic no-row handler and UpdateMenu
    ''' all depend on that distinction.
    ''' </summary>
    Private dmRowLocation As DataRow
#Region "Members"
    ''' <summary>
    ''' Each binder links one control to one column of one table, optionally narrowed by a
    ''' segment_type condition. The list is created in the constructor and filled by
    ''' SetupControlBinders, and every bulk step (reset, enable, ignore events, display rows, unit
    ''' defaults) walks it.
    ''' </summary>
    Private dmControlBinders As List(Of SyreRa.EDGE.IControlRowBinder)
    ''' <summary>
    ''' Built on the first GetUserInputFields call and then reused, so it reflects the binders that
    ''' existed at that moment.
    ''' </summary>
    Private dmUserInputFields As List(Of IUserInputField)
    ''' <summary>
    ''' Keys under which the chosen default depth and diameter units are stored per format tab,
    ''' through Main.GetValueForFormatTab and SetValueForFormatTab.
    ''' </summary>
    Private Shared ReadOnly VALUE_DEF_UNIT_DEPTH As String = "unitDepth"
    Private Shared ReadOnly VALUE_DEF_UNIT_DIAMETER As String = "unitDiameter"
    ''' <summary>
    ''' Location rows captured by CopyWellInstallation. Only row references are kept, so
    ''' PasteWellInstallation reads the source's data as it stands at paste time, including edits
    ''' made after copying.
    ''' </summary>
    Private copySelectedLocations As List(Of DataRow)
#End Region

#Region "Construction/Destruction/Initialize"
    Public Sub New()
        InitializeComponent()
        ' The list must exist before any format opens, because SetupControlBinders only appends to
        ' it.
        dmControlBinders = New List(Of IControlRowBinder)
    End Sub
#End Region

#Region "Menu Bar Handler"

    ''' <summary>
    ''' Dispatches toolbar tools by their lower-cased key, so a tool keyed "Record_Edit" matches
    ''' "record_edit", and any unlisted key reports itself as not implemented. UpdateMenu runs after
    ''' every command, unimplemented ones included, so tool states follow whatever the command
    ''' changed.
    ''' </summary>
    Private Sub ultraToolbarsManager_ToolClick(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinToolbars.ToolClickEventArgs) Handles ultraToolbarsManager.ToolClick

        ' Clearing the active control makes the focused editor leave before the command acts, so
        ' its Leave and validation handling run first. When errors are flagged on change this step
        ' is skipped.
        If Not OptionsEdge.GetInstance.FlagErrorsOnChange Then Me.ActiveControl = Nothing
        Select Case e.Tool.Key.ToLower
            Case "record_new"
                Dim Main As SyreRa.EDGE.Forms.Main = SyreRa.EDGE.Forms.Main.GetInstance()
                ' AddRows itself enforces the one-location rule and shows why it refuses.
                AddRows(Main.GetLocationChooser.GetSelectedLocations, Main.GetTaskChooser.GetTaskCode)

            Case "record_delete"
                RemoveRows()

            Case "copy"
                CopyWellInstallation()

            Case "paste"
                PasteWellInstallation()

            Case "record_edit"
                BaseFormMenu.DeleteSignatures(Me, signaturePanel, printPanel, dmRowLocation, "EDGE_rowID", ultraToolbarsManager.Tools("Record_Edit"))

            Case "file_save"
                BaseFormMenu.saveEdd()

            Case "file_load"
                BaseFormMenu.loadEdd()

            Case "attachments_file"
                BaseFormMenu.AttachFile(ultraToolbarsManager.Tools("File"), dmFormat, dmRowLocation)

            Case "attachments_sketch"
                BaseFormMenu.AttachSketch(ultraToolbarsManager.Tools("File"), dmFormat, dmRowLocation, 640, 480)

            Case "attachments_memo"
                BaseFormMenu.AttachVoice(ultraToolbarsManager.Tools("File"), dmFormat, dmRowLocation, "")

            Case "attachments_sign"
                BaseFormMenu.Sign(Me, signaturePanel, printPanel, dmRowLocation, "EDGE_rowID", ultraToolbarsManager.Tools("Record_Edit"))

            Case "navigation_location"
                BaseFormMenu.SelectLocation()

            Case "configuration_max_restore"
                BaseFormMenu.MaxRestore()
            Case "configuration_print"
                ' The print document renders whatever control it is given, so printPanel is
                ' assigned right before the preview opens.
                UcEDGEPrintDocument1.Control = Me.printPanel
                UltraPrintPreviewDialog1.ShowDialog()
            Case Else
                MessageBox.Show(e.Tool.Key & " pressed but not implemented.")
        End Select
        UpdateMenu()
    End Sub

#End Region

#Region "ultraToolbarsManager_BeforeToolbarListDropdown"

    ''' <summary>
    ''' Cancelling here stops the toolbar list from dropping down at all.
    ''' </summary>
    Private Sub ultraToolbarsManager_BeforeToolbarListDropdown(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinToolbars.BeforeToolbarListDropdownEventArgs) Handles ultraToolbarsManager.BeforeToolbarListDropdown
        e.Cancel = True
    End Sub

    ''' <summary>
    ''' In touch mode, a click on a control of ucImage is mapped to its user-input field, which then
    ''' raises its focus event. A click on a control with no field does nothing. Each handled click
    ''' also writes a tick count to the intelligent bar.
    ''' </summary>
    Private Sub ucImage_ControlClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ucImage.ControlClick
        If OptionsAppearance.GetInstance.TouchUI Then
            Dim field As IUserInputField = UserInputField.GetUserInputFieldFor(dmUserInputFields, sender)
            If Not field Is Nothing Then
                field.RaiseEvent_UserInputFocus(sender, field)
                SyreRa.EDGE.Forms.Main.GetInstance.GetIntelligentBar.AddLine("Touch ui click: " & Date.Now.Ticks)
            End If
        End If
    End Sub

#End Region

#Region "ITabForm Implementation"

    ''' <summary>
    ''' One property serves both the tab contract and the snapshot contract, and returns this form.
    ''' </summary>
    Public ReadOnly Property Form() As System.Windows.Forms.Form Implements SyreRa.EDGE.Forms.ITabForm.Form, SyreRa.EDGE.IFormSnapshot.Form
        Get
            Return Me
        End Get
    End Property

    ''' <summary>
    ''' The tab name is the runtime class name, not the form's own Name, which GetStreamsToPrint
    ''' reads through MyBase.Name to look up the tab caption.
    ''' </summary>
    Public ReadOnly Property Name() As String Implements SyreRa.EDGE.Forms.ITabForm.Name
        Get
            Return Me.GetType.Name
        End Get
    End Property

    ''' <summary>
    ''' Enabling through the tab interface toggles only ucImage. Handler_AfterEddOpen enables the
    ''' form itself through MyBase.Enabled, which is a separate flag.
    ''' </summary>
    Public Property Enabled() As Boolean Implements SyreRa.EDGE.Forms.ITabForm.Enabled
        Get
            Return ucImage.Enabled
        End Get
        Set(ByVal value As Boolean)
            ucImage.Enabled = value
        End Set
    End Property

    ''' <summary>
    ''' Gets the user input fields associated with the form if any
    ''' </summary>
    Public Function GetUserInputFields() As List(Of IUserInputField) Implements SyreRa.EDGE.ITabFormTouchUI.GetUserInputFields
        ' The list is built only once, and later calls return the cached list even if binders were
        ' added since.
        If Me.dmUserInputFields Is Nothing Then
            dmUserInputFields = New List(Of IUserInputField)

            ' Walks every control of the form. The two default-unit combos get fields created from
            ' their current text, and any control that has a binder contributes that binder object
            ' itself as its input field.
            For Each ctrl As Control In ControlHelper.GetControls(Me)
                If ctrl Is ucImage.cbDefaultUnitDepth Then UserInputField.CreateUserInputFields(dmUserInputFields, ucImage.cbDefaultUnitDepth, ucImage.cbDefaultUnitDepth.Text)
                If ctrl Is ucImage.cbDefaultUnitDiameter Then UserInputField.CreateUserInputFields(dmUserInputFields, ucImage.cbDefaultUnitDiameter, ucImage.cbDefaultUnitDiameter.Text)
                Dim binder As IControlRowBinder = SyreRa.EDGE.ControlRowBinder.GetBinderForControl(dmControlBinders, ctrl)
                If Not binder Is Nothing Then dmUserInputFields.Add(binder)
            Next
        End If
        Return dmUserInputFields
    End Function

    Public Sub Handler_AfterTabSelected(ByVal sender As Object, ByVal selectedTab As SyreRa.EDGE.Forms.ITabForm) Implements SyreRa.EDGE.Forms.ITabForm.Handler_AfterTabSelected
        'do anything for this form once it is visible (enabled/disabled fields, ...)
    End Sub

    ''' <summary>
    ''' The order matters: dmFormat must be set before SetupControlBinders, since every binder takes
    ''' dmFormat.Edd and every segment condition needs dmFormat.Rvf. SetupDefaultUnits then reads
    ''' the schema and unit table of the same format.
    ''' </summary>
    Public Sub Handler_AfterFormatOpened(ByVal sender As Object, ByVal e As SyreRa.EDGE.EventArgsFormat) Implements SyreRa.EDGE.Forms.ITabForm.Handler_AfterFormatOpened
        dmFormat = e.Format
        SetupControlBinders()
        SetupDefaultUnits()

    End Sub

    Public Sub Handler_BeforeEddOpen(ByVal sender As Object, ByVal e As SyreRa.EDGE.EventArgsEdd) Implements SyreRa.EDGE.Forms.ITabForm.Handler_BeforeEddOpen
        ' Passing Nothing takes the empty-selection branch, which clears the location text and
        ' resets and disables all binders before the new EDD loads. It requires dmFormat to be set
        ' already.
        UpdateForLocations(Nothing)
    End Sub

    Public Sub Handler_AfterEddOpen(ByVal sender As Object, ByVal e As SyreRa.EDGE.EventArgsEdd) Implements SyreRa.EDGE.Forms.ITabForm.Handler_AfterEddOpen
        dmEdd = e.Edd
        ' Turns on the form itself; the binders stay disabled until a single location with a key
        ' is selected.
        MyBase.Enabled = True
    End Sub
    Public Sub Handler_AfterEddClosed(ByVal sender As Object, ByVal e As EventArgsEdd) Implements SyreRa.EDGE.Forms.ITabForm.Handler_AfterEddClosed
    End Sub
    Public Sub Handler_BeforeEddSave(ByVal sender As Object, ByVal e As EventArgsEdd) Implements SyreRa.EDGE.Forms.ITabForm.Handler_BeforeEddSave
    End Sub
    Public Sub Handler_AfterLocationFilterChanged(ByVal sender As Object, ByVal e As EventArgsLocationFilter) Implements SyreRa.EDGE.Forms.ITabForm.Handler_AfterLocationFilterChanged
        ' Filter changes and selection changes both go through UpdateForLocations, so the same
        ' checks for zero, several and keyless locations apply to both.
        UpdateForLocations(e.FilteredLocations)
    End Sub

    Public Sub Handler_AfterTaskFilterChanged(ByVal sender As Object, ByVal e As EventArgsTaskFilter) Implements SyreRa.EDGE.Forms.ITabForm.Handler_AfterTaskFilterChanged
    End Sub

    Public Sub Handler_AfterLocationSelected(ByVal sender As Object, ByVal locationChooser As IApplicationComponentLocationChooser) Implements SyreRa.EDGE.Forms.ITabForm.Handler_AfterLocationSelected
        UpdateForLocations(locationChooser.GetSelectedLocations)
    End Sub

    ''' <summary>
    ''' Clears the well record of the current location. Location-table columns held by binders are
    ''' set to DBNull, except the location key, and the bound rows of every other table are deleted.
    ''' It refuses with a message when no location is shown, when no binder currently holds a row,
    ''' or when the location key is null, and it asks for confirmation naming the location.
    ''' </summary>
    Public Sub RemoveRows()
        If dmRowLocation Is Nothing Then
            MessageBox.Show(My.Resources.msg_SelectLocation, My.Resources.Title_Information, MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If
        Dim bDeletable As Boolean = False
        ' At least one binder must be showing a row; otherwise there is nothing of this well to
        ' delete.
        For Each binder As IControlRowBinder In dmControlBinders
            If Not binder.GetRow Is Nothing Then
                bDeletable = True
                Exit For
            End If
        Next
        If bDeletable = False Then
            MessageBox.Show(My.Resources.msg_NoWellDataForLocation, My.Resources.Title_UnableToDeleteRow, MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If
        If dmRowLocation.IsNull(dmFormat.FormatInfo.GetLocationColKey) Then
            MessageBox.Show(String.Format(My.Resources.msg_NotSupported, dmFormat.FormatInfo.GetLocationName), My.Resources.Title_UnableToDeleteRow, MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If
        If MessageBox.Show(String.Format(My.Resources.msg_RemoveWellInfo, dmRowLocation(dmFormat.FormatInfo.GetLocationColKey)), My.Resources.Title_DeleteRow, _
                                             MessageBoxButtons.YesNo, MessageBoxIcon.Information) = Windows.Forms.DialogResult.No Then Exit Sub
        For Each binder As IControlRowBinder In dmControlBinders
            Dim row As DataRow = binder.GetRow
            ' Several binders share one row, such as the depth, unit and material of one segment.
            ' After the first binder deletes that row, the others see it as Detached and skip it
            ' here.
            If Not row Is Nothing AndAlso row.RowState <> DataRowState.Deleted AndAlso row.RowState <> DataRowState.Detached Then
                If String.Compare(binder.TableName, SyreRa.EDGE.FormatInfoEQEDD.TABLE_Location, True) = 0 Then 'handle the location table differently
                    ' The location row belongs to the Location table and must keep its key, so
                    ' only its other bound columns are blanked; for example, hole_diameter and
                    ' total_depth become DBNull while the key column is untouched.
                    If String.Compare(SyreRa.EDGE.FormatInfoEQEDD.FIELD_LocationColKey, binder.ColumnName, True) <> 0 Then 'Only the fileds other than locationcolkey gets updated
                        row(binder.ColumnName) = DBNull.Value
                    End If
                Else
                    row.Delete()
                    ' AcceptChanges on the table turns the deleted row into a Detached one, and it
                    ' also commits every other pending change in that table.
                    row.Table.AcceptChanges()
                End If
            End If
        Next
        ' Redisplays the location. With the Well row gone, GetRowsForWell finds none, so the
        ' binders are reset and disabled.
        UpdateForLocation(dmRowLocation)
    End Sub

    ''' <summary>
    ''' Creates the empty Well-table row that makes a location editable. It requires exactly one
    ''' selected location, with a non-null key and no existing Well row. Each failing case shows its
    ''' own message and changes nothing.
    ''' </summary>
    Public Sub AddRows(ByRef locations As List(Of DataRow), ByVal taskCode As String)
        If locations.Count = 0 Then
            MessageBox.Show(My.Resources.msg_SelectLocation, My.Resources.Title_UnableToAddRow, MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If
        If locations.Count > 1 Then
            MessageBox.Show(My.Resources.msg_SelectOnlyOneLocation, My.Resources.Title_UnableToAddRow, MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If
        ' A location with a null key could not supply the key value of the new row.
        If locations(0).IsNull(dmFormat.FormatInfo.GetLocationColKey) Then
            MessageBox.Show(My.Resources.msg_SelectValidLocation, My.Resources.Title_UnableToAddRow, MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If
        ' A second Well row would send UpdateForLocation into its multiple-records branch and lock
        ' the form, so an existing row stops the add.
        If GetRowsForWell(locations(0)).Length > 0 Then
            MessageBox.Show(My.Resources.msg_RowExist, My.Resources.Title_UnableToAddRow, MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If

        'Create an empty record
        Dim table As DataTable = dmEdd.Tables(FormatInfoEQEDD.TABLE_Well)
        Dim row As DataRow = table.NewRow
        Dim fieldName As String = dmFormat.FormatInfo.GetLocationColKey
        ' Only the location key is set; all other columns of the new row keep their defaults.
        row.Item(fieldName) = locations(0).Item(fieldName)
        table.Rows.Add(row)

        ' Exactly one Well row now exists, so UpdateForLocation loads the location's rows into the
        ' binders and enables them.
        UpdateForLocation(locations(0))
    End Sub

    ''' <summary>
    ''' Give a DataRow, this method returns corresponding stream to print in reports.
    ''' </summary>
    ''' <param name="locationRow">Row of the dataset</param>
    ''' <returns>List of TagMemoryStream</returns>
    Public Function GetStreamsToPrint(ByVal locationRow As DataRow) As List(Of TagMemoryStream) Implements SyreRa.EDGE.IFormSnapshot.GetStreamsToPrint
        ' Produces one image stream of the print document per Well row of the given location,
        ' keyed "caption_location"; for example, caption "Well Construction" and location "MW-1"
        ' give "Well Construction_MW-1". A null row, or a location whose key is empty, yields an
        ' empty list.
        Dim resultList As New List(Of TagMemoryStream)
        Dim locationColKey As String = dmFormat.FormatInfo.GetLocationColKey()
        If Not locationRow Is Nothing AndAlso Not String.IsNullOrEmpty(locationRow(locationColKey).ToString()) Then
            Dim rows() As DataRow
            ' Displaying the location first makes the printed controls show its data. As a side
            ' effect, the tab is left showing this location afterwards.
            UpdateForLocation(locationRow)
            rows = GetRowsForWell(locationRow)
            For Each row As DataRow In rows
                Dim locationName As String = locationRow(locationColKey).ToString
                Dim caption As String = dmFormat.Config.GetTabCaption(MyBase.Name)
                Dim keystring As String = String.Format("{0}_{1}", caption, locationName.ToString)
                ' A null stream from GenerateStream is skipped rather than added.
                Dim ms As TagMemoryStream = EDGEPrintDocument.GenerateStream(Me.UcEDGEPrintDocument1, OptionsEdge.GetInstance.EdpDefaultImageType, keystring)
                If ms IsNot Nothing Then
                    resultList.Add(ms)
                End If
            Next
        End If
        Return resultList
    End Function

    Public Function GetToolTip() As System.Windows.Forms.ToolTip Implements SyreRa.EDGE.Forms.ITabForm.GetToolTip
        Return Me.toolTip
    End Function

    Public Sub Print() Implements SyreRa.EDGE.Forms.ITabForm.Print
        ' Shows only "N/A"; printed output is produced through the configuration_print tool and
        ' GetStreamsToPrint.
        MessageBox.Show("N/A")
    End Sub

    ''' <summary>
    ''' Returns a new empty list on each call; IsCompatibleFormat hands it to
    ''' BaseFormMenu.CheckCompatibleFormat.
    ''' </summary>
    Public Function GetUsedTableNames() As System.Collections.Generic.List(Of String)
        Return New List(Of String)
    End Function

    Public Function IsCompatibleFormat(ByVal aFormat As SyreRa.EDGE.Format) As Boolean
        Return BaseFormMenu.CheckCompatibleFormat(aFormat, Me.GetUsedTableNames)
    End Function

    ''' <summary>
    ''' Decides what the tab shows for the current selection. No location, several locations or a
    ''' keyless location each disable ucImage, reset and disable every binder, and put a message in
    ''' the location caption. Only a single location with a key reaches UpdateForLocation.
    ''' dmRowLocation is cleared first, so the refused cases leave no current location for
    ''' RemoveRows, the row handlers or UpdateMenu.
    ''' </summary>
    Private Sub UpdateForLocations(ByRef locations As List(Of DataRow))
        dmRowLocation = Nothing

        Dim fieldName As String = dmFormat.FormatInfo.GetLocationColKey
        If locations Is Nothing OrElse locations.Count = 0 Then
            ucImage.Enabled = False
            SetLocationText(My.Resources.msg_SelectLocationDataEntry)
            ResetBinders()
            EnableBinders(False)
            UpdateMenu()
        ElseIf locations.Count > 1 Then
            ucImage.Enabled = False
            SetLocationText(My.Resources.msg_MultiLocationSelected)
            ResetBinders()
            EnableBinders(False)
            UpdateMenu()
        ElseIf locations(0).IsNull(fieldName) Then
            ucImage.Enabled = False
            SetLocationText(My.Resources.msg_NotSupportedLocation)
            ResetBinders()
            EnableBinders(False)
            UpdateMenu()
        Else
            UpdateForLocation(locations(0))
        End If
    End Sub

    ''' <summary>
    ''' Makes locationRow current and loads its data; its key column must be non-null, since the key
    ''' is read into a String. The number of Well-table rows for the location decides the mode. With
    ''' none, the binders are reset and disabled. With exactly one, each binder gets its own table's
    ''' rows for this location and is enabled. With more than one, it behaves like none.
    ''' </summary>
    Private Sub UpdateForLocation(ByRef locationRow As DataRow)
        ' Sets IgnoreControlEvents on the binders while controls are refilled or reset, and clears
        ' it again before UpdateMenu.
        BindersIgnoreEvents(True)
        dmRowLocation = locationRow
        ucImage.Enabled = True
        Dim colKey As String = dmFormat.FormatInfo.GetLocationColKey
        Dim locId As String = dmRowLocation(colKey)
        SetLocationText(locId)
        Dim rows() As DataRow = GetRowsForWell(dmRowLocation)
        If rows.Length = 0 Then
            ResetBinders()
            EnableBinders(False)
        ElseIf rows.Length = 1 Then
            For i As Integer = dmControlBinders.Count - 1 To 0 Step -1
                ' Get only rows for already selected ie location in case of none location table colkey could have many rows
                Dim dataRows() As DataRow = dmEdd.Tables(dmControlBinders.Item(i).TableName).Select(String.Format("[{0}] = '{1}'", colKey, locId.Replace("'", "''")))
                dmControlBinders.Item(i).DisplayRows(dataRows)
            Next
            EnableBinders(True)
        Else
            ' Multiple records were found
            ResetBinders()
            EnableBinders(False)
        End If
        BindersIgnoreEvents(False)

        UpdateMenu()
    End Sub

    Private Sub UpdateMenu()
        ' Refreshes toolbar and panel state through BaseFormMenu.UpdateForm for the current format
        ' and location; dmRowLocation may be Nothing here.
        BaseFormMenu.UpdateForm(Me, Me.signaturePanel, Me.MainPanel, ultraToolbarsManager, dmFormat, dmRowLocation, dmRowLocation, "EDGE_rowID", True)
    End Sub

    Private Sub SetLocationText(ByVal locationText As String)
        ' The toolbar's locationInfo caption shows the location key, or the message for a refused
        ' selection.
        ultraToolbarsManager.Tools.Item("locationInfo").SharedProps.Caption = locationText
    End Sub
#End Region

#Region "Helpers"

    ''' <summary>
    ''' Generic creator for a missing row, attached to the NoRowPresentForDataEntry event of the
    ''' binders added before the handler loop in SetupControlBinders. It builds a new row in the
    ''' sender's table keyed to the current location, lets the binder fill it through PopulateRow,
    ''' and then adds it to the table. With no current location it does nothing.
    ''' </summary>
    Private Sub Handler_NoRowPresentForDataEntry(ByRef sender As SyreRa.EDGE.IControlRowBinder, ByVal value As String)
        If dmRowLocation Is Nothing Then Exit Sub
        Dim table As DataTable = dmEdd.Tables(sender.TableName)
        Dim row As DataRow = table.NewRow
        row.Item(dmFormat.FormatInfo.GetLocationColKey) = dmRowLocation(dmFormat.FormatInfo.GetLocationColKey)
        sender.PopulateRow(row)
        table.Rows.Add(row)
    End Sub

    ''' <summary>
    ''' Creator for the base-backfill row, seeded from the location: end_depth and depth_unit come
    ''' from total_depth and depth_unit, and inner_diameter and diameter_unit from the hole diameter
    ''' and its unit. The start depth is the end depth of the filter-pack row when one exists; for
    ''' example, a filter pack ending at 25 and a total depth of 30 give a backfill from 25 to 30.
    ''' </summary>
    Private Sub Handler_NoRowPresentForDataEntryBackfillBase(ByRef sender As SyreRa.EDGE.IControlRowBinder, ByVal value As String)
        Dim table As DataTable = dmEdd.Tables(sender.TableName)
        Dim row As DataRow = table.NewRow
        row.Item(dmFormat.FormatInfo.GetLocationColKey) = dmRowLocation(dmFormat.FormatInfo.GetLocationColKey)
        row.Item("end_depth") = dmRowLocation("total_depth")
        row.Item("depth_unit") = dmRowLocation("depth_unit")
        row.Item("inner_diameter") = dmRowLocation("hole_diameter")
        row.Item("diameter_unit") = dmRowLocation("hole_diameter_unit")
        ' In this filter, {1} is the remapped segment code and {0} the location code with quotes
        ' doubled. Only the first matching row is used.
        Dim rows() As DataRow = dmFormat.Edd.Tables(FormatInfoEQEDD.TABLE_WellConstruction).Select(String.Format("segment_type = '{1}' and sys_loc_code='{0}'", dmRowLocation("sys_loc_code").ToString().Replace("'", "''"), GetClientSegmentType("FILTER_PACK")))
        If rows.Length > 0 Then row.Item("start_depth") = rows(0).Item("end_depth")
        sender.PopulateRow(row)
        table.Rows.Add(row)
    End Sub

    ''' <summary>
    ''' Creator for the sump row, placed between the screen and the end cap. The start depth, inner
    ''' diameter and diameter unit come from the screen row, and the end depth and depth unit come
    ''' from the end-cap row. For example, a screen ending at 20 and an end cap starting at 22 give
    ''' a sump from 20 to 22 with the screen's diameter. A missing segment leaves its fields unset.
    ''' </summary>
    Private Sub Handler_NoRowPresentForDataEntrySump(ByRef sender As SyreRa.EDGE.IControlRowBinder, ByVal value As String)
        Dim table As DataTable = dmEdd.Tables(sender.TableName)
        Dim row As DataRow = table.NewRow
        row.Item(dmFormat.FormatInfo.GetLocationColKey) = dmRowLocation(dmFormat.FormatInfo.GetLocationColKey)

        Dim rows() As DataRow = dmFormat.Edd.Tables(FormatInfoEQEDD.TABLE_WellConstruction).Select(String.Format("segment_type = '{1}' and sys_loc_code='{0}'", dmRowLocation("sys_loc_code").ToString().Replace("'", "''"), GetClientSegmentType("SCREEN")))
        If rows.Length > 0 Then
            row.Item("start_depth") = rows(0).Item("end_depth")
            row.Item("inner_diameter") = rows(0).Item("inner_diameter")
            row.Item("diameter_unit") = rows(0).Item("diameter_unit")
        End If

        rows = dmFormat.Edd.Tables(FormatInfoEQEDD.TABLE_WellConstruction).Select(String.Format("segment_type = '{1}' and sys_loc_code='{0}'", dmRowLocation("sys_loc_code").ToString().Replace("'", "''"), GetClientSegmentType("END_CAP")))
        If rows.Length > 0 Then
            ' The end cap's start depth becomes the sump's end depth, so the sump stops where the
            ' cap begins.
            row.Item("end_depth") = rows(0).Item("start_depth")
            row.Item("depth_unit") = rows(0).Item("depth_unit")
        End If

        sender.PopulateRow(row)
        table.Rows.Add(row)
    End Sub

    ''' <summary>
    ''' Clears what each binder shows; this is used for every state in which the location cannot be
    ''' edited.
    ''' </summary>
    Private Sub ResetBinders()
        For Each binder As IControlRowBinder In dmControlBinders
            binder.Reset()
        Next
    End Sub

    Private Sub EnableBinders(ByVal enableFlag As Boolean)
        For Each binder As IControlRowBinder In dmControlBinders
            binder.Enabled = enableFlag
        Next
    End Sub

    ''' <summary>
    ''' UpdateForLocation turns this on before reloading the binders and off again afterwards.
    ''' </summary>
    Private Sub BindersIgnoreEvents(ByVal ignoreFlag As Boolean)
        For Each binder As IControlRowBinder In dmControlBinders
            binder.IgnoreControlEvents = ignoreFlag
        Next
    End Sub

    ''' <summary>
    ''' Binds each control to one table column. The Well and Location binders do not allow data
    ''' entry without a row. Every WellConstruction binder does allow it and is tied to one
    ''' segment_type. Those segment binders get NoRowPresentForDataEntry handlers that create the
    ''' missing row.
    ''' </summary>
    Private Sub SetupControlBinders()
        Dim cb1 As ControlRowBinder

        cb1 = New ControlRowBinder(ucImage.txtComments, dmFormat.Edd, FormatInfoEQEDD.TABLE_Well, "custom_field_3")
        cb1.SetName(My.Resources.Remarks)
        cb1.AllowNoRowDataEntry = False 'default false
        dmControlBinders.Add(cb1)

        ' The location key binder sits in the list like the others; RemoveRows recognises it by
        ' table and column and never blanks it.
        cb1 = New ControlRowBinder(ucImage.cbSysLocCode, dmFormat.Edd, FormatInfoEQEDD.TABLE_Location, "sys_loc_code")
        cb1.SetName(My.Resources.LocationID)
        cb1.AllowNoRowDataEntry = False
        dmControlBinders.Add(cb1)

        cb1 = New ControlRowBinder(ucImage.txtBoreholeDiameter, dmFormat.Edd, FormatInfoEQEDD.TABLE_Location, "hole_diameter")
        cb1.SetName(My.Resources.BoreholeDiameter)
        cb1.AllowNoRowDataEntry = False
        dmControlBinders.Add(cb1)

        cb1 = New ControlRowBinder(ucImage.cbBoreholeDiameterUnit, dmFormat.Edd, FormatInfoEQEDD.TABLE_Location, "hole_diameter_unit")
        cb1.SetName(My.Resources.BoreholeDiameterUnit)
        cb1.AllowNoRowDataEntry = False
        dmControlBinders.Add(cb1)

        cb1 = New ControlRowBinder(ucImage.txtTopOfBedrock, dmFormat.Edd, FormatInfoEQEDD.TABLE_Location, "depth_to_bedrock")
        cb1.SetName(My.Resources.TopOfBedrock)
        cb1.AllowNoRowDataEntry = False
        dmControlBinders.Add(cb1)

        ' The top-of-bedrock and bottom-of-boring unit combos are both bound to the Location
        ' column depth_unit, so both edit one value.
        cb1 = New ControlRowBinder(ucImage.cbTopOfBedrockUnit, dmFormat.Edd, FormatInfoEQEDD.TABLE_Location, "depth_unit")
        cb1.SetName(My.Resources.TopOfBedrockUnit)
        cb1.AllowNoRowDataEntry = False
        dmControlBinders.Add(cb1)

        cb1 = New ControlRowBinder(ucImage.txtBottomOfBoring, dmFormat.Edd, FormatInfoEQEDD.TABLE_Location, "total_depth")
        cb1.SetName(My.Resources.TotalDepth)
        cb1.AllowNoRowDataEntry = False
        dmControlBinders.Add(cb1)

        cb1 = New ControlRowBinder(ucImage.cbBottomOfBoringUnit, dmFormat.Edd, FormatInfoEQEDD.TABLE_Location, "depth_unit")
        cb1.SetName(My.Resources.TotalDepthUnit)
        cb1.AllowNoRowDataEntry = False
        dmControlBinders.Add(cb1)

        cb1 = New ControlRowBinder(ucImage.txtTopOfCover, dmFormat.Edd, FormatInfoEQEDD.TABLE_WellConstruction, "start_depth")
        cb1.SetName(My.Resources.TopOfProtectiveCover)
        cb1.AllowNoRowDataEntry = True
        ' Conditions hold the code returned by GetClientSegmentType, not the internal name
        ' PROTECTIVE_COVER, so dmFormat.Rvf must be loaded before the binders are built.
        cb1.AddCondition("segment_type", GetClientSegmentType("PROTECTIVE_COVER"))
        dmControlBinders.Add(cb1)

        Dim cbdd As ControlRowBinderDropDown = New ControlRowBinderDropDown(ucImage.cbTopOfCoverUnit, dmFormat.Edd, FormatInfoEQEDD.TABLE_WellConstruction, "depth_unit")
        cbdd.SetName(My.Resources.TopOfProtectiveCoverUnit)
        cbdd.AllowNoRowDataEntry = True
        cbdd.AddCondition("segment_type", GetClientSegmentType("PROTECTIVE_COVER"))
        dmControlBinders.Add(cbdd)

        cbdd = New ControlRowBinderDropDown(ucImage.cbProtectiveCoverType, dmFormat.Edd, FormatInfoEQEDD.TABLE_WellConstruction, "material_type_code")
        cbdd.SetName(My.Resources.ProtectiveCoverType)
        cbdd.AllowNoRowDataEntry = True
        cbdd.AddCondition("segment_type", GetClientSegmentType("PROTECTIVE_COVER"))
        ' Only the material_type_code drop-downs also get AddConditionDropDown with the same
        ' segment type; the unit drop-downs get only the row condition.
        cbdd.AddConditionDropDown("segment_type", GetClientSegmentType("PROTECTIVE_COVER"))
        dmControlBinders.Add(cbdd)

        cbdd = New ControlRowBinderDropDown(ucImage.cbTopCapType, dmFormat.Edd, FormatInfoEQEDD.TABLE_WellConstruction, "material_type_code")
        cbdd.SetName(My.Resources.WellCapType)
        cbdd.AllowNoRowDataEntry = True
        cbdd.AddCondition("segment_type", GetClientSegmentType("TOP_OF_CAP"))
        cbdd.AddConditionDropDown("segment_type", GetClientSegmentType("TOP_OF_CAP"))
        dmControlBinders.Add(cbdd)

        cb1 = New ControlRowBinder(ucImage.txtSolidWellRiserTop, dmFormat.Edd, FormatInfoEQEDD.TABLE_WellConstruction, "start_depth")
        cb1.SetName(My.Resources.TopOfWellRiser)
        cb1.AllowNoRowDataEntry = True
        cb1.AddCondition("segment_type", GetClientSegmentType("SOLID_WELL_RISER"))
        dmControlBinders.Add(cb1)

        cbdd = New ControlRowBinderDropDown(ucImage.cbSolidWellRiserTopUnit, dmFormat.Edd, FormatInfoEQEDD.TABLE_WellConstruction, "depth_unit")
        cbdd.SetName(My.Resources.TopOfWEllRiserUnit)
        cbdd.AddCondition("segment_type", GetClientSegmentType("SOLID_WELL_RISER"))
        cbdd.AllowNoRowDataEntry = True
        dmControlBinders.Add(cbdd)

        cbdd = New ControlRowBinderDropDown(ucImage.cbSolidWellRiserType, dmFormat.Edd, FormatInfoEQEDD.TABLE_WellConstruction, "material_type_code")
        cbdd.SetName(My.Resources.WellRiserType)
        cbdd.AllowNoRowDataEntry = True
        cbdd.AddCondition("segment_type", GetClientSegmentType("SOLID_WELL_RISER"))
        cbdd.AddConditionDropDown("segment_type", GetClientSegmentType("SOLID_WELL_RISER"))
        dmControlBinders.Add(cbdd)

        cb1 = New ControlRowBinder(ucImage.txtSolidWellRiserDiameter, dmFormat.Edd, FormatInfoEQEDD.TABLE_WellConstruction, "inner_diameter")
        cb1.SetName(My.Resources.WellRiserDiameter)
        cb1.AllowNoRowDataEntry = True
        cb1.AddCondition("segment_type", GetClientSegmentType("SOLID_WELL_RISER"))
        dmControlBinders.Add(cb1)

        cbdd = New ControlRowBinderDropDown(ucImage.cbSolidWellRiserDiameterUnit, dmFormat.Edd, FormatInfoEQEDD.TABLE_WellConstruction, "diameter_unit")
        cbdd.SetName(My.Resources.WellRiserDiameterUnit)
        cbdd.AllowNoRowDataEntry = True
        cbdd.AddCondition("segment_type", GetClientSegmentType("SOLID_WELL_RISER"))
        dmControlBinders.Add(cbdd)

        cb1 = New ControlRowBinder(ucImage.txtTopOfGrout, dmFormat.Edd, FormatInfoEQEDD.TABLE_WellConstruction, "start_depth")
        cb1.SetName(My.Resources.TopOfFill)
        cb1.AllowNoRowDataEntry = True
        cb1.AddCondition("segment_type", GetClientSegmentType("GROUTED_ANNULUS"))
        dmControlBinders.Add(cb1)

        cbdd = New ControlRowBinderDropDown(ucImage.cbTopOfGroutUnit, dmFormat.Edd, FormatInfoEQEDD.TABLE_WellConstruction, "depth_unit")
        cbdd.SetName(My.Resources.TopOfFillUnit)
        cbdd.AllowNoRowDataEntry = True
        cbdd.AddCondition("segment_type", GetClientSegmentType("GROUTED_ANNULUS"))
        dmControlBinders.Add(cbdd)

        cbdd = New ControlRowBinderDropDown(ucImage.cbGroutType, dmFormat.Edd, FormatInfoEQEDD.TABLE_WellConstruction, "material_type_code")
        cbdd.SetName(My.Resources.FillType)
        cbdd.AllowNoRowDataEntry = True
        cbdd.AddCondition("segment_type", GetClientSegmentType("GROUTED_ANNULUS"))
        cbdd.AddConditionDropDown("segment_type", GetClientSegmentType("GROUTED_ANNULUS"))
        dmControlBinders.Add(cbdd)

        cb1 = New ControlRowBinder(ucImage.txtTopOfSeal, dmFormat.Edd, FormatInfoEQEDD.TABLE_WellConstruction, "start_depth")
        cb1.SetName(My.Resources.TopOfSeal)
        cb1.AllowNoRowDataEntry = True
        cb1.AddCondition("segment_type", GetClientSegmentType("SEAL"))
        dmControlBinders.Add(cb1)

        cbdd = New ControlRowBinderDropDown(ucImage.cbTopOfSealUnit, dmFormat.Edd, FormatInfoEQEDD.TABLE_WellConstruction, "depth_unit")
        cbdd.SetName(My.Resources.TopOfSealUnit)
        cbdd.AllowNoRowDataEntry = True
        cbdd.AddCondition("segment_type", GetClientSegmentType("SEAL"))
        dmControlBinders.Add(cbdd)

        ' txtSolidWellRiserDiameter is bound here to the SEAL segment's inner_diameter as well as
        ' to the riser's, so one entry reaches both rows.
        cb1 = New ControlRowBinder(ucImage.txtSolidWellRiserDiameter, dmFormat.Edd, FormatInfoEQEDD.TABLE_WellConstruction, "inner_diameter")
        cb1.SetName(My.Resources.WellRiserDiameter)
        cb1.AllowNoRowDataEntry = True
        cb1.AddCondition("segment_type", GetClientSegmentType("SEAL"))
        dmControlBinders.Add(cb1)

        cbdd = New ControlRowBinderDropDown(ucImage.cbSealType, dmFormat.Edd, FormatInfoEQEDD.TABLE_WellConstruction, "material_type_code")
        cbdd.SetName(My.Resources.SealType)
        cbdd.AllowNoRowDataEntry = True
        cbdd.AddCondition("segment_type", GetClientSegmentType("SEAL"))
        cbdd.AddConditionDropDown("segment_type", GetClientSegmentType("SEAL"))
        dmControlBinders.Add(cbdd)

        cb1 = New ControlRowBinder(ucImage.txtTopOfFilterPack, dmFormat.Edd, FormatInfoEQEDD.TABLE_WellConstruction, "start_depth")
        cb1.SetName(My.Resources.TopOfFilter)
        cb1.AllowNoRowDataEntry = True
        cb1.AddCondition("segment_type", GetClientSegmentType("FILTER_PACK"))
        dmControlBinders.Add(cb1)

        cbdd = New ControlRowBinderDropDown(ucImage.cbTopOfFilterPackUnit, dmFormat.Edd, FormatInfoEQEDD.TABLE_WellConstruction, "depth_unit")
        cbdd.SetName(My.Resources.TopOfFilterUnit)
        cbdd.AllowNoRowDataEntry = True
        cbdd.AddCondition("segment_type", GetClientSegmentType("FILTER_PACK"))
        dmControlBinders.Add(cbdd)

        cbdd = New ControlRowBinderDropDown(ucImage.cbFilterType, dmFormat.Edd, FormatInfoEQEDD.TABLE_WellConstruction, "material_type_code")
        cbdd.SetName(My.Resources.FilterpackType)
        cbdd.AllowNoRowDataEntry = True
        cbdd.AddCondition("segment_type", GetClientSegmentType("FILTER_PACK"))
        cbdd.AddConditionDropDown("segment_type", GetClientSegmentType("FILTER_PACK"))
        dmControlBinders.Add(cbdd)

        cb1 = New ControlRowBinder(ucImage.txtBottomOfFilterPack, dmFormat.Edd, FormatInfoEQEDD.TABLE_WellConstruction, "end_depth")
        cb1.SetName(My.Resources.BaseOfFilter)
        cb1.AllowNoRowDataEntry = True
        cb1.AddCondition("segment_type", GetClientSegmentType("FILTER_PACK"))
        dmControlBinders.Add(cb1)

        cbdd = New ControlRowBinderDropDown(ucImage.cbBottomOfFilterPackUnit, dmFormat.Edd, FormatInfoEQEDD.TABLE_WellConstruction, "depth_unit")
        cbdd.SetName(My.Resources.BaseOfFilterUnit)
        cbdd.AllowNoRowDataEntry = True
        cbdd.AddCondition("segment_type", GetClientSegmentType("FILTER_PACK"))
        dmControlBinders.Add(cbdd)

        cb1 = New ControlRowBinder(ucImage.txtTopOfScreen, dmFormat.Edd, FormatInfoEQEDD.TABLE_WellConstruction, "start_depth")
        cb1.SetName(My.Resources.TopOfScreen)
        cb1.AllowNoRowDataEntry = True
        cb1.AddCondition("segment_type", GetClientSegmentType("SCREEN"))
        dmControlBinders.Add(cb1)

        cbdd = New ControlRowBinderDropDown(ucImage.cbTopOfScreenUnit, dmFormat.Edd, FormatInfoEQEDD.TABLE_WellConstruction, "depth_unit")
        cbdd.SetName(My.Resources.TopOfScreenUnit)
        cbdd.AllowNoRowDataEntry = True
        cbdd.AddCondition("segment_type", GetClientSegmentType("SCREEN"))
        dmControlBinders.Add(cbdd)

        cbdd = New ControlRowBinderDropDown(ucImage.cbScreenType, dmFormat.Edd, FormatInfoEQEDD.TABLE_WellConstruction, "material_type_code")
        cbdd.SetName(My.Resources.ScreenType)
        cbdd.AllowNoRowDataEntry = True
        cbdd.AddCondition("segment_type", GetClientSegmentType("SCREEN"))
        cbdd.AddConditionDropDown("segment_type", GetClientSegmentType("SCREEN"))
        dmControlBinders.Add(cbdd)

        cb1 = New ControlRowBinder(ucImage.cbSlotType, dmFormat.Edd, FormatInfoEQEDD.TABLE_WellConstruction, "slot_type")
        cb1.SetName(My.Resources.SlotType)
        cb1.AllowNoRowDataEntry = True
        cb1.AddCondition("segment_type", GetClientSegmentType("SCREEN"))
        dmControlBinders.Add(cb1)

        cb1 = New ControlRowBinder(ucImage.txtScreenSlotSize, dmFormat.Edd, FormatInfoEQEDD.TABLE_WellConstruction, "slot_size")
        cb1.SetName(My.Resources.SlotSize)
        cb1.AllowNoRowDataEntry = True
        cb1.AddCondition("segment_type", GetClientSegmentType("SCREEN"))
        dmControlBinders.Add(cb1)

        cbdd = New ControlRowBinderDropDown(ucImage.cbScreenSlotSizeUnit, dmFormat.Edd, FormatInfoEQEDD.TABLE_WellConstruction, "slot_size_unit")
        cbdd.SetName(My.Resources.SlotSizeUnit)
        cbdd.AllowNoRowDataEntry = True
        cbdd.AddCondition("segment_type", GetClientSegmentType("SCREEN"))
        dmControlBinders.Add(cbdd)

        cb1 = New ControlRowBinder(ucImage.txtScreenDiameter, dmFormat.Edd, FormatInfoEQEDD.TABLE_WellConstruction, "inner_diameter")
        cb1.SetName(My.Resources.ScreenDiameter)
        cb1.AllowNoRowDataEntry = True
        cb1.AddCondition("segment_type", GetClientSegmentType("SCREEN"))
        dmControlBinders.Add(cb1)

        cbdd = New ControlRowBinderDropDown(ucImage.cbScreenDiameterUnit, dmFormat.Edd, FormatInfoEQEDD.TABLE_WellConstruction, "diameter_unit")
        cbdd.SetName(My.Resources.ScreenDiameterUnit)
        cbdd.AllowNoRowDataEntry = True
        cbdd.AddCondition("segment_type", GetClientSegmentType("SCREEN"))
        dmControlBinders.Add(cbdd)

        cb1 = New ControlRowBinder(ucImage.txtBottomOfScreen, dmFormat.Edd, FormatInfoEQEDD.TABLE_WellConstruction, "end_depth")
        cb1.SetName(My.Resources.BaseOfScreen)
        cb1.AllowNoRowDataEntry = True
        cb1.AddCondition("segment_type", GetClientSegmentType("SCREEN"))
        dmControlBinders.Add(cb1)

        cbdd = New ControlRowBinderDropDown(ucImage.cbBottomOfScreenUnit, dmFormat.Edd, FormatInfoEQEDD.TABLE_WellConstruction, "depth_unit")
        cbdd.SetName(My.Resources.BaseOfScreenUnit)
        cbdd.AllowNoRowDataEntry = True
        cbdd.AddCondition("segment_type", GetClientSegmentType("SCREEN"))
        dmControlBinders.Add(cbdd)

        ' txtBottomPipe sets the END_CAP row's start depth, and the SUMP binders below also use it
        ' for the sump's end depth.
        cb1 = New ControlRowBinder(ucImage.txtBottomPipe, dmFormat.Edd, FormatInfoEQEDD.TABLE_WellConstruction, "start_depth")
        cb1.SetName(My.Resources.BaseOfSump)
        cb1.AllowNoRowDataEntry = True
        cb1.AddCondition("segment_type", GetClientSegmentType("END_CAP"))
        dmControlBinders.Add(cb1)

        cbdd = New ControlRowBinderDropDown(ucImage.cbBottomPipeUnit, dmFormat.Edd, FormatInfoEQEDD.TABLE_WellConstruction, "depth_unit")
        cbdd.SetName(My.Resources.BaseOfSumpUnit)
        cbdd.AllowNoRowDataEntry = True
        cbdd.AddCondition("segment_type", GetClientSegmentType("END_CAP"))
        dmControlBinders.Add(cbdd)

        cbdd = New ControlRowBinderDropDown(ucImage.cbBottomCapType, dmFormat.Edd, FormatInfoEQEDD.TABLE_WellConstruction, "material_type_code")
        cbdd.SetName(My.Resources.EndCapType)
        cbdd.AllowNoRowDataEntry = True
        cbdd.AddCondition("segment_type", GetClientSegmentType("END_CAP"))
        cbdd.AddConditionDropDown("segment_type", GetClientSegmentType("END_CAP"))
        dmControlBinders.Add(cbdd)

        ' Attaches the generic row creator to every binder added so far. The base-backfill and
        ' sump-type drop-downs below get their own creators, and the other binders added after
        ' this loop get none.
        For Each Binder As IControlRowBinder In dmControlBinders
            AddHandler Binder.NoRowPresentForDataEntry, AddressOf Handler_NoRowPresentForDataEntry
        Next

        'Base backfill is always one row inserted with no data entry for the row,
        'it has some data dependency from location. so treated differently here

        cbdd = New ControlRowBinderDropDown(ucImage.cbBaseBackfill, dmFormat.Edd, FormatInfoEQEDD.TABLE_WellConstruction, "material_type_code")
        cbdd.SetName(My.Resources.BaseBackfill)
        cbdd.AllowNoRowDataEntry = True
        cbdd.AddCondition("segment_type", GetClientSegmentType("BASE_BACKFILL"))
        cbdd.AddConditionDropDown("segment_type", GetClientSegmentType("BASE_BACKFILL"))
        AddHandler cbdd.NoRowPresentForDataEntry, AddressOf Handler_NoRowPresentForDataEntryBackfillBase
        dmControlBinders.Add(cbdd)

        ' Shared controls tie neighbouring segments together. txtBottomOfFilterPack feeds both the
        ' filter pack's end_depth and the base backfill's start_depth. txtBottomOfBoring and
        ' txtBoreholeDiameter feed both the Location row and the backfill row.
        cb1 = New ControlRowBinder(ucImage.txtBottomOfFilterPack, dmFormat.Edd, FormatInfoEQEDD.TABLE_WellConstruction, "start_depth")
        cb1.SetName(My.Resources.TopOfBaseBackfill)
        cb1.AllowNoRowDataEntry = True
        cb1.AddCondition("segment_type", GetClientSegmentType("BASE_BACKFILL"))
        dmControlBinders.Add(cb1)

        cb1 = New ControlRowBinder(ucImage.txtBottomOfBoring, dmFormat.Edd, FormatInfoEQEDD.TABLE_WellConstruction, "end_depth")
        cb1.SetName(My.Resources.BaseOfBaseBackfill)
        cb1.AllowNoRowDataEntry = True
        cb1.AddCondition("segment_type", GetClientSegmentType("BASE_BACKFILL"))
        dmControlBinders.Add(cb1)

        cbdd = New ControlRowBinderDropDown(ucImage.cbBottomOfBoringUnit, dmFormat.Edd, FormatInfoEQEDD.TABLE_WellConstruction, "depth_unit")
        cbdd.SetName(My.Resources.BaseOfBaseBackfillUnit)
        cbdd.AllowNoRowDataEntry = True
        cbdd.AddCondition("segment_type", GetClientSegmentType("BASE_BACKFILL"))
        dmControlBinders.Add(cbdd)

        cb1 = New ControlRowBinder(ucImage.txtBoreholeDiameter, dmFormat.Edd, FormatInfoEQEDD.TABLE_WellConstruction, "inner_diameter")
        cb1.SetName(My.Resources.BackfillDiameter)
        cb1.AllowNoRowDataEntry = True
        cb1.AddCondition("segment_type", GetClientSegmentType("BASE_BACKFILL"))
        dmControlBinders.Add(cb1)

        ' txtBottomOfScreen gives the sump its start depth and txtScreenDiameter its diameter,
        ' which matches what Handler_NoRowPresentForDataEntrySump copies from the screen row.
        cb1 = New ControlRowBinder(ucImage.txtBottomOfScreen, dmFormat.Edd, FormatInfoEQEDD.TABLE_WellConstruction, "start_depth")
        cb1.SetName(My.Resources.TopOfSump)
        cb1.AllowNoRowDataEntry = True
        cb1.AddCondition("segment_type", GetClientSegmentType("SUMP"))
        dmControlBinders.Add(cb1)

        cb1 = New ControlRowBinder(ucImage.txtBottomPipe, dmFormat.Edd, FormatInfoEQEDD.TABLE_WellConstruction, "end_depth")
        cb1.SetName(My.Resources.BaseOfSump)
        cb1.AllowNoRowDataEntry = True
        cb1.AddCondition("segment_type", GetClientSegmentType("SUMP"))
        dmControlBinders.Add(cb1)

        cbdd = New ControlRowBinderDropDown(ucImage.cbBottomPipeUnit, dmFormat.Edd, FormatInfoEQEDD.TABLE_WellConstruction, "depth_unit")
        cbdd.SetName(My.Resources.BaseOfSumpUnit)
        cbdd.AllowNoRowDataEntry = True
        cbdd.AddCondition("segment_type", GetClientSegmentType("SUMP"))
        dmControlBinders.Add(cbdd)

        cb1 = New ControlRowBinder(ucImage.txtScreenDiameter, dmFormat.Edd, FormatInfoEQEDD.TABLE_WellConstruction, "inner_diameter")
        cb1.SetName(My.Resources.SumpDiameter)
        cb1.AllowNoRowDataEntry = True
        cb1.AddCondition("segment_type", GetClientSegmentType("SUMP"))
        dmControlBinders.Add(cb1)


        cbdd = New ControlRowBinderDropDown(ucImage.cbSumpType, dmFormat.Edd, FormatInfoEQEDD.TABLE_WellConstruction, "material_type_code")
        cbdd.SetName(My.Resources.SumpType)
        cbdd.AllowNoRowDataEntry = True
        cbdd.AddCondition("segment_type", GetClientSegmentType("SUMP"))
        cbdd.AddConditionDropDown("segment_type", GetClientSegmentType("SUMP"))
        AddHandler cbdd.NoRowPresentForDataEntry, AddressOf Handler_NoRowPresentForDataEntrySump
        dmControlBinders.Add(cbdd)

    End Sub

    ''' <summary>
    ''' Returns the Well-table rows whose location key equals the row's, with quotes doubled; the
    ''' key must be non-null. AddRows refuses to add a second such row.
    ''' </summary>
    Private Function GetRowsForWell(ByRef locationRow As DataRow) As DataRow()
        Dim colKey As String = dmFormat.FormatInfo.GetLocationColKey
        Dim locId As String = locationRow(colKey)
        Return dmEdd.Tables(SyreRa.EDGE.FormatInfoEQEDD.TABLE_Well).Select(String.Format("[{0}] = '{1}'", colKey, locId.Replace("'", "''")))
    End Function


    ''' <summary>
    ''' Fills both default-unit combos from the rt_unit reference table. A filter is taken from an
    ''' enumeration value of the well_unit_filter simple type, in any schema include whose location
    ''' contains "-enum"; for example, a value " depth " becomes "unit_type = 'depth'". With no such
    ''' value, or when the filter matches nothing, all rt_unit rows are listed.
    ''' </summary>
    Private Sub SetupDefaultUnits()
        Dim condition As String = String.Empty

        For Each schemaInclude As System.Xml.Schema.XmlSchemaInclude In dmFormat.Edd.Schema.Includes
            If schemaInclude.SchemaLocation.ToLower().Contains("-enum") Then
                For Each clsItem As System.Xml.Schema.XmlSchemaObject In schemaInclude.Schema.Items
                    If String.Compare(DirectCast(clsItem, System.Xml.Schema.XmlSchemaSimpleType).Name, "well_unit_filter", True) = 0 Then
                        For Each objFacet As System.Xml.Schema.XmlSchemaObject In DirectCast(DirectCast(clsItem, System.Xml.Schema.XmlSchemaSimpleType).Content, System.Xml.Schema.XmlSchemaSimpleTypeRestriction).Facets
                            If objFacet.GetType().Name = "XmlSchemaEnumerationFacet" Then
                                ' Only the first enumeration facet of the type is read. An empty
                                ' value leaves the condition empty, which selects every unit.
                                condition = DirectCast(objFacet, System.Xml.Schema.XmlSchemaEnumerationFacet).Value.Trim()
                                If String.IsNullOrEmpty(condition) Then
                                    Exit For
                                Else
                                    condition = "unit_type = '" & condition & "'"
                                    Exit For
                                End If
                            End If
                        Next

                    End If
                Next
            End If
        Next

        ' Both lists are emptied first, because this runs each time a format opens.
        ucImage.cbDefaultUnitDepth.ValueList.ValueListItems.Clear()
        ucImage.cbDefaultUnitDiameter.ValueList.ValueListItems.Clear()
        ' DataTable.Select with an empty filter string returns every row, which covers the case
        ' where no filter was found.
        Dim rows() As DataRow = dmFormat.Rvf.Tables("rt_unit").Select(condition)
        If rows.Length = 0 Then rows = dmFormat.Rvf.Tables("rt_unit").Select()
        For Each row As DataRow In rows
            Dim code As Object = row.Item("unit_code")
            ucImage.cbDefaultUnitDepth.ValueList.ValueListItems.Add(code)
            ucImage.cbDefaultUnitDiameter.ValueList.ValueListItems.Add(code)
        Next
        ' The handlers are attached before the stored values are restored, so the assignments
        ' below can raise ValueChanged and push those units to the binders as defaults.
        AddHandler ucImage.cbDefaultUnitDepth.ValueChanged, AddressOf Handler_DefaultUnitDepth_ValueChanged
        AddHandler ucImage.cbDefaultUnitDiameter.ValueChanged, AddressOf Handler_DefaultUnitDiameter_ValueChanged
        Dim val As String
        val = SyreRa.EDGE.Forms.Main.GetInstance.GetValueForFormatTab(Me, VALUE_DEF_UNIT_DEPTH, Nothing)
        ucImage.cbDefaultUnitDepth.Value = val
        val = SyreRa.EDGE.Forms.Main.GetInstance.GetValueForFormatTab(Me, VALUE_DEF_UNIT_DIAMETER, Nothing)
        ucImage.cbDefaultUnitDiameter.Value = val

    End Sub

    ''' <summary>
    ''' Registers the chosen depth unit as the depth_unit default for new rows of every binder bound
    ''' to a depth column, then stores it for the tab. For example, picking "ft" makes a row created
    ''' through any segment's start_depth binder start with depth_unit "ft".
    ''' </summary>
    Private Sub Handler_DefaultUnitDepth_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        UpdateDefaultValueFor("depth_to_bedrock", "depth_unit", Me.ucImage.cbDefaultUnitDepth.Text)
        UpdateDefaultValueFor("total_depth", "depth_unit", Me.ucImage.cbDefaultUnitDepth.Text)
        UpdateDefaultValueFor("start_depth", "depth_unit", Me.ucImage.cbDefaultUnitDepth.Text)
        UpdateDefaultValueFor("end_depth", "depth_unit", Me.ucImage.cbDefaultUnitDepth.Text)
        SyreRa.EDGE.Forms.Main.GetInstance.SetValueForFormatTab(Me, VALUE_DEF_UNIT_DEPTH, Me.ucImage.cbDefaultUnitDepth.Text)
    End Sub

    Private Sub Handler_DefaultUnitDiameter_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Hole-diameter binders get the unit under hole_diameter_unit, while inner-diameter
        ' binders get it under diameter_unit.
        UpdateDefaultValueFor("hole_diameter", "hole_diameter_unit", Me.ucImage.cbDefaultUnitDiameter.Text)
        UpdateDefaultValueFor("inner_diameter", "diameter_unit", Me.ucImage.cbDefaultUnitDiameter.Text)
        SyreRa.EDGE.Forms.Main.GetInstance.SetValueForFormatTab(Me, VALUE_DEF_UNIT_DIAMETER, Me.ucImage.cbDefaultUnitDiameter.Text)
    End Sub

    ''' <summary>
    ''' Matches binders by column name, case-insensitively and regardless of table or segment, and
    ''' passes the default to each through AddNewRowValue.
    ''' </summary>
    Private Sub UpdateDefaultValueFor(ByVal columnNameEntered As String, ByVal columnNameDefaulted As String, ByVal value As Object)
        For Each ctrlBinder In dmControlBinders
            If String.Compare(ctrlBinder.ColumnName, columnNameEntered, True) = 0 Then
                ctrlBinder.AddNewRowValue(columnNameDefaulted, value)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Looks up segmentType in the edge_segment_type remap of dmFormat.Rvf; every segment condition
    ''' and every segment query in this tab uses the result.
    ''' </summary>
    Private Function GetClientSegmentType(ByVal segmentType As String) As String
        Return SyreRa.EDGE.Helpers.EdpHelper.GetRemapInternal("edge_segment_type", "segment_type", segmentType, dmFormat.Rvf)
    End Function

    ''' <summary>
    ''' Copy only remembers the selection. The list is kept even when its count is wrong, and
    ''' PasteWellInstallation refuses any list that does not hold exactly one row.
    ''' </summary>
    Private Sub CopyWellInstallation()
        Dim Main As SyreRa.EDGE.Forms.Main = SyreRa.EDGE.Forms.Main.GetInstance()
        copySelectedLocations = Main.GetLocationChooser.GetSelectedLocations()
        If copySelectedLocations.Count = 0 Then
            MessageBox.Show(My.Resources.msg_SelectLocationToCopy, My.Resources.Title_NoLocationSelected, MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
            Exit Sub
        ElseIf copySelectedLocations.Count > 1 Then
            MessageBox.Show(My.Resources.msg_SelectOnlyOneLocation, My.Resources.Title_NoLocationSelected, MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
            Exit Sub
        End If
        MessageBox.Show(My.Resources.msg_WellFormCopy, My.Resources.Title_Copy, MessageBoxButtons.OK)

    End Sub

    ''' <summary>
    ''' Replaces the target location's WellConstruction rows with copies of the source's rows,
    ''' rekeyed to the target, and copies the source's borehole fields in the Location table. The
    ''' Well-table row, including its remarks column, is not copied. When the target already has a
    ''' Well row, the user must confirm the overwrite; otherwise AddRows creates one first.
    ''' </summary>
    Private Sub PasteWellInstallation()
        Dim wellTable As DataTable = dmEdd.Tables(FormatInfoEQEDD.TABLE_WellConstruction)
        Dim locationTable As DataTable = dmEdd.Tables(FormatInfoEQEDD.TABLE_Location)
        Dim toCopy As List(Of DataRow) = New List(Of DataRow)
        Dim toRemove As List(Of DataRow) = New List(Of DataRow)
        Dim drCopyRow As DataRow = Nothing
        Dim copyLocationRow As DataRow = Nothing
        Dim pasteLocationRow As DataRow = Nothing

        Dim Main As SyreRa.EDGE.Forms.Main = SyreRa.EDGE.Forms.Main.GetInstance()
        Dim selectedPasteLocations As List(Of DataRow) = Main.GetLocationChooser.GetSelectedLocations()
        Dim wellEDGETable As DataTable = dmEdd.Tables(FormatInfoEQEDD.TABLE_Well)

        Dim selectedLocation As Boolean = True
        Dim result As DialogResult
        Dim locationData As List(Of String) = New List(Of String)
        locationData.Add("hole_diameter")
        locationData.Add("depth_unit")
        locationData.Add("total_depth")
        locationData.Add("depth_unit")
        locationData.Add("hole_diameter_unit")
        locationData.Add("depth_to_bedrock")

        If copySelectedLocations Is Nothing OrElse copySelectedLocations.Count <> 1 Then
            MessageBox.Show(My.Resources.msg_NoDataToPaste, My.Resources.Title_Warning, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Exit Sub
        End If

        If selectedPasteLocations Is Nothing OrElse selectedPasteLocations.Count = 0 Then
            MessageBox.Show(My.Resources.msg_SelectLocation, My.Resources.Title_Warning, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Exit Sub
        End If

        ' Rows.Contains searches the Well table's primary key, so that key must hold the location
        ' code. Only the first selected paste location is used.
        If wellEDGETable.Rows.Contains(selectedPasteLocations(0).Item("sys_loc_code")) = False Then
            AddRows(Main.GetLocationChooser.GetSelectedLocations, Main.GetTaskChooser.GetTaskCode)
            ' A target that had no well row gets one from AddRows, and the overwrite prompt is
            ' skipped. When AddRows refuses (several locations, or no key), nothing is pasted.
            If wellEDGETable.Rows.Contains(selectedPasteLocations(0).Item("sys_loc_code")) = False Then Exit Sub
            selectedLocation = False
        End If

        If selectedLocation = True Then
            result = MessageBox.Show(My.Resources.msg_PasteDataOverwriteData, My.Resources.Title_Warning, MessageBoxButtons.OKCancel, MessageBoxIcon.Warning)
            If result.Equals(DialogResult.OK) = False Then Exit Sub
        End If


        'creating the selected copy record data

        For Each drRow As DataRow In wellTable.Rows
            ' Copies are collected in toCopy rather than added inside the loop, because rows
            ' cannot be added to a table while it is being enumerated. Every column is copied,
            ' then only sys_loc_code is changed to the target's.
            If drRow.Item("sys_loc_code").Equals(copySelectedLocations(0).Item("sys_loc_code")) Then
                drCopyRow = wellTable.NewRow
                For col As Integer = 0 To drRow.Table.Columns.Count - 1
                    drCopyRow(col) = drRow.Item(col)
                Next
                drCopyRow("sys_loc_code") = selectedPasteLocations(0).Item("sys_loc_code")
                toCopy.Add(drCopyRow)
            End If
        Next

        'Deleting all records for paste location

        For Each drRow As DataRow In wellTable.Rows
            ' Target rows are collected before any copy is added, so the new copies never land in
            ' toRemove. Pasting a location onto itself therefore ends with one fresh copy of each
            ' of its rows.
            If drRow.Item("sys_loc_code").Equals(selectedPasteLocations(0).Item("sys_loc_code")) Then
                toRemove.Add(drRow)
            End If
        Next

        ' Copies go in before the old target rows are removed. When the source has no construction
        ' rows, toCopy is empty and the target is simply cleared.
        For Each drRowCopy As DataRow In toCopy
            wellTable.Rows.Add(drRowCopy)
        Next

        For Each drRowRemove As DataRow In toRemove
            ' Rows.Remove takes the row out of the table entirely, so the removal is not kept as a
            ' pending deletion.
            wellTable.Rows.Remove(drRowRemove)
            drRowRemove.Delete()
        Next

        'copy location specific data
        For Each drRow As DataRow In locationTable.Rows
            If drRow.Item("sys_loc_code").Equals(copySelectedLocations(0).Item("sys_loc_code")) Then
                copyLocationRow = drRow
            End If

            If drRow.Item("sys_loc_code").Equals(selectedPasteLocations(0).Item("sys_loc_code")) Then
                pasteLocationRow = drRow
            End If

        Next

        ' Location fields are copied only when both the source and the target rows are found in
        ' the Location table.
        If Not copyLocationRow Is Nothing AndAlso Not pasteLocationRow Is Nothing Then
            For Each locData As String In locationData
                pasteLocationRow.Item(locData) = copyLocationRow.Item(locData)
            Next

        End If

        ' This refreshes the tab for the selected locations, as the chooser does.
        Me.UpdateForLocations(selectedPasteLocations)
        ' The success message follows the refresh, and it also appears when the source had no
        ' construction rows to paste.
        MessageBox.Show(My.Resources.msg_PasteSuccess, My.Resources.Title_Success, MessageBoxButtons.OK)

    End Sub

    Private Sub ucImage_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ucImage.Load

    End Sub

#End Region

  
    Private Sub printPanel_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles printPanel.Paint

    End Sub
End Class
End Namespace
