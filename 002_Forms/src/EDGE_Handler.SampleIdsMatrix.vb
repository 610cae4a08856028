' Composes the sys_sample_code of a sample row whenever a column on it changes, using five private
' routines that each apply a different naming layout built from location, matrix, sample type,
' date and depth fields. Each routine takes the DataColumnChangeEventArgs of the edit and changes
' e.Row in place. Each does nothing while IsLoading is set or IsEdge is false. They share handler
' state with the rest of the partial class: the schemaSep, schemaDate, schemaDateToEnd and
' schemaSPM layout switches, the filtered_id flag, normalType, the Efd tables, and a copyCounter
' toggle that persists between calls. The first two routines also fill parent_sample_code from a
' normal-type row at the same location and carry a renamed code over to matching WaterLevel_Purge
' rows, while the MN2 routine reads its class and matrix parts from the rt_sample_type and
' rt_medium reference tables.
Imports System.Data.SqlClient
Imports SyreRa.EDP
Imports EDP = SyreRa.EDP
Imports SyreRa.Common
Imports CommonConstants.Constants
Imports SyreRa.EDGE.Extra
Imports SyreRa.EDGE.Extra.frmLogger
Imports Microsoft.VisualBasic

Partial Public Class EDGE_Handler
    Inherits EDP.EddCustomHandler

    ''' <summary>
    ''' Rebuilds sys_sample_code from location, matrix, sample type, formatted date and a per-type
    ''' running count, with adder added to that count. Nothing is written unless the matrix, the
    ''' location and a parseable sample date are all present.
    ''' </summary>
    Private Sub EDGE_LocMatrixDateType(ByVal e As System.Data.DataColumnChangeEventArgs, ByVal adder As Integer)
        ' sample_id = location: sampledate
        Dim oRow As DataRow = e.Row
        If Not IsLoading AndAlso IsEdge Then
            ' The current code is kept as oldSampleId so that linked WaterLevel_Purge rows still
            ' carrying it can be found and renamed after the code changes.
            Dim IsNull As Boolean = String.IsNullOrEmpty(oRow("sys_sample_code").ToString)  '12/17/2010
            Dim oldSampleId As String = String.Empty
            If Not IsNull Then
                oldSampleId = oRow("sys_sample_code").ToString
            End If
            ' A code already listed in SampleSPM_v1 is left untouched unless schemaSPM is REPLACE
            ' in any case; codes not listed there go on to the rename checks below.
            Dim HasSpmId As Boolean = (Efd.Tables("SampleSPM_v1").Select(String.Format("sys_sample_code='{0}'", oldSampleId.Replace("'", "''"))).Length > 0)
            If schemaSPM.ToUpper = "REPLACE" OrElse Not HasSpmId Then

                'sample_id = loc:sampleDate:fmsr or loc:sample_matrix:sampledate
                Dim NewText As String = String.Empty
                ' Separator rule: an underscore by default, schemaSep when it is set, and no
                ' separator at all when schemaSep is X, so MW1_WG becomes MW1WG.
                Dim sep As String = "_"
                If schemaSep <> String.Empty Then
                    If schemaSep = "X" Then
                        sep = ""
                    Else
                        sep = schemaSep
                    End If
                End If

                Dim SampleType As String = String.Empty
                If oRow("sample_type_code").ToString.Length <> 0 Then
                    SampleType = oRow("sample_type_code").ToString
                End If

                ' schemaDate, when set, replaces the yyyyMMdd pattern given to DateTime.ToString
                ' for the date part of the code.
                Dim dateFormat As String = "yyyyMMdd"
                If schemaDate <> String.Empty Then
                    dateFormat = schemaDate
                End If

                Dim matrix As String = ""
                If oRow("sample_matrix_code").ToString.Length <> 0 Then
                    matrix = oRow("sample_matrix_code").ToString
                    Dim sampleDate As DateTime
                    ' The location must be non-empty and sample_date must parse with
                    ' DateTime.TryParse; otherwise the row keeps whatever code it had.
                    If oRow("sys_loc_code").ToString.Length > 0 AndAlso oRow("sample_date").ToString.Length > 0 AndAlso DateTime.TryParse(oRow("sample_date").ToString, sampleDate) Then

                        Dim Key As String = String.Format("sample_type_code = '{0}'", _
                                        oRow("sample_type_code").ToString.Replace("'", "''"), String.Format("{0}", oRow("sample_type_code")))

                        ' NextCnt counts the rows of e.Row's table whose sample_type_code equals
                        ' this row's, then adds adder; two matching rows with adder 1 give 3.
                        Dim NextCnt As Double = CDbl(e.Row.Table.Select(Key).Count + adder)

                        ' With DATE_TO_END the type goes before the date, otherwise after it. FD
                        ' and FR codes drop the location and keep the count, FB and TB drop both,
                        ' and every other type uses all five parts. For loc MW1, matrix WG, type
                        ' N, count 3 and sep _, the default layout gives MW1_WG_D_N_3 and
                        ' DATE_TO_END gives MW1_WG_N_D_3, where D is the formatted date.
                        If schemaDateToEnd = "DATE_TO_END" Then
                            If SampleType.ToUpper = "FD" Or SampleType.ToUpper = "FR" Then
                                NewText = String.Format("{0}{1}{2}{3}{4}{5}{6}", matrix, sep, SampleType, sep, sampleDate.ToString(dateFormat), sep, NextCnt)
                            ElseIf SampleType.ToUpper.Equals("FB") Or SampleType.ToUpper.Equals("TB") Then
                                NewText = String.Format("{0}{1}{2}{3}{4}", matrix, sep, SampleType, sep, sampleDate.ToString(dateFormat))
                            Else
                                NewText = String.Format("{0}{1}{2}{3}{4}{5}{6}{7}{8}", oRow("sys_loc_code").ToString, sep, matrix, sep, SampleType, sep, sampleDate.ToString(dateFormat), sep, NextCnt)
                            End If
                        Else
                            If SampleType.ToUpper = "FD" Or SampleType.ToUpper = "FR" Then
                                NewText = String.Format("{0}{1}{2}{3}{4}{5}{6}", matrix, sep, sampleDate.ToString(dateFormat), sep, SampleType, sep, NextCnt)
                            ElseIf SampleType.ToUpper.Equals("FB") Or SampleType.ToUpper.Equals("TB") Then
                                NewText = String.Format("{0}{1}{2}{3}{4}", matrix, sep, sampleDate.ToString(dateFormat), sep, SampleType)
                            Else
                                NewText = String.Format("{0}{1}{2}{3}{4}{5}{6}{7}{8}", oRow("sys_loc_code").ToString, sep, matrix, sep, sampleDate.ToString(dateFormat), sep, SampleType, sep, NextCnt)
                            End If
                        End If

                        'add F to sample_id
                        If Not String.IsNullOrEmpty(oRow.Item("filtered_screened").ToString) AndAlso oRow.Item("filtered_screened").ToString.ToLower = "filtered" AndAlso filtered_id.ToLower = "y" Then
                            ' The suffix is joined with a literal underscore whatever sep is, and
                            ' only when filtered_screened reads filtered in any case and
                            ' filtered_id is y.
                            NewText &= "_F"
                        End If

                        '8/28/2012
                        If String.IsNullOrEmpty(oRow("EDGE_rowID").ToString) Then 'means a new record is being added
                            ' For a new row the candidate code is first counted in the Efd table
                            ' that has the same name as this row's table, to detect a collision.
                            Dim ChkSampleId As String = String.Format("sys_sample_code='{0}'", NewText.Replace("'", "''"))
                            Dim cnt2 As Double = CDbl(Efd.Tables(e.Row.Table.TableName).Select(ChkSampleId).Count)
                            ' copyCounter moves the limit: at 0 the code is accepted while fewer
                            ' than two rows carry it, and at 1 only when none do. On a collision
                            ' copyCounter flips and the code gets a numbered dash suffix instead.
                            If cnt2 < 2 - copyCounter Then
                                'It is alright to change the sample_id since it is not the original column duplicated to create another row
                                oRow("sys_sample_code") = NewText
                                ' After renaming, parent_sample_code is taken from rows of
                                ' normalType at the same location, skipping this row and rows
                                ' without a code. When several match, the last one in Select order
                                ' wins. When none match, parent_sample_code keeps its previous
                                ' value.
                                Dim ActiveLocCode As String = oRow("sys_loc_code").ToString
                                '4/12/2011

                                'Exclude those non field sample row
                                For Each r In oRow.Table.Select(String.Format("sample_type_code = '{0}' and sys_loc_code='{1}'", normalType, ActiveLocCode.Replace("'", "''")))
                                    If Not r.Equals(e.Row) AndAlso r("sys_sample_code") IsNot DBNull.Value Then

                                        ' The parent is copied only when ParentSampleCodeRequired
                                        ' accepts this row's sample type, and is cleared
                                        ' otherwise, including when the type is null.
                                        If Not e.Row.IsNull("sample_type_code") AndAlso ParentSampleCodeRequired(e.Row.Item("sample_type_code")) Then
                                            oRow("parent_sample_code") = r("sys_sample_code")
                                        Else
                                            oRow("parent_sample_code") = DBNull.Value
                                        End If
                                    End If
                                Next

                                '8/16/2010 rename the grouting water or purge water
                                For Each wLvlRow As DataRow In WaterLevel_Purge.Select(String.Format("sys_loc_code = '{0}' and sys_sample_code = '{1}'", oRow("sys_loc_code").ToString.Replace("'", "''"), oldSampleId.Replace("'", "''")))
                                    ' Only WaterLevel_Purge rows at this location that still carry
                                    ' the old code are moved to the new code and given the parsed
                                    ' sample date, so they stay linked to this sample.
                                    wLvlRow("sys_sample_code") = NewText
                                    wLvlRow("sample_date") = sampleDate
                                Next
                            Else

                                '3/10/2011
                                If copyCounter = 0 Then
                                    ' copyCounter alternates between 0 and 1 on each collision,
                                    ' and the toggled value sets the limit used by the next call.
                                    copyCounter = 1
                                Else
                                    copyCounter = 0
                                End If

                                ' The colliding code is made distinct with a dash and
                                ' FieldSample_v1's row count plus one; for example, MW1_WG_D_N_3-8
                                ' results when that table holds 7 rows.
                                oRow("sys_sample_code") = NewText & "-" & (FieldSample_v1.Rows.Count + 1).ToString
                            End If
                        Else 'It is alright to change the sample_id since it is the copied row
                            ' A row that already has an EDGE_rowID is renamed without the
                            ' collision check, and its rename is not carried over to
                            ' WaterLevel_Purge.
                            oRow("sys_sample_code") = NewText

                            Dim ActiveLocCode As String = oRow("sys_loc_code").ToString
                            '4/12/2011
                            'Exclude those non field sample row
                            For Each r In oRow.Table.Select(String.Format("sample_type_code = '{0}' and sys_loc_code='{1}'", normalType, ActiveLocCode.Replace("'", "''")))
                                If Not r.Equals(e.Row) AndAlso r("sys_sample_code") IsNot DBNull.Value Then

                                    If Not e.Row.IsNull("sample_type_code") AndAlso ParentSampleCodeRequired(e.Row.Item("sample_type_code")) Then
                                        oRow("parent_sample_code") = r("sys_sample_code")
                                    Else
                                        oRow("parent_sample_code") = DBNull.Value
                                    End If
                                End If
                            Next
                        End If
                    End If
                    ' Clearing oRow only drops the local reference; e.Row keeps the values written
                    ' above.
                    oRow = Nothing
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Follows the same flow as EDGE_LocMatrixDateType, but with a facility prefix, a dash as the
    ''' default separator and an optional depth suffix; the count comes from the rows sharing this
    ''' sample type.
    ''' </summary>
    Private Sub EDGE_FacLocMatrixDateDepth(ByVal e As System.Data.DataColumnChangeEventArgs, ByVal adder As Integer)
        ' sample_id = fac:location: sampledate:depth
        Dim oRow As DataRow = e.Row
        If Not IsLoading AndAlso IsEdge Then
            Dim IsNull As Boolean = String.IsNullOrEmpty(oRow("sys_sample_code").ToString)  '12/17/2010
            Dim oldSampleId As String = String.Empty
            If Not IsNull Then
                oldSampleId = oRow("sys_sample_code").ToString
            End If
            Dim HasSpmId As Boolean = (Efd.Tables("SampleSPM_v1").Select(String.Format("sys_sample_code='{0}'", oldSampleId.Replace("'", "''"))).Length > 0)
            If schemaSPM.ToUpper = "REPLACE" OrElse Not HasSpmId Then
                Dim newText As String = String.Empty
                Dim sampleDate As DateTime
                Dim depth_start As String
                Dim depth_end As String
                Dim tempcount As String = String.Empty
                Dim SampleId As String = String.Empty
                Dim counter As String = String.Empty
                Dim key As String
                Dim Loc As String


                ' A dash is used by default; schemaSep and its X value override it exactly as in
                ' the other layout.
                Dim sep As String = "-"
                If schemaSep <> String.Empty Then
                    If schemaSep = "X" Then
                        sep = ""
                    Else
                        sep = schemaSep
                    End If
                End If

                ' The GetFacilityCode result leads every code this routine builds.
                Dim FacCode As String = GetFacilityCode()

                If oRow("sample_type_code").ToString.Length <> 0 Then
                    tempcount = oRow("sample_type_code").ToString
                End If

                If oRow("sample_matrix_code").ToString.Length <> 0 Then
                    SampleId = oRow("sample_matrix_code").ToString

                    Dim dateFormat As String = "yyyyMMdd"
                    If schemaDate <> String.Empty Then
                        dateFormat = schemaDate
                    End If
                    ' A missing start_depth is marked with X, which later selects the depth-free
                    ' layouts. end_depth carries its own leading dash, so depths 0 and 2 become
                    ' 0-2 even when sep is empty or another character.
                    If oRow("start_depth").ToString.Length <> 0 Then
                        depth_start = oRow("start_depth").ToString
                    Else
                        depth_start = "X"
                    End If
                    If oRow("end_depth").ToString.Length <> 0 Then
                        depth_end = "-" & oRow("end_depth").ToString
                    Else
                        depth_end = ""
                    End If

                    If oRow("sys_loc_code").ToString.Length > 0 AndAlso oRow("sample_date").ToString.Length > 0 AndAlso DateTime.TryParse(oRow("sample_date").ToString, sampleDate) Then

                        key = String.Format("sample_type_code = '{0}'", oRow("sample_type_code").ToString.Replace("'", "''"), String.Format("{0}", oRow("sample_type_code")))

                        ' For example, two rows already of type FD give cnt 2, or 3 when the edit
                        ' is to sample_type_code.
                        Dim cnt As Double = CDbl(e.Row.Table.Select(key).Count)
                        If e.Column.ColumnName.Equals("sample_type_code") Then cnt += 1 ' added 5/25/2011 since cnt is counting the row before sample_type_code is changed to FD/FR

                        ' The layouts mirror the other routine with FacCode first, but here FB and
                        ' TB codes keep the type next to the matrix, and ordinary types carry no
                        ' count. With depths, sep, the start and the end are appended; for
                        ' example, facility F1, loc MW1, matrix SO, depths 0 to 2 and the date
                        ' layout give F1-MW1-D-SO-0-2.
                        If depth_start = "X" Then
                            If schemaDateToEnd = "DATE_TO_END" Then
                                If tempcount.ToUpper = "FD" Or tempcount.ToUpper = "FR" Then
                                    newText = String.Format("{0}{1}{2}{3}{4}{5}{6}", FacCode, sep, SampleId, sep, sampleDate.ToString(dateFormat), sep, cnt)
                                ElseIf tempcount.ToUpper.Equals("FB") OrElse tempcount.ToUpper.Equals("TB") Then
                                    newText = String.Format("{0}{1}{2}{3}{4}{5}{6}", FacCode, sep, tempcount, sep, SampleId, sep, sampleDate.ToString(dateFormat))
                                Else
                                    newText = String.Format("{0}{1}{2}{3}{4}{5}{6}", FacCode, sep, oRow("sys_loc_code"), sep, SampleId, sep, sampleDate.ToString(dateFormat))
                                End If
                            Else 'DATE
                                If tempcount.ToUpper = "FD" Or tempcount.ToUpper = "FR" Then
                                    newText = String.Format("{0}{1}{2}{3}{4}{5}{6}", FacCode, sep, sampleDate.ToString(dateFormat), sep, SampleId, sep, cnt)
                                ElseIf tempcount.ToUpper.Equals("FB") OrElse tempcount.ToUpper.Equals("TB") Then
                                    newText = String.Format("{0}{1}{2}{3}{4}{5}{6}", FacCode, sep, sampleDate.ToString(dateFormat), sep, tempcount, sep, SampleId)
                                Else
                                    newText = String.Format("{0}{1}{2}{3}{4}{5}{6}", FacCode, sep, oRow("sys_loc_code"), sep, sampleDate.ToString(dateFormat), sep, SampleId)
                                End If
                            End If
                        Else
                            If schemaDateToEnd = "DATE_TO_END" Then
                                If tempcount.ToUpper = "FD" Or tempcount.ToUpper = "FR" Then
                                    newText = String.Format("{0}{1}{2}{3}{4}{5}{6}{7}{8}{9}", FacCode, sep, SampleId, sep, sampleDate.ToString(dateFormat), sep, cnt, sep, depth_start, depth_end)
                                ElseIf tempcount.ToUpper.Equals("FB") OrElse tempcount.ToUpper.Equals("TB") Then
                                    newText = String.Format("{0}{1}{2}{3}{4}{5}{6}{7}{8}{9}", FacCode, sep, tempcount, sep, SampleId, sep, sampleDate.ToString(dateFormat), sep, depth_start, depth_end)
                                Else
                                    newText = String.Format("{0}{1}{2}{3}{4}{5}{6}{7}{8}{9}", FacCode, sep, oRow("sys_loc_code"), sep, SampleId, sep, sampleDate.ToString(dateFormat), sep, depth_start, depth_end)
                                End If
                            Else
                                If tempcount.ToUpper = "FD" Or tempcount.ToUpper = "FR" Then
                                    newText = String.Format("{0}{1}{2}{3}{4}{5}{6}{7}{8}{9}", FacCode, sep, sampleDate.ToString(dateFormat), sep, SampleId, sep, cnt, sep, depth_start, depth_end)
                                ElseIf tempcount.ToUpper.Equals("FB") OrElse tempcount.ToUpper.Equals("TB") Then
                                    newText = String.Format("{0}{1}{2}{3}{4}{5}{6}{7}{8}{9}", FacCode, sep, sampleDate.ToString(dateFormat), sep, tempcount, sep, SampleId, sep, depth_start, depth_end)
                                Else
                                    newText = String.Format("{0}{1}{2}{3}{4}{5}{6}{7}{8}{9}", FacCode, sep, oRow("sys_loc_code"), sep, sampleDate.ToString(dateFormat), sep, SampleId, sep, depth_start, depth_end)
                                End If
                            End If
                        End If

                        'add F to sample_id
                        If Not String.IsNullOrEmpty(oRow.Item("filtered_screened").ToString) AndAlso oRow.Item("filtered_screened").ToString.ToLower = "filtered" AndAlso filtered_id.ToLower = "y" Then
                            ' As in the other layout, the suffix uses an underscore regardless of
                            ' sep.
                            newText &= "_F"
                        End If

                        '8/28/2012
                        If String.IsNullOrEmpty(oRow("EDGE_rowID").ToString) Then 'means a new record is being added
                            Dim ChkSampleId As String = String.Format("sys_sample_code='{0}'", newText.Replace("'", "''"))
                            Dim cnt2 As Double = CDbl(Efd.Tables(e.Row.Table.TableName).Select(ChkSampleId).Count)
                            ' The collision rule and the copyCounter toggle work the same way as
                            ' in EDGE_LocMatrixDateType.
                            If cnt2 < 2 - copyCounter Then
                                'It is alright to change the sample_id since it is not the original column duplicated to create another row
                                oRow("sys_sample_code") = newText
                                Loc = oRow("sys_loc_code").ToString()
                                Dim rows() As DataRow
                                ' With a depth, a parent candidate must also share start_depth as
                                ' text, so a duplicate at 0 links only to a normal sample at 0.
                                ' Here parent_sample_code is set only for FD or FR rows and
                                ' cleared for every other type, with the last matching row
                                ' winning.
                                If depth_start = "X" Then
                                    rows = oRow.Table.Select(String.Format("sample_type_code = '{0}' and sys_loc_code='{1}'", normalType, Loc.Replace("'", "''")))
                                Else
                                    rows = oRow.Table.Select(String.Format("sample_type_code = '{0}' and sys_loc_code='{1}' and start_depth='{2}'", normalType, Loc.Replace("'", "''"), depth_start))
                                End If
                                For Each r As DataRow In rows
                                    If Not r.Equals(e.Row) AndAlso r("sys_sample_code") IsNot DBNull.Value Then
                                        If tempcount.ToUpper = "FD" Or tempcount.ToUpper.Equals("FR") Then
                                            oRow("parent_sample_code") = r("sys_sample_code")
                                        Else
                                            oRow("parent_sample_code") = DBNull.Value
                                        End If
                                    End If
                                Next

                                '8/16/2010 rename the grouting water or purge water
                                For Each wLvlRow As DataRow In WaterLevel_Purge.Select(String.Format("sys_loc_code = '{0}' and sys_sample_code = '{1}'", oRow("sys_loc_code").ToString.Replace("'", "''"), oldSampleId.Replace("'", "''")))
                                    wLvlRow("sys_sample_code") = newText
                                    wLvlRow("sample_date") = sampleDate
                                Next
                            Else
                                '3/10/2011
                                If copyCounter = 0 Then
                                    copyCounter = 1
                                Else
                                    copyCounter = 0
                                End If

                                oRow("sys_sample_code") = newText & "-" & (FieldSample_v1.Rows.Count + 1).ToString
                            End If
                        Else ' It is alright to change the sample_id since it is the copied row
                            ' Rows with an EDGE_rowID skip the collision check and the
                            ' WaterLevel_Purge rename, but their parent is still refreshed.
                            oRow("sys_sample_code") = newText

                            Loc = oRow("sys_loc_code").ToString()
                            Dim rows() As DataRow
                            If depth_start = "X" Then
                                rows = oRow.Table.Select(String.Format("sample_type_code = '{0}' and sys_loc_code='{1}'", normalType, Loc.Replace("'", "''")))
                            Else
                                rows = oRow.Table.Select(String.Format("sample_type_code = '{0}' and sys_loc_code='{1}' and start_depth='{2}'", normalType, Loc.Replace("'", "''"), depth_start))
                            End If
                            For Each r As DataRow In rows
                                If Not r.Equals(e.Row) AndAlso r("sys_sample_code") IsNot DBNull.Value Then
                                    If tempcount.ToUpper = "FD" Or tempcount.ToUpper.Equals("FR") Then
                                        oRow("parent_sample_code") = r("sys_sample_code")
                                    Else
                                        oRow("parent_sample_code") = DBNull.Value
                                    End If
                                End If
                            Next
                        End If
                    End If
                    oRow = Nothing
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Builds codes of the form loc.yyMMddHHmm.DDDM, where DDD is start_depth in tenths padded to
    ''' three digits and M is S or F. This routine checks SampleSPM_v1 only in its fallback branch
    ''' and writes no parent code.
    ''' </summary>
    Private Sub EDGE_LocDateTimeDepth_MN(ByVal e As System.Data.DataColumnChangeEventArgs)
        Dim oRow As DataRow = e.Row
        If Not IsLoading AndAlso IsEdge Then
            Dim Formatted_Depth As String = String.Empty
            Dim sampleDate As DateTime
            Dim depth As Double = 0

            'DEPTH
            If oRow("start_depth").ToString.Length <> 0 Then
                ' Depth is scaled by ten and formatted with ###, which prints no leading zeros and
                ' no decimals. So 2.5 becomes 25 and then 025, 0.5 becomes 5 and then 005, and
                ' zero prints nothing and becomes 000. Depths of 100 or more keep four or more
                ' digits.
                If Double.TryParse(oRow("start_depth"), depth) Then
                    Formatted_Depth = String.Format("{0:###}", (depth * 10))
                End If
                If Formatted_Depth = String.Empty Then
                    Formatted_Depth = "000"
                End If
                If Formatted_Depth.Length < 3 Then
                    If Formatted_Depth.Length = 2 Then
                        Formatted_Depth = "0" & Formatted_Depth
                    Else
                        Formatted_Depth = "00" & Formatted_Depth
                    End If
                End If
            Else
                Formatted_Depth = "000"
            End If


            'SAMPLE: F OR for Field data only
            Dim codeMediaCode As String = "S"
            ' F marks the three field-only types, compared case-insensitively; every other type,
            ' or an empty type, gives S.
            If oRow("sample_type_code").ToString.Length <> 0 Then
                Dim stc As String = oRow("sample_type_code").ToString.ToLower
                If stc = "fmo" OrElse stc = "field data only" OrElse stc = "field msr/obs" Then
                    codeMediaCode = "F"
                End If
            End If

            ' For example, loc MW1 with depth 2.5 and a field-only type gives MW1, the ten
            ' date-time digits, then 025F, joined by dots.
            If oRow("sys_loc_code").ToString.Length > 0 AndAlso oRow("sample_date").ToString.Length > 0 AndAlso DateTime.TryParse(oRow("sample_date").ToString, sampleDate) Then
                oRow("sys_sample_code") = String.Format("{0}.{1}.{2}{3}", oRow("sys_loc_code"), sampleDate.ToString("yyMMddHHmm"), Formatted_Depth, codeMediaCode)
            ElseIf IsEdge AndAlso Not oRow.IsNull("sys_sample_code") AndAlso Not oRow.IsNull("sys_loc_code") AndAlso Not oRow.IsNull("sample_date") AndAlso _
              Efd.Tables.Contains("SampleSPM_v1") AndAlso _
              Efd.Tables("SampleSPM_v1").Select(String.Format("sys_sample_code='{0}'", oRow("sys_sample_code").ToString.Replace("'", "''"))).Length = 0 Then

                ' This fallback runs only when code, location and date are all non-null and the
                ' code is absent from SampleSPM_v1; the date must still parse for the code to be
                ' rebuilt.
                If DateTime.TryParse(oRow("sample_date").ToString, sampleDate) Then
                    oRow("sys_sample_code") = String.Format("{0}.{1}.{2}{3}", oRow("sys_loc_code"), sampleDate.ToString("yyMMddHHmm"), Formatted_Depth, codeMediaCode)
                End If
            End If
            oRow = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Derives the code parts from reference data: the depth or depth interval in tenths, the
    ''' ten-digit date, the SAMPLE_TYPE_CLASS for the type and the rt_medium remark for the medium.
    ''' Types whose class is LAB get a QC code instead.
    ''' </summary>
    Private Sub EDGE_LocDateTimeDepth_MN2(ByVal e As System.Data.DataColumnChangeEventArgs)
        'EDGE_LocDateTimeDepth_MN
        If IsEdge AndAlso Not IsLoading Then
            Dim sampleType As String = e.Row("sample_type_code").ToString
            Dim locCode As String = e.Row("sys_loc_code").ToString
            Dim fieldApp As Decimal
            Dim fieldObs As Decimal
            Dim matrix As String
            Dim sampleClass As String

            ' Nothing is written unless both the location and the sample type are present.
            If Not String.IsNullOrEmpty(locCode) AndAlso Not String.IsNullOrEmpty(sampleType) Then
                'depth
                Dim formatedFieldApp As String = "000"
                ' When start and end both parse and differ, the interval length in tenths follows
                ' an I; for example, 1.0 to 3.5 gives I25. Otherwise the start alone is used in
                ' tenths, so 2.5 gives 025. If start_depth does not parse, the part stays 000.
                If Not String.IsNullOrEmpty(fieldApp) AndAlso Decimal.TryParse(e.Row("start_depth").ToString, fieldApp) Then
                    Dim bottomAtDepth As Decimal
                    If Decimal.TryParse(e.Row("end_depth").ToString, bottomAtDepth) AndAlso fieldApp <> bottomAtDepth Then
                        formatedFieldApp = "I" & ((bottomAtDepth - fieldApp) * 10D).ToString("00")
                    Else
                        formatedFieldApp = (fieldApp * 10D).ToString("000")
                    End If
                End If

                'sampledate
                Dim fldDateTime As DateTime
                ' An unparseable date leaves ten zeros in the code rather than stopping the
                ' rename.
                Dim formatedFldDateTime As String = "0000000000"
                If DateTime.TryParse(e.Row("sample_date").ToString, fldDateTime) Then
                    formatedFldDateTime = fldDateTime.ToString("yyMMddHHmm")
                End If

                'sampleclass
                Dim filterStr As String
                Dim arow() As DataRow
                sampleClass = String.Empty
                filterStr = String.Empty
                ' The class comes from the first rt_sample_type row for this type; a missing
                ' table, row or value leaves it empty, so the code simply lacks that part.
                If Efd.package.Tables.Contains("rt_sample_type") Then
                    filterStr = String.Format("SAMPLE_TYPE_CODE = '{0}'", sampleType.Replace("'", "''"))
                    arow = Efd.package.Tables("rt_sample_type").Select(filterStr)
                    If arow.Length > 0 AndAlso Not arow(0).IsNull("SAMPLE_TYPE_CLASS") Then
                        sampleClass = arow(0).Item("SAMPLE_TYPE_CLASS").ToString
                    End If
                End If

                matrix = String.Empty
                ' Water, compared case-insensitively, and a null Medium add no matrix part; any
                ' other medium adds the remark of its rt_medium row, if one is found.
                If Not e.Row.IsNull("Medium") AndAlso _
                    String.Compare(e.Row("Medium").ToString, "Water", True) <> 0 AndAlso _
                    Efd.package.Tables.Contains("rt_medium") Then
                    filterStr = String.Format("medium_code = '{0}'", e.Row("Medium").ToString.Replace("'", "''"))
                    arow = Efd.package.Tables("rt_medium").Select(filterStr)
                    If arow.Length > 0 AndAlso Not arow(0).IsNull("remark") Then
                        matrix = arow(0).Item("remark").ToString
                    End If
                End If

                If sampleClass.ToUpper.Equals("LAB") Then
                    ' Right returns the last two characters of the type, or the whole type when it
                    ' is shorter, so a LAB type ending in AB gives QC, the date digits and AB,
                    ' joined by dots.
                    Dim labcodepart As String = Right(sampleType, 2)
                    e.Row("sys_sample_code") = String.Format("{0}.{1}.{2}", "QC", formatedFldDateTime, labcodepart)
                    If Not e.Row.IsNull("parent_sample_code") Then
                        e.Row("parent_sample_code") = DBNull.Value
                    End If
                Else
                    ' For example, loc MW1, depth 025, class N and no matrix give MW1, the date
                    ' digits and 025N, joined by dots.
                    e.Row("sys_sample_code") = String.Format("{0}.{1}.{2}{3}{4}", locCode, formatedFldDateTime, formatedFieldApp, sampleClass, matrix)

                    '8/28/2012
                    If sampleType.ToUpper.Equals("SAMPLE") AndAlso Not e.Row.IsNull("parent_sample_code") Then
                        ' A SAMPLE row has its parent cleared, while types other than SAMPLE and
                        ' QC-FR keep parent_sample_code unchanged.
                        e.Row("parent_sample_code") = DBNull.Value
                    ElseIf sampleType.ToUpper.Equals("QC-FR") Then '3/16/2011
                        ' QC-FR rows point at the code this location, date and depth would get
                        ' with a trailing S, without checking that a row with that code exists.
                        e.Row("parent_sample_code") = String.Format("{0}.{1}.{2}S", locCode, formatedFldDateTime, formatedFieldApp)
                    End If
                End If
            End If
            'end of EDGE_LocDateTimeDepth_MN
        End If
    End Sub

    ''' <summary>
    ''' Numbers codes per location as loc-eN, where N is one above the highest number already used
    ''' by other rows of the same location. Comment rows are skipped. Matrix SO codes carry the
    ''' depth range in parentheses, and a number in parentheses inside task_code is added to N.
    ''' </summary>
    Private Sub EDGE_ifMatrixSO_LocCountSDepthEDepth(ByVal e As System.Data.DataColumnChangeEventArgs)
        Dim oRow As DataRow = e.Row
        If Not IsLoading AndAlso IsEdge AndAlso Not IsCommentRow(e.Row) Then
            If IsEdge AndAlso Not oRow.IsNull("sys_loc_code") AndAlso Not oRow.IsNull("sample_matrix_code") Then
                ' Rows of matrix SO wait until start_depth, end_depth and depth_unit are all
                ' filled; any other matrix proceeds as soon as location and matrix are set.
                If oRow("sample_matrix_code").ToString.ToUpper <> "SO" OrElse (Not oRow.IsNull("start_depth") AndAlso Not oRow.IsNull("end_depth") AndAlso Not oRow.IsNull("depth_unit")) Then

                    Dim taskCode As String = oRow("task_code").ToString '10/31/2012
                    Dim taskBasedOnLab As String
                    ' taskBasedOnLab is the text between the first opening and the first closing
                    ' parenthesis of task_code, provided the opening one is not the first
                    ' character; for example, ABC(2) gives 2 and ABC gives an empty string.
                    If taskCode.IndexOf("(") > 0 AndAlso taskCode.IndexOf(")") > 0 Then
                        taskBasedOnLab = taskCode.Substring(taskCode.IndexOf("(") + 1, taskCode.IndexOf(")") - taskCode.IndexOf("(") - 1)
                    Else
                        taskBasedOnLab = ""
                    End If
                    Dim taskCodeDepth As Double
                    Dim locCode As String = oRow("sys_loc_code").ToString
                    ' Candidates are rows at this location whose code starts with the location
                    ' followed by -e; the location text is escaped for quotes only.
                    Dim existingRows = oRow.Table.Select(String.Format("sys_sample_code like '{0}-e%' and sys_loc_code='{0}'", locCode.Replace("'", "''")))
                    If existingRows.Length > 0 Then
                        Dim locLen As Integer = locCode.Length + "-e".Length
                        ' cnt ends as the largest number found, or 0 when none parses.
                        Dim cnt As Integer = 0
                        Dim IsNull As Boolean = String.IsNullOrEmpty(oRow("sys_sample_code").ToString)
                        Dim oldSampleId As String = String.Empty
                        If Not IsNull Then
                            oldSampleId = oRow("sys_sample_code").ToString
                        End If
                        Dim newIdEnding As Integer
                        Dim existingSampleCode As String
                        For Each r In existingRows
                            ' This row is skipped so that its own current number does not push the
                            ' next number up.
                            If Not r.Equals(e.Row) Then
                                existingSampleCode = r("sys_sample_code").ToString
                                Dim sampleDate As String = r("sample_date").ToString
                                Dim tempIdEnding As String
                                ' The number runs from the end of the "-e" prefix up to the next
                                ' "-" or "(", or to the end of the code. For "MW1-e3" the number is 3.
                                If existingSampleCode.IndexOfAny(New Char() {"-"c, "("c}, locLen) < 1 Then
                                    tempIdEnding = existingSampleCode.Substring(locLen)
                                Else
                                    tempIdEnding = existingSampleCode.Substring(locLen, existingSampleCode.IndexOfAny(New Char() {"-"c, "("c}, locLen) - locLen)
                                End If

                                ' Endings that are not integers are ignored rather than raising an
                                ' error.
                                If Int32.TryParse(tempIdEnding, newIdEnding) AndAlso newIdEnding > cnt Then
                                    cnt = newIdEnding
                                End If
                            End If
                        Next

                        ' For example, loc MW1 with highest existing e3, depths 0 and 2 and unit
                        ' ft gives MW1-e4(0-2ft).
                        If oRow("sample_matrix_code").ToString.ToUpper = "SO" Then
                            Dim startDepth As String
                            Dim endDepth As String
                            startDepth = oRow("start_depth").ToString
                            endDepth = oRow("end_depth").ToString
                            oRow("sys_sample_code") = locCode & "-e" & (cnt + 1).ToString & "(" & startDepth & "-" & endDepth & oRow("depth_unit").ToString & ")"
                        ElseIf Not String.IsNullOrEmpty(taskBasedOnLab) Then
                            ' The task number is added to the next number as a Double, so highest
                            ' e3 with task ABC(2) gives MW1-e6. Task text that is not a number
                            ' leaves the code unchanged.
                            If Double.TryParse(taskBasedOnLab.ToString, taskCodeDepth) Then
                                oRow("sys_sample_code") = locCode & "-e" & (cnt + 1 + taskCodeDepth)
                            End If
                        Else
                            ' In the plain case, MW1 with highest e3 becomes MW1-e4.
                            oRow("sys_sample_code") = locCode & "-e" & (cnt + 1).ToString
                        End If
                    Else
                        ' With no prior -e rows numbering starts at 1, and a numeric task text is
                        ' used alone, so ABC(2) gives MW1-e2.
                        If oRow("sample_matrix_code").ToString.ToUpper = "SO" Then
                            Dim startDepth As String = oRow("start_depth").ToString
                            Dim endDepth As String = oRow("end_depth").ToString
                            oRow("sys_sample_code") = locCode & "-e1(" & startDepth & "-" & endDepth & oRow("depth_unit").ToString & ")"
                        ElseIf Not String.IsNullOrEmpty(taskBasedOnLab) Then
                            If Double.TryParse(taskBasedOnLab.ToString, taskCodeDepth) Then
                                oRow("sys_sample_code") = locCode & "-e" & taskCodeDepth
                            End If
                        Else
                            oRow("sys_sample_code") = locCode & "-e1"
                        End If
                    End If
                    oRow = Nothing
                End If
            End If
        End If
    End Sub
End Class
