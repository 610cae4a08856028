' Maps Geokon data-logger EDD rows to logger and series ids and derives pressure, water depth and
' water elevation for transducers A to D. Id lookups check a per-handler cache, then the database
' limited to the connection's facility, then the package's own tables, and they cache misses too.
' Calibration constants come from dt_logger_series custom fields and dt_measure_datum and are held
' per transducer until the logger id or code changes. Pressure, depth and elevation pass values
' through currentPSIValue and currentWaterDepth, so for one transducer they must be called in that
' order on the same row. GeokonEDPDataLoaded validates a loaded table and clears the id and
' constant caches before and after.
Imports System.Globalization

Imports SyreRa.EDP
Imports SyreRa.Common.Data

Partial Public Class EDGE_Handler
    Inherits EddCustomHandler

#Region "General methods for all scripts"

    ''' <summary>
    ''' Doubles each single quote so the value can sit inside a quoted literal in both the SQL
    ''' strings and the DataTable.Select filters built below; for example A'B becomes A''B. Nothing
    ''' is returned unchanged.
    ''' </summary>
    Private Shared Function EscapeQuotes(ByVal value As String) As String
        If value Is Nothing Then
            Return value
        End If
        Return value.Replace("'", "''")
    End Function

    ''' <summary>
    ''' Gets the logger_series_id of a series, from the database or the EDD
    ''' </summary>
    Private Function GetSeriesId(ByVal eddRow As System.Data.DataRow, ByVal seriesName As String, ByVal loggerId As String)
        ' The cache key joins logger id and series name with an underscore, so 7 and TRANSDUCER_A
        ' give 7_TRANSDUCER_A; GetGenerateSeriesId builds the same key to overwrite entries.
        Dim key As String = loggerId.ToString() + "_" + seriesName
        If seriesIds.ContainsKey(key) Then
            Return seriesIds(key)
        End If
        ' The database lookup is limited to the connection's facility; the package-table fallback
        ' below has no facility filter.
        Dim query As String = _
            String.Format("select logger_series_id from dt_logger_series where series_name='{0}' and logger_id= '{1}' and facility_id = '{2}'", EscapeQuotes(seriesName), EscapeQuotes(loggerId), Me.Efd.Package.Connection.FacilityId)
        Dim obj As Object = Me.Efd.Package.Connection.ExecuteScalar(query)
        If (obj IsNot Nothing AndAlso obj IsNot DBNull.Value) Then
            seriesIds.Add(key, obj)
            Return obj
        Else
            ' Falls back to series rows in the package itself, so a series defined in the same
            ' load resolves even when the database has none.
            If Me.Efd.Package.Tables.Contains("dt_logger_series") Then
                Dim rows() As System.Data.DataRow = Me.Efd.Package.Tables("dt_logger_series").Select(String.Format("series_name= '{0}' and logger_id= '{1}'", EscapeQuotes(seriesName), EscapeQuotes(loggerId)))
                If rows.Length > 0 Then
                    'series not found in database but it is in EDD
                    seriesIds.Add(key, rows(0)("logger_series_id"))
                    Return rows(0)("logger_series_id")
                End If
            End If
            ' Misses are cached as DBNull so later rows with the same key do not query again;
            ' GetGenerateSeriesId replaces this entry when it creates a new id.
            seriesIds.Add(key, DBNull.Value)
            Return DBNull.Value
        End If
    End Function

    ''' <summary>
    ''' Gets datalogger_id
    ''' </summary>
    Public Function GetLoggerId(ByVal eddRow As System.Data.DataRow)
        ' An unknown logger resolves to DBNull, and that result is cached under the code text.
        Return GetGenericLoggerId(eddRow, "datalogger_id", DBNull.Value, True)
    End Function

    ''' <summary>
    ''' Gets the logger_id for the series table
    ''' </summary>
    Public Function GetSeriesLoggerId(ByVal eddRow As System.Data.DataRow) As System.Object
        Return GetGenericLoggerId(eddRow, "logger_code", DBNull.Value, True)
    End Function

    ''' <summary>
    ''' Resolves the logger code held in the given column to a logger_id: cache, then dt_logger in
    ''' the database for this facility, then dt_logger rows in the package, else defaultValue. The
    ''' cache is keyed only by the code text, not by column name or default, so GetLoggerId,
    ''' GetSeriesLoggerId, GetNewLoggerId and the validation pass share entries for equal codes, and
    ''' whichever caches first decides what later calls return.
    ''' </summary>
    Private Function GetGenericLoggerId(ByVal eddRow As System.Data.DataRow, ByVal columnName As String, ByVal defaultValue As Object, ByVal cacheValue As Boolean) As System.Object
        If (loggerIds.ContainsKey(eddRow(columnName).ToString())) Then
            Return loggerIds.Item(eddRow(columnName).ToString())
        End If
        Dim query As String = _
             String.Format("select logger_id from dt_logger where logger_code= '{0}' and facility_id = '{1}'", EscapeQuotes(eddRow(columnName).ToString()), Me.Efd.Package.Connection.FacilityId)
        Dim obj As Object = Me.Efd.Package.Connection.ExecuteScalar(query)
        If (obj IsNot Nothing AndAlso obj IsNot DBNull.Value) Then
            If cacheValue Then
                loggerIds.Add(eddRow(columnName).ToString(), obj)
            End If
            Return obj
        Else
            If Me.Efd.Package.Tables.Contains("dt_logger") Then
                Dim rows() As System.Data.DataRow = Me.Efd.Package.Tables("dt_logger").Select(String.Format("logger_code= '{0}'", EscapeQuotes(eddRow(columnName).ToString())))
                If rows.Length > 0 Then
                    'logger not found in database but it is in EDD
                    If cacheValue Then
                        loggerIds.Add(eddRow(columnName).ToString(), rows(0)("logger_id"))
                    End If
                    Return rows(0)("logger_id")
                End If
            End If
            ' Caching the default means an id generated by GetNewLoggerId is reused for every
            ' later row with the same code instead of a new one per row.
            If cacheValue Then
                loggerIds.Add(eddRow(columnName).ToString(), defaultValue)
            End If
            Return defaultValue
        End If
    End Function

    Public Function GetNewLoggerId(ByVal eddRow As System.Data.DataRow) As Object
        ' NewId() is evaluated on every call, but it becomes the result only when the code is
        ' neither cached nor found in the database or package.
        Return GetGenericLoggerId(eddRow, "logger_code", Efd.Package.Connection.NewId(), True)
    End Function


    ''' <summary>
    ''' Returns the existing logger_series_id for the row's logger and series, or a newly generated
    ''' one. The logger part of the key is the resolved logger id from logger_code; if that is
    ''' DBNull, its ToString is empty and the key starts with an underscore.
    ''' </summary>
    Public Function GetGenerateSeriesId(ByVal eddRow As System.Data.DataRow) As Object
        Dim loggerCode As String = GetSeriesLoggerId(eddRow).ToString

        Dim seriesName As String = eddRow.Item("series_name")
        Dim value As Object = GetSeriesId(eddRow, seriesName, loggerCode)
        ' GetSeriesId has already cached DBNull for this key, so the new id must overwrite it for
        ' later rows of the same series to receive the same id.
        If value Is Nothing OrElse value Is DBNull.Value Then
            value = Me.Efd.Package.Connection.NewId(Connection.Ids.LoggerSeriesId)
            Dim key As String = loggerCode + "_" + seriesName
            If seriesIds.ContainsKey(key) Then
                seriesIds.Item(key) = value
            Else
                seriesIds.Add(key, value)
            End If
        End If
        Return value
    End Function

    ''' <summary>
    ''' Reads the date column as an OLE Automation day count and formats it with the current
    ''' culture's general date and time pattern; a null or unparsable value gives an empty string.
    ''' </summary>
    Public Function GetGeokonDate(ByVal eddRow As System.Data.DataRow, ByVal targetRow As System.Data.DataRow) As String
        Dim timeValue As String
        Dim oleDate As Double
        If Not eddRow.IsNull("date") AndAlso Double.TryParse(eddRow("date"), oleDate) Then
            ' The offset added here is subtracted again before conversion, so FromOADate receives
            ' the parsed number up to floating-point rounding; for example 1.5 becomes noon on the
            ' day after the OLE Automation epoch.
            oleDate = oleDate + 2.415019E+06
            timeValue = DateTime.FromOADate(oleDate - 2.415019E+06).ToString("G")
        Else
            timeValue = String.Empty
        End If
        Return timeValue
    End Function

    ''' <summary>
    ''' String form of the same conversion. The TryParse result is not checked, so text that does
    ''' not parse leaves oleDate at 0 and yields the OLE Automation epoch rather than an empty
    ''' string.
    ''' </summary>
    Public Function GetGeokonDate(ByVal timeValue As String) As String
        If timeValue IsNot Nothing AndAlso Not timeValue.Equals(String.Empty) Then
            Dim oleDate As Double
            Double.TryParse(timeValue, oleDate)
            oleDate = oleDate + 2.415019E+06
            Return System.DateTime.FromOADate(oleDate - 2.415019E+06).ToString("G")
        Else
            Return String.Empty
        End If
    End Function

    ''' <summary>
    ''' Slashes become dashes and the text is parsed with en-US rules, so month-first order applies;
    ''' the result is formatted with the current culture's general pattern. A parse failure is
    ''' written to the console and gives an empty string.
    ''' </summary>
    Public Function GetRSTDate(ByVal timeValue As String) As String
        If timeValue IsNot Nothing Then timeValue = timeValue.Replace("/", "-")
        Dim provider As CultureInfo = CultureInfo.CreateSpecificCulture("en-US")
        Dim t As DateTime = System.DateTime.MinValue
        If timeValue IsNot Nothing AndAlso Not timeValue.Equals(String.Empty) Then
            Try
                t = DateTime.Parse(timeValue, provider)
            Catch e As System.FormatException
                Console.WriteLine("Unable to convert {0} to a date and time.", timeValue)
                Return String.Empty
            End Try
            Return t.ToString("G")
        Else
            Return String.Empty
        End If
    End Function
