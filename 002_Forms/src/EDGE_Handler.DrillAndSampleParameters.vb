' Supplies the row-level conditions and value helpers that a custom EDD handler calls while
' mapping an incoming row into drill, downhole, sample and well-construction tables. Each numbered
' conditional tests one source column against the target table named in map_param, records in a
' shared flag that the column exists for that target, and answers whether the row holds a value
' there; the isPopulated functions later report those flags. The other functions derive sample
' codes, dates, depths and diameters from the row and from tables in the loaded package
' (dt_drill_activity, WellConstruction_v1, Location_v1, Well_v1). The depth and well subs write
' their results into related rows instead of returning them, so they change other rows of the same
' location. Nothing in this file sets the three flags back to False.
Option Explicit On
Imports SyreRa.EDP
Imports System.Data
Imports System.Windows.Forms


Partial Public Class EDGE_Handler
    Inherits SyreRa.EDP.EddCustomHandler

    ''' <summary>
    ''' Drill-parameter condition for param_7, where the column must exist and map_param must equal
    ''' "dt_drill_parameter". When both hold, isPopulatedDrillParamBool is set to True before the
    ''' null test, so the flag records that the column is present, not that it holds data. For
    ''' example, a row whose param_7 is DBNull sets the flag yet returns False. Under any other
    ''' target the function returns False without touching the flag.
    ''' </summary>
    Function conditional_dt_drill_parameter_15(ByVal eddRow As System.Data.DataRow) As Boolean
        If (eddRow.Table.Columns.Contains("param_7")) And map_param = "dt_drill_parameter" Then
            isPopulatedDrillParamBool = True
            Return (Not (eddRow.IsNull("param_7")))
        End If
        Return False
    End Function
    ''' <summary>
    ''' Same rule as the param_7 check, applied to param_8.
    ''' </summary>
    Function conditional_dt_drill_parameter_16(ByVal eddRow As System.Data.DataRow) As Boolean
        If (eddRow.Table.Columns.Contains("param_8")) And map_param = "dt_drill_parameter" Then
            isPopulatedDrillParamBool = True
            Return (Not (eddRow.IsNull("param_8")))
        End If
        Return False
    End Function
    ''' <summary>
    ''' Same rule, applied to param_9.
    ''' </summary>
    Function conditional_dt_drill_parameter_17(ByVal eddRow As System.Data.DataRow) As Boolean
        If (eddRow.Table.Columns.Contains("param_9")) And map_param = "dt_drill_parameter" Then
            isPopulatedDrillParamBool = True
            Return (Not (eddRow.IsNull("param_9")))
        End If
        Return False
    End Function
    ''' <summary>
    ''' Same rule, applied to param_10.
    ''' </summary>
    Function conditional_dt_drill_parameter_18(ByVal eddRow As System.Data.DataRow) As Boolean
        If (eddRow.Table.Columns.Contains("param_10")) And map_param = "dt_drill_parameter" Then
            isPopulatedDrillParamBool = True
            Return (Not (eddRow.IsNull("param_10")))
        End If
        Return False
    End Function
    ''' <summary>
    ''' The last drill-parameter check uses the PID column and, like the others, sets the drill flag
    ''' whenever the column exists under the drill target.
    ''' </summary>
    Function conditional_dt_drill_parameter_19(ByVal eddRow As System.Data.DataRow) As Boolean
        If (eddRow.Table.Columns.Contains("PID")) And map_param = "dt_drill_parameter" Then
            isPopulatedDrillParamBool = True
            Return (Not (eddRow.IsNull("PID")))
        End If
        Return False
    End Function
    ''' <summary>
    ''' Ignores the row and returns the flag left by the downhole conditionals, so it reflects only
    ''' calls made before it. Nothing here sets it True unless one of them ran with map_param
    ''' "dt_downhole_point_data" and a matching column.
    ''' </summary>
    Function isPopulateddownhole(ByVal eddRow As System.Data.DataRow) As Boolean
        Return isPopulateddownholeBool
    End Function
    ''' <summary>
    ''' Downhole conditionals 1 to 19 follow one pattern over the columns downforce, hammer,
    ''' blowcount1 to blowcount4, percent_recovery, recovery_length, param_1 to param_10 and PID,
    ''' gated on map_param "dt_downhole_point_data". A present column sets isPopulateddownholeBool
    ''' even when its value is null, and the return is True only for a non-null value.
    ''' </summary>
    Function conditional_dt_downhole_point_data_1(ByVal eddRow As System.Data.DataRow) As Boolean
        If (eddRow.Table.Columns.Contains("downforce")) And map_param = "dt_downhole_point_data" Then
            isPopulateddownholeBool = True
            Return (Not (eddRow.IsNull("downforce")))
        End If
        Return False
    End Function
    Function conditional_dt_downhole_point_data_2(ByVal eddRow As System.Data.DataRow) As Boolean
        If (eddRow.Table.Columns.Contains("hammer")) And map_param = "dt_downhole_point_data" Then
            isPopulateddownholeBool = True
            Return (Not (eddRow.IsNull("hammer")))
        End If
        Return False
    End Function
    Function conditional_dt_downhole_point_data_3(ByVal eddRow As System.Data.DataRow) As Boolean
        If (eddRow.Table.Columns.Contains("blowcount1")) And map_param = "dt_downhole_point_data" Then
            isPopulateddownholeBool = True
            Return (Not (eddRow.IsNull("blowcount1")))
        End If
        Return False
    End Function
    Function conditional_dt_downhole_point_data_4(ByVal eddRow As System.Data.DataRow) As Boolean
        If (eddRow.Table.Columns.Contains("blowcount2")) And map_param = "dt_downhole_point_data" Then
            isPopulateddownholeBool = True
            Return (Not (eddRow.IsNull("blowcount2")))
        End If
        Return False
    End Function
    Function conditional_dt_downhole_point_data_5(ByVal eddRow As System.Data.DataRow) As Boolean
        If (eddRow.Table.Columns.Contains("blowcount3")) And map_param = "dt_downhole_point_data" Then
            isPopulateddownholeBool = True
            Return (Not (eddRow.IsNull("blowcount3")))
        End If
        Return False
    End Function
    Function conditional_dt_downhole_point_data_6(ByVal eddRow As System.Data.DataRow) As Boolean
        If (eddRow.Table.Columns.Contains("blowcount4")) And map_param = "dt_downhole_point_data" Then
            isPopulateddownholeBool = True
            Return (Not (eddRow.IsNull("blowcount4")))
        End If
        Return False
    End Function
    Function conditional_dt_downhole_point_data_7(ByVal eddRow As System.Data.DataRow) As Boolean
        If (eddRow.Table.Columns.Contains("percent_recovery")) And map_param = "dt_downhole_point_data" Then
            isPopulateddownholeBool = True
            Return (Not (eddRow.IsNull("percent_recovery")))
        End If
        Return False
    End Function
    Function conditional_dt_downhole_point_data_8(ByVal eddRow As System.Data.DataRow) As Boolean
        If (eddRow.Table.Columns.Contains("recovery_length")) And map_param = "dt_downhole_point_data" Then
            isPopulateddownholeBool = True
            Return (Not (eddRow.IsNull("recovery_length")))
        End If
        Return False
    End Function
    Function conditional_dt_downhole_point_data_9(ByVal eddRow As System.Data.DataRow) As Boolean
        If (eddRow.Table.Columns.Contains("param_1")) And map_param = "dt_downhole_point_data" Then
            isPopulateddownholeBool = True
            Return (Not (eddRow.IsNull("param_1")))
        End If
        Return False
    End Function
    Function conditional_dt_downhole_point_data_10(ByVal eddRow As System.Data.DataRow) As Boolean
        If (eddRow.Table.Columns.Contains("param_2")) And map_param = "dt_downhole_point_data" Then
            isPopulateddownholeBool = True
            Return (Not (eddRow.IsNull("param_2")))
        End If
        Return False
    End Function
    Function conditional_dt_downhole_point_data_11(ByVal eddRow As System.Data.DataRow) As Boolean
        If (eddRow.Table.Columns.Contains("param_3")) And map_param = "dt_downhole_point_data" Then
            isPopulateddownholeBool = True
            Return (Not (eddRow.IsNull("param_3")))
        End If
        Return False
    End Function
    Function conditional_dt_downhole_point_data_12(ByVal eddRow As System.Data.DataRow) As Boolean
        If (eddRow.Table.Columns.Contains("param_4")) And map_param = "dt_downhole_point_data" Then
            isPopulateddownholeBool = True
            Return (Not (eddRow.IsNull("param_4")))
        End If
        Return False
    End Function
    Function conditional_dt_downhole_point_data_13(ByVal eddRow As System.Data.DataRow) As Boolean
        If (eddRow.Table.Columns.Contains("param_5")) And map_param = "dt_downhole_point_data" Then
            isPopulateddownholeBool = True
            Return (Not (eddRow.IsNull("param_5")))
        End If
        Return False
    End Function
    Function conditional_dt_downhole_point_data_14(ByVal eddRow As System.Data.DataRow) As Boolean
        If (eddRow.Table.Columns.Contains("param_6")) And map_param = "dt_downhole_point_data" Then
            isPopulateddownholeBool = True
            Return (Not (eddRow.IsNull("param_6")))
        End If
        Return False
    End Function
    Function conditional_dt_downhole_point_data_15(ByVal eddRow As System.Data.DataRow) As Boolean
        If (eddRow.Table.Columns.Contains("param_7")) And map_param = "dt_downhole_point_data" Then
            isPopulateddownholeBool = True
            Return (Not (eddRow.IsNull("param_7")))
        End If
        Return False
    End Function
    Function conditional_dt_downhole_point_data_16(ByVal eddRow As System.Data.DataRow) As Boolean
        If (eddRow.Table.Columns.Contains("param_8")) And map_param = "dt_downhole_point_data" Then
            isPopulateddownholeBool = True
            Return (Not (eddRow.IsNull("param_8")))
        End If
        Return False
    End Function
    Function conditional_dt_downhole_point_data_17(ByVal eddRow As System.Data.DataRow) As Boolean
        If (eddRow.Table.Columns.Contains("param_9")) And map_param = "dt_downhole_point_data" Then
            isPopulateddownholeBool = True
            Return (Not (eddRow.IsNull("param_9")))
        End If
        Return False
    End Function
    Function conditional_dt_downhole_point_data_18(ByVal eddRow As System.Data.DataRow) As Boolean
        If (eddRow.Table.Columns.Contains("param_10")) And map_param = "dt_downhole_point_data" Then
            isPopulateddownholeBool = True
            Return (Not (eddRow.IsNull("param_10")))
        End If
        Return False
    End Function
    Function conditional_dt_downhole_point_data_19(ByVal eddRow As System.Data.DataRow) As Boolean
        If (eddRow.Table.Columns.Contains("PID")) And map_param = "dt_downhole_point_data" Then
            isPopulateddownholeBool = True
            Return (Not (eddRow.IsNull("PID")))
        End If
        Return False
    End Function
    ''' <summary>
    ''' An explicit sys_sample_code wins; otherwise a code is built from the location and depths. A
    ''' drill_event of INITIAL, in any case, leaves off the event suffix: location MW-1 from 0 to 2
    ''' gives "MW-1-0-2", while event E2 gives "MW-1-0-2-E2". A null drill_event converts to an
    ''' empty string, so it takes the four-part branch and ends in a trailing hyphen. Upper-casing
    ''' under ConvertToUpper = "Y" applies to explicit codes as well.
    ''' </summary>
    Function Get_sys_sample_code_geo(ByVal eddRow As DataRow)
        Dim ReturnVal As String = String.Empty
        If eddRow("sys_sample_code") IsNot DBNull.Value Then
            ReturnVal = eddRow("sys_sample_code").ToString
        ElseIf eddRow("drill_event").ToString.ToUpper = "INITIAL" Then
            ReturnVal = String.Format("{0}-{1}-{2}", eddRow("sys_loc_code").ToString, eddRow("start_depth").ToString, eddRow("End_Depth").ToString)
        Else
            ReturnVal = String.Format("{0}-{1}-{2}-{3}", eddRow("sys_loc_code").ToString, eddRow("start_depth").ToString, eddRow("End_Depth").ToString, eddRow("drill_event").ToString)
        End If
        If ConvertToUpper = "Y" Then
            Return ReturnVal.ToUpper
        End If
        Return ReturnVal.ToString
    End Function
    ''' <summary>
    ''' Returns start_depth as upper-cased text; a DBNull depth gives an empty string.
    ''' </summary>
    Function Get_drill_depth(ByVal eddRow As DataRow)
        Return eddRow("start_depth").ToString.ToUpper

    End Function
    ''' <summary>
    ''' A filled filtered_date is returned as text. Failing that, a filtered_yn of Y, in any case,
    ''' copies sample_date, converted to String by the assignment. Otherwise, including a Y flag
    ''' with no sample date, the result is an empty string.
    ''' </summary>
    Function Get_filtered_date(ByVal eddRow As System.Data.DataRow)
        'value for filtered_date
        Dim returnVal As String = String.Empty
        If eddRow("filtered_date") IsNot DBNull.Value Then
            returnVal = eddRow("filtered_date").ToString
        ElseIf eddRow("filtered_yn").ToString.ToUpper = "Y" Then
            If eddRow("sample_date") IsNot DBNull.Value Then
                returnVal = eddRow("sample_date")
            End If
        End If
        Return returnVal
    End Function
    ''' <summary>
    ''' Looks up the row's location in the package's dt_drill_activity table and returns, as text,
    ''' the start_date of the first row Select returns. No matching row and a null start_date both
    ''' give DBNull, so callers receive a database null rather than an empty string. Doubling
    ''' apostrophes keeps the filter literal valid: location A'1 is matched as 'A''1'.
    ''' </summary>
    Function FindSampleDate_geo(ByVal eddRow As System.Data.DataRow)
        Dim relatedLocationRows() As DataRow = CType(Efd.package, DataSet).Tables("dt_drill_activity").Select(String.Format("sys_loc_code='{0}'", eddRow("sys_loc_code").ToString.Replace("'", "''")))
        If relatedLocationRows.Length > 0 Then
            If Not relatedLocationRows(0).IsNull("start_date") Then
                Return relatedLocationRows(0)("start_date").ToString
            Else
                Return DBNull.Value
            End If
        Else
            Return DBNull.Value
        End If
    End Function
    ''' <summary>
    ''' Sample-parameter conditionals 1 to 19 repeat the downhole column list, gated on map_param
    ''' "dt_sample_parameter" and setting isPopulatedSampleParamBool. Each family checks its own
    ''' target name, so for a given map_param value only one family can return True.
    ''' </summary>
    Function conditional_dt_sample_parameter_1(ByVal eddRow As System.Data.DataRow) As Boolean
        If (eddRow.Table.Columns.Contains("downforce")) And map_param = "dt_sample_parameter" Then
            isPopulatedSampleParamBool = True
            Return (Not (eddRow.IsNull("downforce")))
        End If
        Return False
    End Function
    Function conditional_dt_sample_parameter_2(ByVal eddRow As System.Data.DataRow) As Boolean
        If (eddRow.Table.Columns.Contains("hammer")) And map_param = "dt_sample_parameter" Then
            isPopulatedSampleParamBool = True
            Return (Not (eddRow.IsNull("hammer")))
        End If
        Return False
    End Function
    Function conditional_dt_sample_parameter_3(ByVal eddRow As System.Data.DataRow) As Boolean
        If (eddRow.Table.Columns.Contains("blowcount1")) And map_param = "dt_sample_parameter" Then
            isPopulatedSampleParamBool = True
            Return (Not (eddRow.IsNull("blowcount1")))
        End If
        Return False
    End Function
    Function conditional_dt_sample_parameter_4(ByVal eddRow As System.Data.DataRow) As Boolean
        If (eddRow.Table.Columns.Contains("blowcount2")) And map_param = "dt_sample_parameter" Then
            isPopulatedSampleParamBool = True
            Return (Not (eddRow.IsNull("blowcount2")))
        End If
        Return False
    End Function
    Function conditional_dt_sample_parameter_5(ByVal eddRow As System.Data.DataRow) As Boolean
        If (eddRow.Table.Columns.Contains("blowcount3")) And map_param = "dt_sample_parameter" Then
            isPopulatedSampleParamBool = True
            Return (Not (eddRow.IsNull("blowcount3")))
        End If
        Return False
    End Function
    Function conditional_dt_sample_parameter_6(ByVal eddRow As System.Data.DataRow) As Boolean
        If (eddRow.Table.Columns.Contains("blowcount4")) And map_param = "dt_sample_parameter" Then
            isPopulatedSampleParamBool = True
            Return (Not (eddRow.IsNull("blowcount4")))
        End If
        Return False
    End Function
    Function conditional_dt_sample_parameter_7(ByVal eddRow As System.Data.DataRow) As Boolean
        If (eddRow.Table.Columns.Contains("percent_recovery")) And map_param = "dt_sample_parameter" Then
            isPopulatedSampleParamBool = True
            Return (Not (eddRow.IsNull("percent_recovery")))
        End If
        Return False
    End Function
    Function conditional_dt_sample_parameter_8(ByVal eddRow As System.Data.DataRow) As Boolean
        If (eddRow.Table.Columns.Contains("recovery_length")) And map_param = "dt_sample_parameter" Then
            isPopulatedSampleParamBool = True
            Return (Not (eddRow.IsNull("recovery_length")))
        End If
        Return False
    End Function
    Function conditional_dt_sample_parameter_9(ByVal eddRow As System.Data.DataRow) As Boolean
        If (eddRow.Table.Columns.Contains("param_1")) And map_param = "dt_sample_parameter" Then
            isPopulatedSampleParamBool = True
            Return (Not (eddRow.IsNull("param_1")))
        End If
        Return False
    End Function
    Function conditional_dt_sample_parameter_10(ByVal eddRow As System.Data.DataRow) As Boolean
        If (eddRow.Table.Columns.Contains("param_2")) And map_param = "dt_sample_parameter" Then
            isPopulatedSampleParamBool = True
            Return (Not (eddRow.IsNull("param_2")))
        End If
        Return False
    End Function
    Function conditional_dt_sample_parameter_11(ByVal eddRow As System.Data.DataRow) As Boolean
        If (eddRow.Table.Columns.Contains("param_3")) And map_param = "dt_sample_parameter" Then
            isPopulatedSampleParamBool = True
            Return (Not (eddRow.IsNull("param_3")))
        End If
        Return False
    End Function
    Function conditional_dt_sample_parameter_12(ByVal eddRow As System.Data.DataRow) As Boolean
        If (eddRow.Table.Columns.Contains("param_4")) And map_param = "dt_sample_parameter" Then
            isPopulatedSampleParamBool = True
            Return (Not (eddRow.IsNull("param_4")))
        End If
        Return False
    End Function
    Function conditional_dt_sample_parameter_13(ByVal eddRow As System.Data.DataRow) As Boolean
        If (eddRow.Table.Columns.Contains("param_5")) And map_param = "dt_sample_parameter" Then
            isPopulatedSampleParamBool = True
            Return (Not (eddRow.IsNull("param_5")))
        End If
        Return False
    End Function
    Function conditional_dt_sample_parameter_14(ByVal eddRow As System.Data.DataRow) As Boolean
        If (eddRow.Table.Columns.Contains("param_6")) And map_param = "dt_sample_parameter" Then
            isPopulatedSampleParamBool = True
            Return (Not (eddRow.IsNull("param_6")))
        End If
        Return False
    End Function
    Function conditional_dt_sample_parameter_15(ByVal eddRow As System.Data.DataRow) As Boolean
        If (eddRow.Table.Columns.Contains("param_7")) And map_param = "dt_sample_parameter" Then
            isPopulatedSampleParamBool = True
            Return (Not (eddRow.IsNull("param_7")))
        End If
        Return False
    End Function
    Function conditional_dt_sample_parameter_16(ByVal eddRow As System.Data.DataRow) As Boolean
        If (eddRow.Table.Columns.Contains("param_8")) And map_param = "dt_sample_parameter" Then
            isPopulatedSampleParamBool = True
            Return (Not (eddRow.IsNull("param_8")))
        End If
        Return False
    End Function
    Function conditional_dt_sample_parameter_17(ByVal eddRow As System.Data.DataRow) As Boolean
        If (eddRow.Table.Columns.Contains("param_9")) And map_param = "dt_sample_parameter" Then
            isPopulatedSampleParamBool = True
            Return (Not (eddRow.IsNull("param_9")))
        End If
        Return False
    End Function
    Function conditional_dt_sample_parameter_18(ByVal eddRow As System.Data.DataRow) As Boolean
        If (eddRow.Table.Columns.Contains("param_10")) And map_param = "dt_sample_parameter" Then
            isPopulatedSampleParamBool = True
            Return (Not (eddRow.IsNull("param_10")))
        End If
        Return False
    End Function
    Function conditional_dt_sample_parameter_19(ByVal eddRow As System.Data.DataRow) As Boolean
        If (eddRow.Table.Columns.Contains("PID")) And map_param = "dt_sample_parameter" Then
            isPopulatedSampleParamBool = True
            Return (Not (eddRow.IsNull("PID")))
        End If
        Return False
    End Function
    ''' <summary>
    ''' Reports the sample flag left by the sample conditionals; the row argument is not used.
    ''' </summary>
    Function isPopulatedSampleParam(ByVal eddRow As System.Data.DataRow) As Boolean
        Return isPopulatedSampleParamBool
    End Function
    ''' <summary>
    ''' Copies a depth between segments of one location inside the row's own table. Field2 names the
    ''' source segment and Field1 the segments to update, while isend chooses end_depth or
    ''' start_depth as the target. The source is the start_depth of a Field2 row, and when no such
    ''' row exists an empty string is written. For example, with Field1 = segment_TOP_OF_CAP, isend
    ''' not "end_depth" and a Field2 row starting at 3.2, each top-of-cap row gets start_depth 3.2,
    ''' that row's depth_unit and end_depth 3.25.
    ''' </summary>
    Sub EDGE_Depth(ByVal eddRow As DataRow, ByVal Field1 As String, ByVal Field2 As String, ByVal isend As String)
        With eddRow
            Dim depth As String = String.Empty
            Dim u As String = String.Empty
            Dim locCode As String = .Item("sys_loc_code").ToString
            Dim incomingRows() As DataRow = .Table.Select(String.Format("sys_loc_code='{0}'", locCode.Replace("'", "''")))
            ' When several Field2 rows share the location, each later one overwrites depth and
            ' unit, so the last row returned by Select wins.
            For Each row As DataRow In incomingRows
                ' Skips the row being processed, so it cannot be its own source.
                If Not row.Equals(eddRow) Then
                    If row("segment_type").ToString = Field2 Then
                        depth = row("start_depth").ToString
                        ' EDGE 4.7.5.16080
                        ' When getting the end depth for a top of cap based on the bottom of seal,
                        ' we actually want the top of the seal as the depth.  That's fine, but we
                        ' also need to capture the depth unit used by the bottom of seal because 
                        ' it may be different than the one originally recorded for the top of cap
                        u = row("depth_unit").ToString
                    End If
                End If
            Next
            Dim locCode1 As String = .Item("sys_loc_code").ToString
            ' Every matching row of the location is changed, not just the first. The set includes
            ' the current row whenever its segment_type equals Field1.
            Dim updateRows() As DataRow = .Table.Select(String.Format("segment_type = '{1}' and sys_loc_code='{0}'", locCode1.Replace("'", "''"), Field1))
            For Each row2 As DataRow In updateRows
                ' Any isend value other than exactly "end_depth" falls into the start-depth
                ' branch.
                If isend = "end_depth" Then
                    row2("end_depth") = depth
                Else
                    row2("start_depth") = depth
                    ' EDGE 4.7.5.16080
                    ' Also need to populate the depth unit if this is for Top of Cap
                    If Field1 = segment_TOP_OF_CAP Then
                        ' The unit comes from the same Field2 row that supplied the depth, so it
                        ' is empty when none matched.
                        row2("depth_unit") = u
                        Dim tmp As Double

                        ' EDGE 4.7.5.16080
                        ' Bottom of seal might not be the deepest segment so just populating
                        ' the bottom of cap with + 0.05 can result in a shallower depth.    
                        ' End Depth is already populated with the screen depth by default.                        
                        If Double.TryParse(depth, tmp) Then
                            ' A depth that does not parse, such as the empty string left when no
                            ' source row matched, leaves end_depth as it was.
                            row2("end_depth") = tmp + 0.05
                        End If
                    ElseIf Field1 = segment_END_CAP Then
                        ' End caps get the same end_depth of start plus 0.05, but their depth_unit
                        ' is left unchanged.
                        Dim tmp As Double
                        If Double.TryParse(depth, tmp) Then
                            row2("end_depth") = tmp + 0.05
                        End If
                    End If
                End If
            Next
        End With
    End Sub
    ''' <summary>
    ''' Derives an outer diameter from three lookups for the row's location: the inner diameter of
    ''' the first solid riser row and of the first screen row in WellConstruction_v1, and the hole
    ''' diameter of the first Location_v1 row. Each falls back to 0 when there is no row, the value
    ''' is null or it does not parse, so a segment with no source still yields 0.05 or 0. The result
    ''' is numeric for listed segments and text otherwise.
    ''' </summary>
    Function GetOuterDiameter(ByVal eddRow As System.Data.DataRow)
        Dim tmpValueRiser As Double = 0.0
        Dim tmpValueScreen As Double = 0.0
        Dim tmpValueHole As Double = 0.0
        Dim tmpMessage As String = String.Empty
        Dim tmpString As String = String.Empty

        With eddRow
            ' Only the first riser row returned is read; only the location value has its
            ' apostrophes doubled.
            Dim RiserrelatedLocationRows() As DataRow = CType(WellConstruction_v1, DataTable).Select(String.Format("segment_type like '" + segment_SOLID_WELL_RISER + "' and sys_loc_code='{0}'", .Item("sys_loc_code").ToString.Replace("'", "''")))
            If RiserrelatedLocationRows.Length > 0 AndAlso (RiserrelatedLocationRows(0).Item("inner_diameter") IsNot DBNull.Value) Then
                Dim tmp As Double
                If Double.TryParse(CType(RiserrelatedLocationRows(0).Item("inner_diameter"), String), tmp) Then
                    tmpValueRiser = tmp
                End If
            End If

            ' The screen lookup mirrors the riser one and feeds the screen, sump and end-cap
            ' cases.
            Dim ScreenrelatedLocationRows() As DataRow = CType(WellConstruction_v1, DataTable).Select(String.Format("segment_type like '" + segment_SCREEN + "' and sys_loc_code='{0}'", .Item("sys_loc_code").ToString.Replace("'", "''")))
            If ScreenrelatedLocationRows.Length > 0 AndAlso (ScreenrelatedLocationRows(0).Item("inner_diameter") IsNot DBNull.Value) Then
                Dim tmp As Double
                If Double.TryParse(CType(ScreenrelatedLocationRows(0).Item("inner_diameter"), String), tmp) Then
                    tmpValueScreen = tmp
                End If

            End If

            ' The hole diameter comes from Location_v1 rather than the construction table and is
            ' keyed only by location.
            Dim HolerelatedLocationRows() As DataRow = CType(Location_v1, DataTable).Select(String.Format("sys_loc_code='{0}'", .Item("sys_loc_code").ToString.Replace("'", "''")))
            If HolerelatedLocationRows.Length > 0 AndAlso (HolerelatedLocationRows(0).Item("hole_diameter") IsNot DBNull.Value) Then
                Dim tmp As Double
                If Double.TryParse(CType(HolerelatedLocationRows(0).Item("hole_diameter"), String), tmp) Then
                    tmpValueHole = tmp
                End If

            End If

            tmpString = .Item("segment_type").ToString

            'Add 0.05 to riser, screen, cap and backfill. Screen +0.05, riser +0.05, top of cap (contained in riser) + 0.05
            Select Case tmpString
                ' Grouted annulus, filter pack and seal take the hole diameter as is. Screen,
                ' sump, end cap, riser and top of cap add 0.05 to the matching inner diameter, so
                ' a screen inner diameter of 2.0 gives 2.05. Protective cover and base backfill
                ' add 0.05 to the hole diameter.
                Case segment_GROUTED_ANNULUS
                    Return tmpValueHole
                Case segment_FILTER_PACK
                    Return tmpValueHole
                ' Case Is = a, b tests both values for equality, so sump shares the screen result.
                Case Is = segment_SCREEN, segment_SUMP
                    Return tmpValueScreen + 0.05
                Case Is = segment_SOLID_WELL_RISER
                    Return tmpValueRiser + 0.05
                Case Is = segment_SEAL
                    Return tmpValueHole
                Case Is = segment_TOP_OF_CAP
                    Return tmpValueRiser + 0.05
                Case Is = segment_PROTECTIVE_COVER, segment_BASE_BACKFILL
                    Return tmpValueHole + 0.05
                Case segment_END_CAP
                    Return tmpValueScreen + 0.05
                Case Else
                    ' Unlisted segments keep their own outer_diameter, returned as text; a null
                    ' gives an empty string.
                    Return .Item("outer_diameter").ToString
            End Select
        End With
    End Function
    ''' <summary>
    ''' Copies the well depth from the first end-cap row of the location in WellConstruction_v1 into
    ''' the first Well_v1 row for the same location. The end cap's start_depth becomes
    ''' depth_of_well, and its depth_unit becomes the well's unit. Each value is written only when
    ''' non-empty, so a missing end cap, or one with a null depth or unit, keeps what the well row
    ''' already holds. With no Well_v1 row nothing is written.
    ''' </summary>
    Sub PopulateWellDepth(ByVal eddRow As DataRow)
        Dim wellDepth As String = String.Empty
        Dim wellDepth_u As String = String.Empty
        Dim reason As String = String.Empty
        With eddRow
            Dim relatedLocationRows() As DataRow = CType(WellConstruction_v1, DataTable).Select(String.Format("segment_type like '" + segment_END_CAP + "' and sys_loc_code='{0}'", .Item("sys_loc_code").ToString.Replace("'", "''")))
            If relatedLocationRows.Length > 0 Then
                If relatedLocationRows(0).Item("start_depth") IsNot DBNull.Value Then
                    wellDepth = CType(relatedLocationRows(0).Item("start_depth"), String)

                End If
                If relatedLocationRows(0).Item("depth_unit") IsNot DBNull.Value Then
                    wellDepth_u = CType(relatedLocationRows(0).Item("depth_unit"), String)
                End If
            End If
            Dim relatedLocationRows2() As DataRow = CType(Well_v1, DataTable).Select(String.Format("sys_loc_code='{0}'", .Item("sys_loc_code").ToString.Replace("'", "''")))
            If relatedLocationRows2.Length > 0 Then

                ' Len of the empty default is 0, so a depth not found above counts as absent.
                If Len(wellDepth) > 0 Then
                    relatedLocationRows2(0).Item("depth_of_well") = wellDepth
                End If

                If Len(wellDepth_u) > 0 Then
                    relatedLocationRows2(0).Item("depth_unit") = wellDepth_u
                End If
            End If
        End With
    End Sub
    ''' <summary>
    ''' Prefixes sys_loc_code with the first element of Efd.CommentIndicator when both start_depth
    ''' and material_type_code are empty. DBNull converts to an empty string, so null fields count
    ''' as empty. A row missing only one of the two is left unchanged, and calling this twice on the
    ''' same row adds the prefix twice.
    ''' </summary>
    Sub CommentEmptyRows(ByVal eddRow As DataRow)
        With eddRow
            'Add comment if no depth or material type
            If Len(.Item("start_depth").ToString) < 1 AndAlso Len(.Item("material_type_code").ToString) < 1 Then
                .Item("sys_loc_code") = Efd.CommentIndicator(0) & .Item("sys_loc_code").ToString
            End If
        End With
    End Sub
    ''' <summary>
    ''' Gives end-cap and top-of-cap rows an end_depth 0.05 greater than their start when end_depth
    ''' is empty, comparing segment types case-insensitively; a start_depth of 10 yields an
    ''' end_depth of 10.05. Rows with a null or non-numeric start_depth, or with end_depth already
    ''' filled, are not changed. It writes the same value EDGE_Depth writes for these segments, but
    ''' takes it from the row's own start_depth.
    ''' </summary>
    Sub FillEmptyCAPDepth(ByVal eddRow As DataRow)
        With eddRow
            If Len(.Item("end_depth").ToString) < 1 AndAlso (.Item("segment_type").ToString.ToUpper = segment_END_CAP.ToUpper Or .Item("segment_type").ToString.ToUpper = segment_TOP_OF_CAP.ToUpper) Then
                Dim tmp As Double
                ' The IsNull test comes first because AndAlso short-circuits, which keeps DBNull
                ' out of the string conversion that TryParse needs.
                If Not .IsNull("start_depth") AndAlso Double.TryParse(eddRow.Item("start_depth"), tmp) Then
                    .Item("end_depth") = tmp + 0.05
                End If
            End If
        End With
    End Sub
End Class
