Imports SyreRa.EDP
Imports SyreRa.EDGE
Imports SyreRa.EDGE.DeploymentExpress
Imports Microsoft.VisualBasic.FileIO
Imports SyreRa.Common.IO
Imports System.Linq
Imports System.Text.RegularExpressions
Imports SyreRa.Common.ExtensionMethods.DbTypeMethods

Partial Public Class EDGE_Handler
    Inherits EddCustomHandler
#Region "Static Variables"

#End Region

#Region "EdgeSampleCode"

    ''' <summary>
    ''' Builds sys_sample_code from location and date, then links a parent and updates matching
    ''' water level rows. Nothing happens while loading or when not in EDGE mode.
    ''' </summary>
    Private Sub EDGE_LocDate(ByVal e As System.Data.DataColumnChangeEventArgs, ByVal adder As Integer)
        Dim SampleRow = e.Row
        ' While IsLoading is True the method leaves every row as it is. Codes that arrive with
        ' loaded data are therefore kept and never regenerated here.
        If Not Me.IsLoading Then

            ' Outside EDGE mode the method also returns without writing, so the guards must stay
            ' ahead of the SampleSPM_v1 lookup and every assignment below.
            If Me.IsEdge Then

                ' The old code is captured before any assignment below. It drives both the
                ' SampleSPM_v1 check and the water level lookup.
                Dim SampleId As Boolean = String.IsNullOrEmpty(SampleRow("sys_sample_code").ToString)
                ' SampleCode stays empty when the column holds DBNull or empty text. Both lookups
                ' below then search for the empty string, which matches rows whose code is '' but
                ' not rows holding DBNull.
                Dim SampleCode As String = String.Empty
                If SampleId = False Then
                    SampleCode = SampleRow("sys_sample_code").ToString
                End If
                ' Doubling the single quotes keeps the filter valid for codes such as O'Neil-1.
                ' One matching row is enough to make spmMatch True.
                Dim spmMatch As Boolean = Efd.Tables("SampleSPM_v1").Select(String.Format("sys_sample_code='{0}'", SampleCode.Replace("'", "''"))).Length > 0
                ' Generation runs when schemaSPM is "REPLACE" in any case, or when no SampleSPM_v1
                ' row holds the current code. schemaSPM must not be Nothing here, because ToUpper
                ' is called on it.
                If (schemaSPM.ToUpper = "REPLACE" OrElse Not spmMatch) Then
                    Dim fld_samp_id As String = String.Empty
                    Dim smp_code As String = String.Empty
                    ' A non-zero length converts to True.
                    If SampleRow("sample_type_code").ToString.Length Then
                        smp_code = SampleRow("sample_type_code").ToString
                    End If
                    ' Every part of the code is joined with this separator, so changing the
                    ' default changes every code this generator produces.
                    Dim by As String = "_"
                    ' An empty or Nothing schemaSep keeps the default, because VB treats Nothing
                    ' as equal to String.Empty. "X" means no separator at all.
                    If Not schemaSep = String.Empty Then

                        If schemaSep = "X" Then
                            by = ""
                        Else
                            ' Any other schemaSep text, including one of several characters, is
                            ' used as it stands. With "--" the parts become location--date.
                            by = schemaSep

                        End If
                    End If

                    ' schemaDate replaces the default format when it is set. This generator's
                    ' default includes hours and minutes, while the others stop at the day.
                    Dim SampleMonth = "yyyyMMddHHmm"
                    If Not schemaDate = String.Empty Then
                        ' schemaDate is handed straight to Date.ToString, so it must be a valid
                        ' .NET date format string. A format without HHmm makes two samples from
                        ' the same day collide.
                        SampleMonth = schemaDate
                    End If
                    Dim sampleDate As Date
                    ' A location and a date are both required. A row missing either keeps whatever
                    ' sys_sample_code it had.
                    If SampleRow("sys_loc_code").ToString.Length > 0 AndAlso _
                        SampleRow("sample_date").ToString.Length > 0 Then
                        ' Date.TryParse uses the current culture. When the date does not parse, or
                        ' the location or date is empty, no code is generated and the row is not
                        ' touched.
                        If Date.TryParse(SampleRow("sample_date").ToString, sampleDate) Then
                            ' For location "MW-1", separator "_" and the default format, the
                            ' result is "MW-1_" followed by twelve digits running from year to
                            ' minute.
                            fld_samp_id = String.Format("{0}{1}{2}", SampleRow("sys_loc_code").ToString, by, sampleDate.ToString(SampleMonth))
                            Dim count As Double
                            Dim criteria As String
                            Dim sameSampleID As DataRow()
                            Dim ChildSampleIDs As String

                            ' Rows with an EDGE_rowID take the generated code directly. They get
                            ' no duplicate check and no water level update.
                            If String.IsNullOrEmpty(SampleRow("EDGE_rowID").ToString) Then
                                ' Quotes in the generated code are doubled so the filter stays
                                ' valid. The match is exact and case-sensitive only as far as the
                                ' table's CaseSensitive setting makes it.
                                criteria = String.Format("sys_sample_code='{0}'", fld_samp_id.Replace("'", "''"))
                                ' The duplicate count is read through Efd by the row's table name.
                                ' When that is the row's own table, a row whose code already
                                ' equals fld_samp_id counts itself, so re-saving an unchanged code
                                ' gives count 1.
                                count = Efd.Tables(e.Row.Table.TableName).Select(criteria).Count

                                ' A code is accepted when fewer than 2 - copyCounter rows already
                                ' carry it. With copyCounter at 0, one existing match is
                                ' tolerated. With copyCounter at 1, any match forces the suffixed
                                ' form.
                                If count < 2 - copyCounter Then
                                    ' The new code is written before the parent search and the
                                    ' water level update. Both of those still use the old code
                                    ' held in SampleCode where they need it.
                                    SampleRow("sys_sample_code") = fld_samp_id

                                    ' ChildSampleIDs holds only the location text. It is the
                                    ' location value placed in the parent filter.
                                    ChildSampleIDs = SampleRow("sys_loc_code").ToString
                                    ' Parent candidates are rows of normalType at the same
                                    ' location. Quotes in the location are doubled so the filter
                                    ' expression stays valid.
                                    sameSampleID = SampleRow.Table.Select(String.Format("sample_type_code = '{0}' and sys_loc_code='{1}'", normalType, ChildSampleIDs.Replace("'", "''")))

                                    ' Every other normal-type row with a code overwrites
                                    ' parent_sample_code in turn, so the last one selected wins.
                                    ' When no row qualifies, parent_sample_code keeps its previous
                                    ' value.
                                    For Each x As DataRow In sameSampleID
                                        ' DataRow does not override Equals, so this is a reference
                                        ' check. It stops the edited row from being linked to
                                        ' itself when it is itself of normalType.
                                        If Not x.Equals(e.Row) Then
                                            ' Only candidates with a DBNull code are skipped. A
                                            ' candidate whose code is empty text can still be
                                            ' written as the parent.
                                            If x.Item("sys_sample_code") IsNot DBNull.Value Then

                                                ' The type test is made for the edited row, not the
                                                ' candidate. A row with no type gets DBNull on each
                                                ' qualifying candidate, so it loses any earlier
                                                ' parent link.
                                                If Not e.Row.IsNull("sample_type_code") AndAlso Me.ParentSampleCodeRequired(e.Row.Item("sample_type_code")) Then
                                                    SampleRow("parent_sample_code") = x.Item("sys_sample_code")
                                                Else
                                                    SampleRow("parent_sample_code") = DBNull.Value
                                                End If
                                            End If
                                        End If
                                    Next

                                    'end child
                                    Dim wellShutIn As DataRow() = WaterLevel_Purge.Select(String.Format("sys_loc_code = '{0}' and sys_sample_code = '{1}'", SampleRow("sys_loc_code").ToString.Replace("'", "''"), SampleCode.Replace("'", "''")))
                                    ' Water level rows are matched on the code the sample had
                                    ' before it was overwritten, so purge records follow the
                                    ' renamed sample and take its date. When the sample had no
                                    ' code, rows with an empty code at this location are picked
                                    ' up.
                                    For Each row As DataRow In wellShutIn

                                        ' Each matched purge row takes the new code, and its date
                                        ' is overwritten with the parsed sample date, including
                                        ' any time of day that was parsed.
                                        row.Item("sys_sample_code") = fld_samp_id
                                        row.Item("sample_date") = sampleDate
                                    Next
                                Else
                                    ' copyCounter flips between 0 and 1 each time a suffixed code
                                    ' is issued. The tolerance of the next duplicate check depends
                                    ' on that, and the field is shared by all four generators.
                                    If copyCounter = 0 Then
                                        ' The toggle happens only on the suffixed path. An
                                        ' accepted code leaves copyCounter as it was for the next
                                        ' edit.
                                        copyCounter = 1
                                    Else
                                        copyCounter = 0
                                    End If
                                    ' The suffix comes from the FieldSample_v1 row count, not from
                                    ' the number of duplicates. With 12 rows the code becomes the
                                    ' generated code followed by "-13".
                                    SampleRow("sys_sample_code") = fld_samp_id & "-" & (FieldSample_v1.Rows.Count + 1).ToString
                                End If
                            Else
                                ' A row with an EDGE_rowID is given the generated code even when
                                ' other rows already carry it, and copyCounter is not touched on
                                ' this path.
                                SampleRow("sys_sample_code") = fld_samp_id

                                ChildSampleIDs = SampleRow("sys_loc_code").ToString
                                ' Same parent filter as the non-EDGE_rowID path: normal-type rows
                                ' at this location with quotes doubled.
                                sameSampleID = SampleRow.Table.Select(String.Format("sample_type_code = '{0}' and sys_loc_code='{1}'", normalType, ChildSampleIDs.Replace("'", "''")))

                                ' As above, each qualifying candidate overwrites
                                ' parent_sample_code, so the last row returned by Select decides
                                ' the result.
                                For Each x As DataRow In sameSampleID
                                    If Not x.Equals(e.Row) Then
                                        If x.Item("sys_sample_code") IsNot DBNull.Value Then

                                            If Not e.Row.IsNull("sample_type_code") AndAlso Me.ParentSampleCodeRequired(e.Row.Item("sample_type_code")) Then
                                                SampleRow("parent_sample_code") = x.Item("sys_sample_code")
                                            Else
                                                SampleRow("parent_sample_code") = DBNull.Value
                                            End If
                                        End If
                                    End If
                                Next
                            End If
                        End If
                    End If
                    ' Only the local reference is cleared here. The row and the values written to
                    ' it stay in the table.
                    SampleRow = Nothing
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same as EDGE_LocDate, with an optional start depth placed before or after the date. Parents
    ''' are limited to the same depth and are linked only for FD/FR types.
    ''' </summary>
    Private Sub EDGE_LocDateDepth(ByVal e As System.Data.DataColumnChangeEventArgs, ByVal adder As Integer)
        ' The row that raised the column change is edited in place. All reads below take its
        ' current values.
        Dim SampleRow = e.Row
        ' No code, parent or water level change is made while IsLoading is True.
        If Not Me.IsLoading Then

            ' Outside EDGE mode nothing below runs, matching EDGE_LocDate.
            If Me.IsEdge Then

                ' The code held before generation is kept in SampleCode. The SampleSPM_v1 test and
                ' the water level match both need the code as it was.
                Dim SampleId As Boolean = String.IsNullOrEmpty(SampleRow("sys_sample_code").ToString)
                Dim SampleCode As String = String.Empty
                If SampleId = False Then
                    SampleCode = SampleRow("sys_sample_code").ToString
                End If
                ' With schemaSPM other than "REPLACE", a code found in SampleSPM_v1 blocks
                ' generation for this row, just as in EDGE_LocDate.
                Dim spmMatch As Boolean = Efd.Tables("SampleSPM_v1").Select(String.Format("sys_sample_code='{0}'", SampleCode.Replace("'", "''"))).Length > 0
                If (schemaSPM.ToUpper = "REPLACE" OrElse Not spmMatch) Then
                    Dim fld_samp_id As String = String.Empty
                    ' The default separator is "_". An empty schemaSep keeps it, and "X" removes
                    ' it entirely.
                    Dim by As String = "_"
                    If Not schemaSep = String.Empty Then

                        If schemaSep = "X" Then
                            by = ""
                        Else
                            by = schemaSep

                        End If
                    End If

                    Dim smp_code As String = String.Empty
                    ' smp_code is the raw type text. The FD/FR test below upper-cases it, so "fd"
                    ' and "Fd" also link parents.
                    If SampleRow("sample_type_code").ToString.Length Then
                        smp_code = SampleRow("sample_type_code").ToString
                    End If

                    ' This generator's default date format stops at the day, giving eight digits.
                    ' Two samples at one location and depth on the same day therefore produce the
                    ' same code.
                    Dim SampleMonth = "yyyyMMdd"

                    If Not schemaDate = String.Empty Then
                        SampleMonth = schemaDate
                    End If
                    Dim StartDepth As String
                    ' The depth is taken as the column's text. A numeric value is formatted by
                    ' ToString in the current culture, so 1.5 can become "1,5" in the code.
                    If SampleRow("start_depth").ToString.Length Then
                        StartDepth = SampleRow("start_depth").ToString
                    Else
                        ' "X" is the sentinel for no depth. Every depth-dependent choice below
                        ' tests for it.
                        StartDepth = "X"
                    End If
                    Dim sampleDate As Date
                    If SampleRow("sys_loc_code").ToString.Length > 0 AndAlso _
                        SampleRow("sample_date").ToString.Length > 0 Then
                        ' An unparsable date leaves the row unchanged, as do an empty location or
                        ' date.
                        If Date.TryParse(SampleRow("sample_date").ToString, sampleDate) Then
                            ' "X" marks a missing depth, and the depth part and its separator are
                            ' then left out. A depth entered as the text "X" is treated the same
                            ' way.
                            If StartDepth = "X" Then
                                ' Without a depth the code has two parts. For example, location
                                ' "MW-1" with "_" gives "MW-1_" plus eight date digits.
                                fld_samp_id = String.Format("{0}{1}{2}", SampleRow("sys_loc_code").ToString, by, sampleDate.ToString(SampleMonth))
                            Else
                                ' The comparison with "DATE_TO_END" is case-sensitive. Any other
                                ' value, including Nothing, puts the date straight after the
                                ' location.
                                If schemaDateToEnd = "DATE_TO_END" Then
                                    ' With DATE_TO_END, depth 5 and "_", the parts read location,
                                    ' depth, then date, as in "MW-1_5_" followed by the date
                                    ' digits.
                                    fld_samp_id = String.Format("{0}{1}{2}{3}{4}", SampleRow("sys_loc_code").ToString, by, StartDepth, by, sampleDate.ToString(SampleMonth))
                                Else
                                    ' Otherwise the depth comes last, as in "MW-1_" followed by
                                    ' the date digits and then "_5".
                                    fld_samp_id = String.Format("{0}{1}{2}{3}{4}", SampleRow("sys_loc_code").ToString, by, sampleDate.ToString(SampleMonth), by, StartDepth)
                                End If
                            End If
                            Dim count As Double
                            Dim criteria As String
                            Dim sameSampleID As DataRow()
                            Dim ChildSampleIDs As String

                            ' An empty EDGE_rowID sends the row through the duplicate check. A
                            ' filled one takes the code directly on the path further down.
                            If String.IsNullOrEmpty(SampleRow("EDGE_rowID").ToString) Then
                                criteria = String.Format("sys_sample_code='{0}'", fld_samp_id.Replace("'", "''"))
                                ' The count covers only this table and only exact code matches.
                                ' Codes already carrying a "-n" suffix are not counted against the
                                ' plain form.
                                count = Efd.Tables(e.Row.Table.TableName).Select(criteria).Count
                                ' The threshold depends on copyCounter, which is shared with the
                                ' other three generators. An earlier suffix from any of them
                                ' changes whether this code is accepted.
                                If count < 2 - copyCounter Then
                                    ' The code is written before the parent search. The purge rows
                                    ' below are still found through the old code in SampleCode.
                                    SampleRow("sys_sample_code") = fld_samp_id

                                    ChildSampleIDs = SampleRow("sys_loc_code").ToString
                                    If StartDepth = "X" Then
                                        ' Without a depth, parents are looked for across the whole
                                        ' location, as in EDGE_LocDate.
                                        sameSampleID = SampleRow.Table.Select(String.Format("sample_type_code = '{0}' and sys_loc_code='{1}'", normalType, ChildSampleIDs.Replace("'", "''")))
                                    Else
                                        ' When a depth is given, parents must also match
                                        ' start_depth, which is compared as text.
                                        sameSampleID = SampleRow.Table.Select(String.Format("sample_type_code = '{0}' and sys_loc_code='{1}' and start_depth='{2}'", normalType, ChildSampleIDs.Replace("'", "''"), StartDepth))
                                    End If

                                    ' Each qualifying candidate overwrites parent_sample_code.
                                    ' With several normal-type rows at one location and depth, the
                                    ' last one returned by Select is linked.
                                    For Each x As DataRow In sameSampleID
                                        If Not x.Equals(e.Row) Then
                                            If x.Item("sys_sample_code") IsNot DBNull.Value Then

                                                ' This generator links a parent only for FD or FR in
                                                ' any case, not through ParentSampleCodeRequired.
                                                If ((smp_code.ToUpper = "FD") Or smp_code.ToUpper.Equals("FR")) Then
                                                    ' FD or FR rows are linked to the candidate's code
                                                    ' whatever ParentSampleCodeRequired would say.
                                                    SampleRow("parent_sample_code") = x.Item("sys_sample_code")
                                                Else
                                                    ' Every other type is set to DBNull as soon as any
                                                    ' candidate exists, clearing a parent entered by
                                                    ' hand.
                                                    SampleRow("parent_sample_code") = DBNull.Value
                                                End If
                                            End If
                                        End If
                                    Next

                                    'end child
                                    Dim wellShutIn As DataRow() = WaterLevel_Purge.Select(String.Format("sys_loc_code = '{0}' and sys_sample_code = '{1}'", SampleRow("sys_loc_code").ToString.Replace("'", "''"), SampleCode.Replace("'", "''")))
                                    ' Purge rows are matched on the location and the old code.
                                    ' With depth in the code, they take the depth-bearing new code
                                    ' and the parsed date.
                                    For Each row As DataRow In wellShutIn

                                        row.Item("sys_sample_code") = fld_samp_id
                                        row.Item("sample_date") = sampleDate
                                    Next


                                Else
                                    ' The toggle here affects the next duplicate check in every
                                    ' generator, not only this one.
                                    If copyCounter = 0 Then
                                        copyCounter = 1
                                    Else
                                        copyCounter = 0
                                    End If
                                    ' The suffix is the FieldSample_v1 row count plus one. For
                                    ' example, 7 rows give the generated code followed by "-8",
                                    ' whatever the number of duplicates.
                                    SampleRow("sys_sample_code") = fld_samp_id & "-" & (FieldSample_v1.Rows.Count + 1).ToString
                                End If
                            Else
                                ' Rows with an EDGE_rowID skip the duplicate check and the water
                                ' level update, but still get a parent search.
                                SampleRow("sys_sample_code") = fld_samp_id
                                ChildSampleIDs = SampleRow("sys_loc_code").ToString
                                ' The same depth rule picks the parent filter here: location only
                                ' without a depth, location and start_depth with one.
                                If StartDepth = "X" Then
                                    sameSampleID = SampleRow.Table.Select(String.Format("sample_type_code = '{0}' and sys_loc_code='{1}'", normalType, ChildSampleIDs.Replace("'", "''")))
                                Else
                                    sameSampleID = SampleRow.Table.Select(String.Format("sample_type_code = '{0}' and sys_loc_code='{1}' and start_depth='{2}'", normalType, ChildSampleIDs.Replace("'", "''"), StartDepth))
                                End If

                                For Each x As DataRow In sameSampleID
                                    If Not x.Equals(e.Row) Then
                                        If x.Item("sys_sample_code") IsNot DBNull.Value Then

                                            ' The FD/FR rule also applies on this path, with the
                                            ' same case-insensitive comparison.
                                            If ((smp_code.ToUpper = "FD") Or smp_code.ToUpper.Equals("FR")) Then
                                                SampleRow("parent_sample_code") = x.Item("sys_sample_code")
                                            Else
                                                SampleRow("parent_sample_code") = DBNull.Value
                                            End If
                                        End If
                                    End If
                                Next
                            End If
                        End If
                    End If
                    ' Clearing SampleRow drops only the local reference. Nothing written to the
                    ' row is undone.
                    SampleRow = Nothing
                End If

            End If
        End If
    End Sub
    ''' <summary>
    ''' Builds the code from location, matrix, date and optional depth. A matrix code is required.
    ''' </summary>
    Private Sub EDGE_LocDateMatrixDepth(ByVal e As System.Data.DataColumnChangeEventArgs, ByVal adder As Integer)
        ' The changed row is edited in place, and its current values feed every step below.
        Dim SampleRow = e.Row
        ' Nothing happens while IsLoading is True, as in the other generators.
        If Not Me.IsLoading Then

            ' The method also does nothing outside EDGE mode.
            If Me.IsEdge Then

                ' The old code is captured before generation. The SampleSPM_v1 test and the purge
                ' row match use it.
                Dim SampleId As Boolean = String.IsNullOrEmpty(SampleRow("sys_sample_code").ToString)
                Dim SampleCode As String = String.Empty
                If SampleId = False Then
                    SampleCode = SampleRow("sys_sample_code").ToString
                End If
                ' As in the other generators, a code already in SampleSPM_v1 is regenerated only
                ' when schemaSPM is "REPLACE".
                Dim spmMatch As Boolean = Efd.Tables("SampleSPM_v1").Select(String.Format("sys_sample_code='{0}'", SampleCode.Replace("'", "''"))).Length > 0
                If (schemaSPM.ToUpper = "REPLACE" OrElse Not spmMatch) Then
                    Dim fld_samp_id As String = String.Empty
                    ' This generator defaults to "-" as separator, while the others default to
                    ' "_".
                    Dim by As String = "-"
                    ' An empty schemaSep keeps "-", and "X" joins location, matrix, depth and date
                    ' with nothing between them.
                    If Not schemaSep = String.Empty Then

                        If schemaSep = "X" Then
                            by = ""
                        Else
                            by = schemaSep

                        End If
                    End If

                    Dim smp_code As String = String.Empty
                    If SampleRow("sample_type_code").ToString.Length Then
                        smp_code = SampleRow("sample_type_code").ToString
                    End If
                    ' The default format gives eight date digits. schemaDate replaces it when set.
                    Dim SampleMonth = "yyyyMMdd"

                    If Not schemaDate = String.Empty Then
                        SampleMonth = schemaDate
                    End If
                    Dim StartDepth As String
                    ' A depth present as text is put into the code and the parent filter. An empty
                    ' depth becomes the "X" sentinel.
                    If SampleRow("start_depth").ToString.Length Then
                        StartDepth = SampleRow("start_depth").ToString
                    Else
                        StartDepth = "X"
                    End If
                    Dim matrix As String = String.Empty

                    ' Without a sample_matrix_code nothing is generated, and the row is left
                    ' unchanged.
                    If SampleRow("sample_matrix_code").ToString.Length Then
                        ' The matrix text is inserted as it stands. Unlike the depth, it has no
                        ' sentinel, because an empty matrix stops generation altogether.
                        matrix = SampleRow("sample_matrix_code").ToString


                        Dim sampleDate As Date
                        ' Location and date must both have text, and the date must parse below, or
                        ' the row is left as it is.
                        If SampleRow("sys_loc_code").ToString.Length > 0 AndAlso _
                            SampleRow("sample_date").ToString.Length > 0 Then
                            If Date.TryParse(SampleRow("sample_date").ToString, sampleDate) Then
                                ' Without a depth the code has three parts, and DATE_TO_END only
                                ' decides whether the date or the matrix comes last.
                                If StartDepth = "X" Then
                                    If schemaDateToEnd = "DATE_TO_END" Then
                                        ' With DATE_TO_END, location "MW-1", matrix "WG" and the
                                        ' default "-", the code is "MW-1-WG-" followed by the date
                                        ' digits.
                                        fld_samp_id = String.Format("{0}{1}{2}{3}{4}", SampleRow("sys_loc_code").ToString, by, matrix, by, sampleDate.ToString(SampleMonth))
                                    Else
                                        ' Otherwise the date follows the location directly, as in
                                        ' "MW-1-", the date digits, then "-WG".
                                        fld_samp_id = String.Format("{0}{1}{2}{3}{4}", SampleRow("sys_loc_code").ToString, by, sampleDate.ToString(SampleMonth), by, matrix)
                                    End If
                                Else
                                    If schemaDateToEnd = "DATE_TO_END" Then
                                        ' With a depth of 5 and DATE_TO_END, the order is
                                        ' location, matrix, depth, date, as in "MW-1-WG-5-" plus
                                        ' the date.
                                        fld_samp_id = String.Format("{0}{1}{2}{3}{4}{5}{6}", SampleRow("sys_loc_code").ToString, by, matrix, by, StartDepth, by, sampleDate.ToString(SampleMonth))
                                    Else
                                        ' Without DATE_TO_END, the order is location, date,
                                        ' matrix, depth, as in "MW-1-", the date, then "-WG-5".
                                        fld_samp_id = String.Format("{0}{1}{2}{3}{4}{5}{6}", SampleRow("sys_loc_code").ToString, by, sampleDate.ToString(SampleMonth), by, matrix, by, StartDepth)
                                    End If

                                End If


                                Dim count As Double
                                Dim criteria As String
                                Dim sameSampleID As DataRow()
                                Dim ChildSampleIDs As String
                                ' An empty EDGE_rowID leads to the duplicate check. Otherwise the
                                ' code is written directly further down.
                                If String.IsNullOrEmpty(SampleRow("EDGE_rowID").ToString) Then
                                    criteria = String.Format("sys_sample_code='{0}'", fld_samp_id.Replace("'", "''"))
                                    ' The count looks only for exact matches in this table, and it
                                    ' is compared with 2 - copyCounter on the next line.
                                    count = Efd.Tables(e.Row.Table.TableName).Select(criteria).Count
                                    ' copyCounter is shared by all four generators, so a suffix
                                    ' issued by another generator changes the tolerance here.
                                    If count < 2 - copyCounter Then


                                        ' The code is written before the parent search. The purge
                                        ' match below still uses the old code.
                                        SampleRow("sys_sample_code") = fld_samp_id

                                        ChildSampleIDs = SampleRow("sys_loc_code").ToString
                                        ' With a depth, parents must share location and
                                        ' start_depth. Without one, the location alone decides.
                                        If StartDepth = "X" Then
                                            sameSampleID = SampleRow.Table.Select(String.Format("sample_type_code = '{0}' and sys_loc_code='{1}'", normalType, ChildSampleIDs.Replace("'", "''")))
                                        Else
                                            sameSampleID = SampleRow.Table.Select(String.Format("sample_type_code = '{0}' and sys_loc_code='{1}' and start_depth='{2}'", normalType, ChildSampleIDs.Replace("'", "''"), StartDepth))
                                        End If

                                        ' Parents are linked through ParentSampleCodeRequired, not
                                        ' through a fixed FD/FR test, and the last qualifying
                                        ' candidate wins.
                                        For Each x As DataRow In sameSampleID
                                            If Not x.Equals(e.Row) Then
                                                If x.Item("sys_sample_code") IsNot DBNull.Value Then
                                                    If Not e.Row.IsNull("sample_type_code") AndAlso Me.ParentSampleCodeRequired(e.Row.Item("sample_type_code")) Then
                                                        SampleRow("parent_sample_code") = x.Item("sys_sample_code")
                                                    Else
                                                        SampleRow("parent_sample_code") = DBNull.Value
                                                    End If
                                                End If
                                            End If
                                        Next

                                        'end child
                                        Dim wellShutIn As DataRow() = WaterLevel_Purge.Select(String.Format("sys_loc_code = '{0}' and sys_sample_code = '{1}'", SampleRow("sys_loc_code").ToString.Replace("'", "''"), SampleCode.Replace("'", "''")))
                                        ' Purge rows with this location and the old code follow
                                        ' the rename and take the parsed date.
                                        For Each row As DataRow In wellShutIn

                                            row.Item("sys_sample_code") = fld_samp_id
                                            row.Item("sample_date") = sampleDate
                                        Next


                                    Else
                                        ' The toggle is shared with the other generators and
                                        ' decides how strict the next duplicate check is.
                                        If copyCounter = 0 Then
                                            copyCounter = 1
                                        Else
                                            copyCounter = 0
                                        End If
                                        ' The suffix is the FieldSample_v1 row count plus one.
                                        ' With the default "-" it reads like one more part, as in
                                        ' "MW-1-WG-" plus the date and then "-13".
                                        SampleRow("sys_sample_code") = fld_samp_id & "-" & (FieldSample_v1.Rows.Count + 1).ToString
                                    End If
                                Else
                                    ' Rows with an EDGE_rowID take the generated code without a
                                    ' duplicate check and without a water level update.
                                    SampleRow("sys_sample_code") = fld_samp_id
                                    ChildSampleIDs = SampleRow("sys_loc_code").ToString
                                    ' The parent filter on this path follows the same depth rule
                                    ' as the path above.
                                    If StartDepth = "X" Then
                                        sameSampleID = SampleRow.Table.Select(String.Format("sample_type_code = '{0}' and sys_loc_code='{1}'", normalType, ChildSampleIDs.Replace("'", "''")))
                                    Else
                                        sameSampleID = SampleRow.Table.Select(String.Format("sample_type_code = '{0}' and sys_loc_code='{1}' and start_depth='{2}'", normalType, ChildSampleIDs.Replace("'", "''"), StartDepth))
                                    End If

                                    ' The same overwrite rule applies here: each qualifying
                                    ' candidate replaces parent_sample_code, so the last one
                                    ' selected is kept.
                                    For Each x As DataRow In sameSampleID
                                        If Not x.Equals(e.Row) Then
                                            If x.Item("sys_sample_code") IsNot DBNull.Value Then
                                                If Not e.Row.IsNull("sample_type_code") AndAlso Me.ParentSampleCodeRequired(e.Row.Item("sample_type_code")) Then
                                                    SampleRow("parent_sample_code") = x.Item("sys_sample_code")
                                                Else
                                                    SampleRow("parent_sample_code") = DBNull.Value
                                                End If
                                            End If
                                        End If
                                    Next
                                End If
                            End If
                        End If
                        ' Clearing sits inside the matrix branch and drops only the local
                        ' reference.
                        SampleRow = Nothing
                    End If
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Builds type-aware codes. FD/FR codes carry a running number instead of the location, FB/TB
    ''' codes lead with the type, and filtered samples can get "_F". adder is added to the row count
    ''' when a new FD/FR number is needed.
    ''' </summary>
    Private Sub EDGE_LocDateMatrixDepth_Type(ByVal e As System.Data.DataColumnChangeEventArgs, ByVal adder As Integer)
        ' Every read and write below goes to the row that raised the column change.
        Dim SampleRow = e.Row
        ' Nothing is generated while IsLoading is True.
        If Not Me.IsLoading Then

            ' Outside EDGE mode the method leaves the row untouched.
            If Me.IsEdge Then

                ' The old code is kept because it drives the SampleSPM_v1 test, the FD/FR number
                ' reuse and the purge row match.
                Dim SampleId As Boolean = String.IsNullOrEmpty(SampleRow("sys_sample_code").ToString)
                Dim SampleCode As String = String.Empty
                If SampleId = False Then
                    SampleCode = SampleRow("sys_sample_code").ToString
                End If
                ' A code present in SampleSPM_v1 is kept unless schemaSPM is "REPLACE".
                Dim spmMatch As Boolean = Efd.Tables("SampleSPM_v1").Select(String.Format("sys_sample_code='{0}'", SampleCode.Replace("'", "''"))).Length > 0
                If (schemaSPM.ToUpper = "REPLACE" OrElse Not spmMatch) Then
                    Dim fld_samp_id As String = String.Empty
                    ' The separator also becomes part of the FD/FR number pattern and of the
                    ' offset used to cut the number out of the old code.
                    Dim by As String = "_"
                    If Not schemaSep = String.Empty Then

                        If schemaSep = "X" Then
                            by = ""
                        Else
                            by = schemaSep

                        End If
                    End If

                    Dim smp_code As String = String.Empty
                    ' smp_code picks one of three layouts below: FD/FR, FB/TB, or location-based
                    ' for any other type, including an empty one.
                    If SampleRow("sample_type_code").ToString.Length Then
                        smp_code = SampleRow("sample_type_code").ToString
                    End If
                    ' The default format has day precision. A custom schemaDate containing the
                    ' letter F can move the position the number is read from.
                    Dim SampleMonth = "yyyyMMdd"

                    If Not schemaDate = String.Empty Then
                        SampleMonth = schemaDate
                    End If
                    Dim StartDepth As String
                    ' An empty depth becomes "X", and every layout below then leaves the depth
                    ' part out.
                    If SampleRow("start_depth").ToString.Length Then
                        StartDepth = SampleRow("start_depth").ToString
                    Else
                        StartDepth = "X"
                    End If
                    Dim matrix As String = String.Empty

                    ' Without a matrix code, the row keeps its code, parent and purge links as
                    ' they were.
                    If SampleRow("sample_matrix_code").ToString.Length Then
                        matrix = SampleRow("sample_matrix_code").ToString


                        Dim sampleDate As Date
                        If SampleRow("sys_loc_code").ToString.Length > 0 AndAlso _
                            SampleRow("sample_date").ToString.Length > 0 Then
                            ' Location and date must both be present and the date must parse
                            ' before any layout is built.
                            If Date.TryParse(SampleRow("sample_date").ToString, sampleDate) Then

                                ' adder2 stays 0 for every type other than FD and FR, and it is
                                ' only used in their codes.
                                Dim adder2 As Double = 0
                                ' Or evaluates both sides, which only repeats ToUpper. Types other
                                ' than FD and FR skip the number logic entirely.
                                If smp_code.ToUpper = "FD" Or smp_code.ToUpper = "FR" Then
                                    Dim adderString As String = String.Empty
                                    ' The number is read from the current code. LastIndexOf finds
                                    ' the last "F" (normally the one in "FD" or "FR"), and the offset
                                    ' skips those two letters plus the separator. A code
                                    ' ending in "FD_2" therefore gives "2". With no "F" in the
                                    ' code the substring starts at index 1 plus the separator length, but the regex check
                                    ' below then fails and the text is not used.
                                    If SampleCode.LastIndexOf("F"c) + 2 + by.Length < SampleCode.Length Then
                                        ' With a filtered code ending in "FD_2_F", the last F is
                                        ' the suffix's F. The offset then reaches past the end,
                                        ' adderString stays empty, the pattern fails, and a fresh
                                        ' number is counted.
                                        adderString = SampleCode.Substring(SampleCode.LastIndexOf("F"c) + 2 + by.Length)
                                    End If
                                    ' The pattern matches a code ending in FD or FR, then the
                                    ' current separator, then optional digits. The separator is
                                    ' inserted into the pattern as it stands.
                                    Dim adderRE As String = "((FD|FR)(" & by & ")\d*)$"
                                    ' The existing number is kept only when the code ends in
                                    ' FD/FR, the separator and digits, and the digits parse.
                                    ' Otherwise the number is the count of rows with this
                                    ' sample_type_code plus adder. For example, three FD rows and
                                    ' an adder of 1 give 4.
                                    If Not (Regex.IsMatch(SampleCode, adderRE) AndAlso Double.TryParse(adderString, adder2)) Then
                                        ' The filter counts all rows of this type in the row's own
                                        ' table, including the edited row, because its type is
                                        ' already FD or FR at this point.
                                        Dim criteriaTypeMatch As String = String.Format("sample_type_code = '{0}'", SampleRow("sample_type_code"), String.Format("{0}", SampleRow("sample_type_code")))
                                        ' Parsing as Double drops leading zeros, so an old "FD_02"
                                        ' is kept as 2. A count of 3 with an adder of 1 gives
                                        ' number 4.
                                        adder2 = e.Row.Table.Select(criteriaTypeMatch).Count() + adder
                                    End If
                                End If
                                ' With no depth, each type has a three- or four-part layout.
                                ' DATE_TO_END then decides whether the date comes first or last
                                ' among the parts.
                                If StartDepth = "X" Then
                                    If schemaDateToEnd = "DATE_TO_END" Then
                                        If smp_code.ToUpper = "FD" Or smp_code.ToUpper = "FR" Then
                                            ' Field duplicates and replicates drop the location
                                            ' and end with the type and its number. For example,
                                            ' matrix "WG", separator "_", type "FD" and number 2
                                            ' give "WG_<date>_FD_2".
                                            fld_samp_id = String.Format("{0}{1}{2}{3}{4}{5}{6}", matrix, by, sampleDate.ToString(SampleMonth), by, smp_code, by, adder2)
                                        ElseIf (smp_code.ToUpper.Equals("FB") Or smp_code.ToUpper.Equals("TB")) Then
                                            ' Field and trip blanks put the type code in place of
                                            ' the location.
                                            fld_samp_id = String.Format("{0}{1}{2}{3}{4}", smp_code, by, matrix, by, sampleDate.ToString(SampleMonth))
                                        Else
                                            ' Every type other than FD, FR, FB and TB keeps the
                                            ' location first, as in "MW-1_WG_" followed by the
                                            ' date.
                                            fld_samp_id = String.Format("{0}{1}{2}{3}{4}", SampleRow("sys_loc_code").ToString, by, matrix, by, sampleDate.ToString(SampleMonth))

                                        End If
                                    Else
                                        ' Without DATE_TO_END, FD/FR codes start with the date, as
                                        ' in the date followed by "_WG_FD_2", so no location
                                        ' appears.
                                        If smp_code.ToUpper = "FD" Or smp_code.ToUpper = "FR" Then
                                            fld_samp_id = String.Format("{0}{1}{2}{3}{4}{5}{6}", sampleDate.ToString(SampleMonth), by, matrix, by, smp_code, by, adder2)
                                        ElseIf (smp_code.ToUpper.Equals("FB") Or smp_code.ToUpper.Equals("TB")) Then
                                            ' FB/TB without DATE_TO_END read type, date, matrix,
                                            ' as in "FB_", the date, then "_WG".
                                            fld_samp_id = String.Format("{0}{1}{2}{3}{4}", smp_code, by, sampleDate.ToString(SampleMonth), by, matrix)
                                        Else
                                            ' Other types without DATE_TO_END read location, date,
                                            ' matrix.
                                            fld_samp_id = String.Format("{0}{1}{2}{3}{4}", SampleRow("sys_loc_code").ToString, by, sampleDate.ToString(SampleMonth), by, matrix)

                                        End If

                                    End If
                                Else
                                    ' With a depth, each layout gains the depth part, but the
                                    ' type-dependent order stays the same.
                                    If schemaDateToEnd = "DATE_TO_END" Then
                                        If smp_code.ToUpper = "FD" Or smp_code.ToUpper = "FR" Then
                                            ' FD/FR with depth and DATE_TO_END read matrix, depth,
                                            ' date, type, number, as in "WG_5_", the date, then
                                            ' "_FD_2".
                                            fld_samp_id = String.Format("{0}{1}{2}{3}{4}{5}{6}{7}{8}", matrix, by, StartDepth, by, sampleDate.ToString(SampleMonth), by, smp_code, by, adder2)
                                        ElseIf (smp_code.ToUpper.Equals("FB") Or smp_code.ToUpper.Equals("TB")) Then
                                            ' FB/TB with depth and DATE_TO_END read type, matrix,
                                            ' depth, date.
                                            fld_samp_id = String.Format("{0}{1}{2}{3}{4}{5}{6}", smp_code, by, matrix, by, StartDepth, by, sampleDate.ToString(SampleMonth))
                                        Else
                                            ' Other types with depth and DATE_TO_END read
                                            ' location, matrix, depth, date.
                                            fld_samp_id = String.Format("{0}{1}{2}{3}{4}{5}{6}", SampleRow("sys_loc_code").ToString, by, matrix, by, StartDepth, by, sampleDate.ToString(SampleMonth))

                                        End If

                                    Else
                                        If smp_code.ToUpper = "FD" Or smp_code.ToUpper = "FR" Then
                                            ' FD/FR with depth and without DATE_TO_END read date,
                                            ' matrix, depth, type, number.
                                            fld_samp_id = String.Format("{0}{1}{2}{3}{4}{5}{6}{7}{8}", sampleDate.ToString(SampleMonth), by, matrix, by, StartDepth, by, smp_code, by, adder2)
                                        ElseIf (smp_code.ToUpper.Equals("FB") Or smp_code.ToUpper.Equals("TB")) Then
                                            ' FB/TB with depth and without DATE_TO_END read type,
                                            ' date, matrix, depth.
                                            fld_samp_id = String.Format("{0}{1}{2}{3}{4}{5}{6}", smp_code, by, sampleDate.ToString(SampleMonth), by, matrix, by, StartDepth)
                                        Else
                                            ' Other types with depth and without DATE_TO_END read
                                            ' location, date, matrix, depth.
                                            fld_samp_id = String.Format("{0}{1}{2}{3}{4}{5}{6}", SampleRow("sys_loc_code").ToString, by, sampleDate.ToString(SampleMonth), by, matrix, by, StartDepth)

                                        End If


                                    End If
                                End If

                                ' "_F" is appended with an underscore whatever the separator is.
                                ' It is added before the duplicate check, so the check sees the
                                ' final code. filtered_id is only read when the row says
                                ' "filtered", and it must then not be Nothing.
                                If Not String.IsNullOrEmpty(SampleRow("filtered_screened").ToString) Then
                                    ' Both comparisons ignore case, so "Filtered" with filtered_id
                                    ' "Y" also adds the suffix.
                                    If SampleRow("filtered_screened").ToString.ToLower = "filtered" AndAlso filtered_id.ToLower = "y" Then
                                        fld_samp_id = fld_samp_id & "_" & "F"
                                    End If
                                End If
                                Dim count As Double
                                Dim criteria As String
                                Dim sameSampleID As DataRow()
                                Dim ChildSampleIDs As String
                                ' An empty EDGE_rowID leads to the duplicate check against the
                                ' final code, including any "_F".
                                If String.IsNullOrEmpty(SampleRow("EDGE_rowID").ToString) Then
                                    criteria = String.Format("sys_sample_code='{0}'", fld_samp_id.Replace("'", "''"))
                                    ' The count finds exact code matches in this table and is
                                    ' compared with the shared threshold on the next line.
                                    count = Efd.Tables(e.Row.Table.TableName).Select(criteria).Count
                                    ' A suffixed code is issued when this check fails, and
                                    ' copyCounter then flips for all generators.
                                    If count < 2 - copyCounter Then


                                        ' The code is written before the parent search. The purge
                                        ' rows are still found through the old code.
                                        SampleRow("sys_sample_code") = fld_samp_id

                                        ChildSampleIDs = SampleRow("sys_loc_code").ToString
                                        ' The parent filter needs a matching start_depth only when
                                        ' a depth was given.
                                        If StartDepth = "X" Then
                                            sameSampleID = SampleRow.Table.Select(String.Format("sample_type_code = '{0}' and sys_loc_code='{1}'", normalType, ChildSampleIDs.Replace("'", "''")))
                                        Else
                                            sameSampleID = SampleRow.Table.Select(String.Format("sample_type_code = '{0}' and sys_loc_code='{1}' and start_depth='{2}'", normalType, ChildSampleIDs.Replace("'", "''"), StartDepth))
                                        End If

                                        ' Parent linking uses ParentSampleCodeRequired with the
                                        ' last-candidate-wins rule. FD/FR rows can therefore get a
                                        ' parent even though their code has no location.
                                        For Each x As DataRow In sameSampleID
                                            If Not x.Equals(e.Row) Then
                                                If x.Item("sys_sample_code") IsNot DBNull.Value Then
                                                    If Not e.Row.IsNull("sample_type_code") AndAlso Me.ParentSampleCodeRequired(e.Row.Item("sample_type_code")) Then
                                                        SampleRow("parent_sample_code") = x.Item("sys_sample_code")
                                                    Else
                                                        SampleRow("parent_sample_code") = DBNull.Value
                                                    End If
                                                End If
                                            End If
                                        Next

                                        'end child
                                        Dim wellShutIn As DataRow() = WaterLevel_Purge.Select(String.Format("sys_loc_code = '{0}' and sys_sample_code = '{1}'", SampleRow("sys_loc_code").ToString.Replace("'", "''"), SampleCode.Replace("'", "''")))
                                        ' Purge rows are matched on the row's location and the old
                                        ' code, so a renamed sample carries its purge records
                                        ' along.
                                        For Each row As DataRow In wellShutIn

                                            row.Item("sys_sample_code") = fld_samp_id
                                            row.Item("sample_date") = sampleDate
                                        Next


                                    Else
                                        ' copyCounter flips on every suffix issued here, just as
                                        ' in the other three generators.
                                        If copyCounter = 0 Then
                                            copyCounter = 1
                                        Else
                                            copyCounter = 0
                                        End If
                                        ' The suffix is placed after any "_F", as in a code ending
                                        ' "_F-13" when FieldSample_v1 holds 12 rows.
                                        SampleRow("sys_sample_code") = fld_samp_id & "-" & (FieldSample_v1.Rows.Count + 1).ToString
                                    End If
                                Else
                                    ' Rows with an EDGE_rowID take the code directly, with no
                                    ' duplicate check and no purge update.
                                    SampleRow("sys_sample_code") = fld_samp_id
                                    ChildSampleIDs = SampleRow("sys_loc_code").ToString
                                    ' The same depth rule chooses the parent filter on this path.
                                    If StartDepth = "X" Then
                                        sameSampleID = SampleRow.Table.Select(String.Format("sample_type_code = '{0}' and sys_loc_code='{1}'", normalType, ChildSampleIDs.Replace("'", "''")))
                                    Else
                                        sameSampleID = SampleRow.Table.Select(String.Format("sample_type_code = '{0}' and sys_loc_code='{1}' and start_depth='{2}'", normalType, ChildSampleIDs.Replace("'", "''"), StartDepth))
                                    End If

                                    ' Each qualifying candidate overwrites parent_sample_code here
                                    ' too, so the last one selected wins.
                                    For Each x As DataRow In sameSampleID
                                        If Not x.Equals(e.Row) Then
                                            If x.Item("sys_sample_code") IsNot DBNull.Value Then
                                                If Not e.Row.IsNull("sample_type_code") AndAlso Me.ParentSampleCodeRequired(e.Row.Item("sample_type_code")) Then
                                                    SampleRow("parent_sample_code") = x.Item("sys_sample_code")
                                                Else
                                                    SampleRow("parent_sample_code") = DBNull.Value
                                                End If
                                            End If
                                        End If
                                    Next
                                End If
                            End If
                        End If
                        ' Clearing drops only the local reference. The row keeps everything
                        ' written to it above.
                        SampleRow = Nothing
                    End If
                End If
            End If
        End If

    End Sub

#End Region
#Region "Advanced sample code code"

#End Region
End Class
