Imports System.Xml, System.Xml.XPath
Imports SyreRa.Common, SyreRa.Common.Data, SyreRa.Common.log4net
Imports SyreRa.EDP
Imports SyreRa.EDGE.Forms
Imports SyreRa.EDGE.Extra.DataLoggers
Imports SyreRa.EDGE
Partial Public Class EDGE_Handler
    Inherits EddCustomHandler


#Region "Solinst Barologger"

    ''' <summary>
    ''' Loads the solinst barologger xml.
    ''' </summary>
    ''' <param name="filename">The filename.</param>
    ''' <param name="efd">The efd.</param>
    ''' <returns>Read status.</returns>
    Private Function LoadSolinst_Barologger_XML(ByVal filename As String, ByVal efd As EddFormatDefinition) As Boolean
        Dim successfullRead As Boolean = False

        ' Outside EDGE nothing is imported and the function reports False.
        If Me.IsEdge Then
            Dim mainform = Main.GetInstance()
            Dim f = mainform.GetTabs.FirstOrDefault(Function(x) x.Name = TABLE_SOLINST_BAROLOGGER)
            Dim evtArgs As EventArgsEdd
            If f IsNot Nothing Then
                evtArgs = New EventArgsEdd With {.Edd = efd, .Rvf = efd.package}
                ' Before and after handlers bracket the import with the same event args. If the
                ' import throws, the after handler is not called.
                f.Handler_BeforeEddOpen(Me, evtArgs)
            End If
            ' If no tab of this name exists, the import still runs, just without the open events.
            successfullRead = Import.ImportSolinstBarologgerXml(filename, efd, TABLE_SOLINST_BAROLOGGER)
            If f IsNot Nothing Then
                f.Handler_AfterEddOpen(Me, evtArgs)
            End If
        End If

        Return successfullRead
    End Function
    ''' <summary>
    ''' Loads the solinst gold level xml.
    ''' </summary>
    ''' <param name="filename">The filename.</param>
    ''' <param name="efd">The efd.</param>
    ''' <returns>Read status.</returns>
    Private Function LoadSolinst_GoldLevel_XML(ByVal filename As String, ByVal efd As EddFormatDefinition) As Boolean
        Dim successfullRead As Boolean = False

        If Me.IsEdge Then
            Dim mainform = Main.GetInstance()
            Dim f = mainform.GetTabs.FirstOrDefault(Function(x) x.Name = TABLE_SOLINST_GOLDLEVEL)
            Dim evtArgs As EventArgsEdd
            If f IsNot Nothing Then
                evtArgs = New EventArgsEdd With {.Edd = efd, .Rvf = efd.package}
                f.Handler_BeforeEddOpen(Me, evtArgs)
            End If
            successfullRead = Import.ImportSolinstloggerXml(filename, efd, TABLE_SOLINST_GOLDLEVEL)
            If f IsNot Nothing Then
                f.Handler_AfterEddOpen(Me, evtArgs)
            End If
        End If

        Return successfullRead
    End Function
    ''' <summary>
    ''' Loads the solinst barologger.
    ''' </summary>
    ''' <param name="filename">The filename.</param>
    ''' <param name="efd">The efd.</param>
    ''' <returns>Read status.</returns>
    Private Function LoadSolinst_Barologger(ByVal filename As String, ByVal efd As EddFormatDefinition) As Boolean
        Dim successfullRead As Boolean = False

        If Me.IsEdge Then
            Dim mainform = Main.GetInstance()
            Dim f = mainform.GetTabs.FirstOrDefault(Function(x) x.Name = TABLE_SOLINST_BAROLOGGER)
            Dim evtArgs As EventArgsEdd
            If f IsNot Nothing Then
                evtArgs = New EventArgsEdd With {.Edd = efd, .Rvf = efd.package}
                f.Handler_BeforeEddOpen(Me, evtArgs)
            End If
            successfullRead = Import.ImportSolinstBarologger(filename, efd, TABLE_SOLINST_BAROLOGGER)
            If f IsNot Nothing Then
                f.Handler_AfterEddOpen(Me, evtArgs)
            End If
        End If

        Return successfullRead
    End Function

#End Region

