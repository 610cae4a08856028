' Holds the data-load hooks and operational-check calculations for the EDGE_Handler partial class.
' BeforeDataLoad and AfterDataLoad bracket a table load with the shared IsLoading flag, which the
' column-change handlers test so that row checks are not run on data still being filled in.
' AfterDataLoad then cleans and normalizes named tables, with several steps applied only outside
' EDGE mode. Column-change handlers pass row values through small string-based numeric helpers
' (range, less-than, absolute and percentage difference) and record the outcome either as cell
' errors through AddError/RemoveError or as Pass/Fail text. Lookups use DataTable.Select filters
' on the package tables.
Imports System.Data.SqlClient
Imports SyreRa.Common.CustomControls
Imports SyreRa.Common.CustomControls.MultiValueCreator
Imports SyreRa.EDP
Imports SyreRa.Common.NF
Imports SyreRa.Common.Validation
Imports Microsoft.VisualBasic
Imports SyreRa.EDGE
Imports SyreRa.Common.Security
Imports SyreRa.Registration.Core
Imports SyreRa.EDGE.DataAccessLayer
Imports SyreRa.Common.Extensions
Imports System.Data.SqlTypes
Imports System.Linq

Partial Public Class EDGE_Handler
    Inherits EddCustomHandler

#Region "Variables"


#Region "EDGE Data.xls"

