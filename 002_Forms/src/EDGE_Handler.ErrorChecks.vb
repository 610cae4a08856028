' Column-change handlers for EDGE_Handler that take a DataColumnChangeEventArgs and either
' validate the changed row or fill derived values in it or in sibling rows. The validators set or
' clear result_value errors through AddError and RemoveError; the others fill sample codes,
' segment depths and diameters, well data, water-column figures and screen length. Most return at
' once when IsEdge is False, and several also skip comment rows or run only when IsLoading is
' False. Lookups use DataTable.Select filter strings against the row's own table, the package
' tables, and Location_v1, EDGE_Historical, WellConstruction_v1 and FieldResults_v1. Single quotes
' in every value placed in a filter are doubled so the filter stays valid.
Imports SyreRa.EDP
Imports System.Text

Partial Public Class EDGE_Handler
    Inherits EddCustomHandler

#Region "Error Checks"
#Region "EDGE_ERR01 Warning Concentration Checking of imported Data"
    ''' <summary>
    ''' Sets or clears WarningExceedance on result_value by comparing the numeric result, converted
    ''' to the action level's unit, with that level's warning bounds. Every exit path and the catch
    ''' leave the flag in a definite state. An error added for one action level can still be cleared
    ''' by a later level in the list. This happens when the later level has no matching parameter
    ''' row, has no conversion factor, or finds the value in range.
    ''' </summary>
    Private Sub EDGE_ERR01(ByVal e As DataColumnChangeEventArgs)
        If IsEdge = False Then Exit Sub
        Dim row As DataRow = e.Row
        Dim result_valueTest As Double
        Try
            ' Nothing can be checked if any lookup table is missing or empty, the action-level
            ' list is empty, a key field is null, the matrix is null while matrix matching is on,
            ' or the result is not numeric. In any of these cases a stale warning is cleared and
            ' the check ends. For example, a result_value of "ND" fails TryParse and only clears
            ' the warning.
            If Efd.package.Tables.Contains("dt_action_level_parameter") = False OrElse Efd.package.Tables.Contains("rt_unit_conversion_factor") = False OrElse Efd.package.Tables("dt_action_level_parameter").Rows.Count = 0 OrElse actionLevelsList.Count = 0 OrElse row.IsNull("cas_rn") OrElse row.IsNull("result_value") OrElse row.IsNull("result_unit") OrElse (schemaActionLevelMatrixCheck AndAlso row.IsNull("sample_matrix_code")) OrElse Double.TryParse(row("result_value").ToString(), result_valueTest) = False Then
                RemoveError(e.Row, e.Row.Table.Columns("result_value"), EddErrors.WarningExceedance)
                Exit Sub
            End If

            'EDGE -2290 - filtering based on al locations edd_parameter - only applies to all...
            ' Clear out error in element if user entered data before uploading warning levels
            Dim locCode As String = row("sys_loc_code").ToString().Trim()
            ' An action level with an empty Location applies to every row. A level with a Location
            ' applies only to rows at that location, compared without regard to case, so "mw-1"
            ' matches "MW-1".
            For Each al As ActionLevel In actionLevelsList
                If Not String.IsNullOrEmpty(al.Location) AndAlso String.Compare(al.Location, locCode, True) <> 0 Then
                    Continue For
                End If
                ' A matching level with an empty code clears the warning and stops. No later
                ' action level in the list is examined.
                If al.Code = String.Empty Then
                    RemoveError(e.Row, e.Row.Table.Columns("result_value"), EddErrors.WarningExceedance)
                    Exit Sub
                End If
                ' The result is parsed again on each pass because the unit conversion below
                ' multiplies result_valueTest in place. Without this, a factor applied for one
                ' action level would carry into the next.
                Double.TryParse(row("result_value").ToString(), result_valueTest)
                Dim cas_rn As String = row("cas_rn").ToString().Trim()
                Dim result_unit As String = row("result_unit").ToString().Trim()
                If analytic_method.Length > 0 Then
                    analytic_method.Replace("'", "''")
                End If
                Dim expr As New StringBuilder()
                ' The filter keeps parameter rows for this CAS number and action level that have
                ' at least one warning bound and a non-blank unit. Only the first match is used.
                expr.Append(String.Format("param_code='{0}' and action_level_code='{1}' and (warning_level is not null or warning_level_min is not null) and unit is not null and LEN(unit) > 0 ", cas_rn.Replace("'", "''"), al.Code.Replace("'", "''")))

                ' The matrix has to match only when schemaActionLevelMatrixCheck is set. In that
                ' case the guard above has already ensured sample_matrix_code is not null.
                If schemaActionLevelMatrixCheck Then
                    expr.Append(String.Format("and matrix='{0}'", row("sample_matrix_code").ToString().Replace("'", "''")))
                End If

                Dim apLevels As DataRow() = Efd.package.Tables("dt_action_level_parameter").Select(expr.ToString())
                If apLevels.Length > 0 Then
                    Dim apLevel As DataRow = apLevels(0)
                    ' Units are compared without regard to case. When they differ, the result is
                    ' converted with the factor for the pair (reported unit, action-level unit).
                    ' For example, 2.5 mg/L with a factor of 1000 to ug/L is compared as 2500.
                    If Not result_unit.ToLower().Equals(apLevel("unit").ToString().ToLower()) Then
                        Dim expr2 As String = String.Format("reported_unit='{0}' and target_unit='{1}'", result_unit.Replace("'", "''"), apLevel("unit").ToString.Replace("'", "''"))
                        Dim UnitConvs() As DataRow = Efd.package.Tables("rt_unit_conversion_factor").Select(expr2)
                        ' If no conversion row exists for the unit pair, the value cannot be
                        ' compared, so the warning is cleared rather than guessed.
                        If UnitConvs.Length <= 0 Then
                            RemoveError(e.Row, e.Row.Table.Columns("result_value"), EddErrors.WarningExceedance)
                            Exit Sub
                        End If

                        Dim conversion_factor As Double = Double.Parse(UnitConvs(0)("conversion_factor").ToString())
                        result_valueTest *= conversion_factor
                    End If
                    ' When both bounds are present the range is inclusive at both ends. With
                    ' warning_level 10 and warning_level_min 2, the values 2 and 10 clear the
                    ' warning, while 10.1 or 1.9 fall through to AddError.
                    If Not apLevel.IsNull("warning_level") AndAlso Not apLevel.IsNull("warning_level_min") Then
                        Dim warningLev As Double = Double.Parse(apLevel("warning_level").ToString())
                        Dim warningLevMin As Double = Double.Parse(apLevel("warning_level_min").ToString())
                        If result_valueTest <= warningLev AndAlso result_valueTest >= warningLevMin Then
                            RemoveError(e.Row, e.Row.Table.Columns("result_value"), EddErrors.WarningExceedance)
                            Exit Sub
                        End If
                    Else
                        ' When only the upper bound is present, any value at or below it passes.
                        If Not apLevel.IsNull("warning_level") Then
                            Dim warningLev As Double = Double.Parse(apLevel("warning_level").ToString())
                            If result_valueTest <= warningLev Then
                                RemoveError(e.Row, e.Row.Table.Columns("result_value"), EddErrors.WarningExceedance)
                                Exit Sub
                            End If
                        Else
                            ' When only the lower bound is present, any value at or above it
                            ' passes.
                            If Not apLevel.IsNull("warning_level_min") Then
                                Dim warningLevMin As Double = Double.Parse(apLevel("warning_level_min").ToString())
                                If result_valueTest >= warningLevMin Then
                                    RemoveError(e.Row, e.Row.Table.Columns("result_value"), EddErrors.WarningExceedance)
                                    Exit Sub
                                End If
                            Else
                                ' The Select filter already requires one of the two bounds, so
                                ' this path only clears the warning.
                                RemoveError(e.Row, e.Row.Table.Columns("result_value"), EddErrors.WarningExceedance)
                                Exit Sub
                            End If
                        End If
                    End If
                    ' This line is reached only when the converted value lies outside the bound or
                    ' bounds that apply.
                    AddError(e.Row, e.Row.Table.Columns("result_value"), EddErrors.WarningExceedance)
                Else
                    ' If this action level has no parameter row for the CAS number (and matrix),
                    ' the warning is cleared.
                    RemoveError(e.Row, e.Row.Table.Columns("result_value"), EddErrors.WarningExceedance)
                End If
            Next
        Catch ex As Exception
            ' Any exception clears the warning instead of leaving a stale one. Examples are a
            ' non-numeric conversion factor or bound reaching Double.Parse, or a column the table
            ' lacks.
            RemoveError(e.Row, e.Row.Table.Columns("result_value"), EddErrors.WarningExceedance)
        End Try
    End Sub
#End Region

#Region "EDGE_ERR02 Autocalculate Sample ID"
    ''' <summary>
    ''' Generates sys_sample_code as "&lt;loc&gt;-e&lt;n&gt;" or, for matrix SO, as
    ''' "&lt;loc&gt;-e&lt;n&gt;(&lt;start&gt;-&lt;end&gt;&lt;unit&gt;)". The index n is taken from
    ''' the codes already used at the same location, and SO and non-SO indices are counted
    ''' separately.
    ''' </summary>
    Private Sub EDGE_ERR02(ByVal e As DataColumnChangeEventArgs)
        ' While data is loading in EDGE mode the handler returns first, so sample codes that
        ' arrive with imported rows are not regenerated.
        If IsLoading AndAlso IsEdge Then Exit Sub

        Dim row As DataRow = e.Row
        If IsCommentRow(e.Row) Then Exit Sub

        If IsEdge = False Then Exit Sub

        ' An SO code includes the depth interval, so SO rows are skipped until start depth, end
        ' depth and unit are all present.
        If row.IsNull("sys_loc_code") OrElse row.IsNull("sample_matrix_code") Then Exit Sub
        If row("sample_matrix_code").ToString().ToUpper() = "SO" Then
            If row.IsNull("start_depth") OrElse row.IsNull("end_depth") OrElse row.IsNull("depth_unit") Then
                Exit Sub
            End If
        End If

        Dim ts As String = row("task_code").ToString()
        Dim taskNumber As String
        Dim taskIndex As Double
        ' The task number is the text between the first "{" and the first "}" of task_code, so
        ' "Task {3}" gives "3". A brace at position 0 fails the > 0 test, and in that case, or
        ' when braces are missing, the number defaults to "1".
        If ts.IndexOf("{") > 0 AndAlso ts.IndexOf("}") > 0 Then
            taskNumber = ts.Substring(ts.IndexOf("{") + 1, ts.IndexOf("}") - ts.IndexOf("{") - 1)
        Else
            taskNumber = "1"
        End If
        Dim loc_code As String = row("sys_loc_code").ToString()
        'select the list of rows whose loc codes match the ones in the already-loaded portion of the parent table.
        Dim rows() As DataRow = row.Table.Select(String.Format("sys_sample_code like '{0}-e%' and sys_loc_code='{0}'", loc_code.Replace("'", "''")))

        ' The rows examined are those at the same location whose code starts with "<loc>-e". The %
        ' in the LIKE pattern is the DataTable wildcard.
        If rows.Length > 0 Then
            ' firstIdx is the position just after "<loc>-e". For loc "MW1" it is 5, where the
            ' index digits begin.
            Dim firstIdx As Integer = loc_code.Length + "-e".Length
            Dim matxSO As Integer = 0 'this is the index of the e## for the SO matrix
            Dim otherMatx As Integer = 0 'index of e# for ANY OTHER matrix
            For Each r As DataRow In rows
                If r.Equals(e.Row) Then Continue For
                If (r("sample_matrix_code").ToString().ToUpper() = "SO") Then 'depth-interval-specific rows
                    Dim sys_sample_code As String = r("sys_sample_code").ToString
                    Dim SO_index As Integer
                    ' For an SO code such as "MW1-e4(0-2ft)", the digits between firstIdx and "("
                    ' give 4. Codes without "(" or with non-numeric text there are ignored.
                    Dim parenIdx As Integer = sys_sample_code.IndexOf("(", firstIdx)
                    If parenIdx >= 0 AndAlso Integer.TryParse(sys_sample_code.Substring(firstIdx, parenIdx - firstIdx), SO_index) Then
                        If SO_index > matxSO Then matxSO = SO_index
                    End If
                Else
                    Dim sys_sample_code As String = r("sys_sample_code").ToString
                    Dim GW_index As Integer
                    ' For other matrices the whole remainder must be an integer, so "MW1-e3" gives
                    ' 3. A code with any trailing text is ignored.
                    If Integer.TryParse(sys_sample_code.Substring(firstIdx), GW_index) Then
                        If GW_index > otherMatx Then otherMatx = GW_index
                    End If

                End If
            Next
            ' The next SO index is one more than the highest existing SO index. With MW1-e1(0-2ft)
            ' and MW1-e2(2-4ft) present, the new row becomes MW1-e3(<start>-<end><unit>).
            If (row("sample_matrix_code").ToString().ToUpper() = "SO") Then
                row("sys_sample_code") = String.Format("{0}-e{1}({2}-{3}{4})", loc_code, matxSO + 1, row("start_depth").ToString(), row("end_depth").ToString(), row("depth_unit").ToString())
                Exit Sub
            Else
                ' The task index is used only when it parses, no earlier row has used it (iGW is
                ' 0), and it exceeds every existing index. For example, existing MW1-e1 and MW1-e2
                ' with task {5} give MW1-e5. Incrementing iGW makes every later row use the
                ' highest index plus one.
                If Integer.TryParse(taskNumber.ToString(), taskIndex) AndAlso iGW = 0 AndAlso taskIndex > otherMatx Then
                    'If the sample is collected from groudwater (EG, EGV, EGP, EGD), then the number after "-e" in sys_sample_code shall be the index of the task the sample is assigned
                    row("sys_sample_code") = String.Format("{0}-e{1}", loc_code, taskIndex)
                    iGW += 1
                Else
                    row("sys_sample_code") = String.Format("{0}-e{1}", loc_code, otherMatx + 1)
                End If
            End If
        Else
            'no index found.  start at 1. for both SO and any other matrix.
            If row("sample_matrix_code").ToString().ToUpper() = "SO" Then
                ' The first SO sample at a location always gets index 1 with its depth interval.
                row("sys_sample_code") = String.Format("{0}-e1({1}-{2}{3})", loc_code, row("start_depth").ToString(), row("end_depth").ToString(), row("depth_unit").ToString())
                Exit Sub
            Else
                ' The first non-SO sample at a location takes the task number, which is 1 when
                ' task_code has no braces.
                If Integer.TryParse(taskNumber.ToString(), taskIndex) Then
                    row("sys_sample_code") = String.Format("{0}-e{1}", loc_code, taskIndex)
                Else
                    row("sys_sample_code") = String.Format("{0}-e1", loc_code)
                End If
            End If
        End If
    End Sub
#End Region

#Region "EDGE_ERR05 Estimated Ranges Must Have a Value"
    ''' <summary>
    ''' Maintains the DetectionFlagNoValueOrZero error on result_value and always clears
    ''' No_Result_Value first. The detection error is cleared if cas_rn is null or a result exists.
    ''' It is also cleared for a blank result that has a quantitation limit, detect_flag "N" and
    ''' qualifier "&lt;" or "&gt;". Otherwise it is added.
    ''' </summary>
    Private Sub EDGE_ERR05(ByVal e As DataColumnChangeEventArgs)
        Dim row As DataRow = e.Row

        If IsEdge Then
            RemoveError(e.Row, e.Row.Table.Columns("result_value"), EddErrors.No_Result_Value)
            If row.IsNull("cas_rn") OrElse Not row.IsNull("result_value") OrElse (row.IsNull("result_value") AndAlso Not row.IsNull("quantitation_limit") AndAlso row("qualifier").ToString().ToUpper() = "<" AndAlso row("detect_flag").ToString().ToUpper() = "N") Then
                RemoveError(e.Row, e.Row.Table.Columns("result_value"), EddErrors.DetectionFlagNoValueOrZero)
            ElseIf row.IsNull("cas_rn") OrElse Not row.IsNull("result_value") OrElse (row.IsNull("result_value") AndAlso Not row.IsNull("quantitation_limit") AndAlso row("qualifier").ToString().ToUpper() = ">" AndAlso row("detect_flag").ToString().ToUpper() = "N") Then
                RemoveError(e.Row, e.Row.Table.Columns("result_value"), EddErrors.DetectionFlagNoValueOrZero)
            Else
                ' Example: a blank result with quantitation_limit 0.5, qualifier "<" and
                ' detect_flag "N" is accepted. The same row with detect_flag "Y", or with no
                ' quantitation limit, gets the error.
                AddError(e.Row, e.Row.Table.Columns("result_value"), EddErrors.DetectionFlagNoValueOrZero)
            End If
        End If
    End Sub
#End Region

#Region "EDGE_ERR13.1 In EditWell Information Screen:: Upon selecting a well, if there exists a self (and only a self) in the historical table matching the current location..."
    ''' <summary>
    ''' Copies total depth and depth to top of screen from the first matching Location_v1 row into
    ''' the row's read-only columns. A source value is copied only when its text is non-empty, so a
    ''' DBNull source leaves the target unchanged.
    ''' </summary>
    Private Sub EDGE_GetWell_Info(ByVal e As DataColumnChangeEventArgs)
        Try
            Dim row As DataRow = e.Row

            If IsEdge = False Then Exit Sub
            Dim locs() As DataRow = Location_v1.Select(String.Format("sys_loc_code='{0}'", row("sys_loc_code").ToString().Replace("'", "''")))
            If locs.Length > 0 Then
                If Not String.IsNullOrEmpty(locs(0)("total_depth").ToString()) Then
                    row("total_depth_readonly") = locs(0)("total_depth")
                End If
                If Not String.IsNullOrEmpty(locs(0)("depth_to_top_of_screen").ToString()) Then
                    row("top_of_screen_readyonly") = locs(0)("depth_to_top_of_screen")
                End If
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Fills measured_depth_of_well from the first MEASURED_DEPTH record in EDGE_Historical for the
    ''' location, and only while the row's value is null, so a depth the user entered is never
    ''' replaced. The value is copied without unit conversion.
    ''' </summary>
    Private Sub EDGE_GetWellDepth(ByVal e As DataColumnChangeEventArgs)
        Try
            Dim row As DataRow = e.Row

            If IsEdge = False Then Exit Sub
            If row.IsNull("measured_depth_of_well") = True Then
                Dim rows() As DataRow = EDGE_Historical.Select(String.Format("value_parameter='MEASURED_DEPTH' and sys_loc_code='{0}'", row("sys_loc_code").ToString().Replace("'", "''")))
                If rows.Length > 0 Then
                    row("measured_depth_of_well") = rows(0)("value")
                    ' The historical unit is copied only when depth_unit is blank, which keeps a
                    ' unit the user already chose.
                    If Not row("depth_unit").ToString().Length > 0 Then
                        row("depth_unit") = rows(0)("unit")
                    End If
                End If
            End If

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Fills a null well_diameter from the first inner_diameter record in EDGE_Historical for the
    ''' location. Unlike the depth handler above, it always takes the historical diameter_unit with
    ''' the value.
    ''' </summary>
    Private Sub EDGE_ERR13(ByVal e As DataColumnChangeEventArgs)
        Try
            Dim row As DataRow = e.Row
            Dim sys_loc_code As String = row("sys_loc_code").ToString()
            If IsEdge = False Then Exit Sub
            If row.IsNull("well_diameter") Then
                Dim rows() As DataRow = EDGE_Historical.Select(String.Format("value_parameter='inner_diameter' and sys_loc_code='{0}'", sys_loc_code.Replace("'", "''")))
                If rows.Length > 0 Then
                    row("well_diameter") = rows(0)("value")
                    row("diameter_unit") = rows(0)("unit")
                End If
            End If

        Catch ex As Exception

        End Try
    End Sub