#Region "Solinst Leveltroll"


    ''' <summary>
    ''' Escapes single quotes in a value that is placed inside a quoted SQL or filter literal.
    ''' </summary>
    ''' <param name="value">The value.</param>
    ''' <returns>The escaped value.</returns>
    Private Shared Function EscapeSqlText(ByVal value As String) As String
        If value Is Nothing Then
            Return Nothing
        End If
        ' Doubling quotes works for both SQL literals and DataTable.Select filters. For example,
        ' a'b becomes a''b, and Nothing stays Nothing.
        Return value.Replace("'", "''")
    End Function

    ''' <summary>
    ''' Determines whether the specified eddRow is linked level series.
    ''' </summary>
    ''' <param name="eddRow">The data row from the edd sheet.</param>
    ''' <param name="targetRow">The target row.</param>
    ''' <returns></returns>
    Public Function IsLinkedLevelSeries(eddRow As DataRow, targetRow As DataRow) As Boolean
        ' AndAlso short-circuits, so while the flag is off the cached linked-series lookup is
        ' never started.
        Return solinstGoldCreateLevelSeries AndAlso (Not GetLinkedLevelSeriesId(eddRow, targetRow) Is Nothing)
    End Function
    ''' <summary>
    ''' Gets the linked level series id.
    ''' </summary>
    ''' <param name="eddRow">The data row of the edd sheet.</param>
    ''' <param name="targetRow">The result target row.</param>
    ''' <returns></returns>
    Public Function GetLinkedLevelSeriesId(eddRow As DataRow, targetRow As DataRow) As String
        ' These Static locals belong to this handler instance, so the linked level series id is
        ' worked out from the first row passed in and then returned for every later call, whatever
        ' rows are given.
        Static levelSeriesId As String = Nothing
        Static checkMade As Boolean = False
        ' A lookup that finds nothing still sets checkMade, so later calls return Nothing without
        ' querying again.
        If Not checkMade Then
            checkMade = True
            levelSeriesId = Nothing

            'EDGE-80 - Changes to Linked Series
            Dim liveLevelSeries As String = String.Empty
            liveLevelSeries = CStr(GetGenericLiveLoggerValue(CStr(Me.GetDataLoggerCode(eddRow)), CStr(Me.GetLiveSysLocCode(eddRow)), "custom_field_1", Nothing))
            If Not String.IsNullOrEmpty(liveLevelSeries) Then
                Dim liveLevelLogger As Integer? = GetGenericLiveLoggerId(liveLevelSeries, CStr(Me.GetLiveSysLocCode(eddRow)), Nothing, True)
                If liveLevelLogger.HasValue Then
                    Dim tgtId = GetSeriesId(Nothing, Me.GetLiveSeriesNameRemap(targetRow.Table.DataSet, targetRow.Table.TableName, SERIES_LEVEL), CStr(liveLevelLogger.Value))
                    ' A series with no id comes back as DBNull and leaves the linked id as
                    ' Nothing.
                    If tgtId IsNot DBNull.Value Then
                        levelSeriesId = tgtId.ToString()
                    End If
                End If
            End If
        End If

        Return levelSeriesId
    End Function
    ''' <summary>
    ''' Gets the solinst/leveltroll series name..
    ''' </summary>
    ''' <param name="eddRow">The data row from the edd sheet.</param>
    ''' <param name="targetRow">The result target row.</param>
    ''' <returns></returns>
    Public Function GetSolinstElevationSeriesName(eddRow As DataRow, targetRow As DataRow) As Object
        Return Me.GetLiveSeriesNameRemap(targetRow.Table.DataSet, targetRow.Table.TableName, SERIES_ELEVATION)
    End Function
    ''' <summary>
    ''' Gets the solinst/leveltroll series id.
    ''' </summary>
    ''' <param name="eddRow">The data row from the edd sheet.</param>
    ''' <param name="targetRow">The result target row.</param>
    ''' <returns></returns>
    Public Function GetSolinstElevationSeriesId(eddRow As DataRow, targetRow As DataRow) As Object
        Return GetNewLiveLoggerSeriesId(eddRow, targetRow, Me.GetLiveSeriesNameRemap(targetRow.Table.DataSet, targetRow.Table.TableName, SERIES_ELEVATION))
    End Function
    ''' <summary>
    ''' Determines whether the specified eddRow is solinst/leveltroll elevation data.
    ''' </summary>
    ''' <param name="eddRow">The data row from the edd sheet.</param>
    ''' <param name="targetRow">The result target row.</param>
    ''' <returns>
    ''' 	<c>true</c> if the specified eddRow is solinst/leveltroll elevation data; otherwise, <c>false</c>.
    ''' </returns>
    Public Function IsSolinstElevationData(eddRow As DataRow, targetRow As DataRow) As Boolean
        ' The elevation is reset on every call, and GetSolinstElevationValue returns whatever the
        ' last call left here. This method must therefore run for a row before that row's value is
        ' read.
        _elevationValue = Nothing
        Dim fv As Single

        ' The row needs a linked level series, a date, and a field1 that parses as Single.
        ' Otherwise no elevation is produced and the method returns False.
        If Me.GetLinkedLevelSeriesId(eddRow, targetRow) IsNot Nothing AndAlso Not eddRow.IsNull("field1") AndAlso Not eddRow.IsNull("date") _
            AndAlso Single.TryParse(CStr(eddRow("field1")), fv) Then

            'Added support for importing GW measurement values
            Dim siteSysLocCode As Object = Me.GetLiveSysLocCode(eddRow)
            If siteSysLocCode IsNot Nothing Then
                Dim mvDatum As Single? = Me.RetrieveMesureDatum(siteSysLocCode.ToString())
                If mvDatum.HasValue Then
                    Dim offset As Single? = Me.GetOffset(eddRow)
                    If offset.HasValue Then
                        Dim levelValue As Single? = RetrieveMatchedLevelValue(eddRow, targetRow)
                        If levelValue.HasValue Then
                            Dim ev As Single = fv - levelValue.Value
                            ' The transducer height is fixed on the first row that gets a level
                            ' value, and every later row reuses it. For example, with datum 100,
                            ' offset 2, field1 12.5 and level 10.0, ev is 2.5, the height is 95.5
                            ' and the elevation is 98.0. A later row with field1 13.0 and level
                            ' 10.0 then gives 95.5 + 3.0 = 98.5.
                            If Not _heightOfTransducer.HasValue Then
                                _heightOfTransducer = (mvDatum.Value - offset) - ev
                            End If
                            _elevationValue = _heightOfTransducer.Value + ev
                        End If
                    End If
                End If
            End If
        End If

        Return _elevationValue.HasValue
    End Function

    ''' <summary>
    ''' Interpolate the value..
    ''' </summary>
    ''' <param name="rows">The rows to interplate.</param>
    ''' <param name="time">The time to interpolate at.</param>
    ''' <returns></returns>
    Public Shared Function InterpolatedValue(ByVal rows As DataRow(), ByVal time As DateTime) As Single?

        Dim values As New List(Of ValueData)
        For Each r In rows
            If Not r.IsNull("datum_value") Then
                Dim d As New ValueData
                d.time = CDate(r("datum_utc_dt"))
                Dim ts = time - d.time
                If ts.TotalMinutes < 0 Then
                    d.timeSpan = CInt(ts.TotalMinutes * -1)
                Else
                    d.timeSpan = CInt(ts.TotalMinutes)
                End If

                d.value = CSng(r("datum_value"))
                values.Add(d)
            End If
        Next

        ' The two readings closest in time are used, with distance in absolute minutes rounded by
        ' CInt. OrderBy is stable, so on a tie the row listed first wins. With a single reading,
        ' its value is returned; with none, First throws.
        If values.Count = 1 Then
            Return values(0).value
        End If
        Dim topTwoTimeSpans = values.OrderBy(Function(x) x.timeSpan).First()
        Dim lastTwoTimeSpans = values.OrderBy(Function(x) x.timeSpan).Skip(1).First()

        ' This draws a straight line through the two nearest readings, so a time outside them is
        ' extrapolated. For example, 5.0 at 10:00 and 5.6 at 10:15, asked for 10:05, gives 5.0 +
        ' (0.6 / 15) * 5 = 5.2.
        Return CSng(topTwoTimeSpans.value + ((lastTwoTimeSpans.value - topTwoTimeSpans.value) / (lastTwoTimeSpans.time - topTwoTimeSpans.time).TotalMinutes * (time - topTwoTimeSpans.time).TotalMinutes))
    End Function

    ''' <summary>
    ''' Retrieves the matched level value.
    ''' </summary>
    ''' <param name="eddRow">The data row of the edd sheet.</param>
    ''' <param name="targetRow">The associated target row.</param>
    ''' <returns></returns>
    Public Function RetrieveMatchedLevelValue(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As Single?
        Dim levelValue As Single? = Nothing

        ' The lookup goes in this order: an exact timestamp in the database, then an exact
        ' timestamp in the package table, then interpolation over a window of three hours either
        ' side. The first source that yields a value wins.
        Dim levelSeriesId As String = Me.GetLinkedLevelSeriesId(eddRow, targetRow)
        Dim date1 As DateTime
        If levelSeriesId IsNot Nothing AndAlso DateTime.TryParse(eddRow("date").ToString(), date1) Then
            Dim query = String.Format("select datum_value from [dt_logger_datum] where logger_series_id = '{0}' and datum_utc_dt = '{1}'", EscapeSqlText(levelSeriesId), date1.ToString("s"))
            Dim value As Object = Efd.package.Connection.ExecuteScalar(query)
            ' Only a Single result is accepted here; any other numeric type falls through to the
            ' package table.
            If value IsNot Nothing AndAlso TypeOf (value) Is Single Then
                levelValue = DirectCast(value, Single)
            Else
                query = String.Format("logger_series_id = '{0}' and datum_utc_dt = #{1}#", EscapeSqlText(levelSeriesId), date1.ToString("s"))
                If CType(Efd.package, DataSet).Tables.Contains("dt_logger_datum") Then
                    Dim rows = CType(Efd.package, DataSet).Tables("dt_logger_datum").Select(query)
                    ' In the package table, the value is taken only when it is stored as Decimal.
                    If rows.Length > 0 AndAlso (TypeOf rows(0)("datum_value") Is Decimal) Then
                        levelValue = Convert.ToSingle(CDec(rows(0)("datum_value")))
                    End If
                End If
            End If

            If Not levelValue.HasValue Then
                'EDGE-80 - Changed interpolation to only force Level values at the current time to ingest level value.
                query = String.Format("select datum_utc_dt, datum_value from [dt_logger_datum] where logger_series_id = '{0}' and datum_utc_dt BETWEEN  '{1}' and '{2}'", EscapeSqlText(levelSeriesId), date1.Subtract(TimeSpan.FromHours(3)).ToString("s"), date1.AddHours(3).ToString("s"))
                Dim ds As New DataSet
                Efd.package.Connection.Fill(ds, "dt_logger_datum", New SafeSqlString(query))
                If ds.Tables.Contains("dt_logger_datum") AndAlso ds.Tables("dt_logger_datum").Rows.Count > 0 Then
                    ' The window is three hours either side of the row's date, and the value is
                    ' interpolated from the two readings closest to it.
                    levelValue = InterpolatedValue(ds.Tables("dt_logger_datum").Select(), date1).Value
                Else
                    query = String.Format("logger_series_id = '{0}' and datum_utc_dt >= #{1}# and datum_utc_dt < #{2}#", EscapeSqlText(levelSeriesId), date1.Subtract(TimeSpan.FromHours(3)).ToString("s"), date1.AddHours(3).ToString("s"))
                    If CType(Efd.package, DataSet).Tables.Contains("dt_logger_datum") Then
                        Dim rows = CType(Efd.package, DataSet).Tables("dt_logger_datum").Select(query)
                        If rows.Length > 0 Then
                            levelValue = InterpolatedValue(rows, date1).Value
                        End If
                    End If

                End If
            End If
        End If

        Return levelValue
    End Function

    ''' <summary>
    ''' Checks the matched level value.
    ''' </summary>
    ''' <param name="eddRow">The data row of the edd sheet.</param>
    ''' <param name="targetRow">The associated target row.</param>
    ''' <returns></returns>
    Public Function CheckMatchedLevelValue(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As Boolean
        ' This follows the same lookup sequence as RetrieveMatchedLevelValue but only reports
        ' whether a source has data. Keep the two methods in step when changing either one.
        Me.IsLinkedLevelSeries(eddRow, targetRow)
        Dim levelValue = False

        Dim levelSeriesId As String = Me.GetLinkedLevelSeriesId(eddRow, targetRow)
        Dim date1 As DateTime
        If levelSeriesId IsNot Nothing AndAlso DateTime.TryParse(eddRow("date").ToString(), date1) Then
            Dim query = String.Format("select datum_value from [dt_logger_datum] where logger_series_id = '{0}' and datum_utc_dt = '{1}'", EscapeSqlText(levelSeriesId), date1.ToString("s"))
            Dim value As Object = Efd.package.Connection.ExecuteScalar(query)
            If value IsNot Nothing AndAlso TypeOf (value) Is Single Then
                levelValue = True
            Else
                query = String.Format("logger_series_id = '{0}' and datum_utc_dt = #{1}#", EscapeSqlText(levelSeriesId), date1.ToString("s"))
                If CType(Efd.package, DataSet).Tables.Contains("dt_logger_datum") Then
                    Dim rows = CType(Efd.package, DataSet).Tables("dt_logger_datum").Select(query)
                    If rows.Length > 0 AndAlso (TypeOf rows(0)("datum_value") Is Decimal) Then
                        levelValue = True
                    End If
                End If
            End If

            If Not levelValue Then
                'EDGE-80 - Changed interpolation to only force Level values at the current time to ingest level value.
                query = String.Format("select datum_utc_dt, datum_value from [dt_logger_datum] where logger_series_id = '{0}' and datum_utc_dt BETWEEN  '{1}' and '{2}'", EscapeSqlText(levelSeriesId), date1.Subtract(TimeSpan.FromHours(3)).ToString("s"), date1.AddHours(3).ToString("s"))
                Dim ds As New DataSet
                Efd.package.Connection.Fill(ds, "dt_logger_datum", New SafeSqlString(query))
                If ds.Tables.Contains("dt_logger_datum") AndAlso ds.Tables("dt_logger_datum").Rows.Count > 0 Then
                    levelValue = True
                Else
                    query = String.Format("logger_series_id = '{0}' and datum_utc_dt >= #{1}# and datum_utc_dt < #{2}#", EscapeSqlText(levelSeriesId), date1.Subtract(TimeSpan.FromHours(3)).ToString("s"), date1.AddHours(3).ToString("s"))
                    If CType(Efd.package, DataSet).Tables.Contains("dt_logger_datum") Then
                        Dim rows = CType(Efd.package, DataSet).Tables("dt_logger_datum").Select(query)
                        If rows.Length > 0 Then
                            levelValue = True
                        End If
                    End If

                End If
            End If
        End If

        Return levelValue
    End Function

    ''' <summary>
    ''' Retrieves the measure datum.
    ''' </summary>
    ''' <param name="sysLocCode">The sys loc code.</param>
    ''' <returns></returns>
    Public Function RetrieveMesureDatum(ByVal sysLocCode As String) As Single?
        Dim measureValue As Single?
        ' The cache lasts for the life of this handler and also stores Nothing, so a site with no
        ' datum is looked up only once. sysLocCode must not be Nothing, because Dictionary keys
        ' cannot be null; the callers check for this first.
        Static mvDatumDictionary As New Dictionary(Of String, Single?)

        If Not mvDatumDictionary.ContainsKey(sysLocCode) Then
            ' ExecuteScalar returns the first row, so the ordering makes the datum with the
            ' earliest start_date win.
            Dim query = String.Format("SELECT [datum_value] FROM [dt_measure_datum] where [dt_measure_datum].sys_loc_code = '{0}' order by dt_measure_datum.start_date", EscapeSqlText(sysLocCode))
            Efd.package.Connection.Open()
            Dim value As Object = Efd.package.Connection.ExecuteScalar(query)
            If value IsNot Nothing AndAlso TypeOf (value) Is Single Then
                measureValue = CType(value, Single)
            Else
                ' The fallbacks run in order: the package table, which accepts only values stored
                ' as Single, then the format definition's own table, which accepts any value whose
                ' text parses as Single.
                If CType(Efd.package, DataSet).Tables.Contains("dt_measure_datum") Then
                    Dim rows = CType(Efd.package, DataSet).Tables("dt_measure_datum").Select(String.Format("sys_loc_code= '{0}'", EscapeSqlText(sysLocCode)))
                    If rows.Length > 0 AndAlso (TypeOf rows(0)("datum_value") Is Single) Then
                        measureValue = CType(rows(0)("datum_value"), Single)
                    End If
                End If

                If Not measureValue.HasValue Then
                    If CType(Efd, DataSet).Tables.Contains("dt_measure_datum") Then
                        Dim rows = CType(Efd, DataSet).Tables("dt_measure_datum").Select(String.Format("sys_loc_code= '{0}'", EscapeSqlText(sysLocCode)))
                        Dim mValue As Single
                        If rows.Length > 0 AndAlso Single.TryParse(rows(0)("datum_value").ToString(), mValue) Then
                            measureValue = mValue
                        End If
                    End If
                End If
            End If
            mvDatumDictionary.Add(sysLocCode, measureValue)
        End If

        Return mvDatumDictionary(sysLocCode)
    End Function

    ''' <summary>
    ''' Gets the solinst/leveltroll elevation value.
    ''' </summary>
    ''' <param name="eddRow">The edd row.</param>
    ''' <returns></returns>
    Public Function GetSolinstElevationValue(ByVal eddRow As DataRow) As Object
        If _elevationValue.HasValue Then
            Return _elevationValue.Value
        End If
        Return DBNull.Value
    End Function

    ''' <summary>
    ''' Gets the offset.
    ''' </summary>
    ''' <param name="eddRow">The edd row.</param>
    ''' <returns></returns>
    Public Function GetOffset(ByVal eddRow As DataRow) As Single?
        For Each row As DataRow In eddRow.Table.Rows
            Dim value As Single
            ' The whole sheet is scanned on each call. The first row whose first cell starts with
            ' "#Offset", ignoring case, and whose second cell parses wins, so every row in the
            ' sheet shares one offset.
            If row(0).ToString().ToLower.StartsWith(COMMENT_OFFSET.ToLower) AndAlso Single.TryParse(row(1).ToString(), value) Then
                Return value
            End If
        Next
        Return Nothing
    End Function
    ''' <summary>
    ''' Solinsts the gold level data loaded.
    ''' </summary>
    ''' <param name="eddTable">The EDD Table.</param>
    Private Sub SolinstGoldLevelDataLoaded(ByVal eddTable As EddTable)
        'This will load the comments rows with the appropriate information.
        Me.LiveDataLoggerDataLoaded(eddTable)
        If Me.solinstGoldCreateLevelSeries AndAlso CType(Me.Efd.package, DataSet).Tables.Contains("dt_logger_series") Then
            Dim errorMeasureValue As Boolean = False
            Dim errorOffset As Boolean = False
            Dim perfromCheck As Boolean = True
            Dim syscode As Object = Nothing
            Dim newRow As DataRow = Nothing
            'Solinst Gold
            For Each row As DataRow In eddTable.Rows
                If Not eddTable.IsCommentRow(row) Then
                    Try
                        ' The datum and offset checks run only on the first non-comment row. Later
                        ' rows copy that row's error, because a site's datum and the sheet offset
                        ' are the same for every row.
                        If perfromCheck Then
                            ' This row is created once and never added to the table. It only lets
                            ' IsLinkedLevelSeries reach the target table and dataset for
                            ' remapping.
                            newRow = CType(Me.Efd.package, DataSet).Tables("dt_logger_series").NewRow()
                            syscode = Me.GetLiveSysLocCode(row)
                            If syscode IsNot Nothing Then
                                If Not Me.RetrieveMesureDatum(syscode.ToString()).HasValue Then
                                    MyBase.AddError(row, EddErrors.MissingMeasureValue)
                                    errorMeasureValue = True
                                Else
                                    ' The offset is checked only when a datum was found, so at
                                    ' most one of the two errors is set. If the first row has no
                                    ' sys_loc_code, neither check runs and no rows get these
                                    ' errors.
                                    If Not Me.GetOffset(row).HasValue Then
                                        MyBase.AddError(row, EddErrors.MissingOffset)
                                        errorOffset = True
                                    End If
                                End If
                            End If
                            perfromCheck = False
                        Else
                            If errorOffset Then
                                MyBase.AddError(row, EddErrors.MissingOffset)
                            ElseIf errorMeasureValue Then 'Here we just need to add errors to all the lines if we had a issue on the first row..
                                MyBase.AddError(row, EddErrors.MissingMeasureValue)
                            End If
                        End If
                        If Not IsLinkedLevelSeries(row, newRow) Then
                            MyBase.AddError(row, EddErrors.MissingLevelForBarologger)
                        End If
                    Catch ex As Exception
                        SyreRa.Common.log4net.GetLogger(GetType(EDGE_Handler)).[Error](ex.Message, ex)
                    End Try
                End If
            Next
        End If

    End Sub

