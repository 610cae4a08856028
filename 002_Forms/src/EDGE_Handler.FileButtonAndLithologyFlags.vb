' Supplies grid-handler logic for EDD tables: cell-edit hooks that forward a dependent cell to
' edp.AfterCellUpdate, a file-picker button that writes file metadata into the bound row, row ID
' generation, and many predicates that report whether a column exists and holds a value. The
' refresh hooks and Grid_ClickCellButton take sender, e and edp typed as Object, so member access
' on them is resolved late, at run time. PopulatedFileFields calls SetRowID, which calls GetNewID,
' so each attached file stamps a fresh row ID. IsPopulateLithology ORs twelve column checks. The
' blow-count, recovery and drill-parameter checks also raise shared Boolean flags as a side
' effect, and isPopulatedDrillParam only reads its flag, so those checks must run before it.
Imports System.Text
Imports System.IO
Imports System.Security.Cryptography
Imports SyreRa.EDP
Imports SyreRa.Common.Extensions
Imports SyreRa.EDGE.Extensions
Imports SyreRa.EDGE
Imports SyreRa.EDGE.Utilities
Imports SyreRa.EDGE.Extra

Partial Public Class EDGE_Handler
	Inherits EddCustomHandler

#Region "File Upload Functions"

	''' <summary>
	''' When any of the six listed columns of a row is edited, the same row's segment_type cell is
	''' passed to edp.AfterCellUpdate. The key is lower-cased first, so "Start_Depth" matches
	''' "start_depth". Edits to other columns, segment_type included, do nothing here.
	''' </summary>
	Private Sub WellConstruction_Refresh(ByVal sender As Object, ByVal e As Object, ByVal edp As Object)
		Select Case e.Cell.Column.Key.ToLower
			Case "start_depth"
				edp.AfterCellUpdate(sender, e.Cell.Row.Cells.Item("segment_type"))
			Case "end_depth"
				edp.AfterCellUpdate(sender, e.Cell.Row.Cells.Item("segment_type"))
			Case "material_type_code"
				edp.AfterCellUpdate(sender, e.Cell.Row.Cells.Item("segment_type"))
			Case "inner_diameter"
				edp.AfterCellUpdate(sender, e.Cell.Row.Cells.Item("segment_type"))
			Case "outer_diameter"
				edp.AfterCellUpdate(sender, e.Cell.Row.Cells.Item("segment_type"))
			Case "diameter_unit"
				edp.AfterCellUpdate(sender, e.Cell.Row.Cells.Item("segment_type"))
		End Select
	End Sub

	''' <summary>
	''' Uses the same pattern as WellConstruction_Refresh: an edit to any of the five datum columns
	''' forwards the row's datum_start_date cell to edp.AfterCellUpdate, and other columns are
	''' ignored.
	''' </summary>
	Private Sub Well_Refresh(ByVal sender As Object, ByVal e As Object, ByVal edp As Object)
		Select Case e.Cell.Column.Key.ToLower
			Case "datum_value", "datum_unit", "step_or_linear", "datum_collection_method_code", "datum_desc"
				edp.AfterCellUpdate(sender, e.Cell.Row.Cells.Item("datum_start_date"))
		End Select
	End Sub

	''' <summary>
	''' Any dialog result other than Cancel proceeds. The clicked cell receives only the file name,
	''' so D:\logs\bore.pdf becomes bore.pdf. The full path and the DataRow behind the grid row go
	''' to PopulatedFileFields.
	''' </summary>
	Public Overrides Sub Grid_ClickCellButton(ByVal sender As Object, ByVal e As Object, ByVal edp As Object)
		Dim fileDialog As New OpenFileDialog
		fileDialog.Title = "Select File"
		' The filter is a list of description|pattern pairs, and the first pair, All Files, is the
		' one shown by default.
		fileDialog.Filter = "All Files (*.*)|*.*|PDF Files (*.pdf)|*.pdf|Image Files (*.jpg; *jpeg; *.bmp; *.png; *.gif)|*.jpg; *.jpeg; *.bmp; *.png; *.gif"

		If fileDialog.ShowDialog <> DialogResult.Cancel Then
			e.Cell.Value = Path.GetFileName(fileDialog.FileName)
			PopulatedFileFields(e.Cell.Row.ListObject.Row, fileDialog.FileName)
		End If
	End Sub

	''' <summary>
	''' If the path exists, this fills file_type, file_date, EDGE_rowID and content. If the path is
	''' gone, file_type, file_date and content become DBNull and the existing row ID is kept.
	''' </summary>
	Public Sub PopulatedFileFields(ByVal fileRow As DataRow, ByVal filename As String)
		With fileRow
			If File.Exists(filename) Then
				' Path.GetExtension keeps the leading dot and the original case, so bore.PDF
				' yields ".PDF". That value is stored directly when the Files_v1 column has no
				' lookup.
				Dim extensionCol As EddColumn = CType(Files_v1.Columns("file_type"), EddColumn)
				Dim drv() As DataRowView
				If extensionCol.Lookup Is Nothing Then
					.Item("file_type") = Path.GetExtension(filename)
				Else
					' FindRows matches against the lookup view's sort key, and the first match's
					' file_type value is used. With no match, the code falls back to the raw
					' extension, as in the no-lookup case.
					drv = extensionCol.Lookup.FindRows(Path.GetExtension(filename))
					If drv.Length > 0 Then
						.Item("file_type") = drv(0).Item("file_type")
					Else
						fileRow("file_type") = Path.GetExtension(filename)
					End If
				End If
				' The file's creation time is stored, not its last-write time.
				.Item("file_date") = File.GetCreationTime(filename)
				' Each successful attach issues a new ID, so choosing a file again for the same
				' row replaces its EDGE_rowID.
				SetRowID(fileRow)

				' The stream is opened and closed, and nothing is read from it. Because it is
				' opened outside the Try, a locked or unreadable file throws here, before content
				' is written, while file_type, file_date and the row ID are already set.
				Dim fstream As New FileStream(filename, FileMode.Open, FileAccess.Read)
				Try
					Dim encoding As New System.Text.UnicodeEncoding()

					' content holds a reference, not the file's bytes: the text "edp.file::"
					' followed by the full path, encoded as UTF-16 little-endian without a
					' byte-order mark and then as Base64. Any exception here is swallowed, leaving
					' content unchanged.
					.Item("content") = Convert.ToBase64String(encoding.GetBytes("edp.file::" + filename))
				Catch ex As Exception
				Finally
					' Finally releases the file handle whether or not the Try body threw.
					fstream.Close()
				End Try
			Else
				.Item("file_type") = DBNull.Value
				.Item("file_date") = DBNull.Value
				.Item("content") = DBNull.Value
			End If
		End With
	End Sub

	''' <summary>
	''' Builds an ID of the form 1-&lt;computer id&gt;-&lt;ticks&gt;, where ticks count
	''' 100-nanosecond units of the local clock. IDs from one machine differ only if the calls land
	''' on different ticks.
	''' </summary>
	Public Shared Function GetNewID() As String
		Return "1-" + SyreRa.Registration.MachineInfo.ComputerId().ToString() + "-" + DateTime.Now.Ticks.ToString()
	End Function

	''' <summary>
	''' Only tables that carry an EDGE_rowID column receive an ID; rows of other tables are left as
	''' they are.
	''' </summary>
	Public Sub SetRowID(ByRef row As DataRow)
		If row.Table.Columns.Contains("EDGE_rowID") Then
			row("EDGE_rowID") = GetNewID()
		End If
	End Sub

