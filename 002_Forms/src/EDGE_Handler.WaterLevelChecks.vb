' Validates and fills rows of water-level, LNAPL, sample and datum tables as their columns change,
' recording problems with AddError and RemoveError under EddErrors codes. CheckWaterLevel_v1
' switches on the changed column's name and runs the matching checks in a fixed order, so values
' such as the reference elevation are filled before calculations that read them. Most methods act
' only when IsEdge is set, and several also skip while IsLoading is set. They read lookup tables
' such as Location_v1, EDGE_Historical and tables held in Efd or Efd.package, and write derived
' values into the changed row or into Location_v1. Most checks clear their own error code when the
' condition no longer holds, so rerunning a check after an edit keeps the row's error state
' current.
Imports SyreRa.Common.Utilities
Imports SyreRa.EDP
Imports SyreRa.EDP.EddErrors
Imports SyreRa.EDP.EddCustomHandler
Imports SyreRa.EDGE.Extra.Utilities
Imports SyreRa.EDP.ExcelToEDP
Imports SyreRa.EDP.EddDataHandler


Partial Public Class EDGE_Handler
    Inherits EddCustomHandler
#Region "ERR -15 - 58"

    ''' <summary>
    ''' Flags a null sys_loc_code only for rows whose upper-cased sample_type_code equals
    ''' normalType. Every other row has SysLocCodeIsNull cleared from sys_loc_code, including rows
    ''' with no sample type.
    ''' </summary>
    Friend Sub ERR19(ByVal e As DataColumnChangeEventArgs)
        With e.Row
            If Not .Item("sample_type_code") Is DBNull.Value AndAlso _
                ToUpper(.Item("sample_type_code")) = normalType AndAlso _
                .Item("sys_loc_code") Is DBNull.Value Then
                'if sys_loc_code is null add an error
                AddError(e.Row, e.Row.Table.Columns("sys_loc_code"), EddErrors.SysLocCodeIsNull)
            Else
                RemoveError(e.Row, e.Row.Table.Columns("sys_loc_code"), EddErrors.SysLocCodeIsNull)
            End If
        End With
    End Sub

    ''' <summary>
    ''' Requires parent_sample_code only when a sample type is present and ParentSampleCodeRequired
    ''' returns True for it. A null sample type short-circuits before ParentSampleCodeRequired is
    ''' called, so the error is cleared.
    ''' </summary>
    Friend Sub ERR21(ByVal e As DataColumnChangeEventArgs)
        With e.Row
            If .Item("parent_sample_code") Is DBNull.Value AndAlso _
                Not .Item("sample_type_code") Is DBNull.Value AndAlso _
                ParentSampleCodeRequired(e.Row.Item("sample_type_code")) Then
                AddError(e.Row, e.Row.Table.Columns("parent_sample_code"), EddErrors.ParentSampleCodeIsNull)
            Else
                RemoveError(e.Row, e.Row.Table.Columns("parent_sample_code"), EddErrors.ParentSampleCodeIsNull)
            End If
        End With
    End Sub

    ''' <summary>
    ''' Filling any one of the five datum fields makes datum_start_date mandatory. For example, a
    ''' row with only datum_unit set and no start date gets MissingDatumInformation on
    ''' datum_start_date. A row with none of the five fields has the error cleared, whatever its
    ''' start date holds.
    ''' </summary>
    Friend Sub ERR27(ByVal e As DataColumnChangeEventArgs)
        With e.Row
            If Not .Item("datum_value") Is DBNull.Value OrElse _
                Not .Item("datum_unit") Is DBNull.Value OrElse _
                Not .Item("step_or_linear") Is DBNull.Value OrElse _
                Not .Item("datum_collection_method_code") Is DBNull.Value OrElse _
                Not .Item("datum_desc") Is DBNull.Value Then
                If .Item("datum_start_date") Is DBNull.Value Then
                    AddError(e.Row, .Table.Columns("datum_start_date"), EddErrors.MissingDatumInformation)
                Else
                    RemoveError(e.Row, .Table.Columns("datum_start_date"), EddErrors.MissingDatumInformation)
                End If
            Else
                RemoveError(e.Row, .Table.Columns("datum_start_date"), EddErrors.MissingDatumInformation)
            End If
        End With
    End Sub