#End Region

#Region "Name and Column/Value Remapping"
    ''' <summary>
    ''' Gets the live series name remapping.
    ''' </summary>
    ''' <param name="edd">The EDD.</param>
    ''' <param name="remapCode">The remap code.</param>
    ''' <param name="seriesName">The series name.</param>
    ''' <returns>The remapped value.</returns>
    Public Function GetLiveSeriesNameRemap(ByVal edd As EddFormatDefinition, ByVal remapCode As String, ByVal seriesName As String) As String
        Return Me.GetLiveNameRemap(CType(edd.package, DataSet), remapCode, seriesName, "series_name")
    End Function

    ''' <summary>
    ''' Gets the live unit remapping.
    ''' </summary>
    ''' <param name="edd">The EDD.</param>
    ''' <param name="remapCode">The remap code.</param>
    ''' <param name="seriesName">The unit name.</param>
    ''' <returns>The remapped value.</returns>
    Public Function GetLiveUnitNameRemap(ByVal edd As EddFormatDefinition, ByVal remapCode As String, ByVal seriesName As String) As String
        Return Me.GetLiveNameRemap(CType(edd.package, DataSet), remapCode, seriesName, "unit")
    End Function

    ''' <summary>
    ''' Gets the live name remap.
    ''' </summary>
    ''' <param name="targetDataset">The target dataset.</param>
    ''' <param name="remapCode">The remap code.</param>
    ''' <param name="valueName">Name of the value.</param>
    ''' <param name="valueField">The value field.</param>
    ''' <returns>The live name remap.</returns>
    Public Function GetLiveNameRemap(ByVal targetDataset As DataSet, ByVal remapCode As String, ByVal valueName As String, ByVal valueField As String) As String
        Dim remapValue As String = valueName
        If targetDataset.Tables.Contains("rt_remap_detail") Then
            ' The placeholders are out of order on purpose: external_field gets valueField and
            ' external_value gets valueName. If there is no row, or internal_value is null or
            ' empty, the input name is returned unchanged.
            Dim conditions = String.Format("remap_code = '{0}' and external_field = '{2}' and external_value = '{1}'", remapCode, valueName, valueField)
            Dim rows = targetDataset.Tables("rt_remap_detail").Select(conditions)
            If rows.Length > 0 AndAlso Not rows(0).IsNull("internal_value") Then
                Dim value = rows(0)("internal_value").ToString()
                If Not String.IsNullOrEmpty(value) Then
                    remapValue = value
                End If
            End If
        End If
        Return remapValue
    End Function