#End Region


#Region "Transducer A"

    ''' <summary>
    ''' Pressure must be generated before depth and elevation of the same transducer, because it
    ''' stores currentPSIValue, which GenerateWaterDepth reads. The reading and temperature columns
    ''' are converted to Double on the way into GeneratePSI.
    ''' </summary>
    Public Function GenerateTransducerAPressure(ByVal eddRow As System.Data.DataRow, ByVal targetRow As System.Data.DataRow)
        Dim constanValues As ConstanValues = GetConstants(GetLoggerId(eddRow), "TRANSDUCER_A")
        Return GeneratePSI(constanValues, eddRow("pressure_transducer_a"), eddRow("pressure_transducer_a_temp"))
    End Function

    ''' <summary>
    ''' Uses the pressure stored by the preceding GenerateTransducerAPressure call, not the row; if
    ''' GetConstants sees a different logger it resets that value to Double.MinValue and this
    ''' returns DBNull.
    ''' </summary>
    Public Function GenerateTransducerAWaterDepth(ByVal eddRow As System.Data.DataRow, ByVal targetRow As System.Data.DataRow)
        Dim constanValues As ConstanValues = GetConstants(GetLoggerId(eddRow), "TRANSDUCER_A")
        Return GenerateWaterDepth(constanValues)
    End Function

    ''' <summary>
    ''' Uses currentWaterDepth left by the depth call, so it returns DBNull when that call failed.
    ''' </summary>
    Public Function GenerateTransducerAWaterElev(ByVal eddRow As System.Data.DataRow, ByVal targetRow As System.Data.DataRow)
        Dim constanValues As ConstanValues = GetConstants(GetLoggerId(eddRow), "TRANSDUCER_A")
        Return GenerateWaterElev(constanValues)
    End Function


#End Region

#Region "Transducer B"

    ''' <summary>
    ''' Same sequence as transducer A with the _b columns and TRANSDUCER_B constants.
    ''' currentPSIValue and currentWaterDepth are single fields shared by all four transducers, so
    ''' each depth call must follow the pressure call of its own transducer.
    ''' </summary>
    Public Function GenerateTransducerBPressure(ByVal eddRow As System.Data.DataRow, ByVal targetRow As System.Data.DataRow)
        Dim constanValues As ConstanValues = GetConstants(GetLoggerId(eddRow), "TRANSDUCER_B")
        Return GeneratePSI(constanValues, eddRow("pressure_transducer_b"), eddRow("pressure_transducer_b_temp"))
    End Function

    Public Function GenerateTransducerBWaterDepth(ByVal eddRow As System.Data.DataRow, ByVal targetRow As System.Data.DataRow)
        Dim constanValues As ConstanValues = GetConstants(GetLoggerId(eddRow), "TRANSDUCER_B")
        Return GenerateWaterDepth(constanValues)
    End Function

    Public Function GenerateTransducerBWaterElev(ByVal eddRow As System.Data.DataRow, ByVal targetRow As System.Data.DataRow)
        Dim constanValues As ConstanValues = GetConstants(GetLoggerId(eddRow), "TRANSDUCER_B")
        Return GenerateWaterElev(constanValues)
    End Function


