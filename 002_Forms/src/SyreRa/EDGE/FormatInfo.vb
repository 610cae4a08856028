' Supplies the format-specific table, column and tab names for a field-data format and turns them
' into tab forms, task lists, file lookups and geo lookups. The shared name fields declared below
' are the single source that the getters, tab builders and filters all read.
' PrepareForSignAndSubmit shows a dialog and then trims the EDD to the chains of custody,
' locations or tasks the user picked before it is signed or submitted. Two shared grid handlers
' cooperate through the WIZARD fields. The activate handler records a lithology row's location and
' depth before an edit, and the update handler uses those recorded values to carry the new value
' onto matching lithology and lithology-component rows.
Imports SyreRa.EDP
Imports SyreRa.EDGE.Forms
Imports SyreRa.EDGE.GenericForms.Forms
Imports SyreRa.Common
Imports SyreRa.EDGE.Data
Imports SyreRa.EDGE.Analytes

Namespace SyreRa.EDGE

    ''' <summary>
    ''' Most interface methods here just return one of the shared name fields below or pass the call
    ''' on to a helper, so renaming a table or column usually means changing only its field.
    ''' </summary>
    Public Class FormatInfo
        Inherits FormatInfoEQEDD
        Implements IFormatInfoGeo
        Implements IFormatInfoFile
        Implements IFormatInfoSensorDataReceiver
        Implements IFormatInfoTabProvider
        Implements IFormatInfoCOCGeneration

        ''' <summary>
        ''' Replaced by every constructor call and created on demand by GetInstance. The
        ''' classification handler passes it to the geo wizard.
        ''' </summary>
        Private Shared INSTANCE As FormatInfo

        ''' <summary>
        ''' State shared by the two classification grid handlers. BeforeCellActivate stores the
        ''' activated location or depth column here, and AfterCellUpdate only propagates an edit
        ''' when the updated column is this same object.
        ''' </summary>
        Private Shared WIZARD_Column As DataColumn

        ''' <summary>
        ''' The location value of the master row as it stood when the cell was activated, before the
        ''' user edited it. AfterCellUpdate uses it as a filter key to find the lithology rows that
        ''' still carry the old value.
        ''' </summary>
        Private Shared WIZARD_Location As Object

        ''' <summary>
        ''' The depth value of the master row captured at activation, used with WIZARD_Location to
        ''' select the lithology and component rows to update.
        ''' </summary>
        Private Shared WIZARD_Depth As Object


        ' ############################################################################
        ' 
        ' CUSTOM
        ' 
        ' ############################################################################
#Region "CUSTOM"

        '#TAB_NAMES
        Public Shared TAB_NAME_Home As String = "Home"
        ''' <summary>
        ''' These tab names are the keys that CreateITabForm matches in its Select Case and that
        ''' GetITabNames and GetTabOrder return. Changing one changes which form that name builds.
        ''' </summary>
        Public Shared TAB_NAME_LOCATION As String = "Location"
        Public Shared TAB_NAME_LOCATION_FILES As String = "Location Files"
        Public Shared TAB_NAME_ACTIVITIES_FORM As String = "ActivityForm"
        Public Shared TAB_NAME_FIELD_SAMPLE_FORM As String = "FieldSampleForm"

        Public Shared TAB_NAME_GEO_GA As String = "Groundwater_Abandonment"
        ''' <summary>
        ''' Declared As Object but holds a string. GetITabForm_SampleSpecimen converts it with CStr
        ''' when it names the tab.
        ''' </summary>
        Public Shared TAB_NAME_GEO_SAMPLE_SPECIMEN As Object = "Geo Sample-Specimen"
        Public Shared TAB_NAME_Injection As String = "Injection Process Data"
        Public Shared TAB_NAME_Drill_Parameter As String = "Drill Parameter"
        Public Shared TAB_NAME_SpeciesSample As String = "Species Sample"
        Public Shared TAB_NAME_Calibration As String = "Equipment Calibration"
        Public Shared TAB_NAME_Lithology As String = "Lithology Field"
        Public Shared TAB_NAME_History As String = "History: DTW"
        ''' <summary>
        ''' Same text as TABLE_Equipment. GetDefaultTables excludes that table, so this name reaches
        ''' the tab list only through the explicit Add in GetITabNames, and CreateITabForm builds an
        ''' EquipmentDataForm for it instead of a generic tab.
        ''' </summary>
        Public Shared TAB_NAME_Equipment As String = "Equipment_v1"
        'spm
        Public Shared TAB_NAME_WellConstruction As String = "TabWellConstruction"
        Public Shared TAB_NAME_Inspection As String = "TabInspection"
        ''' <summary>
        ''' Same text as TABLE_FIELD_LOGGER_DATA. Because the matching Case comes before Case Else,
        ''' this name always builds a FieldLoggerDataForm rather than a generic table tab.
        ''' </summary>
        Public Shared TAB_NAME_FieldLogger As String = "field_logger_data"
        Public Shared TAB_NAME_ACTIVITYSPM_PURGE As String = "TabActivitySPM_Purge"
        Public Shared TAB_NAME_ACTIVITYSPM_WATERLEVEL As String = "TabActivitySPM_WaterLevel"
        Public Shared TAB_NAME_FIELD_SAMPLES As String = "TabFieldSamples"


        '#TABLES

        Private Shared TABLE_Files As String = "Files_v1"
        ''' <summary>
        ''' The geo table names are returned by the IFormatInfoGeo getters and are all excluded from
        ''' the default tab list in GetDefaultTables.
        ''' </summary>
        Public Shared TABLE_Geo_Groundwater As String = "Groundwater_Abandonment_geo"
        Public Shared TABLE_Geo_Abandon As String = "Abandonment_Field_geo" 'Not used at SYRERA
        Public Shared TABLE_Geo_Sample As String = "Sample_field_geo"
        Public Shared TABLE_Geo_SampleSpecimen As String = "Specimen_Field_geo"
        Public Shared TABLE_Geo_Lithology As String = "Lithology_field_geo"
        Public Shared TABLE_Geo_LithologyComponent As String = "Lithology_component_geo"
        Public Shared TABLE_Injection As String = "Injection_Pumping"
        Public Shared TABLE_Calibration As String = "Equip_Calibration"
        Public Shared TABLE_CalibrationNotes As String = "Equip_Calibration_Notes"
        Public Shared TABLE_WLpurge As String = "WaterLevel_Purge" 'not used at SYRERA
        ''' <summary>
        ''' Its text is also the tab name GetTabNameForTable derives for that table, because it has
        ''' no version suffix. That lets GetITabNames remove the generic tab by this value and add
        ''' the custom TAB_NAME_Drill_Parameter tab instead.
        ''' </summary>
        Public Shared TABLE_Drill_Parameter As String = "DrillParameter"
        Public Shared TABLE_SPECIES_SAMPLE As String = "SpeciesSample"
        Public Shared TABLE_FIELD_LOGGER_DATA As String = "field_logger_data"
        Public Shared TABLE_EQUIPMENT_DATA As String = "EquipmentData"
        Public Shared TABLE_Equipment As String = "Equipment_v1"


        '#COLUMNS

        Public Shared FIELD_SPECIES_MATRIX_CLASS As String = "sample_class"
        ''' <summary>
        ''' These private place columns are handed to the FormatInfoEQEDD_FileInfo helpers, which
        ''' use them to link rows in the files table to their owning rows.
        ''' </summary>
        Private Shared FIELD_FileName As String = "file_name"
        Private Shared FIELD_PlaceCode As String = "place_code"
        Private Shared FIELD_PlaceSubCode As String = "place_subcode"
        Private Shared FIELD_PlaceType As String = "place_type"
        Public Shared FIELD_Geo_Classifications As String = "Classifications"
        ''' <summary>
        ''' Also a filter key in both grid handlers. AfterCellUpdate compares lowercased column
        ''' names against it in a Case label, so this value must stay lowercase to match.
        ''' </summary>
        Public Shared FIELD_Geo_Depth As String = "depth"
        Public Shared FIELD_Geo_Material As String = "material"
        Public Shared FIELD_Geo_ParentSampleNumber As String = "Parent_Smpl_No"
        Public Shared FIELD_Geo_SampleNumber As String = "Smpl_No"
        Public Shared FIELD_Geo_DepthEnd As String = "End_Depth"
