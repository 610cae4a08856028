' Builds sample codes, task codes and location codes for rows as their columns change. Every
' builder does nothing unless IsLoading is False and IsEdge is True. The four sample builders also
' leave a row's current sys_sample_code alone when that code is listed in SampleSPM_v1, unless
' schemaSPM is "REPLACE". Shared settings pick the parts of each code: schemaSep sets the
' separator, schemaDate the date format, schemaDateToEnd the order of the parts, and filtered_id
' whether "_F" is added. After a new code is set, most sample builders use
' ParentSampleCodeRequired to fill parent_sample_code from a row of normalType, rename matching
' WaterLevel_Purge rows, and read or flip the shared copyCounter when a code collides.
Imports SyreRa.EDP
Imports System.Data
Imports System.Text.RegularExpressions
Imports SyreRa.EDGE

Partial Public Class EDGE_Handler
    Inherits SyreRa.EDP.EddCustomHandler
#Region "Column change code"
    ''' <summary>
    ''' Builds the code from location, sample date and optional start and end depth. Example with
    ''' the default separator and format and no DATE_TO_END: sys_loc_code "MW1", start 5, end 10 and
    ''' date 2024-03-01 give "MW1_20240301_5-10".
    ''' </summary>
    Private Sub EDGE_LocSDepthEDepthDate(ByVal e As System.Data.DataColumnChangeEventArgs, ByVal adder As Integer)
        Dim row As DataRow = e.Row
        If (IsLoading = False And IsEdge = True) Then
            ' The old code is kept in s2 before anything overwrites it. It is used both for the
            ' SampleSPM_v1 test and later to find the WaterLevel_Purge rows that still carry it.
            ' DBNull and empty values both become "".
            Dim s2invalid As Boolean = String.IsNullOrEmpty(row("sys_sample_code").ToString)
            Dim s2 As String = String.Empty
            If Not s2invalid Then
                s2 = row("sys_sample_code").ToString
            End If
            ' Single quotes are doubled so the value can sit inside a DataTable.Select string
            ' literal without ending it early.
            Dim spm As Boolean = Efd.Tables("SampleSPM_v1").Select(String.Format("sys_sample_code='{0}'", s2.Replace("'", "''"))).Length > 0
            ' Regeneration happens when schemaSPM is "REPLACE" in any case, or when no
            ' SampleSPM_v1 row holds the current code. Otherwise the row keeps its code and
            ' nothing below runs.
            If schemaSPM.ToUpper = "REPLACE" Or Not spm Then
                Dim sampleID As String = String.Empty
                Dim sep As String = "_"
                ' An empty schemaSep keeps "_". The value "X" means no separator at all. Any other
                ' value is used as written.
                If schemaSep <> String.Empty Then
                    If (schemaSep = "X") Then
                        sep = ""
                    Else
                        sep = schemaSep
                    End If
                End If
                Dim ftemp As String = String.Empty
                If row("sample_type_code").ToString.Length <> 0 Then
                    ftemp = row("sample_type_code").ToString()
                End If
                Dim dateFormat As String = "yyyyMMdd"
                ' schemaDate is passed straight to DateTime.ToString, so it must be a valid .NET
                ' date format string.
                If schemaDate <> String.Empty Then
                    dateFormat = schemaDate
                End If
                Dim stemp As String
                ' "X" marks a missing depth. A depth whose text is literally "X" takes the same
                ' branch as an empty one.
                If row("start_depth").ToString.Length <> 0 Then
                    stemp = row("start_depth").ToString
                Else
                    stemp = "X"
                End If
                Dim etemp As String
                If row("end_depth").ToString.Length <> 0 Then
                    etemp = row("end_depth").ToString
                Else
                    etemp = "X"
                End If
                Dim datetemp As DateTime
                ' All three conditions must hold. If the location is empty, or the date is empty
                ' or cannot be parsed, the row is left untouched, including its code. Parsing uses
                ' the current culture.
                If (row("sys_loc_code").ToString.Length > 0 AndAlso row("sample_date").ToString.Length > 0 AndAlso DateTime.TryParse(row("sample_date").ToString(), datetemp)) Then
                    If stemp = "X" Then
                        ' Without a start depth, the end depth is ignored and the code is just
                        ' location and date, e.g. "MW1_20240301".
                        sampleID = String.Format("{0}{1}{2}", row("sys_loc_code").ToString, sep, datetemp.ToString(dateFormat))
                    ElseIf etemp = "X" Then
                        ' With only a start depth, DATE_TO_END puts the date last, as in
                        ' "MW1_5_20240301". Otherwise the depth goes last, as in "MW1_20240301_5".
                        If schemaDateToEnd = "DATE_TO_END" Then
                            sampleID = String.Format("{0}{1}{2}{3}{4}", row("sys_loc_code").ToString, sep, stemp, sep, datetemp.ToString(dateFormat))
                        Else
                            sampleID = String.Format("{0}{1}{2}{3}{4}", row("sys_loc_code").ToString, sep, datetemp.ToString(dateFormat), sep, stemp)
                        End If
                    Else
                        If schemaDateToEnd = "DATE_TO_END" Then
                            ' The depth range is always joined with a literal "-", whatever sep
                            ' is, e.g. "MW1_5-10_20240301" with DATE_TO_END.
                            sampleID = String.Format("{0}{1}{2}-{3}{4}{5}", row("sys_loc_code").ToString, sep, stemp, etemp, sep, datetemp.ToString(dateFormat))
                        Else
                            sampleID = String.Format("{0}{1}{2}{3}{4}-{5}", row("sys_loc_code").ToString, sep, datetemp.ToString(dateFormat), sep, stemp, etemp)
                        End If
                    End If
                    ' "_F" is added with a fixed underscore, not sep. This happens only when
                    ' filtered_screened is "filtered" in any case and filtered_id is "y" in any
                    ' case.
                    If Not String.IsNullOrEmpty(row("filtered_screened").ToString()) AndAlso row("filtered_screened").ToString().ToLower() = "filtered" AndAlso filtered_id.ToLower() = "y" Then
                        sampleID += "_F"
                    End If
                    ' Rows with no EDGE_rowID go through the duplicate test below. Rows that have
                    ' one take the new code directly and skip both the duplicate test and the
                    ' WaterLevel_Purge renaming.
                    If String.IsNullOrEmpty(row("EDGE_rowID").ToString()) Then
                        Dim dupSampleFilter As String = String.Format("sys_sample_code='{0}'", sampleID.Replace("'", "''"))
                        ' Counts rows that already hold the candidate code, in the Efd table whose
                        ' name matches this row's table.
                        Dim dupSampleCount As Double = Efd.Tables(e.Row.Table.TableName).Select(dupSampleFilter).Count
                        ' The limit is 2 - copyCounter. With copyCounter 0, a count of 0 or 1 lets
                        ' the code be set. With copyCounter 1, only a count of 0 does.
                        If dupSampleCount < 2 - copyCounter Then
                            row("sys_sample_code") = sampleID
                            Dim locCode As String = row("sys_loc_code").ToString
                            Dim NormalRows() As DataRow
                            If stemp = "X" Then
                                ' Parent candidates are rows of type normalType at the same
                                ' location. When a start depth is known, they must also have the
                                ' same start_depth, compared as text.
                                NormalRows = row.Table.Select(String.Format("sample_type_code = '{0}' and sys_loc_code='{1}'", normalType, locCode.Replace("'", "''")))
                            Else
                                NormalRows = row.Table.Select(String.Format("sample_type_code = '{0}' and sys_loc_code='{1}' and start_depth='{2}'", normalType, locCode.Replace("'", "''"), stemp))
                            End If
                            ' Each matching row that has a code writes parent_sample_code in turn,
                            ' so the last match in Select order wins. If no row matches,
                            ' parent_sample_code is left as it was. If the type needs no parent,
                            ' the field is cleared to DBNull instead.
                            For Each r As DataRow In NormalRows
                                If Not r.Equals(e.Row) Then
                                    If Not r("sys_sample_code") Is DBNull.Value Then
                                        If Not e.Row.IsNull("sample_type_code") AndAlso ParentSampleCodeRequired(e.Row("sample_type_code")) Then
                                            row("parent_sample_code") = r("sys_sample_code")
                                        Else
                                            row("parent_sample_code") = DBNull.Value
                                        End If
                                    End If
                                End If
                            Next
                            ' Water-level and purge rows at this location that still carry the old
                            ' code s2 get the new code and the parsed sample date. This keeps them
                            ' linked to the renamed sample.
                            Dim WLRows() As DataRow = WaterLevel_Purge.Select(String.Format("sys_loc_code = '{0}' and sys_sample_code = '{1}'", row("sys_loc_code").ToString.Replace("'", "''"), s2.Replace("'", "''")))
                            For Each wlr In WLRows
                                wlr("sys_sample_code") = sampleID
                                wlr("sample_date") = datetemp
                            Next
                        Else
                            ' On a collision, copyCounter flips between 0 and 1 and the code gets
                            ' "-" plus one more than the FieldSample_v1 row count. For example, 12
                            ' rows give "MW1_20240301-13". Parent linking and water-level renaming
                            ' are skipped on this path.
                            If copyCounter = 0 Then copyCounter = 1 Else copyCounter = 0
                            row("sys_sample_code") = sampleID & "-" & (FieldSample_v1.Rows.Count + 1).ToString
                        End If
                    Else
                        ' Rows with an EDGE_rowID take the code without a duplicate count. Only
                        ' the parent linking runs for them.
                        row("sys_sample_code") = sampleID
                        Dim locCode As String = row("sys_loc_code").ToString
                        'Parent aspect of guid
                        Dim NormalRows() As DataRow
                        If stemp = "X" Then
                            NormalRows = row.Table.Select(String.Format("sample_type_code = '{0}' and sys_loc_code='{1}'", normalType, locCode.Replace("'", "''")))
                        Else
                            NormalRows = row.Table.Select(String.Format("sample_type_code = '{0}' and sys_loc_code='{1}' and start_depth='{2}'", normalType, locCode.Replace("'", "''"), stemp))
                        End If
                        For Each r In NormalRows
                            If Not r.Equals(e.Row) Then
                                If Not r("sys_sample_code") Is DBNull.Value Then
                                    If Not e.Row.IsNull("sample_type_code") AndAlso ParentSampleCodeRequired(e.Row("sample_type_code")) Then
                                        row("parent_sample_code") = r("sys_sample_code")
                                    Else
                                        row("parent_sample_code") = DBNull.Value
                                    End If
                                End If
                            End If
                        Next
                    End If
                End If

            End If
        End If
    End Sub
    ''' <summary>
    ''' Builds the code from matrix, date and optional start depth. Sample types FD, FR, FB and TB
    ''' also get the type and a sequence number, and leave out the location. Nothing changes unless
    ''' sample_matrix_code is filled and the location and date are usable.
    ''' </summary>
    Private Sub EDGE_LocDateMatrixDepth_Type2(ByVal e As System.Data.DataColumnChangeEventArgs, ByVal adder As Integer)
        Dim row As DataRow = e.Row
        If (IsLoading = False And IsEdge = True) Then
            Dim s2invalid As Boolean = String.IsNullOrEmpty(row("sys_sample_code").ToString)
            Dim s2 As String = String.Empty
            If Not s2invalid Then
                s2 = row("sys_sample_code").ToString
            End If
            Dim spm As Boolean = Efd.Tables("SampleSPM_v1").Select(String.Format("sys_sample_code='{0}'", s2.Replace("'", "''"))).Length > 0
            If schemaSPM.ToUpper = "REPLACE" Or Not spm Then
                Dim sampleID As String = String.Empty
                Dim sep As String = "_"
                If schemaSep <> String.Empty Then
                    If (schemaSep = "X") Then
                        sep = ""
                    Else
                        sep = schemaSep
                    End If
                End If

                Dim sampleType As String = String.Empty
                If row("sample_type_code").ToString.Length <> 0 Then
                    sampleType = row("sample_type_code").ToString()
                End If

                Dim dateFormat As String = "yyyyMMdd"
                If schemaDate <> String.Empty Then
                    dateFormat = schemaDate
                End If

                Dim stemp As String
                If row("start_depth").ToString.Length <> 0 Then
                    stemp = row("start_depth").ToString
                Else
                    stemp = "X"
                End If

                Dim type As String = String.Empty
                If row("sample_matrix_code").ToString.Length <> 0 Then
                    type = row("sample_matrix_code").ToString()
                    Dim datetemp As DateTime
                    If (row("sys_loc_code").ToString.Length > 0 AndAlso row("sample_date").ToString.Length > 0 AndAlso DateTime.TryParse(row("sample_date").ToString(), datetemp)) Then

                        ' A sequence is worked out only for FD and FR. FB and TB still include the
                        ' type and a sequence, but their sequence stays 0, e.g. "20240301_W_FB_0".
                        Dim SequenceNumber As Double = 0
                        If sampleType.ToUpper = "FD" Or sampleType.ToUpper = "FR" Then
                            Dim seq As String = String.Empty
                            ' The old sequence is taken as everything past the last "F", the
                            ' second letter and sep. For example, "W_20240101_FD_2" yields "2". It
                            ' is only used when the old code also ends in FD/FR, sep, digits.
                            If (s2.LastIndexOf("F"c) + 2 + sep.Length) < s2.Length Then
                                seq = s2.Substring(s2.LastIndexOf("F"c) + 2 + sep.Length)
                            End If
                            Dim fdRegex As String = "((FD|FR)(" + sep + ")\d*)$"
                            ' If the old sequence cannot be reused, the fallback applies.
                            If Not Regex.IsMatch(s2, fdRegex) OrElse Not Double.TryParse(seq, SequenceNumber) Then
                                Dim dupeID As String = String.Format("sample_type_code = '{0}'", row("sample_type_code"), String.Format("{0}", row("sample_type_code")))
                                ' The fallback is the number of rows in the table whose
                                ' sample_type_code equals this row's, plus adder. For example, 3
                                ' such rows and an adder of 1 give 4.
                                SequenceNumber = row.Table.Select(dupeID).Count + adder
                            End If
                        End If

                        ' Without a depth and without DATE_TO_END, FD/FR/FB/TB codes read date,
                        ' matrix, type, sequence ("20240301_W_FD_2") and other codes read
                        ' location, date, matrix ("MW1_20240301_W"). DATE_TO_END swaps date and
                        ' matrix: "W_20240301_FD_2" and "MW1_W_20240301".
                        If stemp = "X" Then
                            If schemaDateToEnd = "DATE_TO_END" Then
                                If sampleType.ToUpper = "FD" Or sampleType.ToUpper = "FR" Or sampleType.ToUpper.Equals("FB") Or sampleType.ToUpper.Equals("TB") Then
                                    sampleID = String.Format("{0}{1}{2}{3}{4}{5}{6}", type, sep, datetemp.ToString(dateFormat), sep, sampleType, sep, SequenceNumber)
                                Else
                                    sampleID = String.Format("{0}{1}{2}{3}{4}", row("sys_loc_code").ToString, sep, type, sep, datetemp.ToString(dateFormat))
                                End If
                            Else
                                If sampleType.ToUpper = "FD" Or sampleType.ToUpper = "FR" Or sampleType.ToUpper.Equals("FB") Or sampleType.ToUpper.Equals("TB") Then
                                    sampleID = String.Format("{0}{1}{2}{3}{4}{5}{6}", datetemp.ToString(dateFormat), sep, type, sep, sampleType, sep, SequenceNumber)
                                Else
                                    sampleID = String.Format("{0}{1}{2}{3}{4}", row("sys_loc_code").ToString, sep, datetemp.ToString(dateFormat), sep, type)
                                End If
                            End If

                        Else
                            ' With a start depth, the depth always follows the matrix. Examples
                            ' are "MW1_20240301_W_5", "MW1_W_5_20240301" with DATE_TO_END, and for
                            ' QC types "W_5_20240301_FD_2" or "20240301_W_5_FD_2".
                            If schemaDateToEnd = "DATE_TO_END" Then
                                If sampleType.ToUpper = "FD" Or sampleType.ToUpper = "FR" Or sampleType.ToUpper.Equals("FB") Or sampleType.ToUpper.Equals("TB") Then
                                    sampleID = String.Format("{0}{1}{2}{3}{4}{5}{6}{7}{8}", type, sep, stemp, sep, datetemp.ToString(dateFormat), sep, sampleType, sep, SequenceNumber)
                                Else
                                    sampleID = String.Format("{0}{1}{2}{3}{4}{5}{6}", row("sys_loc_code").ToString, sep, type, sep, stemp, sep, datetemp.ToString(dateFormat))
                                End If

                            Else
                                If sampleType.ToUpper = "FD" Or sampleType.ToUpper = "FR" Or sampleType.ToUpper.Equals("FB") Or sampleType.ToUpper.Equals("TB") Then
                                    sampleID = String.Format("{0}{1}{2}{3}{4}{5}{6}{7}{8}", datetemp.ToString(dateFormat), sep, type, sep, stemp, sep, sampleType, sep, SequenceNumber)
                                Else
                                    sampleID = String.Format("{0}{1}{2}{3}{4}{5}{6}", row("sys_loc_code").ToString, sep, datetemp.ToString(dateFormat), sep, type, sep, stemp)
                                End If
                            End If
                        End If
                        If Not String.IsNullOrEmpty(row("filtered_screened").ToString()) AndAlso row("filtered_screened").ToString().ToLower() = "filtered" AndAlso filtered_id.ToLower() = "y" Then
                            sampleID += "_F"
                        End If

                        ' The duplicate test, copyCounter toggle, parent linking and water-level
                        ' renaming below behave as in EDGE_LocSDepthEDepthDate. Parent candidates
                        ' are narrowed by start depth when one is present.
                        If String.IsNullOrEmpty(row("EDGE_rowID").ToString()) Then
                            Dim dupSampleFilter As String = String.Format("sys_sample_code='{0}'", sampleID.Replace("'", "''"))
                            Dim dupSampleCount As Double = Efd.Tables(e.Row.Table.TableName).Select(dupSampleFilter).Count
                            If dupSampleCount < 2 - copyCounter Then
                                row("sys_sample_code") = sampleID
                                Dim locCode As String = row("sys_loc_code").ToString
                                Dim NormalRows() As DataRow
                                If stemp = "X" Then
                                    NormalRows = row.Table.Select(String.Format("sample_type_code = '{0}' and sys_loc_code='{1}'", normalType, locCode.Replace("'", "''")))
                                Else
                                    NormalRows = row.Table.Select(String.Format("sample_type_code = '{0}' and sys_loc_code='{1}' and start_depth='{2}'", normalType, locCode.Replace("'", "''"), stemp))
                                End If
                                For Each r In NormalRows
                                    If Not r.Equals(e.Row) Then
                                        If Not r("sys_sample_code") Is DBNull.Value Then
                                            If Not e.Row.IsNull("sample_type_code") AndAlso ParentSampleCodeRequired(e.Row("sample_type_code")) Then
                                                row("parent_sample_code") = r("sys_sample_code")
                                            Else
                                                row("parent_sample_code") = DBNull.Value
                                            End If
                                        End If
                                    End If
                                Next
                                Dim WLRows As DataRow() = WaterLevel_Purge.Select(String.Format("sys_loc_code = '{0}' and sys_sample_code = '{1}'", row("sys_loc_code").ToString.Replace("'", "''"), s2.Replace("'", "''")))
                                For Each wlr In WLRows
                                    wlr("sys_sample_code") = sampleID
                                    wlr("sample_date") = datetemp
                                Next
                            Else
                                If copyCounter = 0 Then copyCounter = 1 Else copyCounter = 0
                                row("sys_sample_code") = sampleID & "-" & (FieldSample_v1.Rows.Count + 1).ToString
                            End If
                        Else
                            row("sys_sample_code") = sampleID
                            Dim locCode As String = row("sys_loc_code").ToString
                            'Parent aspect of guid
                            Dim NormalRows() As DataRow
                            If stemp = "X" Then
                                NormalRows = row.Table.Select(String.Format("sample_type_code = '{0}' and sys_loc_code='{1}'", normalType, locCode.Replace("'", "''")))
                            Else
                                NormalRows = row.Table.Select(String.Format("sample_type_code = '{0}' and sys_loc_code='{1}' and start_depth='{2}'", normalType, locCode.Replace("'", "''"), stemp))
                            End If
                            For Each r In NormalRows
                                If Not r.Equals(e.Row) Then
                                    If Not r("sys_sample_code") Is DBNull.Value Then
                                        If Not e.Row.IsNull("sample_type_code") AndAlso ParentSampleCodeRequired(e.Row("sample_type_code")) Then
                                            row("parent_sample_code") = r("sys_sample_code")
                                        Else
                                            row("parent_sample_code") = DBNull.Value
                                        End If
                                    End If
                                End If
                            Next
                        End If
                    End If
                End If

            End If

        End If
    End Sub
    ''' <summary>
    ''' Builds "facility, location, date" codes using GetFacilityCode. For example, facility "F1",
    ''' location "MW1" and date 2024-03-01 give "F1_MW1_20240301". Depth plays no part here.
    ''' </summary>
    Private Sub EDGE_FacLocDate(ByVal e As System.Data.DataColumnChangeEventArgs, ByVal adder As Integer)
        Dim row As DataRow = e.Row
        If (IsLoading = False And IsEdge = True) Then
            Dim s2invalid As Boolean = String.IsNullOrEmpty(row("sys_sample_code").ToString)
            Dim s2 As String = String.Empty
            If Not s2invalid Then
                s2 = row("sys_sample_code").ToString
            End If
            Dim spm As Boolean = Efd.Tables("SampleSPM_v1").Select(String.Format("sys_sample_code='{0}'", s2.Replace("'", "''"))).Length > 0
            If schemaSPM.ToUpper = "REPLACE" Or Not spm Then
                Dim sampleID As String = String.Empty
                Dim sep As String = "_"
                If schemaSep <> String.Empty Then
                    If (schemaSep = "X") Then
                        sep = ""
                    Else
                        sep = schemaSep
                    End If
                End If
                ' The facility code is inserted as returned. Sample type and depth are not used in
                ' this layout.
                Dim ftemp As String = GetFacilityCode()
                Dim dateFormat As String = "yyyyMMdd"
                If schemaDate <> String.Empty Then
                    dateFormat = schemaDate
                End If
                'Date logic
                Dim datetemp As DateTime
                If (row("sys_loc_code").ToString.Length > 0 AndAlso row("sample_date").ToString.Length > 0 AndAlso DateTime.TryParse(row("sample_date").ToString(), datetemp)) Then
                    sampleID = String.Format("{0}{1}{2}{3}{4}", ftemp, sep, row("sys_loc_code").ToString, sep, datetemp.ToString(dateFormat))
                    If Not String.IsNullOrEmpty(row("filtered_screened").ToString()) AndAlso row("filtered_screened").ToString().ToLower() = "filtered" AndAlso filtered_id.ToLower() = "y" Then
                        sampleID += "_F"
                    End If
                    If String.IsNullOrEmpty(row("EDGE_rowID").ToString()) Then
                        Dim dupSampleFilter As String = String.Format("sys_sample_code='{0}'", sampleID.Replace("'", "''"))
                        Dim dupSampleCount As Double = Efd.Tables(e.Row.Table.TableName).Select(dupSampleFilter).Count
                        If dupSampleCount < 2 - copyCounter Then
                            row("sys_sample_code") = sampleID
                            Dim locCode As String = row("sys_loc_code").ToString
                            ' Parent candidates are matched on normalType and location only, so a
                            ' row at any depth can become the parent.
                            Dim NormalRows As DataRow() = row.Table.Select(String.Format("sample_type_code = '{0}' and sys_loc_code='{1}'", normalType, locCode.Replace("'", "''")))
                            For Each r In NormalRows
                                If Not r.Equals(e.Row) Then
                                    If Not r("sys_sample_code") Is DBNull.Value Then
                                        If Not e.Row.IsNull("sample_type_code") AndAlso ParentSampleCodeRequired(e.Row("sample_type_code")) Then
                                            row("parent_sample_code") = r("sys_sample_code")
                                        Else
                                            row("parent_sample_code") = DBNull.Value
                                        End If
                                    End If
                                End If
                            Next
                            ' As in the other builders, water-level rows are found by the old code
                            ' s2, which was read before the row was renamed.
                            Dim WLRows As DataRow() = WaterLevel_Purge.Select(String.Format("sys_loc_code = '{0}' and sys_sample_code = '{1}'", row("sys_loc_code").ToString.Replace("'", "''"), s2.Replace("'", "''")))
                            For Each wlr In WLRows
                                wlr("sys_sample_code") = sampleID
                                wlr("sample_date") = datetemp
                            Next
                        Else
                            If copyCounter = 0 Then copyCounter = 1 Else copyCounter = 0
                            row("sys_sample_code") = sampleID & "-" & (FieldSample_v1.Rows.Count + 1).ToString
                        End If
                    Else
                        row("sys_sample_code") = sampleID
                        Dim locCode As String = row("sys_loc_code").ToString
                        'Parent aspect of guid
                        Dim NormalRows As DataRow() = row.Table.Select(String.Format("sample_type_code = '{0}' and sys_loc_code='{1}'", normalType, locCode.Replace("'", "''")))
                        For Each r In NormalRows
                            If Not r.Equals(e.Row) Then
                                If Not r("sys_sample_code") Is DBNull.Value Then
                                    If Not e.Row.IsNull("sample_type_code") AndAlso ParentSampleCodeRequired(e.Row("sample_type_code")) Then
                                        row("parent_sample_code") = r("sys_sample_code")
                                    Else
                                        row("parent_sample_code") = DBNull.Value
                                    End If
                                End If
                            End If
                        Next
                    End If
                End If
            End If
        End If

    End Sub
    ''' <summary>
    ''' Builds "matrix-task-date-sampler-NNN", where NNN is the FieldSample_v1 row count padded to
    ''' three digits. For example, W, task T1, 2024-03-01, sampler S1 and 7 rows give
    ''' "W-T1-20240301-S1-007". Unlike the other builders, it does no duplicate test, parent linking
    ''' or water-level renaming.
    ''' </summary>
    Private Sub EDGE_MatrixDateTimeSampler(ByVal e As System.Data.DataColumnChangeEventArgs, ByVal adder As Integer)
        Dim row As DataRow = e.Row
        If (IsLoading = False And IsEdge = True) Then
            Dim s2invalid As Boolean = String.IsNullOrEmpty(row("sys_sample_code").ToString)
            Dim s2 As String = String.Empty
            If Not s2invalid Then
                s2 = row("sys_sample_code").ToString
            End If
            Dim spm As Boolean = Efd.Tables("SampleSPM_v1").Select(String.Format("sys_sample_code='{0}'", s2.Replace("'", "''"))).Length > 0
            If schemaSPM.ToUpper = "REPLACE" Or Not spm Then
                ' The default separator here is "-" rather than "_". schemaSep still overrides it
                ' the same way.
                Dim sep As String = "-"
                If schemaSep <> String.Empty Then
                    If (schemaSep = "X") Then
                        sep = ""
                    Else
                        sep = schemaSep
                    End If
                End If
                Dim ftemp As String = String.Empty
                If row("sample_type_code").ToString.Length <> 0 Then
                    ftemp = row("sample_type_code").ToString()
                End If
                Dim dateFormat As String = "yyyyMMdd"
                If schemaDate <> String.Empty Then
                    dateFormat = schemaDate
                End If
                Dim type As String = String.Empty
                ' Matrix, task_code and sampler must each be filled, in that nested order, before
                ' a code is built.
                If row("sample_matrix_code").ToString.Length <> 0 Then
                    type = row("sample_matrix_code").ToString()
                    Dim stemp As String = String.Empty
                    If row("task_code").ToString.Length <> 0 Then
                        stemp = row("task_code").ToString()
                        Dim eTemp As String = String.Empty
                        If row("sampler").ToString.Length <> 0 Then
                            eTemp = row("sampler").ToString()
                            Dim oID As Integer = FieldSample_v1.Rows.Count
                            ' The "000" format only pads. A count of 1234 stays "1234".
                            Dim newID As String = oID.ToString("000")
                            Dim loc_sampleID As String = String.Empty
                            Dim sampled_date As Date = Date.MinValue
                            ' If sample_date is empty or cannot be parsed, TryParse leaves
                            ' Date.MinValue. The code is still built, with the date part
                            ' "00010101" under yyyyMMdd.
                            Date.TryParse(row("sample_date").ToString, sampled_date)
                            ' The location must be filled even though it does not appear in the
                            ' code.
                            If row("sys_loc_code").ToString.Length > 0 Then
                                loc_sampleID = String.Format("{0}{1}{2}{3}{4}{5}{6}{7}{8}", type, sep, stemp, sep, sampled_date.ToString(dateFormat), sep, eTemp, sep, newID)
                                If Not String.IsNullOrEmpty(row("filtered_screened").ToString()) AndAlso row("filtered_screened").ToString().ToLower() = "filtered" AndAlso filtered_id.ToLower() = "y" Then
                                    ' The filtered suffix uses a fixed "_", even though the
                                    ' default separator in this layout is "-".
                                    loc_sampleID += "_F"
                                End If
                                row("sys_sample_code") = loc_sampleID
                            End If
                        End If
                    End If
                End If
            End If
        End If
    End Sub
