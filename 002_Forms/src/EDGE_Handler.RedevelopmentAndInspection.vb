' Part of the EDGE_Handler class: it keeps derived columns of form rows up to date and supplies
' per-row values and tests. Column-change handlers recompute values from their inputs as the user
' edits: flow, development total time and flow rates, sample codes, well info, product thickness
' and the pH range error. The public functions that take an EDD row and a target row return either
' a Boolean that says whether a value is present, or the value itself, such as a remapped code, a
' formatted date, an id or an inspection parameter code. DetectPluginHandlerObjects scans a
' Plugins\Handlers folder next to the format file and collects handler objects and one custom
' sample-code object. The well redevelopment recalculations run only for an EDGE form and only
' when no data is being loaded.
Imports SyreRa.EDP
Imports Syrera.EDGE
Imports SyreRa.EDGE.BaseForms
Imports System.Reflection
Imports System.IO
Imports SyreRa.Common.Data

Partial Public Class EDGE_Handler
    Inherits EddCustomHandler



#Region "Flow Handler"


    ''' <summary>
    ''' Runs after the value is committed, so CalculateFlow reads the new value of whichever of the
    ''' four inputs changed. Column names are compared in lower case, so the match ignores letter
    ''' case.
    ''' </summary>
    Private Sub Flow_ColumnChanged(ByVal sender As Object, ByVal e As DataColumnChangeEventArgs)
        Select Case e.Column.ColumnName.ToLower
            Case "sys_loc_code", "flow_method", "gauge", "gauge_unit"
                CalculateFlow(e.Row)
        End Select
    End Sub

#End Region

#Region "Samples"
    ''' <summary>
    ''' Builds the code as the location, an underscore, then the measurement day as yyyyMMdd, with
    ''' the time dropped; location MW-1 gives "MW-1_" followed by eight digits. If either field is
    ''' empty or the date does not parse, any existing sys_sample_code is left untouched.
    ''' </summary>
    Private Sub GenerateSysSampleCode(ByVal row As DataRow)
        With row
            Dim mDate As DateTime
            If Not .IsNull("sys_loc_code") AndAlso Not .IsNull("measurement_date") AndAlso DateTime.TryParse(.Item("measurement_date").ToString, mDate) Then
                .Item("sys_sample_code") = String.Format("{0}_{1:yyyyMMdd}", .Item("sys_loc_code").ToString, mDate.Date)
            End If
        End With
    End Sub

