' Custom handler routines for an EDD import. They fall into three groups: value builders that
' derive target fields from an EDD row, gate predicates that decide whether a target table
' receives a row, and a routine that fills a pre-sampling EDD from planned-sample data. The value
' builders read the current EDD row and often look up companion rows in WellConstruction_v1,
' Location_v1, the package's dt_sample and dt_test tables, or the database through Connection.
' Several gates share one activity rule: a null edge_update_yn, or any value other than "n" in any
' case, counts as active. GetTestID keeps the last key and its id in testWasRetrieved and
' currentTestId, so consecutive rows with the same key skip the lookup.
Option Explicit On
Imports SyreRa.EDP
Imports SyreRa.EQUIS.Data.Efd
Imports SyreRa.Common.Data

Partial Public Class EDGE_Handler : Inherits EddCustomHandler


    ''' <summary>
    ''' Logic to get the INNER_DIAMETER field for import into [Well_Segment]
    ''' </summary>
    Public Function GetInnerDiameter(eddRow As DataRow)
        ' Riser diameter, used for every listed segment type except the protective cover. It stays
        ' 0 when there is no riser row or the stored value does not parse.
        Dim wellDiameter As Double = 0


        Dim screenDiameter As Double = 0
        Dim holeDiameter As Double = 0

        Dim eddWellRiserId As String = String.Empty


        Dim eddScreenId As String = String.Empty

        Dim wellriserIdValue As Double
        Dim wellRiserIdText As String


        With eddRow
            wellRiserIdText = .Item("inner_diameter").ToString


            ' An inner diameter given in the EDD row wins and is returned as its text. Only when
            ' it is empty are the construction and location tables consulted. With no As clause
            ' the function returns Object, so callers get either this string or a Double from the
            ' Select Case below.
            If wellRiserIdText.Length > 0 Then
                Return wellRiserIdText
            End If

            ' Finds the solid riser segment for this row's location in the EDD's well construction
            ' table. Single quotes in sys_loc_code are doubled so the filter expression stays
            ' valid, and only the first matching row is read.
            Dim wellRiserRow As DataRow() = WellConstruction_v1.Select(String.Format("segment_type like '" & segment_SOLID_WELL_RISER & "' and sys_loc_code='{0}'", .Item("sys_loc_code").ToString.Replace("'", "''")))

            If wellRiserRow.Length > 0 Then
                If (wellRiserRow(0).Item("inner_diameter") IsNot DBNull.Value) Then

                    ' TryParse leaves wellDiameter at 0 when the stored value is not numeric,
                    ' instead of raising an error.
                    If (Double.TryParse(wellRiserRow(0).Item("inner_diameter"), wellriserIdValue)) Then

                        wellDiameter = wellriserIdValue
                    End If
                End If
            End If

            ' Same lookup for the screen segment, parsed the same way into screenDiameter.
            Dim screenRow As DataRow() = WellConstruction_v1.Select(String.Format("segment_type like '" & segment_SCREEN & "' and sys_loc_code='{0}'", .Item("sys_loc_code").ToString.Replace("'", "''")))

            If screenRow.Length > 0 Then
                If (screenRow(0).Item("inner_diameter") IsNot DBNull.Value) Then

                    Dim screenIdValue As Double
                    If (Double.TryParse(screenRow(0).Item("inner_diameter"), screenIdValue)) Then

                        screenDiameter = screenIdValue
                    End If
                End If
            End If

            ' The location row supplies hole_diameter, which only the protective cover case
            ' returns.
            Dim S_locRow As DataRow() = Location_v1.Select(String.Format("sys_loc_code='{0}'", .Item("sys_loc_code").ToString.Replace("'", "''")))


            If S_locRow.Length > 0 Then
                If (S_locRow(0).Item("hole_diameter") IsNot DBNull.Value) Then
                    Dim hole_diameter As Double
                    If (Double.TryParse(S_locRow(0).Item("hole_diameter"), hole_diameter)) Then

                        holeDiameter = hole_diameter
                    End If
                End If


            End If
            Dim segmentType As String
            segmentType = .Item("segment_type").ToString
            ' Example: a riser inner diameter of 2 and a hole diameter of 8 give 2 for a SEAL row
            ' and 8 for a PROTECTIVE_COVER row. Segment types not listed fall to Case Else, which
            ' returns the EDD text already found empty above.
            Select Case segmentType
                Case segment_GROUTED_ANNULUS
                    Return wellDiameter
                Case segment_FILTER_PACK
                    Return wellDiameter
                Case segment_SEAL
                    Return wellDiameter
                Case segment_TOP_OF_CAP
                    Return wellDiameter
                Case segment_PROTECTIVE_COVER
                    Return holeDiameter
                Case segment_END_CAP
                    Return wellDiameter
                Case Else
                    Return .Item("inner_diameter").ToString
            End Select

        End With
    End Function

    ''' <summary>
    ''' Mirrors GetInnerDiameter for units, so that for each segment type a diameter and its unit
    ''' come from the same source.
    ''' </summary>
    Public Function GetUnitDiameter(eddRow As DataRow)

        Dim eddWellRiserUnit As String = String.Empty


        Dim eddDiameterUnit As String = String.Empty

        Dim eddDiameterUnitText As String


        With eddRow
            eddDiameterUnitText = .Item("diameter_unit").ToString

            ' As for the diameter, an EDD unit always wins. Otherwise the unit is taken from where
            ' the diameter comes from: the riser segment or the location's hole, by segment type.
            If eddDiameterUnitText.Length > 0 Then
                Return eddDiameterUnitText
            End If

            ' Riser unit from the first matching riser segment. eddWellRiserUnit stays empty when
            ' there is no row or the unit is null.
            Dim wellRiserRow As DataRow() = WellConstruction_v1.Select(String.Format("segment_type like '" & segment_SOLID_WELL_RISER & "' and sys_loc_code='{0}'", .Item("sys_loc_code").ToString.Replace("'", "''")))


            If wellRiserRow.Length > 0 Then
                If (wellRiserRow(0).Item("diameter_unit") IsNot DBNull.Value) Then
                    eddWellRiserUnit = wellRiserRow(0).Item("diameter_unit").ToString
                End If
            End If

            Dim segmentType As String
            segmentType = .Item("segment_type").ToString
            Select Case segmentType
                Case segment_GROUTED_ANNULUS
                    Return eddWellRiserUnit
                Case segment_FILTER_PACK
                    Return eddWellRiserUnit
                Case segment_SEAL
                    Return eddWellRiserUnit
                Case segment_TOP_OF_CAP
                    Return eddWellRiserUnit
                Case segment_PROTECTIVE_COVER
                    ' The cover takes the hole diameter, so it takes the hole's unit.
                    Dim locRow As DataRow() = Location_v1.Select(String.Format("sys_loc_code='{0}'", .Item("sys_loc_code").ToString.Replace("'", "''")))
                    ' ToString turns a null hole_diameter_unit into an empty string, and a missing
                    ' location row also yields an empty string.
                    If locRow.Length > 0 Then
                        Return locRow(0).Item("hole_diameter_unit").ToString
                    End If
                    Return String.Empty
                Case segment_END_CAP
                    Return eddWellRiserUnit
                Case Else
                    ' eddDiameterUnit is still empty here, so unlisted segment types get no unit,
                    ' matching the empty diameter text that GetInnerDiameter returns for them.
                    Return eddDiameterUnit
            End Select


        End With



    End Function
    ''' <summary>
    ''' Builds the code from location, sample date and start depth joined by underscores, with the
    ''' date written as twelve digits from year down to minute. Example: location MW1 and DepthFrom
    ''' 5 give MW1_, then the twelve digits, then _5.
    ''' </summary>
    Public Function CreateSysSampleCode(eddRow As DataRow, targetRow As DataRow) As Object
        Dim sampleDate As Date
        Dim result As String = String.Empty

        ' An empty or unparsable sample_date leaves the result empty rather than producing a
        ' partial code.
        If Not eddRow("sample_date").ToString.Length = 0 Then
            If Date.TryParse(eddRow("sample_date").ToString, sampleDate) Then
                result = String.Format("{0}_{1}_{2}", eddRow("sys_loc_code").ToString, sampleDate.ToString("yyyyMMddHHmm"), eddRow("DepthFrom").ToString)
            End If
        End If

        ' ConvertToUpper is a handler setting. Only an exact "Y" uppercases the code, and it
        ' uppercases the whole of it, including the location part.
        If ConvertToUpper = "Y" Then
            result = result.ToUpper
        End If


        Return result
    End Function
    ''' <summary>
    ''' obtains the quantity for the Cement tab.
    ''' </summary>
    ''' <remarks>quantity = 'Number of Bags' multiplied by 'Bag_Volume'.</remarks>
    Public Function GetQuantity(eddRow As DataRow, targetRow As DataRow)
        ' Stays 0 when either the bag count or the bag volume is empty; for example, 4 bags of 0.5
        ' give 2. CDbl raises an InvalidCastException for text that is not numeric.
        Dim quantity As Double
        If (eddRow("nb_of_bags").ToString.Length <> 0) AndAlso (eddRow("bag_vol").ToString.Length <> 0) Then
            quantity = CDbl(eddRow("nb_of_bags")) * CDbl(eddRow("bag_vol"))
        End If

        Return quantity
    End Function
    ''' <summary>
    ''' Resolves a sample id by sys_sample_code. It looks first in the dt_sample table of the
    ''' package that holds the target row, then in the database for the selected facility. It
    ''' returns DBNull when neither source has it, when there is no connection, or when the EDD code
    ''' is null.
    ''' </summary>
    Public Function GetPkgOrDbSampleId(eddRow As DataRow, targetRow As DataRow)
        Dim sysSampleCode As String = eddRow("sys_sample_code").ToString
        ' The package is searched first, and a match there is returned without any database query.
        Dim sampleDt = targetRow.Table.DataSet.Tables("dt_sample").Select("sys_sample_code = '" & sysSampleCode.Replace("'", "''") & "'")
        If (sampleDt.Length > 0) Then
            Return sampleDt(0).Item("sample_id")
        ElseIf (Connection Is Nothing) OrElse (eddRow.IsNull("sys_sample_code")) Then
            Return DBNull.Value
        Else
            Try
                Dim facilityId As String = Efd.package.Connection.SelectedFacility.Id
                ' facility_id goes in unquoted as {1} and the quote-doubled code as {0}. The first
                ' column of the first returned row is taken as the id.
                Dim selectSampleIdCmd As String = String.Format("select sample_id from dt_sample where facility_id = {1} and sys_sample_code = '{0}'", sysSampleCode.Replace("'", "''"), facilityId)
                Dim dsResult As New DataSet
                Connection.Fill(dsResult, "sampleId", selectSampleIdCmd)
                If (dsResult.Tables("sampleId").Rows.Count > 0) Then
                    Return dsResult.Tables("sampleId").Rows(0).Item(0)
                Else
                    Return DBNull.Value
                End If
            Catch ex As Exception
                Throw
            End Try
        End If
    End Function

    ''' <summary>
    ''' Finds the test_id of an existing test in the target dataset's dt_test that matches the row's
    ''' sample, method, analysis date, fraction and test type. Returns -1 when none matches.
    ''' </summary>
    Public Function GetTestID(eddRow As DataRow, targetRow As DataRow) As Integer
        Dim testKeyFields As EddCustomHandler.TestAlternateKey

        ' Set the test alternate key to be used to find the existing test record
        ' (if any) in the target database.
        testKeyFields.sample_id = MyBase.GetSampleId(eddRow, targetRow)

        ' FieldResults_v1 rows derive their key through the handler's helper methods; rows from
        ' other tables read the lab columns directly.
        If eddRow.Table.TableName = "FieldResults_v1" Then
            testKeyFields.analytic_method = GetAnalyticMethod(eddRow)
            testKeyFields.analysis_date = GetSmallDateTime(eddRow, "result_date")
            testKeyFields.fraction = GetFraction(eddRow)
            testKeyFields.test_type = GetTestType(eddRow)
        Else
            testKeyFields.analytic_method = eddRow("lab_anl_method_name").ToString
            testKeyFields.analysis_date = eddRow("analysis_date").ToString
            testKeyFields.fraction = eddRow("total_or_dissolved").ToString
            testKeyFields.test_type = eddRow("test_type").ToString
        End If
        ' testWasRetrieved and currentTestId cache the last key and its result, so a run of EDD
        ' rows for the same test does only one lookup.
        If testWasRetrieved.Equals(testKeyFields) Then Return currentTestId

        ' The cache key is updated before the lookup, so currentTestId must be set below on every
        ' path to keep the cache consistent.
        testWasRetrieved = testKeyFields
        Dim selectString As New System.Text.StringBuilder(255)
        selectString.Append("sample_id = '" & testKeyFields.sample_id & "' AND analytic_method = '" & testKeyFields.analytic_method.Replace("'", "''") & "' ")
        ' Date.MinValue marks an absent analysis date, and the date condition is then dropped. The
        ' # delimiters are the DataColumn expression syntax for dates. An empty fraction or test
        ' type is likewise left out of the filter.
        If (Not testKeyFields.analysis_date.Equals(Date.MinValue)) Then
            selectString.Append(" AND analysis_date = #" & testKeyFields.analysis_date.ToString("yyyy-MM-dd HH:mm:ss") & "# ")
        End If
        If (testKeyFields.fraction.Length > 0) Then selectString.Append(" AND fraction = '" & testKeyFields.fraction.Replace("'", "''") & "' ")
        If (testKeyFields.test_type.Length > 0) Then selectString.Append(" AND test_type = '" & testKeyFields.test_type.Replace("'", "''") & "' ")
        ' The filter is set on the table's DefaultView, which is shared, so it stays applied to
        ' dt_test's default view after this call returns.
        Dim dv As DataView = targetRow.Table.DataSet.Tables("dt_test").DefaultView
        dv.RowFilter = selectString.ToString
        If dv.Count > 0 Then
            currentTestId = dv(0).Item("test_id")
        Else
            ' -1 marks that no existing test matched.
            currentTestId = -1
        End If
        Return currentTestId

    End Function

    ''' <summary>
    ''' If the data_provider field in the EDD row is neither in the rt_company
    ''' table of the package nor in the rt_company table of the database,
    ''' then return True so that the record gets inserted.
    ''' </summary>
    Public Function CreateDataProvider(eddRow As DataRow) As Boolean
        ' A null data_provider never asks for an insert. The package table is searched first with
        ' Rows.Find, which needs a primary key on rt_company. A hit there returns False without a
        ' database query.
        If Not eddRow.IsNull("data_provider") Then
            Dim data_provider As String = eddRow("data_provider").ToString
            If Not Efd.package.Tables("rt_company").Rows.Find(data_provider) Is Nothing Then Return False
            ' True is returned only when the database query gives Nothing; any other result falls
            ' through to False.
            If Efd.package.Connection.ExecuteScalar(String.Format("select company_code from rt_company where company_code='{0}'", data_provider.Replace("'", "''"))) Is Nothing Then Return True
        End If
        Return False
    End Function


    Public Function Populate_dt_measure_datum(ByVal eddRow As DataRow) As Boolean
        ' True only when both datum fields are present, the row is active, and the handler-level
        ' datumUpdate setting is not "n" in any case.
        If Not eddRow.IsNull("datum_start_date") AndAlso _
           Not eddRow.IsNull("datum_value") AndAlso _
           (eddRow.IsNull("edge_update_yn") OrElse Not eddRow("edge_update_yn").ToString.ToLower.Equals("n")) AndAlso _
           Not datumUpdate.ToString.ToLower.Equals("n") Then
            Return True
        Else
            Return False
        End If
    End Function


    ''' <summary>
    ''' Determines whether we are importing any of the proctor table's data into the Static_prop table.
    ''' We should only import if we have proctor data.
    ''' </summary>
    ''' <param name="eddRow">current row being processed in EDD</param>
    Public Function Populate_dt_static_props(ByVal eddRow As DataRow) As Boolean

        ' Any one non-null column is enough, so a row carrying only geo_sample_code also returns
        ' True.
        If eddRow("geo_sample_code") IsNot DBNull.Value OrElse _
        eddRow("e") IsNot DBNull.Value OrElse _
        eddRow("e_max") IsNot DBNull.Value OrElse _
        eddRow("e_min") IsNot DBNull.Value OrElse _
        eddRow("n") IsNot DBNull.Value OrElse _
        eddRow("specific_gravity") IsNot DBNull.Value OrElse _
        eddRow("w") IsNot DBNull.Value OrElse _
        eddRow("opt_w") IsNot DBNull.Value OrElse _
        eddRow("s") IsNot DBNull.Value OrElse _
        eddRow("k") IsNot DBNull.Value OrElse _
        eddRow("k_unit") IsNot DBNull.Value OrElse _
        eddRow("unit_wt") IsNot DBNull.Value OrElse _
        eddRow("sat_unit_wt") IsNot DBNull.Value OrElse _
        eddRow("dry_unit_wt") IsNot DBNull.Value OrElse _
        eddRow("dry_unit_wt_max") IsNot DBNull.Value OrElse _
        eddRow("dry_unit_wt_min") IsNot DBNull.Value OrElse _
        eddRow("density_unit") IsNot DBNull.Value OrElse _
        eddRow("rel_density") IsNot DBNull.Value OrElse _
        eddRow("rel_compaction") IsNot DBNull.Value OrElse _
        eddRow("consistency") IsNot DBNull.Value OrElse _
        eddRow("organic_carbon") IsNot DBNull.Value OrElse _
        eddRow("organic_carbon_unit") IsNot DBNull.Value OrElse _
        eddRow("material_type") IsNot DBNull.Value OrElse _
        eddRow("geologic_unit_code") IsNot DBNull.Value Then
            Return True
        Else
            Return False
        End If

    End Function

    ''' <summary>
    ''' Determines whether we are importing any of the atterberg table's data into the atterberg table.
    ''' We should only import if we have atterberg data.
    ''' </summary>
    ''' <param name="eddRow">current row being processed in EDD</param>
    Public Function Populate_dt_atterberg(ByVal eddRow As DataRow) As Boolean

        ' As in Populate_dt_static_props, geo_sample_code alone is enough to return True.
        If eddRow("geo_sample_code") IsNot DBNull.Value OrElse _
        eddRow("liquid_limit") IsNot DBNull.Value OrElse _
        eddRow("plastic_limit") IsNot DBNull.Value OrElse _
        eddRow("shrinkage_limit") IsNot DBNull.Value OrElse _
        eddRow("flow_index") IsNot DBNull.Value OrElse _
        eddRow("plasticity_index") IsNot DBNull.Value OrElse _
        eddRow("activity") IsNot DBNull.Value Then
            Return True
        Else
            Return False
        End If

    End Function

    ''' <summary>
    ''' Even though the atterberg table has a sample_id (not sys_sample_code) field, 
    ''' the geo_sample_code should be put in for the target row's sys_sample_code.
    ''' Note: [Atterberg] table was changed in EDD Dictionary to relate it to [Sample].
    ''' </summary>
    Public Function GetLiquidLimit(eddRow As DataRow, targetRow As DataRow) As String

        ' Besides returning the liquid limit, this sets the target row's sample link. A sample_id
        ' column gets the connection's current sample id; otherwise sys_sample_code gets
        ' geo_sample_code. sample_id is checked first, so a table with both columns only gets
        ' sample_id.
        If targetRow.Table.Columns.Contains("sample_id") Then
            targetRow("sample_id") = Connection.CurrentId(SyreRa.Common.Data.Connection.Ids.sample)
        ElseIf targetRow.Table.Columns.Contains("sys_sample_code") Then
            targetRow("sys_sample_code") = eddRow("geo_sample_code")
        End If
        ' A null liquid limit becomes an empty string; otherwise the stored value is converted to
        ' String on return.
        If eddRow.IsNull("liquid_limit") Then Return String.Empty
        Return eddRow("liquid_limit")

    End Function

    Public Function activ(eddRow As DataRow) As Boolean


        ' Active unless edge_update_yn holds "n" in any case, and null counts as active. Example:
        ' "N" gives False, while "y" or null gives True.
        If (eddRow.IsNull("edge_update_yn") OrElse Not eddRow("edge_update_yn").ToString.ToLower.Equals("n")) Then
            Return True
        Else
            Return False
        End If


    End Function

    ''' <summary>
    ''' Since file names can be strings we make sure that when we remove a file
    ''' we don't actualy remove it but rather change the string.
    ''' </summary>
    ''' <param name="eddRow">the EDD row containing the data to be imported.</param>
    ''' <returns>returns the filaname for the current EDD row</returns>
    Function GetFileName(ByVal eddRow As DataRow) As String
        ' A null file_name yields an empty string.
        Dim returnFilename As String = String.Empty
        'Return found file name 
        If Not eddRow.IsNull("file_name") Then
            ' The check and the Replace both ignore case, and Replace removes every
            ' occurrence.
            If eddRow("file_name").ToString.ToLower.Contains(".remove") Then
                ' Example: "log.Remove.pdf" becomes "log.pdf".
                returnFilename = Replace(eddRow("file_name").ToString, ".remove", "", 1, -1, CompareMethod.Text)
            Else
                returnFilename = eddRow("file_name").ToString
            End If
        End If
        Return returnFilename

    End Function
    ''' <summary>
    ''' Determines whether we are importing any of the notes data into the [Note] table.
    ''' </summary>
    ''' <param name="eddRow">current row being processed in EDD</param>
    Public Function Populate_dt_note(ByVal eddRow As DataRow) As Boolean

        ' Same activity rule as activ; notes have no other condition.
        If (eddRow.IsNull("edge_update_yn") OrElse Not eddRow("edge_update_yn").ToString.ToLower.Equals("n")) Then
            Return True
        Else
            Return False
        End If

    End Function

    ''' <summary>
    ''' Need to check whether X_COORD and Y_COORD are null before trying to import.
    ''' </summary>
    ''' <param name="eddRow">current row being processed in EDD</param>
    Public Function Populate_dt_coordinate(ByVal eddRow As DataRow) As Boolean

        ' Inactive rows are rejected first, and an active row still needs both coordinates and a
        ' coordinate type.
        If eddRow.IsNull("edge_update_yn") OrElse Not eddRow("edge_update_yn").ToString.ToLower.Equals("n") Then
            If Not eddRow.IsNull("x_coord") AndAlso _
                Not eddRow.IsNull("y_coord") AndAlso _
                Not eddRow.IsNull("coord_type_code") Then
                Return True
            End If
        End If
        Return False

    End Function

    Public Function Populate_dt_coordinate_alternate(ByVal eddRow As DataRow) As Boolean

        ' AndAlso binds tighter than OrElse, so this reads as (x_coord and y_coord) or elev, then
        ' and coord_type_code. Example: only elev and coord_type_code gives True, while x_coord
        ' alone with coord_type_code gives False. Unlike Populate_dt_coordinate, edge_update_yn is
        ' not consulted.
        If (Not eddRow.IsNull("x_coord") AndAlso Not eddRow.IsNull("y_coord") OrElse Not eddRow.IsNull("elev")) AndAlso Not eddRow.IsNull("coord_type_code") Then
            Return True
        Else
            Return False
        End If

    End Function

    Public Function Populate_rt_company(ByVal eddRow As DataRow) As Boolean

        ' The presence of a subcontractor code alone decides; its value is not checked against
        ' existing companies here.
        If Not eddRow.IsNull("subcontractor_name_code") Then
            Return True
        Else
            Return False
        End If

    End Function

    Public Function Populate_construct_contractor(ByVal eddRow As DataRow) As Boolean

        ' Only the presence of construct_contractor is tested.
        If Not eddRow.IsNull("construct_contractor") Then
            Return True
        Else
            Return False
        End If

    End Function

    ''' <summary>
    ''' Only populate Location if Active.
    ''' </summary>
    ''' <param name="eddRow">current row being processed in EDD</param>
    Public Function Populate_dt_location(ByVal eddRow As DataRow) As Boolean

        ' Same activity rule as activ.
        If (eddRow.IsNull("edge_update_yn") OrElse Not eddRow("edge_update_yn").ToString.ToLower.Equals("n")) Then
            Return True
        Else
            Return False
        End If

    End Function

    Public Function Populate_lab_name_code(ByVal eddRow As DataRow) As Boolean

        ' The presence of lab_name_code alone decides.
        If Not eddRow.IsNull("lab_name_code") Then
            Return True
        Else
            Return False
        End If

    End Function

    ''' <summary>
    ''' If WELL_YN is Y and Active (if exists),
    ''' well_segment is imported.
    ''' </summary>
    ''' <param name="eddRow">current row being processed in EDD</param>
    Public Function Populate_dt_well_segment(ByVal eddRow As DataRow) As Boolean

        ' Is_Well_YN is compared after uppercasing, so "y" also counts. The row must also be
        ' active, have at least one screen depth, and have both segment_type and
        ' material_type_code. For example, a top-of-screen depth with a segment type but no
        ' material type returns False.
        If Not eddRow.IsNull("Is_Well_YN") AndAlso eddRow("Is_Well_YN").ToString.ToUpper.Equals("Y") Then
            If (eddRow.IsNull("edge_update_yn") OrElse Not eddRow("edge_update_yn").ToString.ToLower.Equals("n")) Then
                If ((Not eddRow.IsNull("depth_to_top_of_screen") OrElse Not eddRow.IsNull("depth_to_bottom_of_screen")) AndAlso _
                    (Not eddRow.IsNull("segment_type") AndAlso Not eddRow.IsNull("material_type_code"))) Then
                    Return True
                Else
                    Return False
                End If
            End If
        End If
        Return False


    End Function

    ''' <summary>
    ''' If WELL_YN is Y and Active (if exists),
    ''' well is imported.
    ''' </summary>
    ''' <param name="eddRow">current row being processed in EDD</param>
    Public Function Populate_dt_well(ByVal eddRow As DataRow) As Boolean

        'We have no longer put the LOC_TYPE field name anywhere in the
        'generated EDD formats.  However, if LOC_TYPE has be used in
        'a 3rd Party EDD and is set to 'WL', better to import the data, 
        'rather than not import.
        'Only import if Is_Well_YN is Y (if exists)
        If Not eddRow.IsNull("Is_Well_YN") AndAlso _
           eddRow("Is_Well_YN").ToString.ToUpper.Equals("Y") Then


            'Only import if depth_to_bedrock or top_casing_elev are not empty
            If (Not eddRow.IsNull("depth_to_bedrock") OrElse Not eddRow.IsNull("top_casing_elev")) Then

                'Only import if Active (if exists)
                If eddRow.IsNull("edge_update_yn") OrElse Not eddRow("edge_update_yn").ToString.ToLower.Equals("n") Then

                    Return True

                End If

            End If

        End If

        ' Any failed condition above falls through to False.
        Return False

    End Function

    Public Function Populate_at_spm_chain_of_custody(ByVal eddRow As DataRow) As Boolean

        ' Returns False only when spm_YN is Y in any case and both sys_sample_code and
        ' chain_of_custody are present. Every other row, including one with a null spm_YN, returns
        ' True.
        If Not eddRow.IsNull("spm_YN") AndAlso eddRow("spm_YN").ToString.ToUpper = "Y" AndAlso Not eddRow.IsNull("sys_sample_code") AndAlso Not eddRow.IsNull("chain_of_custody") Then
            Return False
        Else
            Return True
        End If

    End Function

    ''' <summary>
    ''' Fills the EDD format's tables from planned-sample data for one task of the connection's
    ''' facility, and returns the package name. FieldOrLab is matched case-insensitively against
    ''' "field" and "lab"; any other value fills only Facility_v1.
    ''' </summary>
    Public Overrides Function PopulatePreSamplingEdd(Efd As SyreRa.EDP.EddFormatDefinition, Pkg As SyreRa.EDP.EddPackage, TaskCode As String, FieldOrLab As String) As String
        ' This first query lists the task's planned samples. It is used as-is for FieldSample_v1
        ' or LabSample_v1, then overwritten with each branch's results query. The facility id goes
        ' in unquoted and the task code with quotes doubled, as in every query below.
        Dim SelectSampleCmd As String = String.Format("select s.sys_sample_code, s.parent_sample_code, s.sample_name, s.matrix_code as sample_matrix_code, s.sample_type_code, s.sample_source, s.sample_date, s.sys_loc_code, s.sampler, s.sampling_company_code, s.task_code, null as ""comment"" from dt_planned_sample s where s.facility_id = {0} and s.task_code = '{1}' ", Pkg.Connection.FacilityId, TaskCode.Replace("'", "''"))
        Dim tbl As SyreRa.EDP.EddTable

        Select Case FieldOrLab.ToLower
            Case "field"
                tbl = Efd.Tables("FieldSample_v1")
                ' Each Fill sits between InitializeLoad and FinalizeLoad on the same table; keep
                ' that pairing when adding tables.
                tbl.InitializeLoad()
                Pkg.Connection.Fill(Efd, tbl.TableName, SelectSampleCmd)
                tbl.FinalizeLoad()

                ' Field results come from planned tests joined through the method-analyte group.
                ' Only groups whose uppercased group_type contains FIELD are kept, and the planned
                ' sample date is used as result_date.
                SelectSampleCmd = "select s.facility_id, s.task_code, s.sys_loc_code, s.parent_sample_code, s.sys_sample_code, s.sample_date as result_date, s.matrix_code as sample_matrix_code, mag.cas_rn, a.chemical_name, s.sampling_company_code from dt_planned_sample s " & _
                            "inner join dt_planned_test pt on s.facility_id = pt.facility_id and s.sample_id = pt.sample_id " & _
                            "left outer join dt_sample_plan_contract_method spcm on pt.contract_method_id = spcm.contract_method_id " & _
                            "inner join rt_mth_anl_group_member mag on pt.mth_anl_group_code = mag.method_analyte_group_code " & _
                            "inner join rt_mth_anl_group gr on pt.mth_anl_group_code = gr.method_analyte_group_code " & _
                            "inner join rt_analyte a on mag.cas_rn = a.cas_rn " & _
                            "where s.facility_id = {0} " & _
                            "and s.task_code = '{1}' " & _
                            "and upper(gr.group_type) like '%FIELD%'" & _
                            "order by s.sys_loc_code, s.sys_sample_code"

                SelectSampleCmd = String.Format(SelectSampleCmd, Pkg.Connection.FacilityId, TaskCode.Replace("'", "''"))
                tbl = Efd.Tables("FieldResults_v1")
                tbl.InitializeLoad()
                Pkg.Connection.Fill(Efd, tbl.TableName, SelectSampleCmd)
                tbl.FinalizeLoad()

                tbl = Efd.Tables("Task_v1")
                tbl.InitializeLoad()
                Pkg.Connection.Fill(Efd, tbl.TableName, String.Format("select * from dt_task where facility_id = {0} and task_code = '{1}'", Pkg.Connection.FacilityId, TaskCode.Replace("'", "''")))
                tbl.FinalizeLoad()

                ' Because of the inner join to dt_well, only planned-sample locations that have a
                ' dt_well row are loaded. The facility's coord_type_code is added to each row.
                tbl = Efd.Tables("Location_v1")
                tbl.InitializeLoad()
                Pkg.Connection.Fill(Efd, tbl.TableName, String.Format("select distinct(l.sys_loc_code), l.*, f.coord_type_code, w.top_casing_elev " & _
                                                                      "from vw_location l inner join dt_well w on l.sys_loc_code = w.sys_loc_code " & _
                                                                      "inner join dt_facility f on l.facility_id = f.facility_id where l.sys_loc_code in " & _
                                                                      "(select ps.sys_loc_code from dt_planned_sample ps " & _
                                                                      "where ps.facility_id = {0} and ps.task_code = '{1}') " & _
                                                                      "order by l.sys_loc_code", Pkg.Connection.FacilityId, TaskCode.Replace("'", "''")))
                tbl.FinalizeLoad()

                ' Well_v1 gets just the location code and top_casing_elev for the same set of
                ' locations.
                tbl = Efd.Tables("Well_v1")
                tbl.InitializeLoad()
                Pkg.Connection.Fill(Efd, tbl.TableName, String.Format("select distinct(l.sys_loc_code), w.top_casing_elev " & _
                                                                      "from dt_location l inner join dt_well w on w.sys_loc_code = l.sys_loc_code " & _
                                                                      "where l.sys_loc_code in (select ps.sys_loc_code from dt_planned_sample ps " & _
                                                                      "where ps.facility_id = {0} and ps.task_code = '{1}') order by l.sys_loc_code", Pkg.Connection.FacilityId, TaskCode.Replace("'", "''")))
                tbl.FinalizeLoad()

                ' Lithology rows are selected by location code alone; only the subquery filters
                ' planned samples by facility and task.
                tbl = Efd.Tables("Lithology_v1")
                tbl.InitializeLoad()
                Pkg.Connection.Fill(Efd, tbl.TableName, String.Format("select * from dt_lithology where sys_loc_code in (select sys_loc_code from dt_planned_sample where facility_id = {0} and task_code = '{1}')", Pkg.Connection.FacilityId, TaskCode.Replace("'", "''")))
                tbl.FinalizeLoad()

            Case "lab"
                tbl = Efd.Tables("LabSample_v1")
                tbl.InitializeLoad()
                Pkg.Connection.Fill(Efd, tbl.TableName, SelectSampleCmd)
                tbl.FinalizeLoad()

                ' Lab results take the contract method's analytic method and contractor, set
                ' analysis_location to LB on every row, and use the planned sample date as
                ' analysis_date. The left outer join keeps tests that have no contract method,
                ' with nulls in those columns.
                SelectSampleCmd = "select s.sys_sample_code, spcm.analytic_method as lab_anl_method_name, s.sample_date as analysis_date, s.matrix_code as sample_matrix_code, 'LB' as analysis_location, spcm.preservative, mag.cas_rn, a.chemical_name, spcm.contractor_code as lab_name_code from dt_planned_sample s " & _
                        "inner join dt_planned_test pt on s.facility_id = pt.facility_id and s.sample_id = pt.sample_id " & _
                        "left outer join dt_sample_plan_contract_method spcm on pt.contract_method_id = spcm.contract_method_id " & _
                        "inner join rt_mth_anl_group_member mag on pt.mth_anl_group_code = mag.method_analyte_group_code " & _
                        "inner join rt_analyte a on mag.cas_rn = a.cas_rn " & _
                        "where s.facility_id = {0} " & _
                        "and s.task_code = '{1}' " & _
                        "order by s.sys_sample_code"
                SelectSampleCmd = String.Format(SelectSampleCmd, Pkg.Connection.FacilityId, TaskCode.Replace("'", "''"))
                tbl = Efd.Tables("TestResults_v1")
                tbl.InitializeLoad()
                Pkg.Connection.Fill(Efd, tbl.TableName, SelectSampleCmd)
                tbl.FinalizeLoad()
        End Select

        ' The facility row is loaded for both branches and for any other FieldOrLab value.
        tbl = Efd.Tables("Facility_v1")
        tbl.InitializeLoad()
        Pkg.Connection.Fill(Efd, tbl.TableName, String.Format("select facility_code, prp_agency, data_provider, facility_type, program_code, facility_name, address_1, address_2, " & _
                                                              "city, county, state, country, postal_code, coord_type_code, phone_number, alt_phone_number, fax_number, email_address, " & _
                                                              "remark, client, identifier, sys_region_code, project_manager, coord_unit, elev_unit " & _
                                                              "from dt_facility where facility_id = {0}", Pkg.Connection.FacilityId))
        tbl.FinalizeLoad()

        ' Example: task T1, branch field, facility code F1 and format name EDGE give
        ' T1_field.F1.EDGE. FieldOrLab keeps the caller's original case here.
        Return String.Format("{0}_{1}.{2}.{3}", TaskCode, FieldOrLab, Pkg.Connection.SelectedFacility.Code, Efd.Name)
    End Function

    ''' <summary>
    ''' Copies SIZE into whichever of SIZE or EQUIP_SIZE the target table has, preferring SIZE. It
    ''' returns remark, or an empty string when remark is null, as this mapping's own value.
    ''' </summary>
    Public Function dt_equipment_size(eddRow As DataRow, targetRow As DataRow) As String
        If targetRow.Table.Columns.Contains("SIZE") Then
            targetRow("SIZE") = eddRow("SIZE")
        ElseIf targetRow.Table.Columns.Contains("EQUIP_SIZE") Then
            targetRow("EQUIP_SIZE") = eddRow("SIZE")
        End If

        If eddRow.IsNull("remark") Then
            Return String.Empty
        Else
            Return eddRow("remark")
        End If

    End Function

    ''' <summary>
    ''' Returns the result text unchanged and, when the text parses as a number under the current
    ''' culture, also writes that number to result_numeric. Example: "12.5" sets result_numeric to
    ''' 12.5, while "&lt;0.1" leaves result_numeric untouched. A null field returns an empty string
    ''' and writes nothing.
    ''' </summary>
    Public Function GetResultValueField(ByVal eddRow As DataRow, ByVal targetRow As DataRow, ByVal resultField As String) As String
        If eddRow.IsNull(resultField) Then Return String.Empty
        Dim result As String = eddRow(resultField).ToString
        Dim numericResult As Double
        If Not result = String.Empty Then
            If (Double.TryParse(result, numericResult)) Then
                targetRow("result_numeric") = numericResult
            End If
        End If
        Return result

    End Function

    Public Function GetResultValue(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As String
        ' Fixed to the result_value column.
        Return GetResultValueField(eddRow, targetRow, "result_value")
    End Function

    ''' <summary>
    ''' combines the calibration_date and calibration_time
    ''' </summary>
    Public Function GetCalibrationDate(eddRow As DataRow) As Date
        ' The date part is reformatted as year-month-day and joined with the time text before
        ' parsing, so a calibration date with time "14:30" parses to that day at 14:30. A null
        ' date or an unparsable time raises an exception.
        Return Date.Parse(String.Format("{0} {1}", CDate(eddRow("Calibration_Date")).ToString("yyyy-MM-dd"), eddRow("Calibration_Time")))
    End Function

    ''' <summary>
    ''' Combines the sample_date and measurement_time from FieldDepthToWaterLevels_v1
    ''' into the date_measure field for dt_water_level_measure table
    ''' </summary>
    Public Function GetWaterLevelDate(eddRow As DataRow, targetRow As DataRow) As Date
        ' Same date and time combination as GetCalibrationDate, using sample_date and
        ' measurement_time.
        Return Date.Parse(String.Format("{0} {1}", CDate(eddRow("sample_date")).ToString("yyyy-MM-dd"), eddRow("measurement_time")))
    End Function

    ''' <summary>
    ''' A parsable value is rewritten with the "g" pattern, the current culture's short date and
    ''' short time, which drops seconds. Unparsable text is returned unchanged, and a null field
    ''' gives an empty string.
    ''' </summary>
    Public Function GetSmallDateTime(ByVal eddrow As DataRow, ByVal dateTimeField As String) As String
        Dim smallDate As String = String.Empty
        If IsDBNull(eddrow(dateTimeField)) = False Then
            smallDate = eddrow(dateTimeField)
            Dim dt As Date
            If Date.TryParse(smallDate, dt) Then
                smallDate = dt.ToString("g")
            End If
        End If
        Return smallDate
    End Function
    ''' <summary>
    ''' Combines the table_date and table_time from FieldDepthToWaterLevels_v1 if table_time exists
    ''' else take the normal date time value
    ''' into the date_measure field for dt_water_level_measure table
    ''' </summary>
    Public Function GetWaterLevelTableDate(ByVal eddRow As DataRow, targetRow As DataRow, ByVal dateTimeField As String) As String
        Dim tableDate As String = String.Empty
        ' With both a date and table_time, the combined Date is stored in a String. It therefore
        ' takes the default Date-to-String conversion rather than the "g" pattern of the next
        ' branch. Without table_time, the date alone is rewritten with "g" when it parses, and a
        ' null date gives an empty string.
        If IsDBNull(eddRow(dateTimeField)) = False AndAlso IsDBNull(eddRow("table_time")) = False Then
            tableDate = Date.Parse(String.Format("{0} {1}", CDate(eddRow(dateTimeField)).ToString("yyyy-MM-dd"), eddRow("table_time")))
        ElseIf Not IsDBNull(eddRow(dateTimeField)) Then
            tableDate = eddRow(dateTimeField)
            Dim dt As Date
            If (Date.TryParse(tableDate, dt)) Then
                tableDate = dt.ToString("g")
            End If
        End If
        Return tableDate
    End Function
    ''' <summary>
    ''' Uses the start_reading_date from FieldDepthToWaterLevels_v1
    ''' for the calc_start_date field for dt_water_level_purge table; if no start_reading_date then
    ''' combines the sample_date and measurement_time
    ''' </summary>
    Public Function GetWaterLevelpurgeDate(eddRow As DataRow)
        Dim startPurge As Date
        ' start_reading_date wins when present and parsable. Otherwise sample_date and
        ' measurement_time are combined as in GetWaterLevelDate, which throws if either is
        ' unusable.
        If Not eddRow.IsNull("start_reading_date") AndAlso Date.TryParse(eddRow("start_reading_date").ToString, startPurge) Then
            Return startPurge
        Else
            Return Date.Parse(String.Format("{0} {1}", CDate(eddRow("sample_date")).ToString("yyyy-MM-dd"), eddRow("measurement_time")))
        End If
    End Function
    Public Function GetSolinstDate(eddRow As DataRow, targetRow As DataRow) As Date
        ' Date and Time are joined, parsed, written with "g" and converted back, which drops
        ' seconds; for example, a time of 10:15:42 comes back as 10:15 on the same day.
        Return CDate(Date.Parse(String.Format("{0} {1}", eddRow("Date").ToString, eddRow("Time").ToString)).ToString("g"))
    End Function
    Public Function GetWeather(eddRow As DataRow) As String
        Dim weather As New System.Text.StringBuilder
        With eddRow
            ' Each pair maps an EDD column to the label written before its value, and the two
            ' weather conditions have no label. Example: weather_condition_1 Sunny and air_temp 20
            ' give "Sunny, Air Temp:20", with no space after the colon.
            For Each fld As KeyValuePair(Of String, String) In New Dictionary(Of String, String) From {{"weather_condition_1", ""}, {"weather_condition_2", ""}, {"air_temp", "Air Temp:"}, _
                                                                                                        {"wind_direction", "Wind Direction:"}, {"wind_speed", "Wind Speed:"}, {"precipitation", "Precipitation:"}, {"cloud_cover", "Cloud Cover:"}, _
                                                                                                        {"humidity", "Humidity:"}, {"pressure", "Pressure:"}}
                ' DBNull.ToString is empty, so null and empty fields are both skipped, and the
                ' separator is added only between written parts.
                If Not String.IsNullOrEmpty(.Item(fld.Key).ToString) Then
                    If weather.Length > 0 Then weather.Append(", ")
                    weather.Append(fld.Value + .Item(fld.Key).ToString)
                End If
            Next
        End With
        Return weather.ToString
    End Function
End Class