#End Region

#Region "Transducer C"

    ''' <summary>
    ''' Same sequence as transducer A with the _c columns and TRANSDUCER_C constants.
    ''' </summary>
    Public Function GenerateTransducerCPressure(ByVal eddRow As System.Data.DataRow, ByVal targetRow As System.Data.DataRow)
        Dim constanValues As ConstanValues = GetConstants(GetLoggerId(eddRow), "TRANSDUCER_C")
        Return GeneratePSI(constanValues, eddRow("pressure_transducer_c"), eddRow("pressure_transducer_c_temp"))
    End Function

    Public Function GenerateTransducerCWaterDepth(ByVal eddRow As System.Data.DataRow, ByVal targetRow As System.Data.DataRow)
        Dim constanValues As ConstanValues = GetConstants(GetLoggerId(eddRow), "TRANSDUCER_C")
        Return GenerateWaterDepth(constanValues)
    End Function

    Public Function GenerateTransducerCWaterElev(ByVal eddRow As System.Data.DataRow, ByVal targetRow As System.Data.DataRow)
        Dim constanValues As ConstanValues = GetConstants(GetLoggerId(eddRow), "TRANSDUCER_C")
        Return GenerateWaterElev(constanValues)
    End Function


#End Region

#Region "Transducer D"

    ''' <summary>
    ''' Same sequence as transducer A with the _d columns and TRANSDUCER_D constants.
    ''' </summary>
    Public Function GenerateTransducerDPressure(ByVal eddRow As System.Data.DataRow, ByVal targetRow As System.Data.DataRow)
        Dim constanValues As ConstanValues = GetConstants(GetLoggerId(eddRow), "TRANSDUCER_D")
        Return GeneratePSI(constanValues, eddRow("pressure_transducer_d"), eddRow("pressure_transducer_d_temp"))
    End Function

    Public Function GenerateTransducerDWaterDepth(ByVal eddRow As System.Data.DataRow, ByVal targetRow As System.Data.DataRow)
        Dim constanValues As ConstanValues = GetConstants(GetLoggerId(eddRow), "TRANSDUCER_D")
        Return GenerateWaterDepth(constanValues)
    End Function

    Public Function GenerateTransducerDWaterElev(ByVal eddRow As System.Data.DataRow, ByVal targetRow As System.Data.DataRow)
        Dim constanValues As ConstanValues = GetConstants(GetLoggerId(eddRow), "TRANSDUCER_D")
        Return GenerateWaterElev(constanValues)
    End Function