#End Region ' CUSTOM

        ''' <summary>
        ''' Lazily creates the instance on first use. Because the constructor also assigns INSTANCE,
        ''' any later New call replaces what this returns.
        ''' </summary>
        Public Shared Function GetInstance() As FormatInfo
            If INSTANCE Is Nothing Then
                INSTANCE = New FormatInfo
            End If
            Return INSTANCE
        End Function

        ''' <summary>
        ''' Every construction overwrites the shared instance. For example, if instance A and then
        ''' instance B are created, GetInstance returns B.
        ''' </summary>
        Public Sub New()
            INSTANCE = Me
        End Sub

        ''' <summary>
        ''' Fixed display order of the leading tabs. The list is rebuilt on each call, so callers
        ''' get a fresh array they can change.
        ''' </summary>
        Public Overrides Function GetTabOrder() As String()

            Return (New List(Of String) From {TAB_NAME_Home, TAB_NAME_LOCATION,
                                              TAB_NAME_WellConstruction, TAB_NAME_Inspection,
                                              TAB_NAME_FIELD_SAMPLES, TAB_NAME_FIELD_SAMPLE_FORM, TAB_NAME_ACTIVITIES_FORM}).ToArray()
        End Function

        ''' <summary>
        ''' Builds one Task per distinct task code, first from the main task table and then, when
        ''' requested, from the SPM task table. Because a code is recorded the first time it is
        ''' seen, a code present in both tables keeps only the main-table version. For example, T1
        ''' in both yields a single task whose description comes from task_desc.
        ''' </summary>
        Public Overrides Function GetTasks(includeSpmTasks As Boolean) As System.Collections.Generic.List(Of Task)
            Dim tasks As New List(Of Task)
            Dim taskCodes As New List(Of String)

            If Format.Edd.Tables.Contains(TABLE_Task) Then
                Dim taskTable As DataTable = Format.Edd.Tables(TABLE_Task)
                ' Select() with no filter returns the table's current rows, so rows already marked
                ' deleted are not visited in this pass.
                Dim taskRows As DataRow() = taskTable.Select()
                For Each taskRow As DataRow In taskRows

                    ' Skips comment rows and rows with no task code. The string form of the code
                    ' is checked against the list so that a repeated code in the same table is
                    ' added only once.
                    If Not DirectCast(taskTable, EddTable).IsCommentRow(taskRow) _
                        AndAlso Not taskRow.IsNull(GetTaskCodeKey()) _
                        AndAlso Not taskCodes.Contains(CStr(taskRow.Item(GetTaskCodeKey()))) _
                    Then
                        taskCodes.Add(CStr(taskRow.Item(GetTaskCodeKey())))
                        Dim newTask As New Task(taskRow, Me)
                        newTask.TaskCode = taskRow.Item(GetTaskCodeKey())
                        newTask.Description = taskRow.Item("task_desc")
                        ' task_priority is optional in the table layout, so Priority is only set
                        ' when the column exists.
                        If taskRow.Table.Columns.Contains("task_priority") Then
                            newTask.Priority = taskRow.Item("task_priority")
                        End If
                        newTask.StartDate = taskRow.Item("start_date")
                        newTask.EndDate = taskRow.Item("end_date")
                        newTask.Project = taskRow.Item("parent_task_code")
                        tasks.Add(newTask)
                    End If
                Next
            End If

            'spm tasks
            If includeSpmTasks AndAlso Format.Edd.Tables.Contains(TABLE_TaskSPM) Then
                ' This pass walks the Rows collection directly and reads the code from the column
                ' named by GetSPMTaskColKey instead of the main task key.
                Dim spmTaskTable As DataTable = Format.Edd.Tables(TABLE_TaskSPM)
                For Each taskRow As DataRow In spmTaskTable.Rows

                    If Not DirectCast(spmTaskTable, EddTable).IsCommentRow(taskRow) AndAlso Not taskRow.IsNull(GetSPMTaskColKey()) Then

                        Dim taskCode As Object = taskRow.Item(GetSPMTaskColKey())
                        ' Codes already taken from the main task table, or earlier in this table,
                        ' are skipped.
                        If Not taskCodes.Contains(CStr(taskCode)) Then
                            taskCodes.Add(CStr(taskCode))
                            Dim newTask As New Task(taskRow, Me)
                            newTask.TaskCode = taskRow.Item(GetSPMTaskColKey())
                            ' SPM task rows take their description from remark, because they are
                            ' read without a task_desc column.
                            newTask.Description = taskRow.Item("remark")
                            If taskRow.Table.Columns.Contains("task_priority") Then
                                newTask.Priority = taskRow.Item("task_priority")
                            End If
                            newTask.StartDate = taskRow.Item("start_date")
                            newTask.EndDate = taskRow.Item("end_date")
                            newTask.Project = taskRow.Item("parent_task_code")
                            tasks.Add(newTask)
                        End If
                    End If
                Next
            End If

            ' Ordering comes from Task's own comparison, so the result does not follow table
            ' order.
            tasks.Sort()
            Return tasks
        End Function


