''' <summary>Handler jobs that need the tables and columns of the format 002 ships.</summary>
<TestFixture>
Public Class FormatFilesTests

    ''' <summary>
    ''' Adds the row to the table first, then sets each name/value pair in the order given, so every
    ''' assignment lands on a row already in the table. Values must come in pairs.
    ''' </summary>
    Private Shared Function AddRow(table As DataTable, ParamArray values() As Object) As DataRow
        Dim row As DataRow = table.NewRow()
        table.Rows.Add(row)
        For i As Integer = 0 To values.Length - 1 Step 2
            row(CStr(values(i))) = values(i + 1)
        Next
        Return row
    End Function

    Public Shared Function StablePurge() As Object
        Dim efd = OpenFormat()
        AddRow(efd.Tables("Location_v1"), "sys_loc_code", "MW-1", "alert_purge_criteria", "LOWFLOW")
        Dim purge = AddRow(efd.Tables("WaterLevel_Purge"), "sys_loc_code", "MW-1", "sys_sample_code", "S1")
        ' Three pH readings five minutes apart (7.00, 7.10, 7.05) for the same location and sample
        ' as the purge row, at a location that uses LOWFLOW criteria.
        For Each reading In {New Object() {10, "7.00"}, New Object() {15, "7.10"}, New Object() {20, "7.05"}}
            AddRow(efd.Tables("FieldResults_v1"), "sys_loc_code", "MW-1", "sys_sample_code", "S1", "result_date", New DateTime(2024, 1, 15, 10, reading(0), 0),
                   "cas_rn", "PH", "result_unit", "pH units", "result_value", reading(1))
        Next
        Return purge("well_stability_met").ToString()
    End Function

    <Test>
    Public Sub ThreeStablePurgeReadings_SetWellStabilityMet()
        Assert.That(Run(AddressOf StablePurge), [Is].EqualTo("Stability Primary criteria has been met."))
    End Sub

End Class
