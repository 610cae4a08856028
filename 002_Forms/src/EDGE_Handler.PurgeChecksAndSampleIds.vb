' Reacts to column changes on water-level/purge and drill-activity rows and supplies helpers that
' check or fill row values. The two column-change handlers route by lowercased column name to
' validation and calculation routines, and which volume calculation runs depends on the row's
' purge calculation method. The helpers check a data provider, copy units, set an update flag,
' back-fill sampler and weather values from other rows, build a geo sample code, and generate
' sys_sample_code values. The two sample-code generators share copyCounter, which sets their
' duplicate threshold. They also rename matching WaterLevel_Purge rows so that those rows keep
' pointing at the new code. Most helpers act only when IsLoading is false, IsEdge is true and the
' row is not a comment row.
Imports SyreRa.Common
Imports SyreRa.Common.Data
Imports SyreRa.Common.Windows
Imports SyreRa.EDP
Imports SyreRa.EDP.EDD
Imports SyreRa.EDGE.Extra.EDF
Imports SyreRa.EDGE.Extra.BaseForms
Imports SyreRa.EDGE.GenericForms
Imports Infragistics
Imports Infragistics.Win
Imports Infragistics.Win.UltraWinGrid

Partial Public Class EDGE_Handler
    Inherits SyreRa.EDP.EddCustomHandler

