' Sets up a water-level activity tab on top of TabActivitySPM_Controller. The constructor gives
' the base class the type name, the water-level activity and table identifiers from
' FormatInfoEQEDD, and the name "dt_water_level". Three overrides then register column pairings,
' displayed columns and completeness checks through the inherited dmProxy. The tab also takes rows
' pushed from elsewhere through IReceiverDataRow: ReceiveRows first asks CanReceiveRows and passes
' the rows to the inherited Process_ReceiveRows only when the sender is a TabFieldSamples.
Imports SyreRa.EDGE
Imports SyreRa.EDGE.GenericForms

Namespace Forms

    Public Class TabActivitySPM_WaterLevel
        Inherits TabActivitySPM_Controller
        Implements IReceiverDataRow

        Public Sub New()
            MyBase.New(GetType(TabActivitySPM_WaterLevel).Name, FormatInfoEQEDD.ACTIVITY_WaterLevel, FormatInfoEQEDD.TABLE_WaterLevel, "dt_water_level")
        End Sub

        Protected Overrides Sub InitializeMappingMasters()
            dmProxy.AddMappingMaster("sys_loc_code", "sys_loc_code")
            ' The first pair uses the same name on both sides, but the others differ:
            ' "scheduled_task_code" to "task_code", "sampler" to "technician" and "unit" to
            ' "depth_unit". The last two second names match columns registered in
            ' InitializeColumnsMaster.
            dmProxy.AddMappingMaster("scheduled_task_code", "task_code")
            dmProxy.AddMappingMaster("sampler", "technician")
            dmProxy.AddMappingMaster("unit", "depth_unit")
        End Sub

        Protected Overrides Sub InitializeColumnsMaster()

            dmProxy.ShowColumnMaster("sys_loc_code", GetType(String), My.Resources.LocationCode, False)
            ' Registers a second column on the same "sys_loc_code" key, passing the location table
            ' and its name field, so the code appears once as stored and once alongside a name
            ' from that table.
            dmProxy.ShowColumnMaster_RefValue("sys_loc_code", My.Resources.LocationName, FormatInfoEQEDD.TABLE_Location, FormatInfoEQEDD.FIELD_LocationNameKey)
            ' This is the only Date-typed column; depths, elevations and well depth are all
            ' registered as String.
            dmProxy.ShowColumnMaster("measurement_date", GetType(Date), My.Resources.Dates, False)
            dmProxy.ShowColumnMaster("historical_reference_elev", GetType(String), My.Resources.RefElevation, False)
            dmProxy.ShowColumnMaster("water_level_depth", GetType(String), My.Resources.DepthToWater, False)
            dmProxy.ShowColumnMaster("depth_unit", GetType(String), My.Resources.DepthUnit, False)
            dmProxy.ShowColumnMaster("water_level_elev", GetType(String), My.Resources.GWElevation, False)
            dmProxy.ShowColumnMaster("dip_or_elevation", GetType(String), My.Resources.DipElev, False)
            dmProxy.ShowColumnMaster("dry_indicator_yn", GetType(String), My.Resources.Dry, False)
            dmProxy.ShowColumnMaster("measured_depth_of_well", GetType(String), My.Resources.MeasuredWellDepth, False)
            dmProxy.ShowColumnMaster("measurement_method", GetType(String), My.Resources.MeasurementMethod, False)
            dmProxy.ShowColumnMaster("technician", GetType(String), My.Resources.MeasuredBy, False)
            dmProxy.ShowColumnMaster("remark", GetType(String), My.Resources.Remark, False)
            dmProxy.ShowColumnMaster_Boolean_Enum("yes_no_values", "Y", "N")

        End Sub

        Protected Overrides Sub InitializeCompletnessChecks()

            ' Location, date and technician go through AddCompletnessCheckAll, while the four
            ' columns below go through AddCompletnessCheckOne instead.
            dmProxy.AddCompletnessCheckAll("sys_loc_code")
            dmProxy.AddCompletnessCheckAll("measurement_date")
            dmProxy.AddCompletnessCheckAll("technician")
            dmProxy.AddCompletnessCheckOne("water_level_depth")
            dmProxy.AddCompletnessCheckOne("water_level_elev")
            dmProxy.AddCompletnessCheckOne("dry_indicator_yn")
            dmProxy.AddCompletnessCheckOne("remark")

        End Sub
        ''' <summary>
        ''' Shows msg_UnableToReceiveRows and returns False when CanReceiveRows rejects the call;
        ''' otherwise the result is whatever Process_ReceiveRows returns for the same sender and
        ''' list.
        ''' </summary>
        Public Function ReceiveRows(ByRef sender As Object, ByRef listOfRows As System.Collections.Generic.List(Of System.Data.DataRow)) As Boolean Implements SyreRa.EDGE.IReceiverDataRow.ReceiveRows
            If Not CanReceiveRows(sender, listOfRows) Then
                SyreRa.Common.Message.Show(My.Resources.msg_UnableToReceiveRows)
                Return False
            End If
            Return Process_ReceiveRows(sender, listOfRows)
        End Function
        ''' <summary>
        ''' Declared As Object but returns only True or False, which the Not in ReceiveRows converts
        ''' back to Boolean. listOfRows is never examined, so a TabFieldSamples sender, or any
        ''' subclass of it, is accepted even with an empty list.
        ''' </summary>
        Public Function CanReceiveRows(ByRef sender As Object, ByRef listOfRows As System.Collections.Generic.List(Of System.Data.DataRow)) As Object Implements SyreRa.EDGE.IReceiverDataRow.CanReceiveRows

            If TypeOf (sender) Is TabFieldSamples Then
                Return True
            End If

            Return False
        End Function
    End Class

End Namespace
