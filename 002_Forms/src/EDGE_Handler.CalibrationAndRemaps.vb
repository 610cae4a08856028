' Supports an EDGE data-entry handler by deriving calibration values from buffer readings and
' temperature, and by keeping pH span values in step as sibling buffer rows change. It resolves
' remap and action-level values from tables in the EDGE package, falling back to the incoming
' value or an empty string, with per-instance caches for repeated lookups. Column-change handlers
' fill facility details, run depth validation routines and push sys_sample_code changes to related
' tables. Facility helpers pick a code or display name from the read-only facility table or from
' dt_facility.
Imports SyreRa.EDP
Imports SyreRa.EDGE


Imports SyreRa.Common.ErrorFunctions
Imports SyreRa.EDP.EddMachine
Imports SyreRa.EDIS
Imports Infragistics.Win.UltraWinGrid

Partial Public Class EDGE_Handler
    Inherits SyreRa.EDP.EddCustomHandler

#Region "Functions"


#Region "CalibrationCalculations"
    ''' <summary>
    ''' Each pH buffer row's mv is paired with a sibling row under the same EDGE_parent_rowID, and
    ''' the rounded difference is stored through UpdateSpanPhValue. The "4" span is mv(4) minus
    ''' mv(7) and the "7" span is mv(7) minus mv(10). A change to the 7 row can affect both spans,
    ''' so it recomputes both. Example: mv(4)=180 and mv(7)=5 give a "4" span of 175.
    ''' </summary>
    Public Sub GetCalibrationSpanPH(e As DataColumnChangeEventArgs)
        Dim calibrationSpanpHvalue As String = String.Empty
        Dim phValue As String = String.Empty
        Dim EDGE_parent_rowID As String = String.Empty
        ' Parse targets start at -1, but a span is only written when both TryParse calls succeed,
        ' so these starting values never reach the result.
        Dim PhValue1 As Double = -1
        Dim PhValue2 As String = String.Empty
        Dim PhValue3 As Double = -1
        Dim PhValue4 As String = String.Empty
        Dim PhValue5 As Double = -1
        phValue = e.Row.Item("buffer_ph").ToString
        EDGE_parent_rowID = e.Row.Item("EDGE_parent_rowID").ToString
        ' Any buffer_ph other than "4", "7" or "10" updates nothing.
        Select Case phValue
            Case "4"
                PhValue2 = GetmVvaluepH(EDGE_parent_rowID, "7") ''\\ For measurement 4 find 7 first
                ' Both TryParse calls run and both must succeed; a blank or non-numeric sibling mv
                ' leaves the stored span unchanged.
                If Decimal.TryParse(e.Row.Item("mv").ToString, PhValue1) And Decimal.TryParse(PhValue2, PhValue3) Then
                    calibrationSpanpHvalue = Math.Round(PhValue1 - PhValue3, 2)
                    UpdateSpanPhValue(EDGE_parent_rowID, "4", calibrationSpanpHvalue)
                End If
            ' This row is the shared middle point, so it is the subtrahend for the "4" span and
            ' the minuend for the "7" span.
            Case "7"
                PhValue2 = e.Row.Item("mv").ToString
                Dim mV4Value As String = GetmVvaluepH(EDGE_parent_rowID, "4")
                PhValue4 = GetmVvaluepH(EDGE_parent_rowID, "10")
                If Decimal.TryParse(mV4Value, PhValue1) And Decimal.TryParse(PhValue2, PhValue3) Then
                    calibrationSpanpHvalue = Math.Round(PhValue1 - PhValue3, 2)
                    UpdateSpanPhValue(EDGE_parent_rowID, "4", calibrationSpanpHvalue)
                End If
                ' This block is independent of the one above, so the "7" span can still update
                ' when no pH 4 reading exists yet.
                If Decimal.TryParse(PhValue2, PhValue3) And Decimal.TryParse(PhValue4, PhValue5) Then
                    calibrationSpanpHvalue = Math.Round(PhValue3 - PhValue5, 2)
                    UpdateSpanPhValue(EDGE_parent_rowID, "7", calibrationSpanpHvalue)
                End If
            ' The order mirrors the "7" case, mv(7) minus mv(10), so the "7" span has the same
            ' sign whichever of the two rows was edited.
            Case "10"
                PhValue4 = e.Row.Item("mv").ToString
                PhValue2 = GetmVvaluepH(EDGE_parent_rowID, "7")
                If Decimal.TryParse(PhValue2, PhValue3) And Decimal.TryParse(PhValue4, PhValue5) Then
                    calibrationSpanpHvalue = Math.Round(PhValue3 - PhValue5, 2)
                    UpdateSpanPhValue(EDGE_parent_rowID, "7", calibrationSpanpHvalue)
                End If
        End Select
    End Sub
    ''' <summary>
    ''' this function is to calculate calibratioon value for pH measurement
    ''' </summary>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Public Sub GetCalibrationPH(e As DataColumnChangeEventArgs)
        Dim calibrationPHvalue As String = String.Empty
        Dim phValue As String = String.Empty
        Dim temp As String = String.Empty
        phValue = e.Row.Item("buffer_ph").ToString
        temp = e.Row.Item("temp").ToString
        ' The expected buffer value is derived from the row's buffer_ph and temp; the mV reading
        ' plays no part here.
        calibrationPHvalue = CalculateCalibrationpH(phValue, temp)
        ' An empty result means the temperature or buffer was unusable, and then any existing
        ' calibration_value is kept.
        If calibrationPHvalue.Length > 0 Then
            e.Row.Item("calibration_value") = calibrationPHvalue
        End If
    End Sub
    ''' <summary>
    ''' Returns the temperature-corrected pH of the buffer, rounded to two decimals, as a string, or
    ''' an empty string when temp does not parse or phvalue is not "4", "7" or "10". A buffer of "4"
    ''' gives "4" at any temperature, but temp must still parse.
    ''' </summary>
    Public Function CalculateCalibrationpH(ByVal phvalue As String, ByVal temp As String) As String
        Dim cal_value As Double = -1
        Dim cal_value_str As String = String.Empty
        Dim doubletemp As Double = -1
        If Decimal.TryParse(temp, doubletemp) Then
            Select Case phvalue
                Case "4"
                    ''\ for phValue =4
                    cal_value = 4.0
                Case "7"
                    ''\ for phValue =7
                    cal_value = 0.000070 * Math.Pow(doubletemp, 2) - 0.0068 * doubletemp + 7.1321
                Case "10"
                    '''' for phValue =10
                    cal_value = 0.000090 * Math.Pow(doubletemp, 2) - 0.0158 * doubletemp + 10.339
            End Select

        End If

        ' The initial -1 acts as a "not calculated" marker, so only results above -1 are turned
        ' into text.
        If cal_value > -1 Then
            cal_value_str = Math.Round(cal_value, 2).ToString
        Else
            cal_value_str = String.Empty
        End If

        Return cal_value_str
    End Function

    ''' <summary>
    ''' this function is to calculate calibration value for ORP measurement
    ''' </summary>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Public Sub GetCalibrationORP(e As DataColumnChangeEventArgs)
        Dim calibrdationORPvalue As String = String.Empty
        Dim temp As String = String.Empty
        temp = e.Row.Item("temp").ToString
        ' Only temp is used; the ORP value depends on temperature alone.
        calibrdationORPvalue = CalculateCalibrationORP(temp)
        If calibrdationORPvalue.Length > 0 Then
            e.Row.Item("calibration_value") = calibrdationORPvalue
        End If
    End Sub
    ''' <summary>
    ''' Linear in temperature and rounded to one decimal; at 25 it returns (-32.5 + 263.5) = "231".
    ''' Results at or below -1, which happens above roughly 203.5 degrees, fall on the same marker
    ''' test as an unparsed temp and return an empty string.
    ''' </summary>
    Public Function CalculateCalibrationORP(ByVal temp As String) As String
        Dim tempValue As Double = -1
        Dim cal_value As Double = -1
        Dim cal_value_str As String = String.Empty
        If Decimal.TryParse(temp, tempValue) Then
            cal_value = (-1.3 * tempValue) + 263.5
        End If

        If cal_value > -1 Then
            cal_value_str = Math.Round(cal_value, 1).ToString
        Else
            cal_value_str = String.Empty
        End If
        Return cal_value_str
    End Function

    ''' <summary>
    ''' This function is to calculate the calibration value for DO measurement
    ''' </summary>
    ''' <param name="temp"></param>
    ''' <param name="pressure"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function CalculateCalibrationDO(ByVal temp As String, ByVal pressure As String) As String
        ' Both inputs must parse, or the function returns 0. The Double result is converted to the
        ' String return type, so a failed parse yields "0" rather than an empty string, unlike the
        ' pH and ORP calculations.
        Dim tempvaluecelsius As Double = -1
        Dim pressurevalue As Double = -1
        Dim tempvalue As Double = -1
        Dim Pressure_new As Double = -1
        Dim a4 As Double = -1
        Dim a3 As Double = -1
        Dim theta As Double = -1
        Dim b As Double = -1
        ' With a0 at 0 the a3 term drops out of the exponent, so b depends only on a4 and a3 has
        ' no effect on the result.
        Dim a0 As Double = 0
        Dim DOcalibrationvalue As Double = 0
        If (Decimal.TryParse(pressure, pressurevalue)) Then
            If (Decimal.TryParse(temp, tempvaluecelsius)) Then
                tempvalue = tempvaluecelsius + 273.15
                theta = 1 / tempvalue
                ' Pressure is expressed as a percentage of 760, so an input of 760 becomes 100 and
                ' the result is then 100 times b.
                Pressure_new = pressurevalue / 760 * 100
                ' theta is the reciprocal of the Kelvin temperature, and both polynomials are
                ' evaluated in theta, not in degrees Celsius.
                a4 = -8.62194900000000E+011 * Math.Pow(theta, 4) + 1.24380000000000E+010 * Math.Pow(theta, 3) - 6.64230800000000E+007 * Math.Pow(theta, 2) + 157570.100000000 * theta - 139.344000000000
                a3 = 2140.70000000000 * Math.Pow(theta, 2) - 10.7540000000000 * theta + 0.0176740000000000
                ''\ assuiming 0 for pseudo-gradient(G')
                b = 0.0100000000000000 * Math.Exp(a4 - a0 * a3)
                ' Rounded to three decimals before being returned.
                DOcalibrationvalue = Math.Round(Pressure_new * b, 3)
            End If
        End If

        Return DOcalibrationvalue
    End Function

#End Region ''Calibration caluctions region


    ''' <summary>
    ''' Computes value2 minus value1, rounded to three decimals, and reports through the return
    ''' value whether both strings parsed. Example: "10.5" and "12.25" give 1.75. On failure
    ''' diffValue is left as the caller passed it.
    ''' </summary>
    Public Function CalculateDifferences(value1 As String, value2 As String, ByRef diffValue As Decimal) As Boolean
        Dim v1 As Decimal = Decimal.MinusOne
        Dim v2 As Decimal = Decimal.MinusOne
        If Decimal.TryParse(value1, v1) AndAlso Decimal.TryParse(value2, v2) Then
            diffValue = Math.Round(Decimal.Subtract(v2, v1), 3)
            Return True
        End If
        Return False
    End Function

    Public Function GetMethodRemapInternal(ByVal eddRow As System.Data.DataRow, ByVal targetRow As System.Data.DataRow, ByVal remap_code As String, ByVal external_field As String, ByVal external_value As String) As Object
        ' All three keys are trimmed before the lookup and the handler's own package is used; the
        ' two row arguments are not consulted.
        Return GetRemapInternal(remap_code.Trim(), external_field.Trim(), external_value.Trim(), Me.Efd.package)
    End Function
    ''' <summary>
    ''' returns internal value for incoming match
    ''' </summary>
    ''' <param name="remap_code"></param>
    ''' <param name="external_field"></param>
    ''' <param name="external_value"></param>
    ''' <param name="rvf"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetRemapInternal(ByVal remap_code As String, ByVal external_field As String, ByVal external_value As String, ByRef rvf As EddPackage) As String
        ' Without the table every lookup is a pass-through, so callers always get a usable value
        ' back.
        If (Not rvf.Tables.Contains("rt_remap_detail")) Then
            ' If we have no rt_remap_detail table, remapping is not possible
            Return external_value
        End If
        ' Single quotes are doubled so values containing an apostrophe stay valid inside the
        ' DataTable.Select filter literals.
        Dim rs = rvf.Tables("rt_remap_detail").Select(String.Format("[remap_code] = '{0}' AND [external_field] = '{1}' AND [external_value] = '{2}' ", remap_code.Replace("'", "''"), external_field.Replace("'", "''"), external_value.Replace("'", "''")))
        ' Zero matches, more than one match and a null internal_value all fall back to the
        ' external value.
        If (rs.Count() = 1 AndAlso Not rs(0).IsNull("internal_value")) Then
            ' If we find exactly one match, then return the matched internal value
            Dim x = CStr(rs(0).Item("internal_value"))
            ' Only a null-or-empty string falls back; a whitespace-only internal_value passes this
            ' test and is returned as an empty string after Trim.
            If String.IsNullOrEmpty(x) Then
                Return external_value
            Else
                x = x.Trim()
                Return x
            End If
        Else
            ' If match not found (or multiple found) then return the original incoming value
            Return external_value
        End If
    End Function
    ''' <summary>
    ''' Return action level for given input
    ''' </summary>
    ''' <param name="paramcode"></param>
    ''' <param name="actionlevelcode"></param>
    ''' <param name="rvf"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetactionLevel(ByVal actionlevelcode As String, ByVal paramcode As String, ByRef rvf As EddPackage) As String
        ' The empty string is the result for every failure: a missing table, no match, several
        ' matches or a null action_level.
        Dim actionlevel As String = String.Empty
        ' If we have no dt_action_level_parameter table, lookup is not possible
        If (Not rvf.Tables.Contains("dt_action_level_parameter")) Then Return actionlevel
        ' If we find exactly one match, then return the matched action level
        Dim s As String = String.Format("param_code='{0}' and action_level_code='{1}' and (action_level is not null or action_level_note is not null)  ", paramcode.Replace("'", "''"), actionlevelcode.Replace("'", "''"))
        Dim rs = rvf.Tables("dt_action_level_parameter").Select(s)
        ' The filter also accepts rows that have only action_level_note, but such a row still
        ' yields an empty string because action_level must be non-null here.
        If (rs.Count() = 1 AndAlso Not rs(0).IsNull("action_level")) Then
            actionlevel = CStr(rs(0).Item("action_level")).Trim()
        End If
        Return actionlevel
    End Function
    ''' <summary>
    ''' Returns the external value for given internal value input
    ''' </summary>
    ''' <param name="remap_code"></param>
    ''' <param name="external_field"></param>
    ''' <param name="internal_value"></param>
    ''' <param name="rvf"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetRemapExternal(ByVal remap_code As String, ByVal external_field As String, ByVal internal_value As String, ByRef rvf As EddPackage) As String
        ' Reverse lookup from internal to external value. Unlike the internal lookup, a miss
        ' returns an empty string, except when the table is absent, in which case the input comes
        ' back unchanged.
        If (Not rvf.Tables.Contains("rt_remap_detail")) Then
            ' If we have no rt_remap_detail table, remapping is not possible
            Return internal_value
        End If
        Dim dt As DataTable = rvf.Tables("rt_remap_detail")
        Dim rs = dt.Select(String.Format("[remap_code] = '{0}' AND [external_field] = '{1}' AND [internal_value] = '{2}' ", remap_code.Replace("'", "''"), external_field.Replace("'", "''"), internal_value.Replace("'", "''")))
        ' Zero or several matches, a null external_value or an empty one all produce an empty
        ' string.
        If (rs.Count() = 1 AndAlso Not rs(0).IsNull("external_value")) Then
            ' If we find exactly one match, then return the matched external value
            Dim x = CStr(rs(0).Item("external_value"))
            If String.IsNullOrEmpty(x) Then
                Return String.Empty
            Else
                x = x.Trim()
                Return x
            End If
        Else
            ' If match not found (or multiple found) then return an empty value
            Return String.Empty
        End If
    End Function
    ''' <summary>
    ''' Return remapped value corresponding to the remap code input
    ''' </summary>
    ''' <param name="external_field"></param>
    ''' <param name="external_value"></param>
    ''' <param name="remap_code"></param>
    ''' <param name="rvf"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetCachedRemapInternal(ByVal external_field As String, ByVal external_value As String, ByVal remap_code As String, ByRef rvf As EddPackage) As String
        ' The Static dictionary belongs to this handler instance and lasts as long as it does, so
        ' the first answer for a key is kept even if rt_remap_detail changes later. Note the
        ' parameter order differs from GetRemapInternal: field, value, then remap code.
        Static remapCache As Dictionary(Of String, String) = New Dictionary(Of String, String)
        Static remapKey As String
        ' The key joins the three strings with no separator, and rvf is not part of the key.
        remapKey = remap_code & external_field & external_value
        If (Not remapCache.ContainsKey(remapKey)) Then
            remapCache.Add(remapKey, GetRemapInternal(remap_code, external_field, external_value, rvf))
        End If
        ' Pass-through results (the external value) are cached as well, so a later-added remap row
        ' is not seen for a key already looked up.
        Return remapCache(remapKey)
    End Function
    ''' <summary>
    ''' Return action level for given parameter
    ''' </summary>
    ''' <param name="paramcode"></param>
    ''' <param name="actionlevelcode"></param>
    ''' <param name="rvf"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetCachedActionLevel(ByVal actionlevelcode As String, ByVal paramcode As String, ByRef rvf As EddPackage) As String
        ' A separate per-instance Static cache keyed on action level code followed by parameter
        ' code; empty results are cached too.
        Static remapCache As Dictionary(Of String, String) = New Dictionary(Of String, String)
        Static remapKey As String
        remapKey = actionlevelcode & paramcode
        If (Not remapCache.ContainsKey(remapKey)) Then
            remapCache.Add(remapKey, GetactionLevel(actionlevelcode, paramcode, rvf))
        End If
        Return remapCache(remapKey)
    End Function

#End Region


#Region "GEO EVENTS"

    ''' <summary>
    ''' When facility_code changes in EDGE mode, the row is seeded from the matching dt_facility
    ''' row. The lookup uses e.ProposedValue, the incoming code, rather than the row's current
    ''' value.
    ''' </summary>
    Private Sub FillFacility(ByVal sender As Object, ByVal e As System.Data.DataColumnChangeEventArgs)
        ' Run only for EDGE
        If Not Me.IsEdge Then Return
        Select Case e.Column.ColumnName.ToLower
            Case "facility_code"
                If (Not Efd.package.Tables.Contains("dt_facility")) Then
                    Return
                End If
                ' If several facility rows share the code, only the first returned by Select is
                ' used.
                Dim rows() As DataRow = Efd.package.Tables("dt_facility").Select(String.Format("facility_code = '{0}'", e.ProposedValue.ToString().Replace("'", "''")))
                If rows.Length > 0 Then
                    ' populate columns with corresponding value from the facility table
                    For Each dc As DataColumn In rows(0).Table.Columns
                        ' Only columns present in both tables and still null in the target row are
                        ' filled, so values the user already entered are never overwritten.
                        If e.Row.Table.Columns.Contains(dc.ColumnName) AndAlso e.Row.IsNull(dc.ColumnName) Then ' only populate if column exists in row
                            e.Row(dc.ColumnName) = rows(0)(dc.ColumnName) ' put column value from facility table if row is DBNull and user hasn't changed it already
                        End If
                    Next
                End If
        End Select
    End Sub
    ''' <summary>
    ''' Prefers the last row of Facility_ReadOnly; dt_facility is consulted only when that table
    ''' yields no rows. Returns an empty string when neither source gives a code.
    ''' </summary>
    Private Function GetFacilityCode() As String
        Dim facility_code As String = String.Empty
        ' LIKE '%%' matches every row whose facility_code is not null, so this effectively selects
        ' all rows that have a code.
        Dim rresult = Me.Facility_ReadOnly.Select(String.Format("facility_code like '%%'"))
        If rresult.Length > 0 Then
            If rresult(rresult.Length - 1).Item("facility_code") IsNot DBNull.Value Then
                facility_code = rresult(rresult.Length - 1).Item("facility_code")
            End If
        Else
            If Efd.package.Tables.Contains("dt_facility") Then
                Dim row_loc As DataRow() = Efd.package.Tables("dt_facility").Select(String.Format("facility_code like '%%'"))

                ' Each pass reads Rows(0), so the result is the table's first row's code whenever
                ' at least one row has a non-null facility_code.
                For Each rrow As DataRow In row_loc
                    facility_code = Efd.package.Tables("dt_facility").Rows(0).Item("facility_code").ToString
                Next
            End If
        End If
        Return facility_code
    End Function

    ''' <summary>
    ''' Builds a display suffix in the form " - name", falling back to " - code" when the last
    ''' Facility_ReadOnly row has no name; it returns an empty string when nothing is found. The
    ''' dt_facility branch reads facility_name from the first row only.
    ''' </summary>
    Public Function GetFacilityName() As String
        Dim facility_name As String = String.Empty
        Dim rresult = Me.Facility_ReadOnly.Select(String.Format("facility_code like '%%'"))
        If rresult.Length > 0 Then
            If rresult(rresult.Length - 1).Item("facility_name") IsNot DBNull.Value Then
                ' The leading " - " lets callers append the result directly to a title.
                facility_name = " - " & rresult(rresult.Length - 1).Item("facility_name")
            ElseIf rresult(rresult.Length - 1).Item("facility_code") IsNot DBNull.Value Then
                facility_name = " - " & rresult(rresult.Length - 1).Item("facility_code")
            End If
        Else
            If Efd.package.Tables.Contains("dt_facility") Then
                Dim row_loc As DataRow() = Efd.package.Tables("dt_facility").Select(String.Format("facility_code like '%%'"))

                For Each rrow As DataRow In row_loc
                    facility_name = " - " & Efd.package.Tables("dt_facility").Rows(0).Item("facility_name")
                Next
            End If
        End If
        Return facility_name
    End Function

    ''' <summary>
    ''' Reverses the priority used by GetFacilityCode: a dt_facility table with exactly one row
    ''' wins, and otherwise the last Facility_ReadOnly row is used.
    ''' </summary>
    Private Function GetFacilityCodes() As String
        Dim facility_code As String = String.Empty
        ' Re-reads the table from Efd and stores it in the Facility_ReadOnly field that
        ' GetFacilityCode and GetFacilityName also read.
        Facility_ReadOnly = Efd.Tables("Facility_ReadOnly")
        Dim rresult = Facility_ReadOnly.Select(String.Format("facility_code like '%%'"))

        ' With zero or several dt_facility rows this block is skipped, so no single facility is
        ' chosen from an ambiguous table.
        If Efd.package.Tables.Contains("dt_facility") AndAlso Efd.package.Tables("dt_facility").Rows.Count = 1 Then
            Dim row_loc As DataRow() = Efd.package.Tables("dt_facility").Select(String.Format("facility_code like '%%'"))

            For Each rrow As DataRow In row_loc
                facility_code = Efd.package.Tables("dt_facility").Rows(0).Item("facility_code").ToString
            Next
        End If
        ' Falls back to the read-only table only when dt_facility supplied nothing.
        If facility_code = String.Empty AndAlso rresult.Length > 0 Then
            If rresult(rresult.Length - 1).Item("facility_code") IsNot DBNull.Value Then
                facility_code = rresult(rresult.Length - 1).Item("facility_code")
            End If
        End If
        Return facility_code
    End Function

#End Region

#Region "EDGE REMAP EVENTS"
    'EDF-81_Drill_param remap
    Public Function Get_downforce_param(ByVal eddRow As System.Data.DataRow, ByVal targetRow As System.Data.DataRow) As Object
        ' Each of these drilling lookups resolves a fixed external value under remap code
        ' edge_drilling_param and field drilling_parameter. With no remap row the literal name
        ' itself, such as "downforce", is returned. The row arguments are not used.
        Return GetRemapInternal("edge_drilling_param", "drilling_parameter", "downforce", Me.Efd.package)
    End Function
    Public Function Get_hammer_param(ByVal eddRow As System.Data.DataRow, ByVal targetRow As System.Data.DataRow) As Object
        Return GetRemapInternal("edge_drilling_param", "drilling_parameter", "hammer", Me.Efd.package)
    End Function
    Public Function Get_PID_param(ByVal eddRow As System.Data.DataRow, ByVal targetRow As System.Data.DataRow) As Object
        Return GetRemapInternal("edge_drilling_param", "drilling_parameter", "PID", Me.Efd.package)
    End Function
    Public Function Get_percent_recovery_param(ByVal eddRow As System.Data.DataRow, ByVal targetRow As System.Data.DataRow) As Object
        Return GetRemapInternal("edge_drilling_param", "drilling_parameter", "percent_recovery", Me.Efd.package)
    End Function
    Public Function Get_recovery_length_param(ByVal eddRow As System.Data.DataRow, ByVal targetRow As System.Data.DataRow) As Object
        Return GetRemapInternal("edge_drilling_param", "drilling_parameter", "recovery_length", Me.Efd.package)
    End Function
    Public Function Get_blowcount1_param(ByVal eddRow As System.Data.DataRow, ByVal targetRow As System.Data.DataRow) As Object
        Return GetRemapInternal("edge_drilling_param", "drilling_parameter", "blowcount1", Me.Efd.package)
    End Function
    Public Function Get_blowcount2_param(ByVal eddRow As System.Data.DataRow, ByVal targetRow As System.Data.DataRow) As Object
        Return GetRemapInternal("edge_drilling_param", "drilling_parameter", "blowcount2", Me.Efd.package)
    End Function
    Public Function Get_blowcount3_param(ByVal eddRow As System.Data.DataRow, ByVal targetRow As System.Data.DataRow) As Object
        Return GetRemapInternal("edge_drilling_param", "drilling_parameter", "blowcount3", Me.Efd.package)
    End Function
    Public Function Get_blowcount4_param(ByVal eddRow As System.Data.DataRow, ByVal targetRow As System.Data.DataRow) As Object
        Return GetRemapInternal("edge_drilling_param", "drilling_parameter", "blowcount4", Me.Efd.package)
    End Function
    ''' <summary>
    ''' The generic slots param_1 to param_10 follow the same pattern, so each slot's label comes
    ''' from its own rt_remap_detail row.
    ''' </summary>
    Public Function Get_param_1_param(ByVal eddRow As System.Data.DataRow, ByVal targetRow As System.Data.DataRow) As Object
        Return GetRemapInternal("edge_drilling_param", "drilling_parameter", "param_1", Me.Efd.package)
    End Function
    Public Function Get_param_2_param(ByVal eddRow As System.Data.DataRow, ByVal targetRow As System.Data.DataRow) As Object
        Return GetRemapInternal("edge_drilling_param", "drilling_parameter", "param_2", Me.Efd.package)
    End Function
    Public Function Get_param_3_param(ByVal eddRow As System.Data.DataRow, ByVal targetRow As System.Data.DataRow) As Object
        Return GetRemapInternal("edge_drilling_param", "drilling_parameter", "param_3", Me.Efd.package)
    End Function
    Public Function Get_param_4_param(ByVal eddRow As System.Data.DataRow, ByVal targetRow As System.Data.DataRow) As Object
        Return GetRemapInternal("edge_drilling_param", "drilling_parameter", "param_4", Me.Efd.package)
    End Function
    Public Function Get_param_5_param(ByVal eddRow As System.Data.DataRow, ByVal targetRow As System.Data.DataRow) As Object
        Return GetRemapInternal("edge_drilling_param", "drilling_parameter", "param_5", Me.Efd.package)
    End Function
    Public Function Get_param_6_param(ByVal eddRow As System.Data.DataRow, ByVal targetRow As System.Data.DataRow) As Object
        Return GetRemapInternal("edge_drilling_param", "drilling_parameter", "param_6", Me.Efd.package)
    End Function
    Public Function Get_param_7_param(ByVal eddRow As System.Data.DataRow, ByVal targetRow As System.Data.DataRow) As Object
        Return GetRemapInternal("edge_drilling_param", "drilling_parameter", "param_7", Me.Efd.package)
    End Function
    Public Function Get_param_8_param(ByVal eddRow As System.Data.DataRow, ByVal targetRow As System.Data.DataRow) As Object
        Return GetRemapInternal("edge_drilling_param", "drilling_parameter", "param_8", Me.Efd.package)
    End Function
    Public Function Get_param_9_param(ByVal eddRow As System.Data.DataRow, ByVal targetRow As System.Data.DataRow) As Object
        Return GetRemapInternal("edge_drilling_param", "drilling_parameter", "param_9", Me.Efd.package)
    End Function
    Public Function Get_param_10_param(ByVal eddRow As System.Data.DataRow, ByVal targetRow As System.Data.DataRow) As Object
        Return GetRemapInternal("edge_drilling_param", "drilling_parameter", "param_10", Me.Efd.package)
    End Function


#End Region
    ''' <summary>
    ''' Runs the well-construction checks when a location or segment type changes, and only the
    ''' EDGE_ERR08 check when start_depth changes; any other column is ignored.
    ''' </summary>
    Private Sub CheckWellConstruction_v1(ByVal sender As Object, ByVal e As DataColumnChangeEventArgs)
        Select Case e.Column.ColumnName.ToLower
            ' Each EDGE_ERR07 call receives a pair of segment types and the depth column to
            ' compare. The segment fields are supplied by the handler.
            Case "sys_loc_code", "segment_type"
                '\Starting top of cap :Start depth <= End Depth
                EDGE_ERR010(e)
                'Starting solid well : Segment Start < End Depth
                EDGE_ERR07(e, Me.segment_TOP_OF_CAP, Me.segment_SOLID_WELL_RISER, "start_depth")
                '\Starting Seal: End Depth >= Start Depth 
                EDGE_ERR07(e, Me.segment_GROUTED_ANNULUS, Me.segment_SEAL, "end_depth")
                ' Check Start Screen: End Depth>=Start Depth
                EDGE_ERR07(e, Me.segment_SOLID_WELL_RISER, Me.segment_SCREEN, "end_depth")
                'Starting filter pack : End Depth >= Start Depth
                EDGE_ERR07(e, Me.segment_SEAL, Me.segment_FILTER_PACK, "end_depth")
                '\Starting top of cap :Start depth <= End Depth
                EDGE_ERR010(e)
                ' And Stop<=
                EDGE_ERR08(e)

            ' A start_depth edit affects only the start-versus-stop rule, so the segment-pair
            ' checks are not rerun.
            Case "start_depth"
                ' Depth <= stop
                EDGE_ERR08(e)
            Case Else
                Return
        End Select

    End Sub

    ''' <summary>
    ''' Stores the purge mode in the primaryorsecondary field for later use; it does nothing outside
    ''' EDGE.
    ''' </summary>
    Private Sub getPrimaryorSecondaryPurge(e As DataColumnChangeEventArgs)
        If IsEdge Then
            ' Only "y", in any case, selects secondary; blank, null or any other value selects
            ' primary.
            If e.Row.Item("use_secondary_purge_criteria").ToString.ToLower = "y" Then
                Me.primaryorsecondary = "secondary"
            Else
                Me.primaryorsecondary = "primary"
            End If
        End If
    End Sub
    ''' <summary>
    ''' Skipped while data is loading and outside EDGE, so bulk loads do not trigger per-cell
    ''' validation.
    ''' </summary>
    Private Sub Checklithology_field_geo(ByVal sender As Object, ByVal e As System.Data.DataColumnChangeEventArgs)
        If Me.IsLoading OrElse Not Me.IsEdge Then Return
        Select Case e.Column.ColumnName.ToLower()
            Case "sys_loc_code", "depth"
                EDGE_ERR12(e, "Depth", "End_Depth")
                Return
        End Select
    End Sub
  
    ''' <summary>
    ''' Same guard and check as the lithology handler, but it compares start_depth with End_Depth.
    ''' </summary>
    Private Sub CheckDrillParameter_geo(ByVal sender As Object, ByVal e As System.Data.DataColumnChangeEventArgs)
        If Me.IsLoading OrElse Not Me.IsEdge Then Return
        Select Case e.Column.ColumnName.ToLower()
            Case "sys_loc_code", "start_depth"
                EDGE_ERR12(e, "start_depth", "End_Depth")
                Return
        End Select
    End Sub
    ''' <summary>
    ''' Keeps related tables in step with this field-sample row. Every listed column calls
    ''' UpdateSampleLithologyRecord, but only a sys_sample_code change goes on to rewrite codes in
    ''' the purge, COC and bottle tables.
    ''' </summary>
    Private Sub CheckFieldSample_v1_before_value_change(ByVal sender As Object, ByVal e As DataColumnChangeEventArgs)
        Select Case e.Column.ColumnName.ToLower()
            ' The row still holds its current code here while the incoming one is in
            ' e.ProposedValue. The current code is saved first because the bottle update below
            ' finds its rows by that code.
            Case "sys_sample_code"
                UpdateSampleLithologyRecord(e)
                Me.sysSampleCodeBeforeChange = e.Row.Item("sys_sample_code").ToString
            ' Depth, matrix and method changes only refresh the lithology record and then return.
            Case "start_depth", "sample_matrix_code", "sampling_method", "end_depth"
                UpdateSampleLithologyRecord(e)
                Return
            Case Else
                Return
        End Select

        Dim s As String
        ' Purge and COC rows are linked by parent row ID rather than by sample code, so they can
        ' be found whatever the code was.
        Dim edgeRowId As String = e.Row.Item("EDGE_rowID").ToString
        If (Not String.IsNullOrEmpty(edgeRowId)) Then
            s = String.Format("{0} = '{1}'", Me.edgeParentRowId, edgeRowId)
            ' The purge rows also receive this row's sample_date together with the new code.
            listRowstoUpdates(WaterLevel_Purge, s, e.ProposedValue.ToString(), e.Row.Item("sample_date").ToString())
            listRowstoUpdates(sampleCOCspm, s, e.ProposedValue.ToString(), Nothing)
        End If
        ' Bottle rows are found by the saved sample code, so this step is skipped when that code
        ' was empty.
        If Not String.IsNullOrEmpty(Me.sysSampleCodeBeforeChange) Then
            s = String.Format("{0} = '{1}'", Me.colSysSampleCode, Me.sysSampleCodeBeforeChange.Replace("'", "''"))
            ' When the row has an spm_sample_id, the match is narrowed to bottles with that
            ' sample_id as well.
            If (Not e.Row.IsNull("spm_sample_id")) Then s = String.Format("{0} And sample_id='{1}'", s, e.Row.Item("spm_sample_id").ToString.Replace("'", "''"))
            listRowstoUpdates(contractMagSPM_Bottles, s, e.ProposedValue.ToString(), Nothing)
        End If
    End Sub

End Class
