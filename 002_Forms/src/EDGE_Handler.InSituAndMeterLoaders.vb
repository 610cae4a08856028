' Supplies row-level callbacks for an EDD import, each taking the current EDD row and its target
' row, for in-situ meter readings and equipment records, plus loaders for several data-logger file
' formats. The in-situ callbacks form a chain: the test id needs the test date and the sample id,
' the sample id needs the sample code found in dt_sample, and every IsPopulatedInsitu check needs
' that sample to exist. Static locals hold the last key and result between calls on the same
' handler instance, so rows processed in order reuse the earlier lookups. The units dictionary is
' filled once by ProcessInSituUnits from the EDD's unit row and then read by GetUnit. Most loaders
' hand the file to an Import routine when IsEdge is set, while LoadMS5New parses its CSV file
' directly into the field logger table.
Imports System.IO
Imports System.Text
Imports SyreRa.Common
Imports SyreRa.EDGE
Imports SyreRa.EDGE.Extra
Imports SyreRa.EDGE.Extra.DataLoggers
Imports SyreRa.EDGE.Forms
Imports SyreRa.EDP

Partial Public Class EDGE_Handler
    Inherits EddCustomHandler

#Region "Global Variables"

#End Region

#Region "In-situ Global Variables"

#End Region


#Region "Generic Methods"

    ''' <summary>
    ''' Determine if record is reportable based on sys_loc_code, Date, and time elapsed.
    ''' When the next record has the same sys_loc_code and Date we need to verify that its time elapsed is not greater than the current time elapsed.
    ''' When this is not true, or the time elapsed cannot be read, the record is not reportable.
    ''' </summary>
    ''' <param name="eddRow">Current EDD record</param>
    ''' <param name="targetRow">Target record</param>
    ''' <returns>"Y"-Reportable; "N"-Not Reportable.</returns>
    Public Function CheckReportable(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As String

        'result variable
        Dim result As String = "Y"

        ' The default of "Y" stays in place when the row is the last one in its table, or when the
        ' next row is at a different location or date. Any exception is swallowed, so the method
        ' returns whatever result held at that moment.
        Try

            'index of the next record in the EDD
            Dim currentRowIndex As Integer = eddRow.Table.Rows.IndexOf(eddRow) + 1

            'verify sys_loc_code and Date are the same for both current and next rows
            If eddRow.Table.Rows.Count > currentRowIndex AndAlso
                eddRow.Table.Rows(currentRowIndex)("sys_loc_code").Equals(eddRow("sys_loc_code")) AndAlso
                eddRow.Table.Rows(currentRowIndex)("Date").Equals(eddRow("Date")) Then

                ' timeElapsed1 holds the next row's value and timeElapsed2 holds the current row's
                ' value.
                Dim timeElapsed1 As Double
                Dim timeElapsed2 As Double

                If Double.TryParse(eddRow.Table.Rows(currentRowIndex)("time_elapsed").ToString, timeElapsed1) AndAlso
                    Double.TryParse(eddRow("time_elapsed").ToString, timeElapsed2) Then

                    ' Example: current 5.0 and next 10.0 gives "N"; current 5.0 and next 3.0
                    ' leaves "Y". Equal values also stay "Y".
                    If timeElapsed1 > timeElapsed2 Then
                        result = "N"
                    End If

                Else

                    ' If either time_elapsed fails to parse as a number, the row is marked not
                    ' reportable.
                    result = "N"

                End If

            End If

        Catch ex As Exception

        End Try

        Return result

    End Function

#End Region


#Region "In-situ Methods"

    ''' <summary>
    ''' Joins Date and Time into one string and parses it with the current culture, then re-emits it
    ''' as short date plus short time. The result is Nothing when either column is null or the text
    ''' does not parse. GetInsituTestId uses this string as its cache key and as its analysis_date
    ''' filter value.
    ''' </summary>
    Public Function GetInsituTestDate(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As String

        Dim sTestDate As String = Nothing
        Dim tTestDate As DateTime = DateTime.MinValue

        If Not eddRow.IsNull("Date") AndAlso Not eddRow.IsNull("Time") AndAlso
           DateTime.TryParse(String.Format("{0} {1}", eddRow("Date").ToString(), eddRow("Time").ToString()), tTestDate) Then
            sTestDate = tTestDate.ToShortDateString() + " " + tTestDate.ToShortTimeString()
        End If

        Return sTestDate
    End Function

    ''' <summary>
    ''' Finds the earliest dt_sample row at the same sys_loc_code whose sample_date lies between the
    ''' EDD row's test time and midnight of the next day. The Static matchCode keeps the last answer
    ''' for this handler instance.
    ''' </summary>
    Public Function GetInsituSampleCode(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As String
        Static matchCode As String = Nothing

        ' don't redo this if this record exists
        If _lastSampleDataRow IsNot eddRow Then
            ' Reset first, so a failed parse or a missing dt_sample table yields Nothing rather
            ' than the code from an earlier row.
            matchCode = Nothing
            Dim testDateTime As DateTime = DateTime.MinValue
            If Not eddRow.IsNull("Date") AndAlso Not eddRow.IsNull("Time") AndAlso
           targetRow.Table.DataSet.Tables.Contains("dt_sample") AndAlso
           DateTime.TryParse(String.Format("{0} {1}", eddRow("Date").ToString(), eddRow("Time").ToString()), testDateTime) Then
                Dim sampleTable As DataTable = targetRow.Table.DataSet.Tables("dt_sample")
                ' Single quotes in the location code are doubled for the Select filter. The lower
                ' bound uses the "g" format (short date and short time). The upper bound is the
                ' next day's date with no time, i.e. midnight. Example: a test at 14:30 matches
                ' samples at 14:30 or later that day, but not ones taken earlier that day.
                Dim sampleSelect As String = String.Format("sys_loc_code = '{0}' and sample_date >= #{1}# and sample_date < #{2}#", eddRow("sys_loc_code").ToString().Replace("'", "''"), testDateTime.ToString("g"), testDateTime.AddDays(1).ToString("MM/dd/yy"))
                ' The rows are sorted by sample_date, so element 0 is the first sample at or after
                ' the test time.
                Dim sampleSelects As DataRow() = sampleTable.Select(sampleSelect, "sample_date")
                If sampleSelects.Length > 0 Then
                    matchCode = CType(sampleSelects(0)("sys_sample_code"), String)
                End If
            End If
        End If

        Return matchCode
    End Function

    ''' <summary>
    ''' Turns the sample code into dt_sample's sample_id and returns it as a string, with "-1" when
    ''' nothing matches. The lookup runs only when the code differs from the previous call's code.
    ''' Consecutive rows that share a location and day therefore reuse the cached id.
    ''' </summary>
    Public Function GetInsituSampleId(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As String
        Static lastSampleCode As String = String.Empty
        Static sampleId As Integer

        Dim nextSampleCode As String = GetInsituSampleCode(eddRow, targetRow)
        ' lastSampleCode starts as an empty string, so the first call always does the lookup,
        ' including a first call whose code is Nothing.
        If Not String.Equals(lastSampleCode, nextSampleCode) Then
            lastSampleCode = nextSampleCode
            If lastSampleCode Is Nothing Then
                sampleId = -1
            Else
                ' Only a non-Nothing code reaches this line, and a non-Nothing code can only come
                ' from dt_sample, so that table exists here.
                Dim sampleRows As DataRow() = targetRow.Table.DataSet.Tables("dt_sample").Select(String.Format("sys_sample_code = '{0}'", lastSampleCode.Replace("'", "''")))
                If sampleRows.Count > 0 Then
                    sampleId = CType(sampleRows(0)("sample_id"), Integer)
                Else
                    sampleId = -1
                End If
            End If
        End If

        Return CStr(sampleId)
    End Function

    ''' <summary>
    ''' Finds dt_test's test_id for the current sample and test date and returns it as a string,
    ''' with "-1" when no row matches. The cache is keyed only on the formatted test date. A row
    ''' with the same date string as the previous call reuses the earlier test id without checking
    ''' the sample again.
    ''' </summary>
    Public Function GetInsituTestId(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As String
        Static lastKey As String = String.Empty
        Static testId As Integer

        Dim nextKey As String = GetInsituTestDate(eddRow, targetRow)

        If Not String.Equals(lastKey, nextKey) Then
            lastKey = nextKey
            ' analysis_date is compared with the formatted date string. A Nothing key formats as
            ' an empty value in the filter.
            Dim rows As DataRow() = targetRow.Table.DataSet.Tables("dt_test").Select(String.Format("sample_id = '{0}' and analysis_date = '{1}'", GetInsituSampleId(eddRow, targetRow).Replace("'", "''"), lastKey))
            If rows.Length > 0 Then
                testId = CType(rows(0)("test_id"), Integer)
            Else
                testId = -1
            End If
        End If

        Return CStr(testId)
    End Function



    ''' <summary>
    ''' Sample existence rests entirely on GetInsituSampleId, so it follows that method's caching
    ''' and its "-1" sentinel.
    ''' </summary>
    Public Function InSituSampleExists(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As Boolean
        Return (GetInsituSampleId(eddRow, targetRow) <> "-1")
    End Function

    ''' <summary>
    ''' Fills the units dictionary once per handler instance for the seven in-situ columns. In this
    ''' code only IsPopulatedInsituPH calls it, so units are available only after that check has run
    ''' at least once.
    ''' </summary>
    Private Sub ProcessInSituUnits(ByVal eddRow As DataRow, ByVal targetRow As DataRow)

        If Not _inSituUnistStored Then
            Try

                ' A fresh dictionary is needed because StoreUnits uses Add, which would throw on a
                ' key that is already present.
                units = New Dictionary(Of String, String)
                Dim sToStore As List(Of String) = New List(Of String)()
                sToStore.Add("ph")
                sToStore.Add("Temperature")
                sToStore.Add("DO")
                sToStore.Add("pressure")
                sToStore.Add("ORP")
                sToStore.Add("EC")
                sToStore.Add("conductivity")
                StoreUnits(targetRow.Table.DataSet, eddRow, sToStore)

            Catch ex As Exception
            End Try

            ' The flag is set even when StoreUnits threw. There is no retry, and any units stored
            ' before the failure remain.
            _inSituUnistStored = True

        End If

    End Sub

    ''' <summary>
    ''' Loads the units on first use, then reports pH as present only when a matching sample exists
    ''' and the pH cell is not null.
    ''' </summary>
    Public Function IsPopulatedInsituPH(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As Boolean
        ProcessInSituUnits(eddRow, targetRow)
        Return InSituSampleExists(eddRow, targetRow) AndAlso Not eddRow.IsNull("ph")
    End Function

    ''' <summary>
    ''' Each GetInsitu...CasRN method passes the EDD table name as the section and the column name
    ''' as the parameter to GetTestCasRN.
    ''' </summary>
    Public Function GetInsituPHCasRN(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As String
        Return GetTestCasRN(targetRow.Table.DataSet, eddRow.Table.TableName, "ph")
    End Function

    Public Function GetInsituPHUnit(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As String
        Return GetUnit("ph")
    End Function

    ''' <summary>
    ''' The remaining IsPopulatedInsitu checks follow the pH pattern without loading units. Each
    ''' needs a found sample and a non-null value in its own column.
    ''' </summary>
    Public Function IsPopulatedInsituTemp(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As Boolean

        Return InSituSampleExists(eddRow, targetRow) AndAlso Not eddRow.IsNull("Temperature")
    End Function

    Public Function GetInsituTempCasRN(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As String
        Return GetTestCasRN(targetRow.Table.DataSet, eddRow.Table.TableName, "Temperature")
    End Function

    ''' <summary>
    ''' Each GetInsitu...Unit method returns the unit stored for its column, or an empty string when
    ''' the unit row had no value there.
    ''' </summary>
    Public Function GetInsituTempUnit(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As String
        Return GetUnit("Temperature")
    End Function

    Public Function IsPopulatedInsituDO(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As Boolean

        Return InSituSampleExists(eddRow, targetRow) AndAlso Not eddRow.IsNull("DO")
    End Function

    Public Function GetInsituDOCasRN(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As String
        Return GetTestCasRN(targetRow.Table.DataSet, eddRow.Table.TableName, "DO")
    End Function

    Public Function GetInsituDOUnit(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As String
        Return GetUnit("DO")
    End Function

    Public Function IsPopulatedInsituPressure(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As Boolean

        Return InSituSampleExists(eddRow, targetRow) AndAlso Not eddRow.IsNull("pressure")
    End Function

    Public Function GetInsituPressureCasRN(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As String
        Return GetTestCasRN(targetRow.Table.DataSet, eddRow.Table.TableName, "pressure")
    End Function

    Public Function GetInsituPressureUnit(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As String
        Return GetUnit("pressure")
    End Function

    Public Function IsPopulatedInsituORP(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As Boolean

        Return InSituSampleExists(eddRow, targetRow) AndAlso Not eddRow.IsNull("ORP")
    End Function

    Public Function GetInsituORPCasRN(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As String

        Return GetTestCasRN(targetRow.Table.DataSet, eddRow.Table.TableName, "ORP")

    End Function

    Public Function GetInsituORPUnit(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As String

        Return GetUnit("ORP")

    End Function

    Public Function IsPopulatedInsituEC(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As Boolean

        Return InSituSampleExists(eddRow, targetRow) AndAlso Not eddRow.IsNull("EC")
    End Function

    Public Function GetInsituECCasRN(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As String

        Return GetTestCasRN(targetRow.Table.DataSet, eddRow.Table.TableName, "EC")

    End Function

    Public Function GetInsituECUnit(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As String

        Return GetUnit("EC")

    End Function

    Public Function IsPopulatedInsituCon(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As Boolean

        Return InSituSampleExists(eddRow, targetRow) AndAlso Not eddRow.IsNull("conductivity")
    End Function

    Public Function GetInsituConCasRN(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As String

        Return GetTestCasRN(targetRow.Table.DataSet, eddRow.Table.TableName, "conductivity")

    End Function

    Public Function GetInsituConUnit(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As String

        Return GetUnit("conductivity")

    End Function

#End Region

#Region "Equipment Methods"

    ''' <summary>
    ''' Confirm in the record is for activity type Equipment.
    ''' </summary>
    ''' <param name="eddRow">Current EDD record</param>
    ''' <returns>TRUE if this is an Equipment record; otherwise FALSE.</returns>
    Public Function IsEquipment(ByVal eddRow As DataRow) As Boolean

        ' Matches by exact, case-sensitive string comparison against equipmentActivityType.
        Return eddRow("activity_type").ToString.Equals(equipmentActivityType)

    End Function

    ''' <summary>
    ''' Return the value of the parameter_value for the activity_type of Equipment and parameter_code of Status.
    ''' </summary>
    ''' <param name="eddRow">Current EDD record</param>
    ''' <returns>Value of parameter_value for activity_type Equipment and paramter_code Status.</returns>
    Public Function GetEquipmentStatus(ByVal eddRow As DataRow) As String

        ' An empty string is returned for every row that is not an equipment status row.
        Dim equipmentStatus As String = String.Empty

        ' The non-short-circuit And evaluates both comparisons, and the result is true only when
        ' both match.
        If eddRow("activity_type").ToString.Equals(equipmentActivityType) And eddRow("parameter_code").ToString.Equals(equipmentActivityStatus) Then
            equipmentStatus = eddRow("parameter_value").ToString
        End If

        Return equipmentStatus

    End Function

    ''' <summary>
    ''' Return the value of the measurement_date for the activity_type of Equipment, parameter_code of Installed, and that has a parameter_value.
    ''' </summary>
    ''' <param name="eddRow">Current EDD record.</param>
    ''' <returns>Value of the measurement_date for the activity_type of Equiipment, parameter_code of Installed, and that has a parameter_value.</returns>
    Public Function GetEquipmentInstallDate(ByVal eddRow As DataRow) As String

        ' An empty string is returned unless the row is an equipment install row with a non-empty
        ' parameter_value.
        Dim installDate As String = String.Empty

        If (eddRow("activity_type").ToString.Equals(equipmentActivityType) And _
            eddRow("parameter_code").ToString.Equals(equipmentActivityInstalled)) AndAlso _
            eddRow("parameter_value").ToString.Length > 0 Then

            ' The measurement_date cell is returned as its ToString form, without reformatting.
            installDate = eddRow("measurement_date").ToString

        End If

        Return installDate

    End Function

#End Region

    ''' <summary>
    ''' Lookup is by exact key, so the column name must match the case used when the unit was
    ''' stored. The units dictionary must already exist, which ProcessInSituUnits ensures.
    ''' </summary>
    Public Function GetUnit(ByVal colName As String) As String

        Dim result As String

        If units.ContainsKey(colName) Then
            result = units(colName)
        Else
            result = String.Empty
        End If

        Return result

    End Function


    ''' <summary>
    ''' Rows whose sys_loc_code column starts with the comment indicator followed by 'Unit_Row' will cause the units to be stored
    ''' The value stored is the first 15 charcters of the unit.
    ''' </summary>
    ''' <param name="eddRow">The current EDD record</param>
    ''' <param name="colName">The column name to store the unit for</param>
    Public Sub StoreUnit(ByVal eddRow As DataRow, ByVal colName As String)
        ' Scans the whole EDD table from the top and stops at the first unit row. If there is no
        ' unit row, nothing is stored.
        For Each row As DataRow In eddRow.Table.Rows
            ' Only the first character of CommentIndicator is used as the prefix, e.g. a row whose
            ' sys_loc_code begins with that character followed by "Unit_Row".
            If row("sys_loc_code").ToString.StartsWith(CommentIndicator(0).ToString & "Unit_Row") Then
                Dim unit As String = row(colName).ToString
                If unit.Length > 15 Then
                    ' Example: "milligrams per liter" (20 characters) is stored as "milligrams per
                    ' " (15 characters).
                    unit = unit.Substring(0, 15)
                End If
                ' Add throws if colName already has a unit, so each column can be stored at most
                ' once per dictionary.
                units.Add(colName, unit)
                Return
            End If
        Next
    End Sub

    ''' <summary>
    ''' Rows whose sys_loc_code column starts with the comment indicator followed by 'Unit_Row' will cause the units to be stored
    ''' The value stored is the first 15 charcters of the unit.
    ''' </summary>
    ''' <param name="targetDataset">The target dataset</param>
    ''' <param name="eddRow">The current EDD record</param>
    ''' <param name="colnames">A list of column names to store units for</param>    
    Public Sub StoreUnits(ByVal targetDataset As DataSet, ByVal eddRow As DataRow, ByVal colNames As List(Of String))

        ' Only the first unit row in the EDD table is used. Columns whose cell in that row is null
        ' get no entry, and GetUnit then returns an empty string for them.
        For Each row As DataRow In eddRow.Table.Rows
            If row("sys_loc_code").ToString.StartsWith(CommentIndicator(0).ToString & "Unit_Row") Then
                For Each column As String In colNames
                    If Not row.IsNull(column) Then
                        Dim unit As String = row(column).ToString
                        ' check for REMAP TO
                        unit = GetRemapTestUnit(targetDataset, unit, eddRow.Table.TableName)
                        If unit.Length > 15 Then
                            unit = unit.Substring(0, 15)
                        End If
                        units.Add(column, unit)
                    End If
                Next
                ' Returning here ignores any later rows that also carry the unit-row prefix.
                Return
            End If
        Next
    End Sub

    ''' <summary>
    ''' Looks up rt_remap_detail for a unit remap whose remap_code equals the section name and whose
    ''' external_value equals the unit. Both values have single quotes doubled for the filter, and
    ''' Nothing is treated as empty. The first match's internal_value replaces the unit only when it
    ''' is non-null and non-empty. Otherwise, or when the table is absent, the unit comes back
    ''' unchanged.
    ''' </summary>
    Public Function GetRemapTestUnit(ByVal targetDataset As DataSet, ByVal unit As String, ByVal sectionName As String) As String
        Dim remappedUnit As String = unit
        If targetDataset.Tables.Contains("rt_remap_detail") Then
            Dim remaps As DataRow() = targetDataset.Tables("rt_remap_detail").Select(String.Format("remap_code = '{0}' and external_field = 'unit' and external_value = '{1}'", If(sectionName, String.Empty).Replace("'", "''"), If(remappedUnit, String.Empty).Replace("'", "''")))
            If remaps.Length > 0 AndAlso Not remaps(0).IsNull("internal_value") Then
                Dim remapValue As String = remaps(0)("internal_value").ToString()
                If Not String.IsNullOrEmpty(remapValue) Then
                    remappedUnit = remapValue
                End If
            End If
        End If
        Return remappedUnit
    End Function

    ''' <summary>
    ''' Load a Horiba U data logger file into the field logger section.
    ''' </summary>
    ''' <param name="filename">The data logger file</param>
    ''' <param name="efd">The EDD format definition</param>
    ''' <returns>TRUE if the file was imported; otherwise FALSE.</returns>
    Private Function LoadHoribaU(ByVal filename As String, ByVal efd As EddFormatDefinition) As Boolean

        Dim result As Boolean = False

        ' Nothing is imported outside EDGE, and the method then returns False. The actual parsing
        ' is done by Import.ImportHoribaU into the field logger section.
        If IsEdge Then
            Dim tabList As List(Of ITabForm) = Main.GetInstance().GetTabs()
            Dim tab As ITabForm = tabList.FirstOrDefault(Function(x) x.Name = TABLE_FIELD_LOGGER_DATA)
            If tab IsNot Nothing Then
                Dim fake As New EventArgsEdd()
                fake.Edd = efd
                fake.Rvf = efd.package
            End If

            result = Import.ImportHoribaU(filename, efd, TABLE_FIELD_LOGGER_DATA)
        End If

        Return result

    End Function
    ''' <summary>
    ''' Parses an MS5 CSV export directly into the field logger section. The file holds a header row
    ''' of parameter names, a units row, one skipped line, then data lines. Annotation lines and a
    ''' "Recovery finished" line are recognised among the data lines.
    ''' </summary>
    Private Function LoadMS5New(ByVal filename As String, ByVal efd As EddFormatDefinition) As Boolean

        Dim result As Boolean = False

        ' get target section
        Dim fieldDataTable As EddTable = CType(efd.Tables(TABLE_FIELD_LOGGER_DATA), EddTable)

        Dim annotation As String = String.Empty
        Dim line As String
        Dim datestring As String = String.Empty
        Dim timestring As String = String.Empty
        Dim columns As String()
        ' colIndex maps each target column, starting at 3, to the source CSV column it was taken
        ' from. It is built from the header row and reused for the units row and every data row.
        Dim colIndex As New List(Of Integer)
        Dim stream As StreamReader = Nothing

        Try

            ' InitializeLoad is paired with FinalizeLoad after the Try block, and FinalizeLoad
            ' runs whether the parse succeeds or fails.
            fieldDataTable.InitializeLoad()
            ' The file is read with the platform's default encoding and closed in the Finally
            ' block.
            stream = New StreamReader(File.OpenRead(filename), Encoding.Default)

            ' RPT - CASRN
            ' RPT - Units
            While stream.Peek >= 0
                line = stream.ReadLine()

                'Store the Cas row and Unit Row. The cas values are Salin, Diss. O2, v, Diss. O2, Diss. O2 Sat., Cond., Depth, Sal, and Density.  
                'The units are in the line below the Cas values on the files.  We are getting the index values of each Cas Value and refering to that when importing
                If line.StartsWith("Date") Then
                    Dim ccount As Integer = 0
                    Dim newRow As DataRow = fieldDataTable.NewRow()
                    newRow(0) = CommentIndicator(0).ToString & "casrn"
                    columns = line.Split(","c)
                    ' Only source columns from index 4 onward that have a non-empty header are
                    ' kept, packed left into target columns from 3. Example:
                    ' "Date,Time,A,Elapsed,Temp,,pH" gives colIndex [4, 6], with Temp in column 3
                    ' and pH in column 4.
                    For i As Integer = 4 To columns.Length - 1
                        If Not String.IsNullOrEmpty(columns(i)) Then
                            colIndex.Add(i)
                            newRow(3 + ccount) = columns(i)
                            ccount += 1
                        End If
                    Next
                    fieldDataTable.Rows.Add(newRow)

                    'Storing the units row.
                    line = stream.ReadLine()
                    newRow = fieldDataTable.NewRow()
                    newRow(0) = CommentIndicator(0).ToString & "unit"
                    columns = line.Split(","c)
                    For i As Integer = 0 To colIndex.Count - 1
                        ' The units line must have at least as many cells as the largest recorded
                        ' index, or an index exception is caught below and the load fails.
                        newRow(3 + i) = columns(colIndex(i))
                    Next
                    fieldDataTable.Rows.Add(newRow)
                    Exit While
                End If
            End While

            ' skip next line
            stream.ReadLine()

            While stream.Peek >= 0

                line = stream.ReadLine()

                ' The text after the first colon, trimmed of commas and spaces, becomes the
                ' annotation. It is written into column 0 of every following data row until
                ' another annotation line replaces it.
                If line.StartsWith("Annotation at") Then

                    ' potential annotation
                    Dim idx As Integer = line.IndexOf(":"c)
                    annotation = line.Substring(idx + 1).ToString.Trim(","c).Trim()

                ElseIf line.StartsWith("Recovery finished") Then

                    ' end of data
                    Exit While

                ElseIf Not String.IsNullOrEmpty(line.Replace(",", String.Empty)) Then

                    ' normal data
                    Dim newRow As DataRow = fieldDataTable.NewRow()
                    ' Lines made only of commas were skipped above. Every other line is taken as a
                    ' data row and must have at least columns 0, 1, 3 and every index in colIndex.
                    columns = line.Split(","c)

                    newRow(0) = annotation

                    ' The date column is zero-padded to six digits and slashes are inserted.
                    ' Example: "12345" becomes "012345", then "0123/45", then "01/23/45".
                    datestring = columns(0).PadLeft(6, "0"c).Insert(4, "/").Insert(2, "/")
                    ' The time column is padded to six digits and only its first four digits are
                    ' kept, so seconds are dropped. Example: "93015" becomes "093015", then
                    ' "0930", then "09:30".
                    timestring = columns(1).PadLeft(6, "0"c).Substring(0, 4).Insert(2, ":")
                    newRow(1) = datestring & " " & timestring

                    newRow(2) = columns(3) 'Time Elapsed

                    For i As Integer = 0 To colIndex.Count - 1
                        newRow(3 + i) = columns(colIndex(i))
                    Next

                    fieldDataTable.Rows.Add(newRow)

                End If

            End While

            result = True

        Catch ex As Exception

            ' Any parse or I/O error is shown to the user and the method returns False. Rows
            ' already added stay in the table.
            Message.Show(ex)
            result = False

        Finally

            If stream IsNot Nothing Then
                stream.Close()
            End If

        End Try

        fieldDataTable.FinalizeLoad()

        Return result

    End Function

    ''' <summary>
    ''' Same pattern as LoadHoribaU: only under EDGE, and the parsing is done by
    ''' Import.ImportYSI556ProPlus into the field logger section.
    ''' </summary>
    Private Function LoadYSI556ProPlus(ByVal filename As String, ByVal efd As EddFormatDefinition) As Boolean
        Dim result As Boolean = False

        If IsEdge Then
            Dim tabList As List(Of ITabForm) = Main.GetInstance().GetTabs()
            Dim tab As ITabForm = tabList.FirstOrDefault(Function(x) x.Name = TABLE_FIELD_LOGGER_DATA)
            If tab IsNot Nothing Then
                Dim fake As New EventArgsEdd()
                fake.Edd = efd
                fake.Rvf = efd.package
            End If

            result = Import.ImportYSI556ProPlus(filename, efd, TABLE_FIELD_LOGGER_DATA)
        End If
        Return result

    End Function
    ''' <summary>
    ''' Delegates to Import.ImportYSI6600v2 into the field logger section when IsEdge is set, and
    ''' returns False otherwise.
    ''' </summary>
    Private Function LoadYSI6600v2(ByVal filename As String, ByVal efd As EddFormatDefinition) As Boolean
        Dim result As Boolean = False

        If IsEdge Then
            Dim tabList As List(Of ITabForm) = Main.GetInstance().GetTabs()
            Dim tab As ITabForm = tabList.FirstOrDefault(Function(x) x.Name = TABLE_FIELD_LOGGER_DATA)
            If tab IsNot Nothing Then
                Dim fake As New EventArgsEdd()
                fake.Edd = efd
                fake.Rvf = efd.package
            End If

            result = Import.ImportYSI6600v2(filename, efd, TABLE_FIELD_LOGGER_DATA)
        End If
        Return result

    End Function
    ''' <summary>
    ''' Delegates to Import.ImportEXO1 into the field logger section when IsEdge is set, and returns
    ''' False otherwise.
    ''' </summary>
    Private Function LoadEXO1(ByVal filename As String, ByVal efd As EddFormatDefinition) As Boolean
        Dim result As Boolean = False

        If IsEdge Then
            Dim tabList As List(Of ITabForm) = Main.GetInstance().GetTabs()
            Dim tab As ITabForm = tabList.FirstOrDefault(Function(x) x.Name = TABLE_FIELD_LOGGER_DATA)
            If tab IsNot Nothing Then
                Dim fake As New EventArgsEdd()
                fake.Edd = efd
                fake.Rvf = efd.package
            End If

            result = Import.ImportEXO1(filename, efd, TABLE_FIELD_LOGGER_DATA)
        End If
        Return result

    End Function
    ''' <summary>
    ''' Delegates to Import.ImportSmarTrollMP into the field logger section when IsEdge is set, and
    ''' returns False otherwise.
    ''' </summary>
    Private Function LoadInsituSmarTroll(ByVal filename As String, ByVal efd As EddFormatDefinition) As Boolean
        Dim result As Boolean = False

        If IsEdge Then
            Dim tabList As List(Of ITabForm) = Main.GetInstance().GetTabs()
            Dim tab As ITabForm = tabList.FirstOrDefault(Function(x) x.Name = TABLE_FIELD_LOGGER_DATA)
            If tab IsNot Nothing Then
                Dim fake As New EventArgsEdd()
                fake.Edd = efd
                fake.Rvf = efd.package
            End If

            result = Import.ImportSmarTrollMP(filename, efd, TABLE_FIELD_LOGGER_DATA)
        End If
        Return result

    End Function

    ''' <summary>
    ''' Imports into the Level TROLL 500 section. When that section's tab is open, its BeforeEddOpen
    ''' and AfterEddOpen handlers wrap the import and receive the same event args object.
    ''' </summary>
    Private Function LoadLevelTroll500(ByVal filename As String, ByVal efd As EddFormatDefinition) As Boolean
        Dim result As Boolean = False
        Dim tab As ITabForm
        Dim evt As EventArgsEdd = Nothing

        If IsEdge Then
            ' if the tab is open fire its before and after events
            Dim tabList As List(Of ITabForm) = Main.GetInstance().GetTabs()
            tab = tabList.FirstOrDefault(Function(x) x.Name = TABLE_INSITU_LEVEL500)
            If tab IsNot Nothing Then
                evt = New EventArgsEdd()
                evt.Edd = efd
                evt.Rvf = efd.package
                tab.Handler_BeforeEddOpen(Me, evt)
            End If

            ' This runs whether or not the tab is open; the tab only decides whether the handlers
            ' fire.
            result = Import.ImportLevelTroll500(filename, efd, TABLE_INSITU_LEVEL500)

            If tab IsNot Nothing Then
                tab.Handler_AfterEddOpen(Me, evt)
            End If
        End If
        Return result

    End Function
    ''' <summary>
    ''' Same wrapping as LoadLevelTroll500, but for the in-situ TROLL section, and the parsing is
    ''' done by Import.ImportLevelTroll.
    ''' </summary>
    Private Function LoadInsituTroll(ByVal filename As String, ByVal efd As EddFormatDefinition) As Boolean
        Dim result As Boolean = False
        Dim tab As ITabForm
        Dim evt As EventArgsEdd = Nothing

        If IsEdge Then
            ' if the tab is open fire its before and after events
            Dim tabList As List(Of ITabForm) = Main.GetInstance().GetTabs()
            tab = tabList.FirstOrDefault(Function(x) x.Name = TABLE_INSITU_TROLL)
            If tab IsNot Nothing Then
                evt = New EventArgsEdd()
                evt.Edd = efd
                evt.Rvf = efd.package
                tab.Handler_BeforeEddOpen(Me, evt)
            End If

            result = Import.ImportLevelTroll(filename, efd, TABLE_INSITU_TROLL)

            If tab IsNot Nothing Then
                tab.Handler_AfterEddOpen(Me, evt)
            End If
        End If
        Return result

    End Function

    ''' <summary>
    ''' Every double quote and every hyphen is removed, not just leading or trailing ones. Example:
    ''' "\"A-1\"" becomes "A1", and "-3.5" becomes "3.5".
    ''' </summary>
    Public Function StripQuotesAndDashes(ByVal s As String) As String
        s = s.Replace(Chr(34), String.Empty)
        s = s.Replace("-", String.Empty)
        Return s
    End Function

    ''' <summary>
    ''' A sample counts as found whenever GetDataLoggerSampleID returns anything other than Nothing.
    ''' </summary>
    Public Function IsDataLoggerSampleFound(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As Boolean
        Return (GetDataLoggerSampleID(eddRow, targetRow) IsNot Nothing)
    End Function

    ''' <summary>
    ''' Each IsFieldNData check tests its own column for null first. Because AndAlso short-circuits,
    ''' the sample lookup is skipped for empty cells.
    ''' </summary>
    Public Function IsField1Data(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As Boolean
        Return Not eddRow.IsNull("field1") AndAlso IsDataLoggerSampleFound(eddRow, targetRow)
    End Function

    Public Function IsField2Data(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As Boolean
        Return Not eddRow.IsNull("field2") AndAlso IsDataLoggerSampleFound(eddRow, targetRow)
    End Function

    Public Function IsField3Data(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As Boolean
        Return Not eddRow.IsNull("field3") AndAlso IsDataLoggerSampleFound(eddRow, targetRow)
    End Function

    Public Function IsField4Data(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As Boolean
        Return Not eddRow.IsNull("field4") AndAlso IsDataLoggerSampleFound(eddRow, targetRow)
    End Function

    Public Function IsField5Data(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As Boolean
        Return Not eddRow.IsNull("field5") AndAlso IsDataLoggerSampleFound(eddRow, targetRow)
    End Function

    Public Function IsField6Data(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As Boolean
        Return Not eddRow.IsNull("field6") AndAlso IsDataLoggerSampleFound(eddRow, targetRow)
    End Function

    Public Function IsField7Data(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As Boolean
        Return Not eddRow.IsNull("field7") AndAlso IsDataLoggerSampleFound(eddRow, targetRow)
    End Function

End Class
