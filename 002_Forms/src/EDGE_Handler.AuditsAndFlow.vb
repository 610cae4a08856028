' Audits rows of field data tables as their columns change, and derives flow values.
' FieldSampleDataCheck, WaterLevelDataCheck and SoilGasDataCheck take column-change events, check
' that a row's key columns are filled, then call ValueExistCheck on dependent columns with a True
' or False flag chosen by the row's values. CalculateFlow turns a gauge reading into instant_flow
' using per-location curve coefficients, caching them in flowCoeff after the first read from the
' Recent_Flow table. FlowMeasure_ColumnChanged recomputes a row's interval_flow and then has
' CalculateFlowMeasure fold all interval rows of that sys_sample_code into one row of the Flow
' table. _waterLevelDataCheckReset is state shared across water level events.
#Region "Imports statements"

Imports SyreRa.EDP
Imports SyreRa.Common
Imports SyreRa.EDGE.GenericForms
Imports SyreRa.EDGE.Extra

#End Region

''' <summary>
''' Represents general utility methods for working with data within
''' a <see cref='EDPApplication.ActiveEdd'>loaded Edd</see>.  This
''' partial class is specifically implemented as an example in this 
''' project - the name, accessors, and members of this class file are 
''' <b>solely</b> at your discretion.
''' </summary>
Partial Public Class EDGE_Handler

    Inherits SyreRa.EDP.EddCustomHandler

#Region "Data Preprocessing"

#Region "Water Level Audit"

#Region "Field Sample Audit"

    ''' <summary>
    ''' Does nothing unless both sample_date and sample_type_code are filled. When one of those two
    ''' key columns changes, every dependent column is rechecked. When a single dependent column
    ''' changes, only that column is rechecked. The two branches give opposite flags to the same
    ''' columns. For example, sampling_method gets True for an NST type and False otherwise, and
    ''' fld_qualifier gets the reverse. A column edited while it is not listed in the active branch,
    ''' such as sampling_method under an NST type, gets no check.
    ''' </summary>
    Private Sub FieldSampleDataCheck(ByVal sender As Object, ByVal e As System.Data.DataColumnChangeEventArgs)

        ' If either key column is null, no call is made, so flags set by earlier events stay as
        ' they were.
        If (Not e.Row.IsNull("sample_date") AndAlso Not e.Row.IsNull("sample_type_code")) Then

            ' Matching ignores case under the current culture, so "nst", "NST1" and "Nst-x" all
            ' take this branch.
            If e.Row.Item("sample_type_code").ToString.StartsWith("NST", StringComparison.CurrentCultureIgnoreCase) Then
                ' The column name is lowercased so the cases match however the table spells its
                ' column names.
                Select Case e.Column.ColumnName.ToLower()
                    Case "sample_date", "sample_type_code"
                        ValueExistCheck(e.Row, "fld_qualifier", False)
                        ValueExistCheck(e.Row, "fld_qualifier_note", False)
                        ValueExistCheck(e.Row, "sent_to_lab_date", False)
                        ValueExistCheck(e.Row, "sampler", False)
                        ValueExistCheck(e.Row, "sampling_company_code", False)
                        ValueExistCheck(e.Row, "sampling_method", True)
                        ValueExistCheck(e.Row, "custom_field_2", True)
                        ValueExistCheck(e.Row, "custom_field_4", True)
                        ValueExistCheck(e.Row, "weather_condition_1", True)

                    Case "fld_qualifier"
                        ValueExistCheck(e.Row, "fld_qualifier", False)

                    Case "fld_qualifier_note"
                        ValueExistCheck(e.Row, "fld_qualifier_note", False)

                    Case "sent_to_lab_date"
                        ValueExistCheck(e.Row, "sent_to_lab_date", False)

                    Case "sampler"
                        ValueExistCheck(e.Row, "sampler", False)

                    Case "sampling_company_code"
                        ValueExistCheck(e.Row, "sampling_company_code", False)
                End Select
            Else
                Select Case e.Column.ColumnName.ToLower()
                    Case "sample_date", "sample_type_code"
                        ValueExistCheck(e.Row, "sampling_method", False)
                        ValueExistCheck(e.Row, "custom_field_2", False)
                        ValueExistCheck(e.Row, "custom_field_4", False)
                        ValueExistCheck(e.Row, "weather_condition_1", False)
                        ValueExistCheck(e.Row, "sent_to_lab_date", False)
                        ValueExistCheck(e.Row, "sampler", False)
                        ValueExistCheck(e.Row, "sampling_company_code", False)
                        ValueExistCheck(e.Row, "fld_qualifier", True)
                        ValueExistCheck(e.Row, "fld_qualifier_note", True)

                    Case "sampling_method"
                        ValueExistCheck(e.Row, "sampling_method", False)

                    Case "custom_field_2"
                        ValueExistCheck(e.Row, "custom_field_2", False)

                    Case "custom_field_4"
                        ValueExistCheck(e.Row, "custom_field_4", False)

                    Case "weather_condition_1"
                        ValueExistCheck(e.Row, "weather_condition_1", False)

                    Case "sent_to_lab_date"
                        ValueExistCheck(e.Row, "sent_to_lab_date", False)

                    Case "sampler"
                        ValueExistCheck(e.Row, "sampler", False)

                    Case "sampling_company_code"
                        ValueExistCheck(e.Row, "sampling_company_code", False)
                End Select
            End If
        End If
    End Sub

#End Region

#Region "Water Levels Audit"

    ''' <summary>
    ''' Handles all checks for the Water Levels data
    ''' </summary>
    Private Sub WaterLevelDataCheck(ByVal sender As Object, ByVal e As System.Data.DataColumnChangeEventArgs)

        'The SysLocCode, MeasurementDate, and DipOrElevation fields are needed to do any of the data audits
        If (Not e.Row.IsNull("sys_loc_code") AndAlso Not e.Row.IsNull("measurement_date") AndAlso Not e.Row.IsNull("dip_or_elevation") AndAlso e.Row.Item("dip_or_elevation").ToString.ToLower.Equals("dip")) Then

            ' Records that a qualifying row has been audited, so the ElseIf branch below can undo
            ' the flags once a row stops qualifying (for example, dip_or_elevation changed to
            ' "elevation"). This is a single field of the handler, not one per row.
            _waterLevelDataCheckReset = True

            If e.Column.ColumnName.ToLower.Equals("dip_or_elevation") OrElse e.Column.ColumnName.ToLower.Equals("fld_qualifier") OrElse e.Column.ColumnName.ToLower.Equals("measured_depth_of_well") Then
                ' The flag passed for measured_depth_of_well is whether fld_qualifier has text. A
                ' DBNull qualifier gives an empty string through ToString, so null and "" both
                ' pass False.
                ValueExistCheck(e.Row, "measured_depth_of_well", Not String.IsNullOrEmpty(e.Row.Item("fld_qualifier").ToString))
            End If

            ' DBNull.ToString returns an empty string, so a null depth and an empty depth both
            ' count as empty here.
            Dim waterLevelDepthEmpty As Boolean = (String.IsNullOrEmpty(e.Row.Item("water_level_depth").ToString))
            ' Only "y" in any case counts; "Yes" or "1" leave dnwlYes False.
            Dim dnwlYes As Boolean = e.Row.Item("dry_indicator_yn").ToString.ToLower.Equals("y")

            ' This branch handles no depth and not dry. The Else branch covers a depth being
            ' given, the row being marked dry, or both.
            If waterLevelDepthEmpty AndAlso Not dnwlYes Then
                Select Case e.Column.ColumnName.ToLower
                    Case "water_level_depth", "dry_indicator_yn", "dip_or_elevation"
                        ValueExistCheck(e.Row, "equipment_code", True)
                        ValueExistCheck(e.Row, "water_level_depth", True)

                        ' The qualifier columns are checked with False only when neither NAPL
                        ' depth is present. If either is present, the method leaves without
                        ' touching them. Nothing follows the Select, so Exit Sub here just ends
                        ' the event.
                        If (String.IsNullOrEmpty(e.Row.Item("lnapl_depth").ToString) AndAlso String.IsNullOrEmpty(e.Row.Item("dnapl_depth").ToString)) Then
                            ValueExistCheck(e.Row, "fld_qualifier", False)
                            ValueExistCheck(e.Row, "fld_qualifier_note", False)
                        Else
                            Exit Sub
                        End If

                    ' Editing a NAPL depth to a value switches both qualifier columns to True.
                    ' Clearing both NAPL depths makes no call here, so the qualifier flags keep
                    ' their previous state until another listed column changes.
                    Case "lnapl_depth", "dnapl_depth"
                        If (Not String.IsNullOrEmpty(e.Row.Item("lnapl_depth").ToString) OrElse Not String.IsNullOrEmpty(e.Row.Item("dnapl_depth").ToString)) Then
                            ValueExistCheck(e.Row, "fld_qualifier", True)
                            ValueExistCheck(e.Row, "fld_qualifier_note", True)
                        Else
                            Exit Sub
                        End If

                    Case "measurement_date"
                        If (String.IsNullOrEmpty(e.Row.Item("lnapl_depth").ToString) AndAlso String.IsNullOrEmpty(e.Row.Item("dnapl_depth").ToString)) Then
                            ValueExistCheck(e.Row, "fld_qualifier", False)
                            ValueExistCheck(e.Row, "fld_qualifier_note", False)
                        Else
                            Exit Sub
                        End If

                    Case "fld_qualifier"
                        If (String.IsNullOrEmpty(e.Row.Item("lnapl_depth").ToString) AndAlso String.IsNullOrEmpty(e.Row.Item("dnapl_depth").ToString)) Then
                            ValueExistCheck(e.Row, "fld_qualifier", False)
                        Else
                            Exit Sub
                        End If

                    Case "fld_qualifier_note"
                        If (String.IsNullOrEmpty(e.Row.Item("lnapl_depth").ToString) AndAlso String.IsNullOrEmpty(e.Row.Item("dnapl_depth").ToString)) Then
                            ValueExistCheck(e.Row, "fld_qualifier_note", False)
                        Else
                            Exit Sub
                        End If
                End Select
            Else
                ' Example: dry_indicator_yn "Y" with an empty water_level_depth lands here. The
                ' qualifiers and water_level_depth get True, and equipment_code gets False.
                ' Without the dry mark, water_level_depth gets False.
                Select Case e.Column.ColumnName.ToLower
                    Case "water_level_depth", "dry_indicator_yn", "dip_or_elevation"
                        ValueExistCheck(e.Row, "fld_qualifier", True)
                        ValueExistCheck(e.Row, "fld_qualifier_note", True)

                        ValueExistCheck(e.Row, "equipment_code", False)
                        If dnwlYes Then
                            ValueExistCheck(e.Row, "water_level_depth", True)
                        Else
                            ValueExistCheck(e.Row, "water_level_depth", False)
                        End If

                    Case "measurement_date"
                        ValueExistCheck(e.Row, "equipment_code", False)
                        If dnwlYes Then
                            ValueExistCheck(e.Row, "water_level_depth", True)
                        Else
                            ValueExistCheck(e.Row, "water_level_depth", False)
                        End If
                    Case "equipment_code"
                        ValueExistCheck(e.Row, "equipment_code", False)
                End Select
            End If
        ElseIf _waterLevelDataCheckReset Then
            ' Clears the flag first so the reset runs once. It then sets True on all five columns
            ' this audit can set to False, returning them to the state they have before any audit.
            _waterLevelDataCheckReset = False
            ValueExistCheck(e.Row, "measured_depth_of_well", True)
            ValueExistCheck(e.Row, "equipment_code", True)
            ValueExistCheck(e.Row, "water_level_depth", True)
            ValueExistCheck(e.Row, "fld_qualifier", True)
            ValueExistCheck(e.Row, "fld_qualifier_note", True)
        End If

    End Sub

