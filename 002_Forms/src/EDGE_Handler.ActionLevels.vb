' Keeps action-level data in sync with rows of the Efd.package DataSet while they are being
' edited. Both handlers return at once unless IsEdge is set. GetPurgeCalcMethodRef copies a purge
' calculation method from dt_action_level_parameter into the row's calc_vol_purge_method column,
' and Get_purgecalcmethod later turns that stored text into a display label. EDGE_ActionLevel
' checks result_value against the warning limits of every in-season action level and sets or
' clears the AlertLevelExceeded error on that column through the base class. Every lookup is a
' DataTable.Select filter, with single quotes in embedded values doubled so the filter text stays
' valid.
#Region "Imports"

Imports SyreRa.EDD
Imports SyreRa.EDP
Imports SyreRa.ED
Imports SyreRa.EDD.ED
Imports SyreRa.EDD.EDD


Imports SyreRa.edf
Imports System.Text
Imports System.Web
Imports SyreRa.EDP.EDGE
Imports SyreRa.EDGE.DataAccess
Imports SyreRa.EDGE.Validation
Imports Infragistics.Win.UltraWinEditors

Imports EDP = SyreRa.EDP
#End Region


Partial Public Class EDGE_Handler
    Inherits SyreRa.EDP.EddCustomHandler


#Region "DataMembers"

#End Region


#Region "GetPurgeCalcMethodRef"
    ''' <summary>
    ''' Fills calc_vol_purge_method for the changed row. The purge parameter code comes from a
    ''' cached remap, and the action level code from the row's sys_loc_code and primaryorsecondary.
    ''' The catch block is empty, so any failure leaves the column exactly as it was.
    ''' </summary>
    Private Sub GetPurgeCalcMethodRef(ByVal e As DataColumnChangeEventArgs)

        If IsEdge = False Then
            Exit Sub
        End If

        Dim purge_value As String = String.Empty
        Dim actionLevelCode As String = String.Empty


        Dim is_action_level As Boolean
        ' If the remap finds no purge parameter, this is empty and the row takes the clearing
        ' branch below.
        Dim purge_actionparamCode As String = GetCachedRemapInternal("cas_rn", "VOL_PURGE", "edge_alert_purge", Efd.package)
        Dim dr As DataRow

        dr = e.Row

        Try

            Dim syscode As String = dr.Item("sys_loc_code").ToString.Trim
            actionLevelCode = getPurgeActionlevel(syscode, primaryorsecondary).ToString.Trim
            is_action_level = IsActionLevel(syscode)

            Dim purge_calc_method As String = String.Empty

            'Modification start for 'EQUIP_OR_CASING_VOL historical data-3440
            'check for dt_action_level_parameter table exists or not and valid purge parameter, action level code.
            If ((Not (DirectCast(Efd.package, DataSet).Tables.Contains("dt_action_level_parameter"))) OrElse _
                (DirectCast(Efd.package, DataSet).Tables("dt_action_level_parameter").Rows.Count = 0)) OrElse purge_actionparamCode.Length <= 0 OrElse _
                is_action_level = False Then
                ' The column is blanked when the parameter table is missing or empty, when there
                ' is no purge parameter code, or when the location is not an action level. A stale
                ' method therefore does not survive a change to any of these.
                dr("calc_vol_purge_method") = purge_calc_method
            Else

                Dim actinlevelsrc As String = purge_actionparamCode
                Dim workcad As String = String.Empty

                ' A parameter row qualifies only if at least one of action_level,
                ' action_level_note or custom_field_5 is filled in. A row with all three null is
                ' ignored even if its codes match.
                Dim evfquery As String = String.Format("param_code='{0}' and action_level_code='{1}' and (action_level is not null or action_level_note is not null or custom_field_5 is not null)  ", _
                                                       actinlevelsrc.Replace("'", "''"), actionLevelCode.Replace("'", "''"))

                Dim drP() As DataRow = DirectCast(Efd.package, DataSet).Tables("dt_action_level_parameter").Select(evfquery)
                ' Only the first match is used, in whatever order Select returns it. Duplicate
                ' parameter rows beyond the first have no effect.
                If (drP.Length > 0) Then
                    Dim row As DataRow = drP(0)

                    ' When the matching row has no custom_field_5, the existing
                    ' calc_vol_purge_method is kept rather than cleared.
                    If (Not (row.IsNull("custom_field_5"))) Then
                        dr("calc_vol_purge_method") = row("custom_field_5")
                    End If
                End If
            End If
            'Modification end for 'EQUIP_OR_CASING_VOL historical data-3440
        Catch ex As Exception
        End Try
        dr = Nothing

    End Sub

    ''' <summary>
    ''' With no As clause the function returns Object. Callers get a String inside it.
    ''' </summary>
    Public Function Get_purgecalcmethod(ByVal eddRow As DataRow)
        Dim calc_vol_purge_method As String = String.Empty
        ' A DBNull or empty value converts to an empty string here, so both fall through to the
        ' "Well" default at the end.
        If (eddRow.Item("calc_vol_purge_method").ToString.Length > 0) Then
            calc_vol_purge_method = eddRow.Item("calc_vol_purge_method").ToString
            ' The match ignores case. For example, "Equipment Volume" becomes
            ' "Pump+Flowcell+Tubing" and "CASING VOLUME" becomes "Well". Any other text is
            ' returned unchanged, in its original case.
            Select Case calc_vol_purge_method.ToLower
                Case "casing volume"
                    calc_vol_purge_method = "Well"
                Case "equipment volume"
                    calc_vol_purge_method = "Pump+Flowcell+Tubing"
                Case Else
                    calc_vol_purge_method = (eddRow.Item("calc_vol_purge_method").ToString)
            End Select
        Else
            calc_vol_purge_method = "Well"
        End If
        Return calc_vol_purge_method
    End Function
