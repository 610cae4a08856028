' Supplies row-level callbacks for an EddCustomHandler: it maps EDD rows into target tables and
' reacts to edits of water-level, DNAPL and water-quality rows. The public functions take an EDD
' row, and often the target row being filled. They return either a Boolean test on that row or a
' value for a target column. Several of them keep the last non-null analytic_method, fraction or
' test_type in class fields, so later rows without a value inherit it. The private subs take
' DataColumnChangeEventArgs; the Updating ones see the proposed value before the row holds it, the
' Updated ones see committed values, and the work they do is skipped while IsLoading is set or
' IsEdge is false. Chain-of-custody ids are built from the current time, an optional cocDate
' format and the first sampler in General_Info, and the chemical-name-to-method map is read lazily
' from the schema's enumeration includes.
Imports System.Xml.Schema
Imports SyreRa.EDP
Imports SyreRa.Common.Collections
Imports SyreRa.Common.IO
Imports SyreRa.EDP.EquisContinuousLog
Imports log4net
Imports Infragistics.Win.UltraWinGrid
Imports VB = Microsoft.VisualBasic

Partial Public Class EDGE_Handler


    Inherits EddCustomHandler


#Region "Fields"


#End Region

#Region "Functions"

#Region "Artifical Relations"

    ''' <summary>
    ''' Adds a row to rt_analyte_detail whose first column is the lnapl CAS number, with the next
    ''' three columns null and the last set to "R", then returns the same CAS number for the target
    ''' column. Each call adds a new row, and nothing here looks for one that already exists.
    ''' </summary>
    Public Function Populate_lnapl_analyte_detail(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As String
        targetRow.Table.DataSet.Tables("rt_analyte_detail").Rows.Add(eddRow.Item("lnapl_cas_rn"), DBNull.Value, DBNull.Value, DBNull.Value, "R")
        Return CType(eddRow.Item("lnapl_cas_rn"), String)
    End Function


    ''' <summary>
    ''' Same as Populate_lnapl_analyte_detail but keyed on dnapl_cas_rn, so LNAPL and DNAPL analytes
    ''' each get their own rt_analyte_detail row.
    ''' </summary>
    Public Function Populate_dnapl_analyte_detail(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As String
        targetRow.Table.DataSet.Tables("rt_analyte_detail").Rows.Add(eddRow.Item("dnapl_cas_rn"), DBNull.Value, DBNull.Value, DBNull.Value, "R")
        Return CType(eddRow.Item("dnapl_cas_rn"), String)
    End Function

    ''' <summary>
    ''' True when either geologic_unit_code or material_name is present, so a row with only one of
    ''' the two still passes.
    ''' </summary>
    Public Function PopulateStaticProp(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("geologic_unit_code") OrElse Not eddRow.IsNull("material_name")
    End Function

    Public Function PopulateArrivalStartTime(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("arrival_start_time")
    End Function

    Public Function PopulateWLpurgeWaterLevel(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("measurement_time")
    End Function

    ''' <summary>
    ''' Passes when either measurement_time or start_reading_date is set, unlike
    ''' PopulateWLpurgeWaterLevel, which needs measurement_time alone.
    ''' </summary>
    Public Function PopulateWLpurgePurge(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("measurement_time") OrElse Not eddRow.IsNull("start_reading_date")
    End Function

    Public Function PopulateArrivalEndTime(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("arrival_end_time")
    End Function

    Public Function PopulateIceInCooler(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("ice_in_cooler")
    End Function

    Public Function PopulateFilteredScreened(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("filtered_screened")
    End Function

    Public Function PopulateFieldQualityComment(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("field_quality_comment")
    End Function

    Public Function PopulateSamplingEquipment(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("sampling_equipment_multi")
    End Function

    ''' <summary>
    ''' General form of the single-column checks above; it returns False for a DBNull value and True
    ''' for anything else, including an empty string.
    ''' </summary>
    Public Function ColumnCheck(ByVal eddRow As DataRow, ByVal columnName As String) As Boolean
        Return Not eddRow.IsNull(columnName)
    End Function


#End Region


    Public Overloads Function HasTaskCode(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("task_code")
    End Function

    ''' <summary>
    ''' All four of task_code, facility_code, param_code and param_value must be non-null; any one
    ''' missing gives False.
    ''' </summary>
    Public Overloads Function HasTaskFacIdParValueParCode(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("task_code") AndAlso Not eddRow.IsNull("facility_code") AndAlso Not eddRow.IsNull("param_code") AndAlso Not eddRow.IsNull("param_value")
    End Function

    ''' <summary>
    ''' Needs sys_loc_code, parameter_code and parameter_value together. Note the column names
    ''' differ from HasTaskFacIdParValueParCode (parameter_ versus param_).
    ''' </summary>
    Public Overloads Function HasLocCodeParCodeParValue(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("sys_loc_code") AndAlso _
            Not eddRow.IsNull("parameter_code") AndAlso _
            Not eddRow.IsNull("parameter_value")
    End Function

    Public Function HasChainOfCustody(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("chain_of_custody")
    End Function

    Public Function HasSampleDeliveryGroup(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("sample_delivery_group")
    End Function

    ''' <summary>
    ''' When the row has no analytic_method, the value kept in the class field from an earlier row
    ''' is returned. For example, a row with "M1" followed by a row with null both yield "M1".
    ''' </summary>
    Public Function GetAnalyticMethod(ByVal eddrow As DataRow) As String
        If Not eddrow.IsNull("analytic_method") Then analytic_method = eddrow.Item("analytic_method").ToString()
        Return analytic_method
    End Function

    ''' <summary>
    ''' Defaults to "Y" when reportable_yn is null and otherwise passes the row's text through
    ''' unchanged. The result is also left in the setreportableyn field.
    ''' </summary>
    Public Function ReportableYN(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As String

        If eddRow.IsNull("reportable_yn") Then
            setreportableyn = "Y"
        Else
            setreportableyn = eddRow.Item("reportable_yn").ToString()
        End If

        Return setreportableyn

    End Function

    ''' <summary>
    ''' Carries forward the last non-null fraction in the same way GetAnalyticMethod carries
    ''' analytic_method.
    ''' </summary>
    Public Function GetFraction(ByVal eddrow As DataRow) As String
        If Not eddrow.IsNull("fraction") Then fraction = eddrow.Item("fraction").ToString()
        Return fraction
    End Function

    ''' <summary>
    ''' Carries forward the last non-null test_type in the same way GetAnalyticMethod carries
    ''' analytic_method.
    ''' </summary>
    Public Function GetTestType(ByVal eddrow As DataRow) As String
        If Not eddrow.IsNull("test_type") Then test_type = eddrow.Item("test_type").ToString()
        Return test_type
    End Function

    ''' <summary>
    ''' Ignores the row and returns whatever column_number currently holds in the class field.
    ''' </summary>
    Public Function GetColumnNumber(ByVal eddrow As DataRow) As String
        Return column_number
    End Function

    ''' <summary>
    ''' Returns DBNull for a missing file_date. Otherwise it rebuilds the DateTime without seconds
    ''' or fractions; for example, 10:42:37.5 becomes 10:42:00 on the same day.
    ''' </summary>
    Public Function GetFileDate(ByVal eddRow As DataRow) As Object
        If eddRow.IsNull("file_date") Then
            Return DBNull.Value
        End If
        Dim VBFileDate As DateTime = eddRow.Item("file_date")
        VBFileDate = New DateTime(VBFileDate.Year, VBFileDate.Month, VBFileDate.Day, VBFileDate.Hour, VBFileDate.Minute, 0) 'dbExchange truncates at minute, this fix prevents constraint violation on merge
        Return VBFileDate
    End Function

    ''' <summary>
    ''' An equipment row is wanted only when the EDD row names equipment_code and the handler's
    ''' generateEquipment flag is on.
    ''' </summary>
    Public Function CheckCreateEquipment(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("equipment_code") AndAlso Me.generateEquipment
    End Function

    ''' <summary>
    ''' Keeps a note_id supplied in the file and otherwise asks the package connection for a new id.
    ''' Rows without a note_id therefore each get a different id.
    ''' </summary>
    Public Function GetNoteId(ByVal eddRow As DataRow) As Integer
        If eddRow.IsNull("note_id") Then
            Return Me.Efd.package.Connection.NewId()
        Else
            Return eddRow.Item("note_id")
        End If
    End Function

    ''' <summary>
    ''' cocCreateEnum is compared case-insensitively; "coc_analysis" and "coc_only" both enable
    ''' chain-of-custody creation, while a null or empty setting gives False.
    ''' </summary>
    Public Function COCCreate(ByVal eddRow As DataRow) As Boolean
        If Not String.IsNullOrEmpty(Me.cocCreateEnum) Then
            Return Me.cocCreateEnum.ToLower.Equals("coc_analysis") OrElse Me.cocCreateEnum.ToLower.Equals("coc_only")
        End If
        Return False
    End Function

    ''' <summary>
    ''' Narrower than COCCreate: only "coc_analysis" turns on analysis creation, so "coc_only"
    ''' creates the chain of custody without analyses.
    ''' </summary>
    Public Function COCAnalysisCreate(ByVal eddRow As DataRow) As Boolean
        If Not String.IsNullOrEmpty(Me.cocCreateEnum) Then
            Return Me.cocCreateEnum.ToLower.Equals("coc_analysis")
        End If
        Return False
    End Function

    ''' <summary>
    ''' schemaCOCId selects the id style case-insensitively. Any value other than the two handled
    ''' ones yields an empty string rather than an id.
    ''' </summary>
    Public Function CreateCOCId() As String

        Select Case schemaCOCId.ToLower
            Case "datetime_sampler"
                Return CreateCOC_DateTime_Sampler()
            Case "datetime"
                Return CreateCOC_DateTime()
            Case Else
                Return String.Empty
        End Select

    End Function


    ''' <summary>
    ''' Uses the cocDate format when it is non-empty and otherwise the default "yyyyMMdd-HHmm". With
    ''' the default, a call at 14:05 gives a string ending in "-1405".
    ''' </summary>
    Private Function CreateCOC_DateTime() As String
        Dim dateFormat As String = "yyyyMMdd-HHmm"
        If Not Me.cocDate.Equals(String.Empty) Then
            dateFormat = Me.cocDate
        End If
        Return DateTime.Now.ToString(dateFormat)
    End Function

    ''' <summary>
    ''' Builds the same time stamp as CreateCOC_DateTime, then appends "-" and the sampler_1 value
    ''' of the first General_Info row that is not a comment row and has a sampler. With sampler
    ''' "S1", the result ends "-1405-S1". If there is no General_Info table or no such row, the bare
    ''' time stamp is returned.
    ''' </summary>
    Private Function CreateCOC_DateTime_Sampler() As String

        Dim dateFormat As String = "yyyyMMdd-HHmm"
        If Not Me.cocDate.Equals(String.Empty) Then
            dateFormat = Me.cocDate
        End If
        Dim returnValue = DateTime.Now.ToString(dateFormat)

        If Efd.Tables.Contains("General_Info") Then
            Dim generalInfoTable = TryCast(Me.Efd.Tables("General_Info"), EddTable)
            For Each row As DataRow In generalInfoTable.Rows
                If Not generalInfoTable.IsCommentRow(row) AndAlso Not row.IsNull("sampler_1") Then
                    returnValue &= "-" & row("sampler_1").ToString
                    Exit For
                End If
            Next
        End If


        Return returnValue

    End Function

    ''' <summary>
    ''' Handles the column-changing stage, so e.ProposedValue is the incoming value and the row
    ''' still holds the old one. Only redeveloped_date is handled here, because
    ''' UpdateLastDateWellDeveloped needs the proposed value.
    ''' </summary>
    Private Sub CheckWaterLevel_Custom_v1_Updating(ByVal sender As Object, ByVal e As System.Data.DataColumnChangeEventArgs)

        If Not Me.Efd.CustomHandler Is Nothing Then
            Select Case e.Column.ColumnName.ToLower
                Case "redeveloped_date"
                    UpdateLastDateWellDeveloped(e)
            End Select
        End If
    End Sub

    ''' <summary>
    ''' Handles the column-changed stage, after the new value is in the row. A change to
    ''' measured_depth_of_well drives two derived values: product thickness and accumulated
    ''' sediment.
    ''' </summary>
    Private Sub CheckWaterLevel_Custom_v1_Updated(ByVal sender As Object, ByVal e As System.Data.DataColumnChangeEventArgs)
        If Not Me.Efd.CustomHandler Is Nothing Then
            Select Case e.Column.ColumnName.ToLower
                Case "rest_period_start_date"
                    UpdateRestPeriod(e)
                Case "rest_period_required"
                    UpdateRestPeriodStartDate(e)
                Case "dnapl_depth"
                    UpdateProductThickness(e)
                Case "measured_depth_of_well"
                    UpdateProductThickness(e)
                    UpdateAccumulatedSedimentMeasurement(e)
            End Select
        End If

    End Sub

    ''' <summary>
    ''' Sets rest_period to the whole days between the start date and today's midnight. A start of
    ''' yesterday at 00:00 gives 1, a start of yesterday at 18:00 gives 0 (six hours), and a future
    ''' start gives a negative count. An unparseable start date leaves rest_period unchanged.
    ''' </summary>
    Private Sub UpdateRestPeriod(ByVal e As System.Data.DataColumnChangeEventArgs)
        If IsLoading OrElse Not IsEdge OrElse VB.IsDBNull(e.Row.Item("rest_period_start_date")) Then Return
        Dim startDate As DateTime
        If DateTime.TryParse(e.Row.Item("rest_period_start_date"), startDate) Then
            Dim timeDifference As TimeSpan = New TimeSpan(DateTime.Today.Ticks - startDate.Ticks)
            e.Row.Item("rest_period") = timeDifference.Days
        End If
    End Sub

    ''' <summary>
    ''' When rest_period_required becomes "y" (any case), the start date is set to today. The
    ''' assignment raises the table's column-changed event again, so where
    ''' CheckWaterLevel_Custom_v1_Updated handles that event, UpdateRestPeriod then sets rest_period
    ''' to 0.
    ''' </summary>
    Private Sub UpdateRestPeriodStartDate(ByVal e As System.Data.DataColumnChangeEventArgs)
        If IsLoading OrElse Not IsEdge OrElse Not e.Row.Item("rest_period_required").ToString.ToLower.Equals("y") Then Return
        e.Row.Item("rest_period_start_date") = DateTime.Today
    End Sub

    ''' <summary>
    ''' Runs only when the table has a last_well_developed column. An empty last_well_developed
    ''' takes the proposed redeveloped date. Otherwise it takes the row's current redeveloped_date,
    ''' which at this changing stage is the value from before the edit.
    ''' </summary>
    Private Sub UpdateLastDateWellDeveloped(ByVal e As System.Data.DataColumnChangeEventArgs)
        If IsLoading OrElse Not IsEdge OrElse Not e.Row.Table.Columns.Contains("last_well_developed") Then Return

        If e.Row.Item("last_well_developed") Is Nothing Or VB.IsDBNull(e.Row.Item("last_well_developed")) Then
            'if the last well developed value is null, set to the redovelop date
            e.Row.Item("last_well_developed") = e.ProposedValue
        Else
            ' do not update the last well developed date if tube has multiple well development events throughout the year
            e.Row.Item("last_well_developed") = e.Row.Item("redeveloped_date")
        End If
    End Sub

    ''' <summary>
    ''' Both depth columns must exist and hold values. If either fails to parse as a Double,
    ''' product_thickness is left unchanged. Example: measured_depth_of_well 25.0 and dnapl_depth
    ''' 22.5 give a product_thickness of 2.5.
    ''' </summary>
    Private Sub UpdateProductThickness(ByVal e As System.Data.DataColumnChangeEventArgs)
        If IsLoading OrElse Not IsEdge OrElse _
            Not e.Row.Table.Columns.Contains("dnapl_depth") OrElse _
            Not e.Row.Table.Columns.Contains("measured_depth_of_well") OrElse _
            e.Row.Item("dnapl_depth") Is Nothing OrElse VB.IsDBNull(e.Row.Item("dnapl_depth")) OrElse _
            e.Row.Item("measured_depth_of_well") Is Nothing OrElse VB.IsDBNull(e.Row.Item("measured_depth_of_well")) Then Return
        Dim dnaplDepth As Double, mDepthOfWell As Double
        If Double.TryParse(e.Row.Item("dnapl_depth").ToString, dnaplDepth) AndAlso _
            Double.TryParse(e.Row.Item("measured_depth_of_well").ToString, mDepthOfWell) Then
            e.Row.Item("product_thickness") = mDepthOfWell - dnaplDepth
        End If

    End Sub

    ''' <summary>
    ''' Looks up the row's location in Location_v1 and subtracts the measured depth from that
    ''' location's total_depth. Example: total_depth 30 and measured depth 27.5 give 2.5. No value
    ''' is written unless exactly one location row matches, so a missing or duplicated location
    ''' leaves acc_sediment_measure alone.
    ''' </summary>
    Private Sub UpdateAccumulatedSedimentMeasurement(ByVal e As System.Data.DataColumnChangeEventArgs)
        If IsLoading OrElse Not IsEdge OrElse _
            VB.IsDBNull(e.Row.Item("sys_loc_code")) OrElse _
            Not e.Row.Table.Columns.Contains("measured_depth_of_well") OrElse _
            e.Row.Item("measured_depth_of_well") Is Nothing OrElse _
            VB.IsDBNull(e.Row.Item("measured_depth_of_well")) Then Exit Sub
        ' Single quotes are doubled so that a code such as A'1 becomes the filter
        ' sys_loc_code='A''1' instead of breaking the expression.
        Dim locations As DataRow() = Location_v1.Select(String.Format("sys_loc_code='{0}'", e.Row.Item("sys_loc_code").ToString.Replace("'", "''")))

        Dim totalDepth As Double, measuredDepth As Double
        If locations.Count = 1 AndAlso _
            Double.TryParse(e.Row.Item("measured_depth_of_well").ToString, measuredDepth) AndAlso _
        Double.TryParse(locations(0).Item("total_depth").ToString, totalDepth) Then
            e.Row.Item("acc_sediment_measure") = totalDepth - measuredDepth
        End If


    End Sub

    ''' <summary>
    ''' The reverse direction of UpdateAccumulatedSedimentMeasurement: e.Row is a location row, and
    ''' every matching row in the DNAPL sampling table is recomputed from its total_depth. Rows
    ''' whose measured depth does not parse are skipped, and nothing is written if total_depth does
    ''' not parse.
    ''' </summary>
    Private Sub UpdateAccumulatedSedimentMeasurementFromLocation(ByVal e As System.Data.DataColumnChangeEventArgs)
        If IsLoading OrElse Not IsEdge OrElse _
            VB.IsDBNull(e.Row.Item("sys_loc_code")) OrElse _
            Not Efd.Tables.Contains(DNAPL_SAMPLING_NAME) Then Exit Sub

        Dim wlMethod As EddTable = CType(Efd.Tables(DNAPL_SAMPLING_NAME), EddTable)
        Dim locations As DataRow() = wlMethod.Select(String.Format("sys_loc_code='{0}'", e.Row.Item("sys_loc_code").ToString.Replace("'", "''")))
        Dim totalDepth As Double, measuredDepth As Double
        If locations.Length > 0 AndAlso Double.TryParse(e.Row.Item("total_depth").ToString, totalDepth) Then
            For Each row As DataRow In locations
                If Double.TryParse(row.Item("measured_depth_of_well").ToString, measuredDepth) Then
                    row.Item("acc_sediment_measure") = totalDepth - measuredDepth
                End If
            Next
        End If

    End Sub

    ''' <summary>
    ''' Both measurement_date and sys_loc_code must be present for a row to count as DNAPL data.
    ''' </summary>
    Public Function HasDNAPLData(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("measurement_date") AndAlso Not eddRow.IsNull("sys_loc_code")
    End Function

    ''' <summary>
    ''' Builds the chemical-name-to-method map from the other_analytic_method type in schema
    ''' includes whose location contains "-enum". Each enumeration value is split on "|", so
    ''' "ChemA|MethA" maps ChemA to MethA. Values that do not split into exactly two parts are
    ''' ignored, and for a repeated name the first mapping found is kept.
    ''' </summary>
    Private Sub SetupTypeMapping()

        mappingChemNameToMethod = New Dictionary(Of String, String)

        Dim include As XmlSchemaInclude
        For Each include In Efd.Schema.Includes()
            If Not include.SchemaLocation.ToLower.Contains("-enum") Then Continue For
            Dim item As XmlSchemaObject
            Dim enu As XmlSchemaSimpleType
            For Each item In include.Schema.Items
                enu = CType(item, XmlSchemaSimpleType)
                If enu.Name = "other_analytic_method" Then
                    Dim facet As XmlSchemaObject
                    For Each facet In CType(enu.Content, XmlSchemaSimpleTypeRestriction).Facets
                        If facet.GetType.Name = "XmlSchemaEnumerationFacet" Then
                            Dim vals As String() = CType(facet, XmlSchemaEnumerationFacet).Value.Trim.Split("|"c)
                            If vals.Length = 2 AndAlso Not mappingChemNameToMethod.ContainsKey(vals(0)) Then
                                mappingChemNameToMethod.Add(vals(0), vals(1))
                            End If
                        End If
                    Next
                End If
            Next
        Next

    End Sub

    ''' <summary>
    ''' The map is built on first use and then reused; lookups are case-sensitive. An unknown name
    ''' yields an empty string.
    ''' </summary>
    Private Function GetMethod(ByVal chemicalName As String) As String
        If mappingChemNameToMethod Is Nothing Then SetupTypeMapping()
        If mappingChemNameToMethod.ContainsKey(chemicalName) Then Return mappingChemNameToMethod(chemicalName)
        Return String.Empty
    End Function

    ''' <summary>
    ''' When method_other1 is empty, it is filled from name_other1 through GetMethod and written
    ''' back into the EDD row. Later readers of the row therefore see the derived method, or an
    ''' empty string when the name is not mapped.
    ''' </summary>
    Public Function GetMethodOther1(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As String
        If eddRow.IsNull("method_other1") OrElse String.IsNullOrEmpty(eddRow.Item("method_other1").ToString) Then
            eddRow.Item("method_other1") = GetMethod(eddRow.Item("name_other1").ToString)
        End If
        Return eddRow.Item("method_other1").ToString
    End Function

    ''' <summary>
    ''' Same as GetMethodOther1 for the fifth "other" parameter, using name_other5 and
    ''' method_other5.
    ''' </summary>
    Public Function GetMethodOther5(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As String
        If eddRow.IsNull("method_other5") OrElse String.IsNullOrEmpty(eddRow.Item("method_other5").ToString) Then
            eddRow.Item("method_other5") = GetMethod(eddRow.Item("name_other5").ToString)
        End If
        Return eddRow.Item("method_other5").ToString
    End Function

    ''' <summary>
    ''' Returns the original cell value only when its text passes IsNumeric. Text such as "&lt;5" or
    ''' "ND" becomes DBNull, so only numeric results reach the target column.
    ''' </summary>
    Public Function GetResultOther1Numeric(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As Object
        If Not eddRow.IsNull("result_other1") AndAlso IsNumeric(eddRow.Item("result_other1").ToString) Then
            Return eddRow.Item("result_other1")
        End If
        Return DBNull.Value
    End Function

    ''' <summary>
    ''' Same numeric filter as GetResultOther1Numeric, applied to result_other5.
    ''' </summary>
    Public Function GetResultOther5Numeric(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As Object
        If Not eddRow.IsNull("result_other5") AndAlso IsNumeric(eddRow.Item("result_other5").ToString) Then
            Return eddRow.Item("result_other5")
        End If
        Return DBNull.Value
    End Function

    ''' <summary>
    ''' Column-changed stage for water quality rows; only ph_meter_type is handled.
    ''' </summary>
    Private Sub WaterQuality_v1_Updated(ByVal sender As Object, ByVal e As System.Data.DataColumnChangeEventArgs)
        If IsLoading OrElse Not IsEdge OrElse Efd.CustomHandler Is Nothing Then Exit Sub
        Select Case e.Column.ColumnName.ToLower()
            Case "ph_meter_type"
                UpdateMeterTypes(e)
        End Select

    End Sub

    ''' <summary>
    ''' Column-changing stage; sample_date is handled here because UpdateCalibrationDates has to
    ''' compare against the sample date before it is replaced.
    ''' </summary>
    Private Sub WaterQuality_v1_Updating(ByVal sender As Object, ByVal e As System.Data.DataColumnChangeEventArgs)
        If IsLoading OrElse Not IsEdge OrElse Efd.CustomHandler Is Nothing Then Exit Sub
        Select Case e.Column.ColumnName.ToLower()
            Case "sample_date"
                UpdateCalibrationDates(e)
        End Select

    End Sub

    ''' <summary>
    ''' Uses the pH meter type as a default for the temperature, dissolved-oxygen and conductivity
    ''' meter types. Only columns that are still null are filled, so a meter type entered separately
    ''' is kept.
    ''' </summary>
    Private Sub UpdateMeterTypes(ByVal e As System.Data.DataColumnChangeEventArgs)
        If VB.IsDBNull(e.Row.Item("ph_meter_type")) Then Exit Sub
        If VB.IsDBNull(e.Row.Item("temp_meter_type")) Then
            e.Row.Item("temp_meter_type") = e.Row.Item("ph_meter_type")
        End If
        If VB.IsDBNull(e.Row.Item("d_o_meter_type")) Then
            e.Row.Item("d_o_meter_type") = e.Row.Item("ph_meter_type")
        End If
        If VB.IsDBNull(e.Row.Item("conduct_meter_type")) Then
            e.Row.Item("conduct_meter_type") = e.Row.Item("ph_meter_type")
        End If

    End Sub

    ''' <summary>
    ''' Moves each calibration date that is null or on the same day as the old sample date to the
    ''' new value. A calibration date on any other day is kept. Because this runs before the change
    ''' is committed, e.Row still holds the old sample_date. If that old value is null or
    ''' unparseable, sampleDate stays at DateTime.MinValue, so in practice only null calibration
    ''' dates get filled.
    ''' </summary>
    Private Sub UpdateCalibrationDates(ByVal e As System.Data.DataColumnChangeEventArgs)
        If e.ProposedValue Is Nothing OrElse e.ProposedValue Is DBNull.Value Then Return

        Dim sampleDate As DateTime, calibrationDate As DateTime

        If Not VB.IsDBNull(e.Row.Item("sample_date")) Then
            DateTime.TryParse(e.Row.Item("sample_date"), sampleDate)
        End If


        If VB.IsDBNull(e.Row.Item("flow_meter_calib")) OrElse _
            (DateTime.TryParse(e.Row.Item("flow_meter_calib"), calibrationDate) AndAlso _
            calibrationDate.Date.Equals(sampleDate.Date)) Then
            e.Row.Item("flow_meter_calib") = e.ProposedValue
        End If
        If VB.IsDBNull(e.Row.Item("ph_meter_calib")) OrElse _
            (DateTime.TryParse(e.Row.Item("ph_meter_calib"), calibrationDate) AndAlso _
            calibrationDate.Date.Equals(sampleDate.Date)) Then
            e.Row.Item("ph_meter_calib") = e.ProposedValue
        End If
        If VB.IsDBNull(e.Row.Item("temp_meter_calib")) OrElse _
            (DateTime.TryParse(e.Row.Item("temp_meter_calib"), calibrationDate) AndAlso _
            calibrationDate.Date.Equals(sampleDate.Date)) Then
            e.Row.Item("temp_meter_calib") = e.ProposedValue
        End If
        If VB.IsDBNull(e.Row.Item("d_o_meter_calib")) OrElse _
            (DateTime.TryParse(e.Row.Item("d_o_meter_calib"), calibrationDate) AndAlso _
            calibrationDate.Date.Equals(sampleDate.Date)) Then
            e.Row.Item("d_o_meter_calib") = e.ProposedValue
        End If
        If VB.IsDBNull(e.Row.Item("conduct_meter_calib")) OrElse _
            (DateTime.TryParse(e.Row.Item("conduct_meter_calib"), calibrationDate) AndAlso _
            calibrationDate.Date.Equals(sampleDate.Date)) Then
            e.Row.Item("conduct_meter_calib") = e.ProposedValue
        End If
        If VB.IsDBNull(e.Row.Item("chlorine_meter_calib")) OrElse _
            (DateTime.TryParse(e.Row.Item("chlorine_meter_calib"), calibrationDate) AndAlso _
            calibrationDate.Date.Equals(sampleDate.Date)) Then
            e.Row.Item("chlorine_meter_calib") = e.ProposedValue
        End If
        If VB.IsDBNull(e.Row.Item("turbidity_meter_calib")) OrElse _
            (DateTime.TryParse(e.Row.Item("turbidity_meter_calib"), calibrationDate) AndAlso _
            calibrationDate.Date.Equals(sampleDate.Date)) Then
            e.Row.Item("turbidity_meter_calib") = e.ProposedValue
        End If

    End Sub

    ''' <summary>
    ''' A calibration date is passed through only when the target row has an instrument_id column
    ''' with non-empty text. A DBNull id gives an empty string and therefore DBNull here. The
    ''' getters below apply the same rule to their own meter columns.
    ''' </summary>
    Public Function GetFlowMeterCalib(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As Object
        If targetRow.Table.Columns.Contains("instrument_id") AndAlso targetRow.Item("instrument_id").ToString.Length > 0 Then
            Return eddRow.Item("flow_meter_calib")
        End If
        Return DBNull.Value
    End Function

    Public Function GetPhMeterCalib(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As Object
        If targetRow.Table.Columns.Contains("instrument_id") AndAlso targetRow.Item("instrument_id").ToString.Length > 0 Then
            Return eddRow.Item("ph_meter_calib")
        End If
        Return DBNull.Value
    End Function

    Public Function GetTempMeterCalib(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As Object
        If targetRow.Table.Columns.Contains("instrument_id") AndAlso targetRow.Item("instrument_id").ToString.Length > 0 Then
            Return eddRow.Item("temp_meter_calib")
        End If
        Return DBNull.Value
    End Function

    Public Function GetDOMeterCalib(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As Object
        If targetRow.Table.Columns.Contains("instrument_id") AndAlso targetRow.Item("instrument_id").ToString.Length > 0 Then
            Return eddRow.Item("d_o_meter_calib")
        End If
        Return DBNull.Value
    End Function

    Public Function GetConductMeterCalib(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As Object
        If targetRow.Table.Columns.Contains("instrument_id") AndAlso targetRow.Item("instrument_id").ToString.Length > 0 Then
            Return eddRow.Item("conduct_meter_calib")
        End If
        Return DBNull.Value
    End Function

    Public Function GetTurbidityMeterCalib(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As Object
        If targetRow.Table.Columns.Contains("instrument_id") AndAlso targetRow.Item("instrument_id").ToString.Length > 0 Then
            Return eddRow.Item("turbidity_meter_calib")
        End If
        Return DBNull.Value
    End Function

    Public Function GetChlorineMeterCalib(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As Object
        If targetRow.Table.Columns.Contains("instrument_id") AndAlso targetRow.Item("instrument_id").ToString.Length > 0 Then
            Return eddRow.Item("chlorine_meter_calib")
        End If
        Return DBNull.Value
    End Function

    Public Function GetOther1MeterCalib(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As Object
        If targetRow.Table.Columns.Contains("instrument_id") AndAlso targetRow.Item("instrument_id").ToString.Length > 0 Then
            Return eddRow.Item("meter_calib_other1")
        End If
        Return DBNull.Value
    End Function

    Public Function GetOther5MeterCalib(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As Object
        If targetRow.Table.Columns.Contains("instrument_id") AndAlso targetRow.Item("instrument_id").ToString.Length > 0 Then
            Return eddRow.Item("meter_calib_other5")
        End If
        Return DBNull.Value
    End Function

    ''' <summary>
    ''' Each of these wrappers passes a fixed method code to GetWaterQualityTestID with the same EDD
    ''' and target rows and returns its integer test id unchanged.
    ''' </summary>
    Public Function GetWaterQualityVisualManualTestID(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As Integer
        Return GetWaterQualityTestID(eddRow, targetRow, "Visual/Manual")
    End Function

    Public Function GetWaterQualityI1586TestID(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As Integer
        Return GetWaterQualityTestID(eddRow, targetRow, "I1586")
    End Function

    Public Function GetWaterQuality2550TestID(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As Integer
        Return GetWaterQualityTestID(eddRow, targetRow, "2550")
    End Function

    Public Function GetWaterQuality4500OGTestID(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As Integer
        Return GetWaterQualityTestID(eddRow, targetRow, "4500-O-G")
    End Function

    Public Function GetWaterQuality2510TestID(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As Integer
        Return GetWaterQualityTestID(eddRow, targetRow, "2510")
    End Function

    Public Function GetWaterQuality3305TestID(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As Integer
        Return GetWaterQualityTestID(eddRow, targetRow, "330.5")
    End Function

    Public Function GetWaterQuality2320BTestID(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As Integer
        Return GetWaterQualityTestID(eddRow, targetRow, "2320-B")
    End Function

    Public Function GetWaterQuality2340TestID(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As Integer
        Return GetWaterQualityTestID(eddRow, targetRow, "2340")
    End Function

    Public Function GetWaterQuality9222DTestID(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As Integer
        Return GetWaterQualityTestID(eddRow, targetRow, "9222-D")
    End Function

    Public Function GetWaterQuality4500NH3TestID(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As Integer
        Return GetWaterQualityTestID(eddRow, targetRow, "4500-NH3(H)")
    End Function

    Public Function GetWaterQuality4500NO2TestID(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As Integer
        Return GetWaterQualityTestID(eddRow, targetRow, "4500-NO2(B)")
    End Function

    Public Function GetWaterQuality4500NO3TestID(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As Integer
        Return GetWaterQualityTestID(eddRow, targetRow, "4500-NO3(I)")
    End Function

    Public Function GetWaterQuality4500NORTestID(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As Integer
        Return GetWaterQualityTestID(eddRow, targetRow, "4500-NOR(C)")
    End Function

    Public Function GetWaterQuality4500PHTestID(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As Integer
        Return GetWaterQualityTestID(eddRow, targetRow, "4500-P-H")
    End Function

    Public Function GetWaterQuality4500PGTestID(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As Integer
        Return GetWaterQualityTestID(eddRow, targetRow, "4500-P-G")
    End Function

    Public Function GetWaterQuality2540CTestID(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As Integer
        Return GetWaterQualityTestID(eddRow, targetRow, "2540-C")
    End Function

    Public Function GetWaterQuality2540DTestID(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As Integer
        Return GetWaterQualityTestID(eddRow, targetRow, "2540-D")
    End Function

    Public Function GetWaterQuality4500CLTestID(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As Integer
        Return GetWaterQualityTestID(eddRow, targetRow, "4500-CL(E)")
    End Function

    Public Function GetWaterQuality4500SO4TestID(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As Integer
        Return GetWaterQualityTestID(eddRow, targetRow, "4500-SO4(G)")
    End Function

    Public Function GetWaterQualityD1889TestID(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As Integer
        Return GetWaterQualityTestID(eddRow, targetRow, "180.1")
    End Function


#End Region

End Class
