''' <summary>The data processor's part (stubs/EDP): the pre-sampling EDD of a task, from the database, written as DataSet XML.</summary>
<TestFixture>
Public Class DataProcessorTests

    ''' <summary>
    ''' Needs the database started by the stub script; without EDGE_DB the test is skipped rather
    ''' than failed.
    ''' </summary>
    <Test>
    Public Sub PreSamplingEddIsWrittenUnderTheHandlersNameAndOpensInTheFormat()
        Dim db As String = Environment.GetEnvironmentVariable("EDGE_DB")
        If db Is Nothing Then Assert.Ignore("EDGE_DB is not set: run stubs/Database/start.sh")
        ' A fresh random folder per run keeps earlier output out of the assertions, and the
        ' Finally block removes it even when an assertion fails.
        Dim dir As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        Directory.CreateDirectory(dir)
        Dim xsd As String = Path.Combine(TestContext.CurrentContext.TestDirectory, "Formats", "EDGE", "EDGE.xsd")
        ' Reopens a written file into a new format definition on each call and joins one column of
        ' one table in row order, so an empty table gives an empty string.
        Dim rows = Function(file As String, table As String, column As String)
                       Dim edd = EddFormatDefinition.Load(xsd, Path.ChangeExtension(xsd, ".rvf"))
                       SyreRa.EDP.IO.XmlFile.LoadFile(Path.Combine(dir, file), edd)
                       Return String.Join(",", From r In edd.Tables(table).Rows.Cast(Of DataRow)() Select CStr(r(column)))
                   End Function
        Try
            ' The written file is named task code, underscore, kind, then .FAC1.EDGE, as the file
            ' names read back below show.
            Assert.That(EDP.Program.Main({db, "1", xsd, "T-2024-Q1", "Field", dir}), [Is].EqualTo(0))
            ' A task with no samples still exits with 0 and writes a file, which the last
            ' assertion opens.
            Assert.That(EDP.Program.Main({db, "1", xsd, "T-NONE", "Field", dir}), [Is].EqualTo(0))
            Assert.That(rows("T-2024-Q1_Field.FAC1.EDGE", "Task_v1", "task_code"), [Is].EqualTo("T-2024-Q1"))
            Assert.That(rows("T-2024-Q1_Field.FAC1.EDGE", "Location_v1", "sys_loc_code"), [Is].EqualTo("MW-1,MW-2"))
            Assert.That(rows("T-2024-Q1_Field.FAC1.EDGE", "FieldSample_v1", "sys_sample_code"), [Is].EqualTo("MW-1-20240115,MW-2-20240115"))
            Assert.That(rows("T-NONE_Field.FAC1.EDGE", "FieldSample_v1", "sys_sample_code"), [Is].Empty)
        Finally
            Directory.Delete(dir, True)
        End Try
    End Sub
End Class