#End Region

#Region "EDGE_ERR10 End depth of a PROTECTIVE_COVER segment"
    ''' <summary>
    ''' A PROTECTIVE_COVER segment always gets end_depth "0" whenever this runs with a location and
    ''' segment type present.
    ''' </summary>
    Private Sub EDGE_ERR010(ByVal e As DataColumnChangeEventArgs)
        Dim row As DataRow = e.Row

        If IsCommentRow(e.Row) Then Exit Sub

        If IsEdge = False Then Exit Sub
        If row.IsNull("sys_loc_code") OrElse row.IsNull("segment_type") Then Exit Sub

        If row("segment_type").ToString() = segment_PROTECTIVE_COVER Then
            row("end_depth") = "0"
        End If
    End Sub
#End Region

#Region "EDGE_ERR11 Segment's inner_diameter of the any two (under same group) segments within a location, having the same 'segment_type', shall not be the same."
    ''' <summary>
    ''' Sets outer_diameter to inner_diameter plus 0.05 on the other segments at the same location
    ''' whose type ends in _CAP or is SOLID_WELL_RISER, PROTECTIVE_COVER or SCREEN. Only the "*_CAP"
    ''' pattern uses a wildcard; the others act as exact matches. For example, an inner diameter of
    ''' 2 gives an outer diameter of 2.05.
    ''' </summary>
    Private Sub EDGE_ERR11(ByVal e As DataColumnChangeEventArgs)
        Dim row As DataRow = e.Row
        Dim inner_dia As Double
        If IsCommentRow(e.Row) Then Exit Sub

        If IsEdge = False Then Exit Sub
        If row.IsNull("sys_loc_code") OrElse row.IsNull("segment_type") Then Exit Sub

        Dim loc_code As String = row("sys_loc_code").ToString()
        'select the list of rows whose sys_loc_code match the ones in the already-loaded portion of the parent table.
        Dim rows() As DataRow = row.Table.Select(String.Format("(segment_type like '*_CAP' or segment_type like 'SOLID_WELL_RISER' or segment_type like 'PROTECTIVE_COVER' or segment_type like 'SCREEN')  and sys_loc_code='{0}'", loc_code.Replace("'", "''")))
        For Each r As DataRow In rows
            ' The changed row is excluded, so only sibling segments are updated. Rows with a null
            ' or non-numeric inner_diameter are skipped.
            If r.Equals(e.Row) Then Continue For
            If r("inner_diameter") IsNot DBNull.Value AndAlso Double.TryParse(r("inner_diameter"), inner_dia) Then

                'we are assuming that inner_diameter doesn't change in input format.
                r("outer_diameter") = inner_dia + 0.05

            End If
        Next
    End Sub