#End Region


    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ''Common Events, ie used in more than one template
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''


    Private Sub CheckWaterLevel_v1(ByVal sender As Object, ByVal e As System.Data.DataColumnChangeEventArgs)
        ' Column names are compared in lower case, so "SYS_LOC_CODE" and "sys_loc_code" take the
        ' same branch. Columns without a Case, such as water_level_elev written by ERR03, trigger
        ' nothing here.
        Select Case e.Column.ColumnName.ToLower
            ' A new location refreshes everything keyed on sys_loc_code: reference elevation,
            ' LNAPL group code, historical range texts and warnings, the screen-depth check and
            ' well info. Each Get... method and its matching ...Check read the same
            ' EDGE_Historical rows independently.
            Case "sys_loc_code"
                EDGE_ERR06(e)
                RetrieveLNAPLCasRn(e)
                GetHistoricalWaterLevelCheck(e)
                HistoricalWaterLevelCheck(e)
                GetHistoricalLNAPLCheck(e)
                HistoricalLNAPLCheck(e)
                WaterLevelScreenDepthCheck(e)
                EDGE_GetWell_Info(e)
            Case "measurement_date"
                EDGE_ERR06(e)
            ' EDGE_ERR06 runs before ERR03, so an empty historical_reference_elev is first filled
            ' from the location's top_casing_elev and the elevation can be computed in the same
            ' change.
            Case "water_level_depth"
                EDGE_ERR06(e)
                ERR03(e)
                HistoricalWaterLevelCheck(e)
                WaterLevelScreenDepthCheck(e)
                EDGE_WL_Warning(e)
                GetLnaplThickness(e.Row, "water_level_depth", "lnapl_depth", "lnapl_thickness_readyonly")
            ' LnaplERR judges e.ProposedValue, while the thickness and historical checks read the
            ' value through e.Row.
            Case "lnapl_depth"
                HistoricalLNAPLCheck(e)
                GetLnaplThickness(e.Row, "water_level_depth", "lnapl_depth", "lnapl_thickness_readyonly")
                LnaplERR(e)
            ' Editing the reference elevation recomputes water_level_elev but does not rerun the
            ' screen-depth or historical checks.
            Case "historical_reference_elev"
                ERR03(e)
            ' A qualifier change reruns only EDGE_WL_Warning.
            Case "fld_qualifier"
                EDGE_WL_Warning(e)
        End Select
    End Sub

    ''' <summary>
    ''' Sets water_level_elev to historical_reference_elev minus water_level_depth; for example,
    ''' 100.50 and 12.25 give 88.25. Skipped while loading, when IsEdge is not set, or when
    ''' calculateWLElev is "N" in either case.
    ''' </summary>
    Private Sub ERR03(ByVal e As DataColumnChangeEventArgs)
        If Not IsLoading AndAlso IsEdge AndAlso calculateWLElev.ToUpper <> "N" Then
            With e.Row
                Dim topCasingElev As Decimal
                Dim waterLevelDepth As Decimal

                ' Both texts must be non-empty and parse as Decimal. Otherwise water_level_elev is
                ' left untouched rather than cleared, so an earlier computed value remains.
                If .Item("water_level_depth").ToString.Length > 0 AndAlso .Item("historical_reference_elev").ToString.Length > 0 AndAlso _
                    Decimal.TryParse(.Item("historical_reference_elev").ToString, topCasingElev) AndAlso Decimal.TryParse(.Item("water_level_depth").ToString, waterLevelDepth) Then
                    .Item("water_level_elev") = Decimal.Subtract(topCasingElev, waterLevelDepth)
                End If
            End With
        End If
    End Sub


#Region "EDGE_ERR06"
    ''' <summary>
    ''' Copies the location's top_casing_elev into an empty historical_reference_elev, using the
    ''' first Location_v1 row with the same sys_loc_code. An existing reference elevation is never
    ''' overwritten.
    ''' </summary>
    Private Sub EDGE_ERR06(ByVal e As DataColumnChangeEventArgs)
        ' Any exception, such as a missing column, is caught and ignored, leaving the row as it
        ' was.
        Try
            With e.Row
                Dim rows1() As DataRow

                ' With calculateWLElev set to "N" the reference elevation is never auto-filled,
                ' matching ERR03 which then computes nothing.
                If Me.IsEdge AndAlso .IsNull("historical_reference_elev") AndAlso calculateWLElev.ToUpper <> "N" Then
                    ' Doubling single quotes keeps a code such as MW'1 from ending the Select
                    ' filter literal early.
                    rows1 = CType(Me.Location_v1, System.Data.DataTable).Select(String.Format("sys_loc_code='{0}'", .Item("sys_loc_code").ToString.Replace("'", "''")))
                    If rows1.Length > 0 Then
                        ' A null top_casing_elev assigns DBNull, so the column simply stays empty.
                        .Item("historical_reference_elev") = rows1(0).Item("top_casing_elev")
                    End If
                End If
            End With
        Catch ex As Exception

        End Try
    End Sub