#Region "WaterLevelPurge"
    ''' <summary>
    ''' Columns not listed under a Case fall to Case Else and return without work. For sys_loc_code,
    ''' each Get...Check call runs before its matching check, so the check sees whatever the getter
    ''' set on the row.
    ''' </summary>
    Private Sub CheckWaterLevel_Purge(ByVal sender As Object, ByVal e As System.Data.DataColumnChangeEventArgs)

        Select Case e.Column.ColumnName.ToLower
            Case "sys_loc_code"
                EDGE_ERR13(e)
                EDGE_GetWellDepth(e)
                EDGE_ERR06(e)

                RetrieveLNAPLCasRn(e)

                GetHistoricalWaterLevelCheck(e)
                HistoricalWaterLevelCheck(e)
                GetHistoricalLNAPLCheck(e)
                HistoricalLNAPLCheck(e)
                WaterLevelScreenDepthCheck(e)

            Case "water_level_depth"
                ERR03(e)
                EDGE_CALC01(e)
                EDGE_CALC02(e)
                ' An empty purge method, or one containing "Well" (case-sensitive), selects the
                ' well-volume calculation. For example, "" or "Well Volume" runs EDGE_CALC03, and
                ' "Historical" skips it.
                If Len(Get_purgecalcmethod(e.Row).ToString) = 0 Or Get_purgecalcmethod(e.Row).ToString.Contains("Well") Then
                    EDGE_CALC03(e)
                End If
                HistoricalWaterLevelCheck(e)
                WaterLevelScreenDepthCheck(e)
                EDGE_WL_Warning(e)

            Case "lnapl_depth"
                EDGE_CALC01(e)
                EDGE_CALC02(e)
                If Len(Get_purgecalcmethod(e.Row).ToString) = 0 Or Get_purgecalcmethod(e.Row).ToString.Contains("Well") Then
                    EDGE_CALC03(e)
                End If
                HistoricalLNAPLCheck(e)
            Case "measured_depth_of_well", "dnapl_depth"
                EDGE_CALC01(e)
                EDGE_CALC02(e)
                If Len(Get_purgecalcmethod(e.Row).ToString) = 0 Or Get_purgecalcmethod(e.Row).ToString.Contains("Well") Then
                    EDGE_CALC03(e)
                End If

            Case "length_of_water_column", "depth_unit", "well_diameter", "diameter_unit", "purge_vol_unit"
                EDGE_CALC02(e)
                If Len(Get_purgecalcmethod(e.Row).ToString) = 0 Or Get_purgecalcmethod(e.Row).ToString.Contains("Well") Then
                    EDGE_CALC03(e)
                End If
            Case "vol_unit"
                ' vol_unit is first copied into purge_vol_unit, and then the tubing volume is
                ' recalculated.
                UpdateWaterLevelPurgeUnit(e)
                ' "Contains Well" implies a non-zero length, so this runs for any non-empty method
                ' except "historical" (any case). For example, "Tubing" runs it, while "" and
                ' "HISTORICAL" do not.
                If (Len(Get_purgecalcmethod(e.Row).ToString) <> 0 Or Get_purgecalcmethod(e.Row).ToString.Contains("Well")) AndAlso Get_purgecalcmethod(e.Row).ToString.ToLower <> "historical" Then
                    EDGE_CALC_TUBEVOL(e)
                End If
            Case "tubing_length", "tubing_diam", "tubing_diam_unit", "pump_vol", "flowcell_vol", "drop_tubing_diam", "drop_tubing_length"
                If (Len(Get_purgecalcmethod(e.Row).ToString) <> 0 Or Get_purgecalcmethod(e.Row).ToString.Contains("Well")) AndAlso Get_purgecalcmethod(e.Row).ToString.ToLower <> "historical" Then
                    EDGE_CALC_TUBEVOL(e)
                End If
            Case "well_volume", "well_volumes_to_purge"
                If Len(Get_purgecalcmethod(e.Row).ToString) = 0 Or Get_purgecalcmethod(e.Row).ToString.Contains("Well") Then
                    EDGE_CALC03(e)
                End If
            Case "measurement_time"

                ' Values of four characters or fewer are ignored. For example, "0930" triggers
                ' nothing, while "09:30" runs the checks.
                If Not e.Row.IsNull("measurement_time") Then
                    If e.Row.Item("measurement_time").ToString.Length > 4 Then
                        EDGE_ERR06(e)
                        getPrimaryorSecondaryPurge(e)
                        GetHistoricalWaterLevelCheck(e)
                        GetHistoricalLNAPLCheck(e)
                        ' The historical volume is recomputed only after
                        ' getPrimaryorSecondaryPurge has run for the row.
                        If Get_purgecalcmethod(e.Row).ToString.ToLower = "historical" Then
                            EDGE_CALC_DBVOL(e)
                        End If
                    End If
                End If
            Case "use_secondary_purge_criteria"
                getPrimaryorSecondaryPurge(e)
            Case "historical_reference_elev"
                ERR03(e)

            Case "fld_qualifier"
                EDGE_WL_Warning(e)



            ' When measurement_time is already set, only the flow data is refreshed. Otherwise the
            ' purge criteria and the historical volume are worked out first, and then the flow
            ' data.
            Case "start_reading_date"
                If Not e.Row.IsNull("measurement_time") Then
                    UpdateFlowData(e.Row)
                Else
                    getPrimaryorSecondaryPurge(e)
                    If Get_purgecalcmethod(e.Row).ToString.ToLower = "historical" Then
                        EDGE_CALC_DBVOL(e)
                    End If
                    UpdateFlowData(e.Row)
                End If

            ' This is a three-way choice: an empty or "Well" method gives well volume,
            ' "historical" gives the database volume, and any other method gives the tubing
            ' volume.
            Case "calc_vol_purge_method"
                If Len(Get_purgecalcmethod(e.Row).ToString) = 0 Or Get_purgecalcmethod(e.Row).ToString.Contains("Well") Then
                    EDGE_CALC03(e)
                Else
                    If Get_purgecalcmethod(e.Row).ToString.ToLower = "historical" Then
                        EDGE_CALC_DBVOL(e)
                    Else
                        EDGE_CALC_TUBEVOL(e)
                    End If
                End If
            Case Else
                Exit Sub
        End Select
    End Sub
#End Region


#Region "Drill Activity"
    ''' <summary>
    ''' Only a change to sys_loc_code does anything here; it fills in the drill event for the row.
    ''' </summary>
    Private Sub CheckDrillActivity(ByVal sender As Object, ByVal e As System.Data.DataColumnChangeEventArgs)
        Select Case e.Column.ColumnName.ToLower
            Case "sys_loc_code"
                EDGE_PopulateDrillEvent(e)
            Case Else
                Exit Sub
        End Select
    End Sub
