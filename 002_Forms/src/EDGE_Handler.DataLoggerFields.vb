' Supports data-logger EDDs in this handler: per-column getters that batch mapping calls for each
' EDD row, a validation pass over a loaded logger table, and loaders for several logger file
' types. The getters do not read a column's analyte and unit from the data row. They read them
' from header rows in the same table whose first cell starts with the comment indicator plus
' "casrn" or "unit", and the analyte code is passed through the remap lookup in GetTestCasRN.
' Sample and test IDs are found by matching location, optional depth and date against the target
' dataset's dt_sample and dt_test tables, and the last sample match is cached per EDD row.
' DataLoggerDataLoaded checks header units and analytes against reference tables and flags each
' data row that has no field sample on the same day. Each loader runs its import between the
' matching tab's before-open and after-open handlers when that tab exists.
Option Infer On

Imports SyreRa.Common.Utilities
Imports SyreRa.Common.Extensions
Imports SyreRa.EDP
Imports SyreRa.EDP.IO
Imports SyreRa.EDP.Validation
Imports SyreRa.EDP.Extensions
Imports SyreRa.EDGE.Utilities
Imports SyreRa.EDGE.Extensions
Imports SyreRa.EDGE.Forms

Partial Public Class EDGE_Handler
    Inherits EddCustomHandler

#Region "EDD Table-Specific Handler"

    ''' <summary>
    ''' True only when field8 holds a value and IsDataLoggerSampleFound also returns True. AndAlso
    ''' short-circuits, so the sample check is skipped for DBNull cells. The methods for field9
    ''' through field16 below follow the same rule for their own columns.
    ''' </summary>
    Public Function IsField8Data(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As Boolean
        Return Not eddRow.IsNull("field8") AndAlso IsDataLoggerSampleFound(eddRow, targetRow)
    End Function

    Public Function IsField9Data(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As Boolean
        Return Not eddRow.IsNull("field9") AndAlso IsDataLoggerSampleFound(eddRow, targetRow)
    End Function

    Public Function IsField10Data(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As Boolean
        Return Not eddRow.IsNull("field10") AndAlso IsDataLoggerSampleFound(eddRow, targetRow)
    End Function

    Public Function IsField11Data(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As Boolean
        Return Not eddRow.IsNull("field11") AndAlso IsDataLoggerSampleFound(eddRow, targetRow)
    End Function

    Public Function IsField12Data(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As Boolean
        Return Not eddRow.IsNull("field12") AndAlso IsDataLoggerSampleFound(eddRow, targetRow)
    End Function

    Public Function IsField13Data(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As Boolean
        Return Not eddRow.IsNull("field13") AndAlso IsDataLoggerSampleFound(eddRow, targetRow)
    End Function

    Public Function IsField14Data(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As Boolean
        Return Not eddRow.IsNull("field14") AndAlso IsDataLoggerSampleFound(eddRow, targetRow)
    End Function

    Public Function IsField15Data(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As Boolean
        Return Not eddRow.IsNull("field15") AndAlso IsDataLoggerSampleFound(eddRow, targetRow)
    End Function

    Public Function IsField16Data(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As Boolean
        Return Not eddRow.IsNull("field16") AndAlso IsDataLoggerSampleFound(eddRow, targetRow)
    End Function

    ''' <summary>
    ''' Only DBNull counts as unpopulated, so a cell holding an empty string still returns True.
    ''' </summary>
    Public Function IsSubcontractor_Name_CodePopulated(ByVal eddRow As DataRow) As Boolean
        If eddRow.IsNull("subcontractor_name_code") Then
            Return False
        Else
            Return True
        End If
    End Function

#End Region