#End Region

    ''' <summary>
    ''' Rewrites measurement_time through ConvertToTime when the stored text is longer than three
    ''' characters; shorter text such as "930" is left as typed. Does nothing when IsEdge is not set
    ''' or while loading, and a conversion exception leaves the original text.
    ''' </summary>
    Private Sub EDGE_GetTime(ByVal e As DataColumnChangeEventArgs)
        If Not IsEdge Or IsLoading Then Exit Sub
        Try
            With e.Row
                Dim value As String = String.Empty
                If IsEdge AndAlso Not .IsNull("measurement_time") AndAlso .Item("measurement_time").ToString().Length > 3 Then
                    value = .Item("measurement_time").ToString()
                    .Item("measurement_time") = ConvertToTime(value).ToString()
                End If
            End With
        Catch ex As Exception
        End Try
    End Sub

    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ''Set default Field_Sample values
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Private Sub EDGE_FieldSampleDefault(ByVal e As DataColumnChangeEventArgs)
        ' Fills a null depth_unit from facility_readonly's default_length_unit. Rows whose first
        ' character equals the first element of Efd.CommentIndicator are skipped, and the last
        ' remaining row wins. A null unit in that row yields an empty string, and the empty string
        ' is also written when no row qualifies.
        With e.Row
            If IsEdge Then
                Dim facilityCode As String = String.Empty
                Dim projectCode As String = String.Empty
                Dim siteCode As String = String.Empty
                Dim depthUnit As String = String.Empty
                Dim datumCode As String = String.Empty

                If Efd.Tables.Contains("facility_readonly") Then
                    Dim rows() As DataRow = Efd.Tables("facility_readonly").Select()
                    For Each row As DataRow In rows
                        ' Mid with start 1 and length 1 takes the first character of the row's
                        ' first column.
                        If Mid(row.Item(0).ToString, 1, 1) <> Efd.CommentIndicator(0) Then
                            depthUnit = row.Item("default_length_unit").ToString
                        End If
                    Next
                    If .IsNull("depth_unit") Then .Item("depth_unit") = depthUnit
                End If
            End If
        End With
    End Sub

    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ''Set Drill Event to INITIAL
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Private Sub EDGE_PopulateDrillEvent(ByVal e As DataColumnChangeEventArgs)
        ' Only a null drill_event is set to "INITIAL"; an existing value, even an empty string, is
        ' kept.
        Dim drillEvent As String = "INITIAL"
        With e.Row
            If .IsNull("drill_event") Then
                .Item("drill_event") = drillEvent
            End If
        End With
    End Sub

    ''' <summary>
    ''' Copies details from the Task_v1 row matching task_code onto the Location_v1 row matching
    ''' sys_loc_code. parent_task_code goes to project, contact goes to project_contact, and
    ''' project_desc is copied as is. When no task matches or a task field is null, the location
    ''' fields are overwritten with empty strings rather than left alone.
    ''' </summary>
    Private Sub EDGE_PopulateProject(ByVal e As DataColumnChangeEventArgs)
        Dim taskCode As String = String.Empty
        Dim siteCode As String = String.Empty
        Dim parent_task_code As String = String.Empty
        Dim project_desc As String = String.Empty
        Dim poc As String = String.Empty
        With e.Row
            If Not .IsNull("task_code") Then
                taskCode = .Item("task_code").ToString()
            End If
            If Not .IsNull("sys_loc_code") Then
                siteCode = .Item("sys_loc_code").ToString()
            End If

            Dim tasks() As DataRow
            If Efd.Tables.Contains("Task_v1") Then
                tasks = CType(Efd.Tables("Task_v1"), System.Data.DataTable).Select(String.Format("task_code ='{0}' ", taskCode.Replace("'", "''")))
                If tasks.Length > 0 Then
                    ' Only the first matching task is used.
                    If Not tasks(0).IsNull("parent_task_code") Then parent_task_code = tasks(0).Item("parent_task_code")
                    If Not tasks(0).IsNull("contact") Then poc = tasks(0).Item("contact")
                    If Not tasks(0).IsNull("project_desc") Then project_desc = tasks(0).Item("project_desc")
                End If
            End If

            Dim Locations() As DataRow
            ' Unlike Task_v1, Location_v1 is not checked with Contains first, so a missing table
            ' ends the method with an exception.
            Locations = CType(Efd.Tables("Location_v1"), System.Data.DataTable).Select(String.Format("sys_loc_code ='{0}' ", siteCode.Replace("'", "''")))
            If Locations.Length > 0 Then
                Locations(0).Item("project") = parent_task_code
                Locations(0).Item("project_contact") = poc
                Locations(0).Item("project_desc") = project_desc
            End If
        End With
    End Sub

    ''' <summary>
    ''' Reads unit defaults and use_facility_code from the non-comment rows of facility_readonly; a
    ''' later row overrides an earlier one only where it holds a non-null value. Each null unit
    ''' column is then filled: depth_unit from the length unit, diameter_unit and tubing_diam_unit
    ''' from the diameter unit, and purge_vol_unit and vol_unit from the volume unit. Empty defaults
    ''' are never written.
    ''' </summary>
    Private Sub EDGE_Updatevolpurgecalc(ByVal e As DataColumnChangeEventArgs)
        With e.Row
            If IsEdge Then
                Dim facilityCode As String = String.Empty
                Dim defaultFacilityCode As String = String.Empty
                Dim diamUnit As String = String.Empty
                Dim depthUnit As String = String.Empty
                Dim purgeVolUnit As String = String.Empty

                If Efd.Tables.Contains("facility_readonly") Then
                    Dim rows() As DataRow = Efd.Tables("facility_readonly").Select()
                    For Each row As DataRow In rows
                        If Mid(row.Item(0).ToString, 1, 1) <> Efd.CommentIndicator(0) Then
                            If Not row.IsNull("use_facility_code") Then facilityCode = row.Item("use_facility_code").ToString
                            If Not row.IsNull("default_diam_unit") Then diamUnit = row.Item("default_diam_unit").ToString
                            If Not row.IsNull("default_length_unit") Then depthUnit = row.Item("default_length_unit").ToString
                            If Not row.IsNull("default_vol_unit") Then purgeVolUnit = row.Item("default_vol_unit").ToString
                        End If
                    Next
                    ' UseFacilityCode is handler state shared beyond this row; it changes only
                    ' when a non-empty facility code was found, otherwise its previous value
                    ' stays.
                    If facilityCode.Length > 0 Then UseFacilityCode = facilityCode
                    If .IsNull("depth_unit") AndAlso Not String.IsNullOrEmpty(depthUnit) Then .Item("depth_unit") = depthUnit
                    If .IsNull("diameter_unit") AndAlso Not String.IsNullOrEmpty(diamUnit) Then .Item("diameter_unit") = diamUnit
                    If .IsNull("purge_vol_unit") AndAlso Not String.IsNullOrEmpty(purgeVolUnit) Then .Item("purge_vol_unit") = purgeVolUnit
                    If .IsNull("vol_unit") AndAlso Not String.IsNullOrEmpty(purgeVolUnit) Then .Item("vol_unit") = purgeVolUnit
                    If .IsNull("tubing_diam_unit") AndAlso Not String.IsNullOrEmpty(diamUnit) Then .Item("tubing_diam_unit") = diamUnit
                End If
            End If
        End With
    End Sub

    'PSM-Native - EDGE-010
    Private Sub WaterLevelScreenDepthCheck(ByVal e As DataColumnChangeEventArgs)
        ' Adds WaterLevelAboveGroundSurface to water_level_depth when the depth exceeds the
        ' absolute bottom-of-screen depth plus the datum's offset above surf_elev. Without a
        ' datum, top_casing_elev takes the datum's place. Here valid being True means the row
        ' fails the check.
        If Me.IsEdge AndAlso Not Me.EDGE_Historical Is Nothing Then
            ' These Static locals are initialised once and only hold column names, so they carry
            ' no row state.
            Static surfElevCol As String = "surf_elev"
            Static datumValueCol As String = "datum_value"
            Static topCasingElevCol As String = "top_casing_elev"
            Static depthToBottomOfScreenCol As String = "depth_to_bottom_of_screen"
            Static waterLevelDepthCol As String = "water_level_depth"
            Static sysLocCodeCol As String = "sys_loc_code"
            Dim waterLevelDepth As Double
            Dim surfElev As Double
            Dim depthToBottomOfScreen As Double
            Dim datumValue As Double
            Dim topCasingElev As Double
            Dim valid As Boolean = False
            If Not Me.Location_v1 Is Nothing Then
                ' Both sys_loc_code and water_level_depth must be present; if either is null,
                ' valid stays False and the error is cleared.
                If Not e.Row.IsNull(sysLocCodeCol) AndAlso Not e.Row.IsNull(waterLevelDepthCol) Then

                    'set the water level depth
                    If Double.TryParse(e.Row.Item(waterLevelDepthCol), waterLevelDepth) Then
                        'look up the site data
                        Dim locationRows() As DataRow = Me.Location_v1.Select(String.Format("{0}='{1}'", sysLocCodeCol, e.Row.Item(sysLocCodeCol).ToString.Replace("'", "''")))
                        'grab the location data if it exists
                        If locationRows.Length > 0 Then
                            ' The screen bottom and surf_elev must both be present and numeric. A
                            ' datum_value that is null or unparseable falls through to the
                            ' top_casing_elev branch.
                            If Not locationRows(0).IsNull(depthToBottomOfScreenCol) AndAlso Double.TryParse(locationRows(0).Item(depthToBottomOfScreenCol), depthToBottomOfScreen) AndAlso _
                                Not locationRows(0).IsNull(surfElevCol) AndAlso Double.TryParse(locationRows(0).Item(surfElevCol), surfElev) Then

                                'if datum_value is not null
                                If Not locationRows(0).IsNull(datumValueCol) AndAlso Double.TryParse(locationRows(0).Item(datumValueCol), datumValue) Then
                                    'if datum_value has a value then we should check to see if the water level value is greater than the negative of the (bottom of screen depth - (datum_value - surf_elev))
                                    'the datum value should always be negative since it's below the ground surface, so we make it positive in the formula
                                    valid = waterLevelDepth > Math.Abs(depthToBottomOfScreen) + (datumValue - surfElev)

                                    'otherwise datum_value is null 
                                ElseIf Not locationRows(0).IsNull(topCasingElevCol) AndAlso Double.TryParse(locationRows(0).Item(topCasingElevCol), topCasingElev) Then
                                    'if datum_value is null, we should check to see if the water level value is greater than the negative of the (bottom of screen depth - (top of casing elev - surf_elev))
                                    valid = waterLevelDepth > Math.Abs(depthToBottomOfScreen) + (topCasingElev - surfElev)
                                End If
                            End If
                        End If
                    End If
                End If
            End If

            ' Example: depth_to_bottom_of_screen -30, surf_elev 100 and datum_value 102 give a
            ' limit of 30 + 2 = 32. A depth of 35 adds the error, and 32 or less clears it. Any
            ' missing or unparseable input leaves valid False and clears it.
            If valid Then
                AddError(e.Row, e.Row.Table.Columns(waterLevelDepthCol), EddErrors.WaterLevelAboveGroundSurface)
            Else
                RemoveError(e.Row, e.Row.Table.Columns(waterLevelDepthCol), EddErrors.WaterLevelAboveGroundSurface)
            End If
        End If
    End Sub