#End Region


    ''' <summary>
    ''' Flags both custom_field_1 and custom_field_2 only when both hold non-blank text and the
    ''' texts differ, e.g. "A1" and "A2"; a blank or null on either side, e.g. "A1" and "", clears
    ''' the errors on both columns, so a mismatch error never remains once one field is emptied.
    ''' </summary>
    Private Sub CheckFilterIDMatch(ByVal row As DataRow)
        If (Not row.IsNull("custom_field_1")) AndAlso  _
            Not String.IsNullOrWhiteSpace(row("custom_field_1")) AndAlso  _
            (Not row.IsNull("custom_field_2")) AndAlso  _
            Not String.IsNullOrWhiteSpace(row("custom_field_2")) AndAlso  _
            Not CBool(row("custom_field_1").ToString() = row("custom_field_2").ToString()) Then
            AddError(row, row.Table.Columns("custom_field_1"), EddErrors.CustomHandler)
            AddError(row, row.Table.Columns("custom_field_2"), EddErrors.CustomHandler)
        Else
            RemoveError(row, row.Table.Columns("custom_field_1"), EddErrors.CustomHandler)
            RemoveError(row, row.Table.Columns("custom_field_2"), EddErrors.CustomHandler)
        End If
    End Sub

    ''' <summary>
    ''' Column-change handler that runs the field-match check only when a custom handler is
    ''' attached, no load is in progress, and the row is a live, non-comment row; detached rows are
    ''' skipped because they are not part of the table being validated.
    ''' </summary>
    Private Sub CheckBelleVo(ByVal sender As Object, ByVal e As System.Data.DataColumnChangeEventArgs)
        'when the change event is actually caused by a cascading update, it is always for a non-comment row
        If (Not Efd.CustomHandler Is Nothing) AndAlso  _
            Not IsLoading AndAlso Not IsCommentRow(e.Row) AndAlso  _
            Not e.Row.RowState = DataRowState.Detached Then
            CheckFilterIDMatch(e.Row)
        End If
    End Sub

    ''' <summary>
    ''' Requires a completed_date whenever note_category_1 is exactly "Closed". The comparison is a
    ''' case-sensitive Equals, so "closed" does not trigger it. In every other case the error is
    ''' removed, so changing the category away from "Closed" clears a previous missing-date error.
    ''' </summary>
    Private Sub CheckCompletedDate(ByVal row As DataRow)
        If (Not row.IsNull("note_category_1")) AndAlso  _
            row("note_category_1").Equals("Closed") Then
            If row.IsNull("completed_date") OrElse CBool(String.IsNullOrWhiteSpace(row("completed_date"))) Then
                ' The error code is the numeric value 107 cast to EddErrors; the same value must
                ' be used in both RemoveError calls below, or the added error would never be
                ' cleared.
                AddError(row, row.Table.Columns("completed_date"), CType(107, EddErrors))
            Else
                RemoveError(row, row.Table.Columns("completed_date"), CType(107, EddErrors))
            End If
        Else
            RemoveError(row, row.Table.Columns("completed_date"), CType(107, EddErrors))
        End If
    End Sub

    ''' <summary>
    ''' Same guard as the field-match handler above, but runs the completed-date rule on the changed
    ''' row.
    ''' </summary>
    Private Sub CheckChevron(ByVal sender As Object, ByVal e As System.Data.DataColumnChangeEventArgs)
        'when the change event is actually caused by a cascading update, it is always for a non-comment row
        If (Not Efd.CustomHandler Is Nothing) AndAlso  _
            Not IsLoading AndAlso Not IsCommentRow(e.Row) AndAlso  _
            Not e.Row.RowState = DataRowState.Detached Then
            CheckCompletedDate(e.Row)
        End If
    End Sub

    ''' <summary>
    ''' Returns True only when the application domain's friendly name starts with "EDGE" (compared
    ''' in upper case) and the current call stack does not pass through the RunEDP entry point; the
    ''' stack text is lower-cased on both sides so the search ignores case.
    ''' </summary>
    Public Shared Function DetermineIsEdge() As Boolean
        Dim edgeApp As Boolean = System.AppDomain.CurrentDomain.FriendlyName.ToUpper().StartsWith("EDGE")
        Dim edp As Boolean = System.Environment.StackTrace.ToLower().Contains("SyreRa.EDGE.Forms.Main.RunEDP".ToLower())
        Return edgeApp AndAlso (Not edp)
    End Function

    ''' <summary>
    ''' Sets the shared loading flag so column-change handlers that test IsLoading skip their checks
    ''' while rows are being filled.
    ''' </summary>
    Public Sub BeforeDataLoad(ByVal table As SyreRa.EDP.EddTable)
        IsLoading = True
    End Sub

    Public Sub AfterDataLoad(ByVal table As SyreRa.EDP.EddTable)
        ' The flag is cleared before the table edits below, so handlers guarded only by IsLoading
        ' are not held back by it while those edits run.
        IsLoading = False
        ' In EDGE mode, fills an empty lab_code from custom_field_4, but only when that value is a
        ' known company_code in rt_company. Example: custom_field_4 "ABC" with a matching
        ' rt_company row sets lab_code to "ABC"; with no match, lab_code stays empty.
        If IsEdge AndAlso table.TableName.ToLower = "coc_v1" Then
            For i As Integer = table.Rows.Count - 1 To 0 Step -1
                If Not String.IsNullOrEmpty(table.Rows(i)("custom_field_4").ToString()) Then
                    If String.IsNullOrEmpty(table.Rows(i)("lab_code").ToString()) = True Then
                        If CBool(Efd.package.Tables.Contains("rt_company")) Then
                            Dim vSQL As String = table.Rows(i)("custom_field_4").ToString()
                            ' Apostrophes are doubled so a value such as O'Neil forms a valid
                            ' string literal in the Select filter; the loop below only needs to
                            ' know whether any row matched, hence the immediate Exit For.
                            Dim matchingrows As DataRow() = Efd.package.Tables("rt_company").Select(String.Format("company_code = '{0}'", vSQL.Replace("'", "''")))
                            For Each matchingrow As DataRow In matchingrows
                                table.Rows(i)("lab_code") = table.Rows(i)("custom_field_4")
                                Exit For
                            Next
                        End If
                    End If
                End If
            Next
        End If
        ' Runs in both modes: drops file rows with these names (case-insensitive) or with an
        ' "edge_signature" remark, and turns a ".remove" file type into ".xls". The loop counts
        ' down so RemoveAt does not shift rows that are still to be visited.
        If table.TableName.ToLower = "files_v1" Then
            For ndxRow As Integer = table.Rows.Count - 1 To 0 Step -1
                If table.Rows(ndxRow)("file_name").ToString().ToLower() = "samplecocspm_v1.txt" Then
                    table.Rows.RemoveAt(ndxRow)
                ElseIf table.Rows(ndxRow)("file_name").ToString().ToLower() = "facility_readonly.txt" Then
                    table.Rows.RemoveAt(ndxRow)
                ElseIf table.Rows(ndxRow)("file_name").ToString().ToLower() = "edge_historical.txt" Then
                    table.Rows.RemoveAt(ndxRow)
                ElseIf table.Rows(ndxRow)("file_name").ToString().ToLower() = "contractmagspm_bottles.txt" Then
                    table.Rows.RemoveAt(ndxRow)
                ElseIf table.Rows(ndxRow)("remark").ToString().ToLower() = "edge_signature" Then
                    table.Rows.RemoveAt(ndxRow)
                ElseIf table.Rows(ndxRow)("file_type").ToString().ToLower() = ".remove" Then
                    table.Rows(ndxRow)("file_type") = ".xls"
                End If
            Next
        End If
        ' The remaining clean-up applies only outside EDGE mode.
        If Not IsEdge Then
            If table.TableName.ToLower = "edge_historical" Then
                ' Empties the edge_historical table completely.
                For ndxRow As Integer = table.Rows.Count - 1 To 0 Step -1
                    table.Rows.RemoveAt(ndxRow)
                Next
            End If
            ' Drops equipment rows explicitly marked "N" for edge_update_yn; null values are kept.
            If IsEdge = False AndAlso table.TableName.ToLower = "equipment_v1" Then
                For ndxRow As Integer = table.Rows.Count - 1 To 0 Step -1
                    If (Not table.Rows(ndxRow).IsNull("edge_update_yn")) AndAlso _
                        table.Rows(ndxRow)("edge_update_yn") = "N" Then
                        table.Rows.RemoveAt(ndxRow)
                    End If
                Next
            End If
            ' Maps the upper-case segment codes to the class's segment_ values. Each If re-reads
            ' the cell after any earlier rewrite, so the checks run in sequence on the current
            ' value; null segment types are skipped before any comparison.
            If table.TableName = "WellConstruction_v1" And IsEdge = False Then
                For ndxRow As Integer = table.Rows.Count - 1 To 0 Step -1
                    If table.Rows(ndxRow).IsNull("segment_type") Then Continue For
                    If table.Rows(ndxRow)("segment_type") = "END_CAP" Then
                        table.Rows(ndxRow)("segment_type") = segment_END_CAP
                    End If
                    If table.Rows(ndxRow)("segment_type") = "SCREEN" Then
                        table.Rows(ndxRow)("segment_type") = segment_SCREEN
                    End If
                    If table.Rows(ndxRow)("segment_type") = "FILTER_PACK" Then
                        table.Rows(ndxRow)("segment_type") = segment_FILTER_PACK
                    End If
                    If table.Rows(ndxRow)("segment_type") = "GROUTED_ANNULUS" Then
                        table.Rows(ndxRow)("segment_type") = segment_GROUTED_ANNULUS
                    End If
                    If table.Rows(ndxRow)("segment_type") = "PROTECTIVE_COVER" Then
                        table.Rows(ndxRow)("segment_type") = segment_PROTECTIVE_COVER
                    End If
                    If table.Rows(ndxRow)("segment_type") = "SEAL" Then
                        table.Rows(ndxRow)("segment_type") = segment_SEAL
                    End If
                    If table.Rows(ndxRow)("segment_type") = "SUMP" Then
                        table.Rows(ndxRow)("segment_type") = segment_SUMP
                    End If
                    If table.Rows(ndxRow)("segment_type") = "SOLID_WELL_RISER" Then
                        table.Rows(ndxRow)("segment_type") = segment_SOLID_WELL_RISER
                    End If
                    If table.Rows(ndxRow)("segment_type") = "TOP_OF_CAP" Then
                        table.Rows(ndxRow)("segment_type") = segment_TOP_OF_CAP
                    End If
                    If table.Rows(ndxRow)("segment_type") = "BASE_BACKFILL" Then
                        table.Rows(ndxRow)("segment_type") = segment_BASE_BACKFILL
                    End If
                Next
            End If
            ' Second pass over the same table, done after the code mapping above because the depth
            ' step is given the mapped segment_TOP_OF_CAP and segment_SOLID_WELL_RISER values.
            ' Diameters and their unit are recomputed for each row, then empty rows, cap depth and
            ' well depth are handled.
            If table.TableName = "WellConstruction_v1" And IsEdge = False Then
                For ndxRow As Integer = table.Rows.Count - 1 To 0 Step -1
                    EDGE_Depth(table.Rows(ndxRow), segment_TOP_OF_CAP, segment_SOLID_WELL_RISER, "start_depth")
                    table.Rows(ndxRow)("inner_diameter") = GetInnerDiameter(table.Rows(ndxRow))
                    table.Rows(ndxRow)("outer_diameter") = GetOuterDiameter(table.Rows(ndxRow))
                    table.Rows(ndxRow)("diameter_unit") = GetUnitDiameter(table.Rows(ndxRow))
                    'Bug 25790 - Blank Rows from ACA Upload
                    CommentEmptyRows(table.Rows(ndxRow))
                    'Bug 25897 - Dip and Linear Dimension data not being populated with field data
                    FillEmptyCAPDepth(table.Rows(ndxRow))
                    'Bug 25830 - Dip and Linear Dimension data not being populated with field data
                    PopulateWellDepth(table.Rows(ndxRow))
                Next
            End If
            If table.TableName = "LocationParameter_v1" And IsEdge = False Then
                ' Header rows are removed from the Rows collection first, which detaches them, and
                ' then Delete is called on each detached row.
                Dim rowsToDelete As DataRow() = table.Select("parameter_code = 'ACTIVITY_HEADER_ROW'")
                For i As Integer = rowsToDelete.Count - 1 To 0 Step -1
                    table.Rows.Remove(rowsToDelete(i))
                    rowsToDelete(i).Delete()
                Next
            End If
            '<Bug 23399>
            If table.TableName = "WaterLevel_v1" And IsEdge = False Then
                ' Fills a missing dip_or_elevation with "DIP", treating both DBNull and an empty
                ' string as missing.
                For i As Integer = table.Rows.Count - 1 To 0 Step -1
                    If table.Rows(i)("dip_or_elevation").Equals(System.DBNull.Value) Or table.Rows(i)("dip_or_elevation").Equals(String.Empty) Then
                        table.Rows(i)("dip_or_elevation") = "DIP"
                    End If
                Next
            End If
            '</Bug 23399>
        End If

    End Sub

    ''' <summary>
    ''' Outside EDGE mode, removes non-comment rows whose sensor column holds "SENSOR_REMAP_ERROR",
    ''' then accepts all changes. AcceptChanges also commits any other pending edits in the table,
    ''' so no row keeps a modified or added state after this call.
    ''' </summary>
    Public Sub AfterResultsLoad(ByVal table As EddTable)
        Const SENSOR As String = "sensor"
        If Not Me.IsEdge AndAlso table.Columns.Contains(SENSOR) Then
            'remove sensor remap errors from data grid
            Dim rowsToRemove() As System.Data.DataRow = table.Select(String.Format("{0} = '{1}'", SENSOR, "SENSOR_REMAP_ERROR"))
            For i As Integer = rowsToRemove.Length - 1 To 0 Step -1 'loop backwards (just in case deleting the row doesn't immediately remove the row from the collection)
                Dim row As System.Data.DataRow = rowsToRemove(i)
                If Not table.IsCommentRow(row) Then
                    table.Rows.Remove(row)
                    row.Delete()
                End If
            Next
            table.AcceptChanges()
        End If
    End Sub


#End Region

    ''' <summary>
    ''' Wraps the pDisableSampleCodeGeneration field with no extra logic.
    ''' </summary>
    Property DisableSampleCodeGeneration() As Boolean
        Get
            Return pDisableSampleCodeGeneration
        End Get
        Set(ByVal value As Boolean)
            pDisableSampleCodeGeneration = value
        End Set
    End Property