#End Region

    ''' <summary>
    ''' A null value adds the Required error and a non-null one removes it, so each edit leaves the
    ''' flag matching the current value.
    ''' </summary>
    Private Sub ERR01(ByVal e As System.Data.DataColumnChangeEventArgs)
        If e.Row.IsNull(e.Column.ColumnName) Then
            AddError(e.Row, e.Column, ERR.GetErrors.Required)
        Else
            RemoveError(e.Row, e.Column, ERR.GetErrors.Required)
        End If

    End Sub

    ''' <summary>
    ''' The data_provider value is checked against sources in turn: the local DataProvider table,
    ''' then the cached rt_company table, then a database query. The first match clears the error.
    ''' The error is attached to e.Column, whichever column raised the event. A null provider clears
    ''' the error.
    ''' </summary>
    Private Sub ERR07(ByVal e As System.Data.DataColumnChangeEventArgs)
        If Not e.Row.IsNull("data_provider") Then
            Dim ColumnValue As String = e.Row("data_provider").ToString
            ' Single quotes are doubled so the value stays one literal. For example, AB'C becomes
            ' 'AB''C'.
            If DataProvider.Select(String.Format("data_provider='{0}'", ColumnValue.Replace("'", "''"))).Length > 0 Then
                RemoveError(e.Row, e.Column, ERR.GetErrors.doesNotExist)
                Exit Sub
            End If
            ' With no connection, a value not found in DataProvider is flagged at once, without
            ' reaching the cached table or the query.
            If Efd.package.Connection Is Nothing Then
                AddError(e.Row, e.Column, ERR.GetErrors.doesNotExist)
                Exit Sub
            End If

            If Efd.package.Tables("rt_company").Select(String.Format("company_code='{0}'", ColumnValue.Replace("'", "''"))).Length > 0 Then
                RemoveError(e.Row, e.Column, ERR.GetErrors.doesNotExist)
                Exit Sub
            End If

            ' A Nothing result from the query is treated as no matching company.
            If Efd.package.Connection.ExecuteScalar(String.Format("select company_code from rt_company where company_code='{0}'", ColumnValue.Replace("'", "''"))) Is Nothing Then
                AddError(e.Row, e.Column, ERR.GetErrors.doesNotExist)
            Else
                RemoveError(e.Row, e.Column, ERR.GetErrors.doesNotExist)
            End If

        Else
            RemoveError(e.Row, e.Column, ERR.GetErrors.doesNotExist)
        End If
    End Sub

    Private Sub UpdateWaterLevelPurgeUnit(ByVal e As System.Data.DataColumnChangeEventArgs)
        ' A null vol_unit leaves purge_vol_unit as it was.
        If Not IsLoading AndAlso IsEdge AndAlso Not IsCommentRow(e.Row) AndAlso e.Column.ToString.Equals("vol_unit") AndAlso Not e.Row.IsNull("vol_unit") Then
            e.Row("purge_vol_unit") = e.Row("vol_unit")
        End If
    End Sub

    Private Sub UpdateEdgeUpdateYN(ByVal e As System.Data.DataColumnChangeEventArgs)
        ' The flag is set to "Y" only on rows where it is already non-null, and not for edits to
        ' the flag itself or to the Errors and Line columns. Excluding edge_update_yn keeps the
        ' assignment below from marking again if it raises the same event.
        If Not IsLoading AndAlso IsEdge AndAlso Not IsCommentRow(e.Row) AndAlso Not e.Column.ToString.Equals("edge_update_yn") AndAlso _
            Not e.Row.IsNull("edge_update_yn") AndAlso Not e.Column.ToString.Equals("Errors") AndAlso Not e.Column.ToString.Equals("Line") Then
            e.Row("edge_update_yn") = "Y"
        End If
    End Sub

