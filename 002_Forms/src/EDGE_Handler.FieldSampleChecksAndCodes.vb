' Reacts to column changes on field sample rows and keeps related data in step. It copies sample
' fields into a matching lithology row, recomputes percent recovery, and rebuilds sample codes
' according to the active schema. It also runs per-column checks and defaults, generates
' chain-of-custody records and sets or clears a date-range error. The event handlers do nothing
' while efd.CustomHandler is Nothing. UpdateSampleLithologyRecord relies on two shared fields:
' updatingLithology as a re-entry guard and currentUpdatingLithologyRow as a cached target row.
' Code generation is steered by the schemaID, schemaSPM, geoSchemaId and filtered_id fields.
#Region "Imports"

Imports System.Data.SqlClient
Imports System.Data.OleDb
Imports SyreRa.EDP
Imports SyreRa.EDD.EDDDataEnums
Imports SyreRa.EDGE.BaseForms
Imports SyreRa.EDGE.GenericForms
Imports SyreRa.EDGE.GIS
Imports SyreRa.EDP.EDD
Imports SyreRa.EDP.EDDScript
Imports SyreRa.EDP.EDDScript.BaseLib
Imports SyreRa.EDGE.DDTImport

#End Region

Partial Public Class EDGE_Handler
    Inherits EddCustomHandler

#Region "Declarations"