#End Region

#Region "Populated Functions"
	''' <summary>
	''' IsNull throws if the table lacks water_level_depth, unlike the Contains-guarded checks
	''' further down.
	''' </summary>
	Public Function CheckWaterLevel(ByVal eddRow As DataRow) As Boolean
		Return Not eddRow.IsNull("water_level_depth")
	End Function
	Public Function CheckPurgeVolumn(ByVal eddRow As DataRow) As Boolean
		Return Not eddRow.IsNull("purge_vol")
	End Function

	''' <summary>
	''' DBNull.Value is a single shared instance, so the reference comparison is a null test.
	''' Reading a missing column throws instead of returning False.
	''' </summary>
	Public Function IsPopulatedType(ByVal eddRow As DataRow) As Boolean
		If eddRow.Item("ContaminationType") IsNot DBNull.Value Then
			Return True
		End If
		Return False
	End Function

	Public Function IsPopulatedSmell(ByVal eddRow As DataRow) As Boolean
		If eddRow.Item("ContaminationSmell") IsNot DBNull.Value Then
			Return True
		End If
		Return False
	End Function

	Public Function IsPopulatedVisual(ByVal eddRow As DataRow) As Boolean
		If eddRow.Item("ContaminationVisual") IsNot DBNull.Value Then
			Return True
		End If
		Return False
	End Function


	Public Function IsPopulatedHumidity(ByVal eddRow As DataRow) As Boolean
		If eddRow.Item("Humidity") IsNot DBNull.Value Then
			Return True
		End If
		Return False
	End Function

	Public Function IsPopulatedPID(ByVal eddRow As DataRow) As Boolean
		If eddRow.Item("PID") IsNot DBNull.Value Then
			Return True
		End If
		Return False
	End Function


	Public Function IsPopulatedLEL(ByVal eddRow As DataRow) As Boolean
		If eddRow.Item("LEL") IsNot DBNull.Value Then
			Return True
		End If
		Return False
	End Function
	''' <summary>
	''' This check is the reverse of its neighbours: it returns True when inner_diameter is DBNull
	''' and False when the column holds a value.
	''' </summary>
	Public Function IsPopulatedInner(ByVal eddRow As DataRow) As Boolean
		If eddRow.Item("inner_diameter") Is DBNull.Value Then
			Return True
		End If
		Return False
	End Function