#End Region

    ''' <summary>
    ''' Looks up the type in the rt_sample_type table of Efd.package and returns True only when
    ''' needs_parent_sample is "Y" in any case. A missing table, no matching row or a null value all
    ''' give False. Only the first matching row is read.
    ''' </summary>
    Public Function ParentSampleCodeRequired(ByVal sampleTypeCode As String) As Boolean
        If Efd.package.Tables.Contains("rt_sample_type") Then
            Dim Rows As DataRow() = Efd.package.Tables("rt_sample_type").Select(String.Format("sample_type_code = '{0}'", sampleTypeCode))
            If Rows.Length > 0 AndAlso Not Rows(0).IsNull("needs_parent_sample") Then
                Return (Rows(0)("needs_parent_sample").ToString.ToUpper.Equals("Y"))
            End If
        End If
        Return False
    End Function

    ''' <summary>
    ''' Builds task_code as "facility_yyyyMMdd_HHmm", or "yyyyMMdd_HHmm" when GetFacilityCodes
    ''' returns an empty string. For example, "F1" and a start of 2024-03-01 14:05 give
    ''' "F1_20240301_1405". It runs only when OptionsEdge's Trigger_Task_Code_Generator option is
    ''' on.
    ''' </summary>
    Private Sub EDGE_FacDateTime(ByVal e As System.Data.DataColumnChangeEventArgs, ByVal adder As Integer)
        If OptionsEdge.GetInstance().Trigger_Task_Code_Generator Then
            Dim row As DataRow = e.Row
            If IsLoading = False And IsEdge = True Then
                ' A task whose current task_code is listed as scheduled_task_code in TaskSPM_v1
                ' keeps its code.
                If Efd.Tables("TaskSPM_v1").Select(String.Format("[{0}] = '{1}'", "scheduled_task_code", e.Row("task_code").ToString.Replace("'", "''"))).Count > 0 Then
                    Exit Sub
                End If
                Dim ftemp As String = GetFacilityCodes()
                Dim sampleID As String = String.Empty
                Dim sep As String = "_"
                If schemaSep <> String.Empty Then
                    If (schemaSep = "X") Then
                        sep = "_"
                    Else
                        sep = "_"
                    End If
                End If
                Dim dateFormat As String = "yyyyMMdd"
                If schemaDate <> String.Empty Then
                    dateFormat = schemaDate
                End If
                Dim datetemp As DateTime = Date.Now
                ' If start_date cannot be parsed, task_code is left unchanged.
                If (DateTime.TryParse(row("start_date").ToString(), datetemp)) Then
                    If (ftemp <> String.Empty) Then
                        ' The date uses fixed yyyyMMdd and 24-hour HHmm formats. The code stops at
                        ' minutes, so two tasks starting in the same minute at the same facility
                        ' get the same code.
                        sampleID = String.Format("{0}{1}{2}{3}{4}", ftemp, sep, datetemp.ToString("yyyyMMdd"), sep, datetemp.ToString("HHmm"))
                    Else
                        sampleID = String.Format("{0}{1}{2}", datetemp.ToString("yyyyMMdd"), sep, datetemp.ToString("HHmm"))
                    End If


                    row("task_code") = sampleID
                End If
            End If
        End If
    End Sub
    'Loc_Type-Date
    Private Sub EDGE_LocTypeDate(ByVal e As System.Data.DataColumnChangeEventArgs)
        ' For loc_type values listed in edgeLocTypes, builds sys_loc_code as loc_type, start date,
        ' "-" and a sequence number. It then checks that loc_desc is present.
        Dim row As DataRow = e.Row
        If (IsLoading = False And IsEdge = True) Then
            Dim dateFormat As String = "yyyyMMdd"
            If schemaDate <> String.Empty Then
                dateFormat = schemaDate
            End If
            Dim datetemp As DateTime
            If Not row.IsNull("loc_type") AndAlso row("loc_type").ToString.Length > 0 AndAlso edgeLocTypes.Contains(row("loc_type").ToString) AndAlso
                Not row.IsNull("start_date") AndAlso DateTime.TryParse(row("start_date").ToString, datetemp) Then
                Dim SequenceNumber As Double = 0
                ' The sequence is one more than the number of rows with this loc_type whose
                ' sys_loc_code already starts with loc_type plus date. For example, "MW20240301-1"
                ' and "MW20240301-2" existing give "MW20240301-3".
                Dim dupeID As String = String.Format("loc_type = '{0}' and sys_loc_code LIKE '{1}%'", row("loc_type"), String.Format("{0}{1}", row("loc_type"), datetemp.ToString(dateFormat)))
                SequenceNumber = e.Row.Table.Select(dupeID).Count + 1
                row("sys_loc_code") = String.Format("{0}{1}-{2}", row("loc_type"), datetemp.ToString(dateFormat), SequenceNumber)
                ' A generated location without loc_desc gets a NoDefaultValue error on that
                ' column. Once loc_desc is filled, the error is removed.
                If row("loc_desc") Is DBNull.Value Then
                    AddError(e.Row, row.Table.Columns("loc_desc"), SyreRa.EDP.EddErrors.NoDefaultValue)
                Else
                    RemoveError(e.Row, row.Table.Columns("loc_desc"), SyreRa.EDP.EddErrors.NoDefaultValue)
                End If
            Else
                ' When the row does not qualify, because of a missing or unlisted loc_type or an
                ' unusable start_date, any earlier loc_desc error is cleared.
                RemoveError(e.Row, row.Table.Columns("loc_desc"), SyreRa.EDP.EddErrors.NoDefaultValue)
            End If
        End If
    End Sub
End Class