#End Region

#Region "Geokon central methods"

    ''' <summary>
    ''' The code is left empty, so alternating between this and the by-code lookups counts as a
    ''' logger change and resets the cache.
    ''' </summary>
    Private Function GetConstants(ByVal dataloggerId As String, ByVal transducer As String) As ConstanValues
        Return GetConstants(dataloggerId, transducer, String.Empty)
    End Function

    ''' <summary>
    ''' Returns the calibration for one transducer series of one logger, or Nothing when none is
    ''' usable. Sources are tried in turn: database by logger_id, package dt_logger_series by
    ''' logger_id, then the EDD's dt_logger_series by logger_code, and the first row whose four
    ''' constants parse wins.
    ''' </summary>
    Private Function GetConstants(ByVal dataloggerId As String, ByVal transducer As String, ByVal dataloggerCode As String) As ConstanValues
        Dim constanValues As ConstanValues = Nothing
        ' The cache and the running pressure and depth values belong to one logger; a change of id
        ' or code discards them, so interleaving rows of different loggers repeats the lookups.
        If (Not dataloggerId.Equals(currentDataLoggerId) OrElse Not dataloggerCode.Equals(currentDataLoggerCode)) Then
            retrievedConstantValues.Clear()
            currentPSIValue = Double.MinValue
            currentWaterDepth = Double.MinValue
            currentDataLoggerId = dataloggerId
            currentDataLoggerCode = dataloggerCode
        End If
        ' Cached entries include Nothing, so a failed lookup is not retried until the logger
        ' changes.
        If (retrievedConstantValues.ContainsKey(transducer)) Then
            Return retrievedConstantValues(transducer)
        End If
        Dim found As Boolean = False
        Dim sysLocCode As String = String.Empty
        Dim depth As String = String.Empty
        Try
            Dim query As String = String.Format("select * from dt_logger_series where series_name='{0}' and logger_id= '{1}'", EscapeQuotes(transducer), EscapeQuotes(dataloggerId))
            Me.Efd.Package.Connection.Open()
            Using dr As IDataReader = Me.Efd.Package.Connection.OpenReader(query)
                If (dr.Read()) Then
                    constanValues = New ConstanValues()
                    ' custom_field_1 to custom_field_4 hold G, K, R and T, and all four must
                    ' parse; otherwise found stays False and the next source is tried.
                    If Double.TryParse(dr.GetString(dr.GetOrdinal("custom_field_1")), constanValues.constandG) AndAlso Double.TryParse(dr.GetString(dr.GetOrdinal("custom_field_2")), constanValues.constandK) AndAlso Double.TryParse(dr.GetString(dr.GetOrdinal("custom_field_3")), constanValues.constandR) AndAlso Double.TryParse(dr.GetString(dr.GetOrdinal("custom_field_4")), constanValues.constandT) Then
                        ' A null or unparsable custom_field_5 gives the default ratio 2.31, which
                        ' GenerateWaterDepth multiplies the pressure by.
                        If dr.IsDBNull(dr.GetOrdinal("custom_field_5")) OrElse Not Double.TryParse(dr.GetString(dr.GetOrdinal("custom_field_5")), constanValues.conversionRatio) Then
                            constanValues.conversionRatio = 2.31
                        End If
                        depth = dr.GetValue(dr.GetOrdinal("depth")).ToString()
                        sysLocCode = If(dr.IsDBNull(dr.GetOrdinal("sys_loc_code")), String.Empty, dr.GetValue(dr.GetOrdinal("sys_loc_code")).ToString)
                        found = True
                    End If
                    dr.Close()
                End If
            End Using
            If Not found AndAlso Me.Efd.Package.Tables.Contains("dt_logger_series") Then
                Dim rows() As System.Data.DataRow = Me.Efd.Package.Tables("dt_logger_series").Select(String.Format("series_name='{0}' and logger_id= '{1}'", EscapeQuotes(transducer), EscapeQuotes(dataloggerId)))
                If rows.Length > 0 Then
                    constanValues = New ConstanValues()
                    If Double.TryParse(rows(0).Item("custom_field_1"), constanValues.constandG) AndAlso Double.TryParse(rows(0).Item("custom_field_2"), constanValues.constandK) AndAlso Double.TryParse(rows(0).Item("custom_field_3"), constanValues.constandR) AndAlso Double.TryParse(rows(0).Item("custom_field_4"), constanValues.constandT) Then
                        If Not Double.TryParse(rows(0).Item("custom_field_5").ToString(), constanValues.conversionRatio) Then
                            constanValues.conversionRatio = 2.31
                        End If
                        depth = rows(0).Item("depth").ToString()
                        sysLocCode = If(rows(0).IsNull("sys_loc_code"), String.Empty, rows(0).Item("sys_loc_code").ToString)
                        found = True
                    End If
                End If
            End If
            ' The EDD's own table is matched by logger_code rather than id, which lets the by-code
            ' lookups succeed for loggers that have no id yet.
            If Not found AndAlso Me.Efd.Tables.Contains("dt_logger_series") Then
                Dim rows() As System.Data.DataRow = Me.Efd.Tables("dt_logger_series").Select(String.Format("series_name='{0}' and logger_code= '{1}'", EscapeQuotes(transducer), EscapeQuotes(dataloggerCode)))
                If rows.Length > 0 Then
                    constanValues = New ConstanValues()
                    If Double.TryParse(rows(0).Item("custom_field_1"), constanValues.constandG) AndAlso Double.TryParse(rows(0).Item("custom_field_2"), constanValues.constandK) AndAlso Double.TryParse(rows(0).Item("custom_field_3"), constanValues.constandR) AndAlso Double.TryParse(rows(0).Item("custom_field_4"), constanValues.constandT) Then
                        If Not Double.TryParse(rows(0).Item("custom_field_5").ToString(), constanValues.conversionRatio) Then
                            constanValues.conversionRatio = 2.31
                        End If
                        depth = rows(0).Item("depth").ToString()
                        sysLocCode = If(rows(0).IsNull("sys_loc_code"), String.Empty, rows(0).Item("sys_loc_code").ToString)
                        found = True
                    End If
                End If
            End If
            ' A row that exists but whose constants fail to parse still left an object in
            ' constanValues, so it is cleared here.
            If Not found Then
                constanValues = Nothing
            End If
            ' Water constants need a sys_loc_code; without one only the pressure constants are
            ' looked up and waterConstFound is not set here.
            If (constanValues IsNot Nothing AndAlso Not String.IsNullOrEmpty(sysLocCode)) Then
                constanValues.waterConstFound = False
                ' ExecuteScalar returns the first row, so the datum with the earliest start_date
                ' is used as the collar elevation.
                Dim sqlLoc As String = String.Format("SELECT [datum_value] FROM [dt_measure_datum] where [dt_measure_datum].sys_loc_code = '{0}' order by dt_measure_datum.start_date", EscapeQuotes(sysLocCode))
                Me.Efd.Package.Connection.Open()
                ' Convert.ToString turns a null or DBNull result into an empty string, which fails
                ' TryParse and moves the lookup on to the package and EDD datum tables.
                Dim collarElev As String = System.Convert.ToString(Me.Efd.Package.Connection.ExecuteScalar(sqlLoc))
                ' Both depth and collar elevation must parse; depth comes from the series row
                ' chosen above.
                If Double.TryParse(depth, constanValues.depthOfTransducer) AndAlso Double.TryParse(collarElev, constanValues.collarElev) Then
                    constanValues.waterConstFound = True
                Else
                    If Me.Efd.Package.Tables.Contains("dt_measure_datum") Then
                        Dim rows() As System.Data.DataRow = Me.Efd.Package.Tables("dt_measure_datum").Select(String.Format("sys_loc_code= '{0}'", EscapeQuotes(sysLocCode)))
                        If rows.Length > 0 AndAlso Double.TryParse(depth, constanValues.depthOfTransducer) AndAlso Double.TryParse(rows(0).Item("datum_value").ToString(), constanValues.collarElev) Then
                            constanValues.waterConstFound = True
                        End If
                    End If
                    ' The EDD datum table is checked only when the package table gave nothing
                    ' usable.
                    If Not constanValues.waterConstFound AndAlso Me.Efd.Tables.Contains("dt_measure_datum") Then
                        Dim rows() As System.Data.DataRow = Me.Efd.Tables("dt_measure_datum").Select(String.Format("sys_loc_code= '{0}'", EscapeQuotes(sysLocCode)))
                        If rows.Length > 0 AndAlso Double.TryParse(depth, constanValues.depthOfTransducer) AndAlso Double.TryParse(rows(0).Item("datum_value").ToString(), constanValues.collarElev) Then
                            constanValues.waterConstFound = True
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            ' Any exception during the lookups yields Nothing, which the availability checks then
            ' report as missing constants.
            constanValues = Nothing
        Finally
            ' The connection is opened above for each database step and closed here on every path,
            ' including after an exception.
            Me.Efd.Package.Connection.Close()
        End Try
        ' Add is used, not assignment, because the early return above means the key cannot already
        ' be present.
        retrievedConstantValues.Add(transducer, constanValues)
        Return constanValues
    End Function

    ''' <summary>
    ''' Pressure is G * (reading - R) + K * (temperature - T). With G 0.1, R 8000, reading 8500, K
    ''' 0.05, T 20 and temperature 22 this gives 0.1 * 500 + 0.05 * 2 = 50.1. A Nothing
    ''' constanValues throws inside the Try, returns DBNull and leaves currentPSIValue as it was.
    ''' </summary>
    Private Function GeneratePSI(ByVal constanValues As ConstanValues, ByVal dataValue As Double, ByVal tempValue As Double)
        Try
            currentPSIValue = constanValues.constandG * (dataValue - constanValues.constandR) + constanValues.constandK * (tempValue - constanValues.constandT)
            Return currentPSIValue
        Catch ex As Exception
        End Try
        Return DBNull.Value
    End Function

    ''' <summary>
    ''' Depth is transducer depth - pressure * conversion ratio; with depth 100, pressure 10 and
    ''' ratio 2.31 this is 100 - 23.1 = 76.9. Double.MinValue in currentPSIValue means no pressure
    ''' is available.
    ''' </summary>
    Private Function GenerateWaterDepth(ByVal constanValues As ConstanValues)
        Try
            If Not currentPSIValue.Equals(Double.MinValue) Then
                currentWaterDepth = constanValues.depthOfTransducer - currentPSIValue * constanValues.conversionRatio
                Return currentWaterDepth
            End If
        Catch ex As Exception
        End Try
        ' Reset so the following elevation call returns DBNull instead of reusing an older depth.
        currentWaterDepth = Double.MinValue
        Return DBNull.Value
    End Function

    ''' <summary>
    ''' Elevation is collar elevation - water depth; with collar 500 and depth 76.9 this gives
    ''' 423.1.
    ''' </summary>
    Private Function GenerateWaterElev(ByVal constanValues As ConstanValues)
        Try
            If Not currentWaterDepth.Equals(Double.MinValue) Then
                Return constanValues.collarElev - currentWaterDepth
            End If
        Catch ex As Exception
        End Try
        Return DBNull.Value
    End Function

