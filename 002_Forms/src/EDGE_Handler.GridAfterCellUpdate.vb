' Keeps dependent cells of an editable data grid in step after a user edits a cell.
' Grid_AfterCellUpdate reads the table name behind the edited row and hands the event to that
' table's refresh routine. Each routine then passes other cells of the same row back to
' edp.AfterCellUpdate, so those cells are processed again whenever one of their input columns
' changes. Option Strict Off lets e, edp and the row objects be called late-bound.
Option Strict Off
Option Explicit On

Imports SyreRa.EDP
Imports System.Windows.Forms
Imports SyreRa.Common.ExtensionMethods
Imports System.Drawing
Imports SyreRa.EDGE.BaseForms
Imports Infragistics.Win.UltraWinEditors
Imports Infragistics.Win.UltraWinGrid
Imports Infragistics.Win.UltraWinTabControl
Imports Infragistics.Win.UltraWinToolbars
Imports SyreRa.EDGE.FieldParsers


Partial Public Class EDGE_Handler
    Inherits SyreRa.EDP.EddCustomHandler

#Region "PublicMembers"

    ''' <summary>
    ''' Skipped while IsLoading is set, and only runs when well_volume has a value. If
    ''' well_volumes_to_purge is null its parse fails and leaves the multiplier at 0, so the stored
    ''' volume is 0. For example, 2.5 with a null count gives 0.
    ''' </summary>
    Private Sub EDGE_CALC03(ByVal e As System.Data.DataColumnChangeEventArgs)
        If Not IsLoading Then
            Dim purge_vol_calc As Decimal = 0
            Dim purge_volume_dec As Decimal = 0
            Dim purge_to_dec As Decimal = 0
            If Not e.Row.IsNull("well_volume") Then
                With e.Row
                    ' Or rather than OrElse means both sides are always evaluated, so the second
                    ' TryParse runs even when the column is null.
                    If Decimal.TryParse(.Item("well_volume").ToString(), purge_volume_dec) AndAlso (Decimal.TryParse(.Item("well_volumes_to_purge").ToString(), purge_to_dec) Or .IsNull("well_volumes_to_purge")) Then
                        purge_vol_calc = purge_volume_dec * purge_to_dec
                        purge_vol_calc = Math.Round(purge_vol_calc, 2)
                        If purge_vol_calc < 9999999 Then
                            ' Below the limit the value is stored as its full text. For
                            ' example, 2.5 * 3 = 7.5 stays "7.5", and 1234567.89 stays
                            ' "1234567.89".
                            Dim purge_vol_leftchar As String = purge_vol_calc.ToString()
                            .Item("purge_vol_calc") = purge_vol_leftchar
                        Else
                            ' At or above the limit the Decimal itself is stored instead of its
                            ' text.
                            .Item("purge_vol_calc") = purge_vol_calc
                        End If

                    End If
                End With
            End If
        End If
    End Sub

    ''' <summary>
    ''' Compares the text of the row's first column with each indicator prefix and returns True on
    ''' the first match. An empty indicator list gives False.
    ''' </summary>
    Private Function IsCommentRow(row As DataRow) As Boolean
        Dim commentIndicators() As String = Efd.CommentIndicator
        For Each indicator As String In commentIndicators
            If row(0).ToString().StartsWith(indicator) Then
                Return True
            End If
        Next
        Return False
    End Function

    Public Overrides Sub Grid_AfterCellUpdate(ByVal sender As System.Object, ByVal e As Object, ByVal edp As Object)

        Try

            ' Routing depends on the name of the DataTable behind the grid row. Edits in tables
            ' not listed below do nothing.
            Dim Table As String = CType(e.cell.row.listObject, DataRowView).DataView.Table.TableName
            Select Case Table

                Case "FieldResults_v1"
                    FieldResults_Refresh(sender, e, edp)

                Case "FieldSample_v1"
                    FieldSample_Refresh(sender, e, edp)

                Case "Location_v1"
                    Location_Refresh(sender, e, edp)

                Case "WellConstruction_v1"
                    WellConstruction_Refresh(sender, e, edp)

                Case "Well_v1"
                    Well_Refresh(sender, e, edp)

            End Select

        Catch ex As Exception
            ' Any failure, including a late-bound member that does not exist, is shown to the user
            ' and not thrown further.
            MessageBox.Show(ex.Message)
        End Try

    End Sub
#End Region

    ''' <summary>
    ''' Whenever the location, analyte, unit, matrix, detect or limit columns change, result_value
    ''' is passed back through edp.
    ''' </summary>
    Private Sub FieldResults_Refresh(ByVal sender As System.Object, ByVal e As Object, ByVal edp As Object)

        Select Case e.Cell.Column.Key.ToLower()
            Case "sys_loc_code", "cas_rn", "result_unit", "sample_matrix_code"
                edp.AfterCellUpdate(sender, e.Cell.Row.Cells.Item("result_value"))

            Case "detect_flag", "qualifier", "quantitation_limit"
                edp.AfterCellUpdate(sender, e.Cell.Row.Cells.Item("result_value"))

        End Select
    End Sub

    Private Sub FieldSample_Refresh(ByVal sender As System.Object, ByVal e As Object, ByVal edp As Object)
        Select Case e.Cell.Column.Key.ToLower()
            Case "sample_type_code"
                edp.AfterCellUpdate(sender, e.Cell.Row.Cells.Item("sys_loc_code"))
                edp.AfterCellUpdate(sender, e.Cell.Row.Cells.Item("parent_sample_code"))

            Case "sample_date"
                edp.AfterCellUpdate(sender, e.Cell.Row.Cells.Item("sys_sample_code"))

            ' The column-changed event for sys_sample_code is raised on the underlying EddTable
            ' first. The grid cell is refreshed only after that, so it sees the table's updated
            ' state.
            Case "sys_loc_code"
                Dim row As DataRow = e.cell.row.listobject.row
                CType(row.Table, EddTable).OnColumnChanged(row, row.Table.Columns("sys_sample_code"))
                edp.AfterCellUpdate(sender, e.Cell.Row.Cells.Item("sys_sample_code"))

            Case "start_depth", "end_depth", "depth_unit", "sample_matrix_code"
                edp.AfterCellUpdate(sender, e.Cell.Row.Cells.Item("sys_sample_code"))
        End Select
    End Sub


    ''' <summary>
    ''' A change to any datum field makes datum_start_date go through edp again.
    ''' </summary>
    Private Sub Location_Refresh(ByVal sender As System.Object, ByVal e As Object, ByVal edp As Object)
        Select Case e.Cell.Column.Key.ToLower()
            Case "datum_value", "datum_unit", "step_or_linear", "datum_collection_method_code", "datum_desc"
                edp.AfterCellUpdate(sender, e.Cell.Row.Cells.Item("datum_start_date"))
        End Select

    End Sub

End Class
