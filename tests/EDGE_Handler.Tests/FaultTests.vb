''' <summary>Rules, branches and error paths the jobs rest on.</summary>
<TestFixture>
Public Class FaultTests

    ''' <summary>
    ''' Values come as name/value pairs: each even index is a column name and the next index is its
    ''' value.
    ''' </summary>
    Private Shared Function AddRow(table As DataTable, ParamArray values() As Object) As DataRow
        Dim row As DataRow = table.NewRow()
        ' The row is added before any value is set, so each assignment below raises the table's
        ' column-change events for a row already in the table.
        table.Rows.Add(row)
        For i As Integer = 0 To values.Length - 1 Step 2
            ' A Nothing value leaves the column unassigned, so it keeps its default; this is how
            ' the cases below test missing input.
            If values(i + 1) IsNot Nothing Then row(CStr(values(i))) = values(i + 1)
        Next
        Return row
    End Function

    ''' <summary>
    ''' The arguments arrive through Args in the order Run received them: type, location, parent.
    ''' The two column errors are joined with a bar, so no errors at all reads as "|".
    ''' </summary>
    Public Shared Function SampleErrors() As Object
        Dim a = Args()
        Dim row = AddRow(OpenFormat().Tables("FieldSample_v1"), "sys_loc_code", a(1), "parent_sample_code", a(2), "sample_type_code", a(0))
        Return Errors(row, "sys_loc_code") & "|" & Errors(row, "parent_sample_code")
    End Function

    ''' <summary>
    ''' Only a field duplicate (FD) with neither location nor parent is flagged, and only on
    ''' parent_sample_code. Normal and trip-blank rows, and an FD that has a parent, get no error on
    ''' either column.
    ''' </summary>
    <TestCase("N", "MW-1", Nothing, "|")>
    <TestCase("TB", Nothing, Nothing, "|")>
    <TestCase("FD", "MW-1", "MW-1-20240115", "|")>
    <TestCase("FD", Nothing, Nothing, "|ParentSampleCodeIsNull")>
    Public Sub SampleLocationAndParentRules(type As String, location As String, parent As String, expected As String)
        Assert.That(Run(AddressOf SampleErrors, type, location, parent), [Is].EqualTo(expected))
    End Sub

    ''' <summary>
    ''' Returns the error on result_value for a result row at MW-1 whose cas_rn, remark and value
    ''' come from the arguments.
    ''' </summary>
    Public Shared Function ResultErrors() As Object
        Dim a = Args()
        Dim row = AddRow(OpenFormat().Tables("FieldResults_v1"), "sys_loc_code", "MW-1", "cas_rn", a(0), "remark", a(1), "result_value", a(2))
        Return Errors(row, "result_value")
    End Function

    ''' <summary>
    ''' A non-numeric value is flagged only when the parameter is PH and the remark is FIELD_PARAMS.
    ''' A text parameter such as COLOR passes, and so does a PH reading with no remark.
    ''' </summary>
    <TestCase("COLOR", "FIELD_PARAMS", "cloudy", "")>
    <TestCase("PH", "FIELD_PARAMS", "7.2", "")>
    <TestCase("PH", Nothing, "n/a", "")>
    <TestCase("PH", "FIELD_PARAMS", "n/a", "MethodRemarkMustBeFourCharacterCodeorActualValue")>
    Public Sub NumericResultRule(casRn As String, remark As String, value As String, expected As String)
        Assert.That(Run(AddressOf ResultErrors, casRn, remark, value), [Is].EqualTo(expected))
    End Sub

    ''' <summary>
    ''' The well is 20 deep with a water level of 10 and a diameter of 2. That gives a water column
    ''' of 10 in the depth unit and a radius of 1 in the diameter unit. Volume and unit are returned
    ''' joined by a space.
    ''' </summary>
    Public Shared Function WellVolume() As Object
        Dim a = Args()
        Dim row = AddRow(OpenFormat().Tables("WaterLevel_Purge"), "sys_loc_code", "MW-1", "measured_depth_of_well", "20", "depth_unit", a(0),
                         "well_diameter", "2", "diameter_unit", a(1), "purge_vol_unit", a(2), "water_level_depth", "10")
        Return row("well_volume").ToString() & " " & row("purge_vol_unit").ToString()
    End Function

    ''' <summary>
    ''' First case: radius 1 in and a column of 10 ft = 120 in give pi x 1 x 120 = 376.99 cubic
    ''' inches = 6.18 L. With no volume unit the expected unit is gal for inch input (31.42 cubic
    ''' inches = 0.14 gal) and L for metric input (pi x 1 x 1000 cubic cm = 3.14 L).
    ''' </summary>
    <TestCase("ft", "in", "L", "6.18 L")>
    <TestCase("ft", "ft", "gal", "234.99 gal")>
    <TestCase("in", "in", Nothing, "0.14 gal")>
    <TestCase("m", "cm", Nothing, "3.14 L")>
    Public Sub WellVolumeUnits(depthUnit As String, diameterUnit As String, volumeUnit As String, expected As String)
        Assert.That(Run(AddressOf WellVolume, depthUnit, diameterUnit, volumeUnit), [Is].EqualTo(expected))
    End Sub

    ''' <summary>
    ''' Sets up one LOWFLOW location and three PH readings for the same sample, one minute apart.
    ''' Only the error on the last reading is returned.
    ''' </summary>
    Public Shared Function LastReadingErrors() As Object
        Dim efd = OpenFormat()
        AddRow(efd.Tables("Location_v1"), "sys_loc_code", "MW-1", "alert_purge_criteria", "LOWFLOW")
        Dim row As DataRow = Nothing
        ' Args()(i) supplies the i-th reading, so the three arguments land at 10:00, 10:01 and
        ' 10:02.
        For i As Integer = 0 To 2
            row = AddRow(efd.Tables("FieldResults_v1"), "sys_loc_code", "MW-1", "sys_sample_code", "S1", "result_date", New DateTime(2024, 1, 15, 10, i, 0),
                         "cas_rn", "PH", "result_unit", "pH units", "result_value", Args()(i))
        Next
        Return Errors(row, "result_value")
    End Function

    ''' <summary>
    ''' Three identical readings put QUALITY_ASSURANCE_CHECK on the last one. Readings that vary, or
    ''' a set that contains a non-numeric reading, get no error.
    ''' </summary>
    <TestCase("7.0", "7.3", "7.1", "")>
    <TestCase("7.0", "7.0", "7.0", "QUALITY_ASSURANCE_CHECK")>
    <TestCase("7.0", "x", "7.1", "")>
    Public Sub StabilizationOverThreeReadings(first As String, second As String, third As String, expected As String)
        Assert.That(Run(AddressOf LastReadingErrors, first, second, third), [Is].EqualTo(expected))
    End Sub

    ''' <summary>
    ''' TotalTime and FlowRate are filled from hhmm start and stop text and the total volume, then
    ''' returned joined by a space.
    ''' </summary>
    Public Shared Function Redevelopment() As Object
        Dim a = Args()
        Dim row = AddRow(OpenFormat().Tables("Well_Redevelopment"), "sys_loc_code", "MW-1", "TotalVol", a(2), "StartTime", a(0), "StopTime", a(1))
        Return row("TotalTime").ToString() & " " & row("FlowRate").ToString()
    End Function

    ''' <summary>
    ''' 0930 to 1115 is 105 minutes, and 50 / 105 = 0.48. A stop before the start gives -60 minutes,
    ''' and 10 / -60 = -0.17. An unreadable stop time leaves both values blank.
    ''' </summary>
    <TestCase("0930", "1115", "50", "105 0.48")>
    <TestCase("1400", "1300", "10", "-60 -0.17")>
    <TestCase("0930", "xx", "10", " ")>
    Public Sub RedevelopmentTimesAndRates(start As String, [stop] As String, volume As String, expected As String)
        Assert.That(Run(AddressOf Redevelopment, start, [stop], volume), [Is].EqualTo(expected))
    End Sub

    ''' <summary>
    ''' Returns the error on completed_date for a note at MW-1 whose category and completed date
    ''' come from the arguments.
    ''' </summary>
    Public Shared Function NoteErrors() As Object
        Dim a = Args()
        Dim row = AddRow(OpenFormat().Tables("Note"), "sys_loc_code", "MW-1", "completed_date", a(1), "note_category_1", a(0))
        Return Errors(row, "completed_date")
    End Function

    ''' <summary>
    ''' A Closed note with no completed date gets error 107. Giving a date, or using the Open
    ''' category, leaves no error.
    ''' </summary>
    <TestCase("Closed", Nothing, "107")>
    <TestCase("Closed", "2024-01-15", "")>
    <TestCase("Open", Nothing, "")>
    Public Sub ClosedNoteNeedsCompletedDate(category As String, completed As String, expected As String)
        ' The date text is parsed here and passed as a DateTime; Nothing stays Nothing so the
        ' column is left unset.
        Assert.That(Run(AddressOf NoteErrors, category, If(completed Is Nothing, Nothing, CObj(DateTime.Parse(completed)))), [Is].EqualTo(expected))
    End Sub

    ''' <summary>
    ''' Called directly instead of through Run, so the handler works in the test's own domain, not
    ''' one named EDGE. The elevation columns stay DBNull even though top_casing_elev and
    ''' water_level_depth are given.
    ''' </summary>
    <Test>
    Public Sub OutsideEdgeNothingIsCalculated()
        Dim efd = OpenFormat()
        AddRow(efd.Tables("Location_v1"), "sys_loc_code", "MW-1", "top_casing_elev", "101.5")
        Dim level = AddRow(efd.Tables("WaterLevel_v1"), "sys_loc_code", "MW-1", "water_level_depth", "12.25")
        Assert.That(level("historical_reference_elev"), [Is].EqualTo(DBNull.Value))
        Assert.That(level("water_level_elev"), [Is].EqualTo(DBNull.Value))
    End Sub

    ''' <summary>
    ''' Writes a tab-separated file with a header line and one task to a fixed temp path,
    ''' overwriting any earlier file of that name.
    ''' </summary>
    Public Shared Function OpenOther() As Object
        Dim efd = OpenFormat()
        Dim file As String = Path.Combine(Path.GetTempPath(), "tasks.dat")
        IO.File.WriteAllLines(file, {"task_code" & vbTab & "task_desc", "T-7" & vbTab & "Well survey"})
        ' The expected "True Well survey" means Open accepted the plain text file and loaded its
        ' row into Task_v1, with the header line naming the columns.
        Dim opened As Boolean = efd.CustomHandler.Open(file, efd, "Task_v1")
        Return opened.ToString() & " " & efd.Tables("Task_v1").Rows(0)("task_desc").ToString()
    End Function

    <Test>
    Public Sub UnmatchedDeviceFileGoesToTheTextLoader()
        Assert.That(Run(AddressOf OpenOther), [Is].EqualTo("True Well survey"))
    End Sub

    ''' <summary>
    ''' The format is opened with a connection from EDGE_DB. PopulatePreSamplingEdd returns the EDD
    ''' name and fills tables for the lab kind.
    ''' </summary>
    Public Shared Function LabPreSampling() As Object
        Dim efd = OpenFormat(True)
        Dim name As String = efd.CustomHandler.PopulatePreSamplingEdd(efd, CType(efd.package, EddPackage), "T-2024-Q1", "lab")
        Return name & " " & efd.Tables("LabSample_v1").Rows.Count & " " & efd.Tables("TestResults_v1").Rows.Count & " " & efd.Tables("FieldSample_v1").Rows.Count
    End Function

    ''' <summary>
    ''' Expected result: name T-2024-Q1_lab.FAC1.EDGE, 2 lab samples, 4 test results and no field
    ''' samples.
    ''' </summary>
    <Test>
    Public Sub LabPreSamplingFillsTheLabTables()
        If Environment.GetEnvironmentVariable("EDGE_DB") Is Nothing Then Assert.Ignore("EDGE_DB is not set: run stubs/Database/start.sh")
        Assert.That(Run(AddressOf LabPreSampling), [Is].EqualTo("T-2024-Q1_lab.FAC1.EDGE 2 4 0"))
    End Sub

    ''' <summary>
    ''' Header rows hold a '#' word in the date column and a header value under each field column.
    ''' For a data row, GetHeaderInfo is expected to return that column's value from the matching
    ''' header row, or Nothing when no such header row exists, as with #offset.
    ''' </summary>
    <TestCase("#units", "field1", "m")>
    <TestCase("#series", "field2", "TEMPERATURE")>
    <TestCase("#offset", "field1", Nothing)>
    Public Sub LoggerHeaderByColumnName(comment As String, column As String, expected As String)
        Dim efd = OpenFormat()
        Dim gold = efd.Tables("Solinst_GoldLevel")
        AddRow(gold, "date", "#series", "field1", "LEVEL", "field2", "TEMPERATURE")
        AddRow(gold, "date", "#units", "field1", "m", "field2", "Deg C")
        Dim data = AddRow(gold, "date", "2024/01/15 10:00:00", "field1", "10.1", "field2", "12.5")
        Assert.That(CType(efd.CustomHandler, EDGE_Handler).GetHeaderInfo(data, comment, column), [Is].EqualTo(expected))
    End Sub

    <Test>
    Public Sub ErrSetterNeedsAnErrorObject()
        ' Assigning Nothing to Err through the base type's property throws NullReferenceException.
        Assert.Throws(Of NullReferenceException)(Sub() CType(New EDGE_Handler(), EddCustomHandler).Err = Nothing)
    End Sub

    ''' <summary>Sets one of the handler's settings, as the format's "-enum" include would.</summary>
    Private Shared Sub SetSetting(efd As EddFormatDefinition, name As String, value As String)
        ' Looks up a non-public instance field by name on EDGE_Handler. A misspelt name makes
        ' GetField return Nothing, and the SetValue call then throws NullReferenceException.
        GetType(EDGE_Handler).GetField(name, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).SetValue(efd.CustomHandler, value)
    End Sub

    ''' <summary>
    ''' Sets the sample-code scheme, adds a sample at O'Hare, then changes its date, so the code
    ''' returned is the one rebuilt after the edit.
    ''' </summary>
    Public Shared Function SampleCodeAtApostropheLocation() As Object
        Dim a = Args()
        Dim efd = OpenFormat()
        SetSetting(efd, "schemaID", a(0))
        AddRow(efd.Tables("Facility_ReadOnly"), "facility_code", "FAC1")
        Dim row = AddRow(efd.Tables("FieldSample_v1"), "sample_matrix_code", "WG", "sys_loc_code", "O'Hare", "sample_date", New DateTime(2024, 1, 15, 10, 30, 0))
        ' Every expected code carries 20240116, which shows the code was rebuilt from the new date
        ' rather than kept from the 15th.
        row("sample_date") = New DateTime(2024, 1, 16, 10, 30, 0)
        Return row("sys_sample_code").ToString()
    End Function

    ''' <summary>
    ''' Every scheme keeps the apostrophe as typed. Schemes that include facility or matrix add FAC1
    ''' from the Facility_ReadOnly row or WG from sample_matrix_code.
    ''' </summary>
    <TestCase("EDGE_LocDate", "O'Hare-20240116")>
    <TestCase("EDGE_LocDateDepth", "O'Hare-20240116")>
    <TestCase("EDGE_LocDateMatrixDepth", "O'Hare-20240116-WG")>
    <TestCase("EDGE_LocDateMatrixDepth_Type", "O'Hare-20240116-WG")>
    <TestCase("EDGE_LocDateMatrixDepth_Type2", "O'Hare-20240116-WG")>
    <TestCase("EDGE_LocSDepthEDepthDate", "O'Hare-20240116")>
    <TestCase("EDGE_FacLocDate", "FAC1-O'Hare-20240116")>
    <TestCase("EDGE_Loc", "O'Hare")>
    Public Sub SampleCodeKeepsTheApostropheOfTheLocation(scheme As String, expected As String)
        Assert.That(Run(AddressOf SampleCodeAtApostropheLocation, scheme), [Is].EqualTo(expected))
    End Sub

    ''' <summary>
    ''' Two identical FD samples make the second a duplicate of the first. The separator setting is
    ''' X, and the first sample's date is then edited.
    ''' </summary>
    Public Shared Function DuplicateNumberWithoutSeparator() As Object
        Dim efd = OpenFormat()
        SetSetting(efd, "schemaID", Args()(0))
        SetSetting(efd, "schemaSep", "X")
        Dim samples = efd.Tables("FieldSample_v1")
        Dim first = AddRow(samples, "sys_loc_code", "MW-1", "sample_type_code", "FD", "sample_matrix_code", "WG", "sample_date", New DateTime(2024, 1, 15))
        AddRow(samples, "sys_loc_code", "MW-1", "sample_type_code", "FD", "sample_matrix_code", "WG", "sample_date", New DateTime(2024, 1, 15))
        first("sample_date") = New DateTime(2024, 1, 16)
        Return first("sys_sample_code").ToString()
    End Function

    ''' <summary>
    ''' For both type schemes the edited code is expected as 20240116WGFD1: the new date, the
    ''' matrix, FD and the number 1.
    ''' </summary>
    <TestCase("EDGE_LocDateMatrixDepth_Type")>
    <TestCase("EDGE_LocDateMatrixDepth_Type2")>
    Public Sub DuplicateKeepsItsNumberWhenEdited(scheme As String)
        Assert.That(Run(AddressOf DuplicateNumberWithoutSeparator, scheme), [Is].EqualTo("20240116WGFD1"))
    End Sub

    ''' <summary>
    ''' Two soil samples at MW1 with consecutive depth intervals. The second is expected to take
    ''' count 2 and its own depths, giving MW1-e2(5-10ft).
    ''' </summary>
    Public Shared Function SecondSoilSampleCode() As Object
        Dim efd = OpenFormat()
        SetSetting(efd, "schemaID", "EDGE_ifMatrixSO_LocCountSDepthEDepth")
        Dim samples = efd.Tables("FieldSample_v1")
        AddRow(samples, "sys_loc_code", "MW1", "sample_matrix_code", "SO", "start_depth", "0", "end_depth", "5", "depth_unit", "ft")
        Dim second = AddRow(samples, "sys_loc_code", "MW1", "sample_matrix_code", "SO", "start_depth", "5", "end_depth", "10", "depth_unit", "ft")
        Return second("sys_sample_code").ToString()
    End Function

    <Test>
    Public Sub SecondSoilSampleTakesTheNextNumber()
        Assert.That(Run(AddressOf SecondSoilSampleCode), [Is].EqualTo("MW1-e2(5-10ft)"))
    End Sub

    ''' <summary>
    ''' Expected purge_vol_calc: 41152.25 x 3 = 123456.75, kept with all its digits.
    ''' </summary>
    Public Shared Function PurgeVolume() As Object
        Dim row = AddRow(OpenFormat().Tables("WaterLevel_Purge"), "sys_loc_code", "MW-1", "well_volume", "41152.25", "well_volumes_to_purge", "3")
        Return row("purge_vol_calc").ToString()
    End Function

    <Test>
    Public Sub PurgeVolumeIsStoredWhole()
        Assert.That(Run(AddressOf PurgeVolume), [Is].EqualTo("123456.75"))
    End Sub

    ''' <summary>
    ''' Comp_Check is switched on with Y, for a grab sample (composite_yn N) whose start date comes
    ''' from the argument.
    ''' </summary>
    Public Shared Function CompositeDateErrors() As Object
        Dim efd = OpenFormat()
        SetSetting(efd, "Comp_Check", "Y")
        Dim row = AddRow(efd.Tables("FieldSample_v1"), "sys_loc_code", "MW-1", "composite_yn", "N", "sample_start_date", Args()(0))
        Return Errors(row, "sample_start_date") & "|" & Errors(row, "sample_end_date")
    End Function

    ''' <summary>
    ''' Only a grab sample that has a start date gets BadDKey, and only on sample_start_date.
    ''' Without a start date, neither date column gets an error.
    ''' </summary>
    <TestCase(Nothing, "|")>
    <TestCase("2024-01-15", "BadDKey|")>
    Public Sub GrabSampleDatesFlaggedOnlyWhenGiven(start As String, expected As String)
        Assert.That(Run(AddressOf CompositeDateErrors, If(start Is Nothing, Nothing, CObj(DateTime.Parse(start)))), [Is].EqualTo(expected))
    End Sub

    ''' <summary>
    ''' A historical MEASURED_DEPTH of 20 ft at MW-1 is expected to fill both the depth and its unit
    ''' on a new purge row that gives neither.
    ''' </summary>
    Public Shared Function PurgeDepthFromHistory() As Object
        Dim efd = OpenFormat()
        AddRow(efd.Tables("EDGE_Historical"), "sys_loc_code", "MW-1", "value_parameter", "MEASURED_DEPTH", "value", "20", "unit", "ft")
        Dim row = AddRow(efd.Tables("WaterLevel_Purge"), "sys_loc_code", "MW-1")
        Return row("measured_depth_of_well").ToString() & " " & row("depth_unit").ToString()
    End Function

    <Test>
    Public Sub MeasuredDepthFromHistoryBringsItsUnit()
        Assert.That(Run(AddressOf PurgeDepthFromHistory), [Is].EqualTo("20 ft"))
    End Sub

    ''' <summary>
    ''' Builds a SITE field action level tied to LOWFLOW, with a season from month a(0) day 1 to
    ''' month a(1) day 28. It adds one parameter limit and a LOWFLOW location, then reports whether
    ''' the result's error mentions AlertLevelExceeded.
    ''' </summary>
    Public Shared Function SiteLevelExceeded() As Object
        Dim a = Args()
        Dim efd = OpenFormat()
        Dim package = CType(efd.package, DataSet)
        AddRow(package.Tables("dt_action_level"), "action_level_code", "SITE", "action_level_type", "field", "action_level_desc", "{LOWFLOW}",
               "season_start_month", a(0), "season_start_day", "1", "season_end_month", a(1), "season_end_day", "28")
        AddRow(package.Tables("dt_action_level_parameter"), "action_level_code", "SITE", "param_code", a(2), "warning_level", a(3), "unit", a(4), "matrix", "WG")
        AddRow(efd.Tables("Location_v1"), "sys_loc_code", "MW-1", "alert_purge_criteria", "LOWFLOW")
        Dim row = AddRow(efd.Tables("FieldResults_v1"), "sys_loc_code", "MW-1", "sys_sample_code", "S1", "result_date", DateTime.Parse(a(7)),
                         "cas_rn", a(2), "result_unit", a(5), "result_value", a(6))
        Return Errors(row, "result_value").Contains("AlertLevelExceeded")
    End Function

    ''' <summary>
    ''' 1.5 mS/cm is 1500 uS/cm, above the 1000 limit. It is flagged in January, inside the
    ''' November-to-February season, but not in July. With no season, 1500 is below an 1800 limit,
    ''' and 5 NTU is below 10 NTU, so neither of those is flagged.
    ''' </summary>
    <TestCase("11", "2", "COND", "1000", "uS/cm", "mS/cm", "1.5", "2024-01-10", True)>
    <TestCase("11", "2", "COND", "1000", "uS/cm", "mS/cm", "1.5", "2024-07-10", False)>
    <TestCase(Nothing, Nothing, "COND", "1800", "uS/cm", "mS/cm", "1.5", "2024-07-10", False)>
    <TestCase(Nothing, Nothing, "TURB", "10", "NTU", "NTU", "5", "2024-07-10", False)>
    Public Sub SecondActionLevel(startMonth As String, endMonth As String, casRn As String, warning As String, unit As String, resultUnit As String, value As String, taken As String, expected As Boolean)
        Assert.That(Run(AddressOf SiteLevelExceeded, startMonth, endMonth, casRn, warning, unit, resultUnit, value, taken), [Is].EqualTo(expected))
    End Sub

    ''' <summary>
    ''' The equipment-volume method uses 1 cm tubing, 10 m long: pi x 0.5 cm squared x 1000 cm = 785
    ''' cubic cm = 0.79 L. Adding the 0.5 pump volume gives 1.29, and the volume unit stays L.
    ''' </summary>
    Public Shared Function MetricTubingVolume() As Object
        Dim row = AddRow(OpenFormat().Tables("WaterLevel_Purge"), "sys_loc_code", "MW-1", "calc_vol_purge_method", "equipment volume", "depth_unit", "m",
                         "vol_unit", "L", "purge_vol_unit", "gal", "tubing_diam_unit", "cm", "tubing_diam", "1", "pump_vol", "0.5", "tubing_length", "10")
        Return row("tubing_vol").ToString() & " " & row("purge_vol_calc").ToString() & " " & row("vol_unit").ToString()
    End Function

    <Test>
    Public Sub MetricTubingVolumeInItsVolumeUnit()
        Assert.That(Run(AddressOf MetricTubingVolume), [Is].EqualTo("0.79 1.29 L"))
    End Sub

    ''' <summary>
    ''' Called directly, outside EDGE, with rows added during a bulk load between InitializeLoad and
    ''' FinalizeLoad.
    ''' </summary>
    <Test>
    Public Sub BlankSegmentRowInALoadedWell()
        Dim efd = OpenFormat()
        Dim segments = CType(efd.Tables("WellConstruction_v1"), EddTable)
        segments.InitializeLoad()
        Dim cap = AddRow(segments, "sys_loc_code", "MW-1", "segment_type", "END_CAP", "start_depth", "20", "material_type_code", "PVC")
        Dim blank = AddRow(segments, "sys_loc_code", "MW-1")
        segments.FinalizeLoad()
        ' The end cap starting at 20 is expected to get an end depth of 20.05.
        Assert.That(cap("end_depth").ToString(), [Is].EqualTo("20.05"))
        ' A segment row holding only its location is expected to become a comment, with the
        ' format's first comment indicator prefixed to sys_loc_code.
        Assert.That(blank("sys_loc_code"), [Is].EqualTo(efd.CommentIndicator(0) & "MW-1"))
    End Sub

    ''' <summary>
    ''' Creates one Flow row and two measurements with the given method. The loop runs for i = 2 and
    ''' 6, so arguments 2 to 5 fill the first measurement and 6 to 9 the second.
    ''' </summary>
    Public Shared Function FlowTotal() As Object
        Dim a = Args()
        Dim efd = OpenFormat()
        Dim flow = AddRow(efd.Tables("Flow"), "sys_loc_code", "MW-1", "sys_sample_code", "MW-1_20240115", "flow_method", a(0))
        Dim measures As New List(Of DataRow)
        For i As Integer = 2 To 6 Step 4
            measures.Add(AddRow(efd.Tables("Flow_Measurement"), "flow_method", a(0), "interval_unit", "ft", "depth_unit", "ft", "velocity_unit", "ft/s", "interval_flow_unit", a(1),
                                "interval", a(i), "velocity", a(i + 1), "depth", a(i + 2), "interval_flow", a(i + 3), "sys_loc_code", "MW-1", "measurement_date", New DateTime(2024, 1, 15, 10, 0, 0)))
        Next
        ' Assigning the interval to itself raises the column change again once both measurements
        ' exist, so the total is recomputed with every measure present.
        measures(0)("interval") = measures(0)("interval")
        Return flow("instant_flow").ToString()
    End Function

    ''' <summary>
    ''' In both cases the second measurement lacks a value its method uses (depth, or interval
    ''' flow), and instant_flow is expected to stay blank.
    ''' </summary>
    <TestCase("Velocity-Area", "ft3/s", "2", "1.5", "0.5", Nothing, "2", "1.0", Nothing, Nothing, "")>
    <TestCase("Volumetric", "gal", "20", Nothing, Nothing, "10", "10", Nothing, Nothing, Nothing, "")>
    Public Sub FlowTotalNeedsEveryMeasure(method As String, flowUnit As String, interval1 As String, velocity1 As String, depth1 As String, flow1 As String,
                                          interval2 As String, velocity2 As String, depth2 As String, flow2 As String, expected As String)
        Assert.That(Run(AddressOf FlowTotal, method, flowUnit, interval1, velocity1, depth1, flow1, interval2, velocity2, depth2, flow2), [Is].EqualTo(expected))
    End Sub

    <TestCase(1)>
    <TestCase(5)>
    Public Sub OtherMethodOfABlankName(n As Integer)
        ' CallByName reaches GetMethodOther1 or GetMethodOther5 on a bare table whose method and
        ' name columns are blank; the result is expected to be empty.
        Dim handler = OpenFormat().CustomHandler
        Dim table As New DataTable()
        table.Columns.Add("method_other" & n)
        table.Columns.Add("name_other" & n)
        Dim row As DataRow = table.Rows.Add()
        Assert.That(CallByName(handler, "GetMethodOther" & n, CallType.Method, row, Nothing), [Is].Empty)
    End Sub

    ' EDGE_Handler.OpenAndLoggerChecks.vb

    Public Shared Function LocationParameterValue() As Object
        ' The test passes O'Hare as the location and expects the entered parameter value Y to
        ' survive.
        Dim row = AddRow(OpenFormat().Tables("LocationParameter_v1"), "sys_loc_code", Args()(0), "equipment_code", "DL-1", "parameter_value", "Y")
        Return row("parameter_value").ToString()
    End Function

    <Test>
    Public Sub LoggerParameterAtLocationWithApostrophe()
        Assert.That(Run(AddressOf LocationParameterValue, "O'Hare"), [Is].EqualTo("Y"))
    End Sub

    ' EDGE_Handler.RedevelopmentAndInspection.vb

    Public Shared Function TestNameAfterLocation() As Object
        ' With the equipment activity type set to EQUIP and the test-name code set to TEST_NAME, a
        ' row of that type and code gets its parameter_value built from the location and the
        ' measurement date.
        Dim efd = OpenFormat()
        SetSetting(efd, "equipmentActivityType", "EQUIP")
        SetSetting(efd, "equipmentActivityTestname", "TEST_NAME")
        Dim row = AddRow(efd.Tables("LocationParameter_v1"), "activity_type", "EQUIP", "parameter_code", "TEST_NAME", "measurement_date", Args()(0), "sys_loc_code", "MW-1")
        Return row("parameter_value").ToString()
    End Function

    ''' <summary>
    ''' With a date, the value is the location, a dash, then MMddyyyy (MW-1-01152024). With no date
    ''' it stays empty.
    ''' </summary>
    <TestCase("2024-01-15", "MW-1-01152024")>
    <TestCase(Nothing, "")>
    Public Sub TestNameBuiltOnceTheLocationAndDateAreSet(measurementDate As String, expected As String)
        Assert.That(Run(AddressOf TestNameAfterLocation, measurementDate), [Is].EqualTo(expected))
    End Sub

    ' EDGE_Handler.DataLoggerFields.vb

    <TestCase("MW-1")>
    <TestCase("O'Hare")>
    Public Sub UndatedLoggerRowHasNoSample(location As String)
        ' A sample exists at the location on 2024-01-15. The dated logger row matches it with no
        ' error; the undated row gets row error SampleDataNotFound. The O'Hare case adds an
        ' apostrophe to the location.
        Dim efd = OpenFormat()
        AddRow(efd.Tables("FieldSample_v1"), "sys_loc_code", location, "sample_date", New DateTime(2024, 1, 15, 9, 0, 0))
        Dim logger = CType(efd.Tables("field_logger_data"), EddTable)
        logger.InitializeLoad()
        Dim dated = AddRow(logger, "date", "2024/01/15 10:00:00", "sys_loc_code", location, "field1", "7.1")
        Dim undated = AddRow(logger, "sys_loc_code", location, "field1", "7.2")
        logger.FinalizeLoad()
        Assert.That(dated.RowError & "|" & undated.RowError, [Is].EqualTo("|SampleDataNotFound"))
    End Sub

    ' EDGE_Handler.LiveLoggerSeries.vb

    <Test>
    Public Sub LoggerHeaderOfEachTable()
        ' Each logger table keeps its own header rows. The field1 units are expected as m in the
        ' GoldLevel table and kPa in the Barologger table.
        Dim efd = OpenFormat()
        Dim handler = CType(efd.CustomHandler, EDGE_Handler)
        Dim gold = efd.Tables("Solinst_GoldLevel")
        Dim baro = efd.Tables("Solinst_Barologger")
        AddRow(gold, "date", "#units", "field1", "m")
        AddRow(baro, "date", "#units", "field1", "kPa")
        Dim goldUnit = handler.GetHeaderInfo(AddRow(gold, "date", "2024/01/15 10:00:00", "field1", "10.1"), "#units", "field1")
        Dim baroUnit = handler.GetHeaderInfo(AddRow(baro, "date", "2024/01/15 10:00:00", "field1", "101.3"), "#units", "field1")
        Assert.That(goldUnit & " " & baroUnit, [Is].EqualTo("m kPa"))
    End Sub

    ' EDGE_Handler.LiveLoggerChecksAndSpecies.vb

    <Test>
    Public Sub LiveLoggerFileAtLocationWithApostrophe()
        ' The header rows give the logger, the location (O'Hare, present in Location_v1), the
        ' series and the units. The data row after them is expected to load with no row error and
        ' no field1 error.
        Dim efd = OpenFormat()
        AddRow(efd.Tables("Location_v1"), "sys_loc_code", "O'Hare")
        Dim live = CType(efd.Tables("Live_Logger_Data"), EddTable)
        live.InitializeLoad()
        AddRow(live, "date", "#loggerid", "field1", "L-1")
        AddRow(live, "date", "#sys_loc_code", "field1", "O'Hare")
        AddRow(live, "date", "#series", "field1", "LEVEL")
        AddRow(live, "date", "#units", "field1", "ft")
        Dim data = AddRow(live, "date", "2024/01/15 10:00:00", "field1", "10.1")
        live.FinalizeLoad()
        Assert.That(data.RowError & "|" & data.GetColumnError("field1"), [Is].EqualTo("|"))
    End Sub

    ' EDGE_Handler.SolinstAndLiveRemaps.vb

    <Test>
    Public Sub LevelFromTheOnlyReadingInTheWindow()
        ' With one datum at 09:00 and a target of 10:00, the only reading in the window is
        ' returned as is: 10.5, as a Single.
        Dim datum As New DataTable("dt_logger_datum")
        datum.Columns.Add("datum_utc_dt", GetType(DateTime))
        datum.Columns.Add("datum_value", GetType(Decimal))
        datum.Rows.Add(New DateTime(2024, 1, 15, 9, 0, 0), 10.5D)
        Assert.That(EDGE_Handler.InterpolatedValue(datum.Select(), New DateTime(2024, 1, 15, 10, 0, 0)), [Is].EqualTo(10.5F))
    End Sub

    ''' <summary>
    ''' Adds ALK_TIT 2 and ALK_VOL 50 for the location's sample, then reads the calculated
    ''' alkalinity back from the field sample row.
    ''' </summary>
    Public Shared Function AlkalinityAt() As Object
        Dim a = Args()
        Dim efd = OpenFormat()
        Dim results = efd.Tables("FieldResults_v1")
        AddRow(efd.Tables("FieldSample_v1"), "sys_loc_code", a(0), "sys_sample_code", a(0) & "-1")
        For Each reading In {New String() {"ALK_TIT", "2"}, New String() {"ALK_VOL", "50"}}
            AddRow(results, "sys_loc_code", a(0), "sys_sample_code", a(0) & "-1", "result_date", New DateTime(2024, 1, 15, 10, 0, 0), "fraction", "N",
                   "sample_matrix_code", "WG", "remark", a(1), "task_code", "T1", "analytic_method", "FIELD MEASURE", "cas_rn", reading(0), "result_value", reading(1))
        Next
        Return efd.Tables("FieldSample_v1").Rows(0)("alkalinity_calc_value").ToString()
    End Function

    ''' <summary>
    ''' 4 mg/L is expected both at O'Hare with remark Alkalinity and at MW-1 with no remark.
    ''' </summary>
    <TestCase("O'Hare", "Alkalinity")>
    <TestCase("MW-1", Nothing)>
    Public Sub AlkalinityAtALocationWithAnApostropheOrOfReadingsWithoutRemark(location As String, remark As String)
        Assert.That(Run(AddressOf AlkalinityAt, location, remark), [Is].EqualTo("4 mg/L"))
    End Sub

    ''' <summary>
    ''' The purge row supplies the volume unit. Two VOL_PURGE readings of 100 and 150, one minute
    ''' apart, are expected to add a FLOW_RATE result.
    ''' </summary>
    Public Shared Function FlowRateOfPurgeReadings() As Object
        Dim efd = OpenFormat()
        AddRow(efd.Tables("WaterLevel_Purge"), "sys_loc_code", "MW-1", "sys_sample_code", "S1", "vol_unit", Args()(0))
        Dim readings = {"100", "150"}
        For minute As Integer = 0 To 1
            AddRow(efd.Tables("FieldResults_v1"), "sys_loc_code", "MW-1", "sys_sample_code", "S1", "fraction", "N", "result_date", New DateTime(2024, 1, 15, 10, minute, 0),
                   "cas_rn", "VOL_PURGE", "result_value", readings(minute))
        Next
        Dim rate = efd.Tables("FieldResults_v1").Select("cas_rn = 'FLOW_RATE'")(0)
        Return rate("result_value").ToString() & " " & rate("result_unit").ToString()
    End Function

    ''' <summary>
    ''' 50 per minute in mL is 50 mL/min. In L it is 50 L/min, expected as 50000 mL/min.
    ''' </summary>
    <TestCase("mL", "50 mL/min")>
    <TestCase("L", "50000 mL/min")>
    Public Sub FlowRateOfMillilitreAndLitreReadings(volumeUnit As String, expected As String)
        Assert.That(Run(AddressOf FlowRateOfPurgeReadings, volumeUnit), [Is].EqualTo(expected))
    End Sub

    ' EDGE_Handler.TableColumnHandlers.vb

    Public Shared Function PurgeTotalsAfterAMove() As Object
        Dim efd = OpenFormat()
        ' Per-location purge totals are summed from results whose cas_rn equals this setting.
        SetSetting(efd, "purgeSchemaField", "VOL_PURGE")
        Dim mw1 = AddRow(efd.Tables("WaterLevel_Purge"), "sys_loc_code", "MW-1")
        Dim mw2 = AddRow(efd.Tables("WaterLevel_Purge"), "sys_loc_code", "MW-2")
        Dim results = {"2", "3", "4"}.Select(Function(v) AddRow(efd.Tables("FieldResults_v1"), "sys_loc_code", "MW-1", "cas_rn", "VOL_PURGE", "result_value", v)).ToArray()
        Dim before = mw1("purge_vol").ToString()
        ' Moving the 3 from MW-1 to MW-2 takes it out of the old total and into the new one: 9
        ' becomes 6 at MW-1 and 3 at MW-2.
        results(1)("sys_loc_code") = "MW-2"
        Return before & " " & mw1("purge_vol").ToString() & " " & mw2("purge_vol").ToString()
    End Function

    <Test>
    Public Sub PurgeResultMovedToAnotherLocationCountsInTheNewTotalOnly()
        Assert.That(Run(AddressOf PurgeTotalsAfterAMove), [Is].EqualTo("9 6 3"))
    End Sub

    ' EDGE_Handler.FieldSampleChecksAndCodes.vb

    Public Shared Function RecoveryOfAnEmptyInterval() As Object
        ' Recovery 3 over an interval from 2 to 6 is 3 / 4 = 75.00 percent. Setting the bottom
        ' equal to the top makes a zero-length interval, and the earlier 75.00 is expected to
        ' remain.
        Dim efd = OpenFormat()
        SetSetting(efd, "geoSchemaId", "EDGE_LocSampleName")
        Dim row = AddRow(efd.Tables("GeoSample_v1"), "sys_loc_code", "MW-1", "recovery_length", "3", "sample_top", "2", "sample_bottom", "6")
        row("sample_bottom") = "2"
        Return row("percent_recovery").ToString()
    End Function

    <Test>
    Public Sub RecoveryKeptWhenTopAndBottomAreEqual()
        Assert.That(Run(AddressOf RecoveryOfAnEmptyInterval), [Is].EqualTo("75.00"))
    End Sub

    ' EDGE_Handler.PreSamplingEdd.vb

    ''' <summary>A segment row loaded outside EDGE at a well with no screen: riser inner diameter 5 cm, hole 8 in.</summary>
    Private Shared Function LoadedSegmentUnit(segment As String) As String
        Dim efd = OpenFormat()
        AddRow(efd.Tables("Location_v1"), "sys_loc_code", "MW-1", "hole_diameter", "8", "hole_diameter_unit", "in")
        Dim segments = CType(efd.Tables("WellConstruction_v1"), EddTable)
        segments.InitializeLoad()
        AddRow(segments, "sys_loc_code", "MW-1", "segment_type", "SOLID_WELL_RISER", "start_depth", "0", "inner_diameter", "5", "diameter_unit", "cm")
        Dim row = AddRow(segments, "sys_loc_code", "MW-1", "segment_type", segment, "start_depth", "1")
        segments.FinalizeLoad()
        Return row("diameter_unit").ToString()
    End Function

    ''' <summary>
    ''' The grouted annulus and the end cap are expected to take the riser's cm; the protective
    ''' cover takes the hole's in.
    ''' </summary>
    <TestCase("GROUTED_ANNULUS", "cm")>
    <TestCase("END_CAP", "cm")>
    <TestCase("PROTECTIVE_COVER", "in")>
    Public Sub LoadedSegmentTakesTheUnitOfItsDiameter(segment As String, expected As String)
        Assert.That(LoadedSegmentUnit(segment), [Is].EqualTo(expected))
    End Sub

    <Test>
    Public Sub AtterbergRowWithoutLiquidLimitMapsToBlank()
        ' An Atterberg row with no liquid_limit value maps to an empty string.
        Dim atterberg As New DataTable()
        atterberg.Columns.Add("geo_sample_code")
        atterberg.Columns.Add("liquid_limit")
        Dim target As New DataTable()
        target.Columns.Add("sys_sample_code")
        Dim row = AddRow(atterberg, "geo_sample_code", "MW-1-SS1")
        Assert.That(New EDGE_Handler().GetLiquidLimit(row, target.NewRow()), [Is].Empty)
    End Sub

    <Test>
    Public Sub DataProviderInThePackageIsNotCreatedAgain()
        Dim import As New DataTable()
        import.Columns.Add("data_provider")
        ' With data_provider LAB1, CreateDataProvider is expected to return False.
        Assert.That(CType(OpenFormat().CustomHandler, EDGE_Handler).CreateDataProvider(AddRow(import, "data_provider", "LAB1")), [Is].False)
    End Sub

    ' EDGE_Handler.SiteInspection.vb

    ''' <summary>An import row of O'Hare at facility ST MARY'S; dt_location holds O'Hare (no inspector) under SITE-A.</summary>
    Private Shared Function SiteInspectionLookup(name As String) As Object
        ' Adds dt_location (O'Hare under parent SITE-A) and dt_facility (ST MARY'S as id 7) to the
        ' package, then calls the named lookup on an import row holding both apostrophe values.
        Dim efd = OpenFormat()
        Dim package = CType(efd.package, DataSet)
        Dim locations = package.Tables.Add("dt_location")
        For Each column In {"sys_loc_code", "parent_loc_code", "inspector"}
            locations.Columns.Add(column)
        Next
        AddRow(locations, "sys_loc_code", "O'Hare", "parent_loc_code", "SITE-A")
        AddRow(locations, "sys_loc_code", "SITE-A")
        ' Reuses dt_facility if the package already has it, and adds only the columns it lacks.
        Dim facilities = If(package.Tables("dt_facility"), package.Tables.Add("dt_facility"))
        For Each column In {"facility_id", "facility_code"}
            If Not facilities.Columns.Contains(column) Then facilities.Columns.Add(column)
        Next
        AddRow(facilities, "facility_id", "7", "facility_code", "ST MARY'S")
        Dim import As New DataTable()
        import.Columns.Add("sys_loc_code")
        import.Columns.Add("facility_code")
        Dim row = AddRow(import, "sys_loc_code", "O'Hare", "facility_code", "ST MARY'S")
        ' The facility lookup takes only the import row; the other two lookups also take a new
        ' dt_inspection row as the target.
        Dim arguments As Object() = If(name = "GetFacilityIDFromFacilityCode", {row}, {row, package.Tables.Add("dt_inspection").NewRow()})
        Return CallByName(efd.CustomHandler, name, CallType.Method, arguments)
    End Function

    ''' <summary>
    ''' O'Hare has no inspector, so GetInspector returns Nothing. Its parent gives SITE-A, and ST
    ''' MARY'S gives facility id 7.
    ''' </summary>
    <TestCase("GetInspector", Nothing)>
    <TestCase("GetParentCoordTypeCode", "SITE-A")>
    <TestCase("GetFacilityIDFromFacilityCode", "7")>
    Public Sub SiteInspectionLookupsInThePackage(name As String, expected As String)
        Assert.That(SiteInspectionLookup(name), [Is].EqualTo(expected))
    End Sub

    ' EDGE_Handler.WellSurvey.vb

    <Test>
    Public Sub WellheadPitReadingKeepsItsOwnCode()
        Dim survey As New DataTable()
        For Each column In {"reading_1_loc", "reading_1_ppm"}
            survey.Columns.Add(column)
        Next
        Dim row = AddRow(survey, "reading_1_loc", "Wellhead Pit", "reading_1_ppm", "3")
        ' A reading at Wellhead Pit is expected to map to the code wellhead_pit_ppm for PPM.
        Assert.That(New EDGE_Handler().GetReading(row, 1, "PPM"), [Is].EqualTo("wellhead_pit_ppm"))
    End Sub

    <Test>
    Public Sub SubfacilityCodeOfTheTwentiethRow()
        Dim parcels As New DataTable()
        parcels.Columns.Add("parcel_number")
        Dim target As New DataTable()
        target.Columns.Add("subfacility_type")
        For i As Integer = 1 To 20
            AddRow(target)
        Next
        ' Of the twenty target rows, the twentieth (index 19) is expected to get subfacility code
        ' -20 for parcel P-12.
        Assert.That(New EDGE_Handler().GetSubfacilityCode(AddRow(parcels, "parcel_number", "P-12"), target.Rows(19)), [Is].EqualTo("-20"))
    End Sub
End Class
