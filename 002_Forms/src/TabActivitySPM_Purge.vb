' Sets up a purge activity tab on TabActivitySPM_Controller. The constructor passes the type name,
' the purge activity and table identifiers and "dt_purge" to the base class. The three overrides
' register column pairings, displayed columns and completeness checks through dmProxy. Unlike the
' water-level tab, it implements no row-receiving interface, and its captions are literal English
' strings rather than resource lookups.
Imports SyreRa.EDGE
Imports SyreRa.EDGE.GenericForms

Public Class TabActivitySPM_Purge
    Inherits TabActivitySPM_Controller

    Public Sub New()
        MyBase.New(GetType(TabActivitySPM_Purge).Name, FormatInfoEQEDD.ACTIVITY_Purge, FormatInfoEQEDD.TABLE_Purge, "dt_purge")
    End Sub

    Protected Overrides Sub InitializeMappingMasters()
        dmProxy.AddMappingMaster("sys_loc_code", "sys_loc_code")
        ' Neither "scheduled_task_code" nor "task_code" is among the columns registered in
        ' InitializeColumnsMaster.
        dmProxy.AddMappingMaster("scheduled_task_code", "task_code")
    End Sub

    Protected Overrides Sub InitializeColumnsMaster()

        dmProxy.ShowColumnMaster("sys_loc_code", GetType(String), "Location Code", False)
        dmProxy.ShowColumnMaster_RefValue("sys_loc_code", "Location Name", FormatInfoEQEDD.TABLE_Location, FormatInfoEQEDD.FIELD_LocationNameKey)
        ' start_date and end_date are the only Date columns; volume, rate and depth stay String,
        ' each followed by its own unit column.
        dmProxy.ShowColumnMaster("start_date", GetType(Date), "Start Date", False)
        dmProxy.ShowColumnMaster("depth_to_water", GetType(String), "Depth To Water", False)
        dmProxy.ShowColumnMaster("depth_unit", GetType(String), "Depth Unit", False)
        dmProxy.ShowColumnMaster("purge_vol", GetType(String), "Vol Purged", False)
        dmProxy.ShowColumnMaster("purge_vol_unit", GetType(String), "Vol Purged Unit", False)
        dmProxy.ShowColumnMaster("purge_rate", GetType(String), "Purge Rate", False)
        dmProxy.ShowColumnMaster("purge_rate_unit", GetType(String), "Purge Rate Unit", False)
        dmProxy.ShowColumnMaster("purge_method", GetType(String), "Purge Method", False)
        dmProxy.ShowColumnMaster("end_date", GetType(Date), "End Date", False)
        dmProxy.ShowColumnMaster("remark", GetType(String), "Remark", False)

    End Sub

    Protected Overrides Sub InitializeCompletnessChecks()

        ' Only sys_loc_code uses AddCompletnessCheckAll; start_date and remark use
        ' AddCompletnessCheckOne, and end_date and the purge measurements get no check at all.
        dmProxy.AddCompletnessCheckAll("sys_loc_code")
        dmProxy.AddCompletnessCheckOne("start_date")
        dmProxy.AddCompletnessCheckOne("remark")

    End Sub

End Class
