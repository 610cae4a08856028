' Queries the field-result, water-level purge and action-level tables held by Efd, and keeps
' FieldRequired, BadDKey and HasCheck flags on data rows in step with what each row holds. The
' lookup functions build a DataTable.Select filter from their arguments with String.Format. They
' read the first matching row or all of them, and return a number, a joined string, or zero or
' empty when nothing matches. The row checks take a DataColumnChangeEventArgs, read e.Row, and
' call AddError or RemoveError per column, so each call recomputes the flags from the row's
' current values instead of piling them up. GetVariance compares three readings or differences
' against an action level, and CalculateStDev turns running sums into a sample or population
' standard deviation.
Imports SyreRa.EDP
Imports System.Data
Imports SyreRa.Common
Imports System.Text.RegularExpressions


Partial Public Class EDGE_Handler
    Inherits EddCustomHandler

#Region "Regular Code"


    ''' <summary>
    ''' Return the last Field Result value for analyte  based on the conditions
    ''' Return 0 if no Analytes found 
    ''' </summary>
    ''' <param name="casrn"></param>
    ''' <param name="sys_loc_code"></param>
    ''' <param name="sys_sample_code"></param>
    ''' <param name="start_date"></param>
    ''' <param name="end_date"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetLastFRvalue(casrn As String, sys_loc_code As String, sys_sample_code As String, start_date As String, end_date As String) As Double
        ' Stays 0 when no row matches, so a caller cannot tell a missing result from a real
        ' reading of zero.
        Dim fvalue As Double = 0.0#
        ' start_date and end_date go into quoted literals with >= and <=, so both ends of the
        ' window are inclusive; the descending sort puts the newest result first.
        Dim drfr As DataRow() = Efd.Tables("FieldResults_v1").Select(String.Format("sys_loc_code='{0}' and sys_sample_code='{1}' and result_date>='{2}' and result_date<='{3}'  and cas_rn='{4}' ", sys_loc_code, sys_sample_code, start_date, end_date, casrn), " result_date desc")

        If drfr.Length > 0 Then
            ' Only the newest row is read. Double.Parse throws when result_value is null or not
            ' numeric, because a DBNull gives empty text.
            fvalue = Double.Parse(drfr(0)("result_value").ToString())
        End If

        Return fvalue
    End Function

    ''' <summary>
    ''' Returns the newest result for a location, sample and CAS number with no date window, as the
    ''' value, a pipe, then the date text, for example "12.5|" followed by result_date; returns
    ''' empty when nothing matches.
    ''' </summary>
    Public Function GetMaxResultDateValue(casrn As String, sys_loc_code As String, sys_sample_code As String) As String

        Dim fvalue As String = String.Empty
        ' Single quotes in the location and sample codes are doubled so they stay inside the
        ' quoted filter literals; casrn is inserted as given.
        Dim drfr As DataRow() = Efd.Tables("FieldResults_v1").Select(String.Format("sys_loc_code='{0}' and sys_sample_code='{1}'  and cas_rn='{2}' ", sys_loc_code.Replace("'", "''"), sys_sample_code.Replace("'", "''"), casrn), " result_date desc")

        If drfr.Length > 0 Then
            ' Value and date are joined with one pipe, so the value text must not itself contain a
            ' pipe if the two parts are to be split apart again.
            fvalue = drfr(0)("result_value").ToString() + "|" + drfr(0)("result_date").ToString()
        End If

        Return fvalue
    End Function
    ''' <summary>
    ''' Returns the result_date text of the row with the highest result_value inside the inclusive
    ''' date window, or an empty string when no row matches.
    ''' </summary>
    Public Function GetMaxFRvalueDate(casrn As String, sys_loc_code As String, sys_sample_code As String, start_date As String, end_date As String) As String
        Dim f_r_value_date As String = String.Empty
        Dim maxfrvalue As Double = 0.0#
        Dim cnt As Integer = 0
        ' No sort order is given, so when several rows share the maximum value, the one met first
        ' in Select's order decides the date.
        Dim drfr As DataRow() = Efd.Tables("FieldResults_v1").Select(String.Format("sys_loc_code='{0}' and sys_sample_code='{1}' and result_date>='{2}' and result_date<='{3}'  and cas_rn='{4}' ", sys_loc_code, sys_sample_code, start_date, end_date, casrn))
        If drfr.Length > 0 Then
            For Each r As DataRow In drfr
                ' The first row seeds the maximum, so negative readings work. Starting from 0.0
                ' would never pick a maximum below zero; with values -3 and -1 the date of -1 is
                ' returned.
                If cnt = 0 Then
                    maxfrvalue = Double.Parse(r("result_value").ToString())
                    f_r_value_date = r("result_date").ToString()
                Else
                    ' Only a strictly greater value replaces the current one. With values 2, 5, 5
                    ' the date of the first 5 is kept. A non-numeric result_value throws here as
                    ' in GetLastFRvalue.
                    If Double.Parse(r("result_value").ToString()) > maxfrvalue Then
                        maxfrvalue = Double.Parse(r("result_value").ToString())
                        f_r_value_date = r("result_date").ToString()
                    End If
                End If
                cnt = cnt + 1
            Next

        End If

        Return f_r_value_date
    End Function
    ''' <summary>
    ''' Builds a key from getAlertPurgevalue for the location, wraps it in braces, and looks for a
    ''' dt_action_level row whose type contains "purge" and whose description contains that braced
    ''' key; returns that row's action_level_code or an empty string.
    ''' </summary>
    Private Function getPurgeActionlevel(sys_loc_code As String, primaryorsecondary As String) As String
        Dim actionlevel_type As String = "purge"
        Dim actionvalue As String = String.Empty
        Dim actionlevelcode As String = String.Empty
        ' The value is turned to text and trimmed so surrounding spaces do not end up inside the
        ' LIKE pattern.
        actionvalue = getAlertPurgevalue(sys_loc_code).ToString.Trim
        ' With UseFacilityCode "Y" in any case, a purge value X and facility code F, the key
        ' becomes "{X-F}"; otherwise it is "{X}".
        If UseFacilityCode.ToUpper = "Y" Then
            actionvalue = actionvalue + "-" + GetFacilityCode()
        End If
        ' The braces are part of the pattern, so a match needs the braced key to appear inside
        ' action_level_desc, not just the bare value.
        actionvalue = "{" + actionvalue + "}"
        If primaryorsecondary.ToLower = "secondary" Then
            ' For "secondary" in any case, the code must also contain the primaryorsecondary text
            ' as passed, which narrows the match to secondary levels.
            Dim rowactionlevel As DataRow() = Efd.package.Tables("dt_action_level").Select(String.Format("action_level_type like '%{0}%' and action_level_desc like '%{1}%' and action_level_code like '%{2}%'", actionlevel_type, actionvalue, primaryorsecondary))
            If rowactionlevel.Length > 0 Then
                actionlevelcode = rowactionlevel(0)("action_level_code").ToString
            End If
        Else
            ' Any other argument, "primary" included, matches on type and description alone, so
            ' the first row in table order is taken whatever its code contains.
            Dim rowactionlevel1 As DataRow() = Efd.package.Tables("dt_action_level").Select(String.Format("action_level_type like '%{0}%' and action_level_desc like '%{1}%'", actionlevel_type, actionvalue))
            If rowactionlevel1.Length > 0 Then
                actionlevelcode = rowactionlevel1(0)("action_level_code").ToString
            End If
        End If

        Return actionlevelcode
    End Function

    ''' <summary>
    ''' Returns the trimmed text of the named column from the first WaterLevel_Purge row for the
    ''' location and sample, or empty when no row matches; field must name a column of that table or
    ''' the indexer throws.
    ''' </summary>
    Public Function ReturnValueFromWLpurge(sys_loc_code As String, sys_sample_code As String, field As String) As String
        Dim val As String = String.Empty
        Dim rowWLpurge As DataRow() = Efd.Tables("WaterLevel_Purge").Select(String.Format("sys_loc_code='{0}' and sys_sample_code='{1}'", sys_loc_code, sys_sample_code))
        If rowWLpurge.Length > 0 Then
            val = rowWLpurge(0)(field).ToString().Trim
        End If
        Return val
    End Function

    ''' <summary>
    ''' Same lookup as ReturnValueFromWLpurge, fixed to start_reading_date and returned without
    ''' trimming.
    ''' </summary>
    Private Function PurgeStartDateTime(sys_loc_code As String, sys_sample_code As String) As String
        Dim val As String = String.Empty
        Dim rowWLpurge As DataRow() = Efd.Tables("WaterLevel_Purge").Select(String.Format("sys_loc_code='{0}' and sys_sample_code='{1}'", sys_loc_code, sys_sample_code))
        If rowWLpurge.Length > 0 Then
            val = rowWLpurge(0)("start_reading_date").ToString()
        End If
        Return val
    End Function
    ''' <summary>
    ''' Column-change check for purge rows. The text in calc_vol_purge_method picks which
    ''' measurement columns are required. Each branch clears FieldRequired on the columns its method
    ''' does not use, then adds or removes it on the ones it needs, so a method change leaves no
    ''' stale flags.
    ''' </summary>
    Friend Sub EDGE_PurgeRequiredFields(e As System.Data.DataColumnChangeEventArgs)

        Dim row As DataRow
        row = e.Row
        ' The checks run only for Edge rows outside loading whose method is not null. A non-null
        ' empty method falls to Case Else.
        If IsEdge AndAlso Not IsLoading AndAlso Not row.IsNull("calc_vol_purge_method") Then


            ' purge_vol_calc is cleared up front because only the historical method requires it;
            ' every other branch leaves it cleared.
            RemoveError(e.Row, e.Row.Table.Columns("purge_vol_calc"), EddErrors.FieldRequired)
            ' Matching is on lowercased but untrimmed text, so "Pump+Tubing" picks the first case
            ' while a trailing space sends the value to Case Else.
            Select Case row("calc_vol_purge_method").ToString.ToLower

                Case "pump+tubing"
                    RemoveError(e.Row, e.Row.Table.Columns("flowcell_vol"), EddErrors.FieldRequired)
                    RemoveError(e.Row, e.Row.Table.Columns("measured_depth_of_well"), EddErrors.FieldRequired)
                    RemoveError(e.Row, e.Row.Table.Columns("well_diameter"), EddErrors.FieldRequired)
                    RemoveError(e.Row, e.Row.Table.Columns("diameter_unit"), EddErrors.FieldRequired)
                    ' A value counts as missing when it is null or its text is empty. Or evaluates
                    ' both sides, which is harmless because ToString on DBNull gives empty text.
                    If (row.IsNull("water_level_depth") Or (row("water_level_depth").ToString.Length <= 0)) Then
                        AddError(e.Row, e.Row.Table.Columns("water_level_depth"), EddErrors.FieldRequired)
                    Else
                        RemoveError(e.Row, e.Row.Table.Columns("water_level_depth"), EddErrors.FieldRequired)
                    End If

                    If (row.IsNull("pump_vol") Or (row("pump_vol").ToString.Length <= 0)) Then
                        AddError(e.Row, e.Row.Table.Columns("pump_vol"), EddErrors.FieldRequired)
                    Else
                        RemoveError(e.Row, e.Row.Table.Columns("pump_vol"), EddErrors.FieldRequired)
                    End If

                    If (row.IsNull("tubing_length") Or (row("tubing_length").ToString.Length <= 0)) Then
                        AddError(e.Row, e.Row.Table.Columns("tubing_length"), EddErrors.FieldRequired)
                    Else
                        RemoveError(e.Row, e.Row.Table.Columns("tubing_length"), EddErrors.FieldRequired)
                    End If

                    If (row.IsNull("tubing_diam") Or (row("tubing_diam").ToString.Length <= 0)) Then
                        AddError(e.Row, e.Row.Table.Columns("tubing_diam"), EddErrors.FieldRequired)
                    Else
                        RemoveError(e.Row, e.Row.Table.Columns("tubing_diam"), EddErrors.FieldRequired)
                    End If

                    If (row.IsNull("tubing_diam_unit") Or (row("tubing_diam_unit").ToString.Length <= 0)) Then
                        AddError(e.Row, e.Row.Table.Columns("tubing_diam_unit"), EddErrors.FieldRequired)
                    Else
                        RemoveError(e.Row, e.Row.Table.Columns("tubing_diam_unit"), EddErrors.FieldRequired)
                    End If
                Case "pump+flowcell+tubing"
                    '-- flowcell_vol and tubing_diam_unit, tubing_diam and tubing_length information must be uploaded for the method selected.
                    RemoveError(e.Row, e.Row.Table.Columns("measured_depth_of_well"), EddErrors.FieldRequired)
                    RemoveError(e.Row, e.Row.Table.Columns("well_diameter"), EddErrors.FieldRequired)
                    ' pump_vol is cleared here, the reverse of pump+tubing, while
                    ' water_level_depth and the three tubing columns are required in both methods.
                    RemoveError(e.Row, e.Row.Table.Columns("pump_vol"), EddErrors.FieldRequired)
                    RemoveError(e.Row, e.Row.Table.Columns("diameter_unit"), EddErrors.FieldRequired)
                    If (row.IsNull("water_level_depth") Or (row("water_level_depth").ToString.Length <= 0)) Then
                        AddError(e.Row, e.Row.Table.Columns("water_level_depth"), EddErrors.FieldRequired)
                    Else
                        RemoveError(e.Row, e.Row.Table.Columns("water_level_depth"), EddErrors.FieldRequired)
                    End If
                    If (row.IsNull("tubing_length") Or (row("tubing_length").ToString.Length <= 0)) Then
                        AddError(e.Row, e.Row.Table.Columns("tubing_length"), EddErrors.FieldRequired)
                    Else
                        RemoveError(e.Row, e.Row.Table.Columns("tubing_length"), EddErrors.FieldRequired)
                    End If

                    If (row.IsNull("tubing_diam") Or (row("tubing_diam").ToString.Length <= 0)) Then
                        AddError(e.Row, e.Row.Table.Columns("tubing_diam"), EddErrors.FieldRequired)
                    Else
                        RemoveError(e.Row, e.Row.Table.Columns("tubing_diam"), EddErrors.FieldRequired)
                    End If

                    If (row.IsNull("tubing_diam_unit") Or (row("tubing_diam_unit").ToString.Length <= 0)) Then
                        AddError(e.Row, e.Row.Table.Columns("tubing_diam_unit"), EddErrors.FieldRequired)
                    Else
                        RemoveError(e.Row, e.Row.Table.Columns("tubing_diam_unit"), EddErrors.FieldRequired)
                    End If

                    If (row.IsNull("flowcell_vol") Or (row("flowcell_vol").ToString.Length <= 0)) Then
                        AddError(e.Row, e.Row.Table.Columns("flowcell_vol"), EddErrors.FieldRequired)

                    Else
                        RemoveError(e.Row, e.Row.Table.Columns("flowcell_vol"), EddErrors.FieldRequired)

                    End If
                ' The well method needs the well's geometry: well_diameter, diameter_unit,
                ' water_level_depth and measured_depth_of_well. All pump, tubing and flowcell
                ' columns are cleared.
                Case "well"
                    RemoveError(e.Row, e.Row.Table.Columns("flowcell_vol"), EddErrors.FieldRequired)
                    RemoveError(e.Row, e.Row.Table.Columns("tubing_diam"), EddErrors.FieldRequired)
                    RemoveError(e.Row, e.Row.Table.Columns("tubing_diam_unit"), EddErrors.FieldRequired)
                    RemoveError(e.Row, e.Row.Table.Columns("tubing_length"), EddErrors.FieldRequired)
                    RemoveError(e.Row, e.Row.Table.Columns("pump_vol"), EddErrors.FieldRequired)

                    If (row.IsNull("well_diameter") Or (row("well_diameter").ToString.Length <= 0)) Then
                        AddError(e.Row, e.Row.Table.Columns("well_diameter"), EddErrors.FieldRequired)
                    Else
                        RemoveError(e.Row, e.Row.Table.Columns("well_diameter"), EddErrors.FieldRequired)
                    End If

                    If (row.IsNull("diameter_unit") Or (row("diameter_unit").ToString.Length <= 0)) Then
                        AddError(e.Row, e.Row.Table.Columns("diameter_unit"), EddErrors.FieldRequired)
                    Else
                        RemoveError(e.Row, e.Row.Table.Columns("diameter_unit"), EddErrors.FieldRequired)
                    End If
                    If (row.IsNull("water_level_depth") Or (row("water_level_depth").ToString.Length <= 0)) Then
                        AddError(e.Row, e.Row.Table.Columns("water_level_depth"), EddErrors.FieldRequired)
                    Else
                        RemoveError(e.Row, e.Row.Table.Columns("water_level_depth"), EddErrors.FieldRequired)
                    End If

                    If (row.IsNull("measured_depth_of_well") Or (row("measured_depth_of_well").ToString.Length <= 0)) Then
                        AddError(e.Row, e.Row.Table.Columns("measured_depth_of_well"), EddErrors.FieldRequired)
                    Else
                        RemoveError(e.Row, e.Row.Table.Columns("measured_depth_of_well"), EddErrors.FieldRequired)
                    End If

                ' well_l/f is the well case with diameter_unit dropped from the required set.
                Case "well_l/f"
                    RemoveError(e.Row, e.Row.Table.Columns("flowcell_vol"), EddErrors.FieldRequired)
                    RemoveError(e.Row, e.Row.Table.Columns("tubing_diam"), EddErrors.FieldRequired)
                    RemoveError(e.Row, e.Row.Table.Columns("tubing_diam_unit"), EddErrors.FieldRequired)
                    RemoveError(e.Row, e.Row.Table.Columns("tubing_length"), EddErrors.FieldRequired)
                    RemoveError(e.Row, e.Row.Table.Columns("pump_vol"), EddErrors.FieldRequired)
                    RemoveError(e.Row, e.Row.Table.Columns("diameter_unit"), EddErrors.FieldRequired)
                    If (row.IsNull("well_diameter") Or (row("well_diameter").ToString.Length <= 0)) Then
                        AddError(e.Row, e.Row.Table.Columns("well_diameter"), EddErrors.FieldRequired)
                    Else
                        RemoveError(e.Row, e.Row.Table.Columns("well_diameter"), EddErrors.FieldRequired)
                    End If

                    If (row.IsNull("water_level_depth") Or (row("water_level_depth").ToString.Length <= 0)) Then
                        AddError(e.Row, e.Row.Table.Columns("water_level_depth"), EddErrors.FieldRequired)
                    Else
                        RemoveError(e.Row, e.Row.Table.Columns("water_level_depth"), EddErrors.FieldRequired)
                    End If
                    If (row.IsNull("measured_depth_of_well") Or (row("measured_depth_of_well").ToString.Length <= 0)) Then
                        AddError(e.Row, e.Row.Table.Columns("measured_depth_of_well"), EddErrors.FieldRequired)
                    Else
                        RemoveError(e.Row, e.Row.Table.Columns("measured_depth_of_well"), EddErrors.FieldRequired)
                    End If


                ' historical clears every measurement column and requires only purge_vol_calc, so
                ' the clear made before the Select is undone when that column is empty.
                Case "historical"
                    RemoveError(e.Row, e.Row.Table.Columns("flowcell_vol"), EddErrors.FieldRequired)
                    RemoveError(e.Row, e.Row.Table.Columns("tubing_diam"), EddErrors.FieldRequired)
                    RemoveError(e.Row, e.Row.Table.Columns("tubing_diam_unit"), EddErrors.FieldRequired)
                    RemoveError(e.Row, e.Row.Table.Columns("tubing_length"), EddErrors.FieldRequired)
                    RemoveError(e.Row, e.Row.Table.Columns("pump_vol"), EddErrors.FieldRequired)
                    RemoveError(e.Row, e.Row.Table.Columns("measured_depth_of_well"), EddErrors.FieldRequired)
                    RemoveError(e.Row, e.Row.Table.Columns("well_diameter"), EddErrors.FieldRequired)
                    RemoveError(e.Row, e.Row.Table.Columns("diameter_unit"), EddErrors.FieldRequired)
                    RemoveError(e.Row, e.Row.Table.Columns("water_level_depth"), EddErrors.FieldRequired)
                    If (row.IsNull("purge_vol_calc") Or (row("purge_vol_calc").ToString.Length <= 0)) Then
                        AddError(e.Row, e.Row.Table.Columns("purge_vol_calc"), EddErrors.FieldRequired)
                    Else
                        RemoveError(e.Row, e.Row.Table.Columns("purge_vol_calc"), EddErrors.FieldRequired)
                    End If

                ' Any method text not listed gets the same required set as well_l/f:
                ' well_diameter, water_level_depth and measured_depth_of_well.
                Case Else
                    RemoveError(e.Row, e.Row.Table.Columns("flowcell_vol"), EddErrors.FieldRequired)
                    RemoveError(e.Row, e.Row.Table.Columns("tubing_diam"), EddErrors.FieldRequired)
                    RemoveError(e.Row, e.Row.Table.Columns("tubing_diam_unit"), EddErrors.FieldRequired)
                    RemoveError(e.Row, e.Row.Table.Columns("tubing_length"), EddErrors.FieldRequired)
                    RemoveError(e.Row, e.Row.Table.Columns("pump_vol"), EddErrors.FieldRequired)
                    RemoveError(e.Row, e.Row.Table.Columns("diameter_unit"), EddErrors.FieldRequired)

                    If (row.IsNull("well_diameter") Or (row("well_diameter").ToString.Length <= 0)) Then
                        AddError(e.Row, e.Row.Table.Columns("well_diameter"), EddErrors.FieldRequired)
                    Else
                        RemoveError(e.Row, e.Row.Table.Columns("well_diameter"), EddErrors.FieldRequired)
                    End If

                    If (row.IsNull("water_level_depth") Or (row("water_level_depth").ToString.Length <= 0)) Then
                        AddError(e.Row, e.Row.Table.Columns("water_level_depth"), EddErrors.FieldRequired)
                    Else
                        RemoveError(e.Row, e.Row.Table.Columns("water_level_depth"), EddErrors.FieldRequired)
                    End If
                    If (row.IsNull("measured_depth_of_well") Or (row("measured_depth_of_well").ToString.Length <= 0)) Then
                        AddError(e.Row, e.Row.Table.Columns("measured_depth_of_well"), EddErrors.FieldRequired)
                    Else
                        RemoveError(e.Row, e.Row.Table.Columns("measured_depth_of_well"), EddErrors.FieldRequired)
                    End If

            End Select
        Else
            ' When the checks do not apply, every column this handler can flag is cleared, so a
            ' row whose method becomes null, or one changed while IsLoading is set, keeps no
            ' FieldRequired flag from here.
            RemoveError(e.Row, e.Row.Table.Columns("flowcell_vol"), EddErrors.FieldRequired)
            RemoveError(e.Row, e.Row.Table.Columns("tubing_diam"), EddErrors.FieldRequired)
            RemoveError(e.Row, e.Row.Table.Columns("tubing_diam_unit"), EddErrors.FieldRequired)
            RemoveError(e.Row, e.Row.Table.Columns("tubing_length"), EddErrors.FieldRequired)
            RemoveError(e.Row, e.Row.Table.Columns("pump_vol"), EddErrors.FieldRequired)
            RemoveError(e.Row, e.Row.Table.Columns("measured_depth_of_well"), EddErrors.FieldRequired)
            RemoveError(e.Row, e.Row.Table.Columns("water_level_depth"), EddErrors.FieldRequired)
            RemoveError(e.Row, e.Row.Table.Columns("well_diameter"), EddErrors.FieldRequired)
            RemoveError(e.Row, e.Row.Table.Columns("purge_vol_calc"), EddErrors.FieldRequired)
            RemoveError(e.Row, e.Row.Table.Columns("diameter_unit"), EddErrors.FieldRequired)
        End If
        row = Nothing

    End Sub
    Friend Sub EDGE_updatecontainer(e As System.Data.DataColumnChangeEventArgs)
        If Not IsEdge Or IsLoading Then
            Return
        End If
    End Sub

    ''' <summary>
    ''' Runs when IsEdge is set and Comp_Check is "y" in any case. Unlike the other checks it does
    ''' not test IsLoading. A row with composite_yn "y" needs both sample dates.
    ''' </summary>
    Friend Sub CompositeCheck(ByVal e As System.Data.DataColumnChangeEventArgs)
        If Not IsEdge OrElse Comp_Check.ToLower <> "y" Then
            Return
        End If

        Dim row As DataRow
        row = e.Row
        ' A null composite_yn changes nothing, so flags set by an earlier change stay until the
        ' column gets a value.
        If Not row("composite_yn") Is DBNull.Value Then
            If row("composite_yn").ToString.ToLower = "y" Then
                ' Only DBNull counts as missing here; the empty-text test used in the purge checks
                ' is not applied.
                If row("sample_start_date") Is DBNull.Value Then
                    AddError(e.Row, e.Row.Table.Columns("sample_start_date"), EddErrors.FieldRequired)
                Else
                    RemoveError(e.Row, e.Row.Table.Columns("sample_start_date"), EddErrors.FieldRequired)
                End If

                If row("sample_end_date") Is DBNull.Value Then
                    AddError(e.Row, e.Row.Table.Columns("sample_end_date"), EddErrors.FieldRequired)
                Else
                    RemoveError(e.Row, e.Row.Table.Columns("sample_end_date"), EddErrors.FieldRequired)
                End If

                ' Composite rows clear BadDKey on both dates, so flags left from a time the row
                ' was non-composite are removed.
                RemoveError(e.Row, e.Row.Table.Columns("sample_start_date"), EddErrors.BadDKey)
                RemoveError(e.Row, e.Row.Table.Columns("sample_end_date"), EddErrors.BadDKey)
            Else
                ' For a non-composite row, a date is flagged BadDKey only when it holds a value.
                If row("sample_start_date") Is DBNull.Value Then
                    RemoveError(e.Row, e.Row.Table.Columns("sample_start_date"), EddErrors.BadDKey)
                Else
                    AddError(e.Row, e.Row.Table.Columns("sample_start_date"), EddErrors.BadDKey)
                End If
                If row("sample_end_date") Is DBNull.Value Then
                    RemoveError(e.Row, e.Row.Table.Columns("sample_end_date"), EddErrors.BadDKey)
                Else
                    AddError(e.Row, e.Row.Table.Columns("sample_end_date"), EddErrors.BadDKey)
                End If
            End If
        End If
        row = Nothing

    End Sub


    ''' <summary>
    ''' Flags filtered_screened with HasCheck when the number in filter_type does not fit the
    ''' choice: "filtered" needs 0.45 or 0.5, "screened" needs 10, with either a point or a comma as
    ''' decimal mark.
    ''' </summary>
    Friend Sub FilteredCheck(ByVal e As System.Data.DataColumnChangeEventArgs)
        If Not IsEdge Or IsLoading Then
            Return
        End If

        Dim filtered_screened As String = "filtered_screened"
        Dim filter_type As String = "filter_type"
        Dim filter_size As String = String.Empty
        Dim filter_size_x As String = String.Empty
        Dim row As DataRow = e.Row

        ' Cleared first so that every path that does not add the flag ends with none, including
        ' when either column is null.
        RemoveError(e.Row, e.Row.Table.Columns(filtered_screened), EddErrors.HasCheck)

        If Not (row(filtered_screened) Is DBNull.Value) AndAlso Not (row(filter_type) Is DBNull.Value) Then

            ' Everything but digits, points and commas is stripped, so "0.45 um" becomes "0.45",
            ' "none" becomes empty, and "0.45, 2 stage" becomes "0.45,2", which then fails the
            ' check.
            filter_size_x = Regex.Replace(row(filter_type).ToString.ToLower, "[^,.0-9]", "")

            ' An empty numeric part, or a filtered_screened value other than filtered or screened,
            ' skips the size test and leaves no flag.
            If (row(filtered_screened).ToString.ToLower = "filtered" AndAlso filter_size_x.Length > 0) Then

                ' The test is on exact text, so "0.450" or ".45" is flagged even though it equals
                ' 0.45 as a number.
                If (filter_size_x.ToString.Trim() = "0.45" OrElse filter_size_x.ToString.Trim() = "0.5" OrElse filter_size_x.ToString.Trim() = "0.50" OrElse filter_size_x.ToString.Trim() = "0,45" OrElse filter_size_x.ToString.Trim() = "0,5" OrElse filter_size_x.ToString.Trim() = "0,50") Then
                    RemoveError(e.Row, e.Row.Table.Columns(filtered_screened), EddErrors.HasCheck)
                Else
                    AddError(e.Row, e.Row.Table.Columns(filtered_screened), EddErrors.HasCheck)
                End If

            ElseIf (row(filtered_screened).ToString.ToLower = "screened" AndAlso filter_size_x.Length > 0) Then
                ' Also exact text, so "10.00" or "10,00" is flagged.
                If (filter_size_x.ToString.Trim() = "10" OrElse filter_size_x.ToString.Trim() = "10.0" OrElse filter_size_x.ToString.Trim() = "10,0") Then
                    RemoveError(e.Row, e.Row.Table.Columns(filtered_screened), EddErrors.HasCheck)
                Else
                    AddError(e.Row, e.Row.Table.Columns(filtered_screened), EddErrors.HasCheck)
                End If
            Else
                RemoveError(e.Row, e.Row.Table.Columns(filtered_screened), EddErrors.HasCheck)
            End If

        End If
        row = Nothing

    End Sub
    ''' <summary>
    ''' This function determines the variance between the more
    ''' then 3 FR values
    ''' </summary>
    ''' <param name="casrn"></param>
    ''' <param name="sys_loc_code"></param>
    ''' <param name="sys_sample_code"></param>
    ''' <param name="start_date"></param>
    ''' <param name="end_date"></param>
    ''' <param name="actionlevel"></param>
    ''' <param name="percent"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetVariance(casrn As String, sys_loc_code As String, sys_sample_code As String, start_date As String, end_date As String, actionlevel As Double, percent As Double) As Boolean
        'getting the last 3 field result and check the vaiance based on the percent parameter value
        Dim bval As Boolean = False
        ' Returns True only when at least three rows fall in the window and the action level
        ' passes the comparison that percent selects; otherwise False.
        Dim actval As Double()
        Dim avg As Double()
        Dim i As Integer = 0

        ' Rows come newest first, so index 0 is the latest reading. The array avg is grown with
        ' actval, so it ends up as long as the row count. For percent 0 and 1 only the first n-1
        ' slots are filled, and the last one stays 0.
        Dim drfr As DataRow() = Efd.Tables("FieldResults_v1").Select(String.Format("sys_loc_code='{0}' and sys_sample_code='{1}' and result_date>='{2}' and result_date<='{3}'  and cas_rn='{4}' ", sys_loc_code, sys_sample_code, start_date, end_date, casrn), "result_date DESC")
        If drfr.Length > 0 Then
            For Each dataf As DataRow In drfr

                ReDim Preserve avg(i)
                ReDim Preserve actval(i)
                actval(i) = Double.Parse(dataf("result_value").ToString())

                ' The first row has nothing to pair with, so it only fills actval(0).
                If i > 0 Then

                    If percent = 0 Or percent = 1 Then
                        ' Example with readings 5, 3, 4, newest first: the differences are 2 and 1
                        ' and avg(2) stays 0, so percent 0 with an action level of 2 returns True.
                        avg(i - 1) = Math.Abs(actval(i) - actval(i - 1))
                    Else
                        ' For any other percent, each slot holds the reading itself, newest
                        ' first, so avg(0) is the latest value.
                        avg(i - 1) = actval(i - 1)
                        avg(i) = actval(i)
                    End If

                End If
                i = i + 1
            Next

            ' This needs at least three rows. For percent 0 and 1 with exactly three, avg(2) is the
            ' unfilled slot and compares as 0.
            If avg.Length > 2 Then
                ' percent picks a comparison mode, not a percentage. Exact values 0 and 3 use >=,
                ' 2 uses a strict >, and 1 scales the differences by 100. Any other value, such as
                ' 2.5, matches no case and leaves the result False.
                Select Case percent
                    Case 0
                        If actionlevel >= avg(0) And actionlevel >= avg(1) And actionlevel >= avg(2) Then
                            bval = True
                        End If
                    Case 1

                        ' Example: differences 0.02 and 0.01 scale to 2 and 1, and the unfilled
                        ' slot to 0, so an action level of 2 passes.
                        If actionlevel >= avg(0) * 100 And actionlevel >= avg(1) * 100 And actionlevel >= avg(2) * 100 Then
                            bval = True
                        End If

                    Case 2 'maxmdq <  actionlevel

                        ' Compares the three newest readings themselves, so all must be strictly
                        ' below the action level; readings 4, 3, 2 pass at 5 and fail at 4.
                        If actionlevel > avg(0) And actionlevel > avg(1) And actionlevel > avg(2) Then
                            bval = True
                        End If

                    Case 3 'Getting that value maxfrvalue >= actionlevel
                        ' Same test on the readings with >=, so a reading equal to the action
                        ' level still passes; readings 4, 3, 2 pass at 4.
                        If actionlevel >= avg(0) And actionlevel >= avg(1) And actionlevel >= avg(2) Then
                            bval = True
                        End If
                End Select
            End If
        End If
        Return bval
    End Function