#Region "HistoricalWaterLevelCheck - EDGE_006"

    ''' <summary>
    ''' Adds HistoricalRangeWarning on water_level_depth when the depth lies outside the location's
    ''' WL_RANGE row in EDGE_Historical, where value is the maximum and value_min the minimum.
    ''' Bounds are inclusive: for a range of 5 to 20, depths 5 and 20 pass and 20.1 warns. A null
    ''' depth, no range row or a missing bound clears the warning. Exceptions are ignored, leaving
    ''' the warning as it was.
    ''' </summary>
    Private Sub HistoricalWaterLevelCheck(ByVal e As DataColumnChangeEventArgs)
        If Me.IsEdge AndAlso Not Me.EDGE_Historical Is Nothing Then
            Try
                Dim valueMinColumn As String = "value_min"
                Dim valueColumn As String = "value"
                Dim waterLevelDepthColumn As String = "water_level_depth"
                Dim rows() As DataRow
                Dim waterLevelDepth As Double
                Dim useMin As Double
                Dim useMax As Double
                Dim valid As Boolean = False

                If Not e.Row.IsNull(waterLevelDepthColumn) Then
                    If Double.TryParse(e.Row.Item(waterLevelDepthColumn), waterLevelDepth) Then
                        ' If several WL_RANGE rows exist for a location, only the first returned
                        ' by Select is used.
                        rows = Me.EDGE_Historical.Select(String.Format("sys_loc_code='{0}' and value_group = '{1}'", e.Row.Item("sys_loc_code").ToString.Replace("'", "''"), "WL_RANGE"))
                        If rows.Length > 0 Then
                            If Not rows(0).IsNull(valueColumn) AndAlso Double.TryParse(rows(0).Item(valueColumn), useMax) AndAlso _
                                Not rows(0).IsNull(valueMinColumn) AndAlso Double.TryParse(rows(0).Item(valueMinColumn), useMin) Then
                                valid = (waterLevelDepth > useMax OrElse waterLevelDepth < useMin)
                            End If
                        End If
                    End If
                End If

                If valid Then
                    AddError(e.Row, e.Row.Table.Columns(waterLevelDepthColumn), EddErrors.HistoricalRangeWarning)
                Else
                    RemoveError(e.Row, e.Row.Table.Columns(waterLevelDepthColumn), EddErrors.HistoricalRangeWarning)
                End If
            Catch ex As Exception

            End Try
        End If
    End Sub
#End Region
#Region "HistoricalLNAPLCheck"

    ''' <summary>
    ''' Applies the same inclusive range test as HistoricalWaterLevelCheck to lnapl_depth against
    ''' the LNAPL_RANGE row. The warning is set or cleared on the lnapl_depth column only,
    ''' independently of the water-level warning.
    ''' </summary>
    Private Sub HistoricalLNAPLCheck(ByVal e As DataColumnChangeEventArgs)
        If Me.IsEdge AndAlso Not Me.EDGE_Historical Is Nothing Then
            Try
                Dim valueMinColumn As String = "value_min"
                Dim valueColumn As String = "value"
                Dim lnapleDepthColumn As String = "lnapl_depth"
                Dim rows() As DataRow
                Dim lnapleDepth As Double
                Dim useMin As Double
                Dim useMax As Double
                Dim valid As Boolean = False

                If Not e.Row.IsNull(lnapleDepthColumn) Then
                    If Double.TryParse(e.Row.Item(lnapleDepthColumn), lnapleDepth) Then
                        rows = Me.EDGE_Historical.Select(String.Format("sys_loc_code='{0}' and value_group = '{1}'", e.Row.Item("sys_loc_code").ToString.Replace("'", "''"), "LNAPL_RANGE"))
                        If rows.Length > 0 Then
                            If Not rows(0).IsNull(valueColumn) AndAlso Double.TryParse(rows(0).Item(valueColumn), useMax) AndAlso _
                                Not rows(0).IsNull(valueMinColumn) AndAlso Double.TryParse(rows(0).Item(valueMinColumn), useMin) Then
                                valid = (lnapleDepth > useMax OrElse lnapleDepth < useMin)
                            End If
                        End If
                    End If
                End If

                If valid Then
                    AddError(e.Row, e.Row.Table.Columns(lnapleDepthColumn), EddErrors.HistoricalRangeWarning)
                Else
                    RemoveError(e.Row, e.Row.Table.Columns(lnapleDepthColumn), EddErrors.HistoricalRangeWarning)
                End If
            Catch ex As Exception

            End Try
        End If
    End Sub