#End Region

#Region "Geokon Don't Calculate methods"

    ''' <summary>
    ''' These predicates report whether a value can be produced for a row. Each transducer check
    ''' builds on the one before it: reading present and series defined, then temperature and
    ''' pressure constants, then water constants.
    ''' </summary>
    Public Function HasBatteryVoltage(ByVal eddRow As System.Data.DataRow) As Boolean
        Return Not eddRow.IsNull("battery_voltage")
    End Function

    Public Function HasInternalTemperature(ByVal eddRow As System.Data.DataRow) As Boolean
        Return Not eddRow.IsNull("internal_temperature")
    End Function

    Public Function HasGeokonTransducerA(ByVal eddRow As System.Data.DataRow) As Boolean
        ' An unknown logger gives DBNull from GetLoggerId, whose ToString is empty, so the series
        ' check runs with an empty logger id.
        Return Not eddRow.IsNull("pressure_transducer_a") AndAlso HasGeokonTransducerSeries(GetLoggerId(eddRow).ToString(), "TRANSDUCER_A")
    End Function
    Public Function HasGeokonTransducerATemp(ByVal eddRow As System.Data.DataRow) As Boolean
        Return Not eddRow.IsNull("pressure_transducer_a_temp")
    End Function
    Public Function HasGeokonTransducerAPressure(ByVal eddRow As System.Data.DataRow) As Boolean
        ' AndAlso keeps the constant lookup from running when the reading, its series or its
        ' temperature is absent.
        Return HasGeokonTransducerA(eddRow) AndAlso HasGeokonTransducerATemp(eddRow) AndAlso PressureConstantsAvalaible(GetLoggerId(eddRow).ToString(), "TRANSDUCER_A")
    End Function
    Public Function HasGeokonTransducerAWater(ByVal eddRow As System.Data.DataRow) As Boolean
        Return HasGeokonTransducerAPressure(eddRow) AndAlso WaterConstantsAvalaible(GetLoggerId(eddRow).ToString(), "TRANSDUCER_A")
    End Function

    Public Function HasGeokonTransducerB(ByVal eddRow As System.Data.DataRow) As Boolean
        Return Not eddRow.IsNull("pressure_transducer_b") AndAlso HasGeokonTransducerSeries(GetLoggerId(eddRow).ToString(), "TRANSDUCER_B")
    End Function
    Public Function HasGeokonTransducerBTemp(ByVal eddRow As System.Data.DataRow) As Boolean
        Return Not eddRow.IsNull("pressure_transducer_b_temp")
    End Function
    Public Function HasGeokonTransducerBPressure(ByVal eddRow As System.Data.DataRow) As Boolean
        Return HasGeokonTransducerB(eddRow) AndAlso HasGeokonTransducerBTemp(eddRow) AndAlso PressureConstantsAvalaible(GetLoggerId(eddRow).ToString(), "TRANSDUCER_B")
    End Function
    Public Function HasGeokonTransducerBWater(ByVal eddRow As System.Data.DataRow) As Boolean
        Return HasGeokonTransducerBPressure(eddRow) AndAlso WaterConstantsAvalaible(GetLoggerId(eddRow).ToString(), "TRANSDUCER_B")
    End Function

    Public Function HasGeokonTransducerC(ByVal eddRow As System.Data.DataRow) As Boolean
        Return Not eddRow.IsNull("pressure_transducer_c") AndAlso HasGeokonTransducerSeries(GetLoggerId(eddRow).ToString(), "TRANSDUCER_C")
    End Function
    Public Function HasGeokonTransducerCTemp(ByVal eddRow As System.Data.DataRow) As Boolean
        Return Not eddRow.IsNull("pressure_transducer_c_temp")
    End Function
    Public Function HasGeokonTransducerCPressure(ByVal eddRow As System.Data.DataRow) As Boolean
        Return HasGeokonTransducerC(eddRow) AndAlso HasGeokonTransducerCTemp(eddRow) AndAlso PressureConstantsAvalaible(GetLoggerId(eddRow).ToString(), "TRANSDUCER_C")
    End Function
    Public Function HasGeokonTransducerCWater(ByVal eddRow As System.Data.DataRow) As Boolean
        Return HasGeokonTransducerCPressure(eddRow) AndAlso WaterConstantsAvalaible(GetLoggerId(eddRow).ToString(), "TRANSDUCER_C")
    End Function

    Public Function HasGeokonTransducerD(ByVal eddRow As System.Data.DataRow) As Boolean
        Return Not eddRow.IsNull("pressure_transducer_d") AndAlso HasGeokonTransducerSeries(GetLoggerId(eddRow).ToString(), "TRANSDUCER_D")
    End Function
    Public Function HasGeokonTransducerDTemp(ByVal eddRow As System.Data.DataRow) As Boolean
        Return Not eddRow.IsNull("pressure_transducer_d_temp")
    End Function
    Public Function HasGeokonTransducerDPressure(ByVal eddRow As System.Data.DataRow) As Boolean
        Return HasGeokonTransducerD(eddRow) AndAlso HasGeokonTransducerDTemp(eddRow) AndAlso PressureConstantsAvalaible(GetLoggerId(eddRow).ToString(), "TRANSDUCER_D")
    End Function
    Public Function HasGeokonTransducerDWater(ByVal eddRow As System.Data.DataRow) As Boolean
        Return HasGeokonTransducerDPressure(eddRow) AndAlso WaterConstantsAvalaible(GetLoggerId(eddRow).ToString(), "TRANSDUCER_D")
    End Function

    ''' <summary>
    ''' The result, False included, is cached per logger id and series name; GeokonEDPDataLoaded
    ''' does not clear this cache. The database query is skipped when there is no connection and,
    ''' unlike GetSeriesId, has no facility filter.
    ''' </summary>
    Private Function HasGeokonTransducerSeries(ByVal loggerId As String, ByVal seriesName As String) As Boolean
        If transducerSeries.ContainsKey(loggerId + "_" + seriesName) Then
            Return transducerSeries.Item(loggerId + "_" + seriesName)
        End If
        Dim found As Boolean = False
        If (Me.Efd.Package.Connection IsNot Nothing) Then
            Dim query As String = String.Format("select logger_series_id from dt_logger_series where series_name='{0}' and logger_id= '{1}'", EscapeQuotes(seriesName), EscapeQuotes(loggerId))
            Dim obj As Object = Me.Efd.Package.Connection.ExecuteScalar(query)
            found = obj IsNot Nothing AndAlso obj IsNot DBNull.Value
        End If
        If Not found AndAlso Me.Efd.Package.Tables.Contains("dt_logger_series") Then
            Dim rows() As DataRow = Me.Efd.Package.Tables("dt_logger_series").Select(String.Format("series_name='{0}' and logger_id= '{1}'", EscapeQuotes(seriesName), EscapeQuotes(loggerId)))
            found = rows.Length > 0
        End If
        transducerSeries.Add(loggerId + "_" + seriesName, found)
        Return found
    End Function

    Private Function PressureConstantsAvalaibleByCode(ByVal dataloggerCode As String, ByVal transducer As String) As Boolean
        ' Passes an empty id with the code, so the EDD table match by logger_code in GetConstants
        ' can supply constants for a logger that has no id.
        Return GetConstants(String.Empty, transducer, dataloggerCode) IsNot Nothing
    End Function

    Private Function PressureConstantsAvalaible(ByVal dataloggerId As String, ByVal transducer As String) As Boolean
        Return GetConstants(dataloggerId, transducer) IsNot Nothing
    End Function

    Private Function WaterConstantsAvalaibleByCode(ByVal dataloggerCode As String, ByVal transducer As String) As Boolean
        Dim constantValues As ConstanValues = GetConstants(String.Empty, transducer, dataloggerCode)
        Return constantValues IsNot Nothing AndAlso constantValues.waterConstFound
    End Function

    ''' <summary>
    ''' Water constants require a non-Nothing result as well as waterConstFound, so this is never
    ''' True where the pressure check is False.
    ''' </summary>
    Private Function WaterConstantsAvalaible(ByVal dataloggerId As String, ByVal transducer As String) As Boolean
        Dim constantValues As ConstanValues = GetConstants(dataloggerId, transducer)
        Return constantValues IsNot Nothing AndAlso constantValues.waterConstFound
    End Function