#End Region

    ''' <summary>
    ''' Copies the sample code, matrix, depths and sampling method of a sample row into the
    ''' lithology row with the same sys_loc_code and sys_sample_code. The changed column takes
    ''' e.ProposedValue, so the copy carries the pending edit even if the row does not hold it yet.
    ''' The other four values are read from the row as it stands.
    ''' </summary>
    Private Sub UpdateSampleLithologyRecord(ByVal e As System.Data.DataColumnChangeEventArgs)
        ' Skips the whole update while loading, outside Edge, during a nested call, or when the
        ' row lacks a sample or location code.
        If Not Me.IsLoading AndAlso Me.IsEdge AndAlso Not updatingLithology AndAlso Not e.Row.IsNull("sys_sample_code") AndAlso Not e.Row.IsNull("sys_loc_code") Then

            ' Stays set while the lithology row is written, so any call that reaches this method
            ' in the meantime returns at once at the guard above.
            updatingLithology = True

            Dim tSampleCode As Object = e.Row("sys_sample_code")
            Dim tSampleMatrix As Object = e.Row("sample_matrix_code")
            Dim tStartDepth As Object = e.Row("start_depth")
            Dim tEndDepth As Object = e.Row("end_depth")
            Dim tSampleMethod As Object = e.Row("sampling_method")

            ' Column names are compared in lower case, so "End_Depth" and "end_depth" take the
            ' same branch; any name not matched here falls to the start-depth branch.
            If e.Column.ColumnName.ToLower.Equals("sys_sample_code") Then
                tSampleCode = e.ProposedValue
            ElseIf e.Column.ColumnName.ToLower.Equals("sample_matrix_code") Then
                tSampleMatrix = e.ProposedValue
            ElseIf e.Column.ColumnName.ToLower.Equals("sampling_method") Then
                tSampleMethod = e.ProposedValue
            ElseIf e.Column.ColumnName.ToLower.Equals("end_depth") Then
                tEndDepth = e.ProposedValue
            Else
                tStartDepth = e.ProposedValue
            End If

            ' The cached row is reused unless it is missing, detached, from another table, or its
            ' location or sample code differs from this row's current values. The match uses the
            ' row's existing sys_sample_code, not the proposed one. For example, renaming S1 to S2
            ' still finds the lithology row cached under S1 and then writes S2 into it.
            If (currentUpdatingLithologyRow Is Nothing OrElse currentUpdatingLithologyRow.RowState = DataRowState.Detached _
                OrElse Not currentUpdatingLithologyRow.Table.TableName.Equals(Me.Lithology_field_geo.TableName) _
                OrElse Not e.Row("sys_loc_code").ToString.Equals(currentUpdatingLithologyRow("sys_loc_code").ToString) _
                OrElse Not e.Row("sys_sample_code").ToString.Equals(currentUpdatingLithologyRow("sys_sample_code").ToString)) Then
                ' Get the lithology row to be updated

                Dim tRowsToUpdate As DataRow() = Me.Lithology_field_geo.Select("sys_loc_code = '" & e.Row("sys_loc_code").ToString.Replace("'", "''") & "' and sys_sample_code = '" & e.Row("sys_sample_code").ToString.Replace("'", "''") & "'")
                ' Single quotes in the codes were doubled for the filter expression. When several
                ' lithology rows match, the last one returned is used; with none, nothing is
                ' written below.
                If tRowsToUpdate.Length > 0 Then
                    currentUpdatingLithologyRow = tRowsToUpdate(tRowsToUpdate.Length - 1)
                Else
                    currentUpdatingLithologyRow = Nothing
                End If
            End If

            ' Update the row
            If Not currentUpdatingLithologyRow Is Nothing Then
                ' Field names differ between the tables: start_depth goes to sample_depth and
                ' end_depth to sample_end_depth.
                currentUpdatingLithologyRow("sys_sample_code") = tSampleCode
                currentUpdatingLithologyRow("sample_depth") = tStartDepth
                currentUpdatingLithologyRow("sample_end_depth") = tEndDepth
                currentUpdatingLithologyRow("sample_matrix_code") = tSampleMatrix
                currentUpdatingLithologyRow("sampling_method") = tSampleMethod
            End If
            ' Cleared only on this normal path, so later column changes can sync again.
            updatingLithology = False
        End If
    End Sub

    ''' <summary>
    ''' Applies a new sample code to every row of the given table that matches a DataTable.Select
    ''' filter, and optionally stamps sample_date. The caller must build searchString with quotes
    ''' already escaped. A Nothing or empty sampleDateString leaves sample_date untouched.
    ''' </summary>
    Private Sub listRowstoUpdates(ByVal tableName As DataTable, ByVal searchString As String, ByVal newSampleCode As String, Optional ByVal sampleDateString As String = Nothing)
        Dim rows() As DataRow = tableName.Select(searchString)

        For Each row In rows
            row("sys_sample_code") = newSampleCode

            If Not String.IsNullOrEmpty(sampleDateString) Then
                row("sample_date") = sampleDateString
            End If

        Next

    End Sub

    ' Combines geoSampleCode
    Private Sub CheckGeoSample(ByVal sender As Object, ByVal e As System.Data.DataColumnChangeEventArgs)

        ' Acts only when geoSchemaId equals "EDGE_LocSampleName" exactly; this comparison is
        ' case-sensitive, unlike the lowered schemaID checks further down.
        If Not Me.efd.CustomHandler Is Nothing Then
            Select Case e.Column.ColumnName.ToLower

                Case "sample_name"

                    If geoSchemaId = "EDGE_LocSampleName" Then
                        GeoSampleCode_LocSampleName(e)
                    End If
                    Exit Sub

                Case "sys_loc_code"

                    If geoSchemaId = "EDGE_LocSampleName" Then
                        GeoSampleCode_LocSampleName(e)
                    End If
                    Exit Sub

                ' A change to any of the three interval values recomputes percent_recovery from
                ' the row's current values.
                Case "sample_top", "sample_bottom", "recovery_length"

                    If geoSchemaId = "EDGE_LocSampleName" Then
                        CalculateRecoveryLenth(e.Row)
                    End If
                    Exit Sub

                Case Else

                    Exit Sub

            End Select

        End If

    End Sub

    'Calculate recovery_length

    Private Sub CalculateRecoveryLenth(ByVal row As DataRow)
        Dim tSampleTop As Decimal
        Dim tSampleBottom As Decimal
        Dim tRecLength As Decimal

        ' Each value must be non-null and parse as Decimal from its ToString text, or
        ' percent_recovery is left alone. Bottom above top is not rejected: top 6, bottom 2 and
        ' recovery 3 give 3 / (2 - 6) * 100 = -75.
        If Not row.IsNull("sample_top") AndAlso Decimal.TryParse(row("sample_top").ToString, tSampleTop) AndAlso _
            Not row.IsNull("sample_bottom") AndAlso Decimal.TryParse(row("sample_bottom").ToString, tSampleBottom) AndAlso _
            Not row.IsNull("recovery_length") AndAlso Decimal.TryParse(row("recovery_length").ToString, tRecLength) AndAlso _
            tSampleBottom <> tSampleTop Then
            ' Example: top 2, bottom 6 and recovery 3 give 3 / (6 - 2) * 100 = 75. Equal top and
            ' bottom give no interval, so percent_recovery keeps its previous value.
            row("percent_recovery") = (tRecLength / (tSampleBottom - tSampleTop)) * 100
        End If

    End Sub

    ''' <summary>
    ''' Only a change to spm_sample_id triggers generation of chain-of-custody records for the
    ''' edited row; other columns are ignored.
    ''' </summary>
    Private Sub COCAutoSelect(ByVal sender As Object, ByVal e As System.Data.DataColumnChangeEventArgs)

        If Not Me.Efd.CustomHandler Is Nothing Then
            Select Case e.Column.ColumnName.ToLower

                Case "spm_sample_id"

                    SyreRa.EDGE.Extra.COC.COCHelpers.GenerateCOCRecordsForSample(Me.Efd, e.Row, True)

            End Select
        End If

    End Sub
    ''' <summary>
    ''' Records the outcome of the shared SPM date check as a DateRangeError on sample_date: it is
    ''' removed on success and added on failure. When performSpmDateCheck is off, any error already
    ''' on the row stays as it is.
    ''' </summary>
    Private Sub SPMDateCheck(ByVal dataRow As DataRow)

        If Me.performSpmDateCheck Then

            If SyreRa.EDGE.Extra.CusomHandler.CustomHandler.SPMDateCheck(Me.Efd, dataRow) Then
                Me.RemoveError(dataRow, dataRow.Table.Columns("sample_date"), EddErrors.DateRangeError)
            Else
                Me.AddError(dataRow, dataRow.Table.Columns("sample_date"), EddErrors.DateRangeError)
            End If

        End If

    End Sub

    ''' <summary>
    ''' Runs checks, copies and defaults for the edited column of a field sample row. Each column
    ''' maps to a fixed set of calls, and several columns share a call, for example CompositeCheck
    ''' and EDGE_PopulateProject.
    ''' </summary>
    Private Sub CheckFieldSample_v1(ByVal sender As Object, ByVal e As System.Data.DataColumnChangeEventArgs)

        If Not Me.efd.CustomHandler Is Nothing Then

            Select Case e.Column.ColumnName.ToLower

                Case "parent_sample_code"
                    ERR21(e)

                ' The sampler and weather conditions are copied and the defaults are applied
                ' before the date-range check runs on the row.
                Case "sample_date"
                    CopySampler(e)
                    CopyWeatherConditions(e)

                    'Defaults
                    EDGE_FieldSampleDefault(e)

                    SPMDateCheck(e.Row)

                ' Both checks run on every edit, but the equipment update runs only for
                ' interactive edits in Edge.
                Case "sample_type_code"
                    ERR19(e)
                    ERR21(e)

                    If Me.IsEdge AndAlso Not Me.IsLoading Then
                        UpdateSampleEquipment(e)
                    End If

                Case "sample_matrix_code"

                Case "sys_loc_code"
                    ERR19(e)
                    EDGE_PopulateProject(e)
                ' The depth check runs before the unit-required check; a depth_unit change runs
                ' only the unit check.
                Case "start_depth", "end_depth"

                    CheckDepthValues(e.Row)
                    UnitRequired(e.Row)

                Case "depth_unit"

                    UnitRequired(e.Row)

                Case "composite_yn"
                    CompositeCheck(e)

                Case "task_code"

                    EDGE_PopulateProject(e)

                ' newly added on 05/08/2014

                Case "filtered_screened", "filter_type"

                    FilteredCheck(e)

                ' Sample start and end date changes go through the same composite check as
                ' composite_yn.
                Case "sample_start_date", "sample_end_date"

                    CompositeCheck(e)


            End Select

        End If

    End Sub

    ''' <summary>
    ''' Rebuilds the facility date-time value when start_date or its 24-hour column changes, only
    ''' for interactive edits in Edge. Both column names make the same call with argument 0.
    ''' </summary>
    Private Sub TaskCodeGeneration(ByVal sender As Object, ByVal e As System.Data.DataColumnChangeEventArgs)

        If Not Me.efd.CustomHandler Is Nothing Then

            Select Case e.Column.ColumnName.ToLower

                Case "start_date"

                    If Not IsLoading AndAlso Me.IsEdge Then
                        EDGE_FacDateTime(e, 0)
                    End If
                    Exit Sub

                Case "start_date(24hr)"

                    If Not IsLoading AndAlso Me.IsEdge Then
                        EDGE_FacDateTime(e, 0)
                    End If
                    Exit Sub

                Case Else

                    Exit Sub

            End Select

        End If

    End Sub

    ''' <summary>
    ''' Generates sys_sample_code from other columns, choosing the builder by schemaID and the
    ''' edited column. Nothing runs when generation is disabled by the pDisableSampleCodeGeneration
    ''' flag or when schemaSPM is "DISABLE", compared in any case.
    ''' </summary>
    Private Sub SampleCodeGeneration(ByVal sender As Object, ByVal e As System.Data.DataColumnChangeEventArgs)

        If Not Me.efd.CustomHandler Is Nothing Then
            If pDisableSampleCodeGeneration Then Exit Sub
            If schemaSPM.ToUpper = "DISABLE" Then Exit Sub

            ' Under the custom schema, an edit to any column except sys_sample_code can trigger
            ' generation, so edits to the code itself never start it here.
            If schemaID.ToLower = "edge_customsamplecode" AndAlso Not e.Column.ColumnName.ToLower.Equals("sys_sample_code") Then

                ' The code is regenerated when schemaSPM is "REPLACE", when the current code is
                ' empty, or when SampleSPM_v1 has no row with that code. For example, a code "A-1"
                ' that already exists in SampleSPM_v1 is kept unless schemaSPM is "REPLACE".
                If schemaSPM.ToUpper = "REPLACE" OrElse String.IsNullOrEmpty(e.Row("sys_sample_code").ToString) OrElse Efd.Tables.Item("SampleSPM_v1").Select(String.Format("sys_sample_code='{0}'", e.Row("sys_sample_code").ToString.Replace("'", "''"))).Length = 0 Then
                    EDGE_CustomSampleId(e, 0)
                End If

            Else

                ' Each schema lists the columns that rebuild its code; a schema missing from a
                ' column's branch ignores edits to that column.
                Select Case e.Column.ColumnName.ToLower

                    Case "sample_date"

                        ' edge_ifmatrixso_loccountsdepthedepth is absent here, so date edits do
                        ' not rebuild its codes.
                        If schemaID.ToLower = "edge_loc" Then
                            EDGE_Loc(e, 0)
                        ElseIf schemaID.ToLower = "edge_locdate" Then
                            EDGE_LocDate(e, 0)
                        ElseIf schemaID.ToLower = "edge_locdatedepth" Then
                            EDGE_LocDateDepth(e, 0)
                        ElseIf schemaID.ToLower = "edge_locsdepthedepthdate" Then
                            EDGE_LocSDepthEDepthDate(e, 0)
                        ElseIf schemaID.ToLower = "edge_locdatematrixdepth" Then
                            EDGE_LocDateMatrixDepth(e, 0)
                        ElseIf schemaID.ToLower = "edge_locdatematrixdepth_type" Then
                            EDGE_LocDateMatrixDepth_Type(e, 0)
                        ElseIf schemaID.ToLower = "edge_locdatematrixdepth_type2" Then
                            EDGE_LocDateMatrixDepth_Type2(e, 0)
                        ElseIf schemaID.ToLower = "edge_locmatrixdatetype" Then
                            EDGE_LocMatrixDateType(e, 0)
                        ElseIf schemaID.ToLower = "edge_faclocmatrixdatedepth" Then
                            EDGE_FacLocMatrixDateDepth(e, 0)
                        ElseIf schemaID.ToLower = "edge_locdatetimedepth_mn" Then
                            EDGE_LocDateTimeDepth_MN(e)
                        ElseIf schemaID.ToLower = "edge_locdatetimedepth_mn2" Then
                            EDGE_LocDateTimeDepth_MN2(e)
                        ElseIf schemaID.ToLower = "edge_faclocdate" Then
                            EDGE_FacLocDate(e, 0)
                        ElseIf schemaID.ToLower = "EDGE_MatrixDateTimeSampler".ToLower Then
                            EDGE_MatrixDateTimeSampler(e, 0)
                        End If

                    ' The two _type schemas pass 1 here where other branches pass 0;
                    ' edge_locmatrixdatetype still passes 0.
                    Case "sample_type_code"

                        If schemaID.ToLower = "edge_locdatematrixdepth_type" Then
                            EDGE_LocDateMatrixDepth_Type(e, 1)
                        ElseIf schemaID.ToLower = "edge_locdatematrixdepth_type2" Then
                            EDGE_LocDateMatrixDepth_Type2(e, 1)
                        ElseIf schemaID.ToLower = "edge_locmatrixdatetype" Then
                            EDGE_LocMatrixDateType(e, 0)
                        ElseIf schemaID.ToLower = "edge_locdatetimedepth_mn" Then
                            EDGE_LocDateTimeDepth_MN(e)
                        ElseIf schemaID.ToLower = "edge_locdatetimedepth_mn2" Then
                            EDGE_LocDateTimeDepth_MN2(e)
                        ElseIf schemaID.ToLower = "edge_faclocmatrixdatedepth" Then
                            EDGE_FacLocMatrixDateDepth(e, 0)
                        ElseIf schemaID.ToLower = "EDGE_MatrixDateTimeSampler".ToLower Then
                            EDGE_MatrixDateTimeSampler(e, 0)
                        End If

                    Case "sys_loc_code"

                        If schemaID.ToLower = "edge_locdate" Then
                            EDGE_LocDate(e, 0)
                        ElseIf schemaID.ToLower = "edge_locdatematrixdepth_type" Then
                            EDGE_LocDateMatrixDepth_Type(e, 0)
                        ElseIf schemaID.ToLower = "edge_locdatematrixdepth_type2" Then
                            EDGE_LocDateMatrixDepth_Type2(e, 0)
                        ElseIf schemaID.ToLower = "edge_locmatrixdatetype" Then
                            EDGE_LocMatrixDateType(e, 0)
                        ElseIf schemaID.ToLower = "edge_locdatematrixdepth" Then
                            EDGE_LocDateMatrixDepth(e, 0)
                        ElseIf schemaID.ToLower = "edge_faclocmatrixdatedepth" Then
                            EDGE_FacLocMatrixDateDepth(e, 0)
                        ElseIf schemaID.ToLower = "edge_locdatedepth" Then
                            EDGE_LocDateDepth(e, 0)
                        ElseIf schemaID.ToLower = "edge_locsdepthedepthdate" Then
                            EDGE_LocSDepthEDepthDate(e, 0)
                        ElseIf schemaID.ToLower = "edge_locdatetimedepth_mn" Then
                            EDGE_LocDateTimeDepth_MN(e)
                        ElseIf schemaID.ToLower = "edge_locdatetimedepth_mn2" Then
                            EDGE_LocDateTimeDepth_MN2(e)
                        ElseIf schemaID.ToLower = "edge_ifmatrixso_loccountsdepthedepth" Then
                            EDGE_ifMatrixSO_LocCountSDepthEDepth(e)
                        ElseIf schemaID.ToLower = "edge_faclocdate" Then
                            EDGE_FacLocDate(e, 0)
                        ElseIf schemaID.ToLower = "EDGE_MatrixDateTimeSampler".ToLower Then
                            EDGE_MatrixDateTimeSampler(e, 0)

                        End If

                    ' Gated by the filtered_id field rather than the value just entered, and it
                    ' applies only when that field is "y" in any case.
                    Case "filtered_screened"

                        If filtered_id.ToLower = "y" Then

                            If schemaID.ToLower = "edge_locdatematrixdepth_type" Then
                                EDGE_LocDateMatrixDepth_Type(e, 0)
                            ElseIf schemaID.ToLower = "edge_locdatematrixdepth_type2" Then
                                EDGE_LocDateMatrixDepth_Type2(e, 0)
                            ElseIf schemaID.ToLower = "edge_locmatrixdatetype" Then
                                EDGE_LocMatrixDateType(e, 0)
                            ElseIf schemaID.ToLower = "edge_locdatematrixdepth" Then
                                EDGE_LocDateMatrixDepth(e, 0)
                            ElseIf schemaID.ToLower = "edge_faclocmatrixdatedepth" Then
                                EDGE_FacLocMatrixDateDepth(e, 0)
                            ElseIf schemaID.ToLower = "edge_ifmatrixso_loccountsdepthedepth" Then
                                EDGE_ifMatrixSO_LocCountSDepthEDepth(e)
                            ElseIf schemaID.ToLower = "EDGE_MatrixDateTimeSampler".ToLower Then
                                EDGE_MatrixDateTimeSampler(e, 0)

                            End If

                        End If

                    Case "sample_matrix_code"

                        If schemaID.ToLower = "edge_locdatematrixdepth_type" Then
                            EDGE_LocDateMatrixDepth_Type(e, 0)
                        ElseIf schemaID.ToLower = "edge_locdatematrixdepth_type2" Then
                            EDGE_LocDateMatrixDepth_Type2(e, 0)
                        ElseIf schemaID.ToLower = "edge_locmatrixdatetype" Then
                            EDGE_LocMatrixDateType(e, 0)
                        ElseIf schemaID.ToLower = "edge_locdatematrixdepth" Then
                            EDGE_LocDateMatrixDepth(e, 0)
                        ElseIf schemaID.ToLower = "edge_faclocmatrixdatedepth" Then
                            EDGE_FacLocMatrixDateDepth(e, 0)
                        ElseIf schemaID.ToLower = "edge_ifmatrixso_loccountsdepthedepth" Then
                            EDGE_ifMatrixSO_LocCountSDepthEDepth(e)
                        ElseIf schemaID.ToLower = "EDGE_MatrixDateTimeSampler".ToLower Then
                            EDGE_MatrixDateTimeSampler(e, 0)

                        End If

                    ' edge_locdate, edge_faclocdate, edge_locmatrixdatetype and the sampler schema
                    ' do not react to start depth.
                    Case "start_depth"

                        If schemaID.ToLower = "edge_locdatematrixdepth_type" Then
                            EDGE_LocDateMatrixDepth_Type(e, 0)
                        ElseIf schemaID.ToLower = "edge_locdatematrixdepth_type2" Then
                            EDGE_LocDateMatrixDepth_Type2(e, 0)
                        ElseIf schemaID.ToLower = "edge_locdatedepth" Then
                            EDGE_LocDateDepth(e, 0)
                        ElseIf schemaID.ToLower = "edge_locsdepthedepthdate" Then
                            EDGE_LocSDepthEDepthDate(e, 0)
                        ElseIf schemaID.ToLower = "edge_locdatematrixdepth" Then
                            EDGE_LocDateMatrixDepth(e, 0)
                        ElseIf schemaID.ToLower = "edge_faclocmatrixdatedepth" Then
                            EDGE_FacLocMatrixDateDepth(e, 0)
                        ElseIf schemaID.ToLower = "edge_locdatetimedepth_mn" Then
                            EDGE_LocDateTimeDepth_MN(e)
                        ElseIf schemaID.ToLower = "edge_locdatetimedepth_mn2" Then
                            EDGE_LocDateTimeDepth_MN2(e)
                        ElseIf schemaID.ToLower = "edge_ifmatrixso_loccountsdepthedepth" Then
                            EDGE_ifMatrixSO_LocCountSDepthEDepth(e)
                        End If

                    ' End depth rebuilds the code for only these three schemas.
                    Case "end_depth"

                        If schemaID.ToLower = "edge_faclocmatrixdatedepth" Then
                            EDGE_FacLocMatrixDateDepth(e, 0)
                        ElseIf schemaID.ToLower = "edge_ifmatrixso_loccountsdepthedepth" Then
                            EDGE_ifMatrixSO_LocCountSDepthEDepth(e)
                        ElseIf schemaID.ToLower = "edge_locdatetimedepth_mn2" Then
                            EDGE_LocDateTimeDepth_MN2(e)
                        End If

                    ' A depth unit change matters only for edge_ifmatrixso_loccountsdepthedepth.
                    Case "depth_unit"

                        If schemaID.ToLower = "edge_ifmatrixso_loccountsdepthedepth" Then
                            EDGE_ifMatrixSO_LocCountSDepthEDepth(e)
                        End If

                    ' Only edge_locdatetimedepth_mn2 reacts to the medium column.
                    Case "medium"

                        If schemaID.ToLower = "edge_locdatetimedepth_mn2" Then
                            EDGE_LocDateTimeDepth_MN2(e)
                        End If

                    ' Only the sampler schema rebuilds its code when the sampler changes.
                    Case "sampler"

                        If schemaID.ToLower = "EDGE_MatrixDateTimeSampler".ToLower Then
                            EDGE_MatrixDateTimeSampler(e, 0)

                        End If

                    ' Edits to any other column leave the sample code unchanged.
                    Case Else

                        Exit Sub

                End Select

            End If

        End If

    End Sub

End Class
