' Sets up the water level tab of the activity controller: which source fields feed which table
' columns, the columns shown with their headers, and the completeness rules for each row. It also
' accepts rows sent from another tab. Only a TabFieldSamples sender is accepted, and the rows are
' then handed to the base controller's row processing.
Option Explicit On

Imports System.Collections.Generic

Imports SyreRa.Common.Collections
Imports EDGE.ApplicationUtilities
Imports EDGE.FormOrganization
Imports EDGE.KeyedCodes
Imports EDGE.ModelUtilities
Imports SyreRa.Common.ExceptionTools
Imports EDGE.ModelUtilities.SystemLocations
Imports EDGE.DataMapping
Imports EDGE.ControlUtilities
Imports SyreRa.Common.NumberTools
Imports SyreRa.Common
Imports EDGE.ModelUtilities.Equipments

Namespace SyreRa.EDGE
Public Class TabActivitySPM_WaterLevel
	Inherits TabActivitySPM_Controller
	Implements IReceiverDataRow

#Region " Initialization "
	Public Sub New()
		MyBase.New(GetType(TabActivitySPM_WaterLevel).Name, _
		 FormatInfoEQEDD.ACTIVITY_WaterLevel, _
		 FormatInfoEQEDD.TABLE_WaterLevel, _
		 "dt_water_level")
	End Sub

	''' <summary>
	''' In each pair the second name is one of the columns listed below, so sampler values go to
	''' technician and unit values go to depth_unit.
	''' </summary>
	Protected Overrides Sub InitializeMappingMasters()
		dmProxy.AddMappingMaster("sys_loc_code", "sys_loc_code")
		dmProxy.AddMappingMaster("scheduled_task_code", "task_code")
		dmProxy.AddMappingMaster("sampler", "technician")
		dmProxy.AddMappingMaster("unit", "depth_unit")
	End Sub

	Protected Overrides Sub InitializeColumnsMaster()
		dmProxy.ShowColumnMaster("sys_loc_code", GetType(String), "Location Code", False)
		dmProxy.ShowColumnMaster_RefValue("sys_loc_code", "Location Name", FormatInfoEQEDD.TABLE_Location, FormatInfoEQEDD.FIELD_LocationNameKey)
		dmProxy.ShowColumnMaster("measurement_date", GetType(DateTime), "Date", False)
		dmProxy.ShowColumnMaster("historical_reference_elev", GetType(String), "Ref. Elevation", False)
		dmProxy.ShowColumnMaster("water_level_depth", GetType(String), "Depth To Water", False)
		dmProxy.ShowColumnMaster("depth_unit", GetType(String), "Depth Unit", False)
		dmProxy.ShowColumnMaster("water_level_elev", GetType(String), "GW Elevation", False)
		dmProxy.ShowColumnMaster("dip_or_elevation", GetType(String), "Dip/Elev", False)
		dmProxy.ShowColumnMaster("dry_indicator_yn", GetType(String), "Dry?", False)
		dmProxy.ShowColumnMaster("measured_depth_of_well", GetType(String), "Measured Well Depth", False)
		dmProxy.ShowColumnMaster("measurement_method", GetType(String), "Measurement Method", False)
		dmProxy.ShowColumnMaster("technician", GetType(String), "Measured By", False)
		dmProxy.ShowColumnMaster("remark", GetType(String), "Remark", False)

		' Registers Y and N as the true and false values for yes_no_values.
		dmProxy.ShowColumnMaster_Boolean_Enum("yes_no_values", "Y", "N")
	End Sub

	''' <summary>
	''' The first three fields use the All variant. The other four use the One variant, which by its
	''' name is satisfied when at least one of depth, elevation, the dry flag or remark is filled.
	''' </summary>
	Protected Overrides Sub InitializeCompletnessChecks()
		dmProxy.AddCompletnessCheckAll("sys_loc_code")
		dmProxy.AddCompletnessCheckAll("measurement_date")
		dmProxy.AddCompletnessCheckAll("technician")
		dmProxy.AddCompletnessCheckOne("water_level_depth")
		dmProxy.AddCompletnessCheckOne("water_level_elev")
		dmProxy.AddCompletnessCheckOne("dry_indicator_yn")
		dmProxy.AddCompletnessCheckOne("remark")
	End Sub
#End Region

#Region " IDataReceiverRow "

	''' <summary>
	''' Checks the sender first. An unsupported sender shows a warning and returns False without
	''' touching listOfRows; otherwise the result is whatever the base processing returns.
	''' </summary>
	Public Overloads Function ReceiveRows(ByRef sender As Object, ByRef listOfRows As List(Of System.Data.DataRow)) As Boolean Implements SyreRa.EDGE.IReceiverDataRow.ReceiveRows
		If Not CanReceiveRows(sender, listOfRows) Then
			Message.Show("Unable to receive rows, unsupported sender", Message.Type.Warning, "", MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
			ReceiveRows = False
		Else
			ReceiveRows = MyBase.Process_ReceiveRows(sender, listOfRows)
		End If
	End Function

	''' <summary>
	''' Decides on the sender's type alone; listOfRows is not examined. The result is typed Object
	''' but only ever holds True or False.
	''' </summary>
	Public Overloads Function CanReceiveRows(ByRef sender As Object, ByRef listOfRows As List(Of System.Data.DataRow)) As Object Implements SyreRa.EDGE.IReceiverDataRow.CanReceiveRows
		If TypeOf sender Is TabFieldSamples Then
			CanReceiveRows = True
		Else
			CanReceiveRows = False
		End If
	End Function

#End Region

End Class
End Namespace