#End Region

#Region "Action Level Validation"
    ''' <summary>
    ''' Decides whether the row's result_value breaks an alert level. Each in-season action level
    ''' makes its own add or remove call in turn, so the error left on the column comes from the
    ''' last level that reached a decision. Levels outside their season make no call at all.
    ''' </summary>
    Private Sub EDGE_ActionLevel(ByVal e As DataColumnChangeEventArgs)
        If IsEdge = False Then
            Exit Sub
        End If
        Dim alertPurgeValue As String = String.Empty
        Dim alertActionLevelCode As String = String.Empty
        Dim is_action_level As Boolean


        Dim rowCounter As Integer = 0
        Dim row As DataRow
        Dim resultDate As Date
        Dim warning_level_value As Double
        Dim warning_level_min_value As Double
        Dim warning_level_seeded As Boolean = False
        Dim warning_level_min_seeded As Boolean = False
        row = e.Row
        Try


            Dim syscode As String = row.Item("sys_loc_code").ToString.Trim
            ' The alert purge value identifies which dt_action_level rows apply to this location.
            alertPurgeValue = getAlertPurgevalue(syscode)
            If (UseFacilityCode.ToUpper = "Y") Then
                ' For example, a purge value of "A" with facility code "F" becomes "A-F". After
                ' bracing below it is "{A-F}".
                alertPurgeValue = alertPurgeValue.ToString + "-" + GetFacilityCode()
            End If
            ' The braces make the LIKE match below hit the whole token inside action_level_desc
            ' rather than any longer text that merely contains it.
            alertPurgeValue = "{" & alertPurgeValue & "}"

            is_action_level = IsActionLevel(syscode)
            Dim waterValue As Double
            ' All of these must hold: both lookup tables exist, the parameter table has rows, and
            ' cas_rn, result_date, result_value and result_unit are present. The location must be
            ' an action level, a sample matrix is required when schemaActionLevelMatrixCheck is
            ' on, and result_value must parse as a Double. If any fails, the error is cleared
            ' instead.
            If (DirectCast(Efd.package, DataSet).Tables.Contains("dt_action_level_parameter") AndAlso _
                DirectCast(Efd.package, DataSet).Tables.Contains("rt_unit_conversion_factor") AndAlso _
                (DirectCast(Efd.package, DataSet).Tables("dt_action_level_parameter").Rows.Count <> 0) AndAlso _
                                                              (Not (row.IsNull("cas_rn") OrElse row.IsNull("result_date") OrElse row.IsNull("result_value") OrElse row.IsNull("result_unit"))) AndAlso (is_action_level) AndAlso _
                                                              (Not (schemaActionLevelMatrixCheck) OrElse (Not (row.IsNull("sample_matrix_code")))) AndAlso _
                                                              (Double.TryParse(row("result_value").ToString, waterValue))) Then
                ' Purge-type action levels are excluded here, because those are handled by the
                ' purge lookup in GetPurgeCalcMethodRef.
                Dim evfquery = String.Format("action_level_desc like '%{0}%' and not action_level_type like '%{1}%'", alertPurgeValue.Replace("'", "''"), "purge")
                ' dt_action_level is not checked for above. If it is absent, the call fails and
                ' the catch block clears the error.
                Dim actionlevelrows As DataRow() = DirectCast(Efd.package, DataSet).Tables("dt_action_level").Select(evfquery)

                ' An unparsable result_date throws here and also ends in the catch block, which
                ' clears the error.
                resultDate = Date.Parse(row("result_date").ToString)
                Dim resultWaterValue As Double = waterValue


                If actionlevelrows.Length > 0 Then
                    For rowCounter = 0 To actionlevelrows.Length - 1
                        Dim arow As DataRow = actionlevelrows(rowCounter)
                        ' Unit conversion below changes waterValue, so each action level starts
                        ' again from the value as reported.
                        waterValue = resultWaterValue
                        alertActionLevelCode = arow.Item("action_level_code").ToString
                        Dim casrn As String = row("cas_rn").ToString.Trim
                        Dim qualifier As String
                        Dim referenceUnit As String = row("result_unit").ToString.Trim
                        Dim season_Start_Month As String
                        Dim season_End_Month As String
                        Dim season_Start_Day As String
                        Dim season_End_Day As String
                        qualifier = row("qualifier").ToString.Trim


                        Dim ssdate As Date
                        Dim estdate As Date
                        Dim sedate As Date = resultDate
                        Dim eedate As Date = resultDate

                        Dim ssyear As String = resultDate.Year.ToString
                        season_Start_Month = arow("season_start_month").ToString
                        season_End_Month = arow("season_end_month").ToString
                        season_Start_Day = arow("season_start_day").ToString
                        season_End_Day = arow("season_end_day").ToString

                        ' Season bounds take the result's own year. For a result of 2023-12-10 and
                        ' a season from 11/1 to 3/31, the start is 2023-11-01 and the end is
                        ' 2023-03-31. The start is after the end and before the result, so the
                        ' level applies.
                        If (Date.TryParse(ssyear + "-" + season_Start_Month + "-" + season_Start_Day, ssdate)) Then
                            sedate = ssdate
                        End If
                        If (Date.TryParse(ssyear + "-" + season_End_Month + "-" + season_End_Day, estdate)) Then
                            eedate = estdate
                        End If

                        ' The result must fall strictly between the season start and end, so a
                        ' result on either boundary date does not match. When the start falls
                        ' after the end, the season wraps past the year end. An empty
                        ' season_start_month makes the level apply all year. If the start date
                        ' does not parse, sedate stays equal to resultDate and the level is
                        ' skipped.
                        If ((Date.Compare(sedate, resultDate) < 0) And (Date.Compare(eedate, resultDate) > 0)) OrElse _
                            (Date.Compare(sedate, eedate) > 0 AndAlso ((Date.Compare(sedate, resultDate) < 0) OrElse (Date.Compare(eedate, resultDate) > 0))) OrElse _
                            Len(season_Start_Month) <= 0 Then

                            If analytic_method.Length > 0 Then
                                analytic_method.Replace("'", "''")
                            End If
                            Dim evfBuilder As New StringBuilder
                            ' The parameter row must match the analyte's cas_rn and this action
                            ' level, carry at least one warning limit, and have a non-empty unit
                            ' to compare against.
                            evfBuilder.Append(String.Format("param_code='{0}' and action_level_code='{1}' and (warning_level is not null or warning_level_min is not null) and unit is not null and LEN(unit) > 0 ", _
                                                            casrn.Replace("'", "''"), alertActionLevelCode.Replace("'", "''")))
                            If (schemaActionLevelMatrixCheck = True) Then
                                ' The filter text above ends with a space, so this clause can be
                                ' appended directly.
                                evfBuilder.Append(String.Format("and matrix='{0}'", row("sample_matrix_code").ToString.Replace("'", "''")))
                            End If


                            ' As in the purge lookup, only the first matching parameter row is
                            ' used.
                            Dim drP() As DataRow = DirectCast(Efd.package, DataSet).Tables("dt_action_level_parameter").Select(evfBuilder.ToString)
                            If (drP.Length > 0) Then

                                Dim row1 As DataRow = drP(0)
                                ' Units are compared ignoring case. Only a real difference
                                ' triggers the conversion lookup.
                                If (referenceUnit.ToLower <> row1.Item("unit").ToString.ToLower) Then 'checking whether rupit and target unit name is same or not UNIT100-1020
                                    Dim evfquery1 As String = String.Format("reported_unit='{0}' and target_unit='{1}'", referenceUnit.Replace("'", "''"), row1("unit").ToString.Replace("'", "''"))
                                    Dim drR() As DataRow = DirectCast(Efd.package, DataSet).Tables("rt_unit_conversion_factor").Select(evfquery1)
                                    ' With no conversion from the reported unit to the target
                                    ' unit, the value cannot be compared. The error is cleared for
                                    ' this level and the loop moves on.
                                    If (drR.Length <= 0) Then
                                        MyBase.RemoveError(e.Row, e.Row.Table.Columns("result_value"), EDP.EddErrors.AlertLevelExceeded)
                                        Continue For
                                    Else
                                        ' The factor multiplies the reported value. For example,
                                        ' 0.5 in a unit whose factor to the target is 1000 becomes
                                        ' 500 before the limit checks.
                                        Dim ConversionFactor As Double = Double.Parse(drR(0)("conversion_factor").ToString)
                                        waterValue = waterValue * ConversionFactor
                                    End If
                                End If

                                ' Both limits set means the value must lie in the closed band
                                ' between them. Meeting a limit exactly still passes.
                                If ((Not (row1.IsNull("warning_level")) AndAlso (Not (row1.IsNull("warning_level_min"))))) Then
                                    Dim wl_value As Double = Double.Parse(row1.Item("warning_level").ToString)
                                    Dim wl_min_value As Double = Double.Parse(row1.Item("warning_level_min").ToString)
                                    ' Each limit of the running band is seeded from the first
                                    ' action level that supplies it. Later levels may only tighten it: the upper
                                    ' limit takes the lower value and the lower limit takes the
                                    ' higher value. For example, a first level of 2..10 and a
                                    ' second of 3..8 gives 3..8. A second level of 1..12 keeps
                                    ' 2..10.
                                    If (Not warning_level_seeded) Then
                                        warning_level_value = Double.Parse(row1.Item("warning_level").ToString)
                                        warning_level_seeded = True
                                    End If
                                    If (Not warning_level_min_seeded) Then
                                        warning_level_min_value = Double.Parse(row1.Item("warning_level_min").ToString)
                                        warning_level_min_seeded = True
                                    End If

                                    If (wl_value > warning_level_value) Then
                                        wl_value = warning_level_value
                                    End If
                                    If (wl_min_value < warning_level_min_value) Then
                                        wl_min_value = warning_level_min_value
                                    End If

                                    ' The tightened band is stored only when the value passes. An
                                    ' out-of-band value leaves the stored limits as they were and
                                    ' goes on to the label check below.
                                    If (waterValue <= wl_value AndAlso waterValue >= wl_min_value) Then
                                        MyBase.RemoveError(e.Row, e.Row.Table.Columns("result_value"), EDP.EddErrors.AlertLevelExceeded)
                                        warning_level_value = wl_value
                                        warning_level_min_value = wl_min_value
                                        Continue For
                                    End If
                                ElseIf (Not (row1.IsNull("warning_level"))) Then
                                    ' With only an upper limit, the value passes when it is at or
                                    ' below the tightest upper limit seen so far.
                                    Dim wl_value As Double = Double.Parse(row1.Item("warning_level").ToString)
                                    If (Not warning_level_seeded) Then
                                        warning_level_value = Double.Parse(row1.Item("warning_level").ToString)
                                        warning_level_seeded = True
                                    End If
                                    If (wl_value > warning_level_value) Then
                                        wl_value = warning_level_value
                                    End If
                                    If (waterValue <= wl_value) Then

                                        MyBase.RemoveError(e.Row, e.Row.Table.Columns("result_value"), EDP.EddErrors.AlertLevelExceeded)
                                        warning_level_value = wl_value
                                        Continue For
                                    End If
                                ElseIf (Not (row1.IsNull("warning_level_min"))) Then
                                    ' With only a lower limit, the value passes when it is at or
                                    ' above the tightest lower limit seen so far.
                                    Dim wl_min_value As Double = Double.Parse(row1.Item("warning_level_min").ToString)
                                    If (Not warning_level_min_seeded) Then
                                        warning_level_min_value = Double.Parse(row1.Item("warning_level_min").ToString)
                                        warning_level_min_seeded = True
                                    End If
                                    If (wl_min_value < warning_level_min_value) Then
                                        wl_min_value = warning_level_min_value
                                    End If
                                    If (waterValue >= wl_min_value) Then
                                        MyBase.RemoveError(e.Row, e.Row.Table.Columns("result_value"), EDP.EddErrors.AlertLevelExceeded)
                                        warning_level_min_value = wl_min_value
                                        Continue For
                                    End If
                                Else
                                    'Mapped "null" values when result_value is clear. Resolves URS00000537 

                                    MyBase.RemoveError(e.Row, e.Row.Table.Columns("result_value"), EDP.EddErrors.AlertLevelExceeded)
                                    Continue For
                                End If


                                ' Reaching here means the value fell outside this level's limits.
                                ' The note decides the outcome. A ">" qualifier together with a
                                ' note of ">ok" in any case clears the error. Every other
                                ' combination adds it. The two tests that follow are exact
                                ' opposites, so exactly one of them runs.
                                Dim valueAlertLabel As String = row1.Item("warning_level_note").ToString

                                'Below Condition Added to correct and allow Validation Value for the Blank in the SYSTEM-2393
                                ''''If qualifer as > and alert label as >ok then value and alert level should be removed  
                                'Modification Start for PARAM_QUALIFIER-128 , PARAM_QUALIFIER-259
                                If qualifier = ">" AndAlso valueAlertLabel.ToLower = ">ok" Then
                                    MyBase.RemoveError(e.Row, e.Row.Table.Columns("result_value"), EDP.EddErrors.AlertLevelExceeded)
                                End If
                                'If qualifier is not (>..) and alert level is not equal to >ok throw error 
                                If qualifier <> ">" OrElse valueAlertLabel.ToLower <> ">ok" Then 'SYSTEM-1988
                                    'If values not exist then Add Alert Level Exceeded Behavior
                                    MyBase.AddError(e.Row, e.Row.Table.Columns("result_value"), EDP.EddErrors.AlertLevelExceeded)
                                End If
                                'Modification End for PARAM_QUALIFIER-128 , PARAM_QUALIFIER-259
                            Else
                                ' No parameter row matches this analyte and action level, so this
                                ' level clears the error.
                                MyBase.RemoveError(e.Row, e.Row.Table.Columns("result_value"), EDP.EddErrors.AlertLevelExceeded)
                            End If
                        End If

                    Next
                Else
                    ' No non-purge action level matches this location's purge value, so nothing
                    ' can be exceeded.
                    MyBase.RemoveError(e.Row, e.Row.Table.Columns("result_value"), EDP.EddErrors.AlertLevelExceeded)
                End If

            Else
                ' The preconditions above were not met, so any earlier AlertLevelExceeded error on
                ' result_value is removed.
                MyBase.RemoveError(e.Row, e.Row.Table.Columns("result_value"), EDP.EddErrors.AlertLevelExceeded)
            End If
        Catch ex As Exception
            ' Any failure, such as a bad date, a missing table or an unparsable limit or factor,
            ' ends with the error cleared rather than raised.
            MyBase.RemoveError(e.Row, e.Row.Table.Columns("result_value"), EDP.EddErrors.AlertLevelExceeded)
        End Try
        row = Nothing
    End Sub
#End Region

End Class
