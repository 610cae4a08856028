' Provides a tab that edits one location's well construction details, tying controls on a well
' diagram (ucImage) to columns of the EDD's location, well and well-construction tables through
' row binders. After a format opens, SetupControlBinders builds the binders, each tied to one
' table column and, for construction rows, to one segment type; after an EDD opens, location
' changes flow through UpdateForLocations and UpdateForLocation, which fill the binders from
' dmEdd. Fields are enabled only when the selected location has exactly one well row, which
' AddRows creates and RemoveRows clears along with the other bound rows. Typing into a segment
' field that has no row yet raises NoRowPresentForDataEntry, and its handlers create and seed that
' row. Copy and paste duplicate one location's construction rows and a set of location columns
' onto another location.
Imports SyreRa.EDGE
Imports SyreRa.EDGE.Forms
Imports SyreRa.EDGE.Helpers

Public Class TabWellConstruction
    Implements ITabForm
    Implements ITabFormTouchUI
    Implements IFormSnapshot

    ''' <summary>
    ''' EDD data set stored by Handler_AfterEddOpen; the well-row lookup, the per-binder row
    ''' selection and the rows created or pasted here all go through its tables, while the binders
    ''' themselves are built against dmFormat.Edd.
    ''' </summary>
    Private dmEdd As SyreRa.EDP.EddFormatDefinition
    ''' <summary>
    ''' Format stored by Handler_AfterFormatOpened; it supplies the location key column, the Edd the
    ''' binders bind to and the Rvf reference tables used for segment-type and unit lookups, so most
    ''' methods here need a format opened first.
    ''' </summary>
    Private dmFormat As SyreRa.EDGE.Format
    ''' <summary>
    ''' The one location row currently shown, or Nothing when zero, several or a keyless location
    ''' are selected; RemoveRows and the generic row-creation handler use it as their gate.
    ''' </summary>
    Private dmRowLocation As DataRow

    ''' <summary>
    ''' Filled by SetupControlBinders in a fixed order; UpdateForLocation displays them last to
    ''' first, so that order decides which binder fills a control shared by two binders.
    ''' </summary>
    Private dmControlBinders As List(Of IControlRowBinder)
    ''' <summary>
    ''' Built once on the first GetUserInputFields call and cached; Nothing until then.
    ''' </summary>
    Private dmUserInputFields As List(Of IUserInputField)
    ''' <summary>
    ''' Selection captured by the copy tool and read by paste; Nothing means nothing has been
    ''' copied, and after a valid copy it holds exactly one location row.
    ''' </summary>
    Private copySelectedLocations As List(Of DataRow)


    ''' <summary>
    ''' Keys under which the chosen default depth and diameter units are stored and read back per
    ''' tab through Main's Get/SetValueForFormatTab.
    ''' </summary>
    Private Shared ReadOnly VALUE_DEF_UNIT_DEPTH As String = "unitDepth"
    Private Shared ReadOnly VALUE_DEF_UNIT_DIAMETER As String = "unitDiameter"

    ''' <summary>
    ''' The binder list is created here, before any format opens, so ResetBinders, EnableBinders and
    ''' the other loops see an empty list instead of Nothing.
    ''' </summary>
    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        dmControlBinders = New List(Of IControlRowBinder)
    End Sub

    ''' <summary>
    ''' Tool keys are lowercased before matching, so the cases below match regardless of the key's
    ''' casing.
    ''' </summary>
    Private Sub ultraToolbarsManager_ToolClick(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinToolbars.ToolClickEventArgs) Handles ultraToolbarsManager.ToolClick

        Select Case e.Tool.Key.ToLower
            Case "row.add"

                Dim mainForm As Main
                mainForm = Main.GetInstance()
                Dim locations As List(Of DataRow)
                locations = mainForm.GetLocationChooser.GetSelectedLocations
                Dim taskCode As String
                taskCode = mainForm.GetTaskChooser.GetTaskCode

                ' The new well row is keyed by the location chooser's current selection; AddRows
                ' itself rejects zero, several or keyless locations.
                AddRows(locations, taskCode)
            Case "row.delete"
                RemoveRows()

            Case "edd.save"
                Main.GetInstance.SaveExistingEdd()
            Case "maximize"
                SyreRa.EDGE.Forms.Main.GetInstance.MaximizeRestore()
            Case "print"
                ' The print document renders whatever control it is given, so the diagram control
                ' is attached before the preview dialog opens.
                UcEDGEPrintDocument1.Control = ucImage.BaseControl
                UltraPrintPreviewDialog1.ShowDialog()
            Case "copy"
                Me.CopyWellInstallation()
            Case "paste"
                Me.PasteWellInstallation()
        End Select


    End Sub

    Private Sub ultraToolbarsManager_BeforeToolbarListDropdown(sender As Object, e As Infragistics.Win.UltraWinToolbars.BeforeToolbarListDropdownEventArgs) Handles ultraToolbarsManager.BeforeToolbarListDropdown
        ' Cancelling here keeps the toolbar's list of toolbars from dropping down.
        e.Cancel = True
    End Sub

    ''' <summary>
    ''' In touch mode a click on a diagram control is mapped back to its user input field so the
    ''' focus event can be raised for that field; clicks on controls with no field do nothing.
    ''' </summary>
    Private Sub ucImage_ControlClick(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles ucImage.ControlClick
        If OptionsAppearance.GetInstance.TouchUI Then
            'Set focus to user input field
            Dim inputField As IUserInputField

            inputField = UserInputField.GetUserInputFieldFor(dmUserInputFields, sender)
            If inputField IsNot Nothing Then
                inputField.RaiseEvent_UserInputFocus(sender, inputField)
                ' Logs the click with the current tick count to the intelligent bar.
                Main.GetInstance.GetIntelligentBar.AddLine("Touch ui click: " & DateTime.Now.Ticks)
            End If
        End If
    End Sub

#Region "IFormSnapshot"
    Public ReadOnly Property Form As System.Windows.Forms.Form Implements IFormSnapshot.Form
        Get
            Return Me
        End Get
    End Property
#End Region

#Region "ITabForm"

    ''' <summary>
    ''' Uses the runtime type name, so the tab's name is the class name and not the control's Name.
    ''' </summary>
    Public ReadOnly Property Name As String Implements ITabForm.Name
        Get
            Return Me.GetType.Name
        End Get
    End Property

    ''' <summary>
    ''' Tab enabling is mapped onto the diagram control alone, not the whole form.
    ''' </summary>
    Public Property Enabled As Boolean Implements ITabForm.Enabled
        Get
            Return Me.ucImage.Enabled
        End Get
        Set(value As Boolean)
            Me.ucImage.Enabled = value
        End Set
    End Property

    ''' <summary>
    ''' The list is built only on the first call, from the binders that exist at that moment;
    ''' binders created later are not added, so this should run after SetupControlBinders.
    ''' </summary>
    Public Function GetUserInputFields() As List(Of IUserInputField) Implements ITabForm.GetUserInputFields

        If dmUserInputFields Is Nothing Then
            dmUserInputFields = New List(Of IUserInputField)
            'Add any UserInputFields that are on the form, with custom binding only
            Dim controlList As List(Of Control)
            Dim currentControl As Control
            Dim rowBinder As IControlRowBinder
            controlList = ControlHelper.GetControls(Me)
            For Each currentControl In controlList
                'Add non-binder fields
                If currentControl Is Me.ucImage.cbDefaultUnitDepth Then
                    UserInputField.CreateUserInputFields(dmUserInputFields, Me.ucImage.cbDefaultUnitDepth, Me.ucImage.cbDefaultUnitDepth.Text)
                End If
                If currentControl Is Me.ucImage.cbDefaultUnitDiameter Then
                    UserInputField.CreateUserInputFields(dmUserInputFields, Me.ucImage.cbDefaultUnitDiameter, Me.ucImage.cbDefaultUnitDiameter.Text)
                End If
                'Add fields bound to a rowBinder
                rowBinder = ControlRowBinder.GetBinderForControl(dmControlBinders, currentControl)
                If rowBinder IsNot Nothing Then
                    dmUserInputFields.Add(rowBinder)
                End If
            Next
        End If
        Return dmUserInputFields
    End Function

    Public Sub Handler_AfterTabSelected(sender As Object, selectedTab As ITabForm) Implements ITabForm.Handler_AfterTabSelected
    End Sub

    ''' <summary>
    ''' The format must be stored before the binders are built, because SetupControlBinders and
    ''' SetupDefaultUnits read its Edd, Rvf and segment-type remaps.
    ''' </summary>
    Public Sub Handler_AfterFormatOpened(sender As Object, e As EventArgsFormat) Implements ITabForm.Handler_AfterFormatOpened
        dmFormat = e.Format
        'Setup all of the controls
        SetupControlBinders()
        SetupDefaultUnits()
    End Sub

    Public Sub Handler_BeforeEddOpen(sender As Object, e As EventArgsEdd) Implements ITabForm.Handler_BeforeEddOpen
        ' Clears and disables every binder before new EDD data loads; it reads dmFormat, so a
        ' format must already be open.
        UpdateForLocations(Nothing)
    End Sub

    Public Sub Handler_AfterEddOpen(sender As Object, e As EventArgsEdd) Implements ITabForm.Handler_AfterEddOpen
        dmEdd = e.Edd
        ' Enables the form itself through MyBase, which differs from this class's Enabled property
        ' that only toggles ucImage.
        MyBase.Enabled = True
    End Sub

    Public Sub Handler_AfterEddClosed(sender As Object, e As EventArgsEdd) Implements ITabForm.Handler_AfterEddClosed
    End Sub

    Public Sub Handler_BeforeEddSave(sender As Object, e As EventArgsEdd) Implements ITabForm.Handler_BeforeEddSave
    End Sub

    Public Sub Handler_AfterLocationFilterChanged(sender As Object, e As EventArgsLocationFilter) Implements ITabForm.Handler_AfterLocationFilterChanged
        ' The filtered list goes through the same zero, one or several location checks as a direct
        ' selection.
        UpdateForLocations(e.FilteredLocations)
    End Sub

    Public Sub Handler_AfterTaskFilterChanged(sender As Object, e As EventArgsTaskFilter) Implements ITabForm.Handler_AfterTaskFilterChanged
    End Sub

    Public Sub Handler_AfterLocationSelected(sender As Object, locationChooser As IApplicationComponentLocationChooser) Implements ITabForm.Handler_AfterLocationSelected

        UpdateForLocations(locationChooser.GetSelectedLocations)

    End Sub

#End Region

    ''' <summary>
    ''' Clears the shown location's construction data after confirmation: rows in the location table
    ''' are blanked field by field so the location record stays, while rows of other tables are
    ''' deleted outright.
    ''' </summary>
    Public Sub RemoveRows()

        If dmRowLocation Is Nothing Then
            Windows.Forms.MessageBox.Show("Please select one location first.", "Unable to delete row", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If
        Dim rowFound As Boolean
        rowFound = False
        ' At least one binder must currently hold a row, otherwise there is nothing to remove.
        For Each cb As IControlRowBinder In dmControlBinders
            If cb.GetRow IsNot Nothing Then
                rowFound = True
                Exit For
            End If
        Next
        If Not rowFound Then
            Windows.Forms.MessageBox.Show("There is no well construction data for the selected location.", "Unable to delete row", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If

        ' A location without a key value cannot be matched to any data, so it is refused.
        If dmRowLocation.IsNull(dmFormat.FormatInfo.GetLocationColKey()) Then
            Windows.Forms.MessageBox.Show("Not supported " & dmFormat.FormatInfo.GetLocationName() & ".", "Unable to delete row", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If
        ' Any answer other than No proceeds; with YesNo buttons that means Yes.
        If Windows.Forms.MessageBox.Show("Do you want to remove well construction information for " & dmRowLocation(dmFormat.FormatInfo.GetLocationColKey()) & "?", "Delete row?", MessageBoxButtons.YesNo, MessageBoxIcon.Information) <> Windows.Forms.DialogResult.No Then

            For Each cb As IControlRowBinder In dmControlBinders
                Dim r As DataRow
                r = cb.GetRow()
                ' Rows already deleted or detached are skipped so Delete and item assignment are
                ' not run on them again.
                If r IsNot Nothing AndAlso Not r.RowState = DataRowState.Deleted AndAlso Not r.RowState = DataRowState.Detached Then
                    ' Table names are compared case-insensitively; location-table binders blank
                    ' their own column and never their key column, so the location row remains
                    ' findable.
                    If String.Compare(cb.TableName, FormatInfoEQEDD.TABLE_Location, True) = 0 Then
                        'Do not remove location record
                        If String.Compare(FormatInfoEQEDD.FIELD_LocationColKey, cb.ColumnName, True) <> 0 Then
                            r(cb.ColumnName) = DBNull.Value
                        End If
                    Else
                        ' Delete followed by AcceptChanges on that table removes the row outright,
                        ' and also commits any other pending changes in the same table.
                        r.Delete()
                        r.Table.AcceptChanges()
                    End If
                End If
            Next
            ' Refreshes the form for the same location; with its well row gone, the binders are
            ' reset and disabled.
            UpdateForLocation(dmRowLocation)

        End If
    End Sub

    Public Sub AddRows(ByRef locations As List(Of DataRow), taskCode As String)
        ' Checks run in order: nothing selected, several selected, keyless location, an existing
        ' well row; only when all pass is a well row added, so each location holds at most one row
        ' created here.
        If locations.Count = 0 Then
            Windows.Forms.MessageBox.Show("Please select one location first.", "Unable to add a new row", MessageBoxButtons.OK, MessageBoxIcon.Information)
        ElseIf locations.Count > 1 Then
            Windows.Forms.MessageBox.Show("Please select only one location.", "Unable to add a new row", MessageBoxButtons.OK, MessageBoxIcon.Information)
        ElseIf locations(0).IsNull(dmFormat.FormatInfo.GetLocationColKey) Then
            'Cannot add a row
            Windows.Forms.MessageBox.Show("Please select a valid location.", "Unable to add a new row", MessageBoxButtons.OK, MessageBoxIcon.Information)
        ElseIf GetRowsForWell(locations(0)).Length > 0 Then
            Windows.Forms.MessageBox.Show("Row already exists.", "Unable to add a new row", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Else
            'Add a row to the EDD for the task and location
            Dim newRow As DataRow
            Dim keyLoc As String

            Dim tableWell As DataTable
            ' The new row carries only the location key; other well columns stay at the table's
            ' defaults.
            tableWell = dmEdd.Tables(FormatInfoEQEDD.TABLE_Well)

            newRow = tableWell.NewRow

            keyLoc = dmFormat.FormatInfo.GetLocationColKey()
            newRow(keyLoc) = locations(0).Item(keyLoc)

            tableWell.Rows.Add(newRow)

            ' Re-reading the location now finds one well row and enables the binders.
            UpdateForLocation(locations(0))
        End If
    End Sub


    ''' <summary>
    ''' Produces one image stream per well row of the given location, each rendered from the print
    ''' document after the form has been switched to that location; a null row or blank key yields
    ''' an empty list.
    ''' </summary>
    Public Function GetStreamsToPrint(ByVal locationRow As System.Data.DataRow) As System.Collections.Generic.List(Of SyreRa.EDGE.Extra.Helpers.TagMemoryStream) Implements IFormSnapshot.GetStreamsToPrint
        Dim streamArray As List(Of SyreRa.EDGE.Extra.Helpers.TagMemoryStream)
        streamArray = New List(Of SyreRa.EDGE.Extra.Helpers.TagMemoryStream)
        Dim streamRet As SyreRa.EDGE.Extra.Helpers.TagMemoryStream

        Dim key As String = dmFormat.FormatInfo.GetLocationColKey
        If locationRow Is Nothing OrElse String.IsNullOrEmpty(locationRow.Item(key).ToString) Then
            Return streamArray
        End If


        ' The form must show the location before rendering, since the stream captures the current
        ' controls.
        UpdateForLocation(locationRow)

        Dim rows As DataRow()
        rows = GetRowsForWell(locationRow)

        Dim idx As Integer

        ' AddRows keeps this to at most one iteration for rows it created; every iteration renders
        ' the same current form.
        For idx = 0 To rows.Length - 1
            Dim row As DataRow
            row = rows(idx)
            Dim siteName As String
            siteName = locationRow.Item(key).ToString
            Dim namePrefix As String = Me.dmFormat.Config.GetTabCaption(MyBase.Name)
            ' The key joins the tab caption and the location code, for example caption "Wells" and
            ' code "MW-01" give "Wells_MW-01".
            Dim keyName As String = String.Format("{0}_{1}", namePrefix, siteName.ToString())

            ' A null stream from GenerateStream is dropped, so the list may be shorter than the
            ' row count.
            streamRet = SyreRa.EDGE.Extra.Controls.EDGEPrintDocument.GenerateStream(Me.UcEDGEPrintDocument1, OptionsEdge.GetInstance.EdpDefaultImageType, keyName)
            If streamRet IsNot Nothing Then
                streamArray.Add(streamRet)
            End If
        Next
        Return streamArray

    End Function
    Public Function GetToolTip() As System.Windows.Forms.ToolTip Implements ITabForm.GetToolTip
        Return toolTip
    End Function

    Public Sub Print()
        ' Shows a fixed message; printing from the toolbar goes through the preview dialog
        ' instead.
        Windows.Forms.MessageBox.Show("N/A")
    End Sub


#Region "Row Update Methods"
    ''' <summary>
    ''' Decides whether the selection can be edited: zero, several or keyless locations disable the
    ''' diagram and binders and explain why in the toolbar caption; a single keyed location is
    ''' passed on to UpdateForLocation.
    ''' </summary>
    Private Sub UpdateForLocations(ByRef locations As List(Of DataRow))
        Dim keyLoc As String
        ' Cleared first, so every disabled branch leaves no current location for delete and row
        ' creation to act on.
        dmRowLocation = Nothing

        keyLoc = dmFormat.FormatInfo.GetLocationColKey()
        If locations Is Nothing OrElse locations.Count = 0 Then
            Me.ucImage.Enabled = False
            SetLocationText("No location selected, please select one location to enable data entry")

            ResetBinders()
            EnableBinders(False)

        ElseIf locations.Count > 1 Then
            Me.ucImage.Enabled = False
            SetLocationText("Multiple locations selected, please select one location to enable data entry")
            ResetBinders()
            EnableBinders(False)

        ElseIf locations(0).IsNull(keyLoc) Then
            Me.ucImage.Enabled = False
            SetLocationText("Not supported location selected")
            ResetBinders()
            EnableBinders(False)
        Else
            ' Only a single location with a key value reaches the binding step.
            UpdateForLocation(locations(0))
        End If
    End Sub

    ''' <summary>
    ''' Makes the given row current and fills the binders for it: they are enabled only when the
    ''' location has exactly one well row; with none or several they are reset and disabled,
    ''' although the diagram itself stays enabled.
    ''' </summary>
    Private Sub UpdateForLocation(ByRef locationRow As DataRow)
        Dim keyLoc As String
        Dim locCode As String
        Dim query As String

        ' Binder control events are muted while values are loaded, so filling a control does not
        ' write back to a row or trigger row creation; they are unmuted at the end.
        BindersIgnoreEvents(True)

        dmRowLocation = locationRow

        Me.ucImage.Enabled = True

        keyLoc = dmFormat.FormatInfo.GetLocationColKey()
        ' CStr requires a non-null key; callers reach here only after a keyed location has been
        ' chosen.
        locCode = CStr(dmRowLocation(keyLoc))

        SetLocationText(locCode)


        Dim rows As DataRow()
        rows = GetRowsForWell(dmRowLocation)

        If rows.Length = 0 Then
            ResetBinders()
            EnableBinders(False)
        ElseIf rows.Length = 1 Then

            'Populate all of the controls with their respective values
            Dim idx As Integer
            Dim dataRows() As DataRow
            ' Walks the binders last to first, so where two binders share one control the one
            ' added earlier displays last.
            For idx = dmControlBinders.Count - 1 To 0 Step -1
                'For every table, find the relevant rows, then call bind
                query = String.Format("[{0}] = '{1}'", keyLoc, locCode.Replace("'", "''"))
                ' Each binder gets every row of its own table for the location; picking the
                ' matching segment row is left to the binder and its conditions.
                dataRows = dmEdd.Tables(dmControlBinders(idx).TableName).Select(query)
                dmControlBinders(idx).DisplayRows(dataRows)
            Next
            ' Enabled only after all binders have their rows, so entry is not possible against a
            ' half-filled form.
            EnableBinders(True)
        Else
            ResetBinders()
            EnableBinders(False)
        End If

        BindersIgnoreEvents(False)
    End Sub

#End Region

    Private Sub SetLocationText(locationText As String)
        ' The "locationInfo" toolbar tool's caption doubles as the status line for the current
        ' location or selection problem.
        Me.ultraToolbarsManager.Tools("locationInfo").SharedProps.Caption = locationText
    End Sub



    ''' <summary>
    ''' Generic handler for binders that receive input with no row behind them: builds a new row in
    ''' the binder's table keyed to the current location, lets the binder fill it, then adds it;
    ''' with no current location it does nothing.
    ''' </summary>
    Private Sub Handler_NoRowPresentForDataEntry(ByRef sender As IControlRowBinder, value As String)
        If dmRowLocation IsNot Nothing Then
            Dim table As DataTable
            Dim newRow As DataRow
            table = dmEdd.Tables(sender.TableName)

            newRow = table.NewRow
            newRow.Item(dmFormat.FormatInfo.GetLocationColKey) = dmRowLocation.Item(dmFormat.FormatInfo.GetLocationColKey)

            ' PopulateRow runs before the row joins the table, so the row is added with the
            ' binder's values already set.
            sender.PopulateRow(newRow)

            table.Rows.Add(newRow)
        End If

    End Sub

    ''' <summary>
    ''' Creates a base backfill row seeded from the location and the filter pack: the location's
    ''' total depth and hole diameter become its end depth and inner diameter, with matching units;
    ''' unlike the generic handler it has no check for a current location.
    ''' </summary>
    Private Sub Handler_NoRowPresentForDataEntryBackfillBase(ByRef sender As IControlRowBinder, value As String)

        Dim table As DataTable
        Dim newRow As DataRow
        table = dmEdd.Tables(sender.TableName)

        newRow = table.NewRow
        newRow.Item(dmFormat.FormatInfo.GetLocationColKey) = dmRowLocation.Item(dmFormat.FormatInfo.GetLocationColKey)

        ' Column names here are fixed EDD names rather than the format's location key, so these
        ' rows assume those columns exist in both tables.
        newRow.Item("end_depth") = dmRowLocation.Item("total_depth")
        newRow.Item("depth_unit") = dmRowLocation.Item("depth_unit")
        newRow.Item("inner_diameter") = dmRowLocation.Item("hole_diameter")
        newRow.Item("diameter_unit") = dmRowLocation.Item("hole_diameter_unit")

        Dim filterPackDepth() As DataRow
        ' Format arguments are placed as {1} segment then {0} code; for segment S and code MW-01
        ' the filter is "segment_type = 'S' and sys_loc_code='MW-01'".
        filterPackDepth = dmFormat.Edd.Tables(FormatInfoEQEDD.TABLE_WellConstruction).Select(String.Format("segment_type = '{1}' and sys_loc_code='{0}'", dmRowLocation.Item("sys_loc_code").ToString.Replace("'", "''"), GetClientSegmentType("FILTER_PACK")))
        If filterPackDepth.Length > 0 Then
            ' The backfill starts where the first filter pack row found ends; with no filter pack
            ' row start_depth stays unset.
            newRow.Item("start_depth") = filterPackDepth(0).Item("end_depth")
        End If

        ' PopulateRow runs after the seeding, so any column it writes replaces the seeded value.
        sender.PopulateRow(newRow)

        table.Rows.Add(newRow)

    End Sub

    ''' <summary>
    ''' Creates a sump row spanning from the screen's end depth down to the end cap's start depth,
    ''' taking its diameter and unit from the screen row; each part is set only when that segment
    ''' row exists.
    ''' </summary>
    Private Sub Handler_NoRowPresentForDataEntrySump(ByRef sender As IControlRowBinder, value As String)
        Dim table As DataTable
        Dim newRow As DataRow
        table = dmEdd.Tables(sender.TableName)

        newRow = table.NewRow
        newRow.Item(dmFormat.FormatInfo.GetLocationColKey) = dmRowLocation.Item(dmFormat.FormatInfo.GetLocationColKey)

        Dim info() As DataRow

        ' The first matching screen row supplies the top of the sump and its diameter.
        info = dmFormat.Edd.Tables(FormatInfoEQEDD.TABLE_WellConstruction).Select(String.Format("segment_type = '{1}' and sys_loc_code='{0}'", dmRowLocation.Item("sys_loc_code").ToString.Replace("'", "''"), GetClientSegmentType("SCREEN")))
        If info.Length > 0 Then
            newRow.Item("start_depth") = info(0).Item("end_depth")
            newRow.Item("inner_diameter") = info(0).Item("inner_diameter")
            newRow.Item("diameter_unit") = info(0).Item("diameter_unit")
        End If
        ' The first matching end cap row supplies the base of the sump and the depth unit.
        info = dmFormat.Edd.Tables(FormatInfoEQEDD.TABLE_WellConstruction).Select(String.Format("segment_type = '{1}' and sys_loc_code='{0}'", dmRowLocation.Item("sys_loc_code").ToString.Replace("'", "''"), GetClientSegmentType("END_CAP")))
        If info.Length > 0 Then
            newRow.Item("end_depth") = info(0).Item("start_depth")
            newRow.Item("depth_unit") = info(0).Item("depth_unit")
        End If

        sender.PopulateRow(newRow)

        table.Rows.Add(newRow)

    End Sub


#Region "Configure Control Bindings And Defaults"

    ''' <summary>
    ''' Clears each binder's displayed value and row.
    ''' </summary>
    Private Sub ResetBinders()
        Dim rowBinder As IControlRowBinder
        For Each rowBinder In dmControlBinders
            rowBinder.Reset()
        Next
    End Sub


    ''' <summary>
    ''' Toggles data entry on every binder together.
    ''' </summary>
    Private Sub EnableBinders(enableFlag As Boolean)
        Dim rowBinder As IControlRowBinder
        For Each rowBinder In dmControlBinders
            rowBinder.Enabled = enableFlag
        Next
    End Sub

    ''' <summary>
    ''' Turns control-event handling off or on for every binder, used to mute them during bulk
    ''' loading.
    ''' </summary>
    Private Sub BindersIgnoreEvents(ignoreFlag As Boolean)
        For Each rowBinder As IControlRowBinder In dmControlBinders
            rowBinder.IgnoreControlEvents = ignoreFlag
        Next
    End Sub

    ''' <summary>
    ''' Builds the binders for the current format, each pairing one diagram control with one column
    ''' of one table; construction binders also take a segment_type condition so each targets the
    ''' row of one segment. Some controls are bound twice, so a single entry feeds two segments or a
    ''' location column and a segment.
    ''' </summary>
    Private Sub SetupControlBinders()

        Dim binder As ControlRowBinder
        Dim binderDef As ControlRowBinderDropDown

        ' Remarks live in the well table's custom_field_3; the row must already exist, since
        ' AddRows is the only way to create it.
        binder = New ControlRowBinder(ucImage.txtComments, dmFormat.Edd, FormatInfoEQEDD.TABLE_Well, "custom_field_3")
        binder.SetName("Remarks")
        binder.AllowNoRowDataEntry = False
        dmControlBinders.Add(binder)

        ' Location-table binders do not allow entry without a row: they edit the existing location
        ' record and never create one.
        binder = New ControlRowBinder(ucImage.cbSysLocCode, dmFormat.Edd, FormatInfoEQEDD.TABLE_Location, "sys_loc_code")
        binder.SetName("Location Id")
        binder.AllowNoRowDataEntry = False
        dmControlBinders.Add(binder)

        binder = New ControlRowBinder(ucImage.txtBoreholeDiameter, dmFormat.Edd, FormatInfoEQEDD.TABLE_Location, "hole_diameter")
        binder.SetName("Borehole Diameter")
        binder.AllowNoRowDataEntry = False
        dmControlBinders.Add(binder)

        binder = New ControlRowBinder(ucImage.cbBoreholeDiameterUnit, dmFormat.Edd, FormatInfoEQEDD.TABLE_Location, "hole_diameter_unit")
        binder.SetName("Borehole Diameter Unit")
        binder.AllowNoRowDataEntry = False
        dmControlBinders.Add(binder)


        binder = New ControlRowBinder(ucImage.txtTopOfBedrock, dmFormat.Edd, FormatInfoEQEDD.TABLE_Location, "depth_to_bedrock")
        binder.SetName("Top of Bedrock")
        binder.AllowNoRowDataEntry = False
        dmControlBinders.Add(binder)

        binder = New ControlRowBinder(ucImage.cbTopOfBedrockUnit, dmFormat.Edd, FormatInfoEQEDD.TABLE_Location, "depth_unit")
        binder.SetName("Top of Bedrock Unit")
        binder.AllowNoRowDataEntry = False
        dmControlBinders.Add(binder)


        binder = New ControlRowBinder(ucImage.txtBottomOfBoring, dmFormat.Edd, FormatInfoEQEDD.TABLE_Location, "total_depth")
        binder.SetName("Total Depth")
        binder.AllowNoRowDataEntry = False
        dmControlBinders.Add(binder)

        binder = New ControlRowBinder(ucImage.cbBottomOfBoringUnit, dmFormat.Edd, FormatInfoEQEDD.TABLE_Location, "depth_unit")
        binder.SetName("Total Depth Unit")
        binder.AllowNoRowDataEntry = False
        dmControlBinders.Add(binder)


        ' Construction binders allow entry without a row; the first input for a segment with no
        ' row raises NoRowPresentForDataEntry so a handler can create it.
        binder = New ControlRowBinder(ucImage.txtTopOfCover, dmFormat.Edd, FormatInfoEQEDD.TABLE_WellConstruction, "start_depth")
        binder.SetName("Top of Protective Cover")
        binder.AllowNoRowDataEntry = True
        binder.AddCondition("segment_type", GetClientSegmentType("PROTECTIVE_COVER"))
        dmControlBinders.Add(binder)

        binderDef = New ControlRowBinderDropDown(ucImage.cbTopOfCoverUnit, dmFormat.Edd, FormatInfoEQEDD.TABLE_WellConstruction, "depth_unit")
        binderDef.SetName("Top of Protective Cover Unit")
        binderDef.AllowNoRowDataEntry = True
        binderDef.AddCondition("segment_type", GetClientSegmentType("PROTECTIVE_COVER"))
        dmControlBinders.Add(binderDef)

        binderDef = New ControlRowBinderDropDown(ucImage.cbProtectiveCoverType, dmFormat.Edd, FormatInfoEQEDD.TABLE_WellConstruction, "material_type_code")
        binderDef.SetName("Protective Cover Type")
        binderDef.AllowNoRowDataEntry = True
        binderDef.AddCondition("segment_type", GetClientSegmentType("PROTECTIVE_COVER"))
        ' Material drop-downs also pass the segment type to AddConditionDropDown, the only binders
        ' here that do so.
        binderDef.AddConditionDropDown("segment_type", GetClientSegmentType("PROTECTIVE_COVER"))
        dmControlBinders.Add(binderDef)


        binderDef = New ControlRowBinderDropDown(ucImage.cbTopCapType, dmFormat.Edd, FormatInfoEQEDD.TABLE_WellConstruction, "material_type_code")
        binderDef.SetName("Well Cap Type")
        binderDef.AllowNoRowDataEntry = True
        binderDef.AddCondition("segment_type", GetClientSegmentType("TOP_OF_CAP"))
        binderDef.AddConditionDropDown("segment_type", GetClientSegmentType("TOP_OF_CAP"))
        dmControlBinders.Add(binderDef)

        binder = New ControlRowBinder(ucImage.txtSolidWellRiserTop, dmFormat.Edd, FormatInfoEQEDD.TABLE_WellConstruction, "start_depth")
        binder.SetName("Top of Well Riser")
        binder.AllowNoRowDataEntry = True
        binder.AddCondition("segment_type", GetClientSegmentType("SOLID_WELL_RISER"))
        dmControlBinders.Add(binder)

        binderDef = New ControlRowBinderDropDown(ucImage.cbSolidWellRiserTopUnit, dmFormat.Edd, FormatInfoEQEDD.TABLE_WellConstruction, "depth_unit")
        binderDef.SetName("Top of Well Riser Unit")
        binderDef.AddCondition("segment_type", GetClientSegmentType("SOLID_WELL_RISER"))
        binderDef.AllowNoRowDataEntry = True
        dmControlBinders.Add(binderDef)

        binderDef = New ControlRowBinderDropDown(ucImage.cbSolidWellRiserType, dmFormat.Edd, FormatInfoEQEDD.TABLE_WellConstruction, "material_type_code")
        binderDef.SetName("Well Riser Type")
        binderDef.AllowNoRowDataEntry = True
        binderDef.AddCondition("segment_type", GetClientSegmentType("SOLID_WELL_RISER"))
        binderDef.AddConditionDropDown("segment_type", GetClientSegmentType("SOLID_WELL_RISER"))
        dmControlBinders.Add(binderDef)

        binder = New ControlRowBinder(ucImage.txtSolidWellRiserDiameter, dmFormat.Edd, FormatInfoEQEDD.TABLE_WellConstruction, "inner_diameter")
        binder.SetName("Well Riser Diameter")
        binder.AllowNoRowDataEntry = True
        binder.AddCondition("segment_type", GetClientSegmentType("SOLID_WELL_RISER"))
        dmControlBinders.Add(binder)

        binderDef = New ControlRowBinderDropDown(ucImage.cbSolidWellRiserDiameterUnit, dmFormat.Edd, FormatInfoEQEDD.TABLE_WellConstruction, "diameter_unit")
        binderDef.SetName("Well Riser Diameter Unit")
        binderDef.AllowNoRowDataEntry = True
        binderDef.AddCondition("segment_type", GetClientSegmentType("SOLID_WELL_RISER"))
        dmControlBinders.Add(binderDef)

        binder = New ControlRowBinder(ucImage.txtTopOfGrout, dmFormat.Edd, FormatInfoEQEDD.TABLE_WellConstruction, "start_depth")
        binder.SetName("Top of Fill")
        binder.AllowNoRowDataEntry = True
        binder.AddCondition("segment_type", GetClientSegmentType("GROUTED_ANNULUS"))
        dmControlBinders.Add(binder)

        binderDef = New ControlRowBinderDropDown(ucImage.cbTopOfGroutUnit, dmFormat.Edd, FormatInfoEQEDD.TABLE_WellConstruction, "depth_unit")
        binderDef.SetName("Top of Fill Unit")
        binderDef.AllowNoRowDataEntry = True
        binderDef.AddCondition("segment_type", GetClientSegmentType("GROUTED_ANNULUS"))
        dmControlBinders.Add(binderDef)

        binderDef = New ControlRowBinderDropDown(ucImage.cbGroutType, dmFormat.Edd, FormatInfoEQEDD.TABLE_WellConstruction, "material_type_code")
        binderDef.SetName("Fill Type")
        binderDef.AllowNoRowDataEntry = True
        binderDef.AddCondition("segment_type", GetClientSegmentType("GROUTED_ANNULUS"))
        binderDef.AddConditionDropDown("segment_type", GetClientSegmentType("GROUTED_ANNULUS"))
        dmControlBinders.Add(binderDef)


        binder = New ControlRowBinder(ucImage.txtTopOfSeal, dmFormat.Edd, FormatInfoEQEDD.TABLE_WellConstruction, "start_depth")
        binder.SetName("Top of Seal")
        binder.AllowNoRowDataEntry = True
        binder.AddCondition("segment_type", GetClientSegmentType("SEAL"))
        dmControlBinders.Add(binder)

        binderDef = New ControlRowBinderDropDown(ucImage.cbTopOfSealUnit, dmFormat.Edd, FormatInfoEQEDD.TABLE_WellConstruction, "depth_unit")
        binderDef.SetName("Top of Seal Unit")
        binderDef.AllowNoRowDataEntry = True
        binderDef.AddCondition("segment_type", GetClientSegmentType("SEAL"))
        dmControlBinders.Add(binderDef)

        ' The riser diameter control is bound a second time here, to the seal segment's
        ' inner_diameter.
        binder = New ControlRowBinder(ucImage.txtSolidWellRiserDiameter, dmFormat.Edd, FormatInfoEQEDD.TABLE_WellConstruction, "inner_diameter")
        binder.SetName("Well Riser Diameter")
        binder.AllowNoRowDataEntry = True
        binder.AddCondition("segment_type", GetClientSegmentType("SEAL"))
        dmControlBinders.Add(binder)

        binderDef = New ControlRowBinderDropDown(ucImage.cbSealType, dmFormat.Edd, FormatInfoEQEDD.TABLE_WellConstruction, "material_type_code")
        binderDef.SetName("Seal Type")
        binderDef.AllowNoRowDataEntry = True
        binderDef.AddCondition("segment_type", GetClientSegmentType("SEAL"))
        binderDef.AddConditionDropDown("segment_type", GetClientSegmentType("SEAL"))
        dmControlBinders.Add(binderDef)

        binder = New ControlRowBinder(ucImage.txtTopOfFilterPack, dmFormat.Edd, FormatInfoEQEDD.TABLE_WellConstruction, "start_depth")
        binder.SetName("Top of Filter")
        binder.AllowNoRowDataEntry = True
        binder.AddCondition("segment_type", GetClientSegmentType("FILTER_PACK"))
        dmControlBinders.Add(binder)

        binderDef = New ControlRowBinderDropDown(ucImage.cbTopOfFilterPackUnit, dmFormat.Edd, FormatInfoEQEDD.TABLE_WellConstruction, "depth_unit")
        binderDef.SetName("Top of Filter Unit")
        binderDef.AllowNoRowDataEntry = True
        binderDef.AddCondition("segment_type", GetClientSegmentType("FILTER_PACK"))
        dmControlBinders.Add(binderDef)

        binderDef = New ControlRowBinderDropDown(ucImage.cbFilterType, dmFormat.Edd, FormatInfoEQEDD.TABLE_WellConstruction, "material_type_code")
        binderDef.SetName("Filterpack Type")
        binderDef.AllowNoRowDataEntry = True
        binderDef.AddCondition("segment_type", GetClientSegmentType("FILTER_PACK"))
        binderDef.AddConditionDropDown("segment_type", GetClientSegmentType("FILTER_PACK"))
        dmControlBinders.Add(binderDef)

        binder = New ControlRowBinder(ucImage.txtBottomOfFilterPack, dmFormat.Edd, FormatInfoEQEDD.TABLE_WellConstruction, "end_depth")
        binder.SetName("Base of Filter")
        binder.AllowNoRowDataEntry = True
        binder.AddCondition("segment_type", GetClientSegmentType("FILTER_PACK"))
        dmControlBinders.Add(binder)

        binderDef = New ControlRowBinderDropDown(ucImage.cbBottomOfFilterPackUnit, dmFormat.Edd, FormatInfoEQEDD.TABLE_WellConstruction, "depth_unit")
        binderDef.SetName("Base of Filter Unit")
        binderDef.AllowNoRowDataEntry = True
        binderDef.AddCondition("segment_type", GetClientSegmentType("FILTER_PACK"))
        dmControlBinders.Add(binderDef)


        binder = New ControlRowBinder(ucImage.txtTopOfScreen, dmFormat.Edd, FormatInfoEQEDD.TABLE_WellConstruction, "start_depth")
        binder.SetName("Top of Screen")
        binder.AllowNoRowDataEntry = True
        binder.AddCondition("segment_type", GetClientSegmentType("SCREEN"))
        dmControlBinders.Add(binder)

        binderDef = New ControlRowBinderDropDown(ucImage.cbTopOfScreenUnit, dmFormat.Edd, FormatInfoEQEDD.TABLE_WellConstruction, "depth_unit")
        binderDef.SetName("Top of Screen Unit")
        binderDef.AllowNoRowDataEntry = True
        binderDef.AddCondition("segment_type", GetClientSegmentType("SCREEN"))
        dmControlBinders.Add(binderDef)

        binderDef = New ControlRowBinderDropDown(ucImage.cbScreenType, dmFormat.Edd, FormatInfoEQEDD.TABLE_WellConstruction, "material_type_code")
        binderDef.SetName("Screen Type")
        binderDef.AllowNoRowDataEntry = True
        binderDef.AddCondition("segment_type", GetClientSegmentType("SCREEN"))
        binderDef.AddConditionDropDown("segment_type", GetClientSegmentType("SCREEN"))
        dmControlBinders.Add(binderDef)

        binder = New ControlRowBinder(ucImage.cbSlotType, dmFormat.Edd, FormatInfoEQEDD.TABLE_WellConstruction, "slot_type")
        binder.SetName("Slot Type")
        binder.AllowNoRowDataEntry = True
        binder.AddCondition("segment_type", GetClientSegmentType("SCREEN"))
        dmControlBinders.Add(binder)

        binder = New ControlRowBinder(ucImage.txtScreenSlotSize, dmFormat.Edd, FormatInfoEQEDD.TABLE_WellConstruction, "slot_size")
        binder.SetName("Slot Size")
        binder.AllowNoRowDataEntry = True
        binder.AddCondition("segment_type", GetClientSegmentType("SCREEN"))
        dmControlBinders.Add(binder)

        binderDef = New ControlRowBinderDropDown(ucImage.cbScreenSlotSizeUnit, dmFormat.Edd, FormatInfoEQEDD.TABLE_WellConstruction, "slot_size_unit")
        binderDef.SetName("Slot Size Unit")
        binderDef.AllowNoRowDataEntry = True
        binderDef.AddCondition("segment_type", GetClientSegmentType("SCREEN"))
        dmControlBinders.Add(binderDef)

        binder = New ControlRowBinder(ucImage.txtScreenDiameter, dmFormat.Edd, FormatInfoEQEDD.TABLE_WellConstruction, "inner_diameter")
        binder.SetName("Screen Diameter")
        binder.AllowNoRowDataEntry = True
        binder.AddCondition("segment_type", GetClientSegmentType("SCREEN"))
        dmControlBinders.Add(binder)

        binderDef = New ControlRowBinderDropDown(ucImage.cbScreenDiameterUnit, dmFormat.Edd, FormatInfoEQEDD.TABLE_WellConstruction, "diameter_unit")
        binderDef.SetName("Screen Diameter Unit")
        binderDef.AllowNoRowDataEntry = True
        binderDef.AddCondition("segment_type", GetClientSegmentType("SCREEN"))
        dmControlBinders.Add(binderDef)

        binder = New ControlRowBinder(ucImage.txtBottomOfScreen, dmFormat.Edd, FormatInfoEQEDD.TABLE_WellConstruction, "end_depth")
        binder.SetName("Base of Screen")
        binder.AllowNoRowDataEntry = True
        binder.AddCondition("segment_type", GetClientSegmentType("SCREEN"))
        dmControlBinders.Add(binder)

        binderDef = New ControlRowBinderDropDown(ucImage.cbBottomOfScreenUnit, dmFormat.Edd, FormatInfoEQEDD.TABLE_WellConstruction, "depth_unit")
        binderDef.SetName("Base of Screen Unit")
        binderDef.AllowNoRowDataEntry = True
        binderDef.AddCondition("segment_type", GetClientSegmentType("SCREEN"))
        dmControlBinders.Add(binderDef)

        ' This "Base of Sump" field maps to the end cap segment's start_depth; the same control is
        ' bound again below as the sump's end_depth.
        binder = New ControlRowBinder(ucImage.txtBottomPipe, dmFormat.Edd, FormatInfoEQEDD.TABLE_WellConstruction, "start_depth")
        binder.SetName("Base of Sump")
        binder.AllowNoRowDataEntry = True
        binder.AddCondition("segment_type", GetClientSegmentType("END_CAP"))
        dmControlBinders.Add(binder)

        binderDef = New ControlRowBinderDropDown(ucImage.cbBottomPipeUnit, dmFormat.Edd, FormatInfoEQEDD.TABLE_WellConstruction, "depth_unit")
        binderDef.SetName("Base of Sump Unit")
        binderDef.AllowNoRowDataEntry = True
        binderDef.AddCondition("segment_type", GetClientSegmentType("END_CAP"))
        dmControlBinders.Add(binderDef)

        binderDef = New ControlRowBinderDropDown(ucImage.cbBottomCapType, dmFormat.Edd, FormatInfoEQEDD.TABLE_WellConstruction, "material_type_code")
        binderDef.SetName("End Cap Type")
        binderDef.AllowNoRowDataEntry = True
        binderDef.AddCondition("segment_type", GetClientSegmentType("END_CAP"))
        binderDef.AddConditionDropDown("segment_type", GetClientSegmentType("END_CAP"))
        dmControlBinders.Add(binderDef)

        ' Only binders added up to this point get the generic row-creation handler; binders added
        ' below get a handler only where one is attached explicitly.
        For Each rowBinder As IControlRowBinder In dmControlBinders
            AddHandler rowBinder.NoRowPresentForDataEntry, AddressOf Handler_NoRowPresentForDataEntry
        Next


        ' Selecting a base backfill material with no row creates one through the backfill handler,
        ' seeded from the location and filter pack.
        binderDef = New ControlRowBinderDropDown(ucImage.cbBaseBackfill, dmFormat.Edd, FormatInfoEQEDD.TABLE_WellConstruction, "material_type_code")
        binderDef.SetName("Base Backfill")
        binderDef.AllowNoRowDataEntry = True
        binderDef.AddCondition("segment_type", GetClientSegmentType("BASE_BACKFILL"))
        binderDef.AddConditionDropDown("segment_type", GetClientSegmentType("BASE_BACKFILL"))
        AddHandler binderDef.NoRowPresentForDataEntry, AddressOf Handler_NoRowPresentForDataEntryBackfillBase
        dmControlBinders.Add(binderDef)

        ' Controls shared with earlier binders: the filter pack base doubles as the top of base
        ' backfill, and the location's total depth and hole diameter below double as its base and
        ' diameter.
        binder = New ControlRowBinder(ucImage.txtBottomOfFilterPack, dmFormat.Edd, FormatInfoEQEDD.TABLE_WellConstruction, "start_depth")
        binder.SetName("Top of Base Backfill")
        binder.AllowNoRowDataEntry = True
        binder.AddCondition("segment_type", GetClientSegmentType("BASE_BACKFILL"))
        dmControlBinders.Add(binder)

        binder = New ControlRowBinder(ucImage.txtBottomOfBoring, dmFormat.Edd, FormatInfoEQEDD.TABLE_WellConstruction, "end_depth")
        binder.SetName("Base of Base Backfill")
        binder.AllowNoRowDataEntry = True
        binder.AddCondition("segment_type", GetClientSegmentType("BASE_BACKFILL"))
        dmControlBinders.Add(binder)

        binderDef = New ControlRowBinderDropDown(ucImage.cbBottomOfBoringUnit, dmFormat.Edd, FormatInfoEQEDD.TABLE_WellConstruction, "depth_unit")
        binderDef.SetName("Base of Base Backfill Unit")
        binderDef.AllowNoRowDataEntry = True
        binderDef.AddCondition("segment_type", GetClientSegmentType("BASE_BACKFILL"))
        dmControlBinders.Add(binderDef)

        binder = New ControlRowBinder(ucImage.txtBoreholeDiameter, dmFormat.Edd, FormatInfoEQEDD.TABLE_WellConstruction, "inner_diameter")
        binder.SetName("Backfill Diameter")
        binder.AllowNoRowDataEntry = True
        binder.AddCondition("segment_type", GetClientSegmentType("BASE_BACKFILL"))
        dmControlBinders.Add(binder)


        ' The sump shares the screen base, end cap start and screen diameter controls, so these
        ' fields fill both segments from one entry.
        binder = New ControlRowBinder(ucImage.txtBottomOfScreen, dmFormat.Edd, FormatInfoEQEDD.TABLE_WellConstruction, "start_depth")
        binder.SetName("Top of Sump")
        binder.AllowNoRowDataEntry = True
        binder.AddCondition("segment_type", GetClientSegmentType("SUMP"))
        dmControlBinders.Add(binder)

        binder = New ControlRowBinder(ucImage.txtBottomPipe, dmFormat.Edd, FormatInfoEQEDD.TABLE_WellConstruction, "end_depth")
        binder.SetName("Base of Sump")
        binder.AllowNoRowDataEntry = True
        binder.AddCondition("segment_type", GetClientSegmentType("SUMP"))
        dmControlBinders.Add(binder)

        binderDef = New ControlRowBinderDropDown(ucImage.cbBottomPipeUnit, dmFormat.Edd, FormatInfoEQEDD.TABLE_WellConstruction, "depth_unit")
        binderDef.SetName("Base of Sump Unit")
        binderDef.AllowNoRowDataEntry = True
        binderDef.AddCondition("segment_type", GetClientSegmentType("SUMP"))
        dmControlBinders.Add(binderDef)

        binder = New ControlRowBinder(ucImage.txtScreenDiameter, dmFormat.Edd, FormatInfoEQEDD.TABLE_WellConstruction, "inner_diameter")
        binder.SetName("Sump Diameter")
        binder.AllowNoRowDataEntry = True
        binder.AddCondition("segment_type", GetClientSegmentType("SUMP"))
        dmControlBinders.Add(binder)

        binderDef = New ControlRowBinderDropDown(ucImage.cbSumpType, dmFormat.Edd, FormatInfoEQEDD.TABLE_WellConstruction, "material_type_code")
        binderDef.SetName("Sump Type")
        binderDef.AllowNoRowDataEntry = True
        binderDef.AddCondition("segment_type", GetClientSegmentType("SUMP"))
        binderDef.AddConditionDropDown("segment_type", GetClientSegmentType("SUMP"))
        ' Selecting a sump material with no row creates one through the sump handler, seeded from
        ' the screen and end cap rows.
        AddHandler binderDef.NoRowPresentForDataEntry, AddressOf Handler_NoRowPresentForDataEntrySump
        dmControlBinders.Add(binderDef)
    End Sub

    ''' <summary>
    ''' Returns the well-table rows whose location key equals the given location's key; the location
    ''' must have a non-null key for CStr to succeed.
    ''' </summary>
    Private Function GetRowsForWell(ByRef locationRow As DataRow) As DataRow()
        Dim keyLoc As String
        Dim locCode As String
        Dim queryRows As String

        keyLoc = dmFormat.FormatInfo.GetLocationColKey()
        locCode = CStr(locationRow(keyLoc))
        ' Same quote doubling as in UpdateForLocation, so codes containing apostrophes still
        ' match.
        queryRows = String.Format("[{0}] = '{1}'", keyLoc, locCode.Replace("'", "''"))
        Return dmEdd.Tables(FormatInfoEQEDD.TABLE_Well).Select(queryRows)
    End Function

    ''' <summary>
    ''' Fills both default-unit drop-downs from the rt_unit reference table, optionally filtered by
    ''' the unit type named in the schema's well_unit_filter enumeration, then hooks their change
    ''' handlers and restores the saved defaults.
    ''' </summary>
    Private Sub SetupDefaultUnits()
        Dim unitFilter As String = String.Empty
        For Each inc As Xml.Schema.XmlSchemaInclude In Me.dmFormat.Edd.Schema.Includes()
            ' Only included schemas whose location contains "-enum" are searched for the filter
            ' type.
            If inc.SchemaLocation.ToLower.Contains("-enum") Then
                For Each baseItem As Xml.Schema.XmlSchemaObject In inc.Schema.Items
                    If String.Compare(CType(baseItem, Xml.Schema.XmlSchemaSimpleType).Name, "well_unit_filter", True) = 0 Then
                        ' Takes the first enumeration facet of that type; a blank facet leaves the
                        ' filter empty, so every unit is listed.
                        For Each itemfacet As Xml.Schema.XmlSchemaObject In CType(CType(baseItem, Xml.Schema.XmlSchemaSimpleType).Content, Xml.Schema.XmlSchemaSimpleTypeRestriction).Facets
                            If itemfacet.GetType.Name = "XmlSchemaEnumerationFacet" Then
                                unitFilter = CType(itemfacet, Xml.Schema.XmlSchemaEnumerationFacet).Value.Trim
                                If String.IsNullOrEmpty(unitFilter) Then
                                    'Leave blank since this is an "All" list
                                Else
                                    ' A facet value such as "length" becomes the filter "unit_type
                                    ' = 'length'".
                                    unitFilter = "unit_type = '" & unitFilter & "'"
                                End If
                                ' Exit For leaves only the facet loop, so a later matching type in
                                ' another schema replaces an earlier result.
                                Exit For
                            End If
                        Next
                    End If
                Next
            End If
        Next
        ' Both lists are cleared so repeated format opens do not stack items.
        Me.ucImage.cbDefaultUnitDepth.ValueList.ValueListItems.Clear()
        Me.ucImage.cbDefaultUnitDiameter.ValueList.ValueListItems.Clear()

        ' Select with an empty filter returns all rows, which covers the unfiltered case.
        Dim rows As Data.DataRow() = Me.dmFormat.Rvf.Tables("rt_unit").Select(unitFilter)
        If rows.Length = 0 Then
            'Something is wrong with our filter, don't filter at all
            rows = Me.dmFormat.Rvf.Tables("rt_unit").Select()
        End If
        ' Depth and diameter share one unit list built from each row's unit_code.
        For Each row As Data.DataRow In rows
            Dim value As Object = row("unit_code")
            Me.ucImage.cbDefaultUnitDepth.ValueList.ValueListItems.Add(value)
            Me.ucImage.cbDefaultUnitDiameter.ValueList.ValueListItems.Add(value)
        Next
        ' Handlers are attached before the saved values are applied, so restoring a saved unit
        ' runs them and pushes that unit into the binders.
        AddHandler Me.ucImage.cbDefaultUnitDepth.ValueChanged, AddressOf Me.Handler_DefaultUnitDepth_ValueChanged
        AddHandler Me.ucImage.cbDefaultUnitDiameter.ValueChanged, AddressOf Me.Handler_DefaultUnitDiameter_ValueChanged
        Dim defaultValue As String
        ' Restores each default unit saved for this tab; the lookup is given Nothing as its
        ' default.
        defaultValue = SyreRa.EDGE.Forms.Main.GetInstance.GetValueForFormatTab(Me, TabWellConstruction.VALUE_DEF_UNIT_DEPTH, Nothing)
        Me.ucImage.cbDefaultUnitDepth.Value = defaultValue
        defaultValue = SyreRa.EDGE.Forms.Main.GetInstance.GetValueForFormatTab(Me, TabWellConstruction.VALUE_DEF_UNIT_DIAMETER, Nothing)
        Me.ucImage.cbDefaultUnitDiameter.Value = defaultValue
    End Sub

    ''' <summary>
    ''' A new default depth unit is registered as the depth_unit for new rows created through
    ''' binders on any depth column, then saved for this tab.
    ''' </summary>
    Private Sub Handler_DefaultUnitDepth_ValueChanged(sender As Object, e As EventArgs)
        Me.UpdateDefaultValueFor("depth_to_bedrock", "depth_unit", Me.ucImage.cbDefaultUnitDepth.Text)
        Me.UpdateDefaultValueFor("total_depth", "depth_unit", Me.ucImage.cbDefaultUnitDepth.Text)
        Me.UpdateDefaultValueFor("start_depth", "depth_unit", Me.ucImage.cbDefaultUnitDepth.Text)
        Me.UpdateDefaultValueFor("end_depth", "depth_unit", Me.ucImage.cbDefaultUnitDepth.Text)
        SyreRa.EDGE.Forms.Main.GetInstance.SetValueForFormatTab(Me, TabWellConstruction.VALUE_DEF_UNIT_DEPTH, Me.ucImage.cbDefaultUnitDepth.Text)
    End Sub
    ''' <summary>
    ''' Same for diameters: hole_diameter pairs with hole_diameter_unit and inner_diameter with
    ''' diameter_unit.
    ''' </summary>
    Private Sub Handler_DefaultUnitDiameter_ValueChanged(sender As Object, e As EventArgs)
        Me.UpdateDefaultValueFor("hole_diameter", "hole_diameter_unit", Me.ucImage.cbDefaultUnitDiameter.Text)
        Me.UpdateDefaultValueFor("inner_diameter", "diameter_unit", Me.ucImage.cbDefaultUnitDiameter.Text)
        SyreRa.EDGE.Forms.Main.GetInstance.SetValueForFormatTab(Me, TabWellConstruction.VALUE_DEF_UNIT_DIAMETER, Me.ucImage.cbDefaultUnitDiameter.Text)
    End Sub
    ''' <summary>
    ''' Every binder whose column matches columnNameEntered, ignoring case, gets value registered
    ''' for columnNameDefaulted through AddNewRowValue; for example choosing "ft" registers
    ''' depth_unit = ft on every start_depth binder.
    ''' </summary>
    Private Sub UpdateDefaultValueFor(ByVal columnNameEntered As String, ByVal columnNameDefaulted As String, ByVal value As Object)
        For Each cb As IControlRowBinder In Me.dmControlBinders
            If String.Compare(cb.ColumnName, columnNameEntered, True) = 0 Then
                cb.AddNewRowValue(columnNameDefaulted, value)
            End If
        Next
    End Sub
#End Region

#Region "Utility Functions"

    'pass client segment type and get the edp segment type
    'EDP "segment_type" is a lookup to enum rt_edge_segment_type enumerations can change among clients
    Private Function GetClientSegmentType(segmentType As String) As String
        ' The remap is read from the format's Rvf, so it needs a format opened first.
        Return EdpHelper.GetRemapInternal("edge_segment_type", "segment_type", segmentType, dmFormat.Rvf)
    End Function

#End Region


    ''' <summary>
    ''' Records the current selection as the copy source after checking exactly one location is
    ''' selected; no data is copied yet, since paste reads the source rows from the tables at paste
    ''' time.
    ''' </summary>
    Private Sub CopyWellInstallation()

        Dim mainForm As Main
        mainForm = Main.GetInstance

        copySelectedLocations = mainForm.GetLocationChooser().GetSelectedLocations

        If copySelectedLocations.Count = 0 Then
            Windows.Forms.MessageBox.Show("Please select a location to copy.", "No location selected", MessageBoxButtons.OK, MessageBoxIcon.Information)
            ' A rejected selection clears any earlier copy, so a later paste reports there is
            ' nothing to paste.
            copySelectedLocations = Nothing
            Exit Sub
        ElseIf copySelectedLocations.Count > 1 Then
            Windows.Forms.MessageBox.Show("Please select only one location.", "No location selected", MessageBoxButtons.OK, MessageBoxIcon.Information)
            copySelectedLocations = Nothing
            Exit Sub
        Else
            Windows.Forms.MessageBox.Show("Well Installation form copied.", "Copy", MessageBoxButtons.OK)
        End If


    End Sub

    ''' <summary>
    ''' Replaces the selected location's construction rows with copies of the copied location's rows
    ''' and copies six location columns across; only the first selected location is used as the
    ''' target.
    ''' </summary>
    Private Sub PasteWellInstallation()

        Dim table As DataTable = dmEdd.Tables(FormatInfoEQEDD.TABLE_WellConstruction)

        Dim tableLocation As DataTable = dmEdd.Tables(FormatInfoEQEDD.TABLE_Location)

        Dim insertRows As List(Of Data.DataRow) = New List(Of Data.DataRow)
        Dim deleteRows As List(Of Data.DataRow) = New List(Of Data.DataRow)
        Dim newLoc As Data.DataRow = Nothing
        Dim loc1 As Data.DataRow = Nothing
        Dim loc2 As Data.DataRow = Nothing

        Dim mainForm As Main
        mainForm = Main.GetInstance()

        Dim myLocations As List(Of Data.DataRow) = mainForm.GetLocationChooser.GetSelectedLocations()

        Dim user As Data.DataTable = dmEdd.Tables(FormatInfoEQEDD.TABLE_Well)
        Dim checkIfDataExists As Boolean = True

        Dim result As DialogResult
        ' Location columns copied from source to target; depth_unit is listed twice, which only
        ' assigns it twice.
        Dim columns As New List(Of String)

        columns.Add("hole_diameter")
        columns.Add("depth_unit")
        columns.Add("total_depth")
        columns.Add("depth_unit")
        columns.Add("hole_diameter_unit")
        columns.Add("depth_to_bedrock")

        ' Paste needs a prior successful copy.
        If copySelectedLocations Is Nothing Then
            Windows.Forms.MessageBox.Show("No data to paste.", "Warning", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Exit Sub

        End If

        If myLocations.Count = 0 Then
            Windows.Forms.MessageBox.Show("Please select one location first.", "Unable to paste", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If

        'Check if row exists. If it does, paste the data to it.
        If user.Rows.Contains(myLocations(0).Item("sys_loc_code")) Then
            'do nothing
        Else
            'A new row is created in the new location
            Dim locs As List(Of Data.DataRow)
            ' Rows.Contains looks up the well table by primary key with the target's sys_loc_code;
            ' when no well row is found one is added through AddRows, which applies its own
            ' selection checks.
            locs = mainForm.GetLocationChooser.GetSelectedLocations
            AddRows(locs, mainForm.GetTaskChooser.GetTaskCode)
            ' If AddRows refused, for example with several locations selected, paste stops here.
            If Not user.Rows.Contains(myLocations(0).Item("sys_loc_code")) Then
                Exit Sub
            End If
            ' A freshly created target has no data to overwrite, so the confirmation is skipped.
            checkIfDataExists = False
        End If


        'Check if there is any existing data in selected location
        'If row exists, proceed
        If checkIfDataExists Then
            ' Only an OK answer continues; closing or cancelling leaves the data untouched.
            result = Windows.Forms.MessageBox.Show("Warning. Pasting data will overwrite previous data. Continue?", "Warning", MessageBoxButtons.OKCancel, MessageBoxIcon.Warning)

            If Not result.Equals(Windows.Forms.DialogResult.OK) Then
                Exit Sub
            End If
        End If

        'Modify value of copied data
        For Each copyRow As Data.DataRow In table.Rows
            ' Collects copies of every construction row of the source location, whatever its
            ' segment type.
            If copyRow.Item("sys_loc_code").Equals(copySelectedLocations.Item(0).Item("sys_loc_code")) Then
                newLoc = table.NewRow
                ' Every column is copied by index, then the location code is overwritten so the
                ' copy belongs to the target.
                For idx As Integer = 0 To copyRow.Table.Columns.Count - 1
                    newLoc.Item(idx) = copyRow.Item(idx)
                Next
                newLoc.Item("sys_loc_code") = myLocations(0).Item("sys_loc_code")
                insertRows.Add(newLoc)
            End If
        Next

        'Modify value of data to be copied
        For Each copyRow As Data.DataRow In table.Rows
            ' Target rows are gathered before any inserts, so the pasted copies are never picked
            ' up for deletion, and the table is not altered while it is being enumerated.
            If copyRow.Item("sys_loc_code").Equals(myLocations(0).Item("sys_loc_code")) Then
                deleteRows.Add(copyRow)
            End If
        Next

        'Copy in the data
        For Each row As DataRow In insertRows
            ' New rows are added before the old target rows are removed.
            table.Rows.Add(row)
        Next
        'Delete previous data
        For Each row As DataRow In deleteRows
            table.Rows.Remove(row)
            row.Delete()
        Next

        ' Finds the source and target location rows; if several rows share a code, the last one
        ' found is used.
        For Each copyRow As Data.DataRow In tableLocation.Rows

            'Set copied data to loc1
            If copyRow.Item("sys_loc_code").Equals(copySelectedLocations.Item(0).Item("sys_loc_code")) Then
                loc1 = copyRow
            End If
            'Modify data to loc2
            If copyRow.Item("sys_loc_code").Equals(myLocations(0).Item("sys_loc_code")) Then
                loc2 = copyRow
            End If
        Next

        'Modify Values
        If loc1 IsNot Nothing AndAlso loc2 IsNot Nothing Then
            ' Location columns are copied only when both location rows exist.
            For Each column As String In columns
                loc2.Item(column) = loc1.Item(column)
            Next

        End If

        ' Refreshes the form for the target selection so the pasted values appear.
        UpdateForLocations(myLocations)
        Windows.Forms.MessageBox.Show("Paste successful.", "Success", MessageBoxButtons.OK)

    End Sub


End Class
