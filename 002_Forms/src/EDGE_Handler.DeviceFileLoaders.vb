' Loads field-instrument data files of several text layouts, and one workbook layout, into the
' tables of an EddFormatDefinition, and maps logger rows to series identifiers. Most stream-based
' loaders share one pattern: InitializeLoad on the target table, a pass that skips or reads header
' lines up to a marker, then one DataRow per data line filled by field position, with FinalizeLoad
' called after the Try block even when an exception was caught and reported through Message.Show.
' The generic field-results loader instead reads a workbook, uses comment rows as column labels
' and units, and pushes each dated row to a receiving tab before emptying the table. The series-id
' getters all delegate to GetSeriesId with a fixed series name and the row's logger id.
#Region "Imports statements"
Imports SyreRa.Common
Imports SyreRa.EDGE
Imports SyreRa.EDGE.Forms
Imports SyreRa.EDGE.Managers
Imports SyreRa.EDP
Imports SyreRa.EDP.IO
Imports System.IO
Imports System.Text
Imports SyreRa.EDGE.Controls

Imports Infragistics.Win.UltraWinGrid
Imports Infragistics.Win.UltraWinToolbars

Imports SyreRa.EDGE.GenericForms
Imports SyreRa.EDGE.BaseForms



#End Region

Partial Public Class EDGE_Handler
    Inherits EddCustomHandler

#Region "Declarations"

#End Region