#End Region

#Region "Central Landing"

	''' <summary>
	''' VB's Or does not short-circuit, so all twelve checks run every time. The result is True if
	''' at least one listed column exists and is non-null, and a table with none of these columns
	''' gives False.
	''' </summary>
	Public Function IsPopulateLithology(ByVal eddRow As DataRow) As Boolean
		If IsClassifications(eddRow) Or _
			Ismaterial(eddRow) Or _
			Isgeounit1(eddRow) Or _
			Isgeounit2(eddRow) Or _
			IsCustom1(eddRow) Or _
			IsCustom2(eddRow) Or _
			IsCustom3(eddRow) Or _
			IsCustom4(eddRow) Or _
			IsCustom5(eddRow) Or _
			Isremark_2(eddRow) Or _
			Isconsolidated(eddRow) Or _
			IsObservation(eddRow) Then
			Return True
		End If
		Return False
	End Function
	''' <summary>
	''' Each check in this group returns False for a missing column instead of throwing, so it can
	''' run against any table.
	''' </summary>
	Public Function IsClassifications(ByVal eddRow As DataRow) As Boolean
		If eddRow.Table.Columns.Contains("Classifications") Then
			Return Not eddRow.IsNull("Classifications")
		End If
		Return False
	End Function
	Public Function Ismaterial(ByVal eddRow As DataRow) As Boolean
		If eddRow.Table.Columns.Contains("material") Then
			Return Not eddRow.IsNull("material")
		End If
		Return False
	End Function
	Public Function Isgeounit1(ByVal eddRow As DataRow) As Boolean
		If eddRow.Table.Columns.Contains("geo_unit_code_1") Then
			Return Not eddRow.IsNull("geo_unit_code_1")
		End If
		Return False
	End Function
	Public Function Isgeounit2(ByVal eddRow As DataRow) As Boolean
		If eddRow.Table.Columns.Contains("geo_unit_code_2") Then
			Return Not eddRow.IsNull("geo_unit_code_2")
		End If
		Return False
	End Function
	Public Function IsCustom1(ByVal eddRow As DataRow) As Boolean
		If eddRow.Table.Columns.Contains("custom_field_1") Then
			Return Not eddRow.IsNull("custom_field_1")
		End If
		Return False
	End Function
	Public Function IsCustom2(ByVal eddRow As DataRow) As Boolean
		If eddRow.Table.Columns.Contains("custom_field_2") Then
			Return Not eddRow.IsNull("custom_field_2")
		End If
		Return False
	End Function
	Public Function IsCustom3(ByVal eddRow As DataRow) As Boolean
		If eddRow.Table.Columns.Contains("custom_field_3") Then
			Return Not eddRow.IsNull("custom_field_3")
		End If
		Return False
	End Function
	Public Function IsCustom4(ByVal eddRow As DataRow) As Boolean
		If eddRow.Table.Columns.Contains("custom_field_4") Then
			Return Not eddRow.IsNull("custom_field_4")
		End If
		Return False
	End Function
	Public Function IsCustom5(ByVal eddRow As DataRow) As Boolean
		If eddRow.Table.Columns.Contains("custom_field_5") Then
			Return Not eddRow.IsNull("custom_field_5")
		End If
		Return False
	End Function

	Public Function Isremark_2(ByVal eddRow As DataRow) As Boolean
		If eddRow.Table.Columns.Contains("remark_2") Then
			Return Not eddRow.IsNull("remark_2")
		End If
		Return False
	End Function
	Public Function Isconsolidated(ByVal eddRow As DataRow) As Boolean
		If eddRow.Table.Columns.Contains("consolidated_yn") Then
			Return Not eddRow.IsNull("consolidated_yn")
		End If
		Return False
	End Function
	Public Function IsObservation(ByVal eddRow As DataRow) As Boolean
		If eddRow.Table.Columns.Contains("Observation") Then
			Return Not eddRow.IsNull("Observation")
		End If
		Return False
	End Function
	''' <summary>
	''' The flag is set as soon as the column exists, even when the value is null. Nothing in these
	''' methods resets it, so once True it stays True for later rows.
	''' </summary>
	Public Function IsGeoSampleBlowCount1(ByVal eddRow As DataRow) As Boolean
		If eddRow.Table.Columns.Contains("blowcount1") Then
			isPopulatedSampleParamBool = True
			Return Not eddRow.IsNull("blowcount1")
		End If
		Return False
	End Function

	Public Function IsGeoSampleBlowCount2(ByVal eddRow As DataRow) As Boolean
		If eddRow.Table.Columns.Contains("blowcount2") Then
			isPopulatedSampleParamBool = True
			Return Not eddRow.IsNull("blowcount2")
		End If
		Return False
	End Function

	Public Function IsGeoSampleBlowCount3(ByVal eddRow As DataRow) As Boolean
		If eddRow.Table.Columns.Contains("blowcount3") Then
			isPopulatedSampleParamBool = True
			Return Not eddRow.IsNull("blowcount3")
		End If
		Return False
	End Function

	Public Function IsGeoSampleBlowCount4(ByVal eddRow As DataRow) As Boolean
		If eddRow.Table.Columns.Contains("blowcount4") Then
			isPopulatedSampleParamBool = True
			Return Not eddRow.IsNull("blowcount4")
		End If
		Return False
	End Function

	''' <summary>
	''' percent_recovery raises the same sample flag as the blow-count checks.
	''' </summary>
	Public Function IsGeoSamplePercentRecovery(ByVal eddRow As DataRow) As Boolean
		If eddRow.Table.Columns.Contains("percent_recovery") Then
			isPopulatedSampleParamBool = True
			Return Not eddRow.IsNull("percent_recovery")
		End If
		Return False
	End Function

	Public Function IsGeoSampleRecoveryLength(ByVal eddRow As DataRow) As Boolean
		If eddRow.Table.Columns.Contains("recovery_length") Then
			isPopulatedSampleParamBool = True
			Return Not eddRow.IsNull("recovery_length")
		End If
		Return False
	End Function

	''' <summary>
	''' The row argument is ignored. The result is whatever the conditional_dt_drill_parameter_*
	''' calls left in the shared flag on earlier calls.
	''' </summary>
	Function isPopulatedDrillParam(ByVal eddRow As System.Data.DataRow) As Boolean
		Return isPopulatedDrillParamBool
	End Function

	''' <summary>
	''' Both conditions are required: the column must exist and map_param must equal
	''' "dt_drill_parameter". And does not short-circuit, so both tests are evaluated. When they
	''' pass, the drill flag is raised whether or not downforce holds a value.
	''' </summary>
	Function conditional_dt_drill_parameter_1(ByVal eddRow As System.Data.DataRow) As Boolean
		'downforce
		If eddRow.Table.Columns.Contains("downforce") And map_param = "dt_drill_parameter" Then
			isPopulatedDrillParamBool = True
			Return Not eddRow.IsNull("downforce")
		End If
		Return False
	End Function

	Function conditional_dt_drill_parameter_2(ByVal eddRow As System.Data.DataRow) As Boolean
		'hammer
		If eddRow.Table.Columns.Contains("hammer") And map_param = "dt_drill_parameter" Then
			isPopulatedDrillParamBool = True
			Return Not eddRow.IsNull("hammer")
		End If
		Return False
	End Function

	''' <summary>
	''' blowcount1 is also tested by IsGeoSampleBlowCount1, but this version is gated by map_param
	''' and sets the drill flag instead of the sample flag.
	''' </summary>
	Function conditional_dt_drill_parameter_3(ByVal eddRow As System.Data.DataRow) As Boolean
		'blowcount1
		If eddRow.Table.Columns.Contains("blowcount1") And map_param = "dt_drill_parameter" Then
			isPopulatedDrillParamBool = True
			Return Not eddRow.IsNull("blowcount1")
		End If
		Return False
	End Function

	Function conditional_dt_drill_parameter_4(ByVal eddRow As System.Data.DataRow) As Boolean
		'blowcount2
		If eddRow.Table.Columns.Contains("blowcount2") And map_param = "dt_drill_parameter" Then
			isPopulatedDrillParamBool = True
			Return Not eddRow.IsNull("blowcount2")
		End If
		Return False
	End Function

	Function conditional_dt_drill_parameter_5(ByVal eddRow As System.Data.DataRow) As Boolean
		'blowcount3
		If eddRow.Table.Columns.Contains("blowcount3") And map_param = "dt_drill_parameter" Then
			isPopulatedDrillParamBool = True
			Return Not eddRow.IsNull("blowcount3")
		End If
		Return False
	End Function

	Function conditional_dt_drill_parameter_6(ByVal eddRow As System.Data.DataRow) As Boolean
		'blowcount4
		If eddRow.Table.Columns.Contains("blowcount4") And map_param = "dt_drill_parameter" Then
			isPopulatedDrillParamBool = True
			Return Not eddRow.IsNull("blowcount4")
		End If
		Return False
	End Function

	Function conditional_dt_drill_parameter_7(ByVal eddRow As System.Data.DataRow) As Boolean
		'percent_recovery
		If eddRow.Table.Columns.Contains("percent_recovery") And map_param = "dt_drill_parameter" Then
			isPopulatedDrillParamBool = True
			Return Not eddRow.IsNull("percent_recovery")
		End If
		Return False
	End Function

	''' <summary>
	''' recovery_length is also shared with the sample checks; here only isPopulatedDrillParamBool
	''' changes.
	''' </summary>
	Function conditional_dt_drill_parameter_8(ByVal eddRow As System.Data.DataRow) As Boolean
		'recovery_length
		If eddRow.Table.Columns.Contains("recovery_length") And map_param = "dt_drill_parameter" Then
			isPopulatedDrillParamBool = True
			Return Not eddRow.IsNull("recovery_length")
		End If
		Return False
	End Function

	''' <summary>
	''' param_1 through param_6 follow the same rule: column present and mapping matched raise the
	''' flag, and the return value reports only whether the cell is non-null.
	''' </summary>
	Function conditional_dt_drill_parameter_9(ByVal eddRow As System.Data.DataRow) As Boolean
		'param_1
		If eddRow.Table.Columns.Contains("param_1") And map_param = "dt_drill_parameter" Then
			isPopulatedDrillParamBool = True
			Return Not eddRow.IsNull("param_1")
		End If
		Return False
	End Function

	Function conditional_dt_drill_parameter_10(ByVal eddRow As System.Data.DataRow) As Boolean
		'param_2
		If eddRow.Table.Columns.Contains("param_2") And map_param = "dt_drill_parameter" Then
			isPopulatedDrillParamBool = True
			Return Not eddRow.IsNull("param_2")
		End If
		Return False
	End Function

	Function conditional_dt_drill_parameter_11(ByVal eddRow As System.Data.DataRow) As Boolean
		'param_3
		If eddRow.Table.Columns.Contains("param_3") And map_param = "dt_drill_parameter" Then
			isPopulatedDrillParamBool = True
			Return Not eddRow.IsNull("param_3")
		End If
		Return False
	End Function

	Function conditional_dt_drill_parameter_12(ByVal eddRow As System.Data.DataRow) As Boolean
		'param_4
		If eddRow.Table.Columns.Contains("param_4") And map_param = "dt_drill_parameter" Then
			isPopulatedDrillParamBool = True
			Return Not eddRow.IsNull("param_4")
		End If
		Return False
	End Function

	Function conditional_dt_drill_parameter_13(ByVal eddRow As System.Data.DataRow) As Boolean
		'param_5
		If eddRow.Table.Columns.Contains("param_5") And map_param = "dt_drill_parameter" Then
			isPopulatedDrillParamBool = True
			Return Not eddRow.IsNull("param_5")
		End If
		Return False
	End Function

	Function conditional_dt_drill_parameter_14(ByVal eddRow As System.Data.DataRow) As Boolean
		'param_6
		If eddRow.Table.Columns.Contains("param_6") And map_param = "dt_drill_parameter" Then
			isPopulatedDrillParamBool = True
			Return Not eddRow.IsNull("param_6")
		End If
		Return False
	End Function

#End Region


End Class