#End Region

#End Region

#End Region

#Region "Soil Gas Audit"

    ''' <summary>
    ''' Requires sys_loc_code and survey_date. It branches on whether a reading is present. With a
    ''' reading, reading_unit, equipment_code and technician get False and the qualifiers get True.
    ''' Without a reading, the qualifiers and technician get False, and reading_unit and
    ''' equipment_code get True. When one of the other columns changes, only that column is
    ''' rechecked.
    ''' </summary>
    Private Sub SoilGasDataCheck(ByVal sender As Object, ByVal e As System.Data.DataColumnChangeEventArgs)

        'The SysLocCode, SurveryDate fields are needed to do any of the data audits
        If Not e.Row.IsNull("sys_loc_code") AndAlso Not e.Row.IsNull("survey_date") Then

            'Check to see if there is a Reading
            If Not e.Row.IsNull("reading") Then
                Select Case e.Column.ColumnName.ToLower()
                    Case "survey_date", "reading"
                        ValueExistCheck(e.Row, "reading_unit", False)
                        ValueExistCheck(e.Row, "equipment_code", False)
                        ValueExistCheck(e.Row, "technician", False)
                        ValueExistCheck(e.Row, "fld_qualifier", True)
                        ValueExistCheck(e.Row, "fld_qualifier_note", True)

                    Case "reading_unit"
                        ValueExistCheck(e.Row, "reading_unit", False)

                    Case "equipment_code"
                        ValueExistCheck(e.Row, "equipment_code", False)

                    Case "technician"
                        ValueExistCheck(e.Row, "technician", False)
                End Select
            Else
                Select Case e.Column.ColumnName.ToLower()
                    Case "survey_date", "reading"
                        ValueExistCheck(e.Row, "fld_qualifier", False)
                        ValueExistCheck(e.Row, "fld_qualifier_note", False)
                        ValueExistCheck(e.Row, "technician", False)

                        ValueExistCheck(e.Row, "reading_unit", True)
                        ValueExistCheck(e.Row, "equipment_code", True)

                    Case "fld_qualifier"
                        ValueExistCheck(e.Row, "fld_qualifier", False)

                    Case "fld_qualifier_note"
                        ValueExistCheck(e.Row, "fld_qualifier_note", False)

                    Case "technician"
                        ValueExistCheck(e.Row, "technician", False)
                End Select
            End If
        End If
    End Sub

#End Region

#Region "Flow"

    Private Sub AfterFlowLoad(ByVal table As SyreRa.EDP.EddTable)

    End Sub

    ''' <summary>
    ''' Only acts when flow_method contains "curve" in any case, gauge parses as a Double, and
    ''' sys_loc_code and gauge_unit are filled. With an intercept C, flow = A*(gauge-C)^B; for
    ''' example, A=2, C=1, B=1.5 and gauge=5 give 2*4^1.5 = 16. Without C, flow = 10^((log10 gauge -
    ''' log10 A)/B), which is (gauge/A)^(1/B); for example, gauge=8, A=2 and B=2 give 2. The unit is
    ''' gauge_unit followed by "3/s", so "ft" becomes "ft3/s". Results are rounded to three
    ''' decimals.
    ''' </summary>
    Private Sub CalculateFlow(ByVal row As DataRow)

        Dim gauge As Double

        If Not row.IsNull("sys_loc_code") AndAlso row("flow_method").ToString.ToLower.Contains("curve") AndAlso Not row.IsNull("gauge") AndAlso Double.TryParse(row("gauge"), gauge) AndAlso Not row.IsNull("gauge_unit") Then

            Dim syslocCode As String = row("sys_loc_code")
            ' A cached location reuses its coefficients without querying Recent_Flow again. The
            ' cached values are also copied onto the row so each row carries the coefficients it
            ' was computed with.
            If flowCoeff.ContainsKey(syslocCode) Then
                row("power_coefficient_a") = flowCoeff(syslocCode).A
                row("power_coefficient_b") = flowCoeff(syslocCode).B
                If flowCoeff(syslocCode).HasC Then
                    row("y_intercept_c") = flowCoeff(syslocCode).Intercept_C
                    Dim instant_flow As Double = flowCoeff(syslocCode).A * (gauge - flowCoeff(syslocCode).Intercept_C) ^ flowCoeff(syslocCode).B
                    row("instant_flow") = Math.Round(instant_flow, 3)
                    row("instant_flow_unit") = row("gauge_unit").ToString & "3/s"
                Else

                    Dim instant_flow As Double = 10 ^ ((Math.Log10(gauge) - Math.Log10(flowCoeff(syslocCode).A)) / flowCoeff(syslocCode).B)
                    row("instant_flow") = Math.Round(instant_flow, 3)
                    row("instant_flow_unit") = row("gauge_unit").ToString & "3/s"
                End If
            Else
                ' Apostrophes are doubled so a location code containing one does not break the
                ' filter expression. Only the first matching row is used below.
                Dim previousFlow() As DataRow = Efd.Tables("Recent_Flow").Select(String.Format("sys_loc_code = '{0}'", row("sys_loc_code").ToString.Replace("'", "''")))
                If previousFlow.Length > 0 Then
                    Dim coeffA As Double
                    Dim coeffB As Double
                    If Double.TryParse(previousFlow(0).Item("power_coefficient_a").ToString, coeffA) AndAlso Double.TryParse(previousFlow(0).Item("power_coefficient_b").ToString, coeffB) Then
                        row("power_coefficient_a") = coeffA
                        row("power_coefficient_b") = coeffB
                        Dim interceptC As Double
                        If Not previousFlow(0).IsNull("y_intercept_c") AndAlso Double.TryParse(previousFlow(0).Item("y_intercept_c").ToString, interceptC) Then
                            row("y_intercept_c") = interceptC
                            ' Adding is safe from duplicate keys here because this branch runs
                            ' only when ContainsKey returned False. Later rows for the same
                            ' location then take the cached path.
                            flowCoeff.Add(syslocCode, New Coefficients(coeffA, coeffB, interceptC))
                            Dim instant_flow As Double = coeffA * (gauge - interceptC) ^ coeffB
                            row("instant_flow") = Math.Round(instant_flow, 3)
                            row("instant_flow_unit") = row("gauge_unit").ToString & "3/s"
                        Else
                            flowCoeff.Add(syslocCode, New Coefficients(coeffA, coeffB))
                            Dim instant_flow As Double = 10 ^ ((Math.Log10(gauge) - Math.Log10(coeffA)) / coeffB)
                            row("instant_flow") = Math.Round(instant_flow, 3)
                            row("instant_flow_unit") = row("gauge_unit").ToString & "3/s"
                        End If
                    Else
                        ' The message is written into instant_flow itself, where the user sees it
                        ' in place of a number. Nothing is cached, so the next row for this
                        ' location tries Recent_Flow again.
                        row("instant_flow") = "Error reading coefficients in EDD."
                    End If
                Else
                    row("instant_flow") = "Coefficient A and Coefficient B not found in EDD."
                End If
            End If
        End If
    End Sub

    Private Sub AfterFlowMeasureLoad(ByVal table As SyreRa.EDP.EddTable)

    End Sub

    ''' <summary>
    ''' Each sample code is expected to match at least one row, because rows(0) is read at once. Per
    ''' code, the method fills interval_flow on each interval row for non-volumetric methods. It
    ''' sums velocities and flows, converting units where needed, and then updates the matching Flow
    ''' row or adds a new one. Two separate error tracks, one for velocity and one for flow, let one
    ''' result be written while the other is withheld.
    ''' </summary>
    Private Sub CalculateFlowMeasure(ByVal sampleCodes As List(Of String), ByVal flowMeasureTable As DataTable)

        Dim sampleCode As String
        Dim rows() As DataRow
        Dim flRow As DataRow
        Dim syslocCode As String
        Dim groupFlowMethod As String
        Dim velocityUnit As String
        Dim intervalFlowUnit As String
        Dim flowMethodError As Boolean
        Dim flowError As Boolean
        Dim velocityHasValue As Boolean
        Dim flowHasValue As Boolean

        Dim depthValue As Double
        Dim widthValue As Double
        Dim intervalDepth As Double
        Dim intervalVelocity As Double
        Dim intervalFlow As Double

        Dim velocitySum As Double
        Dim flowSum As Double

        Dim flowMethodErrorMessage As String
        Dim noFlowErrorMessage As String

        Dim unitConversionRow As DataRow
        'Loop through the updated sample codes
        For Each sampleCode In sampleCodes
            ' The flow method and units of the first row become the reference that every row of
            ' the group is compared against.
            rows = flowMeasureTable.Select(String.Format("sys_sample_code = '{0}'", sampleCode.Replace("'", "''")))
            velocitySum = 0.0
            flowSum = 0.0
            groupFlowMethod = rows(0)("flow_method").ToString
            velocityUnit = rows(0)("velocity_unit").ToString
            intervalFlowUnit = rows(0)("interval_flow_unit").ToString
            flowError = False
            flowMethodError = False
            flowHasValue = False
            velocityHasValue = False

            flowMethodErrorMessage = String.Empty
            noFlowErrorMessage = String.Empty

            'Loop through the rows for each sample to check to make sure the
            'flow methods are the same for all methods
            For Each row As DataRow In rows
                ' For non-volumetric methods, interval_flow = interval * velocity * depth; for
                ' example, 0.5 * 2 * 1.2 = 1.2. All three values must be non-null and parse as
                ' numbers.
                If Not groupFlowMethod.ToLower.Contains("volumetric") Then
                    If Not row.IsNull("interval") AndAlso Double.TryParse(row("interval").ToString, intervalDepth) And
                        Not row.IsNull("velocity") And Double.TryParse(row("velocity").ToString, intervalVelocity) AndAlso
                        Not row.IsNull("depth") And Double.TryParse(row("depth").ToString, depthValue) Then
                        row("interval_flow") = intervalDepth * intervalVelocity * depthValue

                        ' interval_unit must equal depth_unit, and velocity_unit must equal
                        ' interval_unit plus "/s", ignoring case. For example, "ft", "ft" and
                        ' "ft/s" give "ft3/s". A mismatch writes a text message instead. That
                        ' message then fails the unit comparison and conversion lookup below, so
                        ' the flow total is withheld.
                        If Not row.IsNull("interval_unit") AndAlso Not row.IsNull("velocity_unit") AndAlso Not row.IsNull("depth_unit") AndAlso
                            row("interval_unit").ToString.ToLower = row("depth_unit").ToString.ToLower AndAlso
                            row("interval_unit").ToString.ToLower & "/s" = row("velocity_unit").ToString.ToLower Then

                            row("interval_flow_unit") = row("interval_unit").ToString & "3/s"
                        Else
                            row("interval_flow_unit") = "Units do not match."
                        End If
                    Else
                        ' The message replaces interval_flow. Its TryParse below then fails, so
                        ' the flow total reports a not-numeric error.
                        row("interval_flow") = "Cannot calculate value because interval, velocity, or depth is missing."
                    End If
                End If

                ' The comparison is exact and case-sensitive. Once set, both error flags stay set
                ' for the remaining rows of this sample, so neither the velocity nor the flow
                ' total is produced. The mismatching row itself is not added, because the flags
                ' are set before the sums.
                If row("flow_method").ToString <> groupFlowMethod Then
                    flowMethodError = True
                    flowMethodErrorMessage = String.Format("Could not calculate velocity average because one or more flow methods are different: '{0}' vs '{1}'", row("flow_method").ToString, groupFlowMethod)
                    flowError = True
                    noFlowErrorMessage = String.Format("Could not calculate flow sum because one or more flow methods are different: '{0}' vs '{1}'", row("flow_method").ToString, groupFlowMethod)
                End If

                'Add the velocity measurements
                If Not flowMethodError Then
                    If Not row.IsNull("velocity") Then
                        If Double.TryParse(row("velocity").ToString, intervalVelocity) Then
                            If row("velocity_unit").ToString = velocityUnit Then
                                velocityHasValue = True
                                velocitySum += intervalVelocity
                            Else
                                ' Find looks up the conversion table by its two-part key (from
                                ' unit, to unit), and the value is multiplied by
                                ' conversion_factor. For example, a row in "cm/s" with a group
                                ' unit of "m/s" and a factor of 0.01 adds 0.5 for a velocity of
                                ' 50.
                                unitConversionRow = Efd.package.Tables("rt_unit_conversion_factor").Rows.Find(New Object() {row("velocity_unit").ToString, velocityUnit})
                                If unitConversionRow IsNot Nothing Then
                                    velocitySum += intervalVelocity * CDbl(unitConversionRow.Item("conversion_factor"))
                                    velocityHasValue = True
                                Else
                                    flowMethodError = True
                                    flowMethodErrorMessage = String.Format("Could not calculate velocity average because one or more units are different and cannot be converted: '{0}' to '{1}'", row("velocity_unit").ToString, velocityUnit)
                                End If
                            End If
                        Else
                            flowMethodError = True
                            flowMethodErrorMessage = String.Format("Could not calculate velocity average because one or more values is not numeric: '{0}'", row("velocity").ToString)
                        End If
                    Else
                        ' A missing velocity is an error for culvert groups, or once an earlier
                        ' row has supplied a velocity. For other methods, leading rows without
                        ' velocity are passed over.
                        If groupFlowMethod.ToLower.Contains("culvert") OrElse velocityHasValue Then
                            flowMethodError = True
                            flowMethodErrorMessage = "Could not calculate velocity average because one or more rows are missing velocity"
                        End If
                    End If
                End If

                'Add the flow measurements
                If Not flowError Then
                    ' Rows whose own method contains "curve" are left out of the flow total
                    ' entirely.
                    If Not row.IsNull("interval_flow") AndAlso Not row("flow_method").ToString.ToLower.Contains("curve") Then
                        If Double.TryParse(row("interval_flow").ToString, intervalFlow) Then
                            If row("interval_flow_unit").ToString = intervalFlowUnit Then
                                If groupFlowMethod.ToLower.Contains("volumetric") Then
                                    If Not row.IsNull("interval") AndAlso Double.TryParse(row("interval").ToString, intervalDepth) Then
                                        ' For volumetric groups, each interval_flow is divided by
                                        ' its interval before summing; for example, 10 over an
                                        ' interval of 5 adds 2.
                                        flowSum += intervalFlow / intervalDepth
                                        flowHasValue = True
                                    Else
                                        flowError = True
                                        noFlowErrorMessage = String.Format("Could not calculate flow because one or more interval values is null or not numeric: '{0}'", row("interval").ToString)
                                    End If
                                Else
                                    flowSum += intervalFlow
                                    flowHasValue = True
                                End If
                            Else
                                unitConversionRow = Efd.package.Tables("rt_unit_conversion_factor").Rows.Find(New Object() {row("interval_flow_unit").ToString, intervalFlowUnit})
                                If unitConversionRow IsNot Nothing Then
                                    flowSum += intervalFlow * CDbl(unitConversionRow.Item("conversion_factor"))
                                    flowHasValue = True
                                Else
                                    flowError = True
                                    noFlowErrorMessage = String.Format("Could not calculate flow total because one or more units are different and cannot be converted: '{0}' to '{1}'", row("interval_flow_unit").ToString, intervalFlowUnit)
                                End If
                            End If
                        Else
                            flowError = True
                            noFlowErrorMessage = String.Format("Could not calculate flow total because one or more values is not numeric: '{0}'", row("interval_flow").ToString)
                        End If
                    ElseIf Not row("flow_method").ToString.ToLower.Contains("curve") Then
                        ' A missing interval_flow is an error for non-culvert groups, or for
                        ' culvert groups once some flow has been summed.
                        If Not groupFlowMethod.ToLower.Contains("culvert") OrElse flowHasValue Then
                            flowError = True
                            noFlowErrorMessage = "Could not calculate flow total because one or more rows are missing interval_flow"
                        End If
                    End If
                End If
            Next

            'Get the previous Flow row matching the sampleCode and with the same flow method
            Dim flRows() As DataRow = CType(Flow, DataTable).Select(String.Format("sys_sample_code = '{0}' and (flow_method = '{1}' or flow_method is null or len('{1}')=0)", sampleCode.Replace("'", "''"), groupFlowMethod.Replace("'", "''")))

            ' The Select above matches this sample code where flow_method equals the group method
            ' or is null. When the group method is empty, len('')=0 is true, so any method
            ' matches. The first match that IsCommentRow rejects becomes flRow.
            flRow = Nothing

            For Each r As DataRow In flRows
                If Not IsCommentRow(r) Then
                    flRow = r
                    Exit For
                End If
            Next

            Dim velocityavg As Double
            ' Volumetric groups report the mean of the per-row rates over all rows. For example,
            ' rates 2, 3 and 4 sum to 9, and 9/3 = 3. Other methods report the plain sum. An empty
            ' group method falls back to the method on the first existing Flow row.
            If groupFlowMethod.ToLower.Contains("volumetric") OrElse (groupFlowMethod.Length = 0 AndAlso flRows.Length > 0 AndAlso flRows(0)("flow_method").ToString.ToLower.Contains("volumetric")) Then
                velocityavg = flowSum / rows.Length
            Else
                velocityavg = flowSum
            End If

            If flRow IsNot Nothing Then
                ' An existing Flow row is changed only if at least one of the two results came
                ' through without error. The existing row never receives error messages.
                If (Not flowError AndAlso flowHasValue) OrElse (Not flowMethodError AndAlso velocityHasValue) Then
                    Dim flRemark As String = flRow("remark").ToString
                    ' An existing flow_method is kept; only a null one is filled from the group.
                    If flRow.IsNull("flow_method") Then
                        flRow("flow_method") = groupFlowMethod
                    End If
                    If flowHasValue AndAlso Not flowError Then
                        flRow("instant_flow") = Math.Round(velocityavg, 3)
                        flRow("instant_flow_unit") = intervalFlowUnit
                        If flRemark.Length > 0 Then
                            flRemark = flRemark & "; " & "EDP populated instant_flow"
                        Else
                            flRemark = flRemark & "EDP populated instant_flow"
                        End If
                    End If
                    If velocityHasValue Then
                        ' Culvert flow treats the culvert as a circle of diameter width, filled to
                        ' depth. With r = width/2, theta = 2*Acos((r-depth)/r) and area =
                        ' r^2*(theta - sin theta)/2, flow is area times the mean velocity. For
                        ' example, width 2 and depth 1 give theta = pi and area ≈ 1.571, so a mean
                        ' velocity of 2 gives 3.142. Depth must lie between 0 and width, or Acos
                        ' returns NaN. This overwrites any instant_flow set just above.
                        If groupFlowMethod.ToLower.Contains("culvert") AndAlso Not flRow.IsNull("depth") AndAlso Not flRow.IsNull("width") AndAlso Double.TryParse(flRow.Item("depth"), depthValue) AndAlso Double.TryParse(flRow.Item("width"), widthValue) Then
                            Dim theta As Double = 2 * Math.Acos((widthValue / 2 - depthValue) / (widthValue / 2))
                            Dim culvertFlow As Double = Math.Round((widthValue / 2) ^ 2 * (theta - Math.Sin(theta)) / 2 * (velocitySum / rows.Length), 3)
                            flRow("instant_flow") = culvertFlow
                            flRow("instant_flow_unit") = flRow("depth_unit").ToString & "3/s"
                            If flRemark.Length > 0 Then
                                flRemark = flRemark & "; " & "EDP populated instant_flow"
                            Else
                                flRemark = flRemark & "EDP populated instant_flow"
                            End If
                        End If
                        ' The mean divides by the number of rows in the group, including rows
                        ' passed over for missing velocity. For example, velocities 1, 2 and 3
                        ' give 2.
                        flRow("velocity") = Math.Round(velocitySum / rows.Length, 3)
                        flRow("velocity_unit") = velocityUnit
                        If flRemark.Length > 0 Then
                            flRemark = flRemark & "; " & "EDP populated velocity"
                        Else
                            flRemark = flRemark & "EDP populated velocity"
                        End If
                    End If
                    flRow("remark") = flRemark
                End If
            Else
                ' No matching Flow row exists, so one is built from the first interval row's date,
                ' location and task. Unlike the update path, error messages are written into the
                ' value columns here.
                flRow = CType(Flow, DataTable).NewRow()
                flRow("measurement_start_date") = rows(0)("measurement_date")
                flRow("sys_loc_code") = rows(0)("sys_loc_code")
                flRow("sys_sample_code") = sampleCode
                flRow("task_code") = rows(0)("task_code")
                flRow("flow_method") = groupFlowMethod
                If flowHasValue Then
                    If Not flowError Then
                        flRow("instant_flow") = Math.Round(velocityavg, 3)
                        If groupFlowMethod.ToLower.Contains("volumetric") Then
                            ' For volumetric groups, the unit joins the flow unit and the interval
                            ' unit with "/", so "gal" and "min" give "gal/min".
                            flRow("instant_flow_unit") = intervalFlowUnit & "/" & rows(0)("interval_unit").ToString
                        Else
                            flRow("instant_flow_unit") = intervalFlowUnit
                        End If

                        flRow("remark") = "EDP populated instant_flow"
                    Else
                        flRow("instant_flow") = noFlowErrorMessage
                    End If
                End If
                If velocityHasValue Then
                    If Not flowMethodError Then
                        flRow("velocity") = Math.Round(velocitySum / rows.Length, 3)
                        flRow("velocity_unit") = velocityUnit
                        ' The remark may already hold the instant_flow note set above, so the
                        ' velocity note is appended after "; " instead of replacing it.
                        If flRow.IsNull("remark") Then
                            flRow("remark") = "EDP populated velocity"
                        Else
                            flRow("remark") = flRow("remark").ToString & "; " & "EDP populated velocity"
                        End If
                    Else
                        flRow("velocity") = flowMethodErrorMessage
                    End If
                End If

                ' Only new rows are added here; existing Flow rows were edited in place above.
                CType(Flow, DataTable).Rows.Add(flRow)
            End If
        Next

    End Sub

    ''' <summary>
    ''' A change to location or date regenerates the sample code. A change to interval, velocity or
    ''' depth recomputes that row's interval_flow and then re-aggregates only its sample. Writing
    ''' interval_flow and interval_flow_unit raises this event again, but those columns match no
    ''' case, so the handler does not recurse.
    ''' </summary>
    Public Sub FlowMeasure_ColumnChanged(ByVal sender As Object, ByVal e As System.Data.DataColumnChangeEventArgs)
        Select Case e.Column.ColumnName.ToLower
            Case "sys_loc_code", "measurement_date"
                GenerateSysSampleCode(e.Row)
            Case "interval", "velocity", "depth"
                UpdatedIntervalFlow(e.Row)

                If Not e.Row.IsNull("sys_sample_code") Then
                    Dim list As New List(Of String)()
                    list.Add(e.Row("sys_sample_code").ToString)
                    CalculateFlowMeasure(list, e.Row.Table)
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Uses Decimal arithmetic. If any of the three values is missing or not numeric, interval_flow
    ''' is left as it was. For non-volumetric groups, CalculateFlowMeasure then writes the product
    ''' again as a Double.
    ''' </summary>
    Private Sub UpdatedIntervalFlow(ByVal dataRow As DataRow)
        Dim interval As Decimal
        Dim velocity As Decimal
        Dim depth As Decimal
        If Not dataRow.IsNull("interval") AndAlso Not dataRow.IsNull("velocity") AndAlso Not dataRow.IsNull("depth") AndAlso _
            Decimal.TryParse(dataRow.Item("interval").ToString, interval) AndAlso Decimal.TryParse(dataRow.Item("velocity").ToString, velocity) AndAlso Decimal.TryParse(dataRow.Item("depth").ToString, depth) Then

            dataRow("interval_flow") = (interval * velocity) * depth
        End If
    End Sub

    ''' <summary>
    ''' The sys_sample_code case has no body, so the event currently changes nothing.
    ''' </summary>
    Private Sub FlowMeasure_ColumnChanging(ByVal sender As Object, ByVal e As System.Data.DataColumnChangeEventArgs)
        Select Case e.Column.ColumnName.ToLower
            Case "sys_sample_code"

        End Select
    End Sub

#Region "Discrete Flow Calcualtions"

#End Region

#End Region

End Class