#Region "COC WORKAROUND"

        ''' <summary>
        ''' The override has no body, so opening a format runs no work from this class.
        ''' </summary>
        Public Overrides Sub Handler_AfterFormatOpened(sender As Object, e As EventArgsFormat)

        End Sub
#End Region
#Region "Prepare For Sign or Submit"
        ''' <summary>
        ''' Trims the EDD in place to what the user picks in the SignSubmitPrepare dialog. It
        ''' returns False only when the dialog is cancelled and True after any of the three
        ''' filtering paths. loadEDP is passed back through ByRef from the dialog. The choice string
        ''' selects the path: SelectCoc, SelectLocation, or anything else for task filtering.
        ''' </summary>
        Public Overrides Function PrepareForSignAndSubmit(ByRef edd As SyreRa.EDP.EddFormatDefinition, ByRef loadEDP As Boolean) As Boolean
            Dim awin As New SyreRa.EDGE.Forms.SignSubmitPrepare(Me)
            Dim filteredLocs As New List(Of DataRow)
            Dim locNumbers As New List(Of String)
            Dim mediums As New List(Of String)
            Dim filteredCocs As New List(Of DataRow)

            ' On cancel the dialog is disposed here and nothing in the EDD has been touched yet.
            If awin.ShowDialog(SyreRa.EDGE.Forms.Main.GetInstance()) = System.Windows.Forms.DialogResult.Cancel Then
                awin.Dispose()
                Return False
            End If
            ' Passed back to the caller through the ByRef parameter, regardless of which filtering
            ' path follows.
            loadEDP = awin.LoadEDP


            ' Walks backwards so deleting a row does not shift the indexes still to be visited.
            ' Newly added rows are removed from the collection outright on Delete. This bottle
            ' cleanup runs before every choice below.
            For i As Integer = edd.Tables("ContractMagSPM_Bottles").Rows.Count - 1 To 0 Step -1
                ' A DBNull chain_of_custody converts to an empty string through ToString, so both
                ' missing and blank values remove the bottle.
                If edd.Tables("ContractMagSPM_Bottles").Rows(i).Item("chain_of_custody").ToString.Equals(String.Empty) Then
                    edd.Tables("ContractMagSPM_Bottles").Rows(i).Delete()
                End If
            Next
            ' Chain-of-custody path: keep only the selected COCs, the samples listed on them,
            ' those samples' results, and the file rows attached to the kept rows, then drop every
            ' table not needed for the COC.
            If awin.getChoice() = "SelectCoc" Then


                ' File rows with place_subcode FormSnapshot seed the keep list, so they survive
                ' the file filter below whatever else is chosen.
                filteredLocs.AddRange(edd.Tables("Files_v1").Select("place_subcode = 'FormSnapshot'"))
                ' Runs before the COC filters, so anything it adds to the tables filtered below is
                ' filtered along with them.
                MyBase.CreateCOCAnalysisSection(edd)
                Dim cocNames As New List(Of String)
                ' Entries that are not DataRowView objects are ignored. An empty selection leaves
                ' cocNames empty, and FilterCocName then deletes every row of the tables it
                ' filters.
                For Each obj As Object In awin.FilteredCocs
                    Dim FilteredDataView As DataRowView = Nothing
                    FilteredDataView = TryCast(obj, DataRowView)

                    If FilteredDataView IsNot Nothing Then
                        cocNames.Add(FilteredDataView.Row.Item("chain_of_custody"))
                    End If
                Next


                Dim cocRows As New List(Of DataRow)
                Dim filteredCocTable As New DataTable
                Dim sampleCodes As New List(Of String)
                ' Each call deletes rows whose chain_of_custody is not among the chosen names, in
                ' a table that the lookup finds.
                FilterCocName("COC_v1", edd, cocNames)
                FilterCocName("SampleCOCSPM_v1", edd, cocNames)
                FilterCocName("ContractMagSPM_Bottles", edd, cocNames)
                FilterCocName("coc_analysis", edd, cocNames)
                FilterCocName("COC_Analysis_v1", edd, cocNames)
                ' Runs after SampleCOCSPM_v1 has been filtered. Select skips the rows just
                ' deleted, so only sample links of the chosen COCs are gathered.
                For Each cocName As String In cocNames
                    cocRows.AddRange(edd.Tables("SampleCOCSPM_v1").Select(String.Format("chain_of_custody = '{0}'", EscapeFilterValue(cocName))))
                Next
                ' Collects each sample code once. These codes decide which field samples and field
                ' results survive.
                For Each row As DataRow In cocRows
                    Dim sampleCode As String
                    sampleCode = row("sys_sample_code")
                    If Not sampleCodes.Contains(sampleCode) Then
                        sampleCodes.Add(sampleCode)
                    End If
                Next
                'restore location rows
                For i As Integer = edd.Tables("Location_v1").Rows.Count - 1 To 0 Step -1

                    ' Every location row is kept on this path. The loop only adds each location's
                    ' attached file rows to the keep list so their files are not deleted later.
                    Dim photoColInfos() As DataRow = Format.Config.GetFileAttachementInfo("Location_v1")
                    If photoColInfos Is Nothing = False Then
                        Dim filteredFileRows() As DataRow = SyreRa.EDGE.Forms.PhotoManager.GetFileRows(Format, edd.Tables("Location_v1").Rows(i), photoColInfos)
                        If filteredFileRows Is Nothing = False Then
                            For Each file As DataRow In filteredFileRows
                                filteredLocs.Add(file)
                            Next
                        End If
                    End If
                Next

                ' Field samples whose code is not on a chosen COC are deleted. For those kept, the
                ' attached file rows are added to the keep list.
                For i As Integer = edd.Tables("FieldSample_v1").Rows.Count - 1 To 0 Step -1
                    Dim sysCode As Object
                    sysCode = edd.Tables("FieldSample_v1").Rows(i).Item("sys_sample_code")
                    ' Rows with a null sample code are neither deleted nor searched for
                    ' attachments.
                    If Not sysCode.Equals(DBNull.Value) Then
                        If Not sampleCodes.Contains(sysCode) Then

                            edd.Tables("FieldSample_v1").Rows(i).Delete()
                        Else
                            Dim photoColInfos() As DataRow = Format.Config.GetFileAttachementInfo("FieldSample_v1")
                            If photoColInfos Is Nothing = False Then
                                Dim filteredFileRows() As DataRow = SyreRa.EDGE.Forms.PhotoManager.GetFileRows(Format, edd.Tables("FieldSample_v1").Rows(i), photoColInfos)
                                If filteredFileRows Is Nothing = False Then
                                    For Each file As DataRow In filteredFileRows
                                        filteredLocs.Add(file)
                                    Next
                                End If
                            End If
                        End If
                    End If
                Next

                ' Field results follow the same rule as field samples. Results with a null sample
                ' code are left in place.
                For i As Integer = edd.Tables("FieldResults_v1").Rows.Count - 1 To 0 Step -1
                    Dim sysCode As Object
                    sysCode = edd.Tables("FieldResults_v1").Rows(i).Item("sys_sample_code")
                    If Not sysCode.Equals(DBNull.Value) Then
                        If Not sampleCodes.Contains(sysCode) Then

                            edd.Tables("FieldResults_v1").Rows(i).Delete()

                        End If
                    End If
                Next
                ' A file row survives only if some kept row matches it on file_name, place_code
                ' and place_type together. For example, photo.jpg at place_code MW-1 with a
                ' different place_type is still deleted.
                For i As Integer = edd.Tables("Files_v1").Rows.Count - 1 To 0 Step -1
                    Dim delete As Boolean
                    delete = True
                    For Each Filrow As DataRow In filteredLocs
                        ' Matching ignores file rows already deleted or detached, kept rows that
                        ' are deleted or detached, and comment rows.
                        If CBool(edd.Tables("Files_v1").Rows(i).RowState <> DataRowState.Deleted AndAlso edd.Tables("Files_v1").Rows(i).RowState <> DataRowState.Detached) AndAlso CBool(Filrow.RowState <> DataRowState.Deleted AndAlso Filrow.RowState <> DataRowState.Detached) AndAlso CBool(Not SyreRa.EDGE.Helpers.EdpHelper.IsCommentRow(edd, edd.Tables("Files_v1").Rows(i))) Then
                            If Filrow("file_name").Equals(edd.Tables("Files_v1").Rows(i)("file_name")) AndAlso Filrow("place_code").Equals(edd.Tables("Files_v1").Rows(i)("place_code")) AndAlso Filrow("place_type").Equals(edd.Tables("Files_v1").Rows(i)("place_type")) Then
                                delete = False

                            End If
                        End If
                    Next
                    ' Comment rows and rows already deleted or detached are never deleted here,
                    ' even when no match was found.
                    If delete AndAlso (edd.Tables("Files_v1").Rows(i).RowState <> DataRowState.Deleted AndAlso edd.Tables("Files_v1").Rows(i).RowState <> DataRowState.Detached) AndAlso CBool(Not SyreRa.EDGE.Helpers.EdpHelper.IsCommentRow(edd, edd.Tables("Files_v1").Rows(i))) Then

                        edd.Tables("Files_v1").Rows(i).Delete()
                    End If
                Next
                ' Runs last, after all row filtering, so the kept tables carry the filtered rows.
                RemoveTables(edd)

            ElseIf awin.getChoice() = "SelectLocation" Then
                ' Location path: keep rows of any table with a sys_loc_code column whose location
                ' was chosen, plus their attached files. Every other table is emptied, and the
                ' listed SPM and COC tables are removed.
                filteredLocs.AddRange(edd.Tables("Files_v1").Select("place_subcode = 'FormSnapshot'"))



                ' Entries that are not DataRowView objects are ignored, so an empty selection
                ' deletes every row that has a non-null location code.
                For Each obj As Object In awin.FilteredLocations
                    Dim FilteredDataView As DataRowView = Nothing
                    FilteredDataView = TryCast(obj, DataRowView)

                    If FilteredDataView IsNot Nothing Then
                        locNumbers.Add(FilteredDataView.Row.Item("sys_loc_code"))
                    End If
                Next
                Dim locTables As New List(Of String)
                Dim otherTables As New List(Of String)
                ' Files_v1 is forced into the location group even without a sys_loc_code column,
                ' so it is filtered by attachment below rather than cleared.
                For Each table As DataTable In edd.Tables
                    If table.Columns.Contains("sys_loc_code") Then
                        locTables.Add(table.TableName)
                    ElseIf table.TableName.Equals("Files_v1") Then
                        locTables.Add(table.TableName)
                    Else
                        otherTables.Add(table.TableName)
                    End If
                Next

                For Each locTable As String In locTables
                    If Not locTable.Equals("Files_v1") Then
                        For i As Integer = edd.Tables(locTable).Rows.Count - 1 To 0 Step -1
                            ' Rows already deleted, such as the bottles with no chain of custody
                            ' removed above, are skipped.
                            If edd.Tables(locTable).Rows(i).RowState = DataRowState.Deleted Then Continue For
                            Dim locNum As Object
                            locNum = edd.Tables(locTable).Rows(i).Item("sys_loc_code")
                            ' Rows with a null location code are kept, and their attachments are
                            ' not collected.
                            If Not locNum.Equals(DBNull.Value) Then
                                If Not locNumbers.Contains(locNum) Then

                                    edd.Tables(locTable).Rows(i).Delete()
                                Else
                                    Dim photoColInfos() As DataRow = Format.Config.GetFileAttachementInfo(locTable)
                                    If photoColInfos Is Nothing = False Then
                                        Dim filteredFileRows() As DataRow = SyreRa.EDGE.Forms.PhotoManager.GetFileRows(Format, edd.Tables(locTable).Rows(i), photoColInfos)
                                        If filteredFileRows Is Nothing = False Then
                                            For Each file As DataRow In filteredFileRows
                                                filteredLocs.Add(file)
                                            Next
                                        End If
                                    End If
                                End If
                            End If
                        Next
                    End If
                Next
                ' Same three-field match as the COC path. File rows not attached to a kept row,
                ' and not FormSnapshot rows, are deleted.
                For i As Integer = edd.Tables("Files_v1").Rows.Count - 1 To 0 Step -1
                    Dim delete As Boolean
                    delete = True
                    For Each Filrow As DataRow In filteredLocs
                        If CBool(edd.Tables("Files_v1").Rows(i).RowState <> DataRowState.Deleted AndAlso edd.Tables("Files_v1").Rows(i).RowState <> DataRowState.Detached) AndAlso CBool(Not SyreRa.EDGE.Helpers.EdpHelper.IsCommentRow(edd, edd.Tables("Files_v1").Rows(i))) Then
                            If Filrow("file_name").Equals(edd.Tables("Files_v1").Rows(i)("file_name")) AndAlso Filrow("place_code").Equals(edd.Tables("Files_v1").Rows(i)("place_code")) AndAlso Filrow("place_type").Equals(edd.Tables("Files_v1").Rows(i)("place_type")) Then
                                delete = False

                            End If
                        End If
                    Next
                    If delete Then
                        If CBool(edd.Tables("Files_v1").Rows(i).RowState <> DataRowState.Deleted AndAlso edd.Tables("Files_v1").Rows(i).RowState <> DataRowState.Detached) AndAlso CBool(Not SyreRa.EDGE.Helpers.EdpHelper.IsCommentRow(edd, edd.Tables("Files_v1").Rows(i))) Then

                            edd.Tables("Files_v1").Rows(i).Delete()
                        End If
                    End If
                Next


                ' Tables without a location column lose all their rows but stay in the EDD, unless
                ' they are named in the removals that follow.
                For Each table As String In otherTables
                    edd.Tables(table).Clear()
                Next
                ' On this path COC_v1 is removed as well, unlike the task path, which keeps it.
                edd.Tables.Remove("ContractSPM_v1")
                edd.Tables.Remove("PlanSPM_v1")
                edd.Tables.Remove("ActivitySPM_v1")
                edd.Tables.Remove("ContainerSPM_v1")
                edd.Tables.Remove("ResultsSPM_v1")
                edd.Tables.Remove("SampleSPM_v1")
                edd.Tables.Remove("TaskSPM_v1")
                edd.Tables.Remove("COC_v1")
                edd.Tables.Remove("SampleCOC_v1")
                edd.Tables.Remove("ContractMethodSPM_v1")
                edd.Tables.Remove("COC_Historical")
                edd.Tables.Remove("Land_Access_v1")
                edd.Tables.Remove("SPM_Field_Instructions")
                edd.Tables.Remove("Mag_Method")
                edd.Tables.Remove("mag_members_addhoc")
                edd.Tables.Remove("mag_bottles_addhoc")
                edd.Tables.Remove("ContractContainerSPM_v1")
                edd.Tables.Remove("ContractMagSPM_v1")
                edd.Tables.Remove("SampleCOCSPM_v1")

            Else
                ' Task path. The file grouping is taken before any task rows are deleted, so
                ' DeleteOrhpanFileRows below works from the rows as they stood when the dialog
                ' closed.
                Dim fileGroups As Dictionary(Of DataRow, List(Of DataRow)) = FormatInfoEQEDD_FileInfo.GetParentRowDictionary(edd, Me)
                Dim tasks As List(Of Task) = awin.AllTasks
                Dim keepTasks As List(Of Task) = awin.FilteredTasks


                ' Every listed task that the user did not keep has its data deleted first.
                For Each taskItem As Task In tasks
                    If Not keepTasks.Contains(taskItem) Then
                        taskItem.DeleteTaskData(edd, Me)
                    End If
                Next
                ' Skipped when the dialog returns no kept-task list.
                If keepTasks IsNot Nothing Then
                    Task.DeleteOtherTaskRows(keepTasks, edd, Me)
                End If
                SyreRa.EDGE.Helpers.EdpHelper.DeleteUnrelatedNonTaskRows(edd, Me)
                FormatInfoEQEDD_FileInfo.DeleteOrhpanFileRows(fileGroups)
                ' Optional step chosen in the dialog, run only after all task filtering.
                If awin.MarkRecentResultsReportable Then
                    SyreRa.EDGE.FormatInfoEQEDD.MarkMostRecentResultAsReportable(Me, edd)
                End If


                ' Setting awin to Nothing makes the final disposal check skip it on this path.
                awin.Dispose()
                awin = Nothing

                ' Field results with no value_type get ACTUAL. Select() covers only current rows,
                ' so results deleted above are not touched.
                If edd.Tables.Contains(SyreRa.EDGE.FormatInfoEQEDD.TABLE_FieldResults) Then
                    Dim resultRows() As DataRow = edd.Tables(SyreRa.EDGE.FormatInfoEQEDD.TABLE_FieldResults).Select()
                    For Each resultRow As DataRow In resultRows
                        If resultRow.IsNull("value_type") Then
                            resultRow.Item("value_type") = "ACTUAL"
                        End If
                    Next

                End If

                ' The DTW copy and the COC analysis section are built after filtering, so they
                ' reflect only the kept tasks.
                SyreRa.EDGE.FormatInfoEQEDD.CopyDtwResultToWaterLevels(Me, edd)
                MyBase.CreateCOCAnalysisSection(edd)

                ' The location table must be present whenever the export option is on, since its
                ' rows are iterated directly.
                Dim locationTable As DataTable = edd.Tables(Format.FormatInfo.GetLocationTableKey())
                If (Format.Config.EdpExport_DisableLocationLoading = True) Then
                    'Okay, we're setting edge_update_yn flag in the location table
                    'to 'N' if this flag is non-existing or invalid, so that the 
                    'location will not be imported to EQUIS.
                    For Each locationRow As DataRow In locationTable.Rows
                        ' Any value whose string is one character or shorter becomes N. A DBNull
                        ' gives length 0, and a single letter such as Y has length 1, so both are
                        ' set. Only values of two or more characters are left as they are.
                        If (locationRow.Item("edge_update_yn").ToString().Length <= 1) Then
                            locationRow.Item("edge_update_yn") = "N"
                        End If
                    Next
                End If
                ' Unlike the location path, this list leaves COC_v1 and SampleCOC_v1 in the EDD.
                edd.Tables.Remove("ContractSPM_v1")
                edd.Tables.Remove("PlanSPM_v1")
                edd.Tables.Remove("ActivitySPM_v1")
                edd.Tables.Remove("ContainerSPM_v1")
                edd.Tables.Remove("ResultsSPM_v1")
                edd.Tables.Remove("SampleSPM_v1")
                edd.Tables.Remove("TaskSPM_v1")
                edd.Tables.Remove("ContractMethodSPM_v1")
                edd.Tables.Remove("COC_Historical")
                edd.Tables.Remove("Land_Access_v1")
                edd.Tables.Remove("SPM_Field_Instructions")
                edd.Tables.Remove("Mag_Method")
                edd.Tables.Remove("mag_members_addhoc")
                edd.Tables.Remove("mag_bottles_addhoc")
                edd.Tables.Remove("ContractContainerSPM_v1")
                edd.Tables.Remove("ContractMagSPM_v1")
                edd.Tables.Remove("SampleCOCSPM_v1")

            End If
            ' On the COC and location paths the dialog is still live here and is disposed now.
            If awin IsNot Nothing Then awin.Dispose()
            Return True

        End Function


#End Region
        '###################################################
        '# Geo Functions
        '# IFormatInfoGeo - Interface - Implementation
        '###################################################

#Region "Geo Functions"

#Region "Files"
        ''' <summary>
        ''' The file-table name passed to FormatInfoEQEDD_FileInfo by the other file methods of this
        ''' region.
        ''' </summary>
        Public Function GetTableFile() As String Implements IFormatInfoFile.GetTableFile
            Return TABLE_Files
        End Function

        Public Function GetColumnFileName() As String Implements IFormatInfoFile.GetColumnFileName
            Return FIELD_FileName
        End Function

        ''' <summary>
        ''' Hands off to the shared helper, passing this object both as format info and as file
        ''' info, together with the three private place columns that link a file row to its owner.
        ''' </summary>
        Public Function GetFileRows(ByRef eddRow As DataRow, ByRef infoRow As DataRow) As System.Data.DataRow() Implements IFormatInfoFile.GetFileRows
            Return FormatInfoEQEDD_FileInfo.GetFileRows(eddRow, infoRow, Me, Me, FIELD_PlaceType, FIELD_PlaceCode, FIELD_PlaceSubCode)
        End Function

        ''' <summary>
        ''' Creates the file row through the same helper, using the same place columns as
        ''' GetFileRows so that new rows are found by it.
        ''' </summary>
        Public Overloads Function AddFileRow(ByRef eddRow As DataRow, ByRef infoRow As DataRow) As DataRow Implements IFormatInfoFile.AddFileRow
            Return FormatInfoEQEDD_FileInfo.AddFileRow(eddRow, infoRow, Me, Me, FIELD_PlaceType, FIELD_PlaceCode, FIELD_PlaceSubCode)
        End Function

#End Region 'Files

#Region "Geo Table names"

        ''' <summary>
        ''' The geo table getters return fixed names, independent of any EDD contents.
        ''' </summary>
        Public Function GetTableGeoGroundwater() As String Implements IFormatInfoGeo.GetTableGeoGroundwater
            Return TABLE_Geo_Groundwater
        End Function

        Public Function GetTableGeoSample() As String Implements IFormatInfoGeo.GetTableGeoSample
            Return TABLE_Geo_Sample
        End Function

        Public Function GetTableGeoSampleSpecimen() As String Implements IFormatInfoGeo.GetTableGeoSampleSpecimen
            Return TABLE_Geo_SampleSpecimen
        End Function

        Public Function GetTableGeoLithology() As String Implements IFormatInfoGeo.GetTableGeoLithology
            Return TABLE_Geo_Lithology
        End Function

        Public Function GetTableGeoLithologyComponent() As String Implements IFormatInfoGeo.GetTableGeoLithologyComponent
            Return TABLE_Geo_LithologyComponent
        End Function

