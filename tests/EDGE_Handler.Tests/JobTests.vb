''' <summary>The handler's jobs, one test each, on the shipped format with the handler attached as the host does.</summary>
<TestFixture>
Public Class JobTests

    ''' <summary>
    ''' Adds the row before setting any value, then assigns the pairs in the order given, so each
    ''' job sees the columns filled one at a time. WellConstruction relies on this order to set a
    ''' riser's start depth before its segment type.
    ''' </summary>
    Private Shared Function AddRow(table As DataTable, ParamArray values() As Object) As DataRow
        Dim row As DataRow = table.NewRow()
        table.Rows.Add(row)
        For i As Integer = 0 To values.Length - 1 Step 2
            row(CStr(values(i))) = values(i + 1)
        Next
        Return row
    End Function

    ''' <summary>
    ''' A normal sample with location and date, one with no location, and a field duplicate (FD)
    ''' with no parent. The test expects the first to get MW-1-20240115 from its location and date,
    ''' and the others to carry the named errors.
    ''' </summary>
    Public Shared Function FieldSamples() As Object
        Dim efd = OpenFormat()
        Dim samples = efd.Tables("FieldSample_v1")
        Dim normal = AddRow(samples, "sample_type_code", "N", "sys_loc_code", "MW-1", "sample_date", New DateTime(2024, 1, 15, 10, 30, 0))
        Dim noLocation = AddRow(samples, "sample_type_code", "N")
        Dim duplicate = AddRow(samples, "sys_loc_code", "MW-2", "sample_type_code", "FD")
        Return New String() {normal("sys_sample_code").ToString(), Errors(noLocation, "sys_loc_code"), Errors(duplicate, "parent_sample_code")}
    End Function

    <Test>
    Public Sub FieldSampleCodeAndErrors()
        Dim r() As String = Run(AddressOf FieldSamples)
        Assert.That(r(0), [Is].EqualTo("MW-1-20240115"))
        Assert.That(r(1), Does.Contain("SysLocCodeIsNull"))
        Assert.That(r(2), Does.Contain("ParentSampleCodeIsNull"))
    End Sub

    Public Shared Function FieldResults() As Object
        Dim efd = OpenFormat()
        Dim results = efd.Tables("FieldResults_v1")
        AddRow(efd.Tables("FieldSample_v1"), "sys_loc_code", "MW-1", "sys_sample_code", "S1")
        ' PH with remark FIELD_PARAMS and a text value is expected to raise
        ' MethodRemarkMustBeFourCharacterCodeorActualValue on result_value.
        Dim text = AddRow(results, "sys_loc_code", "MW-1", "sys_sample_code", "S1", "cas_rn", "PH", "remark", "FIELD_PARAMS", "result_value", "cloudy")
        Dim taken As New DateTime(2024, 1, 15, 10, 0, 0)
        ' A titrant reading of 2 and a sample volume of 50 for sample S1 are expected to produce a
        ' single ALK row valued 4 and set the sample's alkalinity_calc_value to 4 mg/L.
        For Each reading In {New String() {"ALK_TIT", "2"}, New String() {"ALK_VOL", "50"}}
            AddRow(results, "sys_loc_code", "MW-1", "sys_sample_code", "S1", "result_date", taken, "fraction", "N", "sample_matrix_code", "WG",
                   "remark", "Alkalinity", "task_code", "T1", "analytic_method", "FIELD MEASURE", "cas_rn", reading(0), "result_value", reading(1))
        Next
        Dim alk = results.Select("cas_rn = 'ALK'")
        ' LOWFLOW criteria go on the location before the conductivity rows, so those rows are
        ' checked against them: 2.5 mS/cm is expected to raise AlertLevelExceeded and 1.2 mS/cm no
        ' error.
        AddRow(efd.Tables("Location_v1"), "sys_loc_code", "MW-1", "alert_purge_criteria", "LOWFLOW")
        Dim high = AddRow(results, "sys_loc_code", "MW-1", "sys_sample_code", "S1", "result_date", taken, "cas_rn", "COND", "result_unit", "mS/cm", "result_value", "2.5")
        Dim inRange = AddRow(results, "sys_loc_code", "MW-1", "sys_sample_code", "S1", "result_date", taken, "cas_rn", "COND", "result_unit", "mS/cm", "result_value", "1.2")
        ' Returns the count instead of the value when ALK is not found exactly once, so a failing
        ' assertion shows how many rows appeared.
        Return New String() {Errors(text, "result_value"), If(alk.Length = 1, alk(0)("result_value").ToString(), alk.Length.ToString()),
            efd.Tables("FieldSample_v1").Rows(0)("alkalinity_calc_value").ToString(), Errors(high, "result_value"), Errors(inRange, "result_value")}
    End Function

    <Test>
    Public Sub FieldResultErrorsAndAlkalinity()
        Dim r() As String = Run(AddressOf FieldResults)
        Assert.That(r(0), Does.Contain("MethodRemarkMustBeFourCharacterCodeorActualValue"))
        Assert.That(r(1), [Is].EqualTo("4"))
        Assert.That(r(2), [Is].EqualTo("4 mg/L"))
        Assert.That(r(3), Does.Contain("AlertLevelExceeded"))
        Assert.That(r(4), [Is].Empty)
    End Sub

    Public Shared Function WaterLevels() As Object
        Dim efd = OpenFormat()
        AddRow(efd.Tables("Location_v1"), "sys_loc_code", "MW-1", "top_casing_elev", "101.5")
        Dim levels = efd.Tables("WaterLevel_v1")
        ' For a known location, 101.5 top of casing minus 12.25 depth gives the expected 89.25.
        ' MW-9 has no location row, so both columns stay DBNull and read as empty strings.
        Dim known = AddRow(levels, "sys_loc_code", "MW-1", "water_level_depth", "12.25")
        Dim unknown = AddRow(levels, "sys_loc_code", "MW-9", "water_level_depth", "3")
        Return New String() {known("historical_reference_elev").ToString(), known("water_level_elev").ToString(),
            unknown("historical_reference_elev").ToString(), unknown("water_level_elev").ToString()}
    End Function

    <Test>
    Public Sub WaterLevelElevations()
        Dim r() As String = Run(AddressOf WaterLevels)
        Assert.That(r, [Is].EqualTo(New String() {"101.5", "89.25", "", ""}))
    End Sub

    Public Shared Function Purge() As Object
        Dim efd = OpenFormat()
        ' The water level depth is set last. The test expects a 10 ft column (20 − 10) and a well
        ' volume of 1.63 gal, about 0.163 gal per foot of a 2-inch bore. It also expects 3 × 1.63
        ' = 4.89 gal to purge.
        Dim row = AddRow(efd.Tables("WaterLevel_Purge"), "sys_loc_code", "MW-1", "measured_depth_of_well", "20", "depth_unit", "ft",
                           "well_diameter", "2", "diameter_unit", "in", "well_volumes_to_purge", "3", "water_level_depth", "10")
        Return New String() {row("length_of_water_column").ToString(), row("well_volume").ToString(), row("purge_vol_unit").ToString(), row("purge_vol_calc").ToString()}
    End Function

    Public Shared Function Stabilization() As Object
        Dim efd = OpenFormat()
        AddRow(efd.Tables("Location_v1"), "sys_loc_code", "MW-1", "alert_purge_criteria", "LOWFLOW")
        Dim readings As New List(Of DataRow)
        ' Same three pH readings as FormatFilesTests.StablePurge. The errors of each row are kept
        ' so the test can see that only the third reading carries QUALITY_ASSURANCE_CHECK.
        For Each reading In {New Object() {10, "7.00"}, New Object() {15, "7.10"}, New Object() {20, "7.05"}}
            readings.Add(AddRow(efd.Tables("FieldResults_v1"), "sys_loc_code", "MW-1", "sys_sample_code", "S1", "result_date", New DateTime(2024, 1, 15, 10, reading(0), 0),
                                "cas_rn", "PH", "result_unit", "pH units", "result_value", reading(1)))
        Next
        Return readings.Select(Function(r) Errors(r, "result_value")).ToArray()
    End Function

    <Test>
    Public Sub PurgeVolumesAndStabilization()
        Assert.That(Run(AddressOf Purge), [Is].EqualTo(New String() {"10", "1.63", "gal", "4.89"}))
        Dim stable() As String = Run(AddressOf Stabilization)
        Assert.That(stable(0) & stable(1), Does.Not.Contain("QUALITY_ASSURANCE_CHECK"))
        Assert.That(stable(2), Does.Contain("QUALITY_ASSURANCE_CHECK"))
    End Sub

    Public Shared Function WellConstruction() As Object
        Dim efd = OpenFormat()
        Dim wc = efd.Tables("WellConstruction_v1")
        ' The test expects the end cap to end 0.05 below its start of 20, and the riser (start 0)
        ' to end at the screen's start of 15. The protective cover, with no start depth, should
        ' end at 0.
        Dim cap = AddRow(wc, "sys_loc_code", "MW-1", "segment_type", "END CAP", "start_depth", "20")
        AddRow(wc, "sys_loc_code", "MW-1", "segment_type", "SCREEN", "start_depth", "15")
        Dim riser = AddRow(wc, "sys_loc_code", "MW-1", "start_depth", "0", "segment_type", "RISER")
        Dim cover = AddRow(wc, "sys_loc_code", "MW-1", "segment_type", "PROTECTIVE COVER")
        ' Start 0930 and stop 1115 are expected to give 105 minutes. 50 / 105 ≈ 0.476 rounds to
        ' 0.48, and 20 / 105 ≈ 0.19 for the development volume.
        Dim dev = AddRow(efd.Tables("Well_Redevelopment"), "sys_loc_code", "MW-1", "StartTime", "0930", "StopTime", "1115", "TotalVol", "50", "TotalVolDev", "20")
        Return New String() {cap("end_depth").ToString(), riser("end_depth").ToString(), cover("end_depth").ToString(),
            dev("TotalTime").ToString(), dev("FlowRate").ToString(), dev("FlowRateDev").ToString()}
    End Function

    <Test>
    Public Sub WellConstructionAndRedevelopment()
        Assert.That(Run(AddressOf WellConstruction), [Is].EqualTo(New String() {"20.05", "15", "0", "105", "0.48", "0.19"}))
    End Sub

    ''' <summary>
    ''' These three classes carry only what the file-button test sets and reads: the row's
    ''' ListObject holds the clicked row's DataRowView, and the cell's Value is read back after the
    ''' click.
    ''' </summary>
    Public Class GridRow
        Public Property ListObject As Object
    End Class

    Public Class GridCell
        Public Property Value As Object
        Public Property Row As GridRow
    End Class

    Public Class CellButtonEventArgs
        Public Property Cell As GridCell
    End Class

    ''' <summary>Picks the file in the open file dialog as a user would: types its path and presses Open.</summary>
    Private Shared Sub PickFileWhenDialogOpens(path As String)
        ' A Windows Forms timer ticks on the UI thread, so it keeps firing while the modal file
        ' dialog pumps messages. The dialog is found by an Open button (mnemonic ampersand
        ' removed) and an editable combo box, taken as the file name box.
        Dim timer As New Windows.Forms.Timer With {.Interval = 200}
        AddHandler timer.Tick,
            Sub()
                For Each form As Windows.Forms.Form In Windows.Forms.Application.OpenForms
                    Dim controls = AllControls(form)
                    Dim open = controls.OfType(Of Windows.Forms.Button)().FirstOrDefault(Function(b) b.Text.Replace("&", "") = "Open")
                    Dim name = controls.OfType(Of Windows.Forms.ComboBox)().FirstOrDefault(Function(c) c.DropDownStyle = Windows.Forms.ComboBoxStyle.DropDown)
                    If open IsNot Nothing AndAlso name IsNot Nothing Then
                        ' Stopped before the click so no later tick types into another dialog.
                        timer.Stop()
                        name.Text = path
                        open.PerformClick()
                        Exit For
                    End If
                Next
            End Sub
        timer.Start()
    End Sub

    ''' <summary>
    ''' Builds a depth-first list of every descendant, each control before its own children; the
    ''' parent itself is not included.
    ''' </summary>
    Private Shared Function AllControls(parent As Windows.Forms.Control) As List(Of Windows.Forms.Control)
        Dim list As New List(Of Windows.Forms.Control)
        For Each c As Windows.Forms.Control In parent.Controls
            list.Add(c)
            list.AddRange(AllControls(c))
        Next
        Return list
    End Function

    Public Shared Function AttachFile() As Object
        Dim efd = OpenFormat()
        Dim file As String = Path.Combine(Path.GetTempPath(), "well log.pdf")
        ' A tiny file with a PDF header and a space in its name, written to the temp folder and
        ' overwritten on each run.
        IO.File.WriteAllText(file, "%PDF-1.4")
        Dim row = AddRow(efd.Tables("Files_v1"), "sys_loc_code", "MW-1")
        Dim args As New CellButtonEventArgs With {.Cell = New GridCell With {.Row = New GridRow With {.ListObject = efd.Tables("Files_v1").DefaultView(0)}}}
        ' Set up before the call, since this timer is what answers the file dialog the click
        ' opens.
        PickFileWhenDialogOpens(file)
        efd.CustomHandler.Grid_ClickCellButton(Nothing, args, Nothing)
        ' Expected: the cell shows the file name, the type is PDF, and the file date is a
        ' DateTime. Content holds "edp.file::" plus the full path as Base64 of UTF-16 text, and
        ' the row ID starts with "1-".
        Return New String() {CStr(args.Cell.Value), row("file_type").ToString(), (TypeOf row("file_date") Is DateTime).ToString(),
            Text.Encoding.Unicode.GetString(Convert.FromBase64String(row("content").ToString())), row("EDGE_rowID").ToString().Substring(0, 2)}
    End Function

    <Test>
    Public Sub FileButtonFillsTheRow()
        Dim r() As String = Run(AddressOf AttachFile)
        Assert.That(r, [Is].EqualTo(New String() {"well log.pdf", "PDF", "True", "edp.file::" & Path.Combine(Path.GetTempPath(), "well log.pdf"), "1-"}))
    End Sub

    Private Shared Function WriteFile(name As String, ParamArray lines() As String) As String
        Dim file As String = Path.Combine(Path.GetTempPath(), name)
        IO.File.WriteAllLines(file, lines)
        Return file
    End Function

    Public Shared Function DeviceFiles() As Object
        Dim efd = OpenFormat()
        Dim ysi = WriteFile("ysi.csv", """Timestamp"",""Site"",""Temp (C)"",""pH (units)""", "01/15/2024 10:00:00,MW-1,12.5,7.1", "01/15/2024 10:05:00,MW-1,12.4,7.0")
        Dim xle = WriteFile("gold.xle", "<?xml version=""1.0""?><Body_xle><Instrument_info><Serial_number>1054321</Serial_number></Instrument_info>" &
            "<Instrument_info_data_header><Location>MW-1</Location></Instrument_info_data_header>" &
            "<Ch1_data_header><Identification>LEVEL</Identification><Unit>m</Unit></Ch1_data_header>" &
            "<Data><Log id=""1""><Date>2024/01/15</Date><Time>10:00:00</Time><ch1>10.123</ch1></Log><Log id=""2""><Date>2024/01/15</Date><Time>10:15:00</Time><ch1>10.130</ch1></Log></Data></Body_xle>")
        Dim troll = WriteFile("troll.txt", "In-Situ Inc.", "", "Report", "", "", "", "Device" & vbTab & "Level TROLL 700" & vbTab & "123456", "", "Chan[1]",
            "Pressure" & vbTab & "Temperature", "Date" & vbTab & "Time" & vbTab & "ET (sec)" & vbTab & "psi" & vbTab & "C", "",
            "01/15/24" & vbTab & "10:00:00" & vbTab & "0" & vbTab & "5.123" & vbTab & "12.5")
        Dim other = WriteFile("tasks.csv", "task_code,task_desc", "T-9,Spring sampling")
        ' The third argument names the table each file is read into. The last call opens a plain
        ' CSV into the format's Task_v1 table rather than a device table.
        efd.CustomHandler.Open(ysi, efd, "YSI_556")
        efd.CustomHandler.Open(xle, efd, "Solinst_GoldLevel")
        efd.CustomHandler.Open(troll, efd, "In-Situ_LevelTroll")
        efd.CustomHandler.Open(other, efd, "Task_v1")
        Dim logger = efd.Tables("field_logger_data")
        Dim gold = efd.Tables("Solinst_GoldLevel")
        Dim insitu = efd.Tables("In-Situ_LevelTroll")
        ' Expected counts exceed the readings in each file: 4 rows from two YSI readings, 6 from
        ' two GoldLevel logs, 5 from one TROLL line. "10.130" keeps its trailing zero, so cells
        ' hold the text as read.
        Return New String() {logger.Rows.Count.ToString(), logger.Rows(2)("field2").ToString(), gold.Rows.Count.ToString(), gold.Rows(5)("field1").ToString(),
            insitu.Rows.Count.ToString(), insitu.Rows(4)("field2").ToString(), efd.Tables("Task_v1").Rows(0)("task_desc").ToString()}
    End Function

    <Test>
    Public Sub DeviceFileImport()
        Assert.That(Run(AddressOf DeviceFiles), [Is].EqualTo(New String() {"4", "7.1", "6", "10.130", "5", "5.123", "Spring sampling"}))
    End Sub

    Public Shared Function PreSampling() As Object
        Dim efd = OpenFormat(True)
        ' Expected to return a name built from the task code, the type and FAC1, as in
        ' T-2024-Q1_Field.FAC1.EDGE. Counts are read in the listed table order.
        Dim name As String = efd.CustomHandler.PopulatePreSamplingEdd(efd, CType(efd.package, EddPackage), "T-2024-Q1", "Field")
        Dim counts = From t In {"FieldSample_v1", "FieldResults_v1", "Task_v1", "Location_v1", "Well_v1", "Lithology_v1", "Facility_v1"} Select n = efd.Tables(t).Rows.Count.ToString()
        Return New String() {name, String.Join(",", counts), efd.Tables("FieldSample_v1").Rows(1)("sys_sample_code").ToString(), efd.Tables("Well_v1").Rows(0)("top_casing_elev").ToString()}
    End Function

    <Test>
    Public Sub PreSamplingEdd()
        ' Ignored when EDGE_DB is not set; the other jobs run without it.
        If Environment.GetEnvironmentVariable("EDGE_DB") Is Nothing Then Assert.Ignore("EDGE_DB is not set: run stubs/Database/start.sh")
        Assert.That(Run(AddressOf PreSampling), [Is].EqualTo(New String() {"T-2024-Q1_Field.FAC1.EDGE", "2,4,1,2,2,2,1", "MW-2-20240115", "101.5"}))
    End Sub

    <Test>
    Public Sub ErrorMessagesAndStatuses()
        Dim handler As New EDGE_Handler()
        ' STATION_NOT_FOUND has the handler's own text, while SysLocCodeIsNull must match the base
        ' EddCustomHandler message.
        Assert.That(handler.ErrorMessage(EddErrors.STATION_NOT_FOUND), [Is].EqualTo("Station not found."))
        Assert.That(handler.ErrorMessage(EddErrors.SysLocCodeIsNull), [Is].EqualTo(New EddCustomHandler().ErrorMessage(EddErrors.SysLocCodeIsNull)))
        ' A new EddError is assigned first, so the statuses read come from it rather than from any
        ' earlier state of the handler.
        handler.Err = New EddError()
        Assert.That(handler.Err.GetStatus(EddErrors.SAMPLE_ALREADY_EXISTS), [Is].EqualTo(EddError.ErrorStatus.Off))
        Assert.That(handler.Err.GetStatus(EddErrors.PARAMETER_ALREADY_EXISTS), [Is].EqualTo(EddError.ErrorStatus.Warning))
        Assert.That(handler.Err.GetStatus(EddErrors.SysLocCodeIsNull), [Is].EqualTo(EddError.ErrorStatus.Error))
    End Sub
End Class