#Region "LoadXXXX Files"

    ''' <summary>
    ''' Reads a tab-delimited file in two passes over one reader: header lines up to the
    ''' column-header marker supply serial number, test name, well id and depth to water, then every
    ''' later line becomes one row. The line just before the marker line holds parameter names and
    ''' the marker line holds their units, which go into an extra comment-marked unit row. Returns
    ''' False only when an exception was caught; an empty file returns True with no rows.
    ''' </summary>
    Private Overloads Function LoadTroll9500(ByVal filename As String, ByVal efd As EddFormatDefinition) As Boolean

        Dim bSuccess As Boolean = True
        Dim targetTable As EddTable = CType(efd.Tables.Item("In-Situ_Troll9500"), EddTable)

        ' Variables required to transcribe the data in the correct format
        Dim sInputLine As String = String.Empty
        Dim sInputLineUpShift As String = String.Empty
        Dim sOutputLine As String = String.Empty
        Dim delimitedLine() As String
        Dim sSerialNumber As String = String.Empty
        Dim sTestName As String = String.Empty
        Dim sWellID As String = String.Empty
        Dim sMeasurePt As String = String.Empty
        Dim sHoleDepth As String = String.Empty
        Dim sDepthToWater As String = String.Empty
        Dim sDTW_Unit As String = String.Empty
        Dim sCleaningMat As String = String.Empty

        ' "\s" matches any whitespace, so Replace removes all of it; that is why the label checks
        ' below strip joined forms such as "Serialnumber:" and why spaces inside values also
        ' vanish.
        Dim regexObj As New System.Text.RegularExpressions.Regex("\s")

        Dim columnsFound() As String = New String() {}
        Dim columnsFoundUpShift() As String = New String() {}
        Dim sr As StreamReader = Nothing

        Try

            ' Initializes the Load and registers the table for the Load and Append functions
            targetTable.InitializeLoad()

            ' Exit Try skips the reading but the Finally block and FinalizeLoad still run; sr is
            ' still Nothing here, so nothing is closed.
            If New FileInfo(filename).Length <= 0 Then Exit Try

            sr = New StreamReader(File.OpenRead(filename), System.Text.Encoding.Default)
            targetTable.Filename = filename
            targetTable.FileExtension = Path.GetExtension(filename)

            Dim separators(1) As Char
            separators(0) = CType(",", Char)
            separators(1) = CType(" ", Char)

            Dim parameters() As String
            Dim sMeasuredParameter As String = String.Empty

            ' Read the file in a String until an array of column names
            sr.BaseStream.Seek(0, SeekOrigin.Begin)
            ' Keeps the line read on the previous pass, because the parameter-name row sits
            ' directly above the marker row and is only known to be the name row once the marker
            ' is seen.
            Dim previousLine = ""
            Do While sr.Peek() >= 0
                sInputLine = sr.ReadLine()
                Dim str = regexObj.Replace(sInputLine, String.Empty)
                ' The marker is tested on the whitespace-stripped line, so spacing between its
                ' words does not matter; the loop exits here and the reader stays positioned at
                ' the first data line.
                If str.Contains("DateTimeET(min)") Then
                    columnsFound = previousLine.Split(vbTab)
                    columnsFoundUpShift = sInputLine.Split(vbTab)
                    Exit Do
                ElseIf sInputLine.Contains("Serial number") Then
                    sSerialNumber = regexObj.Replace(sInputLine, String.Empty)
                    ' For example "Serial number: AB 12" becomes "Serialnumber:AB12" and then
                    ' "AB12".
                    sSerialNumber = sSerialNumber.Replace("Serialnumber:", "")
                ElseIf sInputLine.Contains("Test name") Then
                    sTestName = regexObj.Replace(sInputLine, String.Empty)
                    sTestName = sTestName.Replace("Testname:", "")
                ElseIf sInputLine.Contains("Well ID") Then
                    sWellID = regexObj.Replace(sInputLine, String.Empty)
                    sWellID = sWellID.Replace("WellID:", "")
                ElseIf sInputLine.Contains("Depth to Water") Then
                    sDepthToWater = regexObj.Replace(sInputLine, String.Empty)
                    sDepthToWater = sDepthToWater.Replace("DepthtoWater:", "")
                    ' For "Depth to Water: 12.5 [ft]" the stripped text is "12.5[ft]", which
                    ' splits into "12.5" and "ft]"; the value keeps "12.5" and the unit drops the
                    ' last character to give "ft".
                    Dim dtw() = sDepthToWater.Split("[")
                    ' Without exactly one "[" the value keeps any bracket text and the unit stays
                    ' empty.
                    If dtw.Length = 2 Then
                        sDepthToWater = dtw(0)
                        sDTW_Unit = dtw(1).Substring(0, dtw(1).Length - 1)
                    End If

                End If
                previousLine = sInputLine
            Loop

            ' Without a Well ID header line the test name becomes the location code of every data
            ' row.
            If sWellID.Length = 0 Then
                sWellID = sTestName
            End If

            ' Create a new row for the Unit row since it does not have a time associated
            ' with it and we are still reading until we find the beginning of the
            ' actual data
            Dim rowUnit As DataRow = targetTable.NewRow()
            ' Prefixing the first CommentIndicator character marks this row as a comment row
            ' rather than a location.
            rowUnit("sys_loc_code") = CommentIndicator(0).ToString() & "Unit_Row"
            rowUnit("Depth_To_Water") = sDTW_Unit

            ' Pre-Locate each column
            Dim phLoc As Integer = -1
            Dim orpLoc As Integer = -1
            Dim temperatureLoc As Integer = -1
            Dim domgLoc As Integer = -1
            Dim dopercLoc As Integer = -1
            Dim pressureLoc As Integer = -1
            Dim ecLoc As Integer = -1
            Dim conductivityLoc As Integer = -1
            Dim turbidityLoc As Integer = -1
            ' Date, time and elapsed time are taken from fixed field positions 0, 1 and 2 of each
            ' data line, not searched for in the header.
            Dim dateLoc As Integer = 0
            Dim timeLoc As Integer = 1
            Dim timeElapsedLoc As Integer = 2

            ' Find the other columns, most of them should be found, but managed
            For locFound As Integer = 0 To UBound(columnsFound)
                ' Matching is by substring in this ElseIf order, so a header holding two keywords
                ' takes the first branch, and the "DO Sat" checks come before the plain "DO"
                ' checks so saturation headers are not taken as concentration; if a keyword
                ' appears in several headers the last index wins. Each match copies the unit text
                ' at the same index of the marker row, so a shorter units row raises an index
                ' error that ends the load.
                If columnsFound(locFound).Trim.Contains("pH") Then
                    phLoc = locFound
                    rowUnit("ph") = columnsFoundUpShift(phLoc)
                ElseIf columnsFound(locFound).Trim.Contains("ORP") Then
                    orpLoc = locFound
                    rowUnit("ORP") = columnsFoundUpShift(orpLoc)
                ElseIf columnsFound(locFound).Trim.Contains("Temperature") Then
                    temperatureLoc = locFound
                    rowUnit("Temperature") = columnsFoundUpShift(temperatureLoc)
                ElseIf columnsFound(locFound).Trim.Contains("Pressure") OrElse columnsFound(locFound).Trim.Contains("Barometric") Then
                    pressureLoc = locFound
                    rowUnit("pressure") = columnsFoundUpShift(pressureLoc)
                ElseIf columnsFound(locFound).Trim.Contains("Clark DO Sat") OrElse columnsFound(locFound).Trim.Contains("Rugged DO Sat") Then
                    ecLoc = locFound
                    rowUnit("EC") = columnsFoundUpShift(ecLoc)
                ElseIf columnsFound(locFound).Trim.Contains("Clark DO") OrElse columnsFound(locFound).Trim.Contains("Rugged DO") Then
                    domgLoc = locFound
                    rowUnit("DO") = columnsFoundUpShift(domgLoc)
                ElseIf columnsFound(locFound).Trim.Contains("Conductivity") Then
                    conductivityLoc = locFound
                    rowUnit("conductivity") = columnsFoundUpShift(conductivityLoc)
                ElseIf columnsFound(locFound).Trim.Contains("Turbidity") Then
                    turbidityLoc = locFound
                    rowUnit("turbidity") = columnsFoundUpShift(turbidityLoc)
                End If
            Next

            ' Add this 'Unit' row to the EDP table
            targetTable.Rows.Add(rowUnit)

            ' Here there is a line which contains the units
            ' we are reading in the data now

            ' The 'unit' row was already read above; read in the data into the table with appropriate
            ' column headers

            Do While sr.Peek() >= 0

                ' Each data line is read after the marker line; lines of zero or one character are
                ' skipped below without adding a row.
                sInputLine = sr.ReadLine()
                Dim row As DataRow = targetTable.NewRow()
                delimitedLine = sInputLine.Split(vbTab)
                Dim maxcolumns As Integer = UBound(delimitedLine)

                ' Handle column headers with multiparameters readings
                Dim columnAt As Integer = 0

                If sInputLine.Length > 1 Then

                    ' The body runs once per field but writes the same values each pass, so the
                    ' row is filled as long as at least one field index lands on a table column
                    ' not named ERRORS or LINE; a line with more fields than the table has columns
                    ' throws.
                    Do While columnAt <= maxcolumns

                        If targetTable.Columns(columnAt).ColumnName.ToString.ToUpper = "ERRORS" OrElse _
                            targetTable.Columns(columnAt).ColumnName.ToString.ToUpper = "LINE" Then
                        Else

                            row("Date") = delimitedLine(dateLoc).Trim
                            row("Time") = delimitedLine(timeLoc).Trim
                            row("time_elapsed") = delimitedLine(timeElapsedLoc).Trim
                            row("Serial_Nb") = sSerialNumber
                            row("sys_loc_code") = sWellID
                            ' The row id joins serial, date and time with underscores, e.g. serial
                            ' "A1", date field "d1" and time field "t1" give "A1_d1_t1".
                            row("ID") = sSerialNumber + "_" + delimitedLine(dateLoc).Trim + "_" + delimitedLine(timeLoc).Trim
                            row("Depth_To_Water") = sDepthToWater
                            row("turbidity") = sMeasurePt

                            ' Optional parameters are copied only when their header was found,
                            ' indicated by an index of zero or more.
                            If phLoc >= 0 Then
                                row("ph") = delimitedLine(phLoc).Trim
                            End If

                            If temperatureLoc >= 0 Then
                                row("Temperature") = delimitedLine(temperatureLoc).Trim
                            End If

                            If domgLoc >= 0 Then
                                row("DO") = delimitedLine(domgLoc).Trim
                            End If

                            If pressureLoc >= 0 Then
                                row("pressure") = delimitedLine(pressureLoc).Trim
                            End If

                            If orpLoc >= 0 Then
                                row("ORP") = delimitedLine(orpLoc).Trim
                            End If

                            If ecLoc >= 0 Then
                                row("EC") = delimitedLine(ecLoc).Trim
                            End If

                            If conductivityLoc >= 0 Then
                                row("conductivity") = delimitedLine(conductivityLoc).Trim
                            End If

                            If turbidityLoc >= 0 Then
                                row("turbidity") = delimitedLine(turbidityLoc).Trim
                            End If

                        End If

                        columnAt += 1

                    Loop

                    ' One row per non-blank data line is added after the field loop.
                    targetTable.Rows.Add(row)

                End If
            Loop

        Catch ex As Exception

            ' Any exception, such as a short line indexed past its end, stops the whole read; rows
            ' added before it stay in the table and the method returns False.
            Message.Show(ex)
            bSuccess = False

        Finally
            ' The reader is closed on every path on which it was opened.
            If sr IsNot Nothing Then
                sr.Close()
            End If
        End Try

        ' Finalizes the Load and unregisters the table
        targetTable.FinalizeLoad()

        Return bSuccess

    End Function


    ''' <summary>
    ''' Reads a comma-delimited file: skips lines up to and including the first containing "mmHg"
    ''' and then one more line, after which each line is either an annotation that sets location and
    ''' date-time for the rows after it, or a data row. Data fields are copied by position shifted
    ''' one column to the right. Returns False only when an exception was caught.
    ''' </summary>
    Private Overloads Function LoadMS5(ByVal filename As String, ByVal efd As EddFormatDefinition) As Boolean

        Dim bSuccess As Boolean = True
        Dim targetTable As EddTable = CType(efd.Tables.Item("Hydrolab_MS5"), EddTable)

        ' Variables required to transcribe the data in the correct format
        Dim sInputLine As String = String.Empty
        Dim sOutputLine As String = String.Empty
        Dim delimitedLine() As String
        Dim delimitedHeaderLine() As String
        Dim sLocationCode As String = String.Empty
        Dim sDateTime As String = String.Empty
        Dim sr As StreamReader = Nothing

        Try

            ' Initializes the Load and registers the table for the Load and Append functions
            targetTable.InitializeLoad()

            If New FileInfo(filename).Length <= 0 Then Exit Try

            sr = New StreamReader(File.OpenRead(filename), System.Text.Encoding.Default)
            targetTable.Filename = filename
            targetTable.FileExtension = Path.GetExtension(filename)

            Dim separators(1) As Char
            separators(0) = CType(",", Char)
            separators(1) = CType(" ", Char)

            Dim parameters() As String
            Dim sMeasuredParameter As String = String.Empty

            ' Read the file in a String until an array of column names
            sr.BaseStream.Seek(0, SeekOrigin.Begin)
            ' If no line contains "mmHg" this consumes the whole file; the following ReadLine then
            ' returns Nothing and the data loop never runs.
            Do While sr.Peek() >= 0
                sInputLine = sr.ReadLine()
                If sInputLine.Contains("mmHg") Then
                    Exit Do
                End If
            Loop

            ' Skips the next line ("Date/Time")
            sInputLine = sr.ReadLine()

            ' Now read the data into the table
            Do While sr.Peek() >= 0

                sInputLine = sr.ReadLine()
                ' Collapses pairs of commas, so an empty field disappears and later fields move
                ' left: "a,,b" becomes "a,b", and ",,," becomes ",,".
                sInputLine = sInputLine.Replace(",,", ",")

                ' If the line contains the location information then
                ' Read the data from the InputLine into the textboxes
                If sInputLine.Contains("nnotation at") Then

                    ' The location is the text after the first colon with trailing commas and
                    ' spaces trimmed, and the date-time is the first six characters after removing
                    ' "Annotation at "; for "Annotation at ABCDEF: LOC1," this gives "LOC1" and
                    ' "ABCDEF".
                    Dim locationIndex As Integer = sInputLine.IndexOf(":"c)
                    sLocationCode = sInputLine.Substring(locationIndex + 1).ToString.TrimEnd(separators)
                    sDateTime = Microsoft.VisualBasic.Left(sInputLine.Replace("Annotation at ", "").ToString, 6)

                Else

                    Dim row As DataRow = targetTable.NewRow()
                    delimitedLine = sInputLine.Split(CChar(","))

                    ' Handle column headers with multiparameters readings
                    Dim columnAt As Integer = 0
                    Dim maxcolumns As Integer = UBound(delimitedLine)

                    ' Sets the Location code into the table
                    row("sys_loc_code") = sLocationCode

                    ' Field n goes to table column n + 1, skipped when column n is named ERRORS or
                    ' LINE; Reading_Date comes from the most recent annotation and stays empty
                    ' before the first one.
                    Do While columnAt <= maxcolumns

                        If targetTable.Columns(columnAt).ColumnName.ToString.ToUpper = "ERRORS" OrElse _
                            targetTable.Columns(columnAt).ColumnName.ToString.ToUpper = "LINE" Then
                        Else
                            row(columnAt + 1) = delimitedLine(columnAt).Trim
                            row("Reading_Date") = sDateTime
                        End If

                        columnAt += 1

                    Loop

                    ' A line containing "finished" is parsed like a data line but its row is never
                    ' added.
                    If Not sInputLine.Contains("finished") Then
                        targetTable.Rows.Add(row)
                    End If

                End If
            Loop

        Catch ex As Exception

            Message.Show(ex)
            bSuccess = False

        Finally
            If sr IsNot Nothing Then
                sr.Close()
            End If
        End Try

        ' Finalizes the Load and unregisters the table
        targetTable.FinalizeLoad()

        Return bSuccess

    End Function

    ''' <summary>
    ''' Reads the whole file at once with no Try block, so any exception reaches the caller, and
    ''' otherwise always returns True. The logger id is the second field of the second line. Data
    ''' starts two lines after the first line whose first field is empty, and each line with at
    ''' least three fields becomes one row of date and transducer A pressure and temperature.
    ''' </summary>
    Private Overloads Function LoadRST(ByVal filename As String, ByVal efd As EddFormatDefinition) As Boolean

        Dim rstTable As EddTable = CType(efd.Tables("RST_DT2011B"), EddTable)
        Dim lines = File.ReadAllLines(filename)
        Dim firstRow = lines(1).Split(","c)
        Dim loggerId = firstRow.Select(Function(field) field).ElementAtOrDefault(1)
        Dim i As Integer
        For i = 0 To lines.Count - 2
            Dim fields = lines(i).Split(","c)
            If fields.Select(Function(field) field).ElementAtOrDefault(0).Equals(String.Empty) Then
                i = i + 2 ' this matches the first point of stationary data
                Exit For
            End If
        Next

        ' If no line had an empty first field, the finished loop leaves i at lines.Count - 1, so
        ' only the last line is examined.
        For i = i To lines.Count - 1
            Dim fields = lines(i).Split(","c)
            Dim columns = fields.Select(Function(field) field)
            If columns.Count > 2 Then
                ' Rows.Add() with no arguments appends an empty row at once; the fields are then
                ' set on the row already in the table.
                Dim row = rstTable.Rows.Add()
                row("datalogger_id") = loggerId
                row("date") = GetRSTDate(columns.ElementAtOrDefault(0))
                row("pressure_transducer_a") = columns.ElementAtOrDefault(1)
                row("pressure_transducer_a_temp") = columns.ElementAtOrDefault(2)
            End If
        Next
        Return True

    End Function

#End Region

#Region "LoadOtherFiles"


    ''' <summary>
    ''' Skips the first line as column headers, then copies each comma-separated field to the table
    ''' column of the same index, skipping columns named ERRORS or LINE. Every later line, blank
    ''' ones included, adds one row. Returns False only when an exception was caught; an empty file
    ''' returns True with no rows.
    ''' </summary>
    Private Overloads Function LoadQEDMP20(ByVal filename As String, ByVal efd As EddFormatDefinition) As Boolean

        Dim bSuccess As Boolean = True
        Dim targetTable As EddTable = CType(efd.Tables.Item("QED_MP20"), EddTable)

        ' Variables required to transcribe the data in the correct format
        Dim sInputLine As String = String.Empty
        Dim sOutputLine As String = String.Empty
        Dim delimitedLine() As String
        Dim delimitedHeaderLine() As String
        Dim sLocationCode As String = String.Empty
        Dim sDateTime As String = String.Empty
        Dim sId As String = String.Empty
        Dim sDepthToWater As String = String.Empty
        Dim sUnit As String = String.Empty
        Dim sr As StreamReader = Nothing

        Try

            ' Initializes the Load and registers the table for the Load and Append functions
            targetTable.InitializeLoad()

            If New FileInfo(filename).Length <= 0 Then Exit Try

            sr = New StreamReader(File.OpenRead(filename), System.Text.Encoding.Default)
            targetTable.Filename = filename
            targetTable.FileExtension = Path.GetExtension(filename)

            Dim separators(1) As Char
            separators(0) = CType(",", Char)
            separators(1) = CType(" ", Char)

            Dim parameters() As String
            Dim sMeasuredParameter As String = String.Empty

            ' Read the file in a String until an array of column names
            sr.BaseStream.Seek(0, SeekOrigin.Begin)

            ' Skips the first line (column headers)
            sInputLine = sr.ReadLine()

            ' Now read the data into the table
            Do While sr.Peek() >= 0

                sInputLine = sr.ReadLine()

                Dim row As DataRow = targetTable.NewRow()
                delimitedLine = sInputLine.Split(CChar(","))

                ' Handle column headers with multiparameters readings
                Dim columnAt As Integer = 0
                Dim maxcolumns As Integer = UBound(delimitedLine)

                Do While columnAt <= maxcolumns

                    If targetTable.Columns(columnAt).ColumnName.ToString.ToUpper = "ERRORS" OrElse _
                        targetTable.Columns(columnAt).ColumnName.ToString.ToUpper = "LINE" Then
                    Else
                        ' A line with more fields than the table has columns throws, which ends
                        ' the load with False.
                        row(columnAt) = delimitedLine(columnAt).Trim
                    End If

                    columnAt += 1

                Loop

                targetTable.Rows.Add(row)


            Loop

        Catch ex As Exception

            Message.Show(ex)
            bSuccess = False

        Finally
            If sr IsNot Nothing Then
                sr.Close()
            End If
        End Try

        ' Finalizes the Load and unregisters the table
        targetTable.FinalizeLoad()

        Return bSuccess

    End Function

    ''' <summary>
    ''' The result only reflects whether the workbook was loaded into the GENERICFIELDRESULTS table.
    ''' Afterwards comment rows are read as labels: a row starting with the comment indicator and
    ''' "date" gives per-column reading names, one with "unit" gives per-column units, and any other
    ''' comment row with a value in column 1 is a sample name and value. Each following row whose
    ''' first cell parses as a date becomes one SensorDataEntry sent to the receiving tab.
    ''' </summary>
    Private Function LoadGenericFieldResults(ByVal filename As String, ByVal efd As EddFormatDefinition) As Boolean
        Dim success As Boolean = False
        success = ExcelFile.LoadWorkbook(filename, efd, "GENERICFIELDRESULTS")
        If success Then
            Dim def = CType(efd, EddFormatDefinition)
            If def.Tables.Contains("GENERICFIELDRESULTS") Then
                ' Prefers the selected tab if it can receive sensor data, otherwise the first tab
                ' that can; with none, nothing is sent and the table keeps its rows.
                Dim selectedTab As IReceiverSensorData = TryCast(SyreRa.EDGE.Forms.Main.GetInstance().GetSelectedITabForm(), IReceiverSensorData)
                If selectedTab Is Nothing Then
                    selectedTab = Main.GetInstance().GetTabs().OfType(Of IReceiverSensorData)().FirstOrDefault()
                End If
                If selectedTab IsNot Nothing Then
                    Dim table As EddTable = CType(def.Tables.Item("GENERICFIELDRESULTS"), EddTable)
                    Dim genericSensor As Sensor = Nothing
                    ' get the generic sensor
                    Dim mgr As SensorManager = SyreRa.EDGE.Forms.Main.GetInstance().GetSensorManager()
                    If mgr IsNot Nothing Then
                        Dim fieldResultsGroup = mgr.GetSensorGroups().Where(Function(x) x.Name = "Field Results").FirstOrDefault()
                        If fieldResultsGroup IsNot Nothing Then
                            genericSensor = fieldResultsGroup.GetSensors.Where(Function(x) x.Name = "Generic Field Results").FirstOrDefault()
                        End If
                    End If
                    ' Without the "Generic Field Results" sensor in the "Field Results" group no
                    ' data is sent, but the table is still emptied below.
                    If genericSensor IsNot Nothing Then
                        genericSensor.HideRowCount = True
                        Dim datesLines As New Dictionary(Of Integer, String)
                        Dim unitsLines As New Dictionary(Of Integer, String)
                        Dim samplesLines As New Dictionary(Of String, String)
                        ' loop through the table's rows
                        For rownum As Integer = 0 To table.Select.Length - 1
                            Dim row As DataRow = table.Select()(rownum)
                            Dim activeDict As Dictionary(Of Integer, String) = Nothing
                            ' Column 1 is the first data column; column 0 holds the row's label or
                            ' date.
                            Dim dataAt As Integer = 1
                            If table.IsCommentRow(row) Then
                                ' Prefix matching ignores case, so the indicator followed by
                                ' "Date" or "DATE" both select the dates map.
                                If row.Item(0).ToString.StartsWith(CommentIndicator(0) & "date", StringComparison.CurrentCultureIgnoreCase) Then
                                    activeDict = datesLines
                                ElseIf row.Item(0).ToString.StartsWith(CommentIndicator(0) & "unit", StringComparison.CurrentCultureIgnoreCase) Then
                                    activeDict = unitsLines
                                Else ' a sample
                                    ' The sample name is the label after the indicator and its
                                    ' value is column 1; only the first row with a given name is
                                    ' kept.
                                    If Not row.IsNull(dataAt) AndAlso Not String.IsNullOrEmpty(row.Item(1).ToString()) Then
                                        ' should have the form of @xxxxx this line is a sample
                                        Dim name As String = row.Item(0).ToString.Substring(CommentIndicator(0).Length)
                                        ' ignore duplicates
                                        If Not samplesLines.ContainsKey(name) Then
                                            samplesLines.Add(name, row.Item(1).ToString)
                                        End If
                                    End If
                                End If
                                If activeDict IsNot Nothing Then
                                    ' Clearing means a later date or unit row replaces the earlier
                                    ' column mapping instead of merging with it, so rows below it
                                    ' use the new labels.
                                    activeDict.Clear()
                                    ' save the row dates
                                    For column As Integer = 1 To table.Columns.Count - 3
                                        ' Scans columns 1 through Count - 3, so the label column
                                        ' and the last two columns are never stored; with 6
                                        ' columns only 1, 2 and 3 are read. Only non-empty cells
                                        ' are kept, keyed by column index.
                                        If Not row.IsNull(column) AndAlso Not String.IsNullOrEmpty(row.Item(column)) Then
                                            ' save the date information trying to skip a possible units column
                                            activeDict.Add(column, row.Item(column).ToString())
                                        End If
                                    Next
                                End If
                            ElseIf datesLines.Count > 0 Then
                                ' save the reading info
                                Dim rowDate As DateTime = DateTime.Now
                                ' Data rows before the first date row are ignored, and rows whose
                                ' first cell does not parse as a date in the current culture are
                                ' skipped.
                                If DateTime.TryParse(row.Item(0).ToString(), rowDate) Then
                                    ' by now we should have a valid reading
                                    Dim entry As New SensorDataEntry(genericSensor, rowDate)

                                    ' Only labeled columns produce values; a column with no unit
                                    ' entry passes Nothing as units, and a null cell adds nothing
                                    ' for that column.
                                    For Each column As Integer In datesLines.Keys
                                        If Not row.IsNull(column) Then
                                            Dim units As String = Nothing
                                            If unitsLines.ContainsKey(column) Then
                                                units = unitsLines(column)
                                            End If
                                            entry.AddEntry(datesLines(column), row.Item(column).ToString(), units)
                                        End If
                                    Next
                                    ' send the reading
                                    selectedTab.ReceiveSensorDataEntry(entry)
                                End If
                            End If
                        Next
                        ' Samples are sent once, after all rows, as a single name-to-value
                        ' dictionary.
                        If samplesLines.Count > 0 Then
                            selectedTab.ReceiveSampleData(samplesLines)
                        End If
                    End If
                    ' Emptying the table and accepting changes leaves it with no rows once the
                    ' data has been handed to the tab.
                    table.Rows.Clear()
                    table.AcceptChanges()
                End If
            End If
        End If
        Return success
    End Function
