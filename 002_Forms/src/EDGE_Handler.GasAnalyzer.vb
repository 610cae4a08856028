' Imports gas-analyzer logger files and maps each file column to a soil-gas parameter. LoadGA2000
' optionally asks the user for a task, runs ImportGA2000 and reports how units were merged.
' GA5000ImportColumns and GA2000ImportColumns choose which file columns to keep by matching
' headers against the logger_column values in the rt_soil_gas_param_type table. For each reading
' column, a Has…Reading, Get…ParamCode and Get…Unit function is called per row with the source row
' (eddRow) and the target row. These row functions share two pieces of state: a one-entry
' param-code cache (lastCode/lastValue) and the units dictionary, which StoreUnit fills the first
' time each column's Has function runs.
Imports SyreRa.EDGE.Forms
Imports SyreRa.EDGE.Extra.DataLoggers.Import
Imports SyreRa.EDGE.Extra.DataLoggers
Imports SyreRa.EDP

Partial Public Class EDGE_Handler
    Inherits EddCustomHandler

#Region "Variables"
#End Region

#Region "GA5000"
    ''' <summary>
    ''' Returns False without importing when IsEdge is false, or when the user cancels the task
    ''' prompt. The task prompt appears only if the GA2000 target table has a task_code column and
    ''' the main form instance exists. In every other case the import runs with an empty task code.
    ''' </summary>
    Private Function LoadGA2000(ByVal filename As String, ByVal eddFormat As EddFormatDefinition) As Boolean
        Dim result As Boolean = False
        If Not IsEdge Then Return result
        Dim result2 As GA2000Result
        ' The target table is looked up by the TABLE_LANDTEC_GA2000 constant. If the format has no
        ' such table, ImportGA2000 is never called.
        Dim parent As EddTable = eddFormat.Tables(TABLE_LANDTEC_GA2000)
        If parent IsNot Nothing Then
            Dim task_code As String = String.Empty
            If parent.Columns.Contains("task_code") Then
                Dim mainForm As Main = Main.GetInstance()
                If mainForm IsNot Nothing Then
                    Dim selectedTask As SyreRa.EDGE.Task = Nothing
                    ' The user chooses from the task chooser's existing tasks or creates a new
                    ' one, using the main form's current format.
                    selectedTask = SyreRa.EDGE.Helpers.TaskHelper.SelectOrCreate(mainForm.GetFormat(), True, My.Resources.CreateSelectTask, True, mainForm.GetTaskChooser().GetTasks())
                    ' Nothing here means no task was chosen, so the whole import is abandoned
                    ' before any file is read.
                    If selectedTask Is Nothing Then
                        Return result
                    Else
                        ' CStr converts TaskCode to the string passed to ImportGA2000.
                        task_code = CStr(selectedTask.TaskCode)
                    End If
                End If
            End If
            ' The same table constant serves as the import target. task_code may still be the
            ' empty string when no task column or main form was present.
            result2 = ImportGA2000(filename, eddFormat, TABLE_LANDTEC_GA2000, task_code)
        End If
        ' The overall success value comes only from the import result; the two flags below just
        ' add informational lines.
        result = result2.ImportResult
        ' NewUnitSet and OldUnitExists are independent, so both messages can appear after one
        ' import.
        If result2.NewUnitSet Then
            Main.GetInstance().GetIntelligentBar().AddLine("New units have been set from new file overriding previously unset units")
        End If
        If result2.OldUnitExists Then
            Main.GetInstance().GetIntelligentBar().AddLine("Some old units have been retained due to new file not having a unit in that position")
        End If
        Return result
    End Function

    ''' <summary>
    ''' Builds the list of file column indexes to import. First it collects every non-empty
    ''' logger_column value from rt_soil_gas_param_type. It then keeps ID, DATE, each header found
    ''' in that list, and INTERNAL FLOW when FLOW POD is registered. For example, headers
    ''' {"ID","DATE","CH4","INTERNAL FLOW","X"} with logger columns {"CH4","FLOW POD"} give
    ''' {0,1,2,3}. Matching is exact and case-sensitive, and the returned indexes stay in header
    ''' order.
    ''' </summary>
    Private Function GA5000ImportColumns(columnNames As String()) As List(Of Integer)
        Dim result As New List(Of Integer)()
        Dim loggerColumns As New List(Of String)
        ' If the table or its logger_column column is absent, loggerColumns stays empty. Only ID,
        ' DATE and never INTERNAL FLOW can then be kept.
        If (Efd.package.Tables.Contains("rt_soil_gas_param_type")) Then
            If Efd.package.Tables("rt_soil_gas_param_type").Columns.Contains("logger_column") Then
                For Each row As DataRow In Efd.package.Tables("rt_soil_gas_param_type").Rows
                    ' Null and empty values are skipped, so a blank register entry cannot match a
                    ' blank header.
                    If Not row.IsNull("logger_column") AndAlso row("logger_column").ToString().Length > 0 Then
                        loggerColumns.Add(row("logger_column").ToString())
                    End If
                Next
            End If
        End If
        For i As Integer = 0 To columnNames.Length - 1
            ' INTERNAL FLOW depends on whether FLOW POD is in the register, not on its own name
            ' being registered. A register listing only INTERNAL FLOW would still keep it through
            ' the plain Contains test.
            If (columnNames(i).Equals("ID") Or columnNames(i).Equals("DATE") Or loggerColumns.Contains(columnNames(i)) Or (columnNames(i).Equals("INTERNAL FLOW") AndAlso loggerColumns.Contains("FLOW POD"))) Then
                result.Add(i)
            End If
        Next
        Return result
    End Function
#End Region


#Region "GEM2000"

#Region "GEM2000 GIMP Handler"
    ''' <summary>
    ''' Same selection as GA5000ImportColumns but without the INTERNAL FLOW rule. For example,
    ''' headers {"ID","DATE","CH4","INTERNAL FLOW"} with logger columns {"CH4","FLOW POD"} give
    ''' {0,1,2}.
    ''' </summary>
    Private Function GA2000ImportColumns(columnNames As String()) As List(Of Integer)
        Dim result As New List(Of Integer)()
        Dim loggerColumns As New List(Of String)
        ' A missing register table or column leaves only ID and DATE eligible.
        If (Efd.package.Tables.Contains("rt_soil_gas_param_type")) Then
            If (Efd.package.Tables("rt_soil_gas_param_type").Columns.Contains("logger_column")) Then
                For Each row As DataRow In Efd.package.Tables("rt_soil_gas_param_type").Rows
                    If Not row.IsNull("logger_column") AndAlso row("logger_column").ToString().Length > 0 Then
                        loggerColumns.Add(row("logger_column").ToString())
                    End If
                Next
            End If
        End If
        For i As Integer = 0 To columnNames.Length - 1
            ' Or evaluates every operand, which is harmless here because each test only reads
            ' values.
            If (columnNames(i).Equals("ID") Or columnNames(i).Equals("DATE") Or loggerColumns.Contains(columnNames(i))) Then
                result.Add(i)
            End If
        Next
        Return result
    End Function

    ''' <summary>
    ''' Parses the DATE cell with the current culture. If the text cannot be parsed (including
    ''' DBNull, which becomes an empty string), the current time is used instead. The result is
    ''' formatted with "g", the culture's short date plus short time, so seconds are dropped.
    ''' </summary>
    Public Function GetDate(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As String
        Dim parsedDate As DateTime
        If Not DateTime.TryParse(eddRow("DATE").ToString(), parsedDate) Then
            parsedDate = DateTime.Now
        End If
        Return parsedDate.ToString("g")
    End Function

    ''' <summary>
    ''' Reads Model_Serial as comma-separated text and returns the fourth field, trimmed, only when
    ''' the third trimmed field is exactly "Serial No". For example, "Model, A1, Serial No , 12345"
    ''' yields "12345". A null cell, fewer than four fields, or a different third label yields an
    ''' empty string.
    ''' </summary>
    Public Function GetEquipmentSerialNumber(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As String
        Dim serial_number As String = String.Empty
        If (Not eddRow.IsNull("Model_Serial")) Then
            Dim parts As String() = eddRow("Model_Serial").ToString().Split(","c)
            ' A check of Length > 3 guarantees that indexes 2 and 3 exist before they are read.
            If (parts.Length > 3) Then
                If (parts(2).Trim().Equals("Serial No")) Then
                    serial_number = parts(3).Trim()
                End If
            End If
        End If
        Return serial_number
    End Function
#End Region

    ''' <summary>
    ''' Maps a logger column name to its param_code through the first rt_soil_gas_param_type row
    ''' whose logger_column equals code. The Efd package is preferred; the target row's DataSet is
    ''' used only when Efd is Nothing. With no match, or no usable table, the result is an empty
    ''' string. Only the most recent code is cached, so the sequence CH4, CH4, CO2, CH4 performs
    ''' three lookups.
    ''' </summary>
    Public Function GetParamCode(ByVal eddRow As DataRow, ByVal targetRow As DataRow, ByVal code As String) As String
        ' A cache hit returns immediately without looking at eddRow or targetRow, so a second call
        ' with a different targetRow reuses the earlier answer. Because Equals is called on
        ' lastCode itself, lastCode must already hold a string before the first call.
        If lastCode.Equals(code) Then Return lastValue
        lastCode = code
        ' lastValue is cleared before the lookup, so a code with no match is cached as an empty
        ' string and its next call also returns empty.
        lastValue = String.Empty
        'ER # 8293 Imports matching column headers to parameter register and placing that data in the measurer even when column headers are different in the parameter register and original import file 
        'Should be pulling the column name out of the RT_PARAM_TYPE parameter register to get the correct parameter type and finding all matching columns displaying those values correctly in EDGE after import when they were imported correctly. 
        'Update parameter code and parameter type so it uses the logger_column field in order to determine the column mapping
        'instead of using the param_code field which is often different and unintuitive

        If Efd IsNot Nothing Then
            If Efd.package.Tables.Contains("rt_soil_gas_param_type") Then
                If Efd.package.Tables("rt_soil_gas_param_type").Columns.Contains("logger_column") Then
                    ' The filter wraps the column name in brackets and the code in single quotes.
                    ' Codes containing spaces, dots, hyphens or a percent sign, such as "CH4
                    ' %LEL", are therefore compared as plain literals. When several register rows
                    ' share a logger_column, only the first returned row counts.
                    Dim rows() As DataRow = Efd.package.Tables("rt_soil_gas_param_type").Select(String.Format("[{0}] = '{1}'", "logger_column", code))
                    If rows.Length > 0 Then
                        ' The matched row must also have a param_code column, or Item throws.
                        lastValue = rows(0).Item("param_code").ToString()
                    End If
                End If
            End If
        ElseIf targetRow IsNot Nothing Then
            ' This branch is reached only when Efd is Nothing. If targetRow is also Nothing,
            ' lastValue stays empty and is still cached for this code.
            If targetRow.Table.DataSet.Tables.Contains("rt_soil_gas_param_type") Then
                If targetRow.Table.DataSet.Tables("rt_soil_gas_param_type").Columns.Contains("logger_column") Then
                    Dim rows() As DataRow = targetRow.Table.DataSet.Tables("rt_soil_gas_param_type").Select(String.Format("[{0}] = '{1}'", "logger_column", code))
                    If rows.Length > 0 Then
                        lastValue = rows(0).Item("param_code").ToString()
                    End If
                End If
            End If
        End If
        Return lastValue
    End Function

#Region "CH4"
    ''' <summary>
    ''' Unlike the other Has functions, this one reacts to a value in CHOSEN 1. It then blanks the
    ''' row's CH4 cell and reports a reading whenever CH4 maps to a param code, whatever the cell
    ''' held. With CHOSEN 1 null, it needs a non-empty CH4 cell and a mapping. Example: CHOSEN 1
    ''' null, CH4 "45.2" and CH4 registered gives True.
    ''' </summary>
    Public Function HasCH4Reading(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As Boolean
        ' The unit is captured from the first row that reaches this check. Later rows never
        ' replace it, because the key then exists.
        If Not units.ContainsKey("CH4") Then StoreUnit(eddRow, "CH4")
        If Not eddRow.IsNull("CHOSEN 1") Then
            ' This overwrites the source row, so any later read of eddRow("CH4") in the import
            ' sees DBNull.
            eddRow.Item("CH4") = DBNull.Value
            ' Nothing is passed as targetRow. When Efd is Nothing and CH4 is not cached, the
            ' lookup therefore falls through to an empty code and this returns False.
            Return GetParamCode(eddRow, Nothing, "CH4").Length > 0
        Else
            ' AndAlso short-circuits, so GetParamCode, and with it the cache, is touched only
            ' after the cell checks pass.
            Return Not eddRow.IsNull("CH4") AndAlso eddRow.Item("CH4").ToString.Length() > 0 AndAlso GetParamCode(eddRow, targetRow, "CH4").Length() > 0
        End If
    End Function

    ''' <summary>
    ''' Shares the GetParamCode cache. Called straight after HasCH4Reading, it returns the cached
    ''' code without another Select.
    ''' </summary>
    Public Function GetCH4ParamCode(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As String
        Return GetParamCode(eddRow, targetRow, "CH4")
    End Function

    ''' <summary>
    ''' Ignores both rows and returns whatever GetUnit yields for the key that StoreUnit filled in
    ''' HasCH4Reading.
    ''' </summary>
    Public Function GetCH4Unit(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As String
        Return GetUnit("CH4")
    End Function
#End Region

#Region "CO2"
    ''' <summary>
    ''' This is the pattern every following Has function repeats for its own column. Any value in
    ''' CHOSEN 1 means False; otherwise the cell must be non-null and non-empty, and the column must
    ''' map to a param code. Example: CHOSEN 1 null, CO2 "12.5" and CO2 registered gives True, while
    ''' CO2 "" gives False without a register lookup.
    ''' </summary>
    Public Function HasCO2Reading(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As Boolean
        If Not units.ContainsKey("CO2") Then StoreUnit(eddRow, "CO2")
        ' IsNull with a column name throws if the source table lacks CHOSEN 1 or CO2, so the
        ' imported table must carry both columns.
        Return eddRow.IsNull("CHOSEN 1") AndAlso Not eddRow.IsNull("CO2") AndAlso eddRow.Item("CO2").ToString.Length() > 0 AndAlso GetParamCode(eddRow, targetRow, "CO2").Length() > 0
    End Function

    ''' <summary>
    ''' Returns the cached value when CO2 was the last code looked up, for example right after
    ''' HasCO2Reading returned True.
    ''' </summary>
    Public Function GetCO2ParamCode(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As String
        Return GetParamCode(eddRow, targetRow, "CO2")
    End Function

    ''' <summary>
    ''' Row arguments are ignored; the unit is keyed by the column name alone.
    ''' </summary>
    Public Function GetCO2Unit(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As String
        Return GetUnit("CO2")
    End Function
#End Region

#Region "O2"
    ''' <summary>
    ''' The unit for O2 is stored from the first row checked, even a row that turns out to have no
    ''' O2 reading.
    ''' </summary>
    Public Function HasO2Reading(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As Boolean
        If Not units.ContainsKey("O2") Then StoreUnit(eddRow, "O2")
        Return eddRow.IsNull("CHOSEN 1") AndAlso Not eddRow.IsNull("O2") AndAlso eddRow.Item("O2").ToString.Length() > 0 AndAlso GetParamCode(eddRow, targetRow, "O2").Length() > 0
    End Function

    Public Function GetO2ParamCode(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As String
        Return GetParamCode(eddRow, targetRow, "O2")
    End Function

    Public Function GetO2Unit(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As String
        Return GetUnit("O2")
    End Function
#End Region

#Region "BALANCE"
    ''' <summary>
    ''' BALANCE follows the same rule. The register needs a logger_column entry spelled BALANCE for
    ''' rows to be reported.
    ''' </summary>
    Public Function HasBALANCEReading(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As Boolean
        If Not units.ContainsKey("BALANCE") Then StoreUnit(eddRow, "BALANCE")
        Return eddRow.IsNull("CHOSEN 1") AndAlso Not eddRow.IsNull("BALANCE") AndAlso eddRow.Item("BALANCE").ToString.Length() > 0 AndAlso GetParamCode(eddRow, targetRow, "BALANCE").Length() > 0
    End Function

    Public Function GetBALANCEParamCode(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As String
        Return GetParamCode(eddRow, targetRow, "BALANCE")
    End Function

    Public Function GetBALANCEUnit(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As String
        Return GetUnit("BALANCE")
    End Function
#End Region

#Region "CH4 %LEL"
    ''' <summary>
    ''' The column name contains a space and a percent sign. It is used unchanged both as the
    ''' DataRow column name and inside the quoted Select literal, so the register's logger_column
    ''' must match it exactly.
    ''' </summary>
    Public Function HasCH4LELReading(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As Boolean
        If Not units.ContainsKey("CH4 %LEL") Then StoreUnit(eddRow, "CH4 %LEL")
        Return eddRow.IsNull("CHOSEN 1") AndAlso Not eddRow.IsNull("CH4 %LEL") AndAlso eddRow.Item("CH4 %LEL").ToString.Length() > 0 AndAlso GetParamCode(eddRow, targetRow, "CH4 %LEL").Length() > 0
    End Function

    Public Function GetCH4LELParamCode(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As String
        Return GetParamCode(eddRow, targetRow, "CH4 %LEL")
    End Function

    Public Function GetCH4LELUnit(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As String
        Return GetUnit("CH4 %LEL")
    End Function
#End Region

#Region "PEAKCH4"
    ''' <summary>
    ''' PEAKCH4 is checked independently of CH4. A row can report one, both or neither, depending on
    ''' which cells are filled.
    ''' </summary>
    Public Function HasPEAKCH4Reading(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As Boolean
        If Not units.ContainsKey("PEAKCH4") Then StoreUnit(eddRow, "PEAKCH4")
        Return eddRow.IsNull("CHOSEN 1") AndAlso Not eddRow.IsNull("PEAKCH4") AndAlso eddRow.Item("PEAKCH4").ToString.Length() > 0 AndAlso GetParamCode(eddRow, targetRow, "PEAKCH4").Length() > 0
    End Function

    Public Function GetPEAKCH4ParamCode(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As String
        Return GetParamCode(eddRow, targetRow, "PEAKCH4")
    End Function

    Public Function GetPEAKCH4Unit(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As String
        Return GetUnit("PEAKCH4")
    End Function
#End Region

#Region "PEAKCO2"
    ''' <summary>
    ''' Same rule as CO2, applied to the PEAKCO2 cell and register entry.
    ''' </summary>
    Public Function HasPEAKCO2Reading(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As Boolean
        If Not units.ContainsKey("PEAKCO2") Then StoreUnit(eddRow, "PEAKCO2")
        Return eddRow.IsNull("CHOSEN 1") AndAlso Not eddRow.IsNull("PEAKCO2") AndAlso eddRow.Item("PEAKCO2").ToString.Length() > 0 AndAlso GetParamCode(eddRow, targetRow, "PEAKCO2").Length() > 0
    End Function

    Public Function GetPEAKCO2ParamCode(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As String
        Return GetParamCode(eddRow, targetRow, "PEAKCO2")
    End Function

    Public Function GetPEAKCO2Unit(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As String
        Return GetUnit("PEAKCO2")
    End Function
#End Region

#Region "MIN O2"
    ''' <summary>
    ''' The key contains a space, and the units dictionary and register entry must use the identical
    ''' spelling "MIN O2".
    ''' </summary>
    Public Function HasMINO2Reading(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As Boolean
        If Not units.ContainsKey("MIN O2") Then StoreUnit(eddRow, "MIN O2")
        Return eddRow.IsNull("CHOSEN 1") AndAlso Not eddRow.IsNull("MIN O2") AndAlso eddRow.Item("MIN O2").ToString.Length() > 0 AndAlso GetParamCode(eddRow, targetRow, "MIN O2").Length() > 0
    End Function

    Public Function GetMINO2ParamCode(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As String
        Return GetParamCode(eddRow, targetRow, "MIN O2")
    End Function

    Public Function GetMINO2Unit(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As String
        Return GetUnit("MIN O2")
    End Function
#End Region

#Region "BARO"
    ''' <summary>
    ''' BARO readings are reported only for rows whose CHOSEN 1 cell is null.
    ''' </summary>
    Public Function HasBAROReading(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As Boolean
        If Not units.ContainsKey("BARO") Then StoreUnit(eddRow, "BARO")
        Return eddRow.IsNull("CHOSEN 1") AndAlso Not eddRow.IsNull("BARO") AndAlso eddRow.Item("BARO").ToString.Length() > 0 AndAlso GetParamCode(eddRow, targetRow, "BARO").Length() > 0
    End Function

    Public Function GetBAROParamCode(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As String
        Return GetParamCode(eddRow, targetRow, "BARO")
    End Function

    Public Function GetBAROUnit(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As String
        Return GetUnit("BARO")
    End Function
#End Region

#Region "TEMPERATURE"
    ''' <summary>
    ''' A non-empty text value is enough. No numeric check is made on the TEMPERATURE cell here.
    ''' </summary>
    Public Function HasTEMPERATUREReading(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As Boolean
        If Not units.ContainsKey("TEMPERATURE") Then StoreUnit(eddRow, "TEMPERATURE")
        Return eddRow.IsNull("CHOSEN 1") AndAlso Not eddRow.IsNull("TEMPERATURE") AndAlso eddRow.Item("TEMPERATURE").ToString.Length() > 0 AndAlso GetParamCode(eddRow, targetRow, "TEMPERATURE").Length() > 0
    End Function

    Public Function GetTEMPERATUREParamCode(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As String
        Return GetParamCode(eddRow, targetRow, "TEMPERATURE")
    End Function

    Public Function GetTEMPERATUREUnit(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As String
        Return GetUnit("TEMPERATURE")
    End Function
#End Region

#Region "REL.PRESSURE"
    ''' <summary>
    ''' The dot is part of the column name and is used verbatim in the Select filter and as the
    ''' DataRow column key.
    ''' </summary>
    Public Function HasRELPRESSUREReading(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As Boolean
        If Not units.ContainsKey("REL.PRESSURE") Then StoreUnit(eddRow, "REL.PRESSURE")
        Return eddRow.IsNull("CHOSEN 1") AndAlso Not eddRow.IsNull("REL.PRESSURE") AndAlso eddRow.Item("REL.PRESSURE").ToString.Length() > 0 AndAlso GetParamCode(eddRow, targetRow, "REL.PRESSURE").Length() > 0
    End Function

    Public Function GetRELPRESSUREParamCode(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As String
        Return GetParamCode(eddRow, targetRow, "REL.PRESSURE")
    End Function

    Public Function GetRELPRESSUREUnit(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As String
        Return GetUnit("REL.PRESSURE")
    End Function
#End Region

#Region "DIPMETER"
    ''' <summary>
    ''' As with every column here, a row whose DIPMETER cell is DBNull or empty is skipped even when
    ''' the register maps the column.
    ''' </summary>
    Public Function HasDIPMETERReading(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As Boolean
        If Not units.ContainsKey("DIPMETER") Then StoreUnit(eddRow, "DIPMETER")
        Return eddRow.IsNull("CHOSEN 1") AndAlso Not eddRow.IsNull("DIPMETER") AndAlso eddRow.Item("DIPMETER").ToString.Length() > 0 AndAlso GetParamCode(eddRow, targetRow, "DIPMETER").Length() > 0
    End Function

    Public Function GetDIPMETERParamCode(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As String
        Return GetParamCode(eddRow, targetRow, "DIPMETER")
    End Function

    Public Function GetDIPMETERUnit(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As String
        Return GetUnit("DIPMETER")
    End Function
#End Region

#Region "ANEMOMETER"
    ''' <summary>
    ''' The ANEMOMETER unit is taken from the first row examined, through StoreUnit.
    ''' </summary>
    Public Function HasANEMOMETERReading(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As Boolean
        If Not units.ContainsKey("ANEMOMETER") Then StoreUnit(eddRow, "ANEMOMETER")
        Return eddRow.IsNull("CHOSEN 1") AndAlso Not eddRow.IsNull("ANEMOMETER") AndAlso eddRow.Item("ANEMOMETER").ToString.Length() > 0 AndAlso GetParamCode(eddRow, targetRow, "ANEMOMETER").Length() > 0
    End Function

    Public Function GetANEMOMETERParamCode(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As String
        Return GetParamCode(eddRow, targetRow, "ANEMOMETER")
    End Function

    Public Function GetANEMOMETERUnit(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As String
        Return GetUnit("ANEMOMETER")
    End Function
#End Region

#Region "CO"
    ''' <summary>
    ''' CO and "CO POD" are separate keys, so each has its own register mapping, unit and cache
    ''' entry.
    ''' </summary>
    Public Function HasCOReading(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As Boolean
        If Not units.ContainsKey("CO") Then StoreUnit(eddRow, "CO")
        Return eddRow.IsNull("CHOSEN 1") AndAlso Not eddRow.IsNull("CO") AndAlso eddRow.Item("CO").ToString.Length() > 0 AndAlso GetParamCode(eddRow, targetRow, "CO").Length() > 0
    End Function

    Public Function GetCOParamCode(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As String
        Return GetParamCode(eddRow, targetRow, "CO")
    End Function

    Public Function GetCOUnit(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As String
        Return GetUnit("CO")
    End Function
#End Region

#Region "H2S"
    ''' <summary>
    ''' Same rule as the other columns, applied to the H2S cell.
    ''' </summary>
    Public Function HasH2SReading(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As Boolean
        If Not units.ContainsKey("H2S") Then StoreUnit(eddRow, "H2S")
        Return eddRow.IsNull("CHOSEN 1") AndAlso Not eddRow.IsNull("H2S") AndAlso eddRow.Item("H2S").ToString.Length() > 0 AndAlso GetParamCode(eddRow, targetRow, "H2S").Length() > 0
    End Function

    Public Function GetH2SParamCode(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As String
        Return GetParamCode(eddRow, targetRow, "H2S")
    End Function

    Public Function GetH2SUnit(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As String
        Return GetUnit("H2S")
    End Function
#End Region

#Region "SO2"
    ''' <summary>
    ''' Same rule, applied to the SO2 cell; the register must list SO2 under logger_column.
    ''' </summary>
    Public Function HasSO2Reading(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As Boolean
        If Not units.ContainsKey("SO2") Then StoreUnit(eddRow, "SO2")
        Return eddRow.IsNull("CHOSEN 1") AndAlso Not eddRow.IsNull("SO2") AndAlso eddRow.Item("SO2").ToString.Length() > 0 AndAlso GetParamCode(eddRow, targetRow, "SO2").Length() > 0
    End Function

    Public Function GetSO2ParamCode(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As String
        Return GetParamCode(eddRow, targetRow, "SO2")
    End Function

    Public Function GetSO2Unit(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As String
        Return GetUnit("SO2")
    End Function
#End Region

#Region "NO2"
    ''' <summary>
    ''' Alternating calls between NO2 and another column defeat the one-entry cache and repeat the
    ''' Select each time.
    ''' </summary>
    Public Function HasNO2Reading(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As Boolean
        If Not units.ContainsKey("NO2") Then StoreUnit(eddRow, "NO2")
        Return eddRow.IsNull("CHOSEN 1") AndAlso Not eddRow.IsNull("NO2") AndAlso eddRow.Item("NO2").ToString.Length() > 0 AndAlso GetParamCode(eddRow, targetRow, "NO2").Length() > 0
    End Function

    Public Function GetNO2ParamCode(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As String
        Return GetParamCode(eddRow, targetRow, "NO2")
    End Function

    Public Function GetNO2Unit(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As String
        Return GetUnit("NO2")
    End Function
#End Region

#Region "CL2"
    ''' <summary>
    ''' Same rule, applied to the CL2 cell.
    ''' </summary>
    Public Function HasCL2Reading(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As Boolean
        If Not units.ContainsKey("CL2") Then StoreUnit(eddRow, "CL2")
        Return eddRow.IsNull("CHOSEN 1") AndAlso Not eddRow.IsNull("CL2") AndAlso eddRow.Item("CL2").ToString.Length() > 0 AndAlso GetParamCode(eddRow, targetRow, "CL2").Length() > 0
    End Function

    Public Function GetCL2ParamCode(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As String
        Return GetParamCode(eddRow, targetRow, "CL2")
    End Function

    Public Function GetCL2Unit(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As String
        Return GetUnit("CL2")
    End Function
#End Region

#Region "H2"
    ''' <summary>
    ''' H2 and "H2 POD" are distinct columns with distinct register entries.
    ''' </summary>
    Public Function HasH2Reading(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As Boolean
        If Not units.ContainsKey("H2") Then StoreUnit(eddRow, "H2")
        Return eddRow.IsNull("CHOSEN 1") AndAlso Not eddRow.IsNull("H2") AndAlso eddRow.Item("H2").ToString.Length() > 0 AndAlso GetParamCode(eddRow, targetRow, "H2").Length() > 0
    End Function

    Public Function GetH2ParamCode(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As String
        Return GetParamCode(eddRow, targetRow, "H2")
    End Function

    Public Function GetH2Unit(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As String
        Return GetUnit("H2")
    End Function
#End Region

#Region "HCN"
    ''' <summary>
    ''' Same rule, applied to the HCN cell.
    ''' </summary>
    Public Function HasHCNReading(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As Boolean
        If Not units.ContainsKey("HCN") Then StoreUnit(eddRow, "HCN")
        Return eddRow.IsNull("CHOSEN 1") AndAlso Not eddRow.IsNull("HCN") AndAlso eddRow.Item("HCN").ToString.Length() > 0 AndAlso GetParamCode(eddRow, targetRow, "HCN").Length() > 0
    End Function

    Public Function GetHCNParamCode(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As String
        Return GetParamCode(eddRow, targetRow, "HCN")
    End Function

    Public Function GetHCNUnit(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As String
        Return GetUnit("HCN")
    End Function
#End Region

#Region "NH3"
    ''' <summary>
    ''' Same rule, applied to the NH3 cell.
    ''' </summary>
    Public Function HasNH3Reading(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As Boolean
        If Not units.ContainsKey("NH3") Then StoreUnit(eddRow, "NH3")
        Return eddRow.IsNull("CHOSEN 1") AndAlso Not eddRow.IsNull("NH3") AndAlso eddRow.Item("NH3").ToString.Length() > 0 AndAlso GetParamCode(eddRow, targetRow, "NH3").Length() > 0
    End Function

    Public Function GetNH3ParamCode(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As String
        Return GetParamCode(eddRow, targetRow, "NH3")
    End Function

    Public Function GetNH3Unit(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As String
        Return GetUnit("NH3")
    End Function
#End Region

#Region "CO POD"
    ''' <summary>
    ''' Column names ending in " POD" are matched exactly like the others. The space must appear in
    ''' both the source header and the register.
    ''' </summary>
    Public Function HasCOPODReading(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As Boolean
        If Not units.ContainsKey("CO POD") Then StoreUnit(eddRow, "CO POD")
        Return eddRow.IsNull("CHOSEN 1") AndAlso Not eddRow.IsNull("CO POD") AndAlso eddRow.Item("CO POD").ToString.Length() > 0 AndAlso GetParamCode(eddRow, targetRow, "CO POD").Length() > 0
    End Function

    Public Function GetCOPODParamCode(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As String
        Return GetParamCode(eddRow, targetRow, "CO POD")
    End Function

    Public Function GetCOPODUnit(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As String
        Return GetUnit("CO POD")
    End Function
#End Region

#Region "H2S POD"
    ''' <summary>
    ''' Same rule, applied to the "H2S POD" cell.
    ''' </summary>
    Public Function HasH2SPODReading(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As Boolean
        If Not units.ContainsKey("H2S POD") Then StoreUnit(eddRow, "H2S POD")
        Return eddRow.IsNull("CHOSEN 1") AndAlso Not eddRow.IsNull("H2S POD") AndAlso eddRow.Item("H2S POD").ToString.Length() > 0 AndAlso GetParamCode(eddRow, targetRow, "H2S POD").Length() > 0
    End Function

    Public Function GetH2SPODParamCode(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As String
        Return GetParamCode(eddRow, targetRow, "H2S POD")
    End Function

    Public Function GetH2SPODUnit(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As String
        Return GetUnit("H2S POD")
    End Function
#End Region

#Region "SO2 POD"
    ''' <summary>
    ''' Same rule, applied to the "SO2 POD" cell.
    ''' </summary>
    Public Function HasSO2PODReading(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As Boolean
        If Not units.ContainsKey("SO2 POD") Then StoreUnit(eddRow, "SO2 POD")
        Return eddRow.IsNull("CHOSEN 1") AndAlso Not eddRow.IsNull("SO2 POD") AndAlso eddRow.Item("SO2 POD").ToString.Length() > 0 AndAlso GetParamCode(eddRow, targetRow, "SO2 POD").Length() > 0
    End Function

    Public Function GetSO2PODParamCode(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As String
        Return GetParamCode(eddRow, targetRow, "SO2 POD")
    End Function

    Public Function GetSO2PODUnit(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As String
        Return GetUnit("SO2 POD")
    End Function
#End Region

#Region "NO2 POD"
    ''' <summary>
    ''' Same rule, applied to the "NO2 POD" cell.
    ''' </summary>
    Public Function HasNO2PODReading(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As Boolean
        If Not units.ContainsKey("NO2 POD") Then StoreUnit(eddRow, "NO2 POD")
        Return eddRow.IsNull("CHOSEN 1") AndAlso Not eddRow.IsNull("NO2 POD") AndAlso eddRow.Item("NO2 POD").ToString.Length() > 0 AndAlso GetParamCode(eddRow, targetRow, "NO2 POD").Length() > 0
    End Function

    Public Function GetNO2PODParamCode(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As String
        Return GetParamCode(eddRow, targetRow, "NO2 POD")
    End Function

    Public Function GetNO2PODUnit(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As String
        Return GetUnit("NO2 POD")
    End Function
#End Region

#Region "CL2 POD"
    ''' <summary>
    ''' Same rule, applied to the "CL2 POD" cell.
    ''' </summary>
    Public Function HasCL2PODReading(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As Boolean
        If Not units.ContainsKey("CL2 POD") Then StoreUnit(eddRow, "CL2 POD")
        Return eddRow.IsNull("CHOSEN 1") AndAlso Not eddRow.IsNull("CL2 POD") AndAlso eddRow.Item("CL2 POD").ToString.Length() > 0 AndAlso GetParamCode(eddRow, targetRow, "CL2 POD").Length() > 0
    End Function

    Public Function GetCL2PODParamCode(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As String
        Return GetParamCode(eddRow, targetRow, "CL2 POD")
    End Function

    Public Function GetCL2PODUnit(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As String
        Return GetUnit("CL2 POD")
    End Function
#End Region

#Region "H2 POD"
    ''' <summary>
    ''' Same rule, applied to the "H2 POD" cell.
    ''' </summary>
    Public Function HasH2PODReading(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As Boolean
        If Not units.ContainsKey("H2 POD") Then StoreUnit(eddRow, "H2 POD")
        Return eddRow.IsNull("CHOSEN 1") AndAlso Not eddRow.IsNull("H2 POD") AndAlso eddRow.Item("H2 POD").ToString.Length() > 0 AndAlso GetParamCode(eddRow, targetRow, "H2 POD").Length() > 0
    End Function

    Public Function GetH2PODParamCode(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As String
        Return GetParamCode(eddRow, targetRow, "H2 POD")
    End Function

    Public Function GetH2PODUnit(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As String
        Return GetUnit("H2 POD")
    End Function
#End Region

#Region "HCN POD"
    ''' <summary>
    ''' Same rule, applied to the "HCN POD" cell.
    ''' </summary>
    Public Function HasHCNPODReading(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As Boolean
        If Not units.ContainsKey("HCN POD") Then StoreUnit(eddRow, "HCN POD")
        Return eddRow.IsNull("CHOSEN 1") AndAlso Not eddRow.IsNull("HCN POD") AndAlso eddRow.Item("HCN POD").ToString.Length() > 0 AndAlso GetParamCode(eddRow, targetRow, "HCN POD").Length() > 0
    End Function

    Public Function GetHCNPODParamCode(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As String
        Return GetParamCode(eddRow, targetRow, "HCN POD")
    End Function

    Public Function GetHCNPODUnit(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As String
        Return GetUnit("HCN POD")
    End Function
#End Region

#Region "NH3 POD"
    ''' <summary>
    ''' Same rule, applied to the "NH3 POD" cell.
    ''' </summary>
    Public Function HasNH3PODReading(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As Boolean
        If Not units.ContainsKey("NH3 POD") Then StoreUnit(eddRow, "NH3 POD")
        Return eddRow.IsNull("CHOSEN 1") AndAlso Not eddRow.IsNull("NH3 POD") AndAlso eddRow.Item("NH3 POD").ToString.Length() > 0 AndAlso GetParamCode(eddRow, targetRow, "NH3 POD").Length() > 0
    End Function

    Public Function GetNH3PODParamCode(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As String
        Return GetParamCode(eddRow, targetRow, "NH3 POD")
    End Function

    Public Function GetNH3PODUnit(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As String
        Return GetUnit("NH3 POD")
    End Function
#End Region

#Region "FLOW POD"
    ''' <summary>
    ''' This reads a FLOW POD cell in the source row. GA5000ImportColumns keeps an INTERNAL FLOW
    ''' header whenever FLOW POD is registered, but this check only looks at a column literally
    ''' named FLOW POD.
    ''' </summary>
    Public Function HasFLOWPODReading(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As Boolean
        If Not units.ContainsKey("FLOW POD") Then StoreUnit(eddRow, "FLOW POD")
        Return eddRow.IsNull("CHOSEN 1") AndAlso Not eddRow.IsNull("FLOW POD") AndAlso eddRow.Item("FLOW POD").ToString.Length() > 0 AndAlso GetParamCode(eddRow, targetRow, "FLOW POD").Length() > 0
    End Function

    Public Function GetFLOWPODParamCode(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As String
        Return GetParamCode(eddRow, targetRow, "FLOW POD")
    End Function

    Public Function GetFLOWPODUnit(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As String
        Return GetUnit("FLOW POD")
    End Function
#End Region

#Region "SYS-P"
    ''' <summary>
    ''' The hyphen is part of the name, and it sits safely inside the quoted Select literal.
    ''' </summary>
    Public Function HasSYSPReading(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As Boolean
        If Not units.ContainsKey("SYS-P") Then StoreUnit(eddRow, "SYS-P")
        Return eddRow.IsNull("CHOSEN 1") AndAlso Not eddRow.IsNull("SYS-P") AndAlso eddRow.Item("SYS-P").ToString.Length() > 0 AndAlso GetParamCode(eddRow, targetRow, "SYS-P").Length() > 0
    End Function

    Public Function GetSYSPParamCode(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As String
        Return GetParamCode(eddRow, targetRow, "SYS-P")
    End Function

    Public Function GetSYSPUnit(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As String
        Return GetUnit("SYS-P")
    End Function
#End Region

#Region "ADJ-SP"
    ''' <summary>
    ''' ADJ-SP stores its unit like the rest, but this region has only the Has and ParamCode
    ''' functions and no unit getter.
    ''' </summary>
    Public Function HasADJSPReading(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As Boolean
        If Not units.ContainsKey("ADJ-SP") Then StoreUnit(eddRow, "ADJ-SP")
        Return eddRow.IsNull("CHOSEN 1") AndAlso Not eddRow.IsNull("ADJ-SP") AndAlso eddRow.Item("ADJ-SP").ToString.Length() > 0 AndAlso GetParamCode(eddRow, targetRow, "ADJ-SP").Length() > 0
    End Function

    ''' <summary>
    ''' This is the last column accessor. It uses the same cache as the others, so it returns the
    ''' cached code when ADJ-SP was the previous lookup.
    ''' </summary>
    Public Function GetADJSPParamCode(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As String
        Return GetParamCode(eddRow, targetRow, "ADJ-SP")
    End Function
#End Region
#End Region
End Class