#End Region
#Region "GetHistoricalWaterLevelCheck"

    ''' <summary>
    ''' Writes the location's WL_RANGE bounds into historical_range as "min - max" text; for
    ''' example, value_min 5 and value 20 give "5 - 20". Values are copied as stored, without
    ''' parsing. With no range row or a null bound, the column keeps what it held before, even a
    ''' range from a previously entered location.
    ''' </summary>
    Private Sub GetHistoricalWaterLevelCheck(ByVal e As DataColumnChangeEventArgs)
        If Me.IsEdge AndAlso Not Me.EDGE_Historical Is Nothing Then
            Try
                Dim valueMinColumn As String = "value_min"
                Dim valueColumn As String = "value"
                Dim rows() As DataRow
                Dim useMin As String = String.Empty
                Dim useMax As String = String.Empty
                Dim targetColumn As String = "historical_range"

                rows = Me.EDGE_Historical.Select(String.Format("sys_loc_code='{0}' and value_group = '{1}'", e.Row.Item("sys_loc_code").ToString.Replace("'", "''"), "WL_RANGE"))
                If rows.Length > 0 Then
                    If Not rows(0).IsNull(valueColumn) AndAlso Not rows(0).IsNull(valueMinColumn) Then
                        useMax = rows(0).Item(valueColumn).ToString
                        useMin = rows(0).Item(valueMinColumn).ToString
                        e.Row.Item(targetColumn) = String.Concat(useMin, " - ", useMax)
                    End If
                End If
            Catch ex As Exception

            End Try
        End If
    End Sub