#End Region 'Geo Table names

#Region "Geo Column names"

        ''' <summary>
        ''' The tableName argument is ignored, so every table uses the same geo column names.
        ''' </summary>
        Public Function GetColumnGeoClassification(ByVal tableName As String) As String Implements IFormatInfoGeo.GetColumnGeoClassification
            Return FIELD_Geo_Classifications
        End Function

        Public Function GetColumnGeoDepth(ByVal tableName As String) As String Implements IFormatInfoGeo.GetColumnGeoDepth
            Return FIELD_Geo_Depth
        End Function

        Public Function GetColumnGeoLithologyMaterial(ByVal tableName As String) As String Implements IFormatInfoGeo.GetColumnGeoLithologyMaterial
            Return FIELD_Geo_Material
        End Function

        Public Function GetColumnGeoParentSampleNumber(ByVal tableName As String) As String Implements IFormatInfoGeo.GetColumnGeoParentSampleNumber
            Return FIELD_Geo_ParentSampleNumber
        End Function

        Public Function GetColumnGeoSampleNumber(ByVal tableName As String) As String Implements IFormatInfoGeo.GetColumnGeoSampleNumber
            Return FIELD_Geo_SampleNumber
        End Function

#End Region 'Geo Column names

#End Region 'Geo Functions

#Region "GetSampleSpecimens"

        ''' <summary>
        ''' Finds specimen rows in the specimen table of the same DataSet whose parent sample number
        ''' and depth equal the sample row's parent sample number and depth.
        ''' </summary>
        Public Function GetSampleSpecimens(ByRef sampleRow As System.Data.DataRow) As System.Data.DataRow() Implements IFormatInfoGeo.GetSampleSpecimens

            Try
                Dim sampleNumberValue As String = sampleRow(Me.GetColumnGeoParentSampleNumber(sampleRow.Table.TableName))
                Dim depthValue As String = sampleRow(Me.GetColumnGeoDepth(sampleRow.Table.TableName))

                Dim specimenTable As DataTable = sampleRow.Table.DataSet.Tables(Me.GetTableGeoSampleSpecimen())

                ' Both values are compared as quoted strings with embedded quotes doubled. For
                ' example, parent S'1 at depth 5 gives Parent_Smpl_No = 'S''1' AND depth = '5'.
                Dim specimenFilterClause As String = String.Concat(Me.GetColumnGeoParentSampleNumber(specimenTable.TableName), " = '", EscapeFilterValue(sampleNumberValue), "' AND ", Me.GetColumnGeoDepth(specimenTable.TableName), " = '", EscapeFilterValue(depthValue), "'")

                Dim specimenRows() As DataRow = specimenTable.Select(specimenFilterClause)

                Return specimenRows

            Catch ex As Exception
                ' Any failure, such as a missing table or column or a DBNull that cannot become a
                ' String, yields an empty array rather than an exception.
                Return New DataRow(-1) {}
            End Try
        End Function

#End Region
#Region "ITabForm Generation"

        ''' <summary>
        ''' Starts from one generic tab per default field table, named after the table without its
        ''' version suffix, then swaps in the custom tabs. Only names in this list pass
        ''' CanCreateITabForm.
        ''' </summary>
        Public Function GetITabNames() As System.Collections.Generic.List(Of String) Implements IFormatInfoTabProvider.GetITabNames
            Dim tabNames As New List(Of String)
            Dim tables As List(Of DataTable) = GetDefaultTables()
            For Each table As DataTable In tables
                Dim tabName As String = GetTabNameForTable(table)
                tabNames.Add(tabName)
            Next


            ' Removes only the first matching entry. If the drill table is absent, nothing is
            ' removed.
            tabNames.Remove(TABLE_Drill_Parameter)

            ' The custom tabs are appended after the generic ones in this order.
            tabNames.Add(TAB_NAME_FieldLogger)
            tabNames.Add(TAB_NAME_Equipment)
            tabNames.Add(TAB_NAME_History)
            tabNames.Add(TAB_NAME_Lithology)
            tabNames.Add(TAB_NAME_Calibration)
            tabNames.Add(TAB_NAME_Drill_Parameter)
            tabNames.Add(TAB_NAME_Injection)
            tabNames.Add(TAB_NAME_SpeciesSample)
            tabNames.Add(TAB_NAME_LOCATION_FILES)
            tabNames.Add(TAB_NAME_ACTIVITYSPM_PURGE)
            tabNames.Add(TAB_NAME_ACTIVITYSPM_WATERLEVEL)
            tabNames.Add(TAB_NAME_FIELD_SAMPLES)

            tabNames.Add(TAB_NAME_Inspection)
            tabNames.Add(TAB_NAME_WellConstruction)


            Return tabNames
        End Function

        ''' <summary>
        ''' Builds a new form for each call. Returns Nothing when the name matches neither a custom
        ''' tab nor, by its derived name, any EDD table.
        ''' </summary>
        Public Function CreateITabForm(ByVal tabName As String) As SyreRa.EDGE.Forms.ITabForm Implements IFormatInfoTabProvider.CreateITabForm
            Dim tabForm As SyreRa.EDGE.Forms.ITabForm = Nothing

            ' Case labels are tried top to bottom with ordinary string comparison, so a custom tab
            ' name wins over a table with the same derived name.
            Select Case tabName
                Case TAB_NAME_FieldLogger
                    tabForm = New SyreRa.EDGE.GenericForms.Forms.FieldLoggerDataForm
                Case TAB_NAME_Equipment
                    tabForm = New SyreRa.EDGE.GenericForms.Forms.EquipmentDataForm
                Case TAB_NAME_History
                    tabForm = New SyreRa.EDGE.GenericForms.Forms.TabGenericHistory(TAB_NAME_History, "DTW")
                    ' The history tab charts water-level depth against measurement date from the
                    ' water-level table.
                    DirectCast(tabForm, SyreRa.EDGE.GenericForms.Forms.TabGenericHistory).ShowCurrentData(TABLE_WaterLevel, "measurement_date", "water_level_depth")
                Case TAB_NAME_Lithology
                    tabForm = New SyreRa.EDGE.GenericForms.Forms.TabLithology(Me)
                    DirectCast(tabForm, SyreRa.EDGE.GenericForms.Forms.TabLithology).Name = TAB_NAME_Lithology
                    DirectCast(tabForm, SyreRa.EDGE.GenericForms.Forms.TabLithology).Text = TAB_NAME_Lithology
                Case TAB_NAME_LOCATION_FILES
                    tabForm = New TabLocationFiles(TAB_NAME_LOCATION_FILES)
                Case TAB_NAME_Calibration
                    tabForm = New SyreRa.EDGE.GenericForms.Forms.TabGenericCalibration(TABLE_Equipment, TABLE_Calibration, TABLE_CalibrationNotes, TAB_NAME_Calibration)
                Case TAB_NAME_ACTIVITYSPM_PURGE
                    tabForm = New Global.TabActivitySPM_Purge
                Case TAB_NAME_ACTIVITYSPM_WATERLEVEL
                    tabForm = New Global.Forms.TabActivitySPM_WaterLevel
                Case TAB_NAME_FIELD_SAMPLES
                    tabForm = New Global.Forms.TabFieldSamples
                Case TAB_NAME_Inspection
                    tabForm = New Global.Forms.TabInspection
                Case TAB_NAME_WellConstruction
                    tabForm = New Global.Forms.TabWellConstruction

                Case TAB_NAME_Drill_Parameter
                    ' The drill tab shows every column and adds drill_event as a dynamic column
                    ' configured by ProxyColumnConfigurator_DrillEvent.
                    tabForm = New SyreRa.EDGE.GenericForms.Forms.TabGenericProxyMulti(TABLE_Drill_Parameter, DataTableProxyMulti.SpmTables.NONE, TAB_NAME_Drill_Parameter)
                    DirectCast(tabForm, SyreRa.EDGE.GenericForms.Forms.TabGenericProxyMulti).GetProxy().ShowColumnMaster_All()
                    DirectCast(tabForm, SyreRa.EDGE.GenericForms.Forms.TabGenericProxyMulti).GetProxy().ShowColumnMaster_DynamicColumn("drill_event", "drill_event", New ProxyColumnConfigurator_DrillEvent, False)

                Case TAB_NAME_Injection
                    tabForm = GetITabForm_Injection()
                Case TAB_NAME_SpeciesSample
                    tabForm = GetITabForm_SpeciesSample()
                Case TAB_NAME_GEO_SAMPLE_SPECIMEN
                    tabForm = GetITabForm_SampleSpecimen()

                Case Else
                    'see if table name
                    Dim table As DataTable = GetTableForTabName(tabName)
                    If table IsNot Nothing Then

                        tabForm = GetITabForm_Generic(table)
                    End If
            End Select


            Return tabForm

        End Function

        ''' <summary>
        ''' Rebuilds the full tab list on each call, so its cost grows with the number of EDD
        ''' tables.
        ''' </summary>
        Public Function CanCreateITabForm(tabName As String) As Boolean Implements IFormatInfoTabProvider.CanCreateITabForm
            Return GetITabNames().Contains(tabName)
        End Function
        Private Function GetITabForm_Injection()


            '
            'TAB_NAME_Injection
            '
            Dim proxyTabCustom As New SyreRa.EDGE.GenericForms.Forms.TabGenericProxyMulti(TABLE_Injection, DataTableProxyMulti.SpmTables.NONE, TAB_NAME_Injection)
            ' Card view with a fixed default card width. The columns below appear in the order
            ' they are registered.
            proxyTabCustom.CardView = True
            proxyTabCustom.GetProxy().DefaultWidthForCardView = 250
            proxyTabCustom.GetProxy().ShowColumnMaster("sys_loc_code", GetType(String), (My.Resources.LocationID), True)
            proxyTabCustom.GetProxy().ShowColumnMaster("injection_depth", GetType(String), (My.Resources.InjectionDepth), False)
            proxyTabCustom.GetProxy().ShowColumnMaster("start_date", GetType(Date), (My.Resources.Dates), False)
            proxyTabCustom.GetProxy().ShowColumnMaster("time_flag", GetType(String), (My.Resources.TimeFlag), False)
            proxyTabCustom.GetProxy().ShowColumnMaster("duration", GetType(String), (My.Resources.Duration), False)
            proxyTabCustom.GetProxy().ShowColumnMaster("pump_pressure", GetType(String), (My.Resources.PumpPressure), False)
            proxyTabCustom.GetProxy().ShowColumnMaster("line_pressure_1", GetType(String), (My.Resources.LinePressure1), False)
            proxyTabCustom.GetProxy().ShowColumnMaster("line_pressure_2", GetType(String), (My.Resources.LinePressure2), False)
            proxyTabCustom.GetProxy().ShowColumnMaster("injection_flow_rate", GetType(String), (My.Resources.InjectionFlowRate), False)
            proxyTabCustom.GetProxy().ShowColumnMaster("flow_rate_unit", GetType(String), (My.Resources.FlowRateUnit), False)
            proxyTabCustom.GetProxy().ShowColumnMaster("reagent_ph", GetType(String), (My.Resources.ReagentPh), False)
            proxyTabCustom.GetProxy().ShowColumnMaster("reagent_temp", GetType(String), (My.Resources.ReagentTemp), False)
            proxyTabCustom.GetProxy().ShowColumnMaster("totalizer_volume", GetType(String), (My.Resources.TotalizerReading), False)
            proxyTabCustom.GetProxy().ShowColumnMaster("injection_point_volume", GetType(String), (My.Resources.InjectionPointVolume), False)
            proxyTabCustom.GetProxy().ShowColumnMaster("volume_unit", GetType(String), (My.Resources.VolumeUnit), False)
            proxyTabCustom.GetProxy().ShowColumnMaster("remark", GetType(String), (My.Resources.Comments), False)


            ' The splitter positions are plain numbers passed to the proxy. They are not tied to
            ' column names here, so reordering the ShowColumnMaster calls above does not move
            ' them.
            proxyTabCustom.GetProxy().ShowColumnMaster_Splitter((My.Resources.PressureData), 7)
            proxyTabCustom.GetProxy().ShowColumnMaster_Splitter((My.Resources.FlowRateData), 11)
            proxyTabCustom.GetProxy().ShowColumnMaster_Splitter((My.Resources.ReagentData), 14)
            proxyTabCustom.GetProxy().ShowColumnMaster_Splitter((My.Resources.VolumeData), 17)

            Return proxyTabCustom
        End Function

        ''' <summary>
        ''' Card-view tab over the species sample table, with sample_matrix_code shown as a dynamic
        ''' column.
        ''' </summary>
        Private Function GetITabForm_SpeciesSample() As ITabForm
            '
            'TAB_NAME_SPECIES_SAMPLE
            '

            Dim proxyTab As New TabGenericProxyMulti(TABLE_SPECIES_SAMPLE, DataTableProxyMulti.SpmTables.NONE, TAB_NAME_SpeciesSample)
            proxyTab.CardView = True
            proxyTab.GetProxy().DefaultWidthForCardView = 200
            proxyTab.GetProxy().ShowColumnMaster("sys_loc_code", GetType(String), My.Resources.LocationID, True)
            proxyTab.GetProxy().ShowColumnMaster("sampler", GetType(String), My.Resources.CollectedBy, False)
            proxyTab.GetProxy().ShowColumnMaster("custom_field_3_ss", GetType(Date), My.Resources.CollectedDate, False)

            proxyTab.GetProxy().ShowColumnMaster("sampling_company_code", GetType(String), My.Resources.ProcessedBy, False)
            proxyTab.GetProxy().ShowColumnMaster("sample_date_ss", GetType(Date), My.Resources.ProcessDate, False)
            proxyTab.GetProxy().ShowColumnMaster("sample_class", GetType(String), My.Resources.SampleMatrixClass, False)

            ' The matrix-code column is configured by the shared
            ' ProxyColumnConfigurator_MatrixClass instance.
            proxyTab.GetProxy().ShowColumnMaster_DynamicColumn("sample_matrix_code", My.Resources.SampleMatrixCode, ProxyColumnConfigurator_MatrixClass.GetInstance, False)
            proxyTab.GetProxy().ShowColumnMaster("custom_field_1", GetType(String), My.Resources.SpeciesName, False)
            proxyTab.GetProxy().ShowColumnMaster("sys_sample_code", GetType(String), My.Resources.SampleID, False)
            proxyTab.GetProxy().ShowColumnMaster("length", GetType(String), My.Resources.TotalLength, False)
            proxyTab.GetProxy().ShowColumnMaster("number", GetType(String), My.Resources.NumberProcessed, False)
            proxyTab.GetProxy().ShowColumnMaster("total_weight", GetType(String), My.Resources.TotalWeight, False)

            proxyTab.GetProxy().ShowColumnMaster("sampling_technique", GetType(String), My.Resources.SampleDesignation, False)
            proxyTab.GetProxy().ShowColumnMaster("filet_weight", GetType(String), My.Resources.FilletWeight, False)
            proxyTab.GetProxy().ShowColumnMaster("ground_filet_weight", GetType(String), My.Resources.GroundFilletWeight, False)
            proxyTab.GetProxy().ShowColumnMaster("offal_weight", GetType(String), My.Resources.OffalWeight, False)
            proxyTab.GetProxy().ShowColumnMaster("lab_weight", GetType(String), My.Resources.LabSampleWeight, False)
            proxyTab.GetProxy().ShowColumnMaster("na2so4_weight", GetType(String), My.Resources.SodiumSulfateWeight, False)
            proxyTab.GetProxy().ShowColumnMaster("sex", GetType(String), My.Resources.SexMF, False)
            proxyTab.GetProxy().ShowColumnMaster("age", GetType(String), My.Resources.Age, False)
            proxyTab.GetProxy().ShowColumnMaster("eggs", GetType(String), My.Resources.Eggs, False)
            proxyTab.GetProxy().ShowColumnMaster("abnormalities", GetType(String), My.Resources.Abnormalities, False)
            proxyTab.GetProxy().ShowColumnMaster("process_method", GetType(String), My.Resources.ProcessMethod, False)
            proxyTab.GetProxy().ShowColumnMaster("sample_delivery_group", GetType(String), My.Resources.SampleDeliveryGroup, False)
            proxyTab.GetProxy().ShowColumnMaster("chain_of_custody", GetType(String), My.Resources.ChainOfCustody, False)
            proxyTab.GetProxy().ShowColumnMaster("lab_company_code", GetType(String), My.Resources.AnalyticalLab, False)
            proxyTab.GetProxy().ShowColumnMaster("sent_to_lab_date_ss", GetType(Date), My.Resources.SentToLabDate, False)
            proxyTab.GetProxy().ShowColumnMaster("sample_receipt_date_ss", GetType(Date), My.Resources.SampleReceiptDate, False)
            proxyTab.GetProxy().ShowColumnMaster("comment", GetType(String), My.Resources.Comments, False)
            proxyTab.GetProxy().ShowColumnMaster("task_code", GetType(String), My.Resources.TaskCode, False)
            ' The four columns registered as Date above are each passed to SeparateDateTimeNot.
            proxyTab.GetProxy().SeparateDateTimeNot("custom_field_3_ss")
            proxyTab.GetProxy().SeparateDateTimeNot("sample_date_ss")
            proxyTab.GetProxy().SeparateDateTimeNot("sent_to_lab_date_ss")
            proxyTab.GetProxy().SeparateDateTimeNot("sample_receipt_date_ss")

            Return proxyTab
        End Function

        ''' <summary>
        ''' The specimen tab has two proxies: one over samples, one over specimens. Each gets its
        ''' own column list.
        ''' </summary>
        Private Function GetITabForm_SampleSpecimen() As ITabForm
            Dim tab As New SyreRa.EDGE.GenericForms.Forms.TabFieldSampleSpecimen(Me, CStr(TAB_NAME_GEO_SAMPLE_SPECIMEN))

            ' is_sample is shown as a Boolean column using the .NET True and False strings as its
            ' two values.
            tab.GetProxySample().ShowColumnMaster_Boolean("is_sample", My.Resources.IsSample, Boolean.TrueString, Boolean.FalseString, False)
            tab.GetProxySample().ShowColumnMaster("Smpl_No", GetType(String), (My.Resources.SampleNum), False)
            tab.GetProxySample().ShowColumnMaster("Rock_Soil", GetType(String), (My.Resources.RockSoil), False)
            tab.GetProxySample().ShowColumnMaster("Type", GetType(String), (My.Resources.SamplingMethods), False)
            tab.GetProxySample().ShowColumnMaster("Depth", GetType(String), (My.Resources.From), False)
            tab.GetProxySample().ShowColumnMaster("Length", GetType(String), (My.Resources.Tos), False)
            tab.GetProxySample().ShowColumnMaster("Blows_1st", GetType(String), "SPT N1", False)
            tab.GetProxySample().ShowColumnMaster("Blows_2nd", GetType(String), "SPT N2", False)
            tab.GetProxySample().ShowColumnMaster("Blows_3rd", GetType(String), "SPT N3", False)
            tab.GetProxySample().ShowColumnMaster("Blows_4th", GetType(String), "SPT N4", False)
            tab.GetProxySample().ShowColumnMaster("RQD_Length", GetType(String), (My.Resources.RQDLength), False)
            tab.GetProxySample().ShowColumnMaster("Recovery_Length", GetType(String), (My.Resources.Recovery), False)
            tab.GetProxySample().ShowColumnMaster("HP_Field", GetType(String), (My.Resources.HP), False)
            tab.GetProxySample().ShowColumnMaster("Classifications", GetType(String), (My.Resources.Classifications), True)
            tab.GetProxySample().ShowColumnMaster("Water_Notes", GetType(String), (My.Resources.WaterNotes), False)
            tab.GetProxySample().ShowColumnMaster("Notes", GetType(String), (My.Resources.DrillerNotes), False)

            ' Column-order persistence is turned off only for the specimen proxy.
            tab.GetProxySpecimen().PersistColumnOrder = False
            tab.GetProxySpecimen().ShowColumnMaster("Smpl_No", GetType(String), (My.Resources.SampleNum), False)
            tab.GetProxySpecimen().ShowColumnMaster("Depth", GetType(String), (My.Resources.From), False)
            tab.GetProxySpecimen().ShowColumnMaster("Bottom", GetType(String), (My.Resources.Tos), False)
            tab.GetProxySpecimen().ShowColumnMaster("HP_Field", GetType(String), (My.Resources.HP), False)
            tab.GetProxySpecimen().ShowColumnMaster("Classifications", GetType(String), (My.Resources.Classifications), False)

            Return tab

        End Function

        ''' <summary>
        ''' The generic tab covers any field table without a custom form, with no SPM table
        ''' attached.
        ''' </summary>
        Private Function GetITabForm_Generic(ByRef table As DataTable) As ITabForm
            Dim tabName As String = GetTabNameForTable(table)
            Dim tableName As String = table.TableName

            Dim spmTable As Object = DataTableProxyMulti.SpmTables.NONE
            Dim tab As New TabGenericProxyMulti(tableName, spmTable, tabName)

            ' Tables with a location column require parent rows when rows are added, except the
            ' location and equipment tables themselves.
            tab.GetProxy().AddRowsNeedParentRows = GetAddRowsNeedParentRows(table)
            ' Table names are lowercased before the prefix test, so these logger tables match in
            ' any letter case and show their comment lines.
            If table.TableName.ToLower.StartsWith("landtec") _
                OrElse table.TableName.ToLower.StartsWith("in-situ_troll9500") _
                OrElse table.TableName.ToLower.StartsWith("live_logger_data") _
                OrElse table.TableName.ToLower.StartsWith("solinst_goldlevel") _
                OrElse table.TableName.ToLower.StartsWith("solinst_barologger") _
                OrElse table.TableName.ToLower.StartsWith("in-situ_leveltroll") _
                OrElse table.TableName.ToLower.StartsWith("in-situ_level500") _
                Then

                With tab
                    .ShowCommentLines = True
                End With

            End If

            Return tab
        End Function

        ''' <summary>
        ''' The location and equipment tables are checked first, ignoring case, and always return
        ''' False. Any other table returns True if one of its columns matches the location key, also
        ''' ignoring case.
        ''' </summary>
        Private Function GetAddRowsNeedParentRows(ByRef sourceTable As EddTable)
            If String.Compare(sourceTable.TableName, TABLE_Location, True) = 0 Then
                Return False
            ElseIf String.Compare(sourceTable.TableName, TABLE_Equipment, True) = 0 Then
                Return False
            End If

            For Each column As DataColumn In sourceTable.Columns
                If String.Compare(column.ColumnName, FIELD_LocationColKey, True) = 0 Then
                    Return True
                End If
            Next
            Return False
        End Function

        ''' <summary>
        ''' Lists the field-group tables that get generic tabs, leaving out the tables named below,
        ''' which are compared case-insensitively.
        ''' </summary>
        Private Function GetDefaultTables() As List(Of DataTable)
            Dim defaultTables As New List(Of DataTable)
            For Each table As EddTable In Format.Edd.Tables
                ' Group is matched case-insensitively, so any group whose name contains field in
                ' any letter case qualifies.
                If table.Group.ToLower().Contains("field") Then
                    If String.Compare(table.TableName, TABLE_COC, True) <> 0 AndAlso
                        String.Compare(table.TableName, TABLE_FieldResults, True) <> 0 AndAlso
                        String.Compare(table.TableName, TABLE_FieldSamples, True) <> 0 AndAlso
                        String.Compare(table.TableName, TABLE_WLpurge, True) <> 0 AndAlso
                        String.Compare(table.TableName, TABLE_Purge, True) <> 0 AndAlso
                        String.Compare(table.TableName, TABLE_WaterLevel, True) <> 0 AndAlso
                        String.Compare(table.TableName, Table_Inspection, True) <> 0 AndAlso
                        String.Compare(table.TableName, TABLE_Calibration, True) <> 0 AndAlso
                        String.Compare(table.TableName, TABLE_CalibrationNotes, True) <> 0 AndAlso
                        String.Compare(table.TableName, TABLE_Geo_Groundwater, True) <> 0 AndAlso
                        String.Compare(table.TableName, TABLE_Geo_Sample, True) <> 0 AndAlso
                        String.Compare(table.TableName, TABLE_Geo_SampleSpecimen, True) <> 0 AndAlso
                        String.Compare(table.TableName, TABLE_Geo_Lithology, True) <> 0 AndAlso
                        String.Compare(table.TableName, TABLE_Geo_LithologyComponent, True) <> 0 AndAlso
                        String.Compare(table.TableName, TABLE_Lithology, True) <> 0 AndAlso
                        String.Compare(table.TableName, TABLE_SPECIES_SAMPLE, True) <> 0 AndAlso
                        String.Compare(table.TableName, TABLE_FIELD_LOGGER_DATA, True) <> 0 AndAlso
                        String.Compare(table.TableName, TABLE_Equipment, True) <> 0 Then
                        defaultTables.Add(table)
                    End If
                End If
            Next

            Return defaultTables
        End Function

        ''' <summary>
        ''' Removes _v1 and _v2 wherever they occur in the name. For example, Location_v1 becomes
        ''' Location, and Task_v2 becomes Task.
        ''' </summary>
        Private Function GetTabNameForTable(ByRef table As DataTable) As String
            Return table.TableName.Replace("_v1", "").Replace("_v2", "")
        End Function

        ''' <summary>
        ''' Reverses GetTabNameForTable by scanning every EDD table. If two tables derive the same
        ''' name, the first one in collection order wins.
        ''' </summary>
        Private Shadows Function GetTableForTabName(ByVal tabName As String) As DataTable
            For Each table As DataTable In Format.Edd.Tables
                Dim nextTabName As String = GetTabNameForTable(table)
                If String.Compare(tabName, nextTabName, True) = 0 Then
                    Return table
                End If
            Next
            Return Nothing
        End Function

#End Region 'ITabForm Generation
        ''' <summary>
        ''' Deletes every row of the named table whose chain_of_custody does not equal one of the
        ''' given names. This includes rows with a null value and comment rows.
        ''' </summary>
        Private Sub FilterCocName(ByVal tableName As String, ByRef edd As EddFormatDefinition, ByRef coc As List(Of String))
            Dim cocRows As New List(Of DataRow)
            ' A table that the lookup returns as Nothing is skipped, so missing COC tables are
            ' allowed.
            If edd.Tables(tableName) IsNot Nothing Then
                For Each cocName As String In coc
                    cocRows.AddRange(edd.Tables(tableName).Select(String.Format("chain_of_custody = '{0}'", EscapeFilterValue(cocName))))
                Next
                ' Walks backwards for the same reason as the other deletion loops.
                For i As Integer = edd.Tables(tableName).Rows.Count - 1 To 0 Step -1
                    ' Rows are compared by reference against the rows selected above.
                    If Not cocRows.Contains(edd.Tables(tableName).Rows(i)) Then
                        edd.Tables(tableName).Rows(i).Delete()

                    End If
                Next
            End If
        End Sub
        ''' <summary>
        ''' Removes every table except the ten listed. Names are matched exactly and
        ''' case-sensitively, and indexes are walked downward so that removals do not skip tables.
        ''' </summary>
        Private Sub RemoveTables(ByRef edd As EddFormatDefinition)
            Dim neededTables As New List(Of String)
            neededTables.Add("COC_v1")
            neededTables.Add("ContractMagSPM_Bottles")
            neededTables.Add("SampleCOCSPM_v1")
            neededTables.Add("COC_Analysis_v1")
            neededTables.Add("coc_analysis")
            neededTables.Add("Task_v1")
            neededTables.Add("Location_v1")
            neededTables.Add("FieldResults_v1")
            neededTables.Add("FieldSample_v1")
            neededTables.Add("Files_v1")
            For i As Integer = edd.Tables.Count - 1 To 0 Step -1
                If Not neededTables.Contains(edd.Tables(i).TableName) Then
                    edd.Tables.Remove(edd.Tables(i))
                End If
            Next
        End Sub

        ''' <summary>
        ''' Doubles each single quote so the value can sit inside a quoted DataTable filter literal.
        ''' For example, O'Neil becomes O''Neil, and Nothing or DBNull become an empty string.
        ''' </summary>
        Private Shared Function EscapeFilterValue(ByVal value As Object) As String
            Return Convert.ToString(value).Replace("'", "''")
        End Function

        '###################################################
        '# IFormatInfoGeo Wizard
        '# IFormatInfoGeo - Interface - Implementation
        '###################################################

        Public Shared Sub Handler_GridWithClassification_BeforeCellActivate(e As Infragistics.Win.UltraWinGrid.CancelableCellEventArgs, ByRef proxy As SyreRa.EDGE.Data.DataTableProxyMulti)
            ' Runs before a grid cell gains focus. On the location or depth column it records the
            ' column and the row's current location and depth for AfterCellUpdate. On the
            ' classifications column it blocks direct editing and opens the geo wizard instead.
            Dim column As DataColumn = proxy.GetColumnEdd(e.Cell.Column)
            Dim masterRow As DataRow = proxy.GetEddMasterRow(proxy.GetProxyRow(e.Cell))

            If column IsNot Nothing Then

                ' The location column is identified through the format's location key, while the
                ' stored location value on the depth branch is read through FIELD_LocationColKey.
                If column.ColumnName.ToLower = proxy.GetFormat().FormatInfo.GetLocationColKey().ToLower Then

                    WIZARD_Column = column
                    WIZARD_Location = masterRow(proxy.GetFormat().FormatInfo.GetLocationColKey())
                    WIZARD_Depth = masterRow(FIELD_Geo_Depth)
                    Return

                ElseIf column.ColumnName.ToLower = FIELD_Geo_Depth.ToLower Then

                    WIZARD_Column = column
                    WIZARD_Location = masterRow(SyreRa.EDGE.FormatInfoEQEDD.FIELD_LocationColKey)
                    WIZARD_Depth = masterRow(FIELD_Geo_Depth)
                    Return

                ElseIf column.ColumnName.ToLower = FIELD_Geo_Classifications.ToLower Then

                    ' Cancelling the activation keeps the user from typing into the classification
                    ' cell; its value only changes through the wizard.
                    e.Cancel = True

                    ' A starting depth is required before a classification can be built. Without
                    ' it the user only sees a message.
                    If masterRow(FIELD_Geo_Depth) Is DBNull.Value Then
                        Message.Show((My.Resources.msg_DepthRequired), Message.Type.Information, My.Resources.Title_StartingDepthRequired, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxDefaultButton.Button1)
                    ElseIf OptionsEdge.GetInstance().EnableGeoWizard Then
                        ' The wizard is used only when the EnableGeoWizard option is on, and it
                        ' receives the singleton format info.
                        Dim wizard As New GeoWizard(masterRow, proxy.GetFormat(), GetInstance())
                        If wizard.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                            masterRow(column) = wizard.GetDescription()
                        End If
                        ' The rows are refreshed whether the wizard returned OK or not. The
                        ' description is written to the master row only on OK.
                        proxy.RefreshRows()
                        wizard.Dispose()
                        wizard = Nothing
                    End If

                End If
            End If
        End Sub

        ''' <summary>
        ''' Runs after a grid cell value changes. When the changed column is the one recorded at
        ''' activation, the new value is copied onto every lithology and lithology-component row
        ''' that still holds the recorded location and depth.
        ''' </summary>
        Public Shared Sub Handler_GridWithClassification_AfterCellUpdate(e As Infragistics.Win.UltraWinGrid.CellEventArgs, ByRef proxy As SyreRa.EDGE.Data.DataTableProxyMulti)
            Dim column As DataColumn = proxy.GetColumnEdd(e.Cell.Column)
            Dim masterRow As DataRow = proxy.GetEddMasterRow(proxy.GetProxyRow(e.Cell))
            If column Is Nothing Then Return

            ' Column names are lowercased before the Select Case, so the Case labels match only if
            ' the key constants are lowercase.
            Select Case column.ColumnName.ToLower
                Case SyreRa.EDGE.FormatInfoEQEDD.FIELD_LocationColKey, FIELD_Geo_Depth
                    ' Reference equality means that only an edit to the exact column recorded at
                    ' activation is propagated.
                    If column Is WIZARD_Column AndAlso WIZARD_Column IsNot Nothing Then
                        Dim lithColumnName As String = WIZARD_Column.ColumnName
                        Dim valueToApply As Object = e.Cell.Value
                        ' The filter uses the values captured before the edit. For example, a
                        ' depth changed from 5 to 6 at location MW-1 updates rows matching MW-1
                        ' and 5 to depth 6.
                        Dim filter As String = String.Format("{0} = '{1}' AND {2} = '{3}'", SyreRa.EDGE.FormatInfoEQEDD.FIELD_LocationColKey, EscapeFilterValue(WIZARD_Location), FIELD_Geo_Depth, EscapeFilterValue(WIZARD_Depth))
                        Dim lithRows() As DataRow
                        Dim lithRow As DataRow
                        ' The lithology rows are updated first, then the component rows matched by
                        ' the same old location and depth.
                        lithRows = proxy.GetFormat().Edd.Tables(TABLE_Geo_Lithology).Select(filter)
                        For Each lithRow In lithRows
                            lithRow.Item(lithColumnName) = valueToApply
                        Next


                        Dim lithCompFilter As String = String.Format("{0} = '{1}' AND {2} = '{3}'", SyreRa.EDGE.FormatInfoEQEDD.FIELD_LocationColKey, EscapeFilterValue(WIZARD_Location), FIELD_Geo_Depth, EscapeFilterValue(WIZARD_Depth))
                        Dim lithCompRows() As DataRow = proxy.GetFormat().Edd.Tables(TABLE_Geo_LithologyComponent).Select(lithCompFilter)
                        For Each lithCompRow As DataRow In lithCompRows
                            ' The value is written under FIELD_Geo_Depth when the recorded column
                            ' is the depth column, and under the recorded column's own name
                            ' otherwise.
                            If lithColumnName.ToLower = FIELD_Geo_Depth.ToLower Then
                                lithCompRow.Item(FIELD_Geo_Depth) = valueToApply
                            Else
                                lithCompRow.Item(lithColumnName) = valueToApply
                            End If
                        Next
                    End If
                Case Else
            End Select
        End Sub
#Region "Cust COC ID "
        ''' <summary>
        ''' Returns an empty string unless the EDD's custom handler is an EDGE_Handler. In that case
        ''' the handler creates the ID.
        ''' </summary>
        Public Function GenerateCOCId() As String Implements IFormatInfoCOCGeneration.GenerateCOCId
            Dim cocId As String = String.Empty
            ' The TypeOf test guarantees that the TryCast below succeeds.
            If TypeOf Format.Edd.CustomHandler Is Global.EDGE_Handler Then
                cocId = TryCast(Format.Edd.CustomHandler, Global.EDGE_Handler).CreateCOCId()

            End If
            Return cocId
        End Function
#End Region
    End Class


End Namespace