#End Region

    ''' <summary>
    ''' Maps a parameter through the internal side of the well-development remap, using the
    ''' package's remap tables; the unit lookup below uses the external side instead.
    ''' </summary>
    Public Function GetWellRedevelopmentRemapParam(ByVal eddRow As DataRow, ByVal param As String) As Object
        Return MyBase.GetRemapInternal(REMAP_CODE_WELL_DEV, REMAP_CODE_WELL_DEV_PARM, param, Efd.package)
    End Function

    Public Function GetWellRedevelopmentRemapUnit(ByVal eddRow As DataRow, ByVal unit As String) As Object
        Return MyBase.GetRemapExternal(REMAP_CODE_WELL_DEV, REMAP_CODE_WELL_DEV_UNIT, unit, Efd.package)
    End Function

    ''' <summary>
    ''' Returns the development date joined with the time of day of the stop time, as short date
    ''' plus short time ("g", current culture); a stop time of 14:30 adds 14:30 to the date. With no
    ''' parsable stop time the result is the date at midnight; with no parsable date it is Nothing.
    ''' </summary>
    Public Function GetDevelopmentDate(ByVal eddRow As DataRow) As Object
        Dim resultDevDate As DateTime
        If Not eddRow.IsNull(COLUMN_WELL_DEV_DATE) AndAlso DateTime.TryParse(eddRow(COLUMN_WELL_DEV_DATE).ToString, resultDevDate) Then
            Dim resultDevTime As DateTime
            If Not eddRow.IsNull(COLUMN_WELL_DEV_STOP_TIME) AndAlso DateTime.TryParse(eddRow(COLUMN_WELL_DEV_STOP_TIME).ToString, resultDevTime) Then
                Return (resultDevDate.Date + resultDevTime.TimeOfDay).ToString("g")
            Else
                Return resultDevDate.Date.ToString("g")
            End If
        End If
        Return Nothing
    End Function


    ''' <summary>
    ''' The parameter is trimmed before lookup, so a column name with stray spaces still matches.
    ''' </summary>
    Public Function WellRedevelopmentValuePresent(ByVal eddRow As DataRow, ByVal param As String) As Boolean
        Return Not eddRow.IsNull(param.Trim)
    End Function

    ''' <summary>
    ''' The four cases form a chain: start or stop time feeds total time, total time feeds both flow
    ''' rates, and each volume feeds only its own rate.
    ''' </summary>
    Private Sub WellRedevelopment_ColumnChanging(ByVal sender As Object, ByVal e As System.Data.DataColumnChangeEventArgs)
        If Me.IsEdge AndAlso Not Me.IsLoading Then
            Select Case e.Column.ColumnName.ToLower
                Case "starttime", "stoptime"
                    CalculateTotalTime(e.Row)
                Case "totaltime"
                    CalculateFlowRate(e.Row)
                    CalculateFlowRateDev(e.Row)
                Case "totalvol"
                    CalculateFlowRate(e.Row)
                Case "totalvoldev"
                    CalculateFlowRateDev(e.Row)
            End Select

        End If
    End Sub
    ''' <summary>
    ''' The times are stored without a separator, so a colon is put after the second character
    ''' before parsing: "0930" becomes "09:30". Each value needs at least two characters for the
    ''' insert. Both times parse onto the same day, so a stop earlier than the start gives a
    ''' negative number of minutes. Result: 0930 to 1115 gives "105".
    ''' </summary>
    Private Sub CalculateTotalTime(ByVal eddRow As DataRow)
        If Not eddRow.IsNull(COLUMN_WELL_DEV_START_TIME) AndAlso Not eddRow.IsNull(COLUMN_WELL_DEV_STOP_TIME) Then
            Dim slttime As String = eddRow(COLUMN_WELL_DEV_START_TIME).ToString.Insert(2, ":")
            Dim sotime As String = eddRow(COLUMN_WELL_DEV_STOP_TIME).ToString.Insert(2, ":")
            Dim sltime As DateTime
            Dim sotimesr As DateTime
            If DateTime.TryParse(slttime, sltime) AndAlso DateTime.TryParse(sotime, sotimesr) Then
                Dim ttime As TimeSpan = New TimeSpan(sotimesr.Ticks - sltime.Ticks)
                eddRow(COLUMN_WELL_DEV_TOTAL_TIME) = ttime.TotalMinutes.ToString
            End If
        End If
    End Sub

    ''' <summary>
    ''' Rate is volume over total time, rounded to two decimals: 50 over 20 gives 2.5. A zero total
    ''' time gives an infinite or NaN rate from Double division, not an exception.
    ''' </summary>
    Private Sub CalculateFlowRate(ByVal eddRow As DataRow)
        Dim ttime As Double
        Dim flowrate As Double
        If Not eddRow.IsNull(COLUMN_WELL_DEV_TOTAL_TIME) AndAlso Not eddRow.IsNull(COLUMN_WELL_DEV_TOTAL_VOL) AndAlso _
            Double.TryParse(eddRow(COLUMN_WELL_DEV_TOTAL_TIME).ToString, ttime) AndAlso Double.TryParse(eddRow(COLUMN_WELL_DEV_TOTAL_VOL).ToString, flowrate) Then
            eddRow(COLUMN_WELL_DEV_FLOW) = Math.Round(flowrate / ttime, 2)
        End If
    End Sub
    ''' <summary>
    ''' Same calculation as CalculateFlowRate, but it reads the second volume column and writes the
    ''' second flow column.
    ''' </summary>
    Private Sub CalculateFlowRateDev(ByVal eddRow As DataRow)
        Dim ttime As Double
        Dim flowrate As Double
        If Not eddRow.IsNull(COLUMN_WELL_DEV_TOTAL_TIME) AndAlso Not eddRow.IsNull(COLUMN_WELL_DEV_TOTAL_VOL_DEV) AndAlso _
            Double.TryParse(eddRow(COLUMN_WELL_DEV_TOTAL_TIME).ToString, ttime) AndAlso Double.TryParse(eddRow(COLUMN_WELL_DEV_TOTAL_VOL_DEV).ToString, flowrate) Then
            eddRow(COLUMN_WELL_DEV_FLOW_DEV) = Math.Round(flowrate / ttime, 2)
        End If
    End Sub

    ''' <summary>
    ''' Returns one of this handler's test settings, chosen by a key that ignores letter case; an
    ''' unknown key returns Nothing.
    ''' </summary>
    Public Function GetTestData(ByVal eddRow As DataRow, ByVal targetRow As DataRow, ByVal testData As String) As String
        Dim value As String = Nothing
        Select Case testData.ToLower
            Case "analyticmethod"
                value = analytic_method
            Case "fraction"
                value = fraction
            Case "testtype"
                value = test_type
            Case "columnnumber"
                value = column_number
        End Select
        Return value
    End Function

    ''' <summary>
    ''' Date and time are joined with a space and parsed as one string, so both must be in a form
    ''' DateTime.TryParse accepts together. The result uses the short date and short time pattern;
    ''' if either field is missing or the pair does not parse, the result is Nothing.
    ''' </summary>
    Public Function CombineDateTime(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As String
        Dim value As String = Nothing
        Dim mDate As DateTime
        If Not eddRow.IsNull("sample_date") AndAlso Not eddRow.IsNull("sample_time") AndAlso DateTime.TryParse(String.Format("{0} {1}", eddRow.Item("sample_date").ToString, eddRow.Item("sample_time").ToString), mDate) Then
            value = mDate.ToString("g")
        End If
        Return value
    End Function

    Public Function IsSample(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As Boolean
        Return Not eddRow.IsNull("sys_sample_code")
    End Function

    ''' <summary>
    ''' True only when the field has a value and the row also carries a sample code (IsSample).
    ''' </summary>
    Public Function IsValue(ByVal eddRow As DataRow, ByVal targetRow As DataRow, ByVal field As String) As Boolean
        Return Not eddRow.IsNull(field) AndAlso Me.IsSample(eddRow, targetRow)
    End Function

    Public Function HasValue(ByVal eddRow As DataRow, ByVal targetRow As DataRow, ByVal field1 As String) As Boolean
        Return Not eddRow.IsNull(field1)
    End Function

    Public Function HasValue(ByVal eddRow As DataRow, ByVal targetRow As DataRow, ByVal field1 As String, ByVal field2 As String) As Boolean
        Return Not eddRow.IsNull(field1) AndAlso Not eddRow.IsNull(field2)
    End Function

    ''' <summary>
    ''' Copies each child row's sample code from its parent FieldSample_v1 row, matched by
    ''' EDGE_rowID. Single quotes in the id are doubled so the Select filter string stays valid. The
    ''' first match is used. Comment rows, rows without a parent id and rows whose parent is not
    ''' found keep their current code.
    ''' </summary>
    Private Sub RefreshFieldSampleMultiLocationData(ByVal eddTable As EddTable)
        For Each eddRow As DataRow In eddTable.Rows
            If Not eddTable.IsCommentRow(eddRow) AndAlso Not eddRow.IsNull("EDGE_parent_rowID") Then
                Dim rows As DataRow() = Me.FieldSample_v1.Select(String.Format("EDGE_rowID = '{0}'", eddRow.Item("EDGE_parent_rowID").ToString.Replace("'", "''")))
                If rows.Length > 0 Then
                    eddRow.Item("sys_sample_code") = rows(0).Item("sys_sample_code").ToString
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Dispatches on the changed column: a new location fetches well info, either depth recomputes
    ''' product thickness, and pH is range-checked.
    ''' </summary>
    Private Sub CheckFieldSampleMultiLocation(ByVal sender As Object, ByVal e As System.Data.DataColumnChangeEventArgs)
        Select Case e.Column.ColumnName.ToLower
            Case "sys_loc_code"
                EDGE_GetWell_Info(e)
            Case "depth_to_water", "depth_to_product"
                GetLnaplThickness(e.Row, "depth_to_water", "depth_to_product", "product_thickness")
            Case "field_ph"
                CheckPh(e.Row)
        End Select
    End Sub

    ''' <summary>
    ''' A pH from 0 to 14 inclusive clears the InvalidPH error and anything outside adds it. An
    ''' empty or non-numeric value also clears it, so only a parsable out-of-range number is flagged
    ''' here.
    ''' </summary>
    Private Sub CheckPh(ByVal dataRow As DataRow)
        Dim phValue As Double
        If Not dataRow.IsNull("field_ph") AndAlso Double.TryParse(dataRow.Item("field_ph").ToString, phValue) Then
            If phValue < 0 OrElse phValue > 14 Then
                MyBase.AddError(dataRow, dataRow.Table.Columns("field_ph"), EddErrors.InvalidPH)
            Else
                MyBase.RemoveError(dataRow, dataRow.Table.Columns("field_ph"), EddErrors.InvalidPH)
            End If
        Else
            MyBase.RemoveError(dataRow, dataRow.Table.Columns("field_ph"), EddErrors.InvalidPH)
        End If
    End Sub

    Public Function FieldCheck(ByVal eddRow As DataRow, ByVal targetRow As DataRow, ByVal field As String) As Boolean
        Return Not eddRow.IsNull(field)
    End Function

    Public Function GetSampleIdtest(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As Integer
        Return MyBase.GetSampleId(eddRow, targetRow)
    End Function


    ''' <summary>
    ''' The code is fixed at construction; the location can be given then or set later.
    ''' </summary>
    Private Class ActionLevel
        Private m_code As String
        Private m_location As String

        Public Sub New(ByVal code As String)
            Me.m_code = code
        End Sub

        Public Sub New(ByVal code As String, ByVal location As String)
            Me.m_code = code
            Me.m_location = location
        End Sub

        Public ReadOnly Property Code As String
            Get
                Return Me.m_code
            End Get
        End Property

        Public Property Location As String
            Get
                Return Me.m_location
            End Get
            Set(ByVal value As String)
                Me.m_location = value
            End Set
        End Property
    End Class

    Private Class ConstanValues
        Public constandG As Double
        Public constandK As Double
        Public constandR As Double
        Public constandT As Double
        Public conversionRatio As Double
        Public waterConstFound As Boolean
        Public depthOfTransducer As Double
        Public collarElev As Double
    End Class

    ''' <summary>
    ''' HasC records whether an intercept was supplied. The two-argument constructor leaves
    ''' Intercept_C at 0 with HasC False, so an absent intercept is not confused with a real
    ''' intercept of 0. Me.New() first resets every field to its default.
    ''' </summary>
    Private Structure Coefficients
        Public A As Double
        Public B As Double
        Public Intercept_C As Double
        Public HasC As Boolean
        Public Sub New(ByVal coeffA As Double, ByVal coeffB As Double)
            Me.New()
            Me.A = coeffA
            Me.B = coeffB
            Me.HasC = False
        End Sub
        Public Sub New(ByVal coeffA As Double, ByVal coeffB As Double, ByVal y_intercept_c As Double)
            Me.New()
            Me.A = coeffA
            Me.B = coeffB
            Me.Intercept_C = y_intercept_c
            Me.HasC = True
        End Sub
    End Structure

    ''' <summary>
    ''' The list is rebuilt on each call, but _customSampleCodeObject is not reset, so a second call
    ''' keeps the first one found. Any exception, such as a DLL that fails to load, ends the scan
    ''' silently and keeps only the objects found before it.
    ''' </summary>
    Private Sub DetectPluginHandlerObjects()
        _PluginHandlerObjects = New List(Of Object)
        Try
            'Find plugin handler objects that implement the appropriate methods
            Dim pluginFolder = Efd.Filename
            ' Strips the file name to leave the folder holding the format definition, then appends
            ' Plugins\Handlers.
            pluginFolder = pluginFolder.Substring(0, pluginFolder.LastIndexOf(Path.DirectorySeparatorChar))
            pluginFolder = Path.Combine(pluginFolder, "Plugins")
            pluginFolder = Path.Combine(pluginFolder, "Handlers")
            If Directory.Exists(pluginFolder) Then
                Dim assys = Directory.GetFiles(pluginFolder, "*.dll")
                For Each assyPath In assys
                    Dim asm As Assembly = Assembly.LoadFrom(assyPath)
                    For Each typ In asm.GetExportedTypes()
                        ' Only exported types whose full name contains ".plugin.handler." (any
                        ' letter case) are checked.
                        If typ.FullName.ToLower.Contains(".plugin.handler.") Then
                            Dim newHandlerObject As Object = Nothing
                            Dim hasBefore As Boolean = False
                            Dim hasAfter As Boolean = False
                            For Each methodInfo In typ.GetMethods()
                                If String.Compare(methodInfo.Name, "BeforeAddDataHandlers", True) = 0 OrElse String.Compare(methodInfo.Name, "AfterAddDataHandlers", True) = 0 Then
                                    ' A before or after method counts only if it takes exactly one
                                    ' parameter whose type name starts with EddFormatDefinition's
                                    ' full name.
                                    If methodInfo.GetParameters().Length = 1 Then
                                        If methodInfo.GetParameters()(0).ParameterType.FullName.ToLower().StartsWith(GetType(EddFormatDefinition).FullName.ToLower) Then
                                            hasBefore = hasBefore OrElse methodInfo.Name.ToLower.StartsWith("b")
                                            hasAfter = hasAfter OrElse methodInfo.Name.ToLower.StartsWith("a")
                                        End If
                                    End If
                                ElseIf _customSampleCodeObject Is Nothing AndAlso String.Compare(methodInfo.Name, "GetCustomSysSampleCode", True) = 0 Then
                                    ' The first type found with a GetCustomSysSampleCode method of
                                    ' any signature is instantiated once. The instance is reused
                                    ' below if the same type also qualifies as a handler, so no
                                    ' second object is created.
                                    _customSampleCodeObject = asm.CreateInstance(typ.FullName)
                                    newHandlerObject = _customSampleCodeObject
                                End If
                            Next
                            ' A type is added only if it has both the before and the after method;
                            ' either one alone is ignored.
                            If hasBefore Then
                                If hasAfter Then
                                    'New instance of the object based on the type full name
                                    If newHandlerObject Is Nothing Then
                                        newHandlerObject = asm.CreateInstance(typ.FullName)
                                    End If
                                    'add handler object to list
                                    _PluginHandlerObjects.Add(newHandlerObject)
                                End If
                            End If


                        End If
                    Next
                Next
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub GenerateTestNameSchema(ByVal e As System.Data.DataColumnChangeEventArgs)
        Dim facilityRow As DataRow = Nothing
        Dim test_value As String = String.Empty
        ' The name is built only for the equipment activity type and test name, when the proposed
        ' value, sys_loc_code and measurement_date are all non-empty.
        If e.Row("activity_type").ToString.Equals(equipmentActivityType) AndAlso Not e.ProposedValue.ToString.Equals(String.Empty) AndAlso e.Row("parameter_code").ToString.Equals(equipmentActivityTestname) AndAlso Not e.Row("sys_loc_code").ToString.Equals(String.Empty) AndAlso Not e.Row("measurement_date").ToString.Equals(String.Empty) Then
            ' With more than one row, the second row is used only when the first is a comment row;
            ' a single row is used only if it is not a comment. In every other case no facility
            ' row is chosen and the name gets no facility prefix.
            If (Me.Facility_ReadOnly.Rows.Count > 1) Then
                If Me.Facility_ReadOnly.IsCommentRow(Me.Facility_ReadOnly.Rows(0)) Then
                    facilityRow = Me.Facility_ReadOnly.Rows(1)
                End If
            ElseIf (Me.Facility_ReadOnly.Rows.Count = 1) Then
                If (Not Me.Facility_ReadOnly.IsCommentRow(Me.Facility_ReadOnly.Rows(0))) Then
                    facilityRow = Me.Facility_ReadOnly.Rows(0)
                End If
            End If
            If Not facilityRow Is Nothing Then
                Dim facilityCode = facilityRow.Item("facility_code").ToString
                Dim SysLocCode = e.Row.Item("sys_loc_code").ToString
                ' CDate needs measurement_date to hold a date here; only its presence is checked
                ' beforehand.
                Dim dateValue = CDate(e.Row.Item("measurement_date"))
                ' Example: facility F1, location MW-1 and a measurement date give "F1-MW-1-" plus
                ' the month, day and four-digit year as eight digits.
                test_value = facilityCode & "-" & SysLocCode & "-" & dateValue.ToString("MMddyyyy")
            Else
                test_value = e.Row.Item("sys_loc_code").ToString & "-" & CDate(e.Row.Item("measurement_date")).ToString("MMddyyyy")
            End If
            e.Row.Item("parameter_value") = test_value
        End If
    End Sub

    Public Delegate Function GetIdDelegate(ByVal eddRow As DataRow) As Integer

    ''' <summary>
    ''' Reuses the id of an existing dt_note row with the same title and created date, with quotes
    ''' doubled inside the SQL literals. When either field is missing or the lookup returns Nothing,
    ''' a new id is taken from the connection. The value is then converted with CInt.
    ''' </summary>
    Public Function GetNoteTableId(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As Integer
        Dim retId As Object = Nothing
        If eddRow.IsNull("note_title") = False AndAlso eddRow.IsNull("created_date") = False Then
            Dim sql As String = String.Format("select note_id from dt_note where note_title='{0}' and created_date='{1}'", eddRow.Item("note_title").ToString().Replace("'", "''"), eddRow.Item("created_date").ToString().Replace("'", "''"))
            retId = Efd.package.Connection.ExecuteScalar(sql.ToString)
        End If
        If retId Is Nothing Then retId = Efd.package.Connection.NewId()

        Return CInt(retId)
    End Function

    ''' <summary>
    ''' The Static counter keeps its value between calls on this handler instance, so the first call
    ''' returns 45, the next 46 and so on.
    ''' </summary>
    Public Function GetTempTestId(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As Integer
        Static id As Integer = 44
        id += 1
        Return id
    End Function

    ''' <summary>
    ''' Each Inspection_HasX / Inspection_X pair below follows one pattern: the Has function checks
    ''' that the column has a value, and the value function returns the column name suffixed with
    ''' the form id.
    ''' </summary>
    Public Function Inspection_HasInspectionNo(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As Boolean
        Return Not eddRow.IsNull("Inspection_No")
    End Function

    Public Function Inspection_InspectionNo(ByVal eddRow As DataRow, ByVal targetRow As DataRow)
        Return InspectionStandardParamCode("Inspection_No", eddRow)
    End Function

    Public Function Inspection_HasDescription(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As Boolean
        Return Not eddRow.IsNull("Description")
    End Function

    Public Function Inspection_Description(ByVal eddRow As DataRow, ByVal targetRow As DataRow)
        Return InspectionStandardParamCode("Description", eddRow)
    End Function

    Public Function Inspection_HasPriority(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As Boolean
        Return Not eddRow.IsNull("Priority")
    End Function

    Public Function Inspection_Priority(ByVal eddRow As DataRow, ByVal targetRow As DataRow)
        Return InspectionStandardParamCode("Priority", eddRow)
    End Function

    Public Function Inspection_HasCorrectiveAction(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As Boolean
        Return Not eddRow.IsNull("Corrective_Action")
    End Function

    Public Function Inspection_CorrectiveAction(ByVal eddRow As DataRow, ByVal targetRow As DataRow)
        Return InspectionStandardParamCode("Corrective_Action", eddRow)
    End Function

    Public Function Inspection_HasAssignedTo(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As Boolean
        Return Not eddRow.IsNull("Assigned_to")
    End Function

    Public Function Inspection_AssignedTo(ByVal eddRow As DataRow, ByVal targetRow As DataRow)
        Return InspectionStandardParamCode("Assigned_to", eddRow)
    End Function

    Public Function Inspection_HasDeadline(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As Boolean
        Return Not eddRow.IsNull("Deadline")
    End Function

    Public Function Inspection_Deadline(ByVal eddRow As DataRow, ByVal targetRow As DataRow)
        Return InspectionStandardParamCode("Deadline", eddRow)
    End Function

    Public Function Inspection_HasConfirmationInit(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As Boolean
        Return Not eddRow.IsNull("Confirmation_Init")
    End Function

    Public Function Inspection_ConfirmationInit(ByVal eddRow As DataRow, ByVal targetRow As DataRow)
        Return InspectionStandardParamCode("Confirmation_Init", eddRow)
    End Function


    ''' <summary>
    ''' Appends the row's EDGE_Form_ID to the column name: "Priority" with form id 3 gives
    ''' "Priority3". If the form id is DBNull, the bare column name is returned. The row must have
    ''' an EDGE_Form_ID column.
    ''' </summary>
    Public Function InspectionStandardParamCode(ByVal colName As String, ByVal eddRow As DataRow) As String
        Dim eddFormId As String = ""
        If Not eddRow.Item("EDGE_Form_ID").Equals(System.DBNull.Value) Then
            eddFormId = eddRow.Item("EDGE_Form_ID").ToString
        End If
        Return colName + eddFormId
    End Function

    ''' <summary>
    ''' Each weather test below is True only when its column has a value.
    ''' </summary>
    Public Function HasWeatherAirTemp(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As Boolean
        Return Not eddRow.IsNull("air_temp")
    End Function
    Public Function HasWeatherWindDirection(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As Boolean
        Return Not eddRow.IsNull("wind_direction")
    End Function
    Public Function HasWeatherWindSpeed(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As Boolean
        Return Not eddRow.IsNull("wind_speed")
    End Function
    Public Function HasWeatherPrecipitation(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As Boolean
        Return Not eddRow.IsNull("precipitation")
    End Function
    Public Function HasWeatherCloudCover(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As Boolean
        Return Not eddRow.IsNull("cloud_cover")
    End Function
    Public Function HasWeatherHumidity(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As Boolean
        Return Not eddRow.IsNull("humidity")
    End Function
    Public Function HasWeatherPressure(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As Boolean
        Return Not eddRow.IsNull("pressure")
    End Function

    Public Structure ValueData
        Dim value As Single
        Dim time As Date
        Dim timeSpan As Integer
    End Structure

End Class
