' Works out series names, units and series ids for each column of a live-logger data table by
' reading marker rows kept in that same table. GetHeaderInfo finds the first row whose first cell
' begins with a given marker and caches one cell from it. Every name and unit lookup in this class
' reaches the table through GetHeaderInfo. The values found there then pass through remap
' functions keyed by the table's format definition and table name. Series ids pair the row's
' logger id with the remapped series name, and the GetNew variants create and record an id when
' none is found. Thirty numbered wrappers per kind pass the fixed labels field1 to field30, so
' each one can be called with just the row.
Option Strict Off
Option Explicit On

Imports System.Collections.Generic
Imports SyreRa.EDP

Partial Public Class EDGE_Handler
    Inherits EddCustomHandler

    ''' <summary>
    ''' Returns the cell at commentDataPosition from the first row whose first cell starts with
    ''' commentName. The result is cached per table, comment name and position.
    ''' </summary>
    Public Function GetHeaderInfo(ByVal eddRow As DataRow, ByVal commentName As String, ByVal commentDataPosition As Integer) As Object
        ' Because this Static local sits in an instance method, each EDGE_Handler instance keeps
        ' its own dictionary for as long as it lives. Nothing here removes or refreshes entries,
        ' so edits made to the marker rows after the first lookup are not seen by that instance.
        ' The key holds only the table name, so another table with the same name gets the same
        ' cached values.
        Static headerCache As New Dictionary(Of String, String)
        ' This is reassigned on every call before it is read, so the value it keeps between calls
        ' plays no part in the result.
        Static headerKey As String = String.Empty
        ' The key holds the table name, the comment name and the position. For example, table
        ' "Data", "#series" and 3 give "Data|#series3". Each table keeps its own cached values.
        headerKey = eddRow.Table.TableName & "|" & commentName & commentDataPosition.ToString()
        ' A hit skips the scan completely. A miss is cached too, with Nothing as its value, so
        ' repeated lookups for a marker the table lacks do not rescan the rows.
        If Not headerCache.ContainsKey(headerKey) Then
            ' This stays Nothing when no row matches, and that Nothing is what gets cached and
            ' returned.
            Dim headerValue As String = Nothing
            Dim table As DataTable = eddRow.Table
            ' Rows are checked in table order, data rows included, and the first match wins. An
            ' earlier row whose first cell happens to start with the same text hides the real
            ' marker row below it.
            For Each row As DataRow In table.Rows
                ' Both sides are lowercased, so the test is a case-insensitive prefix match. For
                ' example, the marker "#units" matches first cells "#Units" and "#UNITS extra".
                ' Calling ToString lets a DBNull first cell be compared without throwing.
                If row(0).ToString().ToLower().StartsWith(commentName.ToLower()) Then
                    ' The DataRow indexer throws if the position is beyond the row's columns. That
                    ' happens before the Add below, so nothing is cached and the next call scans
                    ' again.
                    headerValue = row(commentDataPosition).ToString()
                    ' Later rows are never read once a match is found, so only the first marker
                    ' row counts.
                    Exit For
                End If
            Next
            ' Add throws on a duplicate key, and for a single caller the ContainsKey test above
            ' keeps that from happening.
            headerCache.Add(headerKey, headerValue)
        End If
        ' The cached String comes back typed as Object, and the callers in this class convert it
        ' back with CStr.
        Return headerCache(headerKey)
    End Function

    ''' <summary>
    ''' Get-or-create for a series id. It first asks GetSeriesId using the row's logger id and the
    ''' given name, and only when that gives nothing does it draw a new id and record it.
    ''' </summary>
    Public Function GetNewLiveLoggerSeriesId(ByVal eddRow As DataRow, ByVal targetRow As DataRow, ByVal seriesName As String) As Object
        ' The logger id is turned into a string once because it serves both as the lookup argument
        ' and as the first part of the seriesIds key.
        Dim loggerId As String = GetLiveLoggerId(eddRow).ToString()
        Dim seriesId As Object = GetSeriesId(eddRow, seriesName, loggerId)
        ' Nothing and DBNull are both treated as "no id yet", so an empty database value also
        ' leads to a new id.
        If seriesId Is Nothing OrElse seriesId Is DBNull.Value Then
            ' A new id is requested from the package connection for the id kind given by the Ids
            ' enumeration value 31.
            seriesId = Efd.package.Connection.NewId(CType(31, SyreRa.Common.Data.Connection.Ids))
            ' The key joins the logger id and the series name with an underscore. For example,
            ' logger "12" and series "Flow" give "12_Flow".
            seriesIds(loggerId & "_" & seriesName) = seriesId
        End If
        ' The result is either the id GetSeriesId returned, unchanged, or the id generated just
        ' above.
        Return seriesId
    End Function

    ''' <summary>
    ''' The chain runs like this: GetLiveField1SeriesName reads the series marker cell for "field1"
    ''' and remaps it, CStr turns it into a String, and GetNewLiveLoggerSeriesId looks up or creates
    ''' the id for that name under the row's logger.
    ''' </summary>
    Public Function GetNewLiveLoggerField1SeriesId(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As Object
        Return GetNewLiveLoggerSeriesId(eddRow, targetRow, CStr(GetLiveField1SeriesName(eddRow)))
    End Function
    ''' <summary>
    ''' Each GetNew wrapper differs only in its number, pairing field N's name wrapper with the
    ''' shared get-or-create logic. A further column would need new wrappers here and in the id,
    ''' name and unit groups below.
    ''' </summary>
    Public Function GetNewLiveLoggerField2SeriesId(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As Object
        Return GetNewLiveLoggerSeriesId(eddRow, targetRow, CStr(GetLiveField2SeriesName(eddRow)))
    End Function
    Public Function GetNewLiveLoggerField3SeriesId(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As Object
        Return GetNewLiveLoggerSeriesId(eddRow, targetRow, CStr(GetLiveField3SeriesName(eddRow)))
    End Function
    Public Function GetNewLiveLoggerField4SeriesId(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As Object
        Return GetNewLiveLoggerSeriesId(eddRow, targetRow, CStr(GetLiveField4SeriesName(eddRow)))
    End Function
    Public Function GetNewLiveLoggerField5SeriesId(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As Object
        Return GetNewLiveLoggerSeriesId(eddRow, targetRow, CStr(GetLiveField5SeriesName(eddRow)))
    End Function
    ''' <summary>
    ''' Two columns whose marker cells remap to the same series name under one logger build the same
    ''' seriesIds key, and so resolve to the same series.
    ''' </summary>
    Public Function GetNewLiveLoggerField6SeriesId(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As Object
        Return GetNewLiveLoggerSeriesId(eddRow, targetRow, CStr(GetLiveField6SeriesName(eddRow)))
    End Function
    Public Function GetNewLiveLoggerField7SeriesId(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As Object
        Return GetNewLiveLoggerSeriesId(eddRow, targetRow, CStr(GetLiveField7SeriesName(eddRow)))
    End Function
    Public Function GetNewLiveLoggerField8SeriesId(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As Object
        Return GetNewLiveLoggerSeriesId(eddRow, targetRow, CStr(GetLiveField8SeriesName(eddRow)))
    End Function
    Public Function GetNewLiveLoggerField9SeriesId(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As Object
        Return GetNewLiveLoggerSeriesId(eddRow, targetRow, CStr(GetLiveField9SeriesName(eddRow)))
    End Function
    Public Function GetNewLiveLoggerField10SeriesId(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As Object
        Return GetNewLiveLoggerSeriesId(eddRow, targetRow, CStr(GetLiveField10SeriesName(eddRow)))
    End Function
    Public Function GetNewLiveLoggerField11SeriesId(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As Object
        Return GetNewLiveLoggerSeriesId(eddRow, targetRow, CStr(GetLiveField11SeriesName(eddRow)))
    End Function
    Public Function GetNewLiveLoggerField12SeriesId(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As Object
        Return GetNewLiveLoggerSeriesId(eddRow, targetRow, CStr(GetLiveField12SeriesName(eddRow)))
    End Function
    Public Function GetNewLiveLoggerField13SeriesId(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As Object
        Return GetNewLiveLoggerSeriesId(eddRow, targetRow, CStr(GetLiveField13SeriesName(eddRow)))
    End Function
    Public Function GetNewLiveLoggerField14SeriesId(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As Object
        Return GetNewLiveLoggerSeriesId(eddRow, targetRow, CStr(GetLiveField14SeriesName(eddRow)))
    End Function
    Public Function GetNewLiveLoggerField15SeriesId(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As Object
        Return GetNewLiveLoggerSeriesId(eddRow, targetRow, CStr(GetLiveField15SeriesName(eddRow)))
    End Function
    Public Function GetNewLiveLoggerField16SeriesId(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As Object
        Return GetNewLiveLoggerSeriesId(eddRow, targetRow, CStr(GetLiveField16SeriesName(eddRow)))
    End Function
    Public Function GetNewLiveLoggerField17SeriesId(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As Object
        Return GetNewLiveLoggerSeriesId(eddRow, targetRow, CStr(GetLiveField17SeriesName(eddRow)))
    End Function
    Public Function GetNewLiveLoggerField18SeriesId(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As Object
        Return GetNewLiveLoggerSeriesId(eddRow, targetRow, CStr(GetLiveField18SeriesName(eddRow)))
    End Function
    Public Function GetNewLiveLoggerField19SeriesId(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As Object
        Return GetNewLiveLoggerSeriesId(eddRow, targetRow, CStr(GetLiveField19SeriesName(eddRow)))
    End Function
    ''' <summary>
    ''' CStr converts the Object returned by the name wrapper into the String that
    ''' GetNewLiveLoggerSeriesId takes for its seriesName parameter.
    ''' </summary>
    Public Function GetNewLiveLoggerField20SeriesId(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As Object
        Return GetNewLiveLoggerSeriesId(eddRow, targetRow, CStr(GetLiveField20SeriesName(eddRow)))
    End Function
    Public Function GetNewLiveLoggerField21SeriesId(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As Object
        Return GetNewLiveLoggerSeriesId(eddRow, targetRow, CStr(GetLiveField21SeriesName(eddRow)))
    End Function
    Public Function GetNewLiveLoggerField22SeriesId(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As Object
        Return GetNewLiveLoggerSeriesId(eddRow, targetRow, CStr(GetLiveField22SeriesName(eddRow)))
    End Function
    Public Function GetNewLiveLoggerField23SeriesId(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As Object
        Return GetNewLiveLoggerSeriesId(eddRow, targetRow, CStr(GetLiveField23SeriesName(eddRow)))
    End Function
    Public Function GetNewLiveLoggerField24SeriesId(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As Object
        Return GetNewLiveLoggerSeriesId(eddRow, targetRow, CStr(GetLiveField24SeriesName(eddRow)))
    End Function
    Public Function GetNewLiveLoggerField25SeriesId(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As Object
        Return GetNewLiveLoggerSeriesId(eddRow, targetRow, CStr(GetLiveField25SeriesName(eddRow)))
    End Function
    Public Function GetNewLiveLoggerField26SeriesId(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As Object
        Return GetNewLiveLoggerSeriesId(eddRow, targetRow, CStr(GetLiveField26SeriesName(eddRow)))
    End Function
    Public Function GetNewLiveLoggerField27SeriesId(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As Object
        Return GetNewLiveLoggerSeriesId(eddRow, targetRow, CStr(GetLiveField27SeriesName(eddRow)))
    End Function
    Public Function GetNewLiveLoggerField28SeriesId(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As Object
        Return GetNewLiveLoggerSeriesId(eddRow, targetRow, CStr(GetLiveField28SeriesName(eddRow)))
    End Function
    Public Function GetNewLiveLoggerField29SeriesId(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As Object
        Return GetNewLiveLoggerSeriesId(eddRow, targetRow, CStr(GetLiveField29SeriesName(eddRow)))
    End Function
    Public Function GetNewLiveLoggerField30SeriesId(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As Object
        ' This is the last of the get-or-create wrappers. Its name comes from
        ' GetLiveField30SeriesName, which means the "field30" label under the series marker.
        Return GetNewLiveLoggerSeriesId(eddRow, targetRow, CStr(GetLiveField30SeriesName(eddRow)))
    End Function

    ''' <summary>
    ''' A lookup only. It never creates an id, and it returns whatever GetSeriesId gives, Nothing or
    ''' DBNull included, where GetNewLiveLoggerSeriesId would create one instead. The logger id is
    ''' fetched again on every call.
    ''' </summary>
    Public Function GetLiveSeriesId(ByVal eddRow As DataRow, ByVal targetRow As DataRow, ByVal seriesName As String) As Object
        Return GetSeriesId(eddRow, seriesName, GetLiveLoggerId(eddRow).ToString())
    End Function

    ''' <summary>
    ''' This passes the literal "field1" straight to GetLiveSeriesName instead of calling
    ''' GetLiveField1SeriesName. Both reach the same name, so this id matches the one the GetNew
    ''' wrapper for field1 looks up.
    ''' </summary>
    Public Function GetLiveField1SeriesId(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As Object
        Return GetLiveSeriesId(eddRow, targetRow, CStr(GetLiveSeriesName(eddRow, "field1")))
    End Function
    Public Function GetLiveField2SeriesId(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As Object
        Return GetLiveSeriesId(eddRow, targetRow, CStr(GetLiveSeriesName(eddRow, "field2")))
    End Function
    Public Function GetLiveField3SeriesId(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As Object
        Return GetLiveSeriesId(eddRow, targetRow, CStr(GetLiveSeriesName(eddRow, "field3")))
    End Function
    Public Function GetLiveField4SeriesId(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As Object
        Return GetLiveSeriesId(eddRow, targetRow, CStr(GetLiveSeriesName(eddRow, "field4")))
    End Function
    Public Function GetLiveField5SeriesId(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As Object
        Return GetLiveSeriesId(eddRow, targetRow, CStr(GetLiveSeriesName(eddRow, "field5")))
    End Function
    Public Function GetLiveField6SeriesId(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As Object
        Return GetLiveSeriesId(eddRow, targetRow, CStr(GetLiveSeriesName(eddRow, "field6")))
    End Function
    Public Function GetLiveField7SeriesId(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As Object
        Return GetLiveSeriesId(eddRow, targetRow, CStr(GetLiveSeriesName(eddRow, "field7")))
    End Function
    Public Function GetLiveField8SeriesId(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As Object
        Return GetLiveSeriesId(eddRow, targetRow, CStr(GetLiveSeriesName(eddRow, "field8")))
    End Function
    Public Function GetLiveField9SeriesId(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As Object
        Return GetLiveSeriesId(eddRow, targetRow, CStr(GetLiveSeriesName(eddRow, "field9")))
    End Function
    ''' <summary>
    ''' The same lookup for "field10". When no id exists yet, the result is empty rather than new,
    ''' so callers that need an id must use GetNewLiveLoggerField10SeriesId.
    ''' </summary>
    Public Function GetLiveField10SeriesId(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As Object
        Return GetLiveSeriesId(eddRow, targetRow, CStr(GetLiveSeriesName(eddRow, "field10")))
    End Function
    Public Function GetLiveField11SeriesId(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As Object
        Return GetLiveSeriesId(eddRow, targetRow, CStr(GetLiveSeriesName(eddRow, "field11")))
    End Function
    Public Function GetLiveField12SeriesId(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As Object
        Return GetLiveSeriesId(eddRow, targetRow, CStr(GetLiveSeriesName(eddRow, "field12")))
    End Function
    Public Function GetLiveField13SeriesId(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As Object
        Return GetLiveSeriesId(eddRow, targetRow, CStr(GetLiveSeriesName(eddRow, "field13")))
    End Function
    Public Function GetLiveField14SeriesId(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As Object
        Return GetLiveSeriesId(eddRow, targetRow, CStr(GetLiveSeriesName(eddRow, "field14")))
    End Function
    Public Function GetLiveField15SeriesId(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As Object
        Return GetLiveSeriesId(eddRow, targetRow, CStr(GetLiveSeriesName(eddRow, "field15")))
    End Function
    Public Function GetLiveField16SeriesId(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As Object
        Return GetLiveSeriesId(eddRow, targetRow, CStr(GetLiveSeriesName(eddRow, "field16")))
    End Function
    Public Function GetLiveField17SeriesId(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As Object
        Return GetLiveSeriesId(eddRow, targetRow, CStr(GetLiveSeriesName(eddRow, "field17")))
    End Function
    Public Function GetLiveField18SeriesId(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As Object
        Return GetLiveSeriesId(eddRow, targetRow, CStr(GetLiveSeriesName(eddRow, "field18")))
    End Function
    Public Function GetLiveField19SeriesId(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As Object
        Return GetLiveSeriesId(eddRow, targetRow, CStr(GetLiveSeriesName(eddRow, "field19")))
    End Function
    Public Function GetLiveField20SeriesId(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As Object
        Return GetLiveSeriesId(eddRow, targetRow, CStr(GetLiveSeriesName(eddRow, "field20")))
    End Function
    ''' <summary>
    ''' The label given here must match the one used by the GetNew wrapper with the same number, or
    ''' the two would look up ids under different series names.
    ''' </summary>
    Public Function GetLiveField21SeriesId(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As Object
        Return GetLiveSeriesId(eddRow, targetRow, CStr(GetLiveSeriesName(eddRow, "field21")))
    End Function
    Public Function GetLiveField22SeriesId(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As Object
        Return GetLiveSeriesId(eddRow, targetRow, CStr(GetLiveSeriesName(eddRow, "field22")))
    End Function
    Public Function GetLiveField23SeriesId(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As Object
        Return GetLiveSeriesId(eddRow, targetRow, CStr(GetLiveSeriesName(eddRow, "field23")))
    End Function
    Public Function GetLiveField24SeriesId(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As Object
        Return GetLiveSeriesId(eddRow, targetRow, CStr(GetLiveSeriesName(eddRow, "field24")))
    End Function
    Public Function GetLiveField25SeriesId(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As Object
        Return GetLiveSeriesId(eddRow, targetRow, CStr(GetLiveSeriesName(eddRow, "field25")))
    End Function
    Public Function GetLiveField26SeriesId(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As Object
        Return GetLiveSeriesId(eddRow, targetRow, CStr(GetLiveSeriesName(eddRow, "field26")))
    End Function
    Public Function GetLiveField27SeriesId(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As Object
        Return GetLiveSeriesId(eddRow, targetRow, CStr(GetLiveSeriesName(eddRow, "field27")))
    End Function
    Public Function GetLiveField28SeriesId(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As Object
        Return GetLiveSeriesId(eddRow, targetRow, CStr(GetLiveSeriesName(eddRow, "field28")))
    End Function
    Public Function GetLiveField29SeriesId(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As Object
        Return GetLiveSeriesId(eddRow, targetRow, CStr(GetLiveSeriesName(eddRow, "field29")))
    End Function
    ''' <summary>
    ''' This is the last of the lookup-only wrappers, reading the series name under the "field30"
    ''' label.
    ''' </summary>
    Public Function GetLiveField30SeriesId(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As Object
        Return GetLiveSeriesId(eddRow, targetRow, CStr(GetLiveSeriesName(eddRow, "field30")))
    End Function

    ''' <summary>
    ''' The column label goes to GetHeaderInfo as its position argument under the COMMENT_SERIES
    ''' marker. The cell found is then remapped with the table's DataSet and table name. CType
    ''' throws InvalidCastException if that DataSet is not an EddFormatDefinition. Thanks to the
    ''' header cache, only the first call per table and label scans rows, and later calls only
    ''' remap.
    ''' </summary>
    Public Function GetLiveSeriesName(ByVal eddRow As DataRow, ByVal column As String) As Object
        Return GetLiveSeriesNameRemap(CType(eddRow.Table.DataSet, EddFormatDefinition), eddRow.Table.TableName, CStr(GetHeaderInfo(eddRow, COMMENT_SERIES, column)))
    End Function

    ''' <summary>
    ''' The GetNewLiveLoggerField1SeriesId wrapper calls this to get the series name under the
    ''' "field1" label.
    ''' </summary>
    Public Function GetLiveField1SeriesName(ByVal eddRow As DataRow) As Object
        Return GetLiveSeriesName(eddRow, "field1")
    End Function
    Public Function GetLiveField2SeriesName(ByVal eddRow As DataRow) As Object
        Return GetLiveSeriesName(eddRow, "field2")
    End Function
    Public Function GetLiveField3SeriesName(ByVal eddRow As DataRow) As Object
        Return GetLiveSeriesName(eddRow, "field3")
    End Function
    Public Function GetLiveField4SeriesName(ByVal eddRow As DataRow) As Object
        Return GetLiveSeriesName(eddRow, "field4")
    End Function
    Public Function GetLiveField5SeriesName(ByVal eddRow As DataRow) As Object
        Return GetLiveSeriesName(eddRow, "field5")
    End Function
    Public Function GetLiveField6SeriesName(ByVal eddRow As DataRow) As Object
        Return GetLiveSeriesName(eddRow, "field6")
    End Function
    Public Function GetLiveField7SeriesName(ByVal eddRow As DataRow) As Object
        Return GetLiveSeriesName(eddRow, "field7")
    End Function
    Public Function GetLiveField8SeriesName(ByVal eddRow As DataRow) As Object
        Return GetLiveSeriesName(eddRow, "field8")
    End Function
    Public Function GetLiveField9SeriesName(ByVal eddRow As DataRow) As Object
        Return GetLiveSeriesName(eddRow, "field9")
    End Function
    ''' <summary>
    ''' Name wrappers take only the row, so both id groups reach the same label-to-name mapping
    ''' through GetLiveSeriesName.
    ''' </summary>
    Public Function GetLiveField10SeriesName(ByVal eddRow As DataRow) As Object
        Return GetLiveSeriesName(eddRow, "field10")
    End Function
    Public Function GetLiveField11SeriesName(ByVal eddRow As DataRow) As Object
        Return GetLiveSeriesName(eddRow, "field11")
    End Function
    Public Function GetLiveField12SeriesName(ByVal eddRow As DataRow) As Object
        Return GetLiveSeriesName(eddRow, "field12")
    End Function
    Public Function GetLiveField13SeriesName(ByVal eddRow As DataRow) As Object
        Return GetLiveSeriesName(eddRow, "field13")
    End Function
    Public Function GetLiveField14SeriesName(ByVal eddRow As DataRow) As Object
        Return GetLiveSeriesName(eddRow, "field14")
    End Function
    Public Function GetLiveField15SeriesName(ByVal eddRow As DataRow) As Object
        Return GetLiveSeriesName(eddRow, "field15")
    End Function
    Public Function GetLiveField16SeriesName(ByVal eddRow As DataRow) As Object
        Return GetLiveSeriesName(eddRow, "field16")
    End Function
    Public Function GetLiveField17SeriesName(ByVal eddRow As DataRow) As Object
        Return GetLiveSeriesName(eddRow, "field17")
    End Function
    Public Function GetLiveField18SeriesName(ByVal eddRow As DataRow) As Object
        Return GetLiveSeriesName(eddRow, "field18")
    End Function
    Public Function GetLiveField19SeriesName(ByVal eddRow As DataRow) As Object
        Return GetLiveSeriesName(eddRow, "field19")
    End Function
    ''' <summary>
    ''' The result is the remapped name, not the raw marker cell, so the series ids built from it
    ''' depend on the remap for this table.
    ''' </summary>
    Public Function GetLiveField20SeriesName(ByVal eddRow As DataRow) As Object
        Return GetLiveSeriesName(eddRow, "field20")
    End Function
    Public Function GetLiveField21SeriesName(ByVal eddRow As DataRow) As Object
        Return GetLiveSeriesName(eddRow, "field21")
    End Function
    Public Function GetLiveField22SeriesName(ByVal eddRow As DataRow) As Object
        Return GetLiveSeriesName(eddRow, "field22")
    End Function
    Public Function GetLiveField23SeriesName(ByVal eddRow As DataRow) As Object
        Return GetLiveSeriesName(eddRow, "field23")
    End Function
    Public Function GetLiveField24SeriesName(ByVal eddRow As DataRow) As Object
        Return GetLiveSeriesName(eddRow, "field24")
    End Function
    Public Function GetLiveField25SeriesName(ByVal eddRow As DataRow) As Object
        Return GetLiveSeriesName(eddRow, "field25")
    End Function
    Public Function GetLiveField26SeriesName(ByVal eddRow As DataRow) As Object
        Return GetLiveSeriesName(eddRow, "field26")
    End Function
    Public Function GetLiveField27SeriesName(ByVal eddRow As DataRow) As Object
        Return GetLiveSeriesName(eddRow, "field27")
    End Function
    Public Function GetLiveField28SeriesName(ByVal eddRow As DataRow) As Object
        Return GetLiveSeriesName(eddRow, "field28")
    End Function
    Public Function GetLiveField29SeriesName(ByVal eddRow As DataRow) As Object
        Return GetLiveSeriesName(eddRow, "field29")
    End Function
    ''' <summary>
    ''' This is the last name wrapper, and the GetNew wrapper for field30 calls it.
    ''' </summary>
    Public Function GetLiveField30SeriesName(ByVal eddRow As DataRow) As Object
        Return GetLiveSeriesName(eddRow, "field30")
    End Function

    ''' <summary>
    ''' This follows the same path as GetLiveSeriesName, but under the COMMENT_UNITS marker. Unlike
    ''' the NoRemark variant, it keeps a "remark" unit. None of the numbered wrappers in this class
    ''' call it.
    ''' </summary>
    Public Function GetLiveSeriesUnit(ByVal eddRow As DataRow, ByVal column As String) As Object
        Return GetLiveUnitNameRemap(CType(eddRow.Table.DataSet, EddFormatDefinition), eddRow.Table.TableName, CStr(GetHeaderInfo(eddRow, COMMENT_UNITS, column)))
    End Function

    Public Function GetLiveSeriesUnitNoRemark(ByVal eddRow As DataRow, ByVal column As String) As Object
        ' The unit is read and remapped exactly as in GetLiveSeriesUnit, so the only difference
        ' between the two lies in the filtering below.
        Dim unitName As String = GetLiveUnitNameRemap(CType(eddRow.Table.DataSet, EddFormatDefinition), eddRow.Table.TableName, CStr(GetHeaderInfo(eddRow, COMMENT_UNITS, column)))
        ' The comparison ignores case and needs the whole string to match. For example, "Remark"
        ' and "REMARK" are cleared, while "remarks" and "degC" pass through unchanged. The
        ' IsNullOrEmpty test skips the comparison when there is no unit.
        If Not String.IsNullOrEmpty(unitName) AndAlso String.Compare(unitName, "remark", True) = 0 Then
            ' A "remark" unit comes back as Nothing, the same result a column with no unit gives.
            unitName = Nothing
        End If
        ' The result is the remapped unit, or Nothing when it was missing or equal to "remark".
        Return unitName
    End Function

    ''' <summary>
    ''' Every numbered unit wrapper uses the NoRemark variant, so "remark" never comes back from
    ''' these wrappers as a unit.
    ''' </summary>
    Public Function GetLiveField1Unit(ByVal eddRow As DataRow) As Object
        Return GetLiveSeriesUnitNoRemark(eddRow, "field1")
    End Function
    Public Function GetLiveField2Unit(ByVal eddRow As DataRow) As Object
        Return GetLiveSeriesUnitNoRemark(eddRow, "field2")
    End Function
    Public Function GetLiveField3Unit(ByVal eddRow As DataRow) As Object
        Return GetLiveSeriesUnitNoRemark(eddRow, "field3")
    End Function
    Public Function GetLiveField4Unit(ByVal eddRow As DataRow) As Object
        Return GetLiveSeriesUnitNoRemark(eddRow, "field4")
    End Function
    Public Function GetLiveField5Unit(ByVal eddRow As DataRow) As Object
        Return GetLiveSeriesUnitNoRemark(eddRow, "field5")
    End Function
    Public Function GetLiveField6Unit(ByVal eddRow As DataRow) As Object
        Return GetLiveSeriesUnitNoRemark(eddRow, "field6")
    End Function
    Public Function GetLiveField7Unit(ByVal eddRow As DataRow) As Object
        Return GetLiveSeriesUnitNoRemark(eddRow, "field7")
    End Function
    Public Function GetLiveField8Unit(ByVal eddRow As DataRow) As Object
        Return GetLiveSeriesUnitNoRemark(eddRow, "field8")
    End Function
    Public Function GetLiveField9Unit(ByVal eddRow As DataRow) As Object
        Return GetLiveSeriesUnitNoRemark(eddRow, "field9")
    End Function
    ''' <summary>
    ''' This reads the units marker row under the "field10" label. The header cache is keyed by
    ''' marker as well as position, so unit and series lookups for one column are cached apart.
    ''' </summary>
    Public Function GetLiveField10Unit(ByVal eddRow As DataRow) As Object
        Return GetLiveSeriesUnitNoRemark(eddRow, "field10")
    End Function
    Public Function GetLiveField11Unit(ByVal eddRow As DataRow) As Object
        Return GetLiveSeriesUnitNoRemark(eddRow, "field11")
    End Function
    Public Function GetLiveField12Unit(ByVal eddRow As DataRow) As Object
        Return GetLiveSeriesUnitNoRemark(eddRow, "field12")
    End Function
    Public Function GetLiveField13Unit(ByVal eddRow As DataRow) As Object
        Return GetLiveSeriesUnitNoRemark(eddRow, "field13")
    End Function
    Public Function GetLiveField14Unit(ByVal eddRow As DataRow) As Object
        Return GetLiveSeriesUnitNoRemark(eddRow, "field14")
    End Function
    Public Function GetLiveField15Unit(ByVal eddRow As DataRow) As Object
        Return GetLiveSeriesUnitNoRemark(eddRow, "field15")
    End Function
    Public Function GetLiveField16Unit(ByVal eddRow As DataRow) As Object
        Return GetLiveSeriesUnitNoRemark(eddRow, "field16")
    End Function
    Public Function GetLiveField17Unit(ByVal eddRow As DataRow) As Object
        Return GetLiveSeriesUnitNoRemark(eddRow, "field17")
    End Function
    Public Function GetLiveField18Unit(ByVal eddRow As DataRow) As Object
        Return GetLiveSeriesUnitNoRemark(eddRow, "field18")
    End Function
    Public Function GetLiveField19Unit(ByVal eddRow As DataRow) As Object
        Return GetLiveSeriesUnitNoRemark(eddRow, "field19")
    End Function
    ''' <summary>
    ''' An empty result here can mean three things: no units marker row, a cell that remaps to
    ''' nothing, or a "remark" unit.
    ''' </summary>
    Public Function GetLiveField20Unit(ByVal eddRow As DataRow) As Object
        Return GetLiveSeriesUnitNoRemark(eddRow, "field20")
    End Function
    Public Function GetLiveField21Unit(ByVal eddRow As DataRow) As Object
        Return GetLiveSeriesUnitNoRemark(eddRow, "field21")
    End Function
    Public Function GetLiveField22Unit(ByVal eddRow As DataRow) As Object
        Return GetLiveSeriesUnitNoRemark(eddRow, "field22")
    End Function
    Public Function GetLiveField23Unit(ByVal eddRow As DataRow) As Object
        Return GetLiveSeriesUnitNoRemark(eddRow, "field23")
    End Function
    Public Function GetLiveField24Unit(ByVal eddRow As DataRow) As Object
        Return GetLiveSeriesUnitNoRemark(eddRow, "field24")
    End Function
    Public Function GetLiveField25Unit(ByVal eddRow As DataRow) As Object
        Return GetLiveSeriesUnitNoRemark(eddRow, "field25")
    End Function
    Public Function GetLiveField26Unit(ByVal eddRow As DataRow) As Object
        Return GetLiveSeriesUnitNoRemark(eddRow, "field26")
    End Function
    Public Function GetLiveField27Unit(ByVal eddRow As DataRow) As Object
        Return GetLiveSeriesUnitNoRemark(eddRow, "field27")
    End Function
    Public Function GetLiveField28Unit(ByVal eddRow As DataRow) As Object
        Return GetLiveSeriesUnitNoRemark(eddRow, "field28")
    End Function
    Public Function GetLiveField29Unit(ByVal eddRow As DataRow) As Object
        Return GetLiveSeriesUnitNoRemark(eddRow, "field29")
    End Function
    ''' <summary>
    ''' This is the last unit wrapper, reading the units marker cell under the "field30" label
    ''' without any remark.
    ''' </summary>
    Public Function GetLiveField30Unit(ByVal eddRow As DataRow) As Object
        Return GetLiveSeriesUnitNoRemark(eddRow, "field30")
    End Function
End Class