#End Region

#Region "Geokon Validations"
    ''' <summary>
    ''' Validates a loaded EDD table: for each non-comment row it resolves the row's datalogger,
    ''' works out which transducers lack pressure or water constants, and adds an error on each
    ''' non-null transducer reading whose constants are missing.
    ''' </summary>
    Private Sub GeokonEDPDataLoaded(ByVal eddTable As EddTable)
        Dim currentDataloggerCode As String = String.Empty
        Dim dataloggerId As String = String.Empty
        Dim pressureConstANotAvailable, pressureConstBNotAvailable, pressureConstCNotAvailable, pressureConstDNotAvailable As Boolean
        Dim waterConstANotAvailable, waterConstBNotAvailable, waterConstCNotAvailable, waterConstDNotAvailable As Boolean
        ' A column is Nothing when absent; it reaches AddError only after a Contains check on the
        ' same name.
        Dim columnA As DataColumn = eddTable.Columns("pressure_transducer_a")
        Dim columnB As DataColumn = eddTable.Columns("pressure_transducer_b")
        Dim columnC As DataColumn = eddTable.Columns("pressure_transducer_c")
        Dim columnD As DataColumn = eddTable.Columns("pressure_transducer_d")
        ' Caches are emptied first so lookups reflect the current data, and again at the end
        ' because this pass caches String.Empty for unknown loggers where GetLoggerId would cache
        ' DBNull under the same key.
        loggerIds.Clear()
        seriesIds.Clear()
        retrievedConstantValues.Clear()
        For Each row As DataRow In eddTable.Rows
            If Not eddTable.IsCommentRow(row) Then
                ' Rows with a null datalogger_id keep the flags of the last row that had one;
                ' before any such row every flag is False, so no errors are raised.
                If Not row.IsNull("datalogger_id") AndAlso Not row("datalogger_id").ToString().Equals(currentDataloggerCode) Then
                    '*Gets id from dt_logger...
                    dataloggerId = GetGenericLoggerId(row, "datalogger_id", String.Empty, True)
                    ' An empty id means the code matched no dt_logger row in the database or
                    ' package, so constants are looked up by code in the EDD instead.
                    If dataloggerId IsNot Nothing AndAlso Not String.IsNullOrEmpty(dataloggerId) Then
                        pressureConstANotAvailable = Not PressureConstantsAvalaible(dataloggerId, "TRANSDUCER_A")
                        waterConstANotAvailable = Not WaterConstantsAvalaible(dataloggerId, "TRANSDUCER_A")
                        pressureConstBNotAvailable = Not PressureConstantsAvalaible(dataloggerId, "TRANSDUCER_B")
                        waterConstBNotAvailable = Not WaterConstantsAvalaible(dataloggerId, "TRANSDUCER_B")
                        pressureConstCNotAvailable = Not PressureConstantsAvalaible(dataloggerId, "TRANSDUCER_C")
                        waterConstCNotAvailable = Not WaterConstantsAvalaible(dataloggerId, "TRANSDUCER_C")
                        pressureConstDNotAvailable = Not PressureConstantsAvalaible(dataloggerId, "TRANSDUCER_D")
                        waterConstDNotAvailable = Not WaterConstantsAvalaible(dataloggerId, "TRANSDUCER_D")
                    ElseIf Not row.IsNull("datalogger_id") Then
                        pressureConstANotAvailable = Not PressureConstantsAvalaibleByCode(row("datalogger_id").ToString(), "TRANSDUCER_A")
                        waterConstANotAvailable = Not WaterConstantsAvalaibleByCode(row("datalogger_id").ToString(), "TRANSDUCER_A")
                        pressureConstBNotAvailable = Not PressureConstantsAvalaibleByCode(row("datalogger_id").ToString(), "TRANSDUCER_B")
                        waterConstBNotAvailable = Not WaterConstantsAvalaibleByCode(row("datalogger_id").ToString(), "TRANSDUCER_B")
                        pressureConstCNotAvailable = Not PressureConstantsAvalaibleByCode(row("datalogger_id").ToString(), "TRANSDUCER_C")
                        waterConstCNotAvailable = Not WaterConstantsAvalaibleByCode(row("datalogger_id").ToString(), "TRANSDUCER_C")
                        pressureConstDNotAvailable = Not PressureConstantsAvalaibleByCode(row("datalogger_id").ToString(), "TRANSDUCER_D")
                        waterConstDNotAvailable = Not WaterConstantsAvalaibleByCode(row("datalogger_id").ToString(), "TRANSDUCER_D")
                    End If
                End If
                ' Errors go on the reading's column and only where a reading exists. Missing
                ' pressure constants also bring a water-depth error, since water constants cannot
                ' exist without them.
                If row.Table.Columns.Contains("pressure_transducer_a") AndAlso Not row.IsNull("pressure_transducer_a") Then
                    If pressureConstANotAvailable Then
                        AddError(row, columnA, EddErrors.MissingPressureConstants)
                    End If
                    If waterConstANotAvailable Then
                        AddError(row, columnA, EddErrors.MissingWaterDepthConstants)
                    End If
                End If
                If row.Table.Columns.Contains("pressure_transducer_b") AndAlso Not row.IsNull("pressure_transducer_b") Then
                    If pressureConstBNotAvailable Then
                        AddError(row, columnB, EddErrors.MissingPressureConstants)
                    End If
                    If waterConstBNotAvailable Then
                        AddError(row, columnB, EddErrors.MissingWaterDepthConstants)
                    End If
                End If
                If row.Table.Columns.Contains("pressure_transducer_c") AndAlso Not row.IsNull("pressure_transducer_c") Then
                    If pressureConstCNotAvailable Then
                        AddError(row, columnC, EddErrors.MissingPressureConstants)
                    End If
                    If waterConstCNotAvailable Then
                        AddError(row, columnC, EddErrors.MissingWaterDepthConstants)
                    End If
                End If
                If row.Table.Columns.Contains("pressure_transducer_d") AndAlso Not row.IsNull("pressure_transducer_d") Then
                    If pressureConstDNotAvailable Then
                        AddError(row, columnD, EddErrors.MissingPressureConstants)
                    End If
                    If waterConstDNotAvailable Then
                        AddError(row, columnD, EddErrors.MissingWaterDepthConstants)
                    End If
                End If
            End If
        Next
        ' Cleared again so id lookups made after validation start from their own DBNull defaults.
        loggerIds.Clear()
        seriesIds.Clear()
        retrievedConstantValues.Clear()
    End Sub

#End Region


End Class