#End Region
#Region "GetHistoricalDatalogger"

    ''' <summary>
    ''' Back-fills LocationParameter_v1 rows of equipmentActivityType from Activity_History rows
    ''' with the same sys_loc_code and equipment_code. Only a blank parameter_value or
    ''' parameter_unit is filled, and only from history rows with the same parameter_code. Requires
    ''' IsEdge set, not loading, Activity_History present, and non-empty location and equipment
    ''' codes.
    ''' </summary>
    Private Sub GetHistoricalDatalogger(ByVal e As DataColumnChangeEventArgs)
        If Me.IsEdge AndAlso Not Me.IsLoading AndAlso Not Me.Activity_History Is Nothing AndAlso e.Row.Item("sys_loc_code").ToString.Length > 0 AndAlso e.Row.Item("equipment_code").ToString.Length > 0 Then
            Try
                Dim rowsParameters() As DataRow
                Dim rowsSamples() As DataRow
                Dim rowSamples As DataRow
                rowsParameters = CType(Me.LocationParameter_v1, System.Data.DataTable).Select(String.Format("sys_loc_code='{0}' and equipment_code = '{1}' and activity_type= '{2}'", e.Row.Item("sys_loc_code").ToString.Replace("'", "''"), e.Row.Item("equipment_code").ToString.Replace("'", "''"), Me.equipmentActivityType))
                rowsSamples = CType(Me.Activity_History, System.Data.DataTable).Select(String.Format("sys_loc_code='{0}' and equipment_code = '{1}'", e.Row.Item("sys_loc_code").ToString.Replace("'", "''"), e.Row.Item("equipment_code").ToString.Replace("'", "''")))

                If rowsSamples.Length > 0 And rowsParameters.Length > 0 Then
                    For Each rowParameters As DataRow In rowsParameters
                        For Each rowSamples In rowsSamples
                            ' After the first history row matching this parameter_code is applied,
                            ' Exit For leaves only the inner loop and moves on to the next
                            ' parameter.
                            If rowParameters.Item("parameter_code") = rowSamples.Item("parameter_code") Then
                                If rowSamples.Item("parameter_value").ToString.Length > 0 AndAlso rowParameters.Item("parameter_value").ToString.Length <= 0 Then
                                    rowParameters.Item("parameter_value") = rowSamples.Item("parameter_value")
                                End If
                                If rowSamples.Item("parameter_unit").ToString.Length > 0 AndAlso rowParameters.Item("parameter_unit").ToString.Length <= 0 Then
                                    rowParameters.Item("parameter_unit") = rowSamples.Item("parameter_unit")
                                End If
                                Exit For
                            End If
                        Next
                    Next
                End If
            Catch ex As Exception

            End Try
        End If
    End Sub

#End Region
#Region "GetHistoricalLNAPLCheck"

    ''' <summary>
    ''' Works like GetHistoricalWaterLevelCheck, but takes the LNAPL_RANGE row and writes the text
    ''' into historical_range_lnapl.
    ''' </summary>
    Private Sub GetHistoricalLNAPLCheck(ByVal e As DataColumnChangeEventArgs)
        If Me.IsEdge AndAlso Not Me.EDGE_Historical Is Nothing Then
            Try
                Dim valueMinColumn As String = "value_min"
                Dim valueColumn As String = "value"
                Dim rows() As DataRow
                Dim useMin As String = String.Empty
                Dim useMax As String = String.Empty
                Dim targetColumn As String = "historical_range_lnapl"

                rows = Me.EDGE_Historical.Select(String.Format("sys_loc_code='{0}' and value_group = '{1}'", e.Row.Item("sys_loc_code").ToString.Replace("'", "''"), "LNAPL_RANGE"))
                If rows.Length > 0 Then
                    If Not rows(0).IsNull(valueColumn) AndAlso Not rows(0).IsNull(valueMinColumn) Then
                        useMax = rows(0).Item(valueColumn).ToString
                        useMin = rows(0).Item(valueMinColumn).ToString
                        e.Row.Item(targetColumn) = String.Concat(useMin, " - ", useMax)
                    End If
                End If
            Catch ex As Exception

            End Try
        End If
    End Sub
#End Region

    ''' <summary>
    ''' Fills a null lnapl_cas_rn with the group_code of the first rt_group row of type
    ''' lnaplGroupCode whose rt_group_member rows list sys_loc_code as member_code. If the location
    ''' belongs to several groups, the order of the rt_group rows decides the result. Nothing
    ''' changes when rt_group is absent, sys_loc_code is null or no group lists the location.
    ''' </summary>
    Private Sub RetrieveLNAPLCasRn(ByVal e As DataColumnChangeEventArgs)
        If e.Row.IsNull("lnapl_cas_rn") AndAlso Efd.package.Tables.Contains("rt_group") Then
            Dim groupTypeWhere As String = String.Format("group_type = '{0}'", lnaplGroupCode)
            Dim lnaplRNs() As DataRow = Efd.package.Tables("rt_group").Select(groupTypeWhere)
            Dim siteCode As String = Nothing
            Dim rn As String
            Dim memberRows() As DataRow

            If Not e.Row.Item("sys_loc_code").Equals(System.DBNull.Value) Then
                siteCode = e.Row.Item("sys_loc_code")
            End If
            If Not siteCode Is Nothing Then
                For Each lnaplRN As DataRow In lnaplRNs
                    rn = lnaplRN.Item("group_code")
                    memberRows = Efd.package.Tables("rt_group_member").Select(String.Format("group_code = '{0}' and member_code = '{1}'", rn.Replace("'", "''"), siteCode.Replace("'", "''")))
                    If memberRows.Count > 0 Then
                        e.Row.Item("lnapl_cas_rn") = rn
                        Exit For
                    End If
                Next
            End If
        End If
    End Sub

    ''' <summary>
    ''' Stores the Thickness that CalculateDifferences produces from the lnapl and water-level texts
    ''' into thicknessColumn as text. A result of zero or less blanks the column and flags
    ''' LnaplDepthGreaterThanOrEqualToWaterLevelDepth on both depth columns. Skipped while loading
    ''' or when IsEdge is not set.
    ''' </summary>
    Public Sub GetLnaplThickness(ByVal dr As DataRow, ByVal waterLevelColumn As String, ByVal lnaplColumn As String, ByVal thicknessColumn As String)
        If Not Me.IsLoading AndAlso IsEdge Then
            Dim Thickness As Decimal = New Decimal()
            If CalculateDifferences(dr.Item(lnaplColumn).ToString(), dr.Item(waterLevelColumn).ToString(), Thickness) Then
                'if the value is less than or equal to 0 set the column to empty string and add the error                    
                If Thickness <= 0 Then
                    dr.Item(thicknessColumn) = String.Empty
                    AddError(dr, dr.Table.Columns(lnaplColumn), EddErrors.LnaplDepthGreaterThanOrEqualToWaterLevelDepth)
                    AddError(dr, dr.Table.Columns(waterLevelColumn), EddErrors.LnaplDepthGreaterThanOrEqualToWaterLevelDepth)
                    ' Exiting here skips the RemoveError calls below, so both errors stay until a
                    ' later edit yields a positive thickness or CalculateDifferences returns
                    ' False.
                    Exit Sub
                Else
                    dr.Item(thicknessColumn) = Thickness.ToString()
                End If
            Else
                ' When CalculateDifferences returns False, the thickness is blanked and both
                ' errors are cleared below.
                dr.Item(thicknessColumn) = String.Empty
            End If
            'Remove the lnapl error if no error occured                                        
            RemoveError(dr, dr.Table.Columns(lnaplColumn), EddErrors.LnaplDepthGreaterThanOrEqualToWaterLevelDepth)
            RemoveError(dr, dr.Table.Columns(waterLevelColumn), EddErrors.LnaplDepthGreaterThanOrEqualToWaterLevelDepth)
        End If
    End Sub

    ''' <summary>
    ''' Flags LnaplDepthGreaterThanZero on the changed column when the proposed value parses as a
    ''' Decimal of zero or less, such as "0" or "-0.5". Empty, non-numeric or positive values such
    ''' as "abc" or "1.2" clear it.
    ''' </summary>
    Private Sub LnaplERR(ByVal e As DataColumnChangeEventArgs)
        Dim newDepth As Decimal
        If Not Me.IsLoading AndAlso Me.IsEdge Then
            If Not String.IsNullOrEmpty(e.ProposedValue.ToString()) AndAlso Decimal.TryParse(e.ProposedValue, newDepth) AndAlso newDepth <= 0 Then
                AddError(e.Row, e.Column, EddErrors.LnaplDepthGreaterThanZero)
            Else
                RemoveError(e.Row, e.Column, EddErrors.LnaplDepthGreaterThanZero)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Tests result_value against each rt_mth_anl_group_member row whose method_analyte_group_code
    ''' equals the row's remark and whose cas_rn matches. A member remark containing EDGE_TEXT
    ''' clears MethodRemarkMustBeFourCharacterCodeorActualValue. Any other non-empty member remark
    ''' only adds the error when result_value is not a Double. An empty member remark adds or clears
    ''' it by that same test. Nothing runs when cas_rn or remark is null, or when no member matches.
    ''' </summary>
    Private Sub EDGE_ERR00(ByVal e As DataColumnChangeEventArgs)

        With e.Row
            Try
                If Not .IsNull("cas_rn") AndAlso Not .IsNull("remark") Then

                    Dim remark As String = .Item("remark").ToString()
                    Dim casRn As String = .Item("cas_rn").ToString()
                    Dim w As String = String.Format("method_analyte_group_code='{0}' and cas_rn='{1}'", remark.Replace("'", "''"), casRn.Replace("'", "''"))
                    Dim rowsRt_Mth_Anl_Group_Member() As DataRow
                    rowsRt_Mth_Anl_Group_Member = CType(Efd.package.Tables("rt_mth_anl_group_member"), DataTable).Select(w)
                    For Each memberRow As DataRow In rowsRt_Mth_Anl_Group_Member
                        If Not String.IsNullOrEmpty(memberRow.Item("remark").ToString()) Then
                            ' Contains is case-sensitive, so a trimmed remark holding "edge_text"
                            ' does not count as text.
                            If memberRow.Item("remark").ToString().Trim().Contains("EDGE_TEXT") Then
                                'If remark is text then remove remark error
                                RemoveError(e.Row, e.Row.Table.Columns("result_value"), EddErrors.MethodRemarkMustBeFourCharacterCodeorActualValue)
                            Else 'If the remark is not text then the result value must be numeric.
                                Dim value As Double
                                If Not Double.TryParse(.Item("result_value").ToString(), value) Then
                                    AddError(e.Row, e.Row.Table.Columns("result_value"), EddErrors.MethodRemarkMustBeFourCharacterCodeorActualValue)
                                End If
                            End If
                        Else 'If the remark is empty/null then the result value must be numeric
                            Dim resultValue As Object = .Item("result_value")
                            Dim value As Double
                            If Double.TryParse(.Item("result_value").ToString(), value) Then
                                RemoveError(e.Row, e.Row.Table.Columns("result_value"), EddErrors.MethodRemarkMustBeFourCharacterCodeorActualValue)
                            Else
                                AddError(e.Row, e.Row.Table.Columns("result_value"), EddErrors.MethodRemarkMustBeFourCharacterCodeorActualValue)
                            End If
                        End If
                    Next
                End If
            Catch ex As Exception
                ' On any exception, such as a missing rt_mth_anl_group_member table, the error is
                ' cleared rather than left in place.
                RemoveError(e.Row, e.Row.Table.Columns("result_value"), EddErrors.MethodRemarkMustBeFourCharacterCodeorActualValue)
            End Try
        End With
    End Sub

End Class