#End Region

#Region "EDGE_ERR12 Start Depth"
    ''' <summary>
    ''' Fills in a missing start depth with the deepest end depth already entered for the same location.
    ''' </summary>
    ''' <param name="e">Event args indicating what field has been changed.</param>
    Private Sub EDGE_ERR12(ByVal e As DataColumnChangeEventArgs, ByVal startDepthColumn As String, ByVal endDepthColumn As String)
        ' Only a row with both depths blank and a location set is filled, so a start depth the
        ' user typed or an existing interval is never changed.
        Dim row As DataRow = e.Row
        If IsEdge = False Then Exit Sub


        If (row.IsNull(startDepthColumn) AndAlso Not row.IsNull("sys_loc_code") AndAlso row.IsNull(endDepthColumn)) Then

            'The start depth of a new segment is the end depth of the previous segment of the same location

            Dim MaxEndDepth As Double = -1
            Dim DoubleValue As Double
            ' Every row in the table is scanned. Comment rows and rows at other locations,
            ' compared without regard to case, are ignored. The current row's null end depth never
            ' counts. For example, end depths 0, 5 and 12.5 at the location give a start depth of
            ' 12.5.
            For Each r As DataRow In e.Row.Table.Select()
                If Not IsCommentRow(r) AndAlso (r("sys_loc_code").ToString().ToUpper() = row("sys_loc_code").ToString().ToUpper()) AndAlso Not r.IsNull(endDepthColumn) AndAlso Double.TryParse(r(endDepthColumn).ToString(), DoubleValue) AndAlso DoubleValue > MaxEndDepth Then
                    MaxEndDepth = DoubleValue
                End If
            Next

            ' MaxEndDepth starts at -1, so the start depth is set only when at least one numeric
            ' end depth above -1 exists. Otherwise it stays null.
            If MaxEndDepth >= 0 Then
                row(startDepthColumn) = MaxEndDepth
            End If

        End If

    End Sub
