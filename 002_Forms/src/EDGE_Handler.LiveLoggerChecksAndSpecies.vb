' Validates live data logger imports and species sample rows for this partial handler class. The
' per-field predicates decide whether a live series column from field17 to field30 holds a named
' series. They also split each series into numeric or "remark" readings, using the helpers
' GetLiveSeriesName and GetLiveSeriesUnit. After a logger table loads, a two-pass scan reads its
' comment-row directives into flags and index lists, then applies the resulting errors to each
' data row. Column-change handlers re-check species cross-field rules after each cell edit, adding
' or removing one error at a time.
Imports SyreRa.Common
Imports SyreRa.Common.Data
Imports SyreRa.Common.Exceptions
Imports SyreRa.Common.ExtensionMethods
Imports SyreRa.Common.IO
Imports SyreRa.Common.Security
Imports SyreRa.EDP
Imports SyreRa.EDP.EddErrors
Imports System.Data.OleDb

Partial Public Class EDGE_Handler
    Inherits EddCustomHandler

    ' - member variables

#Region "live data series functions"

    ''' <summary>
    ''' A series counts as numeric when its unit, as returned by GetLiveSeriesUnit, is anything
    ''' other than "remark", compared case-insensitively. For a present series, the Numeric and
    ''' Remark variants are therefore mutually exclusive. For example, a unit of "Remark" makes the
    ''' Remark variant true and this one false.
    ''' </summary>
    Public Function IsLiveField16DataNumeric(eddRow As DataRow, targetRow As DataRow) As Boolean
        Return IsLiveField16Data(eddRow, targetRow) AndAlso String.Compare(GetLiveSeriesUnit(eddRow, "field16").ToString, "remark", True) <> 0
    End Function
    ''' <summary>
    ''' A true result here needs the same presence test as the numeric variant plus a unit equal to
    ''' "remark" in any letter case.
    ''' </summary>
    Public Function IsLiveField16DataRemark(eddRow As DataRow, targetRow As DataRow) As Boolean
        Return IsLiveField16Data(eddRow, targetRow) AndAlso String.Compare(GetLiveSeriesUnit(eddRow, "field16").ToString, "remark", True) = 0
    End Function

    ''' <summary>
    ''' A series is present only when the raw cell is not DBNull and GetLiveSeriesName yields a
    ''' non-empty name. CStr of Nothing gives Nothing, which IsNullOrEmpty treats as absent.
    ''' </summary>
    Public Function IsLiveField17Data(eddRow As DataRow, targetRow As DataRow) As Boolean
        Return Not eddRow.IsNull("field17") AndAlso Not String.IsNullOrEmpty(CStr(GetLiveSeriesName(eddRow, "field17")))
    End Function
    ''' <summary>
    ''' This method and the Remark variant call the presence test first, so GetLiveSeriesUnit is
    ''' only reached once field17 is non-null and named.
    ''' </summary>
    Public Function IsLiveField17DataNumeric(eddRow As DataRow, targetRow As DataRow) As Boolean
        Return IsLiveField17Data(eddRow, targetRow) AndAlso String.Compare(GetLiveSeriesUnit(eddRow, "field17").ToString, "remark", True) <> 0
    End Function
    Public Function IsLiveField17DataRemark(eddRow As DataRow, targetRow As DataRow) As Boolean
        Return IsLiveField17Data(eddRow, targetRow) AndAlso String.Compare(GetLiveSeriesUnit(eddRow, "field17").ToString, "remark", True) = 0
    End Function

    ''' <summary>
    ''' Fields 18 through 30 repeat the same trio of presence, numeric and remark tests, changing
    ''' only the column name passed to the helpers.
    ''' </summary>
    Public Function IsLiveField18Data(eddRow As DataRow, targetRow As DataRow) As Boolean
        Return Not eddRow.IsNull("field18") AndAlso Not String.IsNullOrEmpty(CStr(GetLiveSeriesName(eddRow, "field18")))
    End Function
    Public Function IsLiveField18DataNumeric(eddRow As DataRow, targetRow As DataRow) As Boolean
        Return IsLiveField18Data(eddRow, targetRow) AndAlso String.Compare(GetLiveSeriesUnit(eddRow, "field18").ToString, "remark", True) <> 0
    End Function
    Public Function IsLiveField18DataRemark(eddRow As DataRow, targetRow As DataRow) As Boolean
        Return IsLiveField18Data(eddRow, targetRow) AndAlso String.Compare(GetLiveSeriesUnit(eddRow, "field18").ToString, "remark", True) = 0
    End Function

    Public Function IsLiveField19Data(eddRow As DataRow, targetRow As DataRow) As Boolean
        Return Not eddRow.IsNull("field19") AndAlso Not String.IsNullOrEmpty(CStr(GetLiveSeriesName(eddRow, "field19")))
    End Function
    Public Function IsLiveField19DataNumeric(eddRow As DataRow, targetRow As DataRow) As Boolean
        Return IsLiveField19Data(eddRow, targetRow) AndAlso String.Compare(GetLiveSeriesUnit(eddRow, "field19").ToString, "remark", True) <> 0
    End Function
    Public Function IsLiveField19DataRemark(eddRow As DataRow, targetRow As DataRow) As Boolean
        Return IsLiveField19Data(eddRow, targetRow) AndAlso String.Compare(GetLiveSeriesUnit(eddRow, "field19").ToString, "remark", True) = 0
    End Function

    Public Function IsLiveField20Data(eddRow As DataRow, targetRow As DataRow) As Boolean
        Return Not eddRow.IsNull("field20") AndAlso Not String.IsNullOrEmpty(CStr(GetLiveSeriesName(eddRow, "field20")))
    End Function
    Public Function IsLiveField20DataNumeric(eddRow As DataRow, targetRow As DataRow) As Boolean
        Return IsLiveField20Data(eddRow, targetRow) AndAlso String.Compare(GetLiveSeriesUnit(eddRow, "field20").ToString, "remark", True) <> 0
    End Function
    Public Function IsLiveField20DataRemark(eddRow As DataRow, targetRow As DataRow) As Boolean
        Return IsLiveField20Data(eddRow, targetRow) AndAlso String.Compare(GetLiveSeriesUnit(eddRow, "field20").ToString, "remark", True) = 0
    End Function

    Public Function IsLiveField21Data(eddRow As DataRow, targetRow As DataRow) As Boolean
        Return Not eddRow.IsNull("field21") AndAlso Not String.IsNullOrEmpty(CStr(GetLiveSeriesName(eddRow, "field21")))
    End Function
    Public Function IsLiveField21DataNumeric(eddRow As DataRow, targetRow As DataRow) As Boolean
        Return IsLiveField21Data(eddRow, targetRow) AndAlso String.Compare(GetLiveSeriesUnit(eddRow, "field21").ToString, "remark", True) <> 0
    End Function
    Public Function IsLiveField21DataRemark(eddRow As DataRow, targetRow As DataRow) As Boolean
        Return IsLiveField21Data(eddRow, targetRow) AndAlso String.Compare(GetLiveSeriesUnit(eddRow, "field21").ToString, "remark", True) = 0
    End Function

    Public Function IsLiveField22Data(eddRow As DataRow, targetRow As DataRow) As Boolean
        Return Not eddRow.IsNull("field22") AndAlso Not String.IsNullOrEmpty(CStr(GetLiveSeriesName(eddRow, "field22")))
    End Function
    Public Function IsLiveField22DataNumeric(eddRow As DataRow, targetRow As DataRow) As Boolean
        Return IsLiveField22Data(eddRow, targetRow) AndAlso String.Compare(GetLiveSeriesUnit(eddRow, "field22").ToString, "remark", True) <> 0
    End Function
    Public Function IsLiveField22DataRemark(eddRow As DataRow, targetRow As DataRow) As Boolean
        Return IsLiveField22Data(eddRow, targetRow) AndAlso String.Compare(GetLiveSeriesUnit(eddRow, "field22").ToString, "remark", True) = 0
    End Function

    Public Function IsLiveField23Data(eddRow As DataRow, targetRow As DataRow) As Boolean
        Return Not eddRow.IsNull("field23") AndAlso Not String.IsNullOrEmpty(CStr(GetLiveSeriesName(eddRow, "field23")))
    End Function
    Public Function IsLiveField23DataNumeric(eddRow As DataRow, targetRow As DataRow) As Boolean
        Return IsLiveField23Data(eddRow, targetRow) AndAlso String.Compare(GetLiveSeriesUnit(eddRow, "field23").ToString, "remark", True) <> 0
    End Function
    Public Function IsLiveField23DataRemark(eddRow As DataRow, targetRow As DataRow) As Boolean
        Return IsLiveField23Data(eddRow, targetRow) AndAlso String.Compare(GetLiveSeriesUnit(eddRow, "field23").ToString, "remark", True) = 0
    End Function

    ''' <summary>
    ''' The ToString on the unit result throws if GetLiveSeriesUnit returns Nothing for a present
    ''' series, so the unit helper must return an object.
    ''' </summary>
    Public Function IsLiveField24Data(eddRow As DataRow, targetRow As DataRow) As Boolean
        Return Not eddRow.IsNull("field24") AndAlso Not String.IsNullOrEmpty(CStr(GetLiveSeriesName(eddRow, "field24")))
    End Function
    Public Function IsLiveField24DataNumeric(eddRow As DataRow, targetRow As DataRow) As Boolean
        Return IsLiveField24Data(eddRow, targetRow) AndAlso String.Compare(GetLiveSeriesUnit(eddRow, "field24").ToString, "remark", True) <> 0
    End Function
    Public Function IsLiveField24DataRemark(eddRow As DataRow, targetRow As DataRow) As Boolean
        Return IsLiveField24Data(eddRow, targetRow) AndAlso String.Compare(GetLiveSeriesUnit(eddRow, "field24").ToString, "remark", True) = 0
    End Function

    Public Function IsLiveField25Data(eddRow As DataRow, targetRow As DataRow) As Boolean
        Return Not eddRow.IsNull("field25") AndAlso Not String.IsNullOrEmpty(CStr(GetLiveSeriesName(eddRow, "field25")))
    End Function
    Public Function IsLiveField25DataNumeric(eddRow As DataRow, targetRow As DataRow) As Boolean
        Return IsLiveField25Data(eddRow, targetRow) AndAlso String.Compare(GetLiveSeriesUnit(eddRow, "field25").ToString, "remark", True) <> 0
    End Function
    Public Function IsLiveField25DataRemark(eddRow As DataRow, targetRow As DataRow) As Boolean
        Return IsLiveField25Data(eddRow, targetRow) AndAlso String.Compare(GetLiveSeriesUnit(eddRow, "field25").ToString, "remark", True) = 0
    End Function

    Public Function IsLiveField26Data(eddRow As DataRow, targetRow As DataRow) As Boolean
        Return Not eddRow.IsNull("field26") AndAlso Not String.IsNullOrEmpty(CStr(GetLiveSeriesName(eddRow, "field26")))
    End Function
    Public Function IsLiveField26DataNumeric(eddRow As DataRow, targetRow As DataRow) As Boolean
        Return IsLiveField26Data(eddRow, targetRow) AndAlso String.Compare(GetLiveSeriesUnit(eddRow, "field26").ToString, "remark", True) <> 0
    End Function
    Public Function IsLiveField26DataRemark(eddRow As DataRow, targetRow As DataRow) As Boolean
        Return IsLiveField26Data(eddRow, targetRow) AndAlso String.Compare(GetLiveSeriesUnit(eddRow, "field26").ToString, "remark", True) = 0
    End Function

    Public Function IsLiveField27Data(eddRow As DataRow, targetRow As DataRow) As Boolean
        Return Not eddRow.IsNull("field27") AndAlso Not String.IsNullOrEmpty(CStr(GetLiveSeriesName(eddRow, "field27")))
    End Function
    Public Function IsLiveField27DataNumeric(eddRow As DataRow, targetRow As DataRow) As Boolean
        Return IsLiveField27Data(eddRow, targetRow) AndAlso String.Compare(GetLiveSeriesUnit(eddRow, "field27").ToString, "remark", True) <> 0
    End Function
    Public Function IsLiveField27DataRemark(eddRow As DataRow, targetRow As DataRow) As Boolean
        Return IsLiveField27Data(eddRow, targetRow) AndAlso String.Compare(GetLiveSeriesUnit(eddRow, "field27").ToString, "remark", True) = 0
    End Function

    Public Function IsLiveField28Data(eddRow As DataRow, targetRow As DataRow) As Boolean
        Return Not eddRow.IsNull("field28") AndAlso Not String.IsNullOrEmpty(CStr(GetLiveSeriesName(eddRow, "field28")))
    End Function
    Public Function IsLiveField28DataNumeric(eddRow As DataRow, targetRow As DataRow) As Boolean
        Return IsLiveField28Data(eddRow, targetRow) AndAlso String.Compare(GetLiveSeriesUnit(eddRow, "field28").ToString, "remark", True) <> 0
    End Function
    Public Function IsLiveField28DataRemark(eddRow As DataRow, targetRow As DataRow) As Boolean
        Return IsLiveField28Data(eddRow, targetRow) AndAlso String.Compare(GetLiveSeriesUnit(eddRow, "field28").ToString, "remark", True) = 0
    End Function

    Public Function IsLiveField29Data(eddRow As DataRow, targetRow As DataRow) As Boolean
        Return Not eddRow.IsNull("field29") AndAlso Not String.IsNullOrEmpty(CStr(GetLiveSeriesName(eddRow, "field29")))
    End Function
    Public Function IsLiveField29DataNumeric(eddRow As DataRow, targetRow As DataRow) As Boolean
        Return IsLiveField29Data(eddRow, targetRow) AndAlso String.Compare(GetLiveSeriesUnit(eddRow, "field29").ToString, "remark", True) <> 0
    End Function
    Public Function IsLiveField29DataRemark(eddRow As DataRow, targetRow As DataRow) As Boolean
        Return IsLiveField29Data(eddRow, targetRow) AndAlso String.Compare(GetLiveSeriesUnit(eddRow, "field29").ToString, "remark", True) = 0
    End Function

    ''' <summary>
    ''' field30 is the last live series column these predicates cover.
    ''' </summary>
    Public Function IsLiveField30Data(eddRow As DataRow, targetRow As DataRow) As Boolean
        Return Not eddRow.IsNull("field30") AndAlso Not String.IsNullOrEmpty(CStr(GetLiveSeriesName(eddRow, "field30")))
    End Function
    Public Function IsLiveField30DataNumeric(eddRow As DataRow, targetRow As DataRow) As Boolean
        Return IsLiveField30Data(eddRow, targetRow) AndAlso String.Compare(GetLiveSeriesUnit(eddRow, "field30").ToString, "remark", True) <> 0
    End Function
    Public Function IsLiveField30DataRemark(eddRow As DataRow, targetRow As DataRow) As Boolean
        Return IsLiveField30Data(eddRow, targetRow) AndAlso String.Compare(GetLiveSeriesUnit(eddRow, "field30").ToString, "remark", True) = 0
    End Function

#End Region

#Region "event handlers"

    ''' <summary>
    ''' Runs in two passes. The first pass reads only comment rows as header directives and records
    ''' problems in flags and index lists. The second pass turns those results into errors on every
    ''' data row, so one bad header marks the whole file.
    ''' </summary>
    Private Sub LiveDataLoggerDataLoaded(ByVal eddTable As EddTable)
        Dim eddColumnName As String
        ' The logger and series flags start as missing and are cleared only when their directive
        ' rows appear. The location and depth unit flags start clear and are set only when a check
        ' fails.
        Dim loggerIdMissing As Boolean = True
        Dim seriesNameMissing As Boolean = True
        Dim locodeMissing As Boolean = False
        Dim facCodeWrong As Boolean = False
        ' Column indexes whose unit was not found, kept so the second pass can mark the same
        ' column on each data row.
        Dim errorColumnIndexList As New List(Of Integer)
        ' Column indexes whose series name was blank in the series directive row.
        Dim errorSeriesNameIndexList As New List(Of Integer)

        ' Check if LOGGERID and SERIES_1 are present.
        For Each readingRow As DataRow In eddTable.Rows
            ' A directive is recognised by its lower-cased first cell starting with the first
            ' comment indicator character plus a keyword. For example, with "#" as indicator, a
            ' cell "#UNIT" becomes "#unit" and matches the unit branch.
            If eddTable.IsCommentRow(readingRow) Then

                ' Check unit columns
                If readingRow(0).ToString.ToLower.StartsWith(CommentIndicator(0).ToString & "unit") Then
                    ' The loop skips column 0, which holds the directive keyword, and the last two
                    ' columns. With 10 columns, i runs from 1 to 7.
                    For i As Integer = 1 To eddTable.Columns.Count - 3
                        ' The raw unit text is remapped per table before lookup. An empty remap
                        ' result is treated as no unit and raises no error.
                        eddColumnName = GetLiveUnitNameRemap(Efd, eddTable.TableName, readingRow.Item(i).ToString())
                        If Not String.IsNullOrEmpty(eddColumnName) Then
                            ' "remark" is a pseudo-unit for text readings, so it is never looked
                            ' up in rt_unit.
                            If String.Compare(eddColumnName, "remark", True) <> 0 Then
                                ' Single quotes are doubled so the value stays a valid
                                ' DataTable.Select literal. For example, O'Brien becomes
                                ' 'O''Brien'.
                                If Efd.package.Tables("rt_unit").Select(String.Format("unit_code = '{0}'", eddColumnName.Replace("'", "''"))).Count = 0 Then
                                    ' The Contains check keeps each failing column index once,
                                    ' even if several unit rows flag the same column.
                                    If Not errorColumnIndexList.Contains(i) Then
                                        errorColumnIndexList.Add(i)
                                        AddError(readingRow, readingRow.Table.Columns(i), EddErrors.EDD_IMPORT_UNIT_NOT_FOUND)
                                    End If
                                End If
                            End If
                        End If
                    Next

                ElseIf readingRow(0).ToString.ToLower.StartsWith(CommentIndicator(0).ToString & "depth_unit") Then
                    ' Only column 1 of the depth_unit directive is read; an empty value is
                    ' accepted without a lookup.
                    Dim unitName As String = readingRow(1).ToString
                    If (Not String.IsNullOrEmpty(unitName)) Then
                        If Efd.package.Tables("rt_unit").Select(String.Format("unit_code = '{0}'", unitName.Replace("'", "''"))).Count = 0 Then
                            ' This flag makes the second pass add the depth unit error to every
                            ' data row.
                            facCodeWrong = True
                            AddError(readingRow, readingRow.Table.Columns(1), EddErrors.EDD_IMPORT_DEPTH_UNIT_NOT_FOUND)
                        End If
                    End If

                    ' Check if there's a SERIES_1 column with no value
                ElseIf readingRow(0).ToString.ToLower.StartsWith(CommentIndicator(0).ToString & "series") Then
                    ' The series row counts as present even when some of its cells are blank;
                    ' blank cells are handled per column below.
                    seriesNameMissing = False
                    For i As Integer = 1 To readingRow.Table.Columns.Count - 3
                        If String.IsNullOrEmpty(readingRow.Item(i).ToString) Then
                            ' Unlike the unit list, this list is not de-duplicated, so a repeated
                            ' series row adds the same index again.
                            errorSeriesNameIndexList.Add(i)
                            AddError(readingRow, readingRow.Table.Columns(i), EddErrors.EDD_IMPORT_SERIES_NAME_NOT_PROVIDED)

                        End If
                    Next

                    ' Check if LOGGERID or SERIES_1 have been provided.
                ElseIf readingRow(0).ToString.ToLower.StartsWith(CommentIndicator(0).ToString & "loggerid") Then
                    loggerIdMissing = False

                    ' Check whether the provided LOCODE exists
                ElseIf readingRow(0).ToString.ToLower.StartsWith(CommentIndicator(0).ToString & "sys_loc_code") Then
                    ' The location code is read from column 1 of the sys_loc_code directive.
                    Dim Locode As String = readingRow.Item(1).ToString

                    ' First check for LOCODE in location_v1, then in dt_location
                    If String.IsNullOrEmpty(Locode) OrElse (Efd.Tables("location_v1").Select(String.Format("sys_loc_code = '{0}'", Locode.Replace("'", "''"))).Count = 0 AndAlso Efd.package.Connection.ExecuteScalar(String.Format("select sys_loc_code from dt_location where facility_id = {0} and sys_loc_code='{1}'", Efd.package.Connection.FacilityId, Locode.Replace("'", "''"))) Is Nothing) Then
                        locodeMissing = True
                        AddError(readingRow, readingRow.Table.Columns(1), EddErrors.EDD_IMPORT_SAMPLE_LOCATION_ID_NOT_FOUND)
                    End If
                End If
            End If
        Next

        ' Each data row gets at most one category of error, in this priority: missing logger or
        ' series header, unknown location, unknown depth unit, then unknown column units, then
        ' blank series names.
        For Each readingRow As DataRow In eddTable.Rows
            If Not eddTable.IsCommentRow(readingRow) Then
                If loggerIdMissing OrElse seriesNameMissing Then
                    ' This call passes no column, so the error is recorded against the row rather
                    ' than one cell.
                    AddError(readingRow, EddErrors.EDD_IMPORT_MISSING_LOGGER_INFO)
                ElseIf locodeMissing Then
                    AddError(readingRow, EddErrors.EDD_IMPORT_SAMPLE_LOCATION_ID_NOT_FOUND)
                ElseIf facCodeWrong Then
                    AddError(readingRow, EddErrors.EDD_IMPORT_DEPTH_UNIT_NOT_FOUND)

                Else
                    ' Unit errors take precedence, so blank series name errors appear only after
                    ' every column unit resolves.
                    If errorColumnIndexList.Count > 0 Then
                        For Each idx As Integer In errorColumnIndexList
                            AddError(readingRow, readingRow.Table.Columns(idx), EddErrors.EDD_IMPORT_UNIT_NOT_FOUND)
                        Next
                    Else
                        For Each idx As Integer In errorSeriesNameIndexList
                            ' A blank series header is reported on a data row only where that row
                            ' actually has a value in the unnamed column.
                            If Not String.IsNullOrEmpty(readingRow.Item(idx).ToString) Then
                                AddError(readingRow, readingRow.Table.Columns(idx), EddErrors.EDD_IMPORT_SERIES_NAME_NOT_PROVIDED)
                            End If

                        Next
                    End If
                End If

            End If
        Next
    End Sub
    ''' <summary>
    ''' Checks facility codes only when this is not an Edge import and a connection with a non-empty
    ''' selected facility code exists. Rows with a null facility_code and comment rows are skipped.
    ''' The comparison lower-cases both sides, so "abc" and "ABC" match.
    ''' </summary>
    Public Sub AfterFacilityDataLoad(ByVal table As EddTable)

        'Checking facility in table ..
        If Not IsEdge AndAlso Efd.package.Connection IsNot Nothing AndAlso Not String.IsNullOrEmpty(Efd.package.Connection.SelectedFacility.Code) Then

            For Each row As DataRow In table.Rows
                If Not table.IsCommentRow(row) AndAlso Not row.IsNull("facility_code") Then
                    If Not row("facility_code").ToString.ToLower.Equals(Efd.package.Connection.SelectedFacility.Code.ToLower) Then
                        Me.AddError(row, EDD_IMPORT_FACILITY_CODE_MISMATCH)
                    End If
                End If
            Next
        End If

    End Sub

#End Region

#Region "logic items"

    Private Sub CheckSpeciesSample(sender As Object, e As DataColumnChangeEventArgs)
        ' Dispatches on the lower-cased name of the changed column, so a rule re-runs whenever
        ' either of its operands is edited. sample_date_ss feeds two comparisons and triggers both
        ' date rules.
        Select Case e.Column.ColumnName.ToLower
            Case "sample_matrix_code"
                EDGE_SPECIES_ERR02(e, "custom_field_1")
            Case "custom_field_3_ss"
                EDGE_SPECIES_ERR03(e)
            Case "sample_date_ss"
                EDGE_SPECIES_ERR03(e)
                EDGE_SPECIES_ERR04(e)
            Case "sent_to_lab_date_ss"
                EDGE_SPECIES_ERR04(e)
            Case "sex", "eggs"
                EDGE_SPECIES_ERR06(e)
            Case "total_weight", "filet_weight"
                EDGE_SPECIES_ERR07(e)
        End Select
    End Sub

    ''' <summary>
    ''' Looks up the row's matrix code in rt_matrix and copies the first match's description into
    ''' nameField. The field is set to DBNull when the code is null or not found, so a stale
    ''' description never survives a code change. Comment rows are left untouched.
    ''' </summary>
    Private Sub EDGE_SPECIES_ERR02(e As DataColumnChangeEventArgs, nameField As String)
        Dim dataRow As DataRow = e.Row
        If Not IsCommentRow(e.Row) Then
            If Not dataRow.IsNull("sample_matrix_code") Then
                ' Quotes in the code are doubled so the Select filter stays a valid literal.
                Dim matrix_code As String = String.Format("matrix_code='{0}'", dataRow.Item("sample_matrix_code").ToString.Replace("'", "''"))
                Dim matrixRows As DataRow() = Efd.package.Tables("rt_matrix").Select(matrix_code)
                If matrixRows.Length > 0 Then
                    dataRow.Item(nameField) = matrixRows(0).Item("matrix_desc")
                Else
                    dataRow.Item(nameField) = DBNull.Value
                End If
            Else
                dataRow.Item(nameField) = DBNull.Value
            End If

        End If
        dataRow = Nothing
    End Sub

    ''' <summary>
    ''' Flags sample_date_ss when it is earlier than custom_field_3_ss, which
    ''' IsPopulatedPROCESS_DATE and IsPopulatedCOLLECTED_DATE map to the process and collected
    ''' dates. Equal dates pass. If either value is null, the error is removed. If CDate throws on a
    ''' value that is not a date, the exception is swallowed and the existing error state stays as
    ''' it was.
    ''' </summary>
    Private Sub EDGE_SPECIES_ERR03(e As DataColumnChangeEventArgs)
        Dim dataRow As DataRow = e.Row
        Try
            If dataRow("sample_date_ss") IsNot DBNull.Value AndAlso dataRow("custom_field_3_ss") IsNot DBNull.Value AndAlso CDate(dataRow("sample_date_ss")) < CDate(dataRow("custom_field_3_ss")) Then
                Me.AddError(e.Row, dataRow.Table.Columns("sample_date_ss"), EDD_SAMPLE_DATE_RELATION_INVALID)
            Else
                Me.RemoveError(e.Row, dataRow.Table.Columns("sample_date_ss"), EDD_SAMPLE_DATE_RELATION_INVALID)
            End If
        Catch ex As Exception

        End Try

        dataRow = Nothing
    End Sub

    ''' <summary>
    ''' Flags sent_to_lab_date_ss when it is earlier than sample_date_ss, so a lab date one day
    ''' before the sample date adds the error and the same day clears it. A conversion failure
    ''' leaves the error state unchanged.
    ''' </summary>
    Private Sub EDGE_SPECIES_ERR04(e As DataColumnChangeEventArgs)
        Dim dataRow As DataRow = e.Row
        Try
            If dataRow("sent_to_lab_date_ss") IsNot DBNull.Value AndAlso dataRow("sample_date_ss") IsNot DBNull.Value AndAlso CDate(dataRow("sent_to_lab_date_ss")) < CDate(dataRow("sample_date_ss")) Then
                Me.AddError(e.Row, dataRow.Table.Columns("sent_to_lab_date_ss"), EDD_SAMPLE_SENT_TO_LAB_VALUE_INVALID)
            Else
                Me.RemoveError(e.Row, dataRow.Table.Columns("sent_to_lab_date_ss"), EDD_SAMPLE_SENT_TO_LAB_VALUE_INVALID)
            End If
        Catch ex As Exception

        End Try

        dataRow = Nothing
    End Sub
    ''' <summary>
    ''' The comparison is exact and case-sensitive: only sex "M" with eggs "Y" adds the error on the
    ''' eggs column, while "m" or "y" clears it. Any other combination or a null removes it.
    ''' </summary>
    Private Sub EDGE_SPECIES_ERR06(e As DataColumnChangeEventArgs)
        Dim dataRow As DataRow = e.Row
        Try
            If dataRow("sex") IsNot DBNull.Value AndAlso dataRow("eggs") IsNot DBNull.Value AndAlso dataRow("sex").ToString = "M" AndAlso dataRow("eggs").ToString = "Y" Then
                AddError(e.Row, dataRow.Table.Columns("eggs"), EDD_SAMPLE_MALE_BEARS_EGGS)
            Else
                RemoveError(e.Row, dataRow.Table.Columns("eggs"), EDD_SAMPLE_MALE_BEARS_EGGS)
            End If
        Catch ex As Exception

        End Try

        dataRow = Nothing
    End Sub

    ''' <summary>
    ''' Adds the error on filet_weight when the total weight is not greater than the filet weight.
    ''' For example, total 2.0 with filet 2.0 errors, while total 3.0 with filet 2.0 clears it. A
    ''' value that CDbl cannot convert leaves the error state as it was.
    ''' </summary>
    Private Sub EDGE_SPECIES_ERR07(e As DataColumnChangeEventArgs)
        Dim dataRow As DataRow = e.Row
        Try
            If dataRow("total_weight") IsNot DBNull.Value AndAlso dataRow("filet_weight") IsNot DBNull.Value AndAlso CDbl(dataRow("total_weight")) <= CDbl(dataRow("filet_weight")) Then
                AddError(e.Row, dataRow.Table.Columns("filet_weight"), EDD_SAMPLE_TOTAL_WEIGHT_EQ_FILLET_WEIGHT)
            Else
                RemoveError(e.Row, dataRow.Table.Columns("filet_weight"), EDD_SAMPLE_TOTAL_WEIGHT_EQ_FILLET_WEIGHT)
            End If
        Catch ex As Exception

        End Try

        dataRow = Nothing
    End Sub

#End Region

#Region "is populated functions"
    ''' <summary>
    ''' Each IsPopulated test checks only for DBNull, so an empty string counts as populated.
    ''' Several names differ from their columns: COLLECTED_BY reads sampler, and PROCESSED_BY reads
    ''' sampling_company_code.
    ''' </summary>
    Public Function IsPopulatedCOLLECTED_BY(eddRow As DataRow) As Boolean
        Return eddRow("sampler") IsNot DBNull.Value
    End Function
    ''' <summary>
    ''' The collected date lives in custom_field_3_ss, the same column ERR03 compares against
    ''' sample_date_ss.
    ''' </summary>
    Public Function IsPopulatedCOLLECTED_DATE(eddRow As DataRow) As Boolean
        Return eddRow("custom_field_3_ss") IsNot DBNull.Value
    End Function
    Public Function IsPopulatedPROCESSED_BY(eddRow As DataRow) As Boolean
        Return eddRow("sampling_company_code") IsNot DBNull.Value
    End Function
    ''' <summary>
    ''' The process date is sample_date_ss, the column that both date rules check.
    ''' </summary>
    Public Function IsPopulatedPROCESS_DATE(eddRow As DataRow) As Boolean
        Return eddRow("sample_date_ss") IsNot DBNull.Value
    End Function
    Public Function IsPopulatedLENGTH(eddRow As DataRow) As Boolean
        Return eddRow("length") IsNot DBNull.Value
    End Function
    Public Function IsPopulatedNUMBER(eddRow As DataRow) As Boolean
        Return eddRow("number") IsNot DBNull.Value
    End Function
    ''' <summary>
    ''' total_weight and filet_weight are the operands of the ERR07 weight rule.
    ''' </summary>
    Public Function IsPopulatedWEIGHT_TOTAL(eddRow As DataRow) As Boolean
        Return eddRow("total_weight") IsNot DBNull.Value
    End Function
    Public Function IsPopulatedWEIGHT_FILET(eddRow As DataRow) As Boolean
        Return eddRow("filet_weight") IsNot DBNull.Value
    End Function
    Public Function IsPopulatedWEIGHT_GROUND_FILET(eddRow As DataRow) As Boolean
        Return eddRow("ground_filet_weight") IsNot DBNull.Value
    End Function
    Public Function IsPopulatedWEIGHT_OFFAL(eddRow As DataRow) As Boolean
        Return eddRow("offal_weight") IsNot DBNull.Value
    End Function
    Public Function IsPopulatedABNORMALITIES(eddRow As DataRow) As Boolean
        Return eddRow("abnormalities") IsNot DBNull.Value
    End Function
    Public Function IsPopulatedPROCESS_METHOD(eddRow As DataRow) As Boolean
        Return eddRow("process_method") IsNot DBNull.Value
    End Function
    Public Function IsPopulatedWEIGHT_LAB(eddRow As DataRow) As Boolean
        Return eddRow("lab_weight") IsNot DBNull.Value
    End Function
    ''' <summary>
    ''' The column name na2so4_weight is used as it stands.
    ''' </summary>
    Public Function IsPopulatedWEIGHT_NA2SO4(eddRow As DataRow) As Boolean
        Return eddRow("na2so4_weight") IsNot DBNull.Value
    End Function
    ''' <summary>
    ''' sex and eggs are the operands of the ERR06 rule, which needs the literal values "M" and "Y".
    ''' </summary>
    Public Function IsPopulatedSEX(eddRow As DataRow) As Boolean
        Return eddRow("sex") IsNot DBNull.Value
    End Function
    Public Function IsPopulatedEGGS(eddRow As DataRow) As Boolean
        Return eddRow("eggs") IsNot DBNull.Value
    End Function
    Public Function IsPopulatedAGE(eddRow As DataRow) As Boolean
        Return eddRow("age") IsNot DBNull.Value
    End Function
#End Region

    ''' <summary>
    ''' Adds errors if the given column in the given row does not have a value
    ''' </summary>
    ''' <param name="dataRow">Row being checked</param>
    ''' <param name="columnName">Column that needs a value in order to avoid the error</param>
    ''' <param name="forceRemove">If true, don't add error, remove it (cleanup)</param>
    Friend Sub ValueExistCheck(ByVal dataRow As DataRow, ByVal columnName As String, Optional forceRemove As Boolean = False)
        ' Because any non-null value takes the removal branch, calling this again after a value is
        ' entered clears a stale EDD_FIELD_NOT_PROVIDED error. With forceRemove set, AndAlso skips
        ' the null test entirely and the error is always removed.
        If Not forceRemove AndAlso dataRow.IsNull(columnName) Then
            AddError(dataRow, dataRow.Table.Columns(columnName), EDD_FIELD_NOT_PROVIDED)
        Else
            RemoveError(dataRow, dataRow.Table.Columns(columnName), EDD_FIELD_NOT_PROVIDED)
        End If
    End Sub

End Class