#Region " Common functions "
    ''' <summary>
    ''' Calculates Cal_result and create error if value is not inside the limit between high and low.
    ''' </summary>
    ''' <param name="e">Calibration_Value column</param>
    Private Sub EDGE_CalibrationCalc(ByVal e As System.Data.DataColumnChangeEventArgs)
        ' Only in EDGE mode. The limits come from dt_action_level_parameter, keyed by the row's
        ' Param_code and by Equipment_Type used as action_level_code. action_level_note then picks
        ' the test: empty means a low-to-high range, "+-" an absolute difference from
        ' warning_level, "+-%" a percentage difference from warning_level, and "<" or "<=" an
        ' upper bound.
        If Me.IsEdge Then
            Dim act As String = String.Empty
            With e.Row
                Try
                    act = .Item("Equipment_Type").ToString.Trim
                    Dim parm As String = .Item("Param_code").ToString.Trim
                    Dim val As Double = 0.0
                    Dim res As String = String.Empty
                    ' Missing lookup data, a null param code or a Calibration_Value that does not
                    ' parse as a number all leave the cell free of the calibration error instead
                    ' of flagging it.
                    If Not Efd.package.Tables.Contains("dt_action_level_parameter") OrElse
                        Efd.package.Tables("dt_action_level_parameter").Rows.Count = 0 OrElse .IsNull("param_code") OrElse
                       Not Double.TryParse(.Item("Calibration_Value").ToString, val) Then
                        RemoveError(e.Row, e.Row.Table.Columns("Calibration_Value"), EddErrors.Calibration_Error)
                    Else
                        If act = String.Empty Then
                            RemoveError(e.Row, e.Row.Table.Columns("Calibration_Value"), EddErrors.Calibration_Error)
                            Exit Sub
                        End If
                        Dim exp As String = String.Format("param_code='{0}' and action_level_code='{1}' and (action_level is not null )  ", parm.Replace("'", "''"), act.Replace("'", "''"))
                        Dim levels() As DataRow = Efd.package.Tables("dt_action_level_parameter").Select(exp)
                        If levels.Length > 0 Then
                            ' Only the first matching limit row is used when several match.
                            Dim level As DataRow = levels(0)
                            If Not level.IsNull("action_level") Then
                                Dim high As Double = Double.Parse(level.Item("action_level").ToString)
                                Dim warning As Double = 0
                                If Not level.IsNull("warning_level") Then
                                    warning = Double.Parse(level.Item("warning_level").ToString)
                                End If
                                ' action_level_min defaults to 0 when null, so under the range
                                ' test a negative value fails even with no minimum set.
                                Dim low As Double = 0
                                If Not level.IsNull("action_level_min") Then
                                    low = Double.Parse(level.Item("action_level_min").ToString)
                                End If

                                Dim exp_condition As String = String.Empty
                                If Not level.IsNull("action_level_note") Then
                                    exp_condition = level.Item("action_level_note").ToString
                                End If
                                ' The error is cleared before the tests, so a note text that
                                ' matches none of the branches below ends with no error.
                                RemoveError(e.Row, e.Row.Table.Columns("Calibration_Value"), EddErrors.Calibration_Error)
                                If Len(exp_condition) = 0 Then
                                    If checkRange(low.ToString, high.ToString, val.ToString) Then
                                        RemoveError(e.Row, e.Row.Table.Columns("Calibration_Value"), EddErrors.Calibration_Error)
                                    Else
                                        AddError(e.Row, e.Row.Table.Columns("Calibration_Value"), EddErrors.Calibration_Error)
                                    End If
                                ElseIf exp_condition.ToLower = "+-" Then
                                    ' "+-" test: passes when |round(value - warning, 2)| is at
                                    ' most |high|. Example: warning 7.00, value 7.15, high 0.2
                                    ' gives 0.15, which passes.
                                    If CheckDiffValue(warning.ToString, val.ToString, high.ToString()) Then
                                        RemoveError(e.Row, e.Row.Table.Columns("Calibration_Value"), EddErrors.Calibration_Error)
                                    Else
                                        AddError(e.Row, e.Row.Table.Columns("Calibration_Value"), EddErrors.Calibration_Error)
                                    End If
                                ElseIf exp_condition.ToLower = "+-%" Then
                                    ' "+-%" test: the percentage difference of value against
                                    ' warning must not exceed high. Example: value 110, warning
                                    ' 100 gives 10, which passes for high 10.
                                    res = CalculatePercentageDiff(val.ToString, warning.ToString)
                                    If checkPercentageDiff(high.ToString, res) Then
                                        RemoveError(e.Row, e.Row.Table.Columns("Calibration_Value"), EddErrors.Calibration_Error)
                                    Else
                                        AddError(e.Row, e.Row.Table.Columns("Calibration_Value"), EddErrors.Calibration_Error)
                                    End If
                                ElseIf exp_condition.ToLower = "<" Then
                                    If checkLess(high.ToString, val.ToString, False) Then
                                        RemoveError(e.Row, e.Row.Table.Columns("Calibration_Value"), EddErrors.Calibration_Error)
                                    Else
                                        AddError(e.Row, e.Row.Table.Columns("Calibration_Value"), EddErrors.Calibration_Error)
                                    End If

                                ElseIf exp_condition.ToLower = "<=" Then
                                    If checkLess(high.ToString, val.ToString, True) Then
                                        RemoveError(e.Row, e.Row.Table.Columns("Calibration_Value"), EddErrors.Calibration_Error)
                                    Else
                                        AddError(e.Row, e.Row.Table.Columns("Calibration_Value"), EddErrors.Calibration_Error)
                                    End If

                                End If
                            Else
                                RemoveError(e.Row, e.Row.Table.Columns("Calibration_Value"), EddErrors.Calibration_Error)
                            End If

                        End If
                    End If
                Catch ex As Exception
                    ' Any exception, e.g. a limit column that fails Double.Parse, clears the error
                    ' rather than reporting it.
                    RemoveError(e.Row, e.Row.Table.Columns("Calibration_Value"), EddErrors.Calibration_Error)
                End Try
            End With
        End If
    End Sub

    ''' <summary>
    ''' Update opcheck_date acccording to equipment calibration_date
    ''' </summary>
    Private Sub UpdateopcheckdateValue(ByVal e As DataColumnChangeEventArgs)
        ' When not loading and in EDGE mode, the changed column's value is treated as a
        ' multiparameter_id. The latest Calibration_Date for that id in Op_Check_General is copied
        ' to the sample row whose EDGE_rowID equals this row's EDGE_parent_rowID. With no match,
        ' an empty date is written.
        Dim er As DataRow = e.Row
        If Not IsLoading Then
            If Me.IsEdge Then
                Dim eid_o As String
                Dim matchval As String = String.Empty
                If Not er.IsNull("EDGE_parent_rowID") Then
                    eid_o = er.Item("EDGE_parent_rowID").ToString()
                    If Not er.IsNull(e.Column) Then
                        matchval = er.Item(e.Column)
                    End If
                    Dim exp_o As String

                    Dim rows() As DataRow
                    Dim lastdate As String
                    exp_o = String.Format("multiparameter_id ='{0}'  ", matchval.Replace("'", "''"))
                    ' Sorting by Calibration_Date DESC makes rows(0) the latest date.
                    rows = Op_Check_General.Select(exp_o, "Calibration_Date DESC")
                    If rows.Length > 0 Then
                        lastdate = rows(0).Item("Calibration_Date")
                        UpdateSampleEquipmentCalDate(eid_o, lastdate)
                    Else
                        lastdate = String.Empty
                        UpdateSampleEquipmentCalDate(eid_o, lastdate)
                    End If
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Updates only the first matching FieldSample_v1 row and leaves comment rows untouched. Text
    ''' that IsDate does not accept is stored as an empty string.
    ''' </summary>
    Private Sub UpdateSampleEquipmentCalDate(ByVal edgeid As String, ByVal equipmentdate As String)
        Dim exp_o As String = String.Format("EDGE_rowID ='{0}'   ", edgeid)
        Dim rows() As DataRow
        rows = Me.FieldSample_v1.Select(exp_o)
        If rows.Length > 0 AndAlso (Not IsCommentRow(rows(0))) Then
            If IsDate(equipmentdate) Then
                rows(0).Item("equipment_cal_date") = equipmentdate
            Else
                rows(0).Item("equipment_cal_date") = String.Empty
            End If
        End If
    End Sub

    'Bug 24795 - Result Percent Difference, AbsDiff, TestMethod_Pass_Fail
    'Calculate percentage difference value as per Standard value
    Public Function CalculatePercentageDiff(ByVal original As String, ByVal newval As String) As String
        ' The -1 starting value marks "not computed": if either input fails to parse, diff stays
        ' -1 and an empty string is returned. Otherwise the result is |(original - newval) /
        ' |newval|| * 100; for example, 110 against 100 gives "10".
        Dim ori As Double = -1
        Dim newv As Double = -1
        Dim diff As Double = -1
        Dim result As String = String.Empty
        If Decimal.TryParse(original, ori) Then
            If Decimal.TryParse(newval, newv) Then
                diff = Math.Abs(((ori - newv) / Math.Abs(newv)) * 100)
            End If
        End If
        If diff > -1 Then
            result = diff.ToString()
        Else
            result = String.Empty
        End If
        Return result
    End Function
    'Calculate Difference Value and compare with the limit
    Public Function CheckDiffValue(ByVal original As String, ByVal newval As String, ByVal val As String) As Boolean
        ' Returns False if any of the three inputs fails to parse. Otherwise it compares the
        ' absolute difference newval - original, rounded to 2 decimals, with |val|; for example,
        ' 7.00 and 7.25 against 0.2 gives 0.25 and returns False.
        Dim ori As Double = -1
        Dim newv As Double = -1
        Dim diff As Double = -1
        Dim result As Boolean = False
        If Decimal.TryParse(original, ori) Then
            If Decimal.TryParse(newval, newv) Then
                If Decimal.TryParse(val, diff) Then
                    If Math.Abs(Math.Round((newv - ori), 2)) <= Math.Abs(diff) Then
                        result = True
                    Else
                        result = False
                    End If
                End If
            End If
        End If
        Return result
    End Function
    'Compare percentage value
    Public Function checkPercentageDiff(ByVal standard As String, ByVal percentval As String) As Boolean
        ' True when percentval is at most standard. An empty percentval, as returned by
        ' CalculatePercentageDiff on bad input, does not parse and gives False.
        Dim standdard_d As Double = 0
        Dim perc As Double = 0
        Dim result As Boolean = False
        If Decimal.TryParse(standard, standdard_d) Then
            If Decimal.TryParse(percentval, perc) Then
                If standdard_d >= perc Then
                    result = True
                Else
                    result = False
                End If
            End If
        End If
        Return result
    End Function
    'Compare two number values and return true if value is less(<) or equal value (<=)
    Public Function checkLess(ByVal standard As String, ByVal val As String, ByVal equal As Boolean) As Boolean
        ' The equal flag selects between a strict < test and a <= test of val against standard; a
        ' value that does not parse gives False.
        Dim val_d As Double = 0
        Dim standard_d As Double = 0
        Dim result As Boolean = False
        If Decimal.TryParse(standard, standard_d) Then
            If Decimal.TryParse(val, val_d) Then
                If equal = False Then
                    If val_d < standard_d Then
                        result = True
                    Else
                        result = False
                    End If
                Else
                    If val_d <= standard_d Then
                        result = True
                    Else
                        result = False
                    End If
                End If
            End If
        End If
        Return result
    End Function

    'Compare two number values and return true if value is between in the limit
    Public Function checkRange(ByVal min As String, ByVal max As String, ByVal val As String) As Boolean
        ' Inclusive on both ends: with min 0 and max 10, both 0 and 10 pass and 10.01 fails.
        ' Unparsable input gives False.
        Dim min_d As Double = 0
        Dim max_d As Double = 0
        Dim val_d As Double = 0
        Dim result As Boolean = False
        If Decimal.TryParse(min, min_d) Then
            If Decimal.TryParse(max, max_d) Then
                If Decimal.TryParse(val, val_d) Then
                    If min_d <= val_d AndAlso max_d >= val_d Then
                        result = True
                    Else
                        result = False
                    End If
                End If
            End If
        End If
        Return result
    End Function

    ''' <summary>
    ''' Get Standard value as buffer and temp value and set value to datacolumn "Standard"
    ''' </summary>
    Public Sub GetOpPH(ByVal e As DataColumnChangeEventArgs)
        'buffer value
        Dim pH As String = String.Empty
        ' Standard is overwritten only when the calculation returns text; an empty result leaves
        ' any existing Standard value in place.
        Dim buff As String = String.Empty
        Dim temp As String = String.Empty
        buff = e.Row.Item("Buffer").ToString()
        temp = e.Row.Item("Temp").ToString()
        pH = CalculateCalibrationpH(buff, temp)
        If pH.Length > 0 Then
            e.Row.Item("Standard") = pH
        End If
    End Sub

    ''' <summary>
    ''' Get Op Check value and calculate result according to each parameter
    ''' </summary>
    ''' <param name="e">Row change event that contains the result value</param>
    ''' <param name="val">Paramter code of current row</param>
    ''' <param name="freading">Current value (Field reading/Check Reading)</param>
    ''' <param name="fstandard">Compare value (Standard)</param>
    Public Sub GetOpRangePercentPass(ByVal e As DataColumnChangeEventArgs, ByVal val As String, ByVal freading As String, ByVal fstandard As String)
        ' Pass_Fail_YN is cleared first and then always set to "Pass" or "Fail". pH allows an
        ' absolute difference of 0.2 and DO allows 0.3, while ORP, specific conductance and
        ' turbidity allow 10 percent of the standard. Any other parameter code leaves result False
        ' and is written as "Fail". Example: pH standard 7.00 with reading 7.25 differs by 0.25,
        ' so "Fail".
        Dim tmp As String = String.Empty
        Dim temp As String = String.Empty
        Dim standard As String = String.Empty
        Dim perc As String = String.Empty
        Dim result As Boolean = False
        Dim resultcolname As String = "Pass_Fail_YN"
        e.Row.Item(resultcolname) = String.Empty
        temp = e.Row.Item(freading).ToString()
        standard = e.Row.Item(fstandard).ToString()

        ' The percentage is relative to the standard value, because the standard is passed as the
        ' second argument.
        tmp = CalculatePercentageDiff(temp, standard)

        Select Case val.ToLower
            Case "ph"
                result = CheckDiffValue(standard, temp, "0.2")
            Case "orp", "sp cond"
                perc = "10"
                result = checkPercentageDiff(perc, tmp)
            Case "do"
                result = CheckDiffValue(standard, temp, "0.3")
            Case "turb"
                perc = "10"
                result = checkPercentageDiff(perc, tmp)
        End Select

        If result Then
            e.Row.Item(resultcolname) = "Pass"
        Else
            e.Row.Item(resultcolname) = "Fail"
        End If
    End Sub

    ''' <summary>
    ''' The calibration error on the given field is cleared first; a blank value or the "----"
    ''' placeholder then stays error-free, and any other value must lie within min and max
    ''' inclusive.
    ''' </summary>
    Public Sub CheckRangeField(ByVal e As DataColumnChangeEventArgs, ByVal field As String, ByVal min As String, ByVal max As String)
        RemoveError(e.Row, e.Row.Table.Columns(field), EddErrors.Calibration_Error)
        Dim val As String = String.Empty
        val = e.Row.Item(field).ToString()
        If val.Length <= 0 Or val = "----" Then
            'Skip
        Else
            If Not checkRange(min, max, val) Then
                AddError(e.Row, e.Row.Table.Columns(field), EddErrors.Calibration_Error)
            Else
                RemoveError(e.Row, e.Row.Table.Columns(field), EddErrors.Calibration_Error)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Get Op Check value and calculate
    '''  knownsaturation </summary>
    ''' <param name="e">Row change event that contains the result value</param>
    Public Sub GetOpDO(ByVal e As DataColumnChangeEventArgs)
        ' Known saturation is computed only when both Temp and atmos_pressure have text, and it is
        ' written only if the calculation returns text, so a failed calculation keeps the previous
        ' value.
        Dim saturation As String = String.Empty
        Dim altitude As String = String.Empty
        Dim temp As String = String.Empty
        Dim map As String = String.Empty

        temp = e.Row.Item("Temp").ToString()
        map = e.Row.Item("atmos_pressure").ToString()

        If temp.Length > 0 AndAlso map.Length > 0 Then
            saturation = CalculateCalibrationDO(temp, map)
        End If

        If saturation.Length > 0 Then
            e.Row.Item("Known_Saturation") = saturation
        End If
    End Sub

    ''' <summary>
    ''' Get Op Check ORP value
    ''' </summary>
    ''' <param name="e">Standard value</param>
    Public Sub GetOpORP(ByVal e As DataColumnChangeEventArgs)
        ' Standard is recomputed from Temp alone; an empty result leaves the current Standard
        ' unchanged.
        Dim ORP As String = String.Empty
        Dim temp As String = String.Empty

        temp = e.Row.Item("Temp").ToString()

        ORP = CalculateCalibrationORP(temp)

        If ORP.Length > 0 Then
            e.Row.Item("Standard") = ORP
        End If
    End Sub

    ''' <summary>
    ''' Set span column value
    ''' </summary>
    Private Sub UpdateSpanPhValue(ByVal EDGEID As String, ByVal phbuff As String, ByVal value As String)
        ' Writes span to the first YSIPreTripCalib_PH row that matches both the parent id and the
        ' buffer pH; if no row matches, nothing changes.
        Dim exp_o As String = String.Format("EDGE_parent_rowID='{0}' and buffer_pH='{1}' ", EDGEID, phbuff)
        Dim rows() As DataRow
        rows = Efd.Tables("YSIPreTripCalib_PH").Select(exp_o)
        If rows.Length > 0 Then
            rows(0).Item("span") = value
        End If
    End Sub

    'Return mv value from YSIPreTripCalib_PH table as EDGEID.
    ''' <summary>
    ''' Get mv value match with EDGEID
    ''' </summary>
    Public Function GetmVvaluepH(ByVal EDGEID As String, ByVal phBuff As String) As String
        ' Returns the mv text of the first YSIPreTripCalib_PH row matching both the parent id and
        ' the buffer pH, or an empty string when no row matches.
        Dim mVvalue As String
        Dim exp_o As String = String.Format("EDGE_parent_rowID='{0}' and buffer_pH='{1}' ", EDGEID, phBuff)
        Dim rows() As DataRow
        rows = Efd.Tables("YSIPreTripCalib_PH").Select(exp_o)
        If rows.Length > 0 Then
            mVvalue = rows(0).Item("mv").ToString()
        Else
            mVvalue = String.Empty
        End If
        Return mVvalue
    End Function

#End Region


End Class