#End Region

#Region "EDGE_ERR07 Bottom of TOP_OF_CAP overlap with the Top of SOLID_WELL_RISER and Bottom of SOLID_WELL_RISER overlap with the top of END_CAP"
    ''' <summary>
    ''' Copies the start depth of the Field2 segment at the same location onto every Field1 segment
    ''' there, including the changed row. When isend is "end_depth" the value goes into end_depth;
    ''' otherwise it goes into start_depth. For TOP_OF_CAP and END_CAP, end_depth is then set 0.05
    ''' below the start, and for TOP_OF_CAP the unit is copied as well.
    ''' </summary>
    Private Sub EDGE_ERR07(ByVal e As DataColumnChangeEventArgs, ByVal Field1 As String, ByVal Field2 As String, ByVal isend As String)
        Dim DoubleValue As Double
        Dim row As DataRow = e.Row

        If IsCommentRow(e.Row) Then Exit Sub

        If IsEdge = False Then Exit Sub
        If row.IsNull("sys_loc_code") OrElse row.IsNull("segment_type") Then Exit Sub

        Dim start_depth As String = String.Empty
        Dim depth_unit As String = String.Empty
        Dim loc_code As String = row("sys_loc_code").ToString()
        'select the list of rows whose sys_loc_code match the ones in the already-loaded portion of the parent table.
        Dim rows() As DataRow = row.Table.Select(String.Format("sys_loc_code='{0}'", loc_code.Replace("'", "''")))
        ' Later matches overwrite earlier ones, so the last Field2 row in Select order supplies
        ' the depth and unit. If there is none, an empty string is written.
        For Each r As DataRow In rows
            If r.Equals(e.Row) Then Continue For
            If Not r("segment_type").ToString = Field2 Then Continue For
            start_depth = r("start_depth").ToString()
            depth_unit = r("depth_unit").ToString
        Next

        Dim loc_code2 As String = row("sys_loc_code").ToString()
        'select the list of rows whose sys_loc_code match the ones in the already-loaded portion of the parent table.
        Dim rows2() As DataRow = row.Table.Select(String.Format("segment_type = '{1}' and sys_loc_code='{0}'", loc_code2.Replace("'", "''"), Field1))
        For Each r As DataRow In rows2
            If isend = "end_depth" Then
                r("end_depth") = start_depth
            Else
                r("start_depth") = start_depth
                If Field1 = segment_TOP_OF_CAP Then
                    r("depth_unit") = depth_unit
                    ' Example: a riser start depth of "1.5" makes the TOP_OF_CAP start 1.5 and its
                    ' end 1.55. A non-numeric start leaves end_depth unchanged.
                    If Double.TryParse(start_depth, DoubleValue) Then
                        r("end_depth") = DoubleValue + 0.05
                    End If
                ElseIf Field1 = segment_END_CAP Then

                    If Double.TryParse(start_depth, DoubleValue) Then
                        r("end_depth") = DoubleValue + 0.05
                    End If

                End If
            End If
        Next

    End Sub