#End Region

#Region "Live DataLogger"
    ''' <summary>
    ''' Gets the live logger id.
    ''' </summary>
    ''' <param name="eddRow">The full data row from the EDD.</param>
    ''' <returns>The live logger id.</returns>
    Public Function GetNewLiveLoggerId(ByVal eddRow As DataRow) As Object
        ' NewId is called on every call, even when a cached id is returned and the new one goes
        ' unused.
        Return Me.GetGenericLiveLoggerId(CStr(Me.GetDataLoggerCode(eddRow)), CStr(Me.GetLiveSysLocCode(eddRow)), Efd.package.Connection.NewId(), True)
    End Function

    ''' <summary>
    ''' Gets the live logger id.
    ''' </summary>
    ''' <param name="eddRow">The edd row.</param>
    ''' <returns></returns>
    Public Function GetLiveLoggerId(ByVal eddRow As DataRow) As Object
        Return Me.GetGenericLiveLoggerId(CStr(Me.GetDataLoggerCode(eddRow)), CStr(Me.GetLiveSysLocCode(eddRow)), DBNull.Value, True)
    End Function

    ''' <summary>
    ''' Gets a generic live logger id.
    ''' </summary>
    ''' <param name="loggerCode">The logger code.</param>
    ''' <param name="sysLocCode">The sys loc code.</param>
    ''' <param name="defaultValue">The default value.</param>
    ''' <param name="cacheValue">if set to <c>true</c> [cache value].</param>
    ''' <returns>The logger id.</returns>
    Private Function GetGenericLiveLoggerId(ByVal loggerCode As String, ByVal sysLocCode As String, ByVal defaultValue As Object, ByVal cacheValue As Boolean) As Object
        ' A cached entry is returned as is, whatever defaultValue is passed. After
        ' GetNewLiveLoggerId has cached a new id for a pair, GetLiveLoggerId returns that same id
        ' rather than DBNull.
        Dim loggerId As Object = defaultValue
        If loggerCode IsNot Nothing Then
            Dim cashedValue As String = loggerCode
            If sysLocCode IsNot Nothing Then
                cashedValue += sysLocCode
            End If
            ' The cache key is the logger code followed directly by the sys_loc_code, with no
            ' separator between them.
            If loggerIds.ContainsKey(cashedValue) Then
                Return loggerIds(cashedValue)
            End If
            loggerId = Me.GetGenericLiveLoggerValue(loggerCode, sysLocCode, "logger_id", defaultValue)
            If cacheValue Then
                ' The default is cached along with real ids. A new id from GetNewLiveLoggerId is
                ' therefore generated once per logger and location, and reused for later rows.
                loggerIds.Add(cashedValue, loggerId)
            End If
        End If
        Return loggerId
    End Function

    ''' <summary>
    ''' Gets the live logger value.
    ''' </summary>
    ''' <param name="loggerCode">The logger code</param>
    ''' <param name="sysLocCode">The sys loc code.</param>
    ''' <param name="column">The column.</param>
    ''' <param name="defaultValue">The default value.</param>
    ''' <returns></returns>
    Private Function GetGenericLiveLoggerValue(ByVal loggerCode As String, ByVal sysLocCode As String, ByVal column As String, ByVal defaultValue As Object) As Object
        If loggerCode IsNot Nothing Then
            ' The database query filters by the connection's facility, while the package table
            ' fallback below matches only logger code and sys_loc_code.
            Dim conditions = String.Format("select {0} from dt_logger where logger_code= '{1}' and facility_id = '{2}'", column, EscapeSqlText(loggerCode), Efd.package.Connection.FacilityId)
            If sysLocCode IsNot Nothing Then
                conditions = String.Format("{0} and sys_loc_code = '{1}'", conditions, EscapeSqlText(sysLocCode))
            End If
            Dim loggerValue = Efd.package.Connection.ExecuteScalar(conditions)
            If loggerValue IsNot Nothing AndAlso loggerValue IsNot DBNull.Value Then
                Return loggerValue
            ElseIf CType(Efd.package, DataSet).Tables.Contains("dt_logger") Then
                conditions = String.Format("logger_code= '{0}'", EscapeSqlText(loggerCode))
                If sysLocCode IsNot Nothing Then
                    conditions = String.Format("{0} and sys_loc_code = '{1}'", conditions, EscapeSqlText(sysLocCode))
                End If
                Dim rows = CType(Efd.package, DataSet).Tables("dt_logger").Select(conditions)
                If rows.Length > 0 Then
                    ' This may return DBNull when the matched row has no value in the column.
                    Return rows(0)(column)
                End If
            End If
        End If
        Return defaultValue
    End Function

    Public Function GetDataLoggerCode(ByVal eddRow As DataRow) As Object
        Return GetHeaderInfo(eddRow, COMMENT_LOGGER_ID, 1)
    End Function

    Public Function GetLiveSysLocCode(ByVal eddRow As DataRow) As Object
        Return GetHeaderInfo(eddRow, COMMENT_SYS_LOC_CODE, 1)
    End Function

    Public Function GetHeaderInfo(ByVal eddRow As DataRow, ByVal commentName As String, ByVal commentDataColumn As String) As Object
        ' IndexOf returns -1 when the sheet has no column of this name.
        Return GetHeaderInfo(eddRow, commentName, eddRow.Table.Columns.IndexOf(commentDataColumn))
    End Function
#End Region

End Class