#Region "Analyte Data"
    ''' <summary>
    ''' Finds the sample through FindDataLoggerSampleRow and returns its sample_id. Returns Nothing
    ''' when the target dataset has no dt_sample table or when no sample matches this EDD row.
    ''' </summary>
    Public Function GetDataLoggerSampleID(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As String
        If targetRow.Table.DataSet.Tables.Contains("dt_sample") Then
            Dim foundRow As DataRow = FindDataLoggerSampleRow(eddRow, targetRow.Table.DataSet.Tables("dt_sample"))
            If foundRow IsNot Nothing Then
                Return foundRow("sample_id")
            Else
                Return Nothing
            End If
        End If
        Return Nothing
    End Function
    ''' <summary>
    ''' Returns the dt_sample row that matches the EDD row's sys_loc_code, Date and, when present,
    ''' depth. The result is kept in the Static foundRow alongside _lastDataLoggerSampleDataRow, so
    ''' repeated calls for the same EDD row, such as one per mapped field, search only once. The
    ''' cache is keyed on the row reference alone, so the sampleTable argument is not consulted on a
    ''' repeat call.
    ''' </summary>
    Private Function FindDataLoggerSampleRow(ByVal eddRow As DataRow, ByVal sampleTable As DataTable) As DataRow
        Static foundRow As DataRow = Nothing

        ' This compares references, so a different DataRow object starts a fresh search even when
        ' its values are identical to the last one.
        If _lastDataLoggerSampleDataRow IsNot eddRow Then
            _lastDataLoggerSampleDataRow = eddRow
            ' Cleared before searching so that a missing or unparsable date returns Nothing
            ' instead of the previous row's match.
            foundRow = Nothing
            Dim eddDateTime As DateTime = Nothing
            If Not eddRow.IsNull("Date") Then
                If DateTime.TryParse(eddRow("Date").ToString, eddDateTime) Then

                    ' Check for the easy way out
                    Dim eddDepth As Double
                    ' With a numeric depth, the filter covers location, start_depth and the whole
                    ' calendar day. For a row at 14:30, the window runs from that day's midnight
                    ' up to, but not including, the next midnight, with both bounds written in
                    ' short-date form.
                    If Not eddRow.IsNull("depth") AndAlso Double.TryParse(eddRow("depth").ToString, eddDepth) Then
                        Const searchString As String = "sys_loc_code = '{0}' and start_depth= {1} and sample_date >= #{2}# and sample_date < #{3}#"
                        Dim queryString As String = String.Format(searchString, eddRow("sys_loc_code"), eddDepth, eddDateTime.ToString("d"), eddDateTime.AddDays(1).ToString("d"))

                        Dim rows As DataRow() = sampleTable.Select(queryString, "sample_date")
                        ' A single candidate is taken as it is, and several candidates are
                        ' narrowed by time in DateSearch using the same depth filter. No
                        ' candidates leaves foundRow as Nothing, and there is no fallback to the
                        ' depth-free search.
                        If rows.Length = 1 Then
                            foundRow = rows(0)
                        ElseIf rows.Length > 1 Then
                            foundRow = DateSearch(sampleTable, queryString, eddDateTime)
                        End If
                    Else
                        ' Remove depth criteria
                        Dim searchString As String = String.Format("sys_loc_code = '{0}'", eddRow("sys_loc_code"))
                        ' Without a usable depth, DateSearch works from location alone, so samples
                        ' at every depth for that location compete on time.
                        foundRow = DateSearch(sampleTable, searchString, eddDateTime)
                    End If
                End If
            End If
        End If

        Return foundRow
    End Function

    ''' <summary>
    ''' Picks the sample closest in time on the same day, in this order: first an exact match on the
    ''' "g" text, then the earliest sample from testDateTime up to the next midnight, then the
    ''' latest sample after midnight and up to testDateTime. Example: for 10:15 with samples at
    ''' 08:00 and 13:00 that day, there is no exact match, so the forward window returns 13:00 and
    ''' it wins. If only 08:00 exists, the backward window supplies it.
    ''' </summary>
    Private Function DateSearch(ByVal sampleTable As DataTable, ByVal defaultSearchString As String, ByVal testDateTime As DateTime) As DataRow
        Dim foundRow As DataRow = Nothing
        ' The "g" format is short date plus short time with no seconds, so a time of 10:15:40 is
        ' written as 10:15.
        Dim searchString As String = String.Format("{0} and sample_date = '#{1}#' ", defaultSearchString, testDateTime.ToString("g"))
        Dim rows As DataRow() = sampleTable.Select(searchString, "sample_date")
        If rows.Length > 0 Then
            foundRow = rows(0)
        Else
            ' Rows are sorted ascending by sample_date, so rows(0) here is the earliest sample at
            ' or after testDateTime.
            searchString = String.Format("{0} and sample_date >= '#{1}#' and sample_date < '#{2}#'", defaultSearchString, testDateTime.ToString("g"), testDateTime.AddDays(1).ToString("d"))
            rows = sampleTable.Select(searchString, "sample_date")
            If rows.Length > 0 Then foundRow = rows(0)
            ' This query runs even when the forward search succeeded, but its result is used only
            ' when foundRow is still Nothing. Because rows are ascending, the last row is the
            ' latest earlier sample. A sample at exactly midnight falls outside this window.
            searchString = String.Format("{0} and sample_date <= '#{1}#' and sample_date > '#{2}#'", defaultSearchString, testDateTime.ToString("g"), testDateTime.ToString("d"))
            rows = sampleTable.Select(searchString, "sample_date")
            If rows.Length > 0 AndAlso foundRow Is Nothing Then foundRow = rows(rows.Length - 1)
        End If

        Return foundRow
    End Function

    ''' <summary>
    ''' Returns the test_id of the first dt_test row whose sample_id is this row's resolved sample
    ''' and whose analysis_date equals the raw Date cell text, not the parsed DateTime. Returns
    ''' Nothing when no sample is resolved or no test matches. dt_test is read without the Contains
    ''' check used for dt_sample.
    ''' </summary>
    Public Function GetDataLoggerTestId(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As String
        Dim testid As String = Nothing
        Dim sampleID As String = GetDataLoggerSampleID(eddRow, targetRow)
        If Not String.IsNullOrEmpty(sampleID) Then
            Dim rows As DataRow() = targetRow.Table.DataSet.Tables("dt_test").Select(String.Format("sample_id = '{0}' and analysis_date = '{1}'", sampleID, eddRow("date").ToString))
            If rows.Length > 0 Then testid = rows(0)("test_id")
        End If
        Return testid
    End Function

    ''' <summary>
    ''' fieldNumber is 1-based: the value comes from column fieldNumber - 1 of the casrn header row.
    ''' That value is passed through GetTestCasRN with the EDD table's name as the remap code.
    ''' Returns Nothing when the table has no casrn header row.
    ''' </summary>
    Public Function GetCasrn(ByVal eddRow As DataRow, ByVal targetRow As DataRow, ByVal fieldNumber As Integer) As String
        Dim casrn As String = Nothing
        ' Scans the whole EDD table, data rows included, and stops at the first header row found,
        ' so a later casrn row is never used.
        For Each row As DataRow In eddRow.Table.Rows
            ' The cell is lowercased before comparing, so "CASRN" and "casrn" both match after the
            ' first character of CommentIndicator.
            If row(0).ToString.ToLower.StartsWith(CommentIndicator(0).ToString & "casrn") Then
                casrn = GetTestCasRN(targetRow.Table.DataSet, eddRow.Table.TableName, row(fieldNumber - 1).ToString)
                Exit For
            End If
        Next
        Return casrn
    End Function
    ''' <summary>
    ''' Get the CASRN of a TEST from Remap Code to be used during EDP Batch Processing. 
    ''' </summary>
    Public Function GetTestCasRN(ByVal targetDataset As DataSet, ByVal remapCode As String, ByVal casRnSearch As String) As String
        ' Starts from the input value, so the code comes back unchanged when there is no remap
        ' table, no matching entry, or an empty or null internal value.
        Dim returnValue As String = casRnSearch
        If targetDataset.Tables.Contains("rt_remap_detail") Then
            ' A match needs all three: the remap code, the field name "cas_rn" and the external
            ' value. Only the first matching row is consulted.
            Dim values As DataRow() = targetDataset.Tables("rt_remap_detail").Select(String.Format("remap_code = '{0}' and external_field = 'cas_rn' and external_value = '{1}'", remapCode, casRnSearch))
            If values.Length > 0 AndAlso Not values(0).IsNull("internal_value") Then
                Dim internal_value As String = values(0)("internal_value").ToString
                If Not String.IsNullOrEmpty(internal_value) Then
                    returnValue = internal_value
                End If
            End If
        End If
        Return returnValue
    End Function

    ''' <summary>
    ''' Uses the same header-row scan as GetCasrn, but looks for the row starting with the indicator
    ''' and "unit", and returns the raw cell text with no remapping. Returns Nothing when no unit
    ''' header row exists.
    ''' </summary>
    Public Function GetUnit(ByVal eddRow As DataRow, ByVal targetRow As DataRow, ByVal fieldNumber As Integer) As String
        Dim unit As String = Nothing
        For Each row As DataRow In eddRow.Table.Rows
            If row(0).ToString.ToLower.StartsWith(CommentIndicator(0).ToString & "unit") Then
                unit = row(fieldNumber - 1).ToString
                Exit For
            End If
        Next
        Return unit
    End Function

#Region "GetCasrnFieldX"
    ''' <summary>
    ''' Each data field maps to a fixed 1-based header column. field1 through field15 use columns 4
    ''' through 18, so field1 reads index 3, while field16 uses column 22, which is index 21.
    ''' </summary>
    Public Function GetCasrnField1(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As String
        Return GetCasrn(eddRow, targetRow, 4)
    End Function
    Public Function GetUnitField1(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As String
        Return GetUnit(eddRow, targetRow, 4)
    End Function
    ''' <summary>
    ''' Returns the cell's own value rather than the parsed Double, and only when that value parses
    ''' as a number. Text such as "ND" or a DBNull cell gives Nothing. _tempParseDouble only
    ''' receives the parse result, which is discarded. The other GetNumericField methods follow the
    ''' same rule for their columns.
    ''' </summary>
    Public Function GetNumericField1(eddRow As DataRow, targetRow As DataRow) As String
        If Not eddRow.IsNull("field1") AndAlso Double.TryParse(eddRow("field1").ToString, _tempParseDouble) Then Return eddRow("field1")
        Return Nothing
    End Function
    Public Function GetCasrnField2(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As String
        Return GetCasrn(eddRow, targetRow, 5)
    End Function
    Public Function GetUnitField2(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As String
        Return GetUnit(eddRow, targetRow, 5)
    End Function
    Public Function GetNumericField2(eddRow As DataRow, targetRow As DataRow) As String
        If Not eddRow.IsNull("field2") AndAlso Double.TryParse(eddRow("field2").ToString, _tempParseDouble) Then Return eddRow("field2")
        Return Nothing
    End Function
    Public Function GetCasrnField3(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As String
        Return GetCasrn(eddRow, targetRow, 6)
    End Function
    Public Function GetUnitField3(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As String
        Return GetUnit(eddRow, targetRow, 6)
    End Function
    Public Function GetNumericField3(eddRow As DataRow, targetRow As DataRow) As String
        If Not eddRow.IsNull("field3") AndAlso Double.TryParse(eddRow("field3").ToString, _tempParseDouble) Then Return eddRow("field3")
        Return Nothing
    End Function
    Public Function GetCasrnField4(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As String
        Return GetCasrn(eddRow, targetRow, 7)
    End Function
    Public Function GetUnitField4(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As String
        Return GetUnit(eddRow, targetRow, 7)
    End Function
    Public Function GetNumericField4(eddRow As DataRow, targetRow As DataRow) As String
        If Not eddRow.IsNull("field4") AndAlso Double.TryParse(eddRow("field4").ToString, _tempParseDouble) Then Return eddRow("field4")
        Return Nothing
    End Function
    Public Function GetCasrnField5(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As String
        Return GetCasrn(eddRow, targetRow, 8)
    End Function
    Public Function GetUnitField5(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As String
        Return GetUnit(eddRow, targetRow, 8)
    End Function
    Public Function GetNumericField5(eddRow As DataRow, targetRow As DataRow) As String
        If Not eddRow.IsNull("field5") AndAlso Double.TryParse(eddRow("field5").ToString, _tempParseDouble) Then Return eddRow("field5")
        Return Nothing
    End Function
    Public Function GetCasrnField6(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As String
        Return GetCasrn(eddRow, targetRow, 9)
    End Function
    Public Function GetUnitField6(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As String
        Return GetUnit(eddRow, targetRow, 9)
    End Function
    Public Function GetNumericField6(eddRow As DataRow, targetRow As DataRow) As String
        If Not eddRow.IsNull("field6") AndAlso Double.TryParse(eddRow("field6").ToString, _tempParseDouble) Then Return eddRow("field6")
        Return Nothing
    End Function
    Public Function GetCasrnField7(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As String
        Return GetCasrn(eddRow, targetRow, 10)
    End Function
    Public Function GetUnitField7(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As String
        Return GetUnit(eddRow, targetRow, 10)
    End Function
    Public Function GetNumericField7(eddRow As DataRow, targetRow As DataRow) As String
        If Not eddRow.IsNull("field7") AndAlso Double.TryParse(eddRow("field7").ToString, _tempParseDouble) Then Return eddRow("field7")
        Return Nothing
    End Function
    Public Function GetCasrnField8(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As String
        Return GetCasrn(eddRow, targetRow, 11)
    End Function
    Public Function GetUnitField8(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As String
        Return GetUnit(eddRow, targetRow, 11)
    End Function
    Public Function GetNumericField8(eddRow As DataRow, targetRow As DataRow) As String
        If Not eddRow.IsNull("field8") AndAlso Double.TryParse(eddRow("field8").ToString, _tempParseDouble) Then Return eddRow("field8")
        Return Nothing
    End Function
    Public Function GetCasrnField9(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As String
        Return GetCasrn(eddRow, targetRow, 12)
    End Function
    Public Function GetUnitField9(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As String
        Return GetUnit(eddRow, targetRow, 12)
    End Function
    Public Function GetNumericField9(eddRow As DataRow, targetRow As DataRow) As String
        If Not eddRow.IsNull("field9") AndAlso Double.TryParse(eddRow("field9").ToString, _tempParseDouble) Then Return eddRow("field9")
        Return Nothing
    End Function
    Public Function GetCasrnField10(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As String
        Return GetCasrn(eddRow, targetRow, 13)
    End Function
    Public Function GetUnitField10(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As String
        Return GetUnit(eddRow, targetRow, 13)
    End Function
    Public Function GetNumericField10(eddRow As DataRow, targetRow As DataRow) As String
        If Not eddRow.IsNull("field10") AndAlso Double.TryParse(eddRow("field10").ToString, _tempParseDouble) Then Return eddRow("field10")
        Return Nothing
    End Function
    Public Function GetCasrnField11(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As String
        Return GetCasrn(eddRow, targetRow, 14)
    End Function
    Public Function GetUnitField11(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As String
        Return GetUnit(eddRow, targetRow, 14)
    End Function
    Public Function GetNumericField11(eddRow As DataRow, targetRow As DataRow) As String
        If Not eddRow.IsNull("field11") AndAlso Double.TryParse(eddRow("field11").ToString, _tempParseDouble) Then Return eddRow("field11")
        Return Nothing
    End Function
    Public Function GetCasrnField12(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As String
        Return GetCasrn(eddRow, targetRow, 15)
    End Function
    Public Function GetUnitField12(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As String
        Return GetUnit(eddRow, targetRow, 15)
    End Function
    Public Function GetNumericField12(eddRow As DataRow, targetRow As DataRow) As String
        If Not eddRow.IsNull("field12") AndAlso Double.TryParse(eddRow("field12").ToString, _tempParseDouble) Then Return eddRow("field12")
        Return Nothing
    End Function
    Public Function GetCasrnField13(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As String
        Return GetCasrn(eddRow, targetRow, 16)
    End Function
    Public Function GetUnitField13(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As String
        Return GetUnit(eddRow, targetRow, 16)
    End Function
    Public Function GetNumericField13(eddRow As DataRow, targetRow As DataRow) As String
        If Not eddRow.IsNull("field13") AndAlso Double.TryParse(eddRow("field13").ToString, _tempParseDouble) Then Return eddRow("field13")
        Return Nothing
    End Function
    Public Function GetCasrnField14(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As String
        Return GetCasrn(eddRow, targetRow, 17)
    End Function
    Public Function GetUnitField14(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As String
        Return GetUnit(eddRow, targetRow, 17)
    End Function
    Public Function GetNumericField14(eddRow As DataRow, targetRow As DataRow) As String
        If Not eddRow.IsNull("field14") AndAlso Double.TryParse(eddRow("field14").ToString, _tempParseDouble) Then Return eddRow("field14")
        Return Nothing
    End Function
    Public Function GetCasrnField15(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As String
        Return GetCasrn(eddRow, targetRow, 18)
    End Function
    Public Function GetUnitField15(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As String
        Return GetUnit(eddRow, targetRow, 18)
    End Function
    Public Function GetNumericField15(eddRow As DataRow, targetRow As DataRow) As String
        If Not eddRow.IsNull("field15") AndAlso Double.TryParse(eddRow("field15").ToString, _tempParseDouble) Then Return eddRow("field15")
        Return Nothing
    End Function
    ''' <summary>
    ''' Unlike the run above, this number jumps from 18 to 22. A change to the header column layout
    ''' needs this value and the one in GetUnitField16 updated together.
    ''' </summary>
    Public Function GetCasrnField16(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As String
        Return GetCasrn(eddRow, targetRow, 22)
    End Function
    Public Function GetUnitField16(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As String
        Return GetUnit(eddRow, targetRow, 22)
    End Function
    Public Function GetNumericField16(eddRow As DataRow, targetRow As DataRow) As String
        If Not eddRow.IsNull("field16") AndAlso Double.TryParse(eddRow("field16").ToString, _tempParseDouble) Then Return eddRow("field16")
        Return Nothing
    End Function
#End Region

    ''' <summary>
    ''' Validation pass run after a data-logger table loads. Each non-empty field column of the unit
    ''' header row must exist in rt_unit, and each one in the casrn header row must exist in
    ''' rt_analyte after remapping; failing columns are remembered. Each data row must match a
    ''' FieldSample_v1 sample by location, optional depth and calendar day. Unmatched rows get
    ''' SampleDataNotFound, and matched rows get a copy of each remembered column error. The lists
    ''' fill during this same loop, so only data rows that come after the header rows receive those
    ''' column errors.
    ''' </summary>
    Private Sub DataLoggerDataLoaded(ByVal eddTable As EddTable)
        ' Holds location/date/depth keys already matched to a sample. Only matches are stored, so
        ' an unmatched key is queried again for every row that has it.
        Dim sampleds As New List(Of String)
        Dim date1 As String
        Dim eddDateTime As DateTime = Nothing
        Dim sampleTableDateTime As DateTime = Nothing
        Dim locdepth As Boolean = False
        Dim depth As Double
        Dim hasdepth As Boolean = False
        ' Samples are looked up in the format definition's FieldSample_v1 table here, not in the
        ' target dataset's dt_sample used by FindDataLoggerSampleRow.
        Dim sampleTable As DataTable = Efd.Tables("FieldSample_v1")
        Dim invalidUnitColumns As New List(Of Integer)
        Dim invalidCasRnColumns As New List(Of Integer)

        For Each row As DataRow In eddTable.Rows
            If eddTable.IsCommentRow(row) Then
                If row(0).ToString.ToLower.StartsWith(CommentIndicator(0).ToString & "unit") Then
                    ' Check for valid unit codes
                    For coli = 0 To eddTable.Columns.Count - 1
                        Dim currentColumn As DataColumn = row.Table.Columns(coli)
                        ' Quotes are doubled so that a unit code containing an apostrophe does not
                        ' break the Select filter.
                        If currentColumn.ColumnName.ToLower.StartsWith("field") AndAlso Not String.IsNullOrEmpty(row(coli).ToString) _
                            AndAlso Me.Efd.package.Tables("rt_unit").Select(String.Format("unit_code = '{0}'", row(coli).ToString.Replace("'", "''"))).Count() = 0 Then
                            ' Stores the column index so the same unit error can be repeated on
                            ' each matched data row below.
                            invalidUnitColumns.Add(coli)
                            AddError(row, eddTable.Columns(coli), EddErrors.UnitNotFound)
                        End If
                    Next
                ElseIf row(0).ToString.ToLower.StartsWith(CommentIndicator(0).ToString & "casrn") Then
                    ' Check for valid analytes
                    For coli = 0 To eddTable.Columns.Count - 1
                        Dim currentColumn As DataColumn = row.Table.Columns(coli)
                        If currentColumn.ColumnName.ToLower.StartsWith("field") AndAlso Not String.IsNullOrEmpty(row(coli).ToString) Then
                            ' The code is remapped with the table name first, so a remapped code
                            ' is judged by its internal value and an unmapped code by itself.
                            Dim myResult = GetTestCasRN(Me.Efd.package, eddTable.TableName, row(coli).ToString)
                            If Me.Efd.package.Tables("rt_analyte").Select(String.Format("cas_rn = '{0}'", myResult)).Count() = 0 Then
                                invalidCasRnColumns.Add(coli)
                                AddError(row, eddTable.Columns(coli), EddErrors.TestCasRnNotFound)
                            End If
                        End If
                    Next
                End If
            ElseIf Not eddTable.IsCommentRow(row) Then
                ' Reset for each row so that a previous row's match cannot carry over when this
                ' row's Date is missing or unparsable.
                locdepth = False
                If Not row.IsNull("Date") Then
                    If DateTime.TryParse(row("Date").ToString, eddDateTime) Then

                        ' A missing or non-numeric depth gives False, and the key and the query
                        ' then ignore depth altogether.
                        hasdepth = Not row.IsNull("depth") AndAlso Double.TryParse(row("depth").ToString, depth)

                        'Look at the sampleds to find matches
                        date1 = row("sys_loc_code") + "_" + eddDateTime.ToShortDateString
                        ' Example: location MW-1 at depth 2.5 gives "MW-1_<short date>_2.5", and
                        ' without a depth it gives "MW-1_<short date>". The same location and day
                        ' at different depths are therefore cached separately.
                        If hasdepth Then
                            date1 = date1 & "_" & depth.ToString()
                        End If
                        If sampleds.Contains(date1) Then
                            locdepth = True
                        Else
                            locdepth = False
                            Dim searchString As String = String.Format("sys_loc_code = '{0}'", row("sys_loc_code").ToString.Replace("'", "''"))
                            If hasdepth Then
                                ' Depth goes into the filter as quoted text against start_depth,
                                ' unlike the unquoted number used in FindDataLoggerSampleRow.
                                searchString = String.Format("{0} and start_depth = '{1}'", searchString, depth.ToString())
                            End If
                            Dim foundrows As DataRow() = sampleTable.Select(searchString)
                            For Each foundRow As DataRow In foundrows
                                If Not foundRow.IsNull("sample_date") AndAlso DateTime.TryParse(foundRow("sample_date").ToString(), sampleTableDateTime) Then
                                    ' Only the calendar day is compared here, not the time, and
                                    ' the first sample found on that day settles the match.
                                    If sampleTableDateTime.Date.Equals(eddDateTime.Date) Then
                                        sampleds.Add(date1)
                                        locdepth = True
                                        Exit For
                                    End If
                                End If
                            Next
                        End If
                    End If
                End If

                ' Rows with no parsable Date also end up here, because locdepth stays False for
                ' them.
                If Not locdepth Then
                    AddError(row, EddErrors.SampleDataNotFound)
                Else
                    ' Check for invalid analytes
                    If invalidCasRnColumns.Count > 0 Then
                        For Each iCasRn As Integer In invalidCasRnColumns
                            AddError(row, row.Table.Columns(iCasRn), EddErrors.TestCasRnNotFound)
                        Next
                    End If
                    ' Check for invalid units
                    If invalidUnitColumns.Count > 0 Then
                        For Each iUnit As Integer In invalidUnitColumns
                            AddError(row, row.Table.Columns(iUnit), EddErrors.UnitNotFound)
                        Next
                    End If
                End If
            End If
        Next
    End Sub
#End Region

    ''' <summary>
    ''' Returns False outside EDGE. Otherwise it returns what ExcelFile.LoadWorkbook reports for the
    ''' file.
    ''' </summary>
    Private Function LoadGenericLiveData(ByVal filename As String, ByVal efd As EddFormatDefinition) As Boolean
        'May need to search in EDD file.
        LoadGenericLiveData = False
        If IsEdge Then
            Dim tabs As List(Of ITabForm) = SyreRa.EDGE.Forms.Main.GetInstance.GetTabs
            ' Tab lookup is by name, and FirstOrDefault gives Nothing when no open tab has the
            ' live-logger table's name.
            Dim tabform As ITabForm = tabs.FirstOrDefault(Function(x) x.Name = TABLE_LIVE_LOGGER_DATA)
            If tabform IsNot Nothing Then
                Dim args As New SyreRa.EDGE.EventArgsEdd
                args.Edd = efd
                args.Rvf = efd.Package
            End If
            LoadGenericLiveData = ExcelFile.LoadWorkbook(filename, efd)
        End If
    End Function

    ''' <summary>
    ''' Imports a TOA5 file into the live-logger table, with the live-logger tab's before-open and
    ''' after-open handlers called around it when that tab is present. Returns False outside EDGE
    ''' and otherwise the import's result.
    ''' </summary>
    Private Function LoadTOA5(ByVal filename As String, ByVal efd As EddFormatDefinition) As Boolean
        'May need to search in EDD file.
        LoadTOA5 = False
        If IsEdge Then
            Dim tabs As List(Of ITabForm) = SyreRa.EDGE.Forms.Main.GetInstance.GetTabs
            Dim tabform As ITabForm = tabs.FirstOrDefault(Function(x) x.Name = TABLE_LIVE_LOGGER_DATA)
            Dim args As SyreRa.EDGE.EventArgsEdd
            ' args is assigned only inside this block, and the after-open call below uses the same
            ' tabform check, so that call never receives an unassigned args.
            If tabform IsNot Nothing Then
                args = New SyreRa.EDGE.EventArgsEdd()
                args.Edd = efd
                args.Rvf = efd.Package
                tabform.Handler_BeforeEddOpen(Me, args)
            End If

            LoadTOA5 = SyreRa.EDGE.Extra.DataLoggers.Import.ImportTOA5(filename, efd, TABLE_LIVE_LOGGER_DATA)

            ' Runs once the import returns, whether it returned True or False, and passes the same
            ' args object the before-open handler received.
            If tabform IsNot Nothing Then tabform.Handler_AfterEddOpen(Me, args)
        End If
    End Function

    ''' <summary>
    ''' Follows the same before-open, import and after-open sequence as LoadTOA5, but uses the
    ''' TABLE_SOLINST_GOLDLEVEL tab and table and the ImportSolinstlogger import.
    ''' </summary>
    Private Function LoadSolinst_GoldLevel(ByVal filename As String, ByVal efd As EddFormatDefinition) As Boolean
        'May need to search in EDD file.
        LoadSolinst_GoldLevel = False
        If IsEdge Then
            Dim tabs As List(Of ITabForm) = SyreRa.EDGE.Forms.Main.GetInstance.GetTabs
            Dim tabform As ITabForm = tabs.FirstOrDefault(Function(x) x.Name = TABLE_SOLINST_GOLDLEVEL)
            Dim args As SyreRa.EDGE.EventArgsEdd
            If tabform IsNot Nothing Then
                args = New SyreRa.EDGE.EventArgsEdd()
                args.Edd = efd
                args.Rvf = efd.Package
                tabform.Handler_BeforeEddOpen(Me, args)
            End If

            LoadSolinst_GoldLevel = SyreRa.EDGE.Extra.DataLoggers.Import.ImportSolinstlogger(filename, efd, TABLE_SOLINST_GOLDLEVEL)

            ' Guarded by the same tabform check as the before-open call, so both handlers run or
            ' neither does.
            If tabform IsNot Nothing Then tabform.Handler_AfterEddOpen(Me, args)
        End If
    End Function

#Region "Table-specific constants"
#End Region


End Class