#Region "	General Functions"


    ''' <summary>
    ''' Uses the one-pass formula: variance = (n*sumSquares - sum^2) / (n*(n - d)), with d 0 for a
    ''' whole population and 1 for a sample, then takes the square root.
    ''' </summary>
    Private Shared Function CalculateStDev(ByVal values() As Double, ByVal entirePopulation As Boolean) As Double
        ' taken from the Help file for CVErr
        Dim StDev As Double
        Dim curr As Double
        Dim count As Integer
        Dim intDivider As Integer
        Dim sum As Double
        Dim sumSquares As Double

        count = 0
        sum = 0
        sumSquares = 0

        ' intDivider turns the n*(n-1) sample divisor into n*n for a population.
        If entirePopulation Then
            intDivider = 0
        Else
            intDivider = 1
        End If

        For Each curr In values
            sum += curr
            sumSquares += curr * curr
            count += 1
        Next curr

        ' With fewer than two values the result is 0.
        If count > 1 Then
            StDev = (count * sumSquares - (sum * sum))
            ' A numerator that is negative from rounding, or tiny next to sum squared, is treated
            ' as no spread, so Sqrt never gets a negative. Values that sum to zero give an
            ' infinite or NaN ratio, which fails this test and goes on to the division.
            If (StDev / (sum * sum)) < 0.000000000000001 OrElse StDev < 0 Then
                StDev = 0
            Else
                ' Example for 2, 4, 6 as a sample: n=3, sum=12, sumSquares=56, numerator
                ' 3*56-144=24, divided by 3*2 gives 4, and the square root is 2. As a population
                ' the divisor is 9, giving about 1.633.
                StDev = StDev / (count * (count - intDivider))
            End If
            CalculateStDev = Math.Sqrt(StDev)

        Else
            CalculateStDev = 0
        End If

    End Function
#End Region


#End Region
End Class