#End Region

#Region "EDGE_ERR08 Depth Interval"
    ''' <summary>
    ''' Gives each other TOP_OF_CAP or END_CAP segment at the location an end depth 0.05 below its
    ''' own numeric start. Each also gets the diameter unit of the location's first SOLID_WELL_RISER
    ''' row in WellConstruction_v1, or an empty unit if there is none.
    ''' </summary>
    Private Sub EDGE_ERR08(ByVal e As DataColumnChangeEventArgs)
        Dim DoubleValue As Double
        Dim diameterUNITS As String = String.Empty
        Dim row As DataRow = e.Row

        If IsCommentRow(e.Row) Then Exit Sub
        If IsEdge = False Then Exit Sub
        If row.IsNull("sys_loc_code") OrElse row.IsNull("segment_type") Then Exit Sub
        ' The changed row must have a start depth before its sibling caps are updated.
        If row.IsNull("start_depth") Then Exit Sub

        Dim wellrows() As DataRow = WellConstruction_v1.Select(String.Format("segment_type like '" & segment_SOLID_WELL_RISER & "' and sys_loc_code='{0}'", row("sys_loc_code").ToString().Replace("'", "''")))
        If wellrows.Length > 0 AndAlso wellrows(0)("diameter_unit") IsNot DBNull.Value Then
            diameterUNITS = wellrows(0)("diameter_unit").ToString()
        End If
        'select the list of rows whose sys_loc_code match the ones in the already-loaded portion of the parent table.
        Dim loc_code As String = row("sys_loc_code").ToString()
        Dim rows() As DataRow = row.Table.Select(String.Format("(segment_type like '" & segment_TOP_OF_CAP & "' Or segment_type like '" & segment_END_CAP & "' ) and sys_loc_code='{0}'", loc_code.Replace("'", "''")))
        For Each r As DataRow In rows
            If r.Equals(e.Row) Then Continue For
            ' A cap whose start depth is DBNull, non-numeric or "-" is skipped, so its end depth
            ' and unit stay as they are.
            If Not r("start_depth") Is DBNull.Value AndAlso Double.TryParse(r("start_depth"), DoubleValue) AndAlso r("start_depth") <> "-" Then
                r("end_depth") = DoubleValue + 0.05
                r("diameter_unit") = diameterUNITS

            End If
        Next
    End Sub
#End Region

#Region "EDGE_ERR09 Result Value must not exceed Action Level by Percentage"

    'Purpose: EDGE-4389 - The logic thresholds for when action level threshold checks should begin
    'Since three values are required to check percent threshold, sampling dates of the last 3 results are compared to see if one has occurred before the current sample
    'This will remove false 'maximum relative standard deviation exceeded errors' from spreadsheet editor, making data entry much more user-friendly

    Private Sub EDGE_ERR09(ByVal e As DataColumnChangeEventArgs)
        ' Uses only the first entry of actionLevelsList, with no location filter, and needs a
        ' parameter row with both action_level and action_level_note. It averages the three newest
        ' FieldResults_v1 results for the same CAS number, location and remark, then compares that
        ' average with the current result by the rule the note selects.
        If IsEdge = False Then Exit Sub
        Dim row As DataRow = e.Row
        Dim result_value As Double
        Try
            ' A missing or empty parameter table, a null CAS number, or a missing or non-numeric
            ' result clears CumulativeActionLevelExceedance and ends the check.
            If Efd.package.Tables.Contains("dt_action_level_parameter") = False OrElse Efd.package.Tables("dt_action_level_parameter").Rows.Count = 0 OrElse row.IsNull("cas_rn") OrElse row.IsNull("result_value") OrElse Double.TryParse(row("result_value").ToString(), result_value) = False Then
                RemoveError(e.Row, e.Row.Table.Columns("result_value"), EddErrors.CumulativeActionLevelExceedance)
                Exit Sub
            End If

            ' Clear out error in element if user entered data before uploading action levels
            Dim cas_rn As String = row("cas_rn").ToString().Trim()
            Dim result_unit As String = row("result_unit").ToString().Trim()
            Dim remark As String = row("remark").ToString().Trim() ' Make sure remark is added to row definition in meta data
            Dim locCode As String = row("sys_loc_code").ToString().Trim()
            Dim positiveCount As Integer = 0
            Dim action_level_code As String = String.Empty
            ' An empty actionLevelsList throws here. The catch below then clears the error.
            action_level_code = actionLevelsList(0).Code
            If action_level_code = String.Empty Then
                RemoveError(e.Row, e.Row.Table.Columns("result_value"), EddErrors.CumulativeActionLevelExceedance)
                Exit Sub
            End If

            Dim expr As String = String.Format("param_code='{0}' and action_level_code='{1}' and (action_level is not null or action_level_note is not null)  ", cas_rn.Replace("'", "''"), action_level_code.Replace("'", "''"))

            Dim apLevels As DataRow() = Efd.package.Tables("dt_action_level_parameter").Select(expr)
            If apLevels.Length > 0 Then
                Dim apLevel As DataRow = apLevels(0)
                If Not apLevel.IsNull("action_level") AndAlso Not apLevel.IsNull("action_level_note") Then
                    Dim action_level As Double = Double.Parse(apLevel("action_level").ToString())
                    Dim action_level_note As String = apLevel("action_level_note").ToString()
                    Dim sysDate As Date
                    Dim positive As Integer = 0
                    Dim dateIter As Boolean = False
                    Dim avgResult As Double = 0.0
                    avgResult = Double.Parse(e.Row("result_value").ToString())
                    ' result_date must parse as a date; if it does not, the exception path clears
                    ' the error.
                    sysDate = Date.Parse(e.Row("result_date").ToString())
                    Dim lifopositiveCount() As DataRow = FieldResults_v1.Select(String.Format("cas_rn ='{0}' and sys_loc_code='{1}' and remark='{2}' ", cas_rn.Replace("'", "''"), locCode.Replace("'", "''"), remark.Replace("'", "''")), "result_date DESC")
                    ' At least three matching rows are needed for a three-value average, so with
                    ' two or fewer nothing is added or cleared here.
                    If lifopositiveCount.Count > 2 Then
                        Dim totalres As Double = 0.0
                        For Each s As DataRow In lifopositiveCount
                            ' The inner loop sums the newest rows until positiveCount passes 2 and
                            ' then divides by 3. For example, 10, 12 and 14 give 12. dateIter
                            ' records whether any of those three is dated before the current
                            ' result.
                            For Each r As DataRow In lifopositiveCount
                                totalres += Double.Parse(r("result_value").ToString())
                                If Date.Compare(Date.Parse(r("result_date").ToString()), sysDate) < 0 Then
                                    dateIter = True
                                End If
                                positiveCount += 1
                                If positiveCount > 2 Then
                                    totalres = totalres / 3
                                    Exit For
                                End If
                            Next


                            ' A note with "%" and no "<" tests relative closeness. With an average
                            ' of 12, action_level 20 and a current result of 13, |12-13| = 1 is
                            ' within 2.4, so positive becomes 1.
                            If action_level_note.ToLower().Contains("%") And Not action_level_note.ToLower().Contains("<") Then

                                If Math.Abs(totalres - avgResult) <= totalres * (action_level / 100) Then
                                    positive = positive + 1
                                End If

                            ElseIf action_level_note.ToLower().Contains("%") And action_level_note.ToLower().Contains("<") Then

                                ' A note with both "%" and "<" also passes when the current
                                ' result's magnitude is below action_level.
                                If Math.Abs(totalres - avgResult) <= totalres * (action_level / 100) Or Math.Abs(avgResult) < action_level Then
                                    positive = positive + 1
                                End If

                            ElseIf action_level_note.ToLower().Contains("d") Then

                                ' A note containing "d" tests the signed difference (current minus
                                ' average) against action_level. Any other note uses the absolute
                                ' difference.
                                If (((avgResult - totalres) < action_level)) Then
                                    positive = positive + 1
                                End If

                            Else

                                If Math.Abs(totalres - avgResult) <= action_level Then
                                    positive = positive + 1
                                End If

                            End If

                            ' The error is added only when the chosen comparison held and at least
                            ' one of the averaged results is dated before the current one.
                            If positive >= 1 And dateIter Then
                                AddError(e.Row, e.Row.Table.Columns("result_value"), EddErrors.CumulativeActionLevelExceedance)
                                Exit Sub
                            End If


                            RemoveError(e.Row, e.Row.Table.Columns("result_value"), EddErrors.CumulativeActionLevelExceedance)

                            ' After the inner loop positiveCount is already at least 3, so this
                            ' increment ends the method after the outer loop's first pass.
                            positiveCount += 1

                            If positiveCount > 2 Then Exit Sub

                        Next
                    End If
                Else
                    ' If either action_level or action_level_note is null the comparison cannot
                    ' run, so the error is cleared.
                    RemoveError(e.Row, e.Row.Table.Columns("result_value"), EddErrors.CumulativeActionLevelExceedance)
                    Exit Sub
                End If
            Else
                RemoveError(e.Row, e.Row.Table.Columns("result_value"), EddErrors.CumulativeActionLevelExceedance)
            End If
        Catch exp As Exception
            RemoveError(e.Row, e.Row.Table.Columns("result_value"), EddErrors.CumulativeActionLevelExceedance)
        End Try
    End Sub

#End Region

#Region "EDGE_CALC01 Calculate Water Column and LNAPL Thickness using Measured Depth, Depth to Water, LNAPL Depth and DNAPL Depth"
    ''' <summary>
    ''' Derives water column, LNAPL thickness and DNAPL thickness from the well depths using Decimal
    ''' arithmetic, and only outside loading. It does not check IsEdge.
    ''' </summary>
    Private Sub EDGE_CALC01(ByVal e As System.Data.DataColumnChangeEventArgs)
        If Not IsLoading Then
            Dim water_column As Decimal = 0
            Dim lnapl_thickness As Decimal = 0
            Dim measured_depth_of_well As Decimal = 0
            Dim lnapl_depth As Decimal = 0
            Dim water_level_depth As Decimal = 0
            Dim dnapl_depth As Decimal = 0

            Dim rw As DataRow = e.Row

            ' LNAPL depth takes priority over water level for the water column. If both LNAPL
            ' depth and measured depth are present but either fails to parse, the water-level
            ' branch is not tried and the column is left unchanged.
            If Not rw.IsNull("lnapl_depth") AndAlso Not rw.IsNull("measured_depth_of_well") Then
                If Decimal.TryParse(rw("lnapl_depth").ToString(), lnapl_depth) AndAlso
                   Decimal.TryParse(rw("measured_depth_of_well").ToString(), measured_depth_of_well) Then
                    water_column = measured_depth_of_well - lnapl_depth
                    rw("length_of_water_column") = water_column
                End If
            ElseIf Not rw.IsNull("water_level_depth") AndAlso Not rw.IsNull("measured_depth_of_well") AndAlso
                   Decimal.TryParse(rw("water_level_depth").ToString(), water_level_depth) AndAlso
                   Decimal.TryParse(rw("measured_depth_of_well").ToString(), measured_depth_of_well) Then
                water_column = measured_depth_of_well - water_level_depth
                rw("length_of_water_column") = water_column
            End If

            ' Example: measured depth 20, water level 8 and LNAPL depth 7.5 give a water column of
            ' 12.5 and an LNAPL thickness of 0.5.
            If Not rw.IsNull("lnapl_depth") AndAlso Not rw.IsNull("water_level_depth") AndAlso
               Decimal.TryParse(rw("water_level_depth").ToString, water_level_depth) AndAlso
               Decimal.TryParse(rw("lnapl_depth").ToString, lnapl_depth) Then
                lnapl_thickness = water_level_depth - lnapl_depth
                rw("lnapl_thickness") = lnapl_thickness
            End If

            ' DNAPL thickness is measured depth minus DNAPL depth, so 20 and 18 give 2. It reuses
            ' the lnapl_thickness variable only as scratch space.
            If Not rw.IsNull("dnapl_depth") AndAlso Not rw.IsNull("measured_depth_of_well") AndAlso
               Decimal.TryParse(rw("dnapl_depth").ToString, dnapl_depth) AndAlso
               Decimal.TryParse(rw("measured_depth_of_well").ToString, measured_depth_of_well) Then
                lnapl_thickness = measured_depth_of_well - dnapl_depth
                rw("dnapl_thickness") = lnapl_thickness
            End If
        End If
    End Sub

#End Region

#Region "CalculateScreenLength"
    ''' <summary>
    ''' Sets screen_length from the top- and bottom-of-screen depths in the location's first
    ''' Location_v1 row, outside loading and only in EDGE mode. The value is stored as text, and it
    ''' is blank when the location is not found or either depth is empty or non-numeric.
    ''' </summary>
    Private Sub CalculateScreenLength(ByVal e As DataColumnChangeEventArgs)
        If Not IsLoading Then
            If IsEdge = False Then Exit Sub
            Dim screen_length As Decimal = 0
            Dim s_depth As String = "depth_to_top_of_screen"
            Dim e_depth As String = "depth_to_bottom_of_screen"
            Dim start_depth As String = String.Empty
            Dim end_depth As String = String.Empty
            Dim start_depth_dec As Decimal = 0
            Dim end_depth_dec As Decimal = 0
            Dim sys_loc_code As String = String.Empty

            Dim rw As DataRow = e.Row
            sys_loc_code = rw("sys_loc_code").ToString()
            Dim filter As String = String.Format("sys_loc_code='{0}'", sys_loc_code.Replace("'", "''"))
            Dim drLoc() As DataRow = Efd.Tables("Location_v1").Select(filter)
            If drLoc.Length > 0 Then
                start_depth = drLoc(0)(s_depth).ToString()
                end_depth = drLoc(0)(e_depth).ToString()
            Else
                start_depth = String.Empty
                end_depth = String.Empty
            End If

            If Len(start_depth) > 0 AndAlso Len(end_depth) > 0 Then

                If Decimal.TryParse(start_depth, start_depth_dec) AndAlso Decimal.TryParse(end_depth, end_depth_dec) Then
                    ' Take abs value so it does not matter which is top and bottom
                    screen_length = Math.Round(Math.Abs(end_depth_dec - start_depth_dec), 3)
                    rw("screen_length") = screen_length.ToString()
                Else
                    rw("screen_length") = String.Empty
                End If

            Else
                rw("screen_length") = String.Empty
            End If
        End If
    End Sub
#End Region

#End Region


End Class
