' Validates and fills in EDD tables as users edit them. Each handler reacts to a DataTable
' column-change event, switches on the lowercased column name and dispatches to error checks,
' calculations or auto-fill routines. Errors stay in step with the data because AddError and
' RemoveError are paired on the same row, column and error code, so a check that passes clears
' what an earlier failure raised. The ignoreFieldResultChecks flag and IsLoading gate the heavier
' field-result work, and "Y" settings on the handler choose between advanced action levels and the
' simpler checks. Purge-volume totals are recomputed both before and after a row's location or
' parameter changes, so the group a row leaves and the group it joins are each updated.
Imports SyreRa.EDP
Imports SyreRa.Common
Imports log4net
Imports SyreRa.EDGE.Extra.ValidationSpace
Imports SyreRa.EDGE.Extra.CusomHandler
Imports SyreRa.EDGE.BaseForms.EdgeUtil

Partial Public Class EDGE_Handler
    Inherits SyreRa.EDP.EddCustomHandler

    ''' <summary>
    ''' Flags both depth columns when the end depth is below the start depth, and clears that error
    ''' from both otherwise. The check runs only when the StartEndDepth setting is "Y" in any letter
    ''' case; when it is not, existing errors are left as they were.
    ''' </summary>
    Private Sub CheckDepthValues(ByVal dataRow As DataRow)
        Dim startDepth As Decimal
        Dim endDepth As Decimal
        If Me.StartEndDepth.ToUpper = "Y" Then
            ' Both values must parse as Decimal for an error to be raised. For example, start 10
            ' and end 5 adds the error, while start 10 and end 10, or start 10 with a blank or
            ' non-numeric end, falls to the Else branch and removes it.
            If Decimal.TryParse(dataRow("start_depth").ToString(), startDepth) AndAlso Decimal.TryParse(dataRow("end_depth").ToString(), endDepth) AndAlso endDepth < startDepth Then
                AddError(dataRow, dataRow.Table.Columns("end_depth"), EddErrors.EndDepthGreaterThanOrEqualToStartDepth)
                AddError(dataRow, dataRow.Table.Columns("start_depth"), EddErrors.EndDepthGreaterThanOrEqualToStartDepth)
            Else
                RemoveError(dataRow, dataRow.Table.Columns("end_depth"), EddErrors.EndDepthGreaterThanOrEqualToStartDepth)
                RemoveError(dataRow, dataRow.Table.Columns("start_depth"), EddErrors.EndDepthGreaterThanOrEqualToStartDepth)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Itterates through all of our measurement_equipment and blanks out our equipment information if it is a blanking or calibration sample type.
    ''' </summary>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub UpdateSampleEquipment(ByVal e As System.Data.DataColumnChangeEventArgs)
        ' Equipment is cleared only when the new value is non-empty and its lowercase form is not
        ' in equipmentPersistenceSampleTypes. The list entries must therefore be lowercase to match.
        If Not [String].IsNullOrEmpty(e.Row(e.Column).ToString()) AndAlso Not Me.equipmentPersistenceSampleTypes.Contains(e.Row(e.Column).ToString().ToLower()) Then
            ' Equipment rows are linked to this row when their EDGE_parent_rowID matches its
            ' EDGE_rowID, so a row without an ID, or a data set without the measurement_equipment
            ' table, is skipped.
            If e.Row.Table.DataSet.Tables.Contains("measurement_equipment") AndAlso Not [String].IsNullOrEmpty(e.Row("EDGE_rowID").ToString()) Then
                Dim myRows As DataRow() = e.Row.Table.DataSet.Tables("measurement_equipment").[Select]([String].Format("EDGE_parent_rowID = '{0}'", e.Row("EDGE_rowID").ToString()))
                For i As Integer = 0 To myRows.Length - 1
                    'set all of our equipment info to null
                    Dim dataRow As DataRow = myRows(i)
                    For Each dc As DataColumn In dataRow.Table.Columns
                        ' Every column whose name begins with equipment_code is blanked, so any
                        ' suffixed variants of that column are cleared along with the base one.
                        If dc.ColumnName.StartsWith("equipment_code") Then
                            dataRow(dc.ColumnName) = System.DBNull.Value
                        End If
                    Next
                Next
            End If
        End If
    End Sub

    ''' <summary>
    ''' Forces the 'depth_unit' field to be filled if there's a 'start_depth' or an 'end_depth'
    ''' </summary>
    ''' <param name="dataRow"></param>
    ''' <remarks></remarks>
    Private Sub UnitRequired(ByVal dataRow As DataRow)
        ' The unit is required as soon as either depth holds any text, and not otherwise. For
        ' example, start 3 with no unit adds the error, and clearing both depths removes it even
        ' when the unit is still blank.
        If Not [String].IsNullOrEmpty(dataRow("start_depth").ToString()) OrElse Not [String].IsNullOrEmpty(dataRow("end_depth").ToString()) Then
            If [String].IsNullOrEmpty(dataRow("depth_unit").ToString()) Then
                AddError(dataRow, dataRow.Table.Columns("depth_unit"), EddErrors.ColumnValueRequired)
            Else
                RemoveError(dataRow, dataRow.Table.Columns("depth_unit"), EddErrors.ColumnValueRequired)
            End If
        Else
            RemoveError(dataRow, dataRow.Table.Columns("depth_unit"), EddErrors.ColumnValueRequired)
        End If

    End Sub

    ''' <summary>
    ''' Looks up the remapped cas_rn for VOL_PURGE once and keeps it in _volPurge. In VB, a String
    ''' compared with = Nothing is also equal to an empty string, so an empty lookup result is
    ''' fetched again on the next read.
    ''' </summary>
    Public ReadOnly Property VOL_PURGE() As String
        Get
            If _volPurge = Nothing Then
                _volPurge = GetCachedRemapInternal("cas_rn", "VOL_PURGE", "edge_alert_purge", Efd.Package)
            End If

            Return _volPurge
        End Get
    End Property

    ''' <summary>
    ''' Uses the same caching as VOL_PURGE, for the ELAPSED_TIME remap held in _ElaspsedTime.
    ''' </summary>
    Public ReadOnly Property Elasped_Time() As String
        Get
            If _ElaspsedTime = Nothing Then
                _ElaspsedTime = GetCachedRemapInternal("cas_rn", "ELAPSED_TIME", "edge_alert_purge", Efd.Package)
            End If

            Return _ElaspsedTime
        End Get
    End Property

    ''' <summary>
    ''' Routes each field-result column change to its checks and calculations. It returns at once
    ''' while ignoreFieldResultChecks is set, which is how the re-assignment loop below avoids
    ''' re-entering this handler.
    ''' </summary>
    Private Sub CheckFieldResults_v1(ByVal sender As Object, ByVal e As DataColumnChangeEventArgs)
        If ignoreFieldResultChecks Then
            Return
        End If

        Select Case e.Column.ColumnName.ToLower()
            Case "detect_flag"
                EDGE_ERR05(e)
            Case "qualifier"
                EDGE_ERR05(e)
            Case "quantitation_limit"
                EDGE_ERR05(e)
            Case "remark"
                EDGE_ERR00(e)
            Case "result_value"
                EDGE_ERR00(e)
                EDGE_ERR05(e)
                UpdateVolumnPurgeTotal(e)
                ' The {VOL} and {TITRATOR} tokens resolve to cas_rn values, and a result on either
                ' parameter triggers the alkalinity calculation.
                Dim vol As String = GetALKCasrn("{VOL}")
                Dim titrator As String = GetALKCasrn("{TITRATOR}")
                ' Or, unlike OrElse, evaluates both comparisons. A null cas_rn skips both
                ' calculations below.
                If Not e.Row.IsNull("cas_rn") AndAlso (e.Row("cas_rn") = vol Or e.Row("cas_rn") = titrator) Then
                    EDGE_Alk_Calc(e)
                End If
                If Not e.Row.IsNull("cas_rn") AndAlso e.Row("cas_rn") = Me.VOL_PURGE Then
                    EDGE_Flow_Calc(e)
                End If
                ' With advanced action levels on, action-level evaluation takes the place of ERR01
                ' and ERR09, and stabilization is applied only during interactive EDGE editing,
                ' not during a load.
                If Me.useAdvanceActionLevels.ToLower().Equals("y") Then
                    EDGE_ActionLevel(e)
                    If (IsEdge AndAlso Not IsLoading) Then
                        ' for normal processing
                        Dim myStart As Integer = System.Environment.TickCount

                        Dim facilityCode As String = Nothing
                        ' The facility code stays Nothing unless UseFacilityCode is "Y", and is
                        ' passed on as is.
                        If Me.UseFacilityCode.ToUpper.Equals("Y") Then
                            facilityCode = GetFacilityCode()
                        End If

                        Dim rows As List(Of DataRow) = ApplyStabilization(Me, e.Row, Me.Efd, primaryorsecondary, facilityCode)

                        Dim myEnd As Integer = System.Environment.TickCount


                        ' Each row returned by stabilization is assigned its own result_value, so
                        ' the row setter raises column change events and other listeners
                        ' re-evaluate that row's errors. With the flag set, this handler ignores
                        ' those events instead of applying stabilization again for each row.
                        Me.ignoreFieldResultChecks = True
                        'force the error clean up.
                        For Each row As DataRow In rows
                            row("result_value") = row("result_value")
                        Next

                        Me.ignoreFieldResultChecks = False
                    End If
                Else
                    EDGE_ERR01(e)
                    EDGE_ERR09(e)
                End If
            ' A unit or matrix change affects only action-level evaluation, so it reruns that
            ' check or ERR01 but none of the result calculations.
            Case "result_unit", "sample_matrix_code"
                If Me.useAdvanceActionLevels.ToLower().Equals("y") Then
                    EDGE_ActionLevel(e)
                Else
                    EDGE_ERR01(e)
                End If
            ' The flow calculation depends on the result date, so a date change on a VOL_PURGE row
            ' recalculates it.
            Case "result_date"
                If Not e.Row.IsNull("cas_rn") AndAlso e.Row("cas_rn") = Me.VOL_PURGE Then
                    EDGE_Flow_Calc(e)
                End If
            ' A change of location or parameter moves the row between purge groups. This call
            ' totals the group that the row's current values select.
            Case "sys_loc_code", "cas_rn"
                UpdateVolumnPurgeTotal(e)
        End Select


    End Sub

    ''' <summary>
    ''' Reruns stabilization for one location, passing the facility code only when UseFacilityCode
    ''' is "Y".
    ''' </summary>
    Private Sub RefreshStabilizationChecks(ByVal sys_loc_code As String)
        Dim facilityCode As String = Nothing
        If Me.UseFacilityCode.ToUpper = "Y" Then
            facilityCode = GetFacilityCode()
        End If
        CustomHandler.RereshStabilization(Me, Me.Efd, facilityCode, sys_loc_code, primaryorsecondary, False)
    End Sub

    ''' <summary>
    ''' Passes straight through to CustomHandler.ApplyStabilization. CheckFieldResults_v1 re-assigns
    ''' the returned rows to refresh their errors.
    ''' </summary>
    Private Function ApplyStabilization(ByVal handler As EddCustomHandler, ByVal changeRow As DataRow, ByVal formatDefinition As EddFormatDefinition, ByVal primaryOrSecondaryValue As String, ByVal facilityCode As String) As List(Of DataRow)
        Return CustomHandler.ApplyStabilization(handler, changeRow, formatDefinition, primaryOrSecondaryValue, facilityCode)
    End Function

    ''' <summary>
    ''' Applies stabilization once for each distinct parameter, using that parameter's latest field
    ''' result. It does nothing outside EDGE, when there are no field results, or when advanced
    ''' action levels are off.
    ''' </summary>
    Private Sub RefreshChecks(ByVal table As EddTable)
        If IsEdge AndAlso FieldResults_v1.Rows.Count > 0 AndAlso Me.useAdvanceActionLevels.ToLower().Equals("y") Then
            Dim facilityCode As String = Nothing
            If Me.UseFacilityCode.ToUpper = "Y" Then
                facilityCode = GetFacilityCode()
            End If
            Dim casRnList As New List(Of String)
            Dim view As DataView = New DataView(FieldResults_v1)
            ' Sorting by result_date descending makes the first row seen for each cas_rn its most
            ' recent one. Later rows for the same cas_rn are skipped by the list check, and rows
            ' with a null cas_rn are never used.
            view.Sort = "result_date DESC"
            For Each rowView As DataRowView In view
                If Not rowView.Row.IsNull("cas_rn") AndAlso Not casRnList.Contains(rowView("cas_rn").ToString()) Then
                    casRnList.Add(rowView("cas_rn").ToString())
                    CustomHandler.ApplyStabilization(Me, rowView.Row, Me.Efd, primaryorsecondary, facilityCode)
                End If
            Next
        End If
    End Sub

    ''' <summary>
    '''  When the purge result is changed for a given cas_rn and sys_loc_code, the purge volume would be calculated at given sys_loc_code
    ''' </summary>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub UpdateVolumnPurgeTotal(ByVal e As DataColumnChangeEventArgs)
        Dim cas_rn As String = GetCachedRemapInternal("cas_rn", "VOL_PURGE", "edge_alert_purge", Efd.Package)
        Dim dataRow As DataRow = e.Row
        Try
            ' Only rows that have a location and sit on the purge parameter named by
            ' purgeSchemaField, compared case-insensitively, take part. Single quotes in the
            ' location are doubled so the Select filter stays valid.
            If Not dataRow.IsNull("sys_loc_code") AndAlso Not dataRow.IsNull("cas_rn") _
                AndAlso dataRow("cas_rn").ToString().ToUpper().Equals(purgeSchemaField.ToUpper()) Then

                Dim expression As String = "sys_loc_code = '" + dataRow("sys_loc_code").ToString().Replace("'", "''") + "' and cas_rn = '" + purgeSchemaField + "'"
                Dim rows As DataRow() = dataRow.Table.[Select](expression)
                ' Select finds a row by its stored values, so a row whose change is not stored yet
                ' is added to the group it joins here.
                If Array.IndexOf(rows, dataRow) < 0 Then rows = rows.Concat({dataRow}).ToArray()
                ' The total is the sum of the numeric result_value entries in the location's purge
                ' group. For example, if the group holds 2.5 and 1.5 and a row with 3 joins, the
                ' after-change call gives 7.0. If that row later moves away, the before-change
                ' call leaves it out and writes 4.0 to the old location.
                If rows.Length > 0 Then
                    Dim purgeTotal As Double = 0
                    Dim tmpTotal As Double = 0
                    For Each gwlrow As DataRow In rows
                        ' Blank or non-numeric purge results are left out rather than counted as
                        ' zero. For example, results 2.5, blank and 1.5 give a total of 4.0. Before
                        ' a change is stored, the changed row is left out of the group it leaves.
                        If (gwlrow IsNot dataRow OrElse Object.Equals(gwlrow(e.Column), e.ProposedValue)) AndAlso Not gwlrow.IsNull("result_value") AndAlso Double.TryParse(gwlrow("result_value"), tmpTotal) Then
                            purgeTotal += tmpTotal
                        End If
                    Next

                    ' Every WaterLevel_Purge row for the location receives the same total, and a
                    ' location with no such rows is left alone.
                    Dim dataRows As DataRow() = e.Row.Table.DataSet.Tables("WaterLevel_Purge").[Select]("sys_loc_code = '" + dataRow("sys_loc_code").ToString().Replace("'", "''") + "'")
                    For Each wlrow As DataRow In dataRows
                        wlrow("purge_vol") = purgeTotal
                    Next
                End If
            End If
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Before a row's location or parameter changes, the purge total of the group it leaves is
    ''' computed again without it.
    ''' </summary>
    Private Sub CheckFieldResults_v1_before_value_change(ByVal sender As Object, ByVal e As DataColumnChangeEventArgs)
        ' While a proposed value is not yet stored, the row's current location and parameter still
        ' select the old group. The ProposedValue comparison in UpdateVolumnPurgeTotal then
        ' excludes this row from that group.
        If ignoreFieldResultChecks Then
            Return
        End If

        Select Case e.Column.ColumnName.ToLower()
            Case "sys_loc_code", "cas_rn"
                UpdateVolumnPurgeTotal(e)
        End Select
    End Sub

    ''' <summary>
    ''' Dispatches location edits. data_provider has its own empty case, so it takes no action and
    ''' matches no other branch.
    ''' </summary>
    Private Sub CheckLocation_v1(ByVal sender As Object, ByVal e As DataColumnChangeEventArgs)
        Select Case e.Column.ColumnName.ToLower()
            Case "datum_start_date", "datum_value", "datum_unit", "step_or_linear", "datum_collection_method_code", "datum_desc"
                ERR27(e)
            Case "data_provider"
            Case "loc_type"
                ' The loc type and date check applies to loc_type, start_date and loc_desc, but
                ' only when the location schema is EDGE_LOCTYPEDATE, compared case-insensitively.
                If Me.locationSchemaID.ToUpper() = "EDGE_LOCTYPEDATE" Then
                    EDGE_LocTypeDate(e)
                End If
            Case "start_date"
                If Me.locationSchemaID.ToUpper() = "EDGE_LOCTYPEDATE" Then
                    EDGE_LocTypeDate(e)
                End If
            Case "loc_desc"
                If Me.locationSchemaID.ToUpper() = "EDGE_LOCTYPEDATE" Then
                    EDGE_LocTypeDate(e)
                End If
            Case "total_depth"
                UpdateAccumulatedSedimentMeasurementFromLocation(e)
            ' Changing a location's purge criteria reruns stabilization for that location, but
            ' only during interactive EDGE editing and only when the row has a sys_loc_code.
            Case "alert_purge_criteria"
                If IsEdge Then
                    If Not IsLoading Then
                        If Not e.Row.IsNull("sys_loc_code") Then
                            RefreshStabilizationChecks(e.Row("sys_loc_code").ToString())
                        End If
                    End If
                End If
        End Select
    End Sub

    Private Sub CheckLocation_v1a(ByVal sender As Object, ByVal e As DataColumnChangeEventArgs)
        ' Values are compared as text, so DBNull and an empty string count as equal and a change
        ' between them does not mark the row. Any other difference does.
        If Not e.ProposedValue.ToString.Equals(e.Row(e.Column).ToString) Then
            UpdateEdgeUpdateYN(e)
        End If
    End Sub

    Private Sub CheckLocationParameter_v1(ByVal sender As Object, ByVal e As DataColumnChangeEventArgs)
        Select Case e.Column.ColumnName.ToLower()
            Case "sys_loc_code"
                ' An empty equipmentActivityType turns off all three data-logger steps when a
                ' location is set.
                If Me.equipmentActivityType.Length > 0 Then
                    GetHistoricalDatalogger(e)
                    PopulateDataLoggerInSession(e)
                    GenerateTestNameSchema(e)
                End If
            Case "parameter_value"
                LoggerInstalledChecks(e)
        End Select
    End Sub

    Private Sub CheckWell_v1(ByVal sender As Object, ByVal e As DataColumnChangeEventArgs)
        Select Case e.Column.ColumnName.ToLower
            Case "datum_start_date", "datum_value", "datum_unit", "step_or_linear", "datum_collection_method_code", "datum_desc"
                ERR27(e)
        End Select
    End Sub

    ''' <summary>
    ''' Unlike CheckLocation_v1a, every equipment column change marks the row, whether or not the
    ''' value differs.
    ''' </summary>
    Private Sub CheckEquipment_v1(ByVal sender As Object, ByVal e As DataColumnChangeEventArgs)
        UpdateEdgeUpdateYN(e)
    End Sub

    Private Sub AutoPopulateParamUnitAndParamCode(ByVal sender As Object, ByVal e As DataColumnChangeEventArgs)
        Dim dataRow As DataRow = e.Row
        If e.Column.ColumnName.ToLower.Equals("param_code") Then
            If Me.Efd.Package.Tables.Contains("rt_facility_param_type") Then
                For Each afRow As DataRow In Me.Efd.Package.Tables("rt_facility_param_type").Rows
                    ' The first reference row with the same param_code sets param_unit to its
                    ' standard_unit. With no match, or no reference table, the unit is left
                    ' unchanged.
                    If dataRow("param_code").Equals(afRow("param_code")) Then
                        dataRow("param_unit") = afRow("standard_unit")
                        Exit For
                    End If
                Next
            End If
        End If
    End Sub


    ''' <summary>
    ''' Checks cell_constant against 4.5 to 5.5. Here and in the calibration handlers below, the
    ''' limits are fixed per column and go to CheckRangeField as strings.
    ''' </summary>
    Private Sub CheckYSIPreTripCalib_SpCond(ByVal sender As Object, ByVal e As DataColumnChangeEventArgs)
        Select Case e.Column.ColumnName.ToLower()
            Case "cell_constant"
                CheckRangeField(e, "cell_constant", "4.5", "5.5")
        End Select

    End Sub

    ''' <summary>
    ''' A temp change recalculates ORP only outside a load, while orp_offset is range-checked from
    ''' -100 to 100 at any time.
    ''' </summary>
    Private Sub CheckYSIPreTripCalib_ORP(ByVal sender As Object, ByVal e As DataColumnChangeEventArgs)
        Select Case e.Column.ColumnName.ToLower()
            Case "temp"
                If Not Me.IsLoading Then
                    GetCalibrationORP(e)
                End If
            Case "orp_offset"
                CheckRangeField(e, "orp_offset", "-100", "100")
        End Select
    End Sub

    Private Sub CheckYSIPreTripCalib_PH(ByVal sender As Object, ByVal e As DataColumnChangeEventArgs)
        Select Case e.Column.ColumnName.ToLower()
            Case "temp"
                If Not Me.IsLoading Then
                    GetCalibrationPH(e)
                End If
            Case "span"
                CheckRangeField(e, "span", "165", "180")
            Case "mv"
                If Not Me.IsLoading Then
                    GetCalibrationSpanPH(e)
                End If
                ' The allowed mv range depends on buffer_ph: 4 gives 127 to 227, 7 gives -50 to
                ' 50, and 10 gives -227 to -127. A blank or any other buffer value leaves mv
                ' unchecked.
                Dim bufferVaule As Object
                bufferVaule = e.Row("buffer_ph")
                If (Not IsDBNull(bufferVaule) AndAlso bufferVaule = "4") Then
                    CheckRangeField(e, "mv", "127", "227")
                ElseIf (Not IsDBNull(bufferVaule) AndAlso bufferVaule = "7") Then
                    CheckRangeField(e, "mv", "-50", "50")
                ElseIf (Not IsDBNull(bufferVaule) AndAlso bufferVaule = "10") Then
                    CheckRangeField(e, "mv", "-227", "-127")
                End If
        End Select
    End Sub

    Private Sub CheckEquip_Calibration(ByVal sender As Object, ByVal e As DataColumnChangeEventArgs)
        Select Case e.Column.ColumnName.ToLower()
            Case "calibration_value"
                EDGE_CalibrationCalc(e)
        End Select
    End Sub

    Private Sub CheckYSIPreTripCalib_DO(ByVal sender As Object, ByVal e As DataColumnChangeEventArgs)
        Select Case e.Column.ColumnName.ToLower()
            Case "docharge"
                CheckRangeField(e, "docharge", "25", "75")
            Case "dogain"
                CheckRangeField(e, "dogain", "0.7", "1.5")
        End Select
    End Sub

    Private Sub CheckYSIPreTripCalib_Temp(ByVal sender As Object, ByVal e As DataColumnChangeEventArgs)
        Dim nistTemp As Double = 0
        Dim minYsiTemp As Double = 0
        Dim maxYsiTemp As Double = 0
        ' The YSI temperature must lie within 1.5 of the NIST temperature; for example, NIST 20
        ' gives limits of 18.5 and 21.5. A blank or non-numeric nist_temp skips the check.
        If e.Row("nist_temp") IsNot DBNull.Value Then
            If Decimal.TryParse(e.Row("nist_temp"), nistTemp) Then

                minYsiTemp = nistTemp - 1.5
                maxYsiTemp = nistTemp + 1.5
                Select Case e.Column.ColumnName.ToLower()
                    Case "ysi_temp"
                        CheckRangeField(e, "ysi_temp", minYsiTemp.ToString(), maxYsiTemp.ToString())
                    ' A nist_temp change checks ysi_temp, not nist_temp, against limits taken from
                    ' the row's nist_temp.
                    Case "nist_temp" 'Probably shouldn't ever be able to change nist.
                        CheckRangeField(e, "ysi_temp", minYsiTemp.ToString(), maxYsiTemp.ToString())
                End Select
            End If
        End If
    End Sub

    ''' <summary>
    ''' The Field column, compared in lowercase, picks which check applies. A temp change
    ''' recalculates pH or ORP, a buffer change recalculates only pH, and every branch is skipped
    ''' while loading. After a recalculation or a reading or standard edit, the percent-pass check
    ''' runs only when reading has a value.
    ''' </summary>
    Private Sub CheckOp_Check_PH_ORP_COND(ByVal sender As Object, ByVal e As DataColumnChangeEventArgs)
        Select Case e.Column.ColumnName.ToLower()
            Case "temp"
                If e.Row("Field").ToString.ToLower = "ph" AndAlso Not Me.IsLoading Then
                    GetOpPH(e)
                    If e.Row("reading").ToString.Length > 0 Then
                        GetOpRangePercentPass(e, "ph", "reading", "standard")
                    End If
                End If
                If e.Row("Field").ToString.ToLower = "orp" AndAlso Not Me.IsLoading Then
                    GetOpORP(e)
                    If e.Row("reading").ToString.Length > 0 Then
                        GetOpRangePercentPass(e, "orp", "reading", "standard")
                    End If
                End If
            Case "buffer"
                If e.Row("Field").ToString.ToLower = "ph" AndAlso Not Me.IsLoading Then
                    GetOpPH(e)
                    If e.Row("reading").ToString.Length > 0 Then
                        GetOpRangePercentPass(e, "ph", "reading", "standard")
                    End If
                End If
            Case "reading"
                If e.Row("Field").ToString.ToLower = "ph" AndAlso Not Me.IsLoading Then
                    If e.Row("reading").ToString.Length > 0 Then
                        GetOpRangePercentPass(e, "ph", "reading", "standard")
                    End If
                End If
                If e.Row("Field").ToString.ToLower = "orp" AndAlso Not Me.IsLoading Then
                    If e.Row("reading").ToString.Length > 0 Then
                        GetOpRangePercentPass(e, "orp", "reading", "standard")
                    End If
                End If
                If e.Row("Field").ToString.ToLower = "sp cond" AndAlso Not Me.IsLoading Then
                    If e.Row("reading").ToString.Length > 0 Then
                        GetOpRangePercentPass(e, "sp cond", "reading", "standard")
                    End If
                End If
            Case "standard"
                If e.Row("Field").ToString.ToLower = "ph" AndAlso Not Me.IsLoading Then
                    If e.Row("reading").ToString.Length > 0 Then
                        GetOpRangePercentPass(e, "ph", "reading", "standard")
                    End If
                End If
                If e.Row("Field").ToString.ToLower = "orp" AndAlso Not Me.IsLoading Then
                    If e.Row("reading").ToString.Length > 0 Then
                        GetOpRangePercentPass(e, "orp", "reading", "standard")
                    End If
                End If
                If e.Row("Field").ToString.ToLower = "sp cond" AndAlso Not Me.IsLoading Then
                    If e.Row("reading").ToString.Length > 0 Then
                        GetOpRangePercentPass(e, "sp cond", "reading", "standard")
                    End If
                End If

        End Select
    End Sub

    ''' <summary>
    ''' A temperature or pressure change recalculates DO unless loading. The percent-pass check
    ''' below runs even during a load whenever saturation_value has a value.
    ''' </summary>
    Private Sub CheckOp_Check_DO(ByVal sender As Object, ByVal e As DataColumnChangeEventArgs)
        Select Case e.Column.ColumnName.ToLower()
            Case "temp", "atmos_pressure"
                If Not Me.IsLoading Then
                    GetOpDO(e)
                End If
                If e.Row("saturation_value").ToString.Length > 0 Then
                    GetOpRangePercentPass(e, "do", "Saturation_Value", "Known_Saturation")
                End If
            Case "saturation_value"
                If e.Row("saturation_value").ToString.Length > 0 Then
                    GetOpRangePercentPass(e, "do", "Saturation_Value", "Known_Saturation")
                End If
        End Select
    End Sub

    Private Sub CheckMeasurement_equipment(ByVal sender As Object, ByVal e As DataColumnChangeEventArgs)
        Select Case e.Column.ColumnName.ToLower
            Case "multiparameter_id"
                UpdateopcheckdateValue(e)
            Case "sys_loc_code"
                DataLoggerPresent(e)

        End Select

    End Sub

    ''' <summary>
    ''' Both reading and standard must be non-blank before the percent-pass check runs, whichever of
    ''' them changed.
    ''' </summary>
    Private Sub CheckOp_Check_Turb(ByVal sender As Object, ByVal e As DataColumnChangeEventArgs)
        Select Case e.Column.ColumnName.ToLower()
            Case "reading"
                If e.Row("reading").ToString.Length > 0 AndAlso e.Row("standard").ToString.Length > 0 Then
                    GetOpRangePercentPass(e, "turb", "Reading", "Standard")
                End If
            Case "standard"
                If e.Row("reading").ToString.Length > 0 AndAlso e.Row("standard").ToString.Length > 0 Then
                    GetOpRangePercentPass(e, "turb", "Reading", "Standard")

                End If


        End Select
    End Sub

    Private Sub CheckWell_Redevelopment(ByVal sender As Object, ByVal e As DataColumnChangeEventArgs)
        Select Case e.Column.ColumnName.ToLower()
            Case "sys_loc_code"
                EDGE_ERR13(e)
        End Select
    End Sub

End Class