#Region "Update Sampler if null"
    ''' <summary>
    ''' An empty sampler is filled in only when sample_date parses as a date. The parsed date serves
    ''' only as that check.
    ''' </summary>
    Private Sub CopySampler(ByVal e As System.Data.DataColumnChangeEventArgs)
        Dim sampleDate As DateTime

        If Not IsLoading AndAlso IsEdge AndAlso Not IsCommentRow(e.Row) AndAlso _
            e.Row.RowState <> DataRowState.Detached AndAlso Not e.Row.IsNull("sample_date") AndAlso _
            e.Row.IsNull("sampler") AndAlso DateTime.TryParse(e.Row("sample_date").ToString, sampleDate) Then

            ' Len([sampler]) > 0 drops rows with a null or empty sampler. The result is sorted
            ' ascending on sample_date.
            Dim snrows() As DataRow = e.Row.Table.Select(String.Format("Len([sampler]) > 0"), "sample_date")

            Dim sn As DataRow
            For Each sn In snrows

                If Not IsCommentRow(sn) AndAlso Not sn.IsNull("sampler") Then
                    ' The sampler comes from the earliest-dated non-comment row that has one.
                    e.Row("sampler") = sn("sampler")
                    Exit For

                End If
            Next
        End If
    End Sub

#End Region


#Region "Update weather conditions if null"
    ''' <summary>
    ''' This runs only when all seven weather fields are null and PersistentWeatherData is on.
    ''' Values are taken from another row with the same calendar date.
    ''' </summary>
    Private Sub CopyWeatherConditions(ByVal e As System.Data.DataColumnChangeEventArgs)
        Dim sampleDate, rowSampleDate As DateTime

        If Not IsLoading AndAlso IsEdge AndAlso Not IsCommentRow(e.Row) AndAlso _
            e.Row.RowState <> DataRowState.Detached AndAlso Not e.Row.IsNull("sample_date") AndAlso _
            e.Row.IsNull("air_temp") AndAlso e.Row.IsNull("wind_direction") AndAlso e.Row.IsNull("wind_speed") AndAlso _
            e.Row.IsNull("precipitation") AndAlso e.Row.IsNull("cloud_cover") AndAlso e.Row.IsNull("humidity") AndAlso _
            e.Row.IsNull("pressure") AndAlso PersistentWeatherData AndAlso _
            DateTime.TryParse(e.Row("sample_date").ToString, sampleDate) Then

            ' The filter keeps rows that have at least one weather field filled.
            Dim snrows() As DataRow = e.Row.Table.Select("Len([air_temp]) > 0 " + _
                                                         "or Len([wind_direction]) > 0 or Len([wind_speed]) > 0 or " + _
                                                         "Len([precipitation]) > 0 or Len([cloud_cover]) > 0 or " + _
                                                         "Len([humidity]) > 0 or Len([pressure]) > 0")

            Dim sn As DataRow
            ' The loop runs backwards with no exit, so each match overwrites the one before. If
            ' rows 0 and 3 both match, row 3 is copied first and row 0's values are the ones that
            ' stay.
            For i As Integer = snrows.Count - 1 To 0 Step -1
                sn = snrows(i)

                ' Only the date part is compared, so 09:00 and 15:30 on the same day match. The
                ' row being edited is skipped.
                If Not e.Row Is sn AndAlso DateTime.TryParse(snrows(i)("sample_date").ToString, rowSampleDate) AndAlso _
                    sampleDate.Date = rowSampleDate.Date Then
                    e.Row("air_temp") = snrows(i)("air_temp")
                    e.Row("wind_direction") = snrows(i)("wind_direction")
                    e.Row("wind_speed") = snrows(i)("wind_speed")
                    e.Row("precipitation") = snrows(i)("precipitation")
                    e.Row("cloud_cover") = snrows(i)("cloud_cover")
                    e.Row("humidity") = snrows(i)("humidity")
                    e.Row("pressure") = snrows(i)("pressure")
                    ' AcceptChanges sets the row to Unchanged and commits every pending change on
                    ' it, including the copied weather values.
                    e.Row.AcceptChanges()
                End If
            Next

        End If
    End Sub

#End Region


