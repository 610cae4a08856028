' Pre-fills new rows and derives calculated field results for the field data tables. The new-row
' routines take sampler, technician, sample date and start depth from General_Info, the location
' chooser and earlier records. The column-change routines compute alkalinity and purge flow rates:
' they read paired readings through GetResultValueAH and the GetprevResult* lookups, then write
' back through UpdateResultValue, which upserts a FieldResults_v1 row keyed on location, sample,
' timestamp, fraction and cas_rn. Dates in those filters are matched as text in MyDateformat plus
' " HH:mm:ss", so every reader and writer must use that format. Both calculations run only when
' IsEdge is set and IsLoading is not.
Imports SyreRa.EDP
Imports SyreRa.Common
Imports SyreRa.EDGE.Forms
Imports SyreRa.EDGE.Extra.Helpers
Imports SyreRa.EDGE

Partial Public Class EDGE_Handler
    Inherits EddCustomHandler

#Region "DOC EVENT HANDLING"


    ' event hanlder for new record


    Private Sub NewSampleRecord(ByVal sender As Object, ByVal e As System.Data.DataTableNewRowEventArgs)

        'Copy Sampler to the New Sample Records
        If Efd.Tables.Contains("General_Info") AndAlso e.Row.IsNull("sampler") Then
            ' The sampler default is taken only when the new row has none. It comes from the first
            ' General_Info row that is not a comment row and has sampler_1 filled.
            Dim gi As EddTable = Efd.Tables("General_Info")
            Dim ra() As DataRow = gi.Select()
            For Each r As DataRow In ra
                ' Comment rows, as judged by IsCommentRow, are skipped, so their text never
                ' reaches the sampler column.
                If gi.IsCommentRow(r) Then Continue For
                If r.IsNull("sampler_1") = False Then
                    e.Row("sampler") = r("sampler_1")
                    ' Exit For stops at the first usable sampler, so later General_Info rows never
                    ' override it.
                    Exit For
                End If
            Next
        End If


        ' During a TableNewRow event the new row is not yet in Rows, so this count covers existing
        ' rows only. On an empty table no date or depth default is copied.
        If e.Row.Table.Rows.Count > 0 Then
            Dim sys_loc_code As String = e.Row("sys_loc_code").ToString()
            ' if no sys_loc_code passed in (SDT-SAMPLE table doesn't have sys_loc_code), return the last location loaded in main EDGE form location chooser.
            If String.IsNullOrEmpty(sys_loc_code) AndAlso SyreRa.EDGE.Forms.Main.GetInstance IsNot Nothing AndAlso SyreRa.EDGE.Forms.Main.GetInstance.GetLocationChooser IsNot Nothing Then
                ' The last selected location in the chooser is the fallback. With nothing
                ' selected, sys_loc_code stays empty and is passed on as is.
                Dim locations As List(Of DataRow) = SyreRa.EDGE.Forms.Main.GetInstance.GetLocationChooser.GetSelectedLocations()
                If locations.Count > 0 Then
                    sys_loc_code = locations(locations.Count - 1)("sys_loc_code").ToString()
                End If
            End If

            ' If the helper returns no row for this location, both the sample_date and the
            ' start_depth defaults below are skipped.
            Dim last_row As DataRow = SyreRa.EDGE.Extra.Helpers.EDPHelper.ReturnLatestRecord(e.Row.Table, "sample_date", sys_loc_code)

            If Not last_row Is Nothing Then
                If e.Row.IsNull("sample_date") Then
                    Dim lastDate As DateTime
                    ' When the previous date parses, its day is reused. Otherwise the current date
                    ' and time in the short "g" format is used. If neither auto-date option is on,
                    ' sample_date stays null.
                    If last_row IsNot Nothing AndAlso (DateTime.TryParse(last_row("sample_date").ToString(), lastDate)) Then
                        ' UseCurrentTimeForAutoDate takes precedence over AutoFillSampleDate. It
                        ' combines the previous record's day ("d" format) with the current clock
                        ' time ("t" format), both in the current culture.
                        If OptionsEdge.GetInstance.UseCurrentTimeForAutoDate Then
                            e.Row("sample_date") = lastDate.Date.ToString("d") + " " + DateTime.Now.ToString("t")
                        ElseIf OptionsEdge.GetInstance.AutoFillSampleDate Then
                            e.Row("sample_date") = lastDate.Date.ToString("d")
                        End If
                    Else
                        e.Row("sample_date") = DateTime.Now.ToString("g")
                    End If
                End If
                ' A new interval starts where the previous one ended, e.g. if the last record ends
                ' at 5, the new start_depth is 5. An explicitly supplied start_depth is left
                ' alone.
                If e.Row.IsNull("start_depth") Then
                    e.Row("start_depth") = last_row("end_depth")
                End If
            End If
        End If

    End Sub
    ' End New Sample Row

    ' event hanlder for new record


    Private Sub NewGenericRecord(ByVal sender As Object, ByVal e As System.Data.DataTableNewRowEventArgs)

        Dim st As String = String.Empty
        ' The sender's text is compared case-insensitively with table names to choose the column
        ' that receives the sampler.
        st = sender.ToString

        Dim replace_value As Boolean = False
        ' g_count - 1 indexes the last General_Info row, which is the only row consulted here.
        Dim g_count As Integer = Efd.Tables("General_Info").Rows.Count
        Dim col_name As String = String.Empty
        ' Only locationparameter_v1 (measured_by), waterlevel_v1 and soilgas (technician) map to a
        ' column. Any other sender leaves col_name empty.
        If st.ToLower = "locationparameter_v1" Then
            col_name = "measured_by"
        ElseIf st.ToLower = "waterlevel_v1" Or st.ToLower = "soilgas" Then
            col_name = "technician"
        End If
        ' With several General_Info rows, the last row's sampler_1 is copied whenever it is not
        ' null. With exactly one row, it is copied unless its sampler_1 is exactly the first
        ' comment indicator followed by "sampler_1". With zero rows, nothing is copied. In every
        ' case the target column must still be null.
        If Efd.Tables.Contains("General_Info") AndAlso Efd.Tables("General_Info").Rows.Count > 1 AndAlso Efd.Tables("General_Info").Rows.Item(g_count - 1).IsNull("sampler_1") = False AndAlso e.Row.IsNull(col_name) = True Then
            replace_value = True
        ElseIf Efd.Tables.Contains("General_Info") AndAlso Efd.Tables("General_Info").Rows.Count = 1 AndAlso Not (Efd.Tables("General_Info").Rows.Item(g_count - 1).Item("sampler_1").ToString.Equals(CommentIndicator(0).ToString & "sampler_1")) AndAlso e.Row.IsNull(col_name) = True Then
            replace_value = True
        End If

        If (replace_value) Then
            ' Unlike NewSampleRecord, there is no search through the rows here. Only the last
            ' row's sampler_1 is used.
            e.Row(col_name) = Efd.Tables("General_Info").Rows.Item(g_count - 1).Item("sampler_1")
        End If

    End Sub


    ''' <summary>
    ''' Returns the cas_rn of the first "Alkalinity" group member whose remark contains lookupcode,
    ''' such as "{ALK}". The result is cached per code.
    ''' </summary>
    Public Function GetALKCasrn(ByVal lookupcode As String) As String
        ' A Static local in an instance method keeps one dictionary per handler instance. It is
        ' never cleared, so later edits to rt_mth_anl_group_member are not seen for codes already
        ' looked up.
        Static casrnDictionary As New Dictionary(Of String, String)

        If casrnDictionary.ContainsKey(lookupcode) = False Then
            Dim methodGroupCode As String = "Alkalinity"
            ' When several remarks contain the code, rows(0) wins, so the order returned by Select
            ' decides.
            Dim rows() As DataRow = Efd.package.Tables("rt_mth_anl_group_member").Select(String.Format("method_analyte_group_code='{0}' and remark like '%{1}%'", methodGroupCode, lookupcode))
            If rows.Length > 0 Then
                casrnDictionary.Add(lookupcode, rows(0).Item("cas_rn"))
            Else
                ' A miss is cached as an empty string. Callers treat an empty code as "not
                ' configured" and skip their calculation.
                casrnDictionary.Add(lookupcode, String.Empty)
            End If
        End If
        Return casrnDictionary(lookupcode)
    End Function

    ''' <summary>
    ''' Same query as GetALKCasrn, but it returns default_units and keeps its own cache, so the two
    ''' lookups are filled independently.
    ''' </summary>
    Public Function GetALKCasrnUnit(ByVal lookupcode As String) As String
        Static unitDictionary As New Dictionary(Of String, String)

        If unitDictionary.ContainsKey(lookupcode) = False Then
            Dim methodGroupCode As String = "Alkalinity"
            Dim rows() As DataRow = Efd.package.Tables("rt_mth_anl_group_member").Select(String.Format("method_analyte_group_code='{0}' and remark like '%{1}%'", methodGroupCode, lookupcode))
            If rows.Length > 0 Then
                unitDictionary.Add(lookupcode, rows(0).Item("default_units"))
            Else
                unitDictionary.Add(lookupcode, String.Empty)
            End If
        End If
        Return unitDictionary(lookupcode)
    End Function

    Private Sub UpdateResultValue(ByVal casrn As String, ByVal sys_loc_code As String, ByVal sys_sample_code As String, ByVal fraction As String, ByVal curr_date As Date, ByVal value As String, ByVal unit As String, ByVal matrix As String, ByVal remark As String, ByVal task As String, ByVal analytic_method As String)
        ' New rows receive result_date in this same text format, so later exact-match lookups in
        ' GetResultValueAH find them.
        Dim dateformat As String = MyDateformat + " HH:mm:ss"
        ' Quotes in the location and sample codes are doubled for the filter expression. Fraction
        ' and casrn go in unchanged.
        Dim rows() As DataRow = Efd.Tables("FieldResults_v1").Select(String.Format("sys_loc_code='{0}' and sys_sample_code='{1}' and result_date='{2}' and fraction='{3}' and cas_rn='{4}'", sys_loc_code.Replace("'", "''"), sys_sample_code.Replace("'", "''"), curr_date.ToString(dateformat), fraction, casrn))
        If rows.Length > 0 Then
            ' On a match only result_value changes. Unit, matrix, remark, task and method keep the
            ' values already stored.
            rows(0).Item("result_value") = value
        Else
            ' If no row matches, a full row is built from the arguments, so one call both creates
            ' and later updates the derived result.
            Dim new_row As DataRow = Efd.Tables("FieldResults_v1").NewRow
            new_row("sys_loc_code") = sys_loc_code
            new_row("sys_sample_code") = sys_sample_code
            new_row("result_date") = curr_date.ToString(dateformat)
            new_row("fraction") = fraction
            new_row("cas_rn") = casrn
            new_row("result_value") = value
            new_row("result_unit") = unit
            new_row("sample_matrix_code") = matrix
            new_row("remark") = remark
            new_row("task_code") = task
            new_row("analytic_method") = analytic_method
            Efd.Tables("FieldResults_v1").Rows.Add(new_row)
        End If
    End Sub
    Private Sub UpdateFieldSampleValue(ByVal [field] As String, ByVal sys_sample_code As String, ByVal value As String, ByVal unit As String)
        ' Only the first FieldSample_v1 row with this sample code is updated. If none exists,
        ' nothing happens.
        Dim rows() As DataRow = Efd.Tables("FieldSample_v1").Select(String.Format("sys_sample_code='{0}'", sys_sample_code.Replace("'", "''")))
        If rows.Length > 0 Then
            ' The stored text is the value, a space and the unit, e.g. "5.25 mg/L".
            rows(0).Item([field]) = value.ToString() + " " + unit
        End If
    End Sub

    Public Sub RefreshPurgeValue(ByVal casrn As String, ByVal sys_loc_code As String, ByVal sys_sample_code As String, ByVal start_date As String)
        Dim val As String = String.Empty

        ' Selects every result for this cas_rn whose result_date is earlier than start_date.
        ' Fraction is not part of the filter.
        Dim rows() As DataRow = Efd.Tables("FieldResults_v1").Select(String.Format("sys_loc_code='{0}' and sys_sample_code='{1}' and result_date<'{2}'  and cas_rn='{3}' ", sys_loc_code.Replace("'", "''"), sys_sample_code.Replace("'", "''"), start_date, casrn))

        If rows.Length > 0 Then
            For Each r As DataRow In rows
                ' Assigning result_value to itself still goes through the DataRow setter, which
                ' raises the column change events again. Any calculation hooked on result_value
                ' therefore re-runs for each selected row.
                r("result_value") = r("result_value")
            Next
        End If
    End Sub

    Public Function GetResultValueAH(ByVal casrn As String, ByVal sys_loc_code As String, ByVal sys_sample_code As String, ByVal fraction As String, ByVal curr_date As Date) As String

        Dim value As String
        Dim dateformat As String = MyDateformat + " HH:mm:ss"
        ' The match on result_date is exact to the second, so two readings pair up only when they
        ' share the same timestamp text.
        Dim s As String = String.Format("sys_loc_code='{0}' and sys_sample_code='{1}' and result_date='{2}' and fraction='{3}' and cas_rn='{4}'", sys_loc_code.Replace("'", "''"), sys_sample_code.Replace("'", "''"), curr_date.ToString(dateformat), fraction, casrn)

        Dim rows() As DataRow = Efd.Tables("FieldResults_v1").Select(s)
        If rows.Length > 0 Then
            ' A DBNull result_value turns into an empty string, the same value returned when no
            ' row matches.
            value = rows(0).Item("result_value").ToString()
        Else
            value = String.Empty
        End If
        Return value
    End Function
    Public Function GetprevResultDate(ByVal casrn As String, ByVal sys_loc_code As String, ByVal sys_sample_code As String, ByVal fraction As String, ByVal curr_date As Date, ByVal currentDataRow As DataRow) As String

        Dim value As String
        Dim dateformat As String = MyDateformat + " HH:mm:ss"
        ' Strictly earlier timestamps only. Sorting newest first means the first qualifying row is
        ' the immediately preceding reading.
        Dim s As String = String.Format("sys_loc_code='{0}' and sys_sample_code='{1}' and result_date<'{2}' and fraction='{3}' and cas_rn='{4}' ", sys_loc_code.Replace("'", "''"), sys_sample_code.Replace("'", "''"), curr_date.ToString(dateformat), fraction, casrn)

        Dim rows() As DataRow = Efd.Tables("FieldResults_v1").Select(s, "result_date DESC")
        If rows.Length > 0 Then
            'We do not care about aliase items
            For Each Row As DataRow In rows
                ' Row.Equals compares references, so only the very DataRow passed in is skipped.
                ' It does not skip other rows with the same values.
                If Not Row.Equals(currentDataRow) Then
                    ' The date is returned as text through ToString, so its shape follows the
                    ' column type and the current culture. Callers parse it back with
                    ' DateTime.Parse.
                    value = Row.Item("result_date").ToString()
                    Return value
                End If
            Next
        End If
        value = String.Empty
        Return value
    End Function

    Public Function GetprevResultValueAH(ByVal casrn As String, ByVal sys_loc_code As String, ByVal sys_sample_code As String, ByVal fraction As String, ByVal curr_date As Date) As String

        Dim value As String
        Dim dateformat As String = MyDateformat + " HH:mm:ss"
        ' Same filter and ordering as GetprevResultDate, so in the usual case this returns the
        ' value from the row whose date that method returns. This method does not exclude a given
        ' row.
        Dim rows() As DataRow = Efd.Tables("FieldResults_v1").Select(String.Format("sys_loc_code='{0}' and sys_sample_code='{1}' and result_date<'{2}' and fraction='{3}' and cas_rn='{4}' ", sys_loc_code.Replace("'", "''"), sys_sample_code.Replace("'", "''"), curr_date.ToString(dateformat), fraction, casrn), "result_date DESC")
        If rows.Length > 0 Then
            value = rows(0).Item("result_value").ToString()
        Else
            value = String.Empty
        End If

        Return value
    End Function


    Private Sub EDGE_Alk_Calc(ByVal e As System.Data.DataColumnChangeEventArgs)

        Dim unnit As String = "mg/L"

        ' Nothing is recalculated while IsLoading is set, so loading existing data does not
        ' rewrite ALK results.
        If IsEdge And IsLoading = False Then

            Dim alk As String = GetALKCasrn("{ALK}")
            Dim vol As String = GetALKCasrn("{VOL}")
            Dim titrator As String = GetALKCasrn("{TITRATOR}")

            unnit = GetALKCasrnUnit("{ALK}")

            ' Only edits to a VOL or TITRATOR row start the calculation. The ALK row that this
            ' method writes does not match either code.
            If (e.Row.Item("cas_rn").ToString = vol) Or (e.Row.Item("cas_rn").ToString = titrator) Then

                Dim row As DataRow = e.Row
                Try

                    ' Every key field of the edited row must be filled before the partner readings
                    ' can be looked up.
                    If vol.Length > 0 AndAlso titrator.Length > 0 AndAlso alk.Length > 0 AndAlso row.IsNull("cas_rn") = False AndAlso row.IsNull("result_value") = False AndAlso row.IsNull("sys_sample_code") = False AndAlso row.IsNull("sys_loc_code") = False _
                        AndAlso row.IsNull("result_date") = False Then

                        Dim cal_result As Double
                        Dim titrator_parsed As Double
                        Dim volstr_parsed As Double
                        Dim vol_result As Double = -1
                        Dim titrator_result As Double = -1

                        ' If result_date cannot be converted to Date, the exception falls into the
                        ' empty Catch below and nothing is written.
                        Dim curr_date As Date = CType(row("result_date"), Date)
                        Dim curr_sys_sample_code As String = row("sys_sample_code").ToString.Trim
                        Dim curr_sys_loc_code As String = row("sys_loc_code").ToString.Trim
                        Dim curr_fraction As String = row("fraction").ToString.Trim

                        Dim curr_matrix_code As String = row("sample_matrix_code").ToString
                        Dim curr_remark As String = row("remark").ToString

                        Dim curr_task_code As String = row("task_code").ToString()
                        Dim curr_analytic_method As String = row("analytic_method").ToString()

                        Dim titrator_value As String
                        Dim volstr_value As String

                        ' The TITRATOR reading is fetched at the same location, sample, fraction
                        ' and exact timestamp as the edited row, and stored in vol_result.
                        titrator_value = GetResultValueAH(titrator, curr_sys_loc_code, curr_sys_sample_code, curr_fraction, curr_date)
                        If (titrator_value <> String.Empty) Then
                            If Double.TryParse(titrator_value, titrator_parsed) Then
                                vol_result = titrator_parsed
                            End If
                        End If

                        ' The VOL reading, fetched the same way, is stored in titrator_result.
                        volstr_value = GetResultValueAH(vol, curr_sys_loc_code, curr_sys_sample_code, curr_fraction, curr_date)

                        If (volstr_value <> String.Empty) Then
                            If Double.TryParse(volstr_value, volstr_parsed) Then
                                titrator_result = volstr_parsed
                            End If

                        End If

                        If (vol_result >= 0) And (titrator_result >= 0) Then

                            ' Works out to 100 divided by the VOL reading times the TITRATOR
                            ' reading, rounded to 3 places. For example, VOL 50 and TITRATOR 2.5
                            ' give 100 / 50 × 2.5 = 5.
                            cal_result = System.Math.Round(100 / titrator_result * vol_result, 3)

                            ' The result is written under the ALK code at the same timestamp and
                            ' carries over the edited row's matrix, remark, task and method. The
                            ' Double is converted to text for the String parameter.
                            UpdateResultValue(alk, curr_sys_loc_code, curr_sys_sample_code, curr_fraction, curr_date, cal_result, unnit, curr_matrix_code, curr_remark, curr_task_code, curr_analytic_method)


                            ' The same value is also written as text to the sample's
                            ' alkalinity_calc_value, e.g. "5 mg/L".
                            UpdateFieldSampleValue("alkalinity_calc_value", curr_sys_sample_code, cal_result, unnit)

                        End If
                    End If
                Catch ex As Exception

                End Try
                ' This clears only the local reference. The row itself is unaffected.
                row = Nothing

            End If

        End If

    End Sub
    ''' <summary>
    ''' Toggles two error flags on water_level_depth based on whether fld_qualifier is one of the
    ''' rt_lookup codes whose lookup_type is fldQualifierWarning.
    ''' </summary>
    Private Sub EDGE_WL_Warning(ByVal e As System.Data.DataColumnChangeEventArgs)
        Dim row As DataRow = e.Row
        ' Unlike the calculations, this check is not skipped while IsLoading is set.
        If IsEdge Then
            Dim fldQualifier As List(Of String) = New List(Of String)
            ' Despite its name, original_result_value holds the fld_qualifier text.
            Dim original_result_value As String = row("fld_qualifier").ToString()
            ' The lookup list is filled only for a non-empty qualifier. An empty qualifier leaves
            ' the list empty, so both errors below are removed.
            If String.IsNullOrEmpty(original_result_value) = False Then
                Dim rows() As DataRow = Efd.package.Tables("rt_lookup").Select(String.Format("lookup_type='{0}' ", fldQualifierWarning))
                For Each r As DataRow In rows
                    fldQualifier.Add(r.Item("lookup_code").ToString)
                Next
            End If
            ' The Other error depends only on whether the qualifier is in the list. The depth
            ' value plays no part.
            If fldQualifier.Contains(original_result_value) Then
                AddError(e.Row, e.Row.Table.Columns("water_level_depth"), EddErrors.Other)
            Else
                RemoveError(e.Row, e.Row.Table.Columns("water_level_depth"), EddErrors.Other)
            End If

            ' NullValueText is added only when the depth is filled and the qualifier is in the
            ' list. Any other combination removes it.
            If String.IsNullOrEmpty(row("water_level_depth").ToString()) = False AndAlso fldQualifier.Contains(original_result_value) Then
                'check for null
                AddError(e.Row, e.Row.Table.Columns("water_level_depth"), EddErrors.NullValueText)
            Else
                RemoveError(e.Row, e.Row.Table.Columns("water_level_depth"), EddErrors.NullValueText)
            End If
        End If

        row = Nothing
    End Sub

    Private Sub EDGE_Flow_Calc(ByVal e As System.Data.DataColumnChangeEventArgs)

        ' Flow rate = (result_value - result_value of previous measurement)/elsped_time*60
        ' unit -- mL/min
        If IsEdge = True And IsLoading = False Then
            Dim Actionlevel As Decimal
            Dim start_date As String = String.Empty
            Dim prev_result_date As Date
            Dim start_reading_date As String = String.Empty

            Dim vol_purge As String = GetCachedRemapInternal("cas_rn", "VOL_PURGE", "edge_alert_purge", Efd.package)
            Dim flow_rate As String = GetCachedRemapInternal("cas_rn", "FLOW_RATE", "edge_alert_purge", Efd.package)
            Dim Elasped_Time_cas_rn As String = Elasped_Time.ToString()
            Dim Elasped_Time_unit As String = GetCachedRemapInternal("unit", "ELAPSED_TIME", "edge_alert_purge", Efd.package)
            Dim overall_unit As String = "mL/min"


            ' Only edits to VOL_PURGE readings recalculate. The flow-rate and elapsed-time rows
            ' written below do not match this code.
            If ((e.Row.Item("cas_rn").ToString = vol_purge)) Then

                Dim row As DataRow = e.Row
                Try
                    Dim flowrate_value As Double = 0
                    Dim vol_purge_value As Double = 0
                    If flow_rate.Length > 0 AndAlso vol_purge.Length > 0 AndAlso row.IsNull("cas_rn") = False AndAlso row.IsNull("result_value") = False AndAlso row.IsNull("sys_sample_code") = False AndAlso row.IsNull("sys_loc_code") = False _
                        AndAlso row.IsNull("result_date") = False Then

                        Dim prev_result_value_str As String = String.Empty
                        Dim prev_result_value As Double = 0
                        Dim actual_result_value As Double = 0

                        Dim curr_date As Date = CType(row("result_date"), Date)
                        ' curr_pure_date starts as the row's own date. It is replaced by the purge
                        ' record's start_reading_date when one exists, and serves as the reference
                        ' time for a first reading and for the overall rate.
                        Dim curr_pure_date As Date = CType(row("result_date"), Date)
                        Dim curr_sys_sample_code As String = row("sys_sample_code").ToString.Trim
                        Dim curr_sys_loc_code As String = row("sys_loc_code").ToString.Trim
                        Dim curr_fraction As String = row("fraction").ToString.Trim

                        Dim curr_matrix_code As String = row("sample_matrix_code").ToString()
                        Dim curr_remark As String = row("remark").ToString()

                        Dim curr_task_code As String = row("task_code").ToString()
                        Dim curr_analytic_method As String = row("analytic_method").ToString()

                        Dim volstr As String
                        Dim second_result_date As String = String.Empty


                        Dim volstr_value As Double
                        Dim elased_vol_purge As Double = 0
                        Dim latest_vol_purge_text As String = String.Empty

                        Dim elasped_value As Long
                        Dim final_duration_value As Long

                        Dim latest_vol_purge_date As DateTime = CType(row("result_date"), Date)

                        Dim prev_value_pair As String() = New String() {}
                        ' The returned text is split on '|'. Part 0 is used as a volume and part 1
                        ' as a date. With fewer than two parts, indexing throws and the empty
                        ' Catch skips the whole update.
                        prev_value_pair = GetMaxResultDateValue(vol_purge, curr_sys_loc_code, curr_sys_sample_code).ToString().Split("|"c)
                        latest_vol_purge_text = prev_value_pair(0)
                        second_result_date = prev_value_pair(1)
                        Dim Actionlevel_string As String = getPurgeActionlevel(curr_sys_loc_code, primaryorsecondary).ToString().Trim()
                        Dim Actionlevel1 As String = GetCachedActionLevel(Actionlevel_string, flow_rate, Efd.package)


                        ' Purge settings come from the first WaterLevel_Purge row for this
                        ' location and sample in the same DataSet as the edited row.
                        Dim wtr_vol_purge_rows As DataRow() = e.Row.Table.DataSet.Tables("WaterLevel_Purge").Select(String.Format("sys_loc_code='{0}' and sys_sample_code='{1}'", curr_sys_loc_code.Replace("'", "''"), curr_sys_sample_code.Replace("'", "''")))
                        'get volume unit of well purge 
                        Dim vol_unit As String = "mL"
                        ' Without a purge row or with a null vol_unit, the unit stays "mL", the
                        ' rate keeps its 3-decimal form and start_reading_date is not consulted.
                        If wtr_vol_purge_rows.Length > 0 AndAlso wtr_vol_purge_rows(0).IsNull("vol_unit") = False Then
                            vol_unit = wtr_vol_purge_rows(0).Item("vol_unit").ToString.Trim



                            ' Sets the unit text for the results. "L" becomes "mL/min", matching
                            ' the × 1000 applied to litres below. Units not listed, or a missing
                            ' purge row or vol_unit, keep "mL/min".
                            Select Case vol_unit.ToLower
                                Case "gallon", "gal", "gal.", "g", "gallons"
                                    overall_unit = vol_unit + "/min"
                                Case "liter", "lit", "lit.", "l"
                                    overall_unit = "m" + vol_unit + "/min"
                                Case "milliliter", "ml", "ml."
                                    overall_unit = vol_unit + "/min"

                            End Select


                            start_reading_date = wtr_vol_purge_rows(0).Item("start_reading_date").ToString()
                            If (start_reading_date.Length > 0) Then
                                ' DateTime.Parse throws on text it cannot read, which ends the
                                ' calculation in the empty Catch.
                                curr_pure_date = DateTime.Parse(start_reading_date)
                            End If
                        End If

                        ' A previous VOL_PURGE reading decides the reference time. With one, the
                        ' duration runs from that reading; without one, it runs from the purge
                        ' start.
                        start_date = GetprevResultDate(vol_purge, curr_sys_loc_code, curr_sys_sample_code, curr_fraction, curr_date, e.Row)
                        If start_date.Length > 0 Then
                            prev_result_date = DateTime.Parse(start_date)
                        End If
                        ' No previous value leaves prev_result_value at 0, so a first reading
                        ' counts its whole volume. For example, 3 L read 180 s after
                        ' start_reading_date gives 3 × 1000 / 180 × 60 = 1000.
                        prev_result_value_str = GetprevResultValueAH(vol_purge, curr_sys_loc_code, curr_sys_sample_code, curr_fraction, curr_date)
                        volstr = e.Row.Item("result_value").ToString()

                        If (DateTime.TryParse(second_result_date, latest_vol_purge_date)) Then
                            elasped_value = DateDiff(DateInterval.Second, curr_pure_date, latest_vol_purge_date)
                        End If

                        If (start_date.Length > 0) Then 'the second result value
                            ' For example, a previous reading at 10:00:00 and this one at 10:02:00
                            ' give 120 seconds.
                            final_duration_value = DateDiff(DateInterval.Second, prev_result_date, curr_date)
                        Else
                            final_duration_value = DateDiff(DateInterval.Second, curr_pure_date, curr_date)
                        End If

                        If (volstr <> String.Empty) Then
                            If (Double.TryParse(volstr, volstr_value)) Then
                                actual_result_value = volstr_value
                            End If
                        End If

                        If (prev_result_value_str <> String.Empty) Then
                            If ([Double].TryParse(prev_result_value_str, prev_result_value)) Then
                                ' A previous value that is present but not numeric is treated as
                                ' 0.
                                prev_result_value = prev_result_value
                            Else
                                prev_result_value = 0
                            End If
                        End If

                        ' A negative reading, or a reading at or before its reference time, writes
                        ' nothing at all. The zero-duration case is also what prevents division by
                        ' zero.
                        If (actual_result_value >= 0) AndAlso (final_duration_value > 0) Then
                            'call change event for result_value
                            If vol_unit.ToLower.StartsWith("l") Then
                                ' Readings are cumulative purge volumes. The rate is the volume
                                ' added since the previous reading, divided by the seconds between
                                ' them, times 60 to give a per-minute value. Litres are multiplied
                                ' by 1000 to give mL and rounded to whole units; e.g. 1.0 then 1.5
                                ' read 120 s apart gives (0.5 × 1000) / 120 × 60 = 250.
                                flowrate_value = System.Math.Round(((actual_result_value - prev_result_value) * 1000) / final_duration_value * 60, 0)
                            Else
                                ' Other units, mL among them, keep the volume as read, rounded to
                                ' 3 places; e.g. 2.0 gallons over 240 s gives 2.0 / 240 × 60 = 0.5.
                                flowrate_value = System.Math.Round((actual_result_value - prev_result_value) / final_duration_value * 60, 3)
                            End If

                            ' The overall rate uses the part-0 volume over the seconds from purge
                            ' start to the part-1 date, scaled the same way. For example, 6 L over
                            ' 600 s gives 600.
                            If ([Double].TryParse(latest_vol_purge_text, elased_vol_purge)) AndAlso (elasped_value > 0) Then 'if is numeric
                                If vol_unit.ToLower.StartsWith("l") Then
                                    vol_purge_value = System.Math.Round((elased_vol_purge * 1000) / elasped_value * 60, 0)
                                Else
                                    vol_purge_value = System.Math.Round((elased_vol_purge) / elasped_value * 60, 3)
                                End If
                            End If
                            'update FRvalue
                            UpdateResultValue(flow_rate, curr_sys_loc_code, curr_sys_sample_code, curr_fraction, curr_date, flowrate_value, overall_unit, curr_matrix_code, curr_remark, curr_task_code, curr_analytic_method)

                            ' The elapsed seconds are stored as their own result only when both
                            ' the elapsed-time code and its unit are configured.
                            If Elasped_Time_cas_rn.Length > 0 And Elasped_Time_unit.Length > 0 Then
                                UpdateResultValue(Elasped_Time_cas_rn, curr_sys_loc_code, curr_sys_sample_code, curr_fraction, curr_date, final_duration_value, Elasped_Time_unit, curr_matrix_code, curr_remark, curr_task_code, curr_analytic_method)
                            End If

                            Dim wtr_rows As DataRow() = e.Row.Table.DataSet.Tables("WaterLevel_Purge").Select(String.Format("sys_loc_code='{0}' and sys_sample_code='{1}'", curr_sys_loc_code.Replace("'", "''"), curr_sys_sample_code.Replace("'", "''")))
                            If (wtr_rows.Length > 0) Then
                                ' overall_flow_rate is written even when the overall rate could
                                ' not be computed, in which case it is "0".
                                wtr_rows(0).Item("overall_flow_rate") = vol_purge_value.ToString()
                                Dim rowsToCheck As DataRow = wtr_rows(0)
                                ' CustomError13 is set when the overall rate exceeds the action
                                ' level and cleared otherwise. If the level is not a Decimal, the
                                ' existing flag is left as it was.
                                If (Decimal.TryParse(Actionlevel1, Actionlevel)) Then
                                    If (vol_purge_value > Actionlevel) Then
                                        AddError(rowsToCheck, wtr_rows(0).Table.Columns("overall_flow_rate"), EddErrors.CustomError13)
                                    Else
                                        RemoveError(rowsToCheck, wtr_rows(0).Table.Columns("overall_flow_rate"), EddErrors.CustomError13)
                                    End If
                                End If

                            End If
                        End If
                    End If


                Catch ex As Exception

                End Try
                row = Nothing
            End If
        End If

    End Sub

    Private Sub UpdateFlowData(ByVal pureRow As DataRow)
        Dim fr_row() As DataRow
        ' A purge row without a sample code triggers nothing.
        If Not pureRow Is Nothing AndAlso pureRow.IsNull("sys_sample_code") = False Then
            ' The filter uses the sample code only, not the location. VOL_PURGE here is the class
            ' member, not the remapped code used inside EDGE_Flow_Calc.
            Dim filter As String = String.Format("cas_rn = '{0}' and sys_sample_code = '{1}'", VOL_PURGE, pureRow.Item("sys_sample_code").ToString().Replace("'", "''"))
            ' Sorting by result_date makes fr_row(0) the earliest reading, and only that reading
            ' is recalculated.
            fr_row = FieldResults_v1.Select(filter, "result_date")
            If fr_row.Length > 0 Then
                ' The event args are built with Nothing for the column and the proposed value.
                ' EDGE_Flow_Calc reads only Row from them.
                EDGE_Flow_Calc(New System.Data.DataColumnChangeEventArgs(fr_row(0), Nothing, Nothing))
            End If
        End If
    End Sub

    ' get the action leavel for location
    ' the action leavel for alert_purge_criteria
    Private Function getAlertPurgevalue(ByVal sys_loc_code As String) As String
        Dim val As String = String.Empty
        ' Only the first Location_v1 row with this code is read. An unknown location returns an
        ' empty string.
        Dim rows() As DataRow = Efd.Tables("Location_v1").Select(String.Format("sys_loc_code='{0}'", sys_loc_code.Replace("'", "''")))
        If rows.Length > 0 Then

            val = rows(0).Item("alert_purge_criteria").ToString()
        End If
        Return val
    End Function

    ''' <summary>
    ''' The default is True. False is returned only when the location exists and its
    ''' alert_purge_criteria is empty, so an unknown location still counts as True.
    ''' </summary>
    Private Function IsActionLevel(ByVal sys_loc_code As String) As Boolean
        Dim prev_result_date As String = String.Empty
        Dim bval As Boolean = True
        Dim rows() As DataRow = Efd.Tables("Location_v1").Select(String.Format("sys_loc_code='{0}'", sys_loc_code.Replace("'", "''")))
        If rows.Length > 0 Then
            If rows(0).Item("alert_purge_criteria").ToString().Length <= 0 Then
                bval = False
            End If
        End If
        Return bval
    End Function

    Public Function GetMinFRvalue(ByVal casrn As String, ByVal sys_loc_code As String, ByVal sys_sample_code As String, ByVal start_date As String, ByVal end_date As String) As Double
        Dim valu As Double = 0
        Dim val As Integer = 0
        ' The date bounds are inclusive on both ends and are compared as text in the filter.
        Dim rows() As DataRow = Efd.Tables("FieldResults_v1").Select(String.Format("sys_loc_code='{0}' and sys_sample_code='{1}' and result_date>='{2}' and result_date<='{3}'  and cas_rn='{4}' ", sys_loc_code.Replace("'", "''"), sys_sample_code.Replace("'", "''"), start_date, end_date, casrn))

        If rows.Length > 0 Then
            For Each r As DataRow In rows
                ' val counts visited rows, so the first row seeds the minimum. With no rows, 0 is
                ' returned.
                If val = 0 Then
                    ' Double.Parse throws on an empty or non-numeric result_value, and that
                    ' exception reaches the caller.
                    valu = Double.Parse(r("result_value").ToString())
                Else
                    ' For example, values 4, 2.5 and 3 give 2.5.
                    If Double.Parse(r("result_value").ToString()) < valu Then
                        valu = Double.Parse(r("result_value").ToString())
                    End If
                End If
                val = val + 1
            Next
        End If
        Return valu
    End Function

    Public Function GetMinFRvalueDate(ByVal casrn As String, ByVal sys_loc_code As String, ByVal sys_sample_code As String, ByVal start_date As String, ByVal end_date As String) As String
        Dim valudate As String = String.Empty
        Dim valu As Double = 0
        Dim val As Integer = 0
        ' Same window and parsing as GetMinFRvalue, but it returns the date text of the lowest
        ' value instead of the value itself.
        Dim rows() As DataRow = Efd.Tables("FieldResults_v1").Select(String.Format("sys_loc_code='{0}' and sys_sample_code='{1}' and result_date>='{2}' and result_date<='{3}'  and cas_rn='{4}' ", sys_loc_code.Replace("'", "''"), sys_sample_code.Replace("'", "''"), start_date, end_date, casrn))

        If rows.Length > 0 Then
            For Each r As DataRow In rows
                If val = 0 Then
                    valu = Double.Parse(r("result_value").ToString())
                    valudate = r("result_date").ToString()
                Else
                    ' With a strict comparison, a tie keeps the date of the row visited first.
                    ' With no rows, the result is an empty string.
                    If Double.Parse(r("result_value").ToString()) < valu Then
                        valu = Double.Parse(r("result_value").ToString())
                        valudate = r("result_date").ToString()
                    End If
                End If

                val = val + 1
            Next
        End If

        Return valudate
    End Function

    Public Function GetMaxFRvalue(ByVal casrn As String, ByVal sys_loc_code As String, ByVal sys_sample_code As String, ByVal start_date As String, ByVal end_date As String) As Double
        Dim valu As Double = 0
        Dim val As Integer = 0
        ' Same window as GetMinFRvalue, but it keeps the largest value. With no rows it returns 0,
        ' and with rows the result can be negative.
        Dim rows() As DataRow = Efd.Tables("FieldResults_v1").Select(String.Format("sys_loc_code='{0}' and sys_sample_code='{1}' and result_date>='{2}' and result_date<='{3}'  and cas_rn='{4}' ", sys_loc_code.Replace("'", "''"), sys_sample_code.Replace("'", "''"), start_date, end_date, casrn))

        If rows.Length > 0 Then
            For Each r As DataRow In rows
                If val = 0 Then
                    valu = Double.Parse(r("result_value").ToString())
                Else
                    ' For example, values 4, 2.5 and 3 give 4.
                    If Double.Parse(r("result_value").ToString()) > valu Then
                        valu = Double.Parse(r("result_value").ToString())
                    End If
                End If
                val = val + 1
            Next
        End If
        Return valu
    End Function


#End Region

End Class