#End Region

#Region "LoadGeokon"

    ''' <summary>
    ''' Treats the first line as the header: it must contain columns starting with "Data logger ID"
    ''' and "Date and Time", while battery voltage, internal temperature and the four transducer
    ''' reading and temperature columns are optional. Every later line becomes one row, and optional
    ''' values are written only when they parse as a Double. A missing required column shows a
    ''' message and stops reading, yet the method still returns True; a caught exception returns
    ''' False, and rows added before it stay in the table.
    ''' </summary>
    Private Function LoadGeokon(filename As String, geokonTable As DataTable) As Boolean
        Dim success As Boolean = False

        Dim sr As StreamReader = Nothing
        Try
            sr = New StreamReader(filename)
            Dim foundHeader As Boolean = False
            Dim dataLoggerColumn As Integer = -1
            Dim dateColumn As Integer = -1
            Dim batteryVoltageColumn As Integer = -1
            Dim internalTemperatureColumn As Integer = -1
            Dim transAColumn As Integer = -1
            Dim transBColumn As Integer = -1
            Dim transCColumn As Integer = -1
            Dim transDColumn As Integer = -1
            Dim transATempColumn As Integer = -1
            Dim transBTempColumn As Integer = -1
            Dim transCTempColumn As Integer = -1
            Dim transDTempColumn As Integer = -1
            ' An empty file gives Nothing here, so the loop is skipped and the method returns True
            ' with no rows.
            Dim geokonLine As String = sr.ReadLine
            ' loop through each
            While geokonLine IsNot Nothing
                Dim fields() As String = geokonLine.Split(","c)
                If fields.Count > 0 Then
                    If foundHeader Then
                        Dim newRow As DataRow = geokonTable.NewRow
                        ' done with the header, insert the data row
                        newRow("datalogger_id") = fields(dataLoggerColumn)
                        newRow("date") = GetGeokonDate(fields(dateColumn))
                        ' Serves only as scratch output for TryParse; the battery voltage stores
                        ' the parsed Double, the other optional columns store the original text.
                        Dim tmp As Double = -1
                        If batteryVoltageColumn >= 0 AndAlso Double.TryParse(fields(batteryVoltageColumn), tmp) Then
                            newRow("battery_voltage") = tmp
                        End If
                        If internalTemperatureColumn >= 0 AndAlso Double.TryParse(fields(internalTemperatureColumn), tmp) Then
                            newRow("internal_temperature") = fields(internalTemperatureColumn)
                        End If
                        If transAColumn >= 0 AndAlso Double.TryParse(fields(transAColumn), tmp) Then
                            newRow("pressure_transducer_a") = fields(transAColumn)
                        End If
                        If transBColumn >= 0 AndAlso Double.TryParse(fields(transBColumn), tmp) Then
                            newRow("pressure_transducer_b") = fields(transBColumn)
                        End If
                        If transCColumn >= 0 AndAlso Double.TryParse(fields(transCColumn), tmp) Then
                            newRow("pressure_transducer_c") = fields(transCColumn)
                        End If
                        If transDColumn >= 0 AndAlso Double.TryParse(fields(transDColumn), tmp) Then
                            newRow("pressure_transducer_d") = fields(transDColumn)
                        End If
                        If transATempColumn >= 0 AndAlso Double.TryParse(fields(transATempColumn), tmp) Then
                            newRow("pressure_transducer_a_temp") = fields(transATempColumn)
                        End If
                        If transBTempColumn >= 0 AndAlso Double.TryParse(fields(transBTempColumn), tmp) Then
                            newRow("pressure_transducer_b_temp") = fields(transBTempColumn)
                        End If
                        If transCTempColumn >= 0 AndAlso Double.TryParse(fields(transCTempColumn), tmp) Then
                            newRow("pressure_transducer_c_temp") = fields(transCTempColumn)
                        End If
                        If transDTempColumn >= 0 AndAlso Double.TryParse(fields(transDTempColumn), tmp) Then
                            newRow("pressure_transducer_d_temp") = fields(transDTempColumn)
                        End If
                        geokonTable.Rows.Add(newRow)
                    Else
                        ' find our header row
                        For i = 0 To fields.Length - 1
                            ' Columns are matched by prefix, so a header with extra text after the
                            ' label still matches; a later duplicate header overwrites the earlier
                            ' index.
                            If fields(i).StartsWith("Data logger ID") Then
                                dataLoggerColumn = i
                            ElseIf fields(i).StartsWith("Date and Time") Then
                                dateColumn = i
                            ElseIf fields(i).StartsWith("Battery Voltage") Then
                                batteryVoltageColumn = i
                            ElseIf fields(i).StartsWith("Internal Temperature") Then
                                internalTemperatureColumn = i
                            ElseIf fields(i).StartsWith("Pressure Transducer A Digit Reading") Then
                                transAColumn = i
                            ElseIf fields(i).StartsWith("Pressure Transducer B Digit Reading") Then
                                transBColumn = i
                            ElseIf fields(i).StartsWith("Pressure Transducer C Digit Reading") Then
                                transCColumn = i
                            ElseIf fields(i).StartsWith("Pressure Transducer D Digit Reading") Then
                                transDColumn = i
                            ElseIf fields(i).StartsWith("Pressure Transducer A Temperature") Then
                                transATempColumn = i
                            ElseIf fields(i).StartsWith("Pressure Transducer B Temperature") Then
                                transBTempColumn = i
                            ElseIf fields(i).StartsWith("Pressure Transducer C Temperature") Then
                                transCTempColumn = i
                            ElseIf fields(i).StartsWith("Pressure Transducer D Temperature") Then
                                transDTempColumn = i
                            End If
                        Next
                        ' dataLoggerColumn & dateColumn are required all the others are optional
                        If dataLoggerColumn < 0 OrElse dateColumn < 0 Then
                            ' Only the first line is checked as a header, so any preamble line
                            ' before it ends the read here.
                            MessageBox.Show(My.Resources.Resources.UnableToFindDateIDColumn)
                            foundHeader = False
                            Exit While
                        Else
                            foundHeader = True
                        End If
                    End If
                End If
                geokonLine = sr.ReadLine()
            End While
            success = True
        Catch ex As Exception
            Message.Show(ex)
        Finally
            If sr IsNot Nothing Then
                sr.Close()
            End If
        End Try
        Return success
    End Function
    ''' <summary>
    ''' Walks backward so RemoveAt does not shift rows not yet visited, removing rows whose first
    ''' column is null or reads "datalogger id" in any case; AcceptChanges then commits the
    ''' remaining rows.
    ''' </summary>
    Private Sub RemoveGeokonHeaders(geokonTable As DataTable)
        For i As Integer = geokonTable.Rows.Count - 1 To 0 Step -1
            If geokonTable.Rows(i).IsNull(0) OrElse geokonTable.Rows(i).Item(0).ToString.ToLower.Equals("datalogger id") Then
                geokonTable.Rows.RemoveAt(i)
            End If
        Next
        geokonTable.AcceptChanges()
    End Sub
#End Region


#Region "GetSeriesId"
    ''' <summary>
    ''' Each getter here passes its fixed series name verbatim, with the casing written, to
    ''' GetSeriesId together with the logger id of the row.
    ''' </summary>
    Public Function GetBatteryVoltageSeriesId(eddRow As DataRow) As Object
        Return GetSeriesId(eddRow, "BATTERY_VOLTAGE")
    End Function

    Public Function GetInternalTemperatureSeriesId(eddRow As DataRow) As Object
        Return GetSeriesId(eddRow, "INTERNAL_TEMPERATURE")
    End Function

    Public Function GetTransducerASeriesId(eddRow As DataRow) As Object
        Return GetSeriesId(eddRow, "TRANSDUCER_A")
    End Function

    Public Function GetTransducerATempSeriesId(eddRow As DataRow) As Object
        Return GetSeriesId(eddRow, "TRANSDUCER_A_TEMP")
    End Function


    ''' <summary>
    ''' The pressure names for transducers A and B are written in mixed case, unlike those for C and
    ''' D; the string is passed on unchanged.
    ''' </summary>
    Public Function GetTransducerAPressureSeriesId(eddRow As DataRow) As Object
        Return GetSeriesId(eddRow, "TRANSDUCER_A_Pressure")
    End Function

    Public Function GetTransducerAWaterDepthSeriesId(eddRow As DataRow) As Object
        Return GetSeriesId(eddRow, "TRANSDUCER_A_WATER_DEPTH")
    End Function

    Public Function GetTransducerAWaterElevSeriesId(eddRow As DataRow) As Object
        Return GetSeriesId(eddRow, "TRANSDUCER_A_WATER_ELEV")
    End Function

    Public Function GetTransducerBSeriesId(eddRow As DataRow) As Object
        Return GetSeriesId(eddRow, "TRANSDUCER_B")
    End Function

    Public Function GetTransducerBTempSeriesId(eddRow As DataRow) As Object
        Return GetSeriesId(eddRow, "TRANSDUCER_B_TEMP")
    End Function


    Public Function GetTransducerBPressureSeriesId(eddRow As DataRow) As Object
        Return GetSeriesId(eddRow, "TRANSDUCER_B_Pressure")
    End Function

    Public Function GetTransducerBWaterDepthSeriesId(eddRow As DataRow) As Object
        Return GetSeriesId(eddRow, "TRANSDUCER_B_WATER_DEPTH")
    End Function

    Public Function GetTransducerBWaterElevSeriesId(eddRow As DataRow) As Object
        Return GetSeriesId(eddRow, "TRANSDUCER_B_WATER_ELEV")
    End Function

    Public Function GetTransducerCSeriesId(eddRow As DataRow) As Object
        Return GetSeriesId(eddRow, "TRANSDUCER_C")
    End Function

    Public Function GetTransducerCTempSeriesId(eddRow As DataRow) As Object
        Return GetSeriesId(eddRow, "TRANSDUCER_C_TEMP")
    End Function

    Public Function GetTransducerCPressureSeriesId(eddRow As DataRow) As Object
        Return GetSeriesId(eddRow, "TRANSDUCER_C_PRESSURE")
    End Function

    Public Function GetTransducerCWaterDepthSeriesId(eddRow As DataRow) As Object
        Return GetSeriesId(eddRow, "TRANSDUCER_C_WATER_DEPTH")
    End Function

    Public Function GetTransducerCWaterElevSeriesId(eddRow As DataRow) As Object
        Return GetSeriesId(eddRow, "TRANSDUCER_C_WATER_ELEV")
    End Function

    Public Function GetTransducerDSeriesId(eddRow As DataRow) As Object
        Return GetSeriesId(eddRow, "TRANSDUCER_D")
    End Function

    Public Function GetTransducerDTempSeriesId(eddRow As DataRow) As Object
        Return GetSeriesId(eddRow, "TRANSDUCER_D_TEMP")
    End Function

    Public Function GetTransducerDPressureSeriesId(eddRow As DataRow) As Object
        Return GetSeriesId(eddRow, "TRANSDUCER_D_PRESSURE")
    End Function

    Public Function GetTransducerDWaterDepthSeriesId(eddRow As DataRow) As Object
        Return GetSeriesId(eddRow, "TRANSDUCER_D_WATER_DEPTH")
    End Function

    Public Function GetTransducerDWaterElevSeriesId(eddRow As DataRow) As Object
        Return GetSeriesId(eddRow, "TRANSDUCER_D_WATER_ELEV")
    End Function

    ''' <summary>
    ''' Looks up the id for the series named in the target row's series_name column under this row's
    ''' logger id. When the lookup gives Nothing or DBNull, a new id is taken from the connection
    ''' and stored in seriesIds under logger id, underscore, series name, e.g. logger "L7" with
    ''' series "TRANSDUCER_A" gives the key "L7_TRANSDUCER_A".
    ''' </summary>
    Public Function GetNewLoggerSeriesId(eddRow As DataRow, targetRow As DataRow) As Object
        Dim loggerId As String = GetLoggerId(eddRow).ToString()
        Dim seriesName As String = targetRow("series_name").ToString()
        Dim sid = GetSeriesId(eddRow, seriesName, loggerId)
        If sid Is Nothing OrElse sid Is DBNull.Value Then
            sid = Efd.package.Connection.NewId(CType(31, SyreRa.Common.Data.Connection.Ids))
            seriesIds(loggerId & "_" & seriesName) = sid
        End If
        Return sid
    End Function


    ''' <summary>
    ''' Converts the row's logger id to a string with CStr before the three-argument lookup.
    ''' </summary>
    Private Function GetSeriesId(eddRow As DataRow, seriesName As String) As Object
        Return GetSeriesId(eddRow, seriesName, CStr(GetLoggerId(eddRow)))
    End Function
#End Region

End Class