#Region "Customizations for Sample name populated value inserted instead of blank in GEO_SAMPLE_CODE"
    ''' <summary>
    ''' Builds geo_sample_code as sys_loc_code + "-" + sample_name; for example, "MW-1" and "S1"
    ''' give "MW-1-S1". If either part is empty, geo_sample_code is left alone. Unlike the other
    ''' helpers, it does not check IsLoading or IsEdge.
    ''' </summary>
    Private Sub GeoSampleCode_LocSampleName(ByVal e As System.Data.DataColumnChangeEventArgs)
        Dim locCode, sampleName, UserGeoSampleCode As String
        Dim CommentRow As Boolean
        locCode = Nothing
        sampleName = Nothing
        UserGeoSampleCode = Nothing
        CommentRow = False

        'check the Comment flag
        If Not String.IsNullOrEmpty(e.Row.Item("sys_loc_code").ToString) Then
            locCode = CType(e.Row.Item("sys_loc_code"), String)
            ' IndexOf returning 0 means sys_loc_code starts with the first character of
            ' CommentIndicator.
            If locCode.IndexOf(Efd.CommentIndicator(0)) = 0 Then
                CommentRow = True
            End If
        End If

        If CommentRow = False Then  ' loc_name is not a comment, so process this column as normal
            If Not String.IsNullOrEmpty(e.Row.Item("sample_name").ToString) Then
                sampleName = CType(e.Row.Item("sample_name"), String)
            End If
            If Not String.IsNullOrEmpty(locCode) AndAlso Not String.IsNullOrEmpty(sampleName) Then
                UserGeoSampleCode = locCode + "-" + sampleName
                e.Row.Item("geo_sample_code") = UserGeoSampleCode
            End If
        End If
    End Sub
#End Region


#Region "Custom Code for GEO_SAMPLE_CODE copy"

    ''' <summary>
    ''' Asks _customSampleCodeObject for a code. The call's result, converted to Boolean, must be
    ''' true and customSysCode must be non-empty before anything changes.
    ''' </summary>
    Private Sub EDGE_CustomSampleId(ByVal e As System.Data.DataColumnChangeEventArgs, ByVal adder As Integer)
        If Not IsLoading AndAlso IsEdge AndAlso _customSampleCodeObject IsNot Nothing Then
            Try
                Dim dr As DataRow = e.Row
                Dim isSysCodeEmpty As Boolean = String.IsNullOrEmpty(dr("sys_sample_code").ToString)
                Dim oldSysCode As String = String.Empty
                If (Not isSysCodeEmpty) Then
                    oldSysCode = dr("sys_sample_code").ToString
                End If
                Dim customSysCode As String = e.Row("sys_sample_code").ToString
                If CBool(_customSampleCodeObject.GetCustomSysSampleCode(e.Row, e.Column.ColumnName, customSysCode)) AndAlso Not String.IsNullOrEmpty(customSysCode) Then
                    ' Rows with an empty EDGE_rowID go through a duplicate check and rename the
                    ' matching purge rows. Rows that have an EDGE_rowID take the code directly.
                    If String.IsNullOrEmpty(dr("EDGE_rowID").ToString) Then
                        Dim sysCodeExist As String = String.Format("sys_sample_code='{0}'", customSysCode.Replace("'", "''"))
                        ' The count takes in every row in the same-named Efd table holding the
                        ' code. With copyCounter 0, one existing holder is allowed (1 < 2); with
                        ' copyCounter 1, none is allowed (0 < 1).
                        Dim count As Double = Efd.Tables.Item(e.Row.Table.TableName).Select(sysCodeExist).Count
                        If (count < (2 - copyCounter)) Then
                            dr("sys_sample_code") = customSysCode
                            Dim sysLoc As String = dr("sys_loc_code").ToString

                            ' normalType is put into the filter without escaping. The loop does
                            ' not exit, so the last matching normal row at the location sets
                            ' parent_sample_code. If the sample type needs no parent, the field is
                            ' cleared.
                            For Each normalRow As DataRow In dr.Table.Select(String.Format("sample_type_code = '{0}' and sys_loc_code='{1}'", normalType, sysLoc.Replace("'", "''")))
                                If Not normalRow.Equals(e.Row) AndAlso normalRow.Item("sys_sample_code") IsNot DBNull.Value Then
                                    If Not e.Row.IsNull("sample_type_code") AndAlso ParentSampleCodeRequired(e.Row.Item("sample_type_code")) Then
                                        dr("parent_sample_code") = normalRow("sys_sample_code")
                                    Else
                                        dr("parent_sample_code") = DBNull.Value
                                    End If
                                End If

                            Next

                            Dim genBio As DataRow()
                            ' WaterLevel_Purge rows at this location that still hold the old code
                            ' are moved to the new code. When the old code was empty, this matches
                            ' rows whose code is an empty string.
                            genBio = WaterLevel_Purge.Select(String.Format("sys_loc_code = '{0}' and sys_sample_code = '{1}'", dr("sys_loc_code").ToString().Replace("'", "''"), oldSysCode.Replace("'", "''")))
                            For Each normalRow As DataRow In genBio
                                normalRow.Item("sys_sample_code") = customSysCode

                            Next
                        Else
                            ' Each collision flips copyCounter between 0 and 1, which moves the
                            ' next call's threshold between 2 and 1. EDGE_Loc shares this counter.
                            If copyCounter = 0 Then
                                copyCounter = 1
                            Else
                                copyCounter = 0
                            End If

                            ' The suffix comes from FieldSample_v1's row count, whatever table the
                            ' row is in. For example, with 7 rows the code becomes "X-8".
                            dr("sys_sample_code") = customSysCode + "-" + (FieldSample_v1.Rows.Count + 1).ToString
                        End If

                    Else

                        ' Rows with an EDGE_rowID get the code without a duplicate check and
                        ' without renaming WaterLevel_Purge rows, but their parent code is still
                        ' recalculated.
                        dr("sys_sample_code") = customSysCode
                        Dim sysLoc As String = dr("sys_loc_code").ToString

                        For Each normalRow As DataRow In dr.Table.Select(String.Format("sample_type_code = '{0}' and sys_loc_code='{1}'", normalType, sysLoc.Replace("'", "''")))
                            If Not normalRow.Equals(e.Row) AndAlso normalRow.Item("sys_sample_code") IsNot DBNull.Value Then
                                If Not e.Row.IsNull("sample_type_code") AndAlso ParentSampleCodeRequired(e.Row.Item("sample_type_code")) Then
                                    dr("parent_sample_code") = normalRow("sys_sample_code")
                                Else
                                    dr("parent_sample_code") = DBNull.Value
                                End If
                            End If

                        Next
                    End If
                End If

                dr = Nothing
            Catch exe As Exception
            End Try
        End If


    End Sub

    ''' <summary>
    ''' Generates sys_sample_code from sys_loc_code, following the same steps as
    ''' EDGE_CustomSampleId. It runs only when schemaSPM is "REPLACE" (any case) or the current code
    ''' is not in SampleSPM_v1. It also pushes the row's sample date onto the renamed purge rows.
    ''' </summary>
    Private Sub EDGE_Loc(ByVal e As System.Data.DataColumnChangeEventArgs, ByVal adder As Integer)
        Dim dr As DataRow = e.Row
        If Not IsLoading AndAlso IsEdge Then
            Dim isSysCodeEmpty As Boolean = String.IsNullOrEmpty(dr("sys_sample_code").ToString)
            Dim oldSysCode As String = String.Empty
            If (Not isSysCodeEmpty) Then
                oldSysCode = dr("sys_sample_code").ToString
            End If
            ' An empty current code is looked up as '' in SampleSPM_v1.
            Dim sampleExists As Boolean = Efd.Tables.Item("SampleSPM_v1").Select(String.Format("sys_sample_code='{0}'", oldSysCode.Replace("'", "''"))).Length > 0
            If schemaSPM.ToUpper = "REPLACE" OrElse Not sampleExists Then
                Dim locSysCode As String = String.Empty
                Dim sampleDate As DateTime = DateTime.MinValue
                ' An empty or unparsable sample_date leaves DateTime.MinValue in place. That value
                ' tells the purge-row loop to keep each row's own date.
                If dr("sample_date").ToString.Length > 0 AndAlso Not DateTime.TryParse(dr("sample_date").ToString, sampleDate) Then
                    sampleDate = DateTime.MinValue
                End If

                ' An empty sys_loc_code leaves the row unchanged.
                If dr("sys_loc_code").ToString.Length > 0 Then
                    locSysCode = String.Format("{0}", dr("sys_loc_code").ToString)
                    If String.IsNullOrEmpty(dr("EDGE_rowID").ToString) Then
                        Dim sysCodeExist As String = String.Format("sys_sample_code='{0}'", locSysCode.Replace("'", "''"))
                        Dim count As Double = Efd.Tables.Item(e.Row.Table.TableName).Select(sysCodeExist).Count
                        ' For example, with copyCounter 0 and one row already holding "MW-1", the
                        ' count is 1, which is below 2, so the row takes "MW-1". A second existing
                        ' holder gives a suffixed code instead.
                        If (count < (2 - copyCounter)) Then
                            dr("sys_sample_code") = locSysCode
                            Dim sysLoc As String = dr("sys_loc_code").ToString

                            For Each normalRow As DataRow In dr.Table.Select(String.Format("sample_type_code = '{0}' and sys_loc_code='{1}'", normalType, sysLoc.Replace("'", "''")))
                                If Not normalRow.Equals(e.Row) AndAlso normalRow.Item("sys_sample_code") IsNot DBNull.Value Then
                                    If Not e.Row.IsNull("sample_type_code") AndAlso ParentSampleCodeRequired(e.Row.Item("sample_type_code")) Then
                                        dr("parent_sample_code") = normalRow("sys_sample_code")
                                    Else
                                        dr("parent_sample_code") = DBNull.Value
                                    End If
                                End If

                            Next

                            Dim genBio As DataRow()
                            genBio = WaterLevel_Purge.Select(String.Format("sys_loc_code = '{0}' and sys_sample_code = '{1}'", dr("sys_loc_code").ToString().Replace("'", "''"), oldSysCode.Replace("'", "''")))
                            For Each normalRow As DataRow In genBio
                                normalRow.Item("sys_sample_code") = locSysCode
                                ' Only a date that parsed is copied to the purge rows.
                                If sampleDate <> DateTime.MinValue Then
                                    normalRow.Item("sample_date") = sampleDate
                                End If
                            Next
                        Else
                            If copyCounter = 0 Then
                                copyCounter = 1
                            Else
                                copyCounter = 0
                            End If

                            ' For example, location "MW-1" colliding while FieldSample_v1 has 4
                            ' rows gives "MW-1-5".
                            dr("sys_sample_code") = locSysCode + "-" + (FieldSample_v1.Rows.Count + 1).ToString
                        End If

                    Else

                        ' Rows with an EDGE_rowID take the location code directly, with no
                        ' duplicate check and no purge-row rename.
                        dr("sys_sample_code") = locSysCode
                        Dim sysLoc As String = dr("sys_loc_code").ToString

                        For Each normalRow As DataRow In dr.Table.Select(String.Format("sample_type_code = '{0}' and sys_loc_code='{1}'", normalType, sysLoc.Replace("'", "''")))
                            If Not normalRow.Equals(e.Row) AndAlso normalRow.Item("sys_sample_code") IsNot DBNull.Value Then
                                If Not e.Row.IsNull("sample_type_code") AndAlso ParentSampleCodeRequired(e.Row.Item("sample_type_code")) Then
                                    dr("parent_sample_code") = normalRow("sys_sample_code")
                                Else
                                    dr("parent_sample_code") = DBNull.Value
                                End If
                            End If

                        Next
                    End If
                End If

                dr = Nothing
            End If
        End If
    End Sub


#End Region


End Class
