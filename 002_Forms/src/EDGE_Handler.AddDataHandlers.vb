' Wires the EDGE_Handler's event handlers into a loaded format definition and reads the per-format
' settings those handlers consult. It stores the connection, the format and the EDGE flag, caches
' each named table in a field, and gives plugin objects a hook. It then attaches column-change,
' new-row and load handlers, some only for EDGE files, some only for non-EDGE files and some only
' when an optional table is present. Next it walks the enumeration types in the schema's '-enum'
' includes to fill settings fields and decide on a few more handlers, reads column settings from
' st_config, loads lookup tables and segment-type remaps, and adds logger-table handlers. Plugins
' get a final hook before one last results handler is attached, and because handlers on one event
' run in the order they are added, the sequence of AddHandler calls is part of the behaviour.
Imports SyreRa.EDP
Imports SyreRa.Common
Imports SyreRa.Common.Data
Imports System.Xml.Schema

Partial Public Class EDGE_Handler
	Inherits EddCustomHandler

#Region "Add Data Handlers"
	Public Overrides Sub AddDataHandlers(ByRef Efd As EddFormatDefinition)
        ' The connection and the format are kept in fields so that the handlers attached below can
        ' reach them when they run later on table events. Me.Efd is the same object the
        ' SpeciesSample lookup reads further down.
        Me.Connection = Efd.package.Connection
        Me.Efd = Efd
        ' IsEdge is decided before anything else because it gates many AddHandler calls below,
        ' including the load-time block, the new-row handlers, the lookup fills and the logger
        ' tables. It is computed once here, so which handlers exist is settled by its value at
        ' this moment.
        Me.IsEdge = DetermineIsEdge()

            'DO NOT add the event handlers in alphabetic order.
            'Add them right after any handler they may rely upon.

            'Normally, you should avoid putting anything in the AddDataHandlers method.
            'All initialization should go in the Initialize method.
            'This should be put here because you need the values in this AddDataHandlers method.
        DataProvider = Efd.tables.Item("DataProvider_v1")
        ' Each table field is filled by name from the format. Facility_Parameter,
        ' Facility_ReadOnly, DrillParameter_geo, Flow and FlowMeasurement are tested against
        ' Nothing before handlers are attached, so a format may leave them out. The other fields
        ' are attached directly with AddHandler and are therefore expected in every format that
        ' uses this handler.
        FieldResults_v1 = Efd.tables.Item("FieldResults_v1")
        Location_v1 = Efd.tables.Item("Location_v1")
        LocationParameter_v1 = Efd.tables.Item("LocationParameter_v1")
        Equipment_v1 = Efd.tables.Item("Equipment_v1")
        EDGE_Historical = Efd.tables.Item("EDGE_Historical")
        Activity_History = Efd.tables.Item("Activity_History")
        ' contractMagSPM_Bottles, EDGE_Historical and Activity_History get no column handlers in
        ' this method. They are attached only to the BeforeDataLoad and AfterDataLoad pair further
        ' down.
        contractMagSPM_Bottles = Efd.tables.Item("ContractMagSPM_Bottles")
        Facility_Parameter = Efd.tables.Item("Facility_Parameter")
        FieldSample_v1 = Efd.tables.Item("FieldSample_v1")
        Task_v1 = Efd.tables.Item("Task_v1")
        SafetyTable = Efd.tables.Item("SafetyMeeting")
        SoilGas = Efd.tables.Item("SoilGas")
        Well_v1 = Efd.tables.Item("Well_v1")
        WaterLevel_v1 = Efd.tables.Item("WaterLevel_v1")
        Note = Efd.tables.Item("Note")
        WaterLevel_Purge = Efd.tables.Item("WaterLevel_Purge")
        Well_Redevelopment = Efd.tables.Item("Well_Redevelopment")
        DrillActivity = Efd.tables.Item("DrillActivity_v1")
        sampleCOCspm = Efd.tables.Item("SampleCOCSPM_v1")
        Files_v1 = Efd.tables.Item("Files_v1")
        WellConstruction_v1 = Efd.tables.Item("WellConstruction_v1")
        Lithology_field_geo = Efd.tables.Item("lithology_field_geo")
        Facility_ReadOnly = Efd.tables.Item("Facility_ReadOnly")
        DrillParameter = Efd.tables.Item("DrillParameter")
        DrillParameter_geo = Efd.tables.Item("drilling_parameter_geo")
        Flow = Efd.tables.Item("Flow")
        FlowMeasurement = Efd.tables.Item("Flow_Measurement")
        GeoSample_v1 = Efd.tables.Item("GeoSample_v1")
        YSIPreTripCalib_PH = Efd.tables.Item("YSIPreTripCalib_PH")
        Equip_Calibration = Efd.tables.Item("Equip_Calibration")
        YSIPreTripCalib_ORP = Efd.tables.Item("YSIPreTripCalib_ORP")
        Op_Check_PH_ORP_COND = Efd.tables.Item("Op_Check_PH_ORP_COND")
        Op_Check_DO = Efd.tables.Item("Op_Check_DO")
        Measurement_equipment = Efd.tables.Item("Measurement_equipment")
        Op_Check_Turb = Efd.tables.Item("Op_Check_Turb")
        YSIPreTripCalib_DO = Efd.tables.Item("YSIPreTripCalib_DO")
        YSIPreTripCalib_Temp = Efd.tables.Item("YSIPreTripCalib_Temp")
        YSIPreTripCalib_SpCond = Efd.tables.Item("YSIPreTripCalib_SpCond")
        ' Efd.Tables and Efd.tables are the same member, because Visual Basic names are not
        ' case-sensitive.
        FieldSample_MultiLocation = Efd.Tables.Item("FieldSample_MultiLocation")
        Op_Check_General = Efd.Tables.Item("Op_Check_General")

        ' plugin is typed As Object, so BeforeAddDataHandlers and AfterAddDataHandlers are bound
        ' late, at run time. Each object in _PluginHandlerObjects needs a public member of that
        ' name that accepts the format, or the call raises a missing-member error.
        Dim plugin As Object

            ' Plugins are detected after the table fields are set and before any handler is
            ' attached. Each plugin's BeforeAddDataHandlers therefore sees the cached tables but
            ' none of this class's handlers, and a handler it adds to one of these events runs
            ' ahead of the ones added below.
            DetectPluginHandlerObjects()
            For Each plugin In _PluginHandlerObjects
            plugin.BeforeAddDataHandlers(Efd)
        Next

            'Code to add event handlers.
            'Make sure the handler named exists.
        AddHandler YSIPreTripCalib_PH.ColumnChanged, AddressOf CheckYSIPreTripCalib_PH
        ' Each calibration and operating-check table gets its own ColumnChanged check. The same
        ' ten tables are also given BeforeDataLoad and AfterDataLoad handlers further down.
        AddHandler Equip_Calibration.ColumnChanged, AddressOf CheckEquip_Calibration
        AddHandler YSIPreTripCalib_ORP.ColumnChanged, AddressOf CheckYSIPreTripCalib_ORP
        AddHandler Op_Check_PH_ORP_COND.ColumnChanged, AddressOf CheckOp_Check_PH_ORP_COND
        AddHandler Op_Check_DO.ColumnChanged, AddressOf CheckOp_Check_DO
        AddHandler Measurement_equipment.ColumnChanged, AddressOf CheckMeasurement_equipment
        AddHandler Op_Check_Turb.ColumnChanged, AddressOf CheckOp_Check_Turb
        AddHandler YSIPreTripCalib_DO.ColumnChanged, AddressOf CheckYSIPreTripCalib_DO
        AddHandler YSIPreTripCalib_Temp.ColumnChanged, AddressOf CheckYSIPreTripCalib_Temp
        AddHandler YSIPreTripCalib_SpCond.ColumnChanged, AddressOf CheckYSIPreTripCalib_SpCond
        ' Handler order only matters among handlers on one event of one table. Moving an
        ' AddHandler for one table relative to another table's does not change which handler runs
        ' first, since each table raises only its own events.
        AddHandler FieldResults_v1.ColumnChanged, AddressOf CheckFieldResults_v1
        AddHandler WaterLevel_v1.ColumnChanged, AddressOf CheckWaterLevel_v1
        ' Well_Redevelopment gets a second ColumnChanged handler,
        ' WellRedevelopment_ColumnChanging, in the guarded block further down. That handler
        ' therefore runs after CheckWell_Redevelopment for the same edit.
        AddHandler WaterLevel_Purge.ColumnChanged, AddressOf CheckWaterLevel_Purge
        AddHandler Well_Redevelopment.ColumnChanged, AddressOf CheckWell_Redevelopment
        AddHandler DrillActivity.ColumnChanged, AddressOf CheckDrillActivity
        AddHandler Location_v1.ColumnChanged, AddressOf CheckLocation_v1
        ' Location_v1 gets a ColumnChanging handler, CheckLocation_v1a, beside its ColumnChanged
        ' check. FieldSample_v1, FieldResults_v1, FlowMeasurement and the optional water tables
        ' below are given the same kind of pair.
        AddHandler Location_v1.ColumnChanging, AddressOf CheckLocation_v1a
        AddHandler LocationParameter_v1.ColumnChanged, AddressOf CheckLocationParameter_v1
        AddHandler Well_v1.ColumnChanged, AddressOf CheckWell_v1
        ' Handlers on the same event run in the order they are added. CheckFieldSample_v1 runs
        ' first, then SampleCodeGeneration, then COCAutoSelect, CheckBelleVo and
        ' FieldSampleDataCheck when the settings below add them.
        AddHandler FieldSample_v1.ColumnChanged, AddressOf CheckFieldSample_v1
        ' SampleCodeGeneration is attached whatever the loading state, unlike TaskCodeGeneration
        ' below, which waits on the loading test.
        AddHandler FieldSample_v1.ColumnChanged, AddressOf SampleCodeGeneration
        ' As with a DataTable, ColumnChanging is raised before an edit is stored and ColumnChanged
        ' after it. The before_value_change handlers therefore see the proposed value, and the
        ' checks above see the stored one.
        AddHandler FieldSample_v1.ColumnChanging, AddressOf CheckFieldSample_v1_before_value_change
        AddHandler FieldResults_v1.ColumnChanging, AddressOf CheckFieldResults_v1_before_value_change
        ' FieldSample_MultiLocation gets only this column check here. Its load handling is
        ' RefreshFieldSampleMultiLocationData on AfterDataLoad, not the shared AfterDataLoad, and
        ' it gets no BeforeDataLoad.
        AddHandler FieldSample_MultiLocation.ColumnChanged, AddressOf CheckFieldSampleMultiLocation
        ' SafetyTopicPopulate is the first ColumnChanged handler on SafetyTable. When the block
        ' below also adds AutoPopulateFacilityName, topic population runs before facility-name
        ' population for the same edit.
        AddHandler SafetyTable.ColumnChanged, AddressOf SafetyTopicPopulate

        ' IsLoading is read only here. The handlers in this block are not added later when loading
        ' ends, so a non-EDGE format wired during a load does not get them from this method.
        If Not IsLoading OrElse IsEdge Then
                'Only add these handlers if we are NOT loading data 
                '  OR if working with IS_EDGE data files.  These data files 
                '  need to behave as if the data is changing even if it just
                '  being loaded in order to populate values not stored
                '  within the database.
            AddHandler Task_v1.ColumnChanged, AddressOf TaskCodeGeneration
            AddHandler Equipment_v1.ColumnChanged, AddressOf CheckEquipment_v1
            ' Facility_Parameter is optional. When it is absent, AutoPopulateParamUnitAndParamCode
            ' is simply not attached.
            If Facility_Parameter IsNot Nothing Then AddHandler Facility_Parameter.ColumnChanged, AddressOf AutoPopulateParamUnitAndParamCode
            ' AutoPopulateFacilityName is hung on SafetyTable but is gated on Facility_ReadOnly.
            ' It and FillFacility are added together or skipped together.
            If Facility_ReadOnly IsNot Nothing Then
                AddHandler SafetyTable.ColumnChanged, AddressOf AutoPopulateFacilityName
                AddHandler Facility_ReadOnly.ColumnChanged, AddressOf FillFacility
            End If
        End If

        ' These geology and well-construction checks are attached whether or not data is loading,
        ' unlike the block above.
        AddHandler GeoSample_v1.ColumnChanged, AddressOf CheckGeoSample
        AddHandler WellConstruction_v1.ColumnChanged, AddressOf CheckWellConstruction_v1
            AddHandler Lithology_field_geo.ColumnChanged, AddressOf Checklithology_field_geo
            ' DrillParameter_geo is optional. Its column check and both load handlers are attached
            ' only together.
            If DrillParameter_geo IsNot Nothing Then
                AddHandler DrillParameter_geo.ColumnChanged, AddressOf CheckDrillParameter_geo
                AddHandler DrillParameter_geo.BeforeDataLoad, AddressOf BeforeDataLoad 'Stop ChangedEvent when only Loading
                AddHandler DrillParameter_geo.AfterDataLoad, AddressOf AfterDataLoad 'Stop ChangedEvent when only Loading
            End If

            ' The two flow tables are treated as a unit: if either is missing, neither gets column
            ' handlers here. The AfterFlowLoad and AfterFlowMeasureLoad handlers further down use
            ' the same test, so all five flow handlers appear together or not at all.
            If Flow IsNot Nothing AndAlso FlowMeasurement IsNot Nothing Then
                AddHandler Flow.ColumnChanged, AddressOf Flow_ColumnChanged
                ' FlowMeasurement gets both a ColumnChanged and a ColumnChanging handler, while
                ' Flow gets only the changed one.
                AddHandler FlowMeasurement.ColumnChanged, AddressOf FlowMeasure_ColumnChanged
                AddHandler FlowMeasurement.ColumnChanging, AddressOf FlowMeasure_ColumnChanging
            End If
            If Efd.tables.Item("Well_Redevelopment") IsNot Nothing Then
                AddHandler CType(Efd.tables.Item("Well_Redevelopment"), EddTable).ColumnChanged, AddressOf WellRedevelopment_ColumnChanging
                AddHandler CType(Efd.tables.Item("Well_Redevelopment"), EddTable).BeforeDataLoad, AddressOf BeforeDataLoad
                AddHandler CType(Efd.tables.Item("Well_Redevelopment"), EddTable).BeforeDataLoad, AddressOf AfterDataLoad
            End If
            ' The tables given BeforeDataLoad in this run are given AfterDataLoad in the next run,
            ' in a different order. The order between tables does not matter because each table
            ' raises only its own load events.
            AddHandler YSIPreTripCalib_PH.BeforeDataLoad, AddressOf BeforeDataLoad
            AddHandler Equip_Calibration.BeforeDataLoad, AddressOf BeforeDataLoad
            AddHandler Op_Check_PH_ORP_COND.BeforeDataLoad, AddressOf BeforeDataLoad
            AddHandler Op_Check_DO.BeforeDataLoad, AddressOf BeforeDataLoad
            AddHandler Measurement_equipment.BeforeDataLoad, AddressOf BeforeDataLoad
            AddHandler Op_Check_Turb.BeforeDataLoad, AddressOf BeforeDataLoad
            AddHandler YSIPreTripCalib_DO.BeforeDataLoad, AddressOf BeforeDataLoad
            AddHandler YSIPreTripCalib_ORP.BeforeDataLoad, AddressOf BeforeDataLoad
            AddHandler YSIPreTripCalib_Temp.BeforeDataLoad, AddressOf BeforeDataLoad
            AddHandler YSIPreTripCalib_SpCond.BeforeDataLoad, AddressOf BeforeDataLoad
            ' Facility_ReadOnly is optional, so its load handler is guarded as in the handler
            ' block above. Its closing handler is AfterFacilityDataLoad rather than the shared
            ' AfterDataLoad.
            If Facility_ReadOnly IsNot Nothing Then AddHandler Facility_ReadOnly.BeforeDataLoad, AddressOf BeforeDataLoad
            AddHandler EDGE_Historical.BeforeDataLoad, AddressOf BeforeDataLoad
            AddHandler Activity_History.BeforeDataLoad, AddressOf BeforeDataLoad
            AddHandler contractMagSPM_Bottles.BeforeDataLoad, AddressOf BeforeDataLoad  'SPM 6.0 IS_EDGE
            AddHandler FieldSample_v1.BeforeDataLoad, AddressOf BeforeDataLoad  'GWT-5056
            AddHandler Lithology_field_geo.BeforeDataLoad, AddressOf BeforeDataLoad  'GWT-5056
            AddHandler WaterLevel_Purge.BeforeDataLoad, AddressOf BeforeDataLoad  'GWT-5056
            AddHandler Well_Redevelopment.BeforeDataLoad, AddressOf BeforeDataLoad  'GWT-5056
            AddHandler DrillActivity.BeforeDataLoad, AddressOf BeforeDataLoad  'GWT-5056
            AddHandler Files_v1.BeforeDataLoad, AddressOf BeforeDataLoad  'GWT-5056
            AddHandler WellConstruction_v1.BeforeDataLoad, AddressOf BeforeDataLoad  'GWT-5056
            AddHandler Location_v1.BeforeDataLoad, AddressOf BeforeDataLoad  'GWT-5056
            AddHandler LocationParameter_v1.BeforeDataLoad, AddressOf BeforeDataLoad
            AddHandler Equipment_v1.BeforeDataLoad, AddressOf BeforeDataLoad
            AddHandler Task_v1.BeforeDataLoad, AddressOf BeforeDataLoad
            AddHandler FieldResults_v1.BeforeDataLoad, AddressOf BeforeDataLoad
            ' AfterDataLoad is attached per table, mirroring the BeforeDataLoad list above.
            AddHandler YSIPreTripCalib_PH.AfterDataLoad, AddressOf AfterDataLoad
            AddHandler Equip_Calibration.AfterDataLoad, AddressOf AfterDataLoad
            AddHandler YSIPreTripCalib_ORP.AfterDataLoad, AddressOf AfterDataLoad
            AddHandler Op_Check_PH_ORP_COND.AfterDataLoad, AddressOf AfterDataLoad
            AddHandler Op_Check_DO.AfterDataLoad, AddressOf AfterDataLoad
            AddHandler Measurement_equipment.AfterDataLoad, AddressOf AfterDataLoad
            AddHandler Op_Check_Turb.AfterDataLoad, AddressOf AfterDataLoad
            AddHandler YSIPreTripCalib_DO.AfterDataLoad, AddressOf AfterDataLoad
            AddHandler YSIPreTripCalib_Temp.AfterDataLoad, AddressOf AfterDataLoad
            AddHandler YSIPreTripCalib_SpCond.AfterDataLoad, AddressOf AfterDataLoad
            AddHandler Location_v1.AfterDataLoad, AddressOf AfterDataLoad
            AddHandler LocationParameter_v1.AfterDataLoad, AddressOf AfterDataLoad
            AddHandler Equipment_v1.AfterDataLoad, AddressOf AfterDataLoad
            AddHandler FieldSample_v1.AfterDataLoad, AddressOf AfterDataLoad
            AddHandler WaterLevel_Purge.AfterDataLoad, AddressOf AfterDataLoad
            AddHandler Well_Redevelopment.AfterDataLoad, AddressOf AfterDataLoad
            AddHandler DrillActivity.AfterDataLoad, AddressOf AfterDataLoad
            AddHandler Lithology_field_geo.AfterDataLoad, AddressOf AfterDataLoad
            AddHandler Files_v1.AfterDataLoad, AddressOf AfterDataLoad
            AddHandler WellConstruction_v1.AfterDataLoad, AddressOf AfterDataLoad
            If Facility_ReadOnly IsNot Nothing Then AddHandler Facility_ReadOnly.AfterDataLoad, AddressOf AfterFacilityDataLoad
            AddHandler EDGE_Historical.AfterDataLoad, AddressOf AfterDataLoad
            AddHandler Activity_History.AfterDataLoad, AddressOf AfterDataLoad
            AddHandler contractMagSPM_Bottles.AfterDataLoad, AddressOf AfterDataLoad  'SPM 6.0  IS_EDGE
            AddHandler Task_v1.AfterDataLoad, AddressOf AfterDataLoad
            AddHandler FieldResults_v1.AfterDataLoad, AddressOf AfterDataLoad
            ' FieldSample_MultiLocation's only load handler is its refresh, so it does not go
            ' through the shared AfterDataLoad.
            AddHandler FieldSample_MultiLocation.AfterDataLoad, AddressOf RefreshFieldSampleMultiLocationData
        ' For EDGE files, RefreshChecks is added after AfterDataLoad on FieldResults_v1, so it
        ' runs second when results finish loading. Non-EDGE files instead get AfterResultsLoad,
        ' attached at the very end of the method after the plugin hook.
        If IsEdge Then
            AddHandler FieldResults_v1.AfterDataLoad, AddressOf RefreshChecks
        End If
        AddHandler WaterLevel_v1.AfterDataLoad, AddressOf AfterDataLoad
            If Flow IsNot Nothing AndAlso FlowMeasurement IsNot Nothing Then
                ' The flow load handlers use the same guard as the flow column handlers above, so
                ' a format with only one of the two flow tables gets none of them.
                AddHandler Flow.AfterDataLoad, AddressOf AfterFlowLoad
                AddHandler FlowMeasurement.AfterDataLoad, AddressOf AfterFlowMeasureLoad
            End If

            ' From here on, optional tables are tested with Contains and cast to EddTable before
            ' their handlers are added, so formats without them are left without these handlers.
            ' DNAPL_SAMPLING_NAME is a constant naming one such table.
            If Efd.Tables.Contains(DNAPL_SAMPLING_NAME) Then
                AddHandler CType(Efd.Tables(DNAPL_SAMPLING_NAME), EddTable).ColumnChanging, AddressOf CheckWaterLevel_Custom_v1_Updating
                AddHandler CType(Efd.Tables(DNAPL_SAMPLING_NAME), EddTable).ColumnChanged, AddressOf CheckWaterLevel_Custom_v1_Updated
            End If

            ' The changed handler is added before the changing one here. The two are separate
            ' events, so this order does not affect when each handler runs.
            If Efd.Tables.Contains("WaterQuality_v1") Then
                AddHandler CType(Efd.Tables("WaterQuality_v1"), EddTable).ColumnChanged, AddressOf WaterQuality_v1_Updated
                AddHandler CType(Efd.Tables("WaterQuality_v1"), EddTable).ColumnChanging, AddressOf WaterQuality_v1_Updating
            End If

            ' Survey_Info_v2 gets BeforeDataLoad, its own column check and AfterDataLoad, like the
            ' fixed tables above.
            If Efd.Tables.Contains("Survey_Info_v2") Then
                AddHandler CType(Efd.Tables("Survey_Info_v2"), EddTable).BeforeDataLoad, AddressOf BeforeDataLoad
                AddHandler CType(Efd.Tables("Survey_Info_v2"), EddTable).ColumnChanged, AddressOf CheckSurvey_Info_v2
                AddHandler CType(Efd.Tables("Survey_Info_v2"), EddTable).AfterDataLoad, AddressOf AfterDataLoad
            End If

            If Efd.Tables.Contains("SiteInspection_UST_Tank_v1") Then
                ' Both tank tables share NewTankRecord, which is raised as each new row is created
                ' rather than when a value changes.
                AddHandler CType(Efd.Tables("SiteInspection_UST_Tank_v1"), EddTable).TableNewRow, AddressOf NewTankRecord
            End If

            If Efd.Tables.Contains("SiteInspection_AST_Tank_v1") Then
                AddHandler CType(Efd.Tables("SiteInspection_AST_Tank_v1"), EddTable).TableNewRow, AddressOf NewTankRecord
            End If

            If Efd.Tables.Contains("SpeciesSample") Then
                ' SpeciesSample is reached through Me.Efd, the field assigned at the top, which is
                ' the same object as the parameter.
                AddHandler Me.Efd.Tables("SpeciesSample").ColumnChanged, AddressOf CheckSpeciesSample
            End If

            ' Everything from the schema walk through the segment remaps sits in one Try. The
            ' first exception shows a message and skips the rest of the block, including
            ' st_config, the EDGE new-row handlers, the lookup fills and the segment values. The
            ' logger and field-check handlers after the Catch are still added.
            Try
                ' These two flags are set during the walk but acted on only after it. If several
                ' enum includes define the same type, the last value read decides whether the
                ' handler is added, and it is added at most once.
                Dim IxrarioCheck As Boolean = False
                Dim BelleVoCheck As Boolean = False
                For Each inc As XmlSchemaInclude In Efd.Schema.Includes
                    ' Only includes whose location contains '-enum' in any letter case are read,
                    ' so 'Site-ENUM.xsd' qualifies. Every item of such an include is cast to
                    ' XmlSchemaSimpleType with restriction content, so an item of any other kind
                    ' throws and ends the walk through the outer Catch.
                    If inc.SchemaLocation.ToLower.Contains("-enum") Then 'the name needs to be changed if other enums are added for EDGE to this extension
                        For Each itm As XmlSchemaObject In inc.Schema.Items
                            ' Type names are matched exactly and case-sensitively, and types with
                            ' other names are ignored. A later include overwrites a setting taken
                            ' from an earlier one, except for the lists, which append unless they
                            ' are cleared.
                            Select Case CType(itm, XmlSchemaSimpleType).Name
                                Case "action_levels" 'not reading much of the enum yet other than the enumeration facets
                                    ' Every non-empty enumeration value becomes one ActionLevel
                                    ' appended to actionLevelsList. The list is not cleared here,
                                    ' so levels from several enum includes accumulate, and blank
                                    ' values are skipped before any object is built.
                                    For Each bb As XmlSchemaObject In CType(CType(itm, XmlSchemaSimpleType).Content, XmlSchemaSimpleTypeRestriction).Facets
                                        If bb.GetType.Name = "XmlSchemaEnumerationFacet" Then
                                            Dim alv As String = CType(bb, XmlSchemaEnumerationFacet).Value.Trim
                                            If alv.Length = 0 Then
                                                Continue For
                                            End If

                                            Dim level As ActionLevel = New ActionLevel(alv)
                                            Dim loc As String = String.Empty
                                            ' The first extra, non-schema attribute on the facet,
                                            ' whatever its name, supplies the level's Location
                                            ' after trimming, and a blank attribute leaves
                                            ' Location unset. For example, a facet valued 'AL1'
                                            ' that carries one such attribute ' MW-01 ' yields a
                                            ' level 'AL1' located at 'MW-01'.
                                            If CType(bb, XmlSchemaEnumerationFacet).UnhandledAttributes IsNot Nothing AndAlso CType(bb, XmlSchemaEnumerationFacet).UnhandledAttributes.Length > 0 Then
                                                loc = CType(bb, XmlSchemaEnumerationFacet).UnhandledAttributes(0).Value.Trim
                                                If loc.Length > 0 Then
                                                    level.Location = loc
                                                End If
                                            End If
                                            actionLevelsList.Add(level)
                                        End If
                                    Next
                                ' Single-value settings like this take the first enumeration facet
                                ' whose trimmed value is not empty, then stop. Facets '', ' S1 '
                                ' and 'S2' set schemaSPM to 'S1', and if every facet is blank the
                                ' field keeps its earlier value.
                                Case "sampleid_spm"
                                    For Each bb As XmlSchemaObject In CType(CType(itm, XmlSchemaSimpleType).Content, XmlSchemaSimpleTypeRestriction).Facets
                                        If bb.GetType.Name = "XmlSchemaEnumerationFacet" Then
                                            Dim sv As String = CType(bb, XmlSchemaEnumerationFacet).Value.Trim
                                            If sv.Length > 0 Then
                                                schemaSPM = sv
                                                Exit For
                                            End If
                                        End If
                                    Next

                                Case "normalsampletypecode"
                                    For Each bb As XmlSchemaObject In CType(CType(itm, XmlSchemaSimpleType).Content, XmlSchemaSimpleTypeRestriction).Facets
                                        If bb.GetType.Name = "XmlSchemaEnumerationFacet" Then
                                            Dim sv As String = CType(bb, XmlSchemaEnumerationFacet).Value.Trim
                                            If sv.Length > 0 Then
                                                normalType = sv
                                                Exit For
                                            End If
                                        End If
                                    Next

                                ' filtered_id keeps the raw trimmed text rather than a parsed
                                ' flag, so the code that reads it decides what values such as 'Y'
                                ' mean.
                                Case "use_filtered_in_sampleid"
                                    For Each bb As XmlSchemaObject In CType(CType(itm, XmlSchemaSimpleType).Content, XmlSchemaSimpleTypeRestriction).Facets
                                        If bb.GetType.Name = "XmlSchemaEnumerationFacet" Then
                                            Dim sv As String = CType(bb, XmlSchemaEnumerationFacet).Value.Trim
                                            If sv.Length > 0 Then
                                                filtered_id = sv
                                                Exit For
                                            End If
                                        End If
                                    Next

                                Case "composite_check"
                                    For Each bb As XmlSchemaObject In CType(CType(itm, XmlSchemaSimpleType).Content, XmlSchemaSimpleTypeRestriction).Facets
                                        If bb.GetType.Name = "XmlSchemaEnumerationFacet" Then
                                            Dim sv As String = CType(bb, XmlSchemaEnumerationFacet).Value.Trim
                                            If sv.Length > 0 Then
                                                Comp_Check = sv
                                                Exit For
                                            End If
                                        End If
                                    Next

                                Case "COCAutoSelect"
                                    ' This flag is read only for EDGE files and only from the
                                    ' first enumeration facet, since the loop exits after that
                                    ' facet whatever its value. 'Y', 'y' or 'TRUE' add
                                    ' COCAutoSelect to FieldSample_v1.ColumnChanged after
                                    ' SampleCodeGeneration; any other value adds nothing.
                                    If IsEdge Then
                                        For Each bb As XmlSchemaObject In CType(CType(itm, XmlSchemaSimpleType).Content, XmlSchemaSimpleTypeRestriction).Facets
                                            If bb.GetType.Name <> "XmlSchemaEnumerationFacet" Then Continue For

                                            Dim sv As String = CType(bb, XmlSchemaEnumerationFacet).Value.Trim.ToLower
                                            If sv.Equals("y") OrElse sv.Equals("true") Then
                                                AddHandler FieldSample_v1.ColumnChanged, AddressOf COCAutoSelect
                                            End If

                                            Exit For
                                        Next
                                    End If

                                Case "SPMDateCheck"
                                    If IsEdge Then
                                        For Each bb As XmlSchemaObject In CType(CType(itm, XmlSchemaSimpleType).Content, XmlSchemaSimpleTypeRestriction).Facets
                                            If bb.GetType.Name <> "XmlSchemaEnumerationFacet" Then Continue For

                                            Dim sv As String = CType(bb, XmlSchemaEnumerationFacet).Value.Trim.ToLower
                                            ' Unlike the flags that are only ever switched on,
                                            ' performSpmDateCheck is assigned either way. A value
                                            ' such as 'n' turns it off even if an earlier include
                                            ' turned it on, and for non-EDGE files the field is
                                            ' left as it was.
                                            performSpmDateCheck = sv.Equals("y") OrElse sv.Equals("true")
                                            Exit For
                                        Next
                                    End If

                                Case "geo_sample_id"
                                    For Each bb As XmlSchemaObject In CType(CType(itm, XmlSchemaSimpleType).Content, XmlSchemaSimpleTypeRestriction).Facets
                                        If bb.GetType.Name = "XmlSchemaEnumerationFacet" Then
                                            Dim sv As String = CType(bb, XmlSchemaEnumerationFacet).Value.Trim
                                            If sv.Length > 0 Then
                                                ' geoSchemaId, like schemaID and locationSchemaID
                                                ' below, keeps the trimmed text of its first
                                                ' non-empty facet, with no further checking here.
                                                geoSchemaId = sv
                                                Exit For
                                            End If
                                        End If
                                    Next

                                Case "generate_equipment"
                                    For Each bb As XmlSchemaObject In CType(CType(itm, XmlSchemaSimpleType).Content, XmlSchemaSimpleTypeRestriction).Facets
                                        If bb.GetType.Name <> "XmlSchemaEnumerationFacet" Then Continue For

                                        Dim sv As String = CType(bb, XmlSchemaEnumerationFacet).Value.Trim.ToLower
                                        If sv.Equals("y") OrElse sv.Equals("true") Then
                                            ' This setting only ever sets its flag to True; 'n'
                                            ' leaves whatever value the field already had. As with
                                            ' the other flags, only the first enumeration facet is
                                            ' read.
                                            generateEquipment = True
                                        End If

                                        Exit For
                                    Next

                                Case "SolinstGoldCreateLevelSeries"
                                    For Each bb As XmlSchemaObject In CType(CType(itm, XmlSchemaSimpleType).Content, XmlSchemaSimpleTypeRestriction).Facets
                                        If bb.GetType.Name <> "XmlSchemaEnumerationFacet" Then Continue For

                                        Dim sv As String = CType(bb, XmlSchemaEnumerationFacet).Value.Trim.ToLower
                                        ' This setting works the other way round. Only 'n' or
                                        ' 'false' switch the field off, and any other first value,
                                        ' including 'y', leaves it unchanged.
                                        If sv.Equals("n") OrElse sv.Equals("false") Then
                                            solinstGoldCreateLevelSeries = False
                                        End If

                                        Exit For
                                    Next

                                Case "cocid_generation"
                                    For Each bb As XmlSchemaObject In CType(CType(itm, XmlSchemaSimpleType).Content, XmlSchemaSimpleTypeRestriction).Facets
                                        If bb.GetType.Name = "XmlSchemaEnumerationFacet" Then
                                            Dim sv As String = CType(bb, XmlSchemaEnumerationFacet).Value.Trim
                                            If sv.Length > 0 Then
                                                schemaCOCId = sv
                                                Exit For
                                            End If
                                        End If
                                    Next

                                Case "sampleid_date_format"
                                    For Each bb As XmlSchemaObject In CType(CType(itm, XmlSchemaSimpleType).Content, XmlSchemaSimpleTypeRestriction).Facets
                                        If bb.GetType.Name = "XmlSchemaEnumerationFacet" Then
                                            Dim sv As String = CType(bb, XmlSchemaEnumerationFacet).Value.Trim
                                            If sv.Length > 0 Then
                                                ' sampleid_date_format and cocid_date_format fill
                                                ' two separate fields, schemaDate and cocDate. Both
                                                ' keep the raw text, and the pattern is applied by
                                                ' the code that builds the IDs.
                                                schemaDate = sv
                                                Exit For
                                            End If
                                        End If
                                    Next

                                Case "cocid_date_format"
                                    For Each bb As XmlSchemaObject In CType(CType(itm, XmlSchemaSimpleType).Content, XmlSchemaSimpleTypeRestriction).Facets
                                        If bb.GetType.Name = "XmlSchemaEnumerationFacet" Then
                                            Dim sv As String = CType(bb, XmlSchemaEnumerationFacet).Value.Trim
                                            If sv.Length > 0 Then
                                                cocDate = sv
                                                Exit For
                                            End If
                                        End If
                                    Next

                                Case "sampleid_date_to_end"
                                    For Each bb As XmlSchemaObject In CType(CType(itm, XmlSchemaSimpleType).Content, XmlSchemaSimpleTypeRestriction).Facets
                                        If bb.GetType.Name = "XmlSchemaEnumerationFacet" Then
                                            Dim sv As String = CType(bb, XmlSchemaEnumerationFacet).Value.Trim
                                            If sv.Length > 0 Then
                                                schemaDateToEnd = sv
                                                Exit For
                                            End If
                                        End If
                                    Next


                                Case "coc_export"
                                    For Each bb As XmlSchemaObject In CType(CType(itm, XmlSchemaSimpleType).Content, XmlSchemaSimpleTypeRestriction).Facets
                                        If bb.GetType.Name = "XmlSchemaEnumerationFacet" Then
                                            Dim sv As String = CType(bb, XmlSchemaEnumerationFacet).Value.Trim
                                            If sv.Length > 0 Then
                                                cocCreateEnum = sv
                                                Exit For
                                            End If
                                        End If
                                    Next

                                Case "actionlevel_matrixcheck"
                                    For Each bb As XmlSchemaObject In CType(CType(itm, XmlSchemaSimpleType).Content, XmlSchemaSimpleTypeRestriction).Facets
                                        If bb.GetType.Name = "XmlSchemaEnumerationFacet" Then
                                            Dim sv As String = CType(bb, XmlSchemaEnumerationFacet).Value.Trim
                                            If sv.Length > 0 Then
                                                ' Boolean.TryParse accepts only 'True' or 'False' in
                                                ' any letter case. Any other value, such as 'Y' or
                                                ' '1', makes the Else branch set
                                                ' schemaActionLevelMatrixCheck to False.
                                                If Boolean.TryParse(sv, schemaActionLevelMatrixCheck) Then
                                                Else
                                                    schemaActionLevelMatrixCheck = False
                                                End If
                                                Exit For
                                            End If
                                        End If
                                    Next

                                Case "equipment_persistence_by_type"
                                    ' The list is cleared each time this type is met, so only the
                                    ' last enum include that defines it counts. Entries are
                                    ' lowercased and blanks are skipped, so facets 'Field', ' '
                                    ' and 'QC' give 'field' and 'qc'.
                                    equipmentPersistenceSampleTypes.Clear()
                                    For Each facet As XmlSchemaObject In CType(CType(itm, XmlSchemaSimpleType).Content, XmlSchemaSimpleTypeRestriction).Facets
                                        If facet.GetType.Name = "XmlSchemaEnumerationFacet" Then
                                            Dim typeString As String = CType(facet, XmlSchemaEnumerationFacet).Value.Trim.ToLower
                                            If String.IsNullOrEmpty(typeString) Then Continue For

                                            equipmentPersistenceSampleTypes.Add(typeString)
                                        End If
                                    Next

                                Case "UpdateMeasureDatumData"
                                    For Each bb As XmlSchemaObject In CType(CType(itm, XmlSchemaSimpleType).Content, XmlSchemaSimpleTypeRestriction).Facets
                                        If bb.GetType.Name = "XmlSchemaEnumerationFacet" Then
                                            Dim sv As String = CType(bb, XmlSchemaEnumerationFacet).Value.Trim
                                            If sv.Length > 0 Then
                                                ' datumUpdate is stored lowercased, so a facet 'Y'
                                                ' is kept as 'y' and readers must compare against
                                                ' lowercase text.
                                                datumUpdate = sv.ToLower
                                                Exit For
                                            End If
                                        End If
                                    Next

                                Case "field_checks_yn"
                                    For Each fChecks As XmlSchemaObject In CType(CType(itm, XmlSchemaSimpleType).Content, XmlSchemaSimpleTypeRestriction).Facets
                                        If fChecks.GetType.Name <> "XmlSchemaEnumerationFacet" Then Continue For
                                        ' This setting only turns fieldChecks on. The three
                                        ' data-check handlers that depend on it are attached after
                                        ' the Catch, so they are still added when a later step in
                                        ' this Try throws.
                                        Dim fcs As String = CType(fChecks, XmlSchemaEnumerationFacet).Value.Trim.ToLower
                                        If fcs.Equals("y") OrElse fcs.Equals("true") Then
                                            fieldChecks = True
                                        End If
                                        Exit For
                                    Next

                                Case "sampleid_separator"
                                    For Each bb As XmlSchemaObject In CType(CType(itm, XmlSchemaSimpleType).Content, XmlSchemaSimpleTypeRestriction).Facets
                                        If bb.GetType.Name = "XmlSchemaEnumerationFacet" Then
                                            Dim sv As String = CType(bb, XmlSchemaEnumerationFacet).Value.Trim
                                            If sv.Length > 0 Then
                                                ' Only the exact upper-case words UNDERSCORE, DASH,
                                                ' PERIOD and NOTHING are recognised, giving '_',
                                                ' '-', '.' and 'X'. Any other non-empty value, such
                                                ' as 'dash', leaves schemaSep unchanged but still
                                                ' ends the loop, so later facets are not tried.
                                                Select Case sv
                                                    Case "UNDERSCORE"
                                                        schemaSep = "_"
                                                    Case "DASH"
                                                        schemaSep = "-"
                                                    Case "PERIOD"
                                                        schemaSep = "."
                                                    Case "NOTHING"
                                                        schemaSep = "X"
                                                End Select
                                                Exit For
                                            End If
                                        End If
                                    Next

                                Case "sampleid_schema"
                                    For Each bb As XmlSchemaObject In CType(CType(itm, XmlSchemaSimpleType).Content, XmlSchemaSimpleTypeRestriction).Facets
                                        If bb.GetType.Name = "XmlSchemaEnumerationFacet" Then
                                            Dim sv As String = CType(bb, XmlSchemaEnumerationFacet).Value.Trim
                                            If sv.Length > 0 Then
                                                schemaID = sv
                                                Exit For
                                            End If
                                        End If
                                    Next

                                Case "purge_schema"
                                    For Each bb As XmlSchemaObject In CType(CType(itm, XmlSchemaSimpleType).Content, XmlSchemaSimpleTypeRestriction).Facets
                                        If bb.GetType.Name = "XmlSchemaEnumerationFacet" Then
                                            Dim sv As String = CType(bb, XmlSchemaEnumerationFacet).Value.Trim
                                            If sv.Length > 0 Then
                                                purgeSchemaField = sv
                                                Exit For
                                            End If
                                        End If
                                    Next

                                Case "location_schema"
                                    For Each bb As XmlSchemaObject In CType(CType(itm, XmlSchemaSimpleType).Content, XmlSchemaSimpleTypeRestriction).Facets
                                        If bb.GetType.Name = "XmlSchemaEnumerationFacet" Then
                                            Dim sv As String = CType(bb, XmlSchemaEnumerationFacet).Value.Trim
                                            If sv.Length > 0 Then
                                                locationSchemaID = sv
                                                Exit For
                                            End If
                                        End If
                                    Next

                                Case "ConvertKeyFieldsToUpper"
                                    For Each bb As XmlSchemaObject In CType(CType(itm, XmlSchemaSimpleType).Content, XmlSchemaSimpleTypeRestriction).Facets
                                        If bb.GetType.Name = "XmlSchemaEnumerationFacet" Then
                                            Dim sv As String = CType(bb, XmlSchemaEnumerationFacet).Value.Trim
                                            If sv.Length > 0 Then
                                                ConvertToUpper = sv
                                                Exit For
                                            End If
                                        End If
                                    Next
                                Case "water_elevation_calc"
                                     For Each bb As XmlSchemaObject In CType(CType(itm, XmlSchemaSimpleType).Content, XmlSchemaSimpleTypeRestriction).Facets
                                        If bb.GetType.Name = "XmlSchemaEnumerationFacet" Then
                                            Dim sv As String = CType(bb, XmlSchemaEnumerationFacet).Value.Trim
                                            If sv.Length > 0 Then
                                                ' calculateWLElev holds text, not a Boolean, so its
                                                ' meaning is set by the code that reads it.
                                                calculateWLElev = sv
                                                Exit For
                                            End If
                                        End If
                                    Next
                                Case "Landtec_facility"
                                     For Each bb As XmlSchemaObject In CType(CType(itm, XmlSchemaSimpleType).Content, XmlSchemaSimpleTypeRestriction).Facets
                                        If bb.GetType.Name = "XmlSchemaEnumerationFacet" Then
                                            Dim sv As String = CType(bb, XmlSchemaEnumerationFacet).Value.Trim
                                            If sv.Length > 0 Then
                                                enum_landtec_fac = sv
                                                Exit For
                                            End If
                                        End If
                                    Next
                                Case "EDGE_LocTypes"
                                     For Each bb As XmlSchemaObject In CType(CType(itm, XmlSchemaSimpleType).Content, XmlSchemaSimpleTypeRestriction).Facets
                                        If bb.GetType.Name = "XmlSchemaEnumerationFacet" Then
                                            Dim sv As String = CType(bb, XmlSchemaEnumerationFacet).Value.Trim
                                            ' EDGE_LocTypes appends every enumeration value, blank
                                            ' ones kept as empty strings, and the list is not
                                            ' cleared first. Values from several enum includes are
                                            ' therefore combined.
                                            edgeLocTypes.Add(sv)
                                        End If
                                    Next

                                Case "map_drill_parameters"
                                     For Each bb As XmlSchemaObject In CType(CType(itm, XmlSchemaSimpleType).Content, XmlSchemaSimpleTypeRestriction).Facets
                                        If bb.GetType.Name = "XmlSchemaEnumerationFacet" Then
                                            Dim sv As String = CType(bb, XmlSchemaEnumerationFacet).Value.Trim
                                            If sv.Length > 0 Then
                                                map_param = sv
                                                Exit For
                                            End If
                                        End If
                                    Next

                                Case "FieldSampleStartEndDepthCheck"
                                     For Each bb As XmlSchemaObject In CType(CType(itm, XmlSchemaSimpleType).Content, XmlSchemaSimpleTypeRestriction).Facets
                                        If bb.GetType.Name = "XmlSchemaEnumerationFacet" Then
                                            Dim sv As String = CType(bb, XmlSchemaEnumerationFacet).Value.Trim
                                            If sv.Length > 0 Then
                                                StartEndDepth = sv
                                                Exit For
                                            End If
                                        End If
                                    Next

                                Case "map_location_parameters"
                                    For Each bb As XmlSchemaObject In CType(CType(itm, XmlSchemaSimpleType).Content, XmlSchemaSimpleTypeRestriction).Facets
                                        If bb.GetType.Name = "XmlSchemaEnumerationFacet" Then
                                            Dim sv As String = CType(bb, XmlSchemaEnumerationFacet).Value.Trim
                                            If sv.Length > 0 Then
                                                mapLocationParameter = sv
                                                Exit For
                                            End If
                                        End If
                                    Next

                                Case "UseAdvancedActionLevels"
                                    For Each bb As XmlSchemaObject In CType(CType(itm, XmlSchemaSimpleType).Content, XmlSchemaSimpleTypeRestriction).Facets
                                        If bb.GetType.Name = "XmlSchemaEnumerationFacet" Then
                                            Dim sv As String = CType(bb, XmlSchemaEnumerationFacet).Value.Trim
                                            If sv.Length > 0 Then
                                                useAdvanceActionLevels = sv
                                                Exit For
                                            End If
                                        End If
                                    Next

                                Case "WL_FldQualifier_dry"
                                    For Each bb As XmlSchemaObject In CType(CType(itm, XmlSchemaSimpleType).Content, XmlSchemaSimpleTypeRestriction).Facets
                                        If bb.GetType.Name = "XmlSchemaEnumerationFacet" Then
                                            Dim sv As String = CType(bb, XmlSchemaEnumerationFacet).Value.Trim
                                            If sv.Length > 0 Then
                                                fldQualifierValue = sv
                                                Exit For
                                            End If
                                        End If
                                    Next

                                Case "WL_FldQualifier_warning"
                                    For Each bb As XmlSchemaObject In CType(CType(itm, XmlSchemaSimpleType).Content, XmlSchemaSimpleTypeRestriction).Facets
                                        If bb.GetType.Name = "XmlSchemaEnumerationFacet" Then
                                            Dim sv As String = CType(bb, XmlSchemaEnumerationFacet).Value.Trim
                                            If sv.Length > 0 Then
                                                fldQualifierWarning = sv
                                                Exit For
                                            End If
                                        End If
                                    Next

                                Case "LoggerActivity"
                                    ' Facets are read by position. loggerIndex counts every facet
                                    ' object, enumeration or not, starting at 0, and positions 1
                                    ' to 7 fill the seven equipment-activity fields in the order
                                    ' listed. The facet at position 0 and any beyond 7 are
                                    ' ignored, and a blank facet still uses up its position, so
                                    ' facets A, B, C set the type to B and the status to C.
                                    Dim loggerIndex As Integer = 0
                                    For Each bb As XmlSchemaObject In CType(CType(itm, XmlSchemaSimpleType).Content, XmlSchemaSimpleTypeRestriction).Facets
                                        If bb.GetType.Name = "XmlSchemaEnumerationFacet" Then
                                            Dim sv As String = CType(bb, XmlSchemaEnumerationFacet).Value.Trim
                                            If sv.Length > 0 Then
                                                Select Case loggerIndex
                                                    Case 1
                                                        equipmentActivityType = sv
                                                    Case 2
                                                        equipmentActivityStatus = sv
                                                    Case 3
                                                        equipmentActivityTestname = sv
                                                    Case 4
                                                        equipmentActivityInuse = sv
                                                    Case 5
                                                        equipmentActivityInstorage = sv
                                                    Case 6
                                                        equipmentActivityInstalled = sv
                                                    Case 7
                                                        equipmentActivityInstalledDate = sv
                                                End Select
                                            End If
                                        End If
                                        loggerIndex += 1
                                    Next

                                Case "CheckNoteCompletedDate"
                                    For Each facet As XmlSchemaObject In CType(CType(itm, XmlSchemaSimpleType).Content, XmlSchemaSimpleTypeRestriction).Facets
                                        If facet.GetType.Name = "XmlSchemaEnumerationFacet" Then
                                            ' This setting and CheckFilterIDs compare the
                                            ' upper-cased value with 'Y', so 'y' counts but 'true'
                                            ' does not. Only the first enumeration facet is read,
                                            ' and each flag takes effect only after the walk ends.
                                            IxrarioCheck = CType(facet, XmlSchemaEnumerationFacet).Value.Trim.ToUpper = "Y"
                                            Exit For
                                        End If
                                    Next
                                Case "CheckFilterIDs"
                                    For Each facet As XmlSchemaObject In CType(CType(itm, XmlSchemaSimpleType).Content, XmlSchemaSimpleTypeRestriction).Facets
                                        If facet.GetType.Name = "XmlSchemaEnumerationFacet" Then
                                            BelleVoCheck = CType(facet, XmlSchemaEnumerationFacet).Value.Trim.ToUpper = "Y"
                                            Exit For
                                        End If
                                    Next
                                Case "PersistentWeatherData"
                                    For Each facet As XmlSchemaObject In CType(CType(itm, XmlSchemaSimpleType).Content, XmlSchemaSimpleTypeRestriction).Facets
                                        If facet.GetType.Name = "XmlSchemaEnumerationFacet" Then
                                            Dim weatherCheck As String = CType(facet, XmlSchemaEnumerationFacet).Value.Trim.ToUpper
                                            ' PersistentWeatherData is written straight to its
                                            ' field instead of a local flag, so the last value
                                            ' read stands, and no handler in this method depends
                                            ' on it.
                                            PersistentWeatherData = weatherCheck = "Y"
                                            Exit For
                                        End If
                                    Next
                            End Select
                        Next
                    End If
                Next
                ' The Note handler is added only when the CheckNoteCompletedDate type read 'Y' in
                ' the last include that defined it.
                If IxrarioCheck Then
                    AddHandler Note.ColumnChanged, AddressOf CheckChevron
                End If
                ' Because this runs after the whole walk, CheckBelleVo follows COCAutoSelect on
                ' FieldSample_v1.ColumnChanged when both are present. It still comes before
                ' FieldSampleDataCheck, which is added after the Catch.
                If BelleVoCheck Then
                    AddHandler FieldSample_v1.ColumnChanged, AddressOf CheckBelleVo
                End If
                'Sampleid generation logic and schemaID added to st_config's unique index.
                If Efd.package.Connection IsNot Nothing AndAlso Efd.package.Tables.Contains("st_config") Then
                    ' st_config rows for this format are fetched only when a connection exists and
                    ' the package already has an st_config table. The schema Id is lowercased and
                    ' each single quote is doubled before it goes into the SQL text, so an Id like
                    ' ab'c becomes ab''c and stays inside the literal. The filled table is then
                    ' flagged as a lookup.
                    Dim s As String = "select * from st_config where lower(config_section)='syrera.edp.formats' and lower(config_key)='{0}' and lower(object_type)='column'"
                    s = String.Format(s, Efd.Schema.Id.ToLower.Replace("'", "''"))
                    Efd.package.Connection.Fill(Efd.package, "st_config", s)
                    EddProperties.IsLookup(Efd.package.Tables("st_config")) = True
                End If
                'analytic_method
                If Efd.package.Tables.Contains("st_config") Then
                    ' These four settings are read from st_config whenever that table is in the
                    ' package, even if no fill happened above. Each takes the first matching row's
                    ' string_value, trimmed, and a null or blank value keeps the field's earlier
                    ' value; for example '  X1 ' gives 'X1'.
                    Dim sel As String = String.Format("config_section='SyreRa.EDP.Formats' and config_key='{0}' and object_type='column' and object_value='analytic_method'", Efd.Schema.Id)
                    Dim rows() As DataRow = Efd.package.Tables("st_config").Select(sel)
                    If rows.Length > 0 Then
                        If Not rows(0).IsNull("string_value") AndAlso rows(0).Item("string_value").ToString.Trim.Length > 0 Then
                            analytic_method = rows(0).Item("string_value").ToString.Trim
                        End If
                    End If

                    sel = String.Format("config_section='SyreRa.EDP.Formats' and config_key='{0}' and object_type='column' and object_value='fraction'", Efd.Schema.Id)
                    rows = Efd.package.Tables("st_config").Select(sel)
                    If rows.Length > 0 Then
                        If Not rows(0).IsNull("string_value") AndAlso rows(0).Item("string_value").ToString.Trim.Length > 0 Then
                            fraction = rows(0).Item("string_value").ToString.Trim
                        End If
                    End If

                    sel = String.Format("config_section='SyreRa.EDP.Formats' and config_key='{0}' and object_type='column' and object_value='test_type'", Efd.Schema.Id)
                    rows = Efd.package.Tables("st_config").Select(sel)
                    If rows.Length > 0 Then
                        If Not rows(0).IsNull("string_value") AndAlso rows(0).Item("string_value").ToString.Trim.Length > 0 Then
                            test_type = rows(0).Item("string_value").ToString.Trim
                        End If
                    End If

                    ' column_number keeps the trimmed text and is not converted to a number here.
                    sel = String.Format("config_section='SyreRa.EDP.Formats' and config_key='{0}' and object_type='column' and object_value='column_number'", Efd.Schema.Id)
                    rows = Efd.package.Tables("st_config").Select(sel)
                    If rows.Length > 0 Then
                        If Not rows(0).IsNull("string_value") AndAlso rows(0).Item("string_value").ToString.Trim.Length > 0 Then
                            column_number = rows(0).Item("string_value").ToString.Trim
                        End If
                    End If

                End If

                ' New-row handlers are attached only for EDGE files. Sample rows get
                ' NewSampleRecord and four other tables share NewGenericRecord, and because these
                ' sit inside the Try, an earlier exception leaves EDGE files without them.
                If IsEdge Then
                    AddHandler FieldSample_v1.TableNewRow, AddressOf NewSampleRecord
                    AddHandler LocationParameter_v1.TableNewRow, AddressOf NewGenericRecord
                    AddHandler WaterLevel_v1.TableNewRow, AddressOf NewGenericRecord
                    AddHandler SoilGas.TableNewRow, AddressOf NewGenericRecord
                    AddHandler Equip_Calibration.TableNewRow, AddressOf NewGenericRecord
                End If
                ' For non-EDGE files with a connection, four reference tables are filled into the
                ' package and flagged through a 'Lookup' extended property. All four fills share
                ' one inner Try whose Catch takes no action, so a failing fill stops the remaining
                ' fills without reaching the outer message.
                If Efd.package.Connection IsNot Nothing And Not IsEdge Then
                    Try
                        Efd.package.Connection.Fill(Efd.package, "facility", New SafeSqlString("select facility_code, facility_name from dt_facility order by facility_code asc"))

                        ' The Contains test comes first because adding a key that already exists
                        ' to ExtendedProperties throws, as happens when this method runs again on
                        ' the same package.
                        If Not Efd.package.Tables("facility").ExtendedProperties.Contains("Lookup") Then
                            Efd.package.Tables("facility").ExtendedProperties.Add("Lookup", True)
                        End If
                        ' The remaining three tables are filled with FillModes.All instead of a
                        ' query string and get the same guarded 'Lookup' property.
                        Efd.package.Connection.Fill(Efd.package, "dt_equipment", Connection.FillModes.All)
                        If Not Efd.package.Tables("dt_equipment").ExtendedProperties.Contains("Lookup") Then
                            Efd.package.Tables("dt_equipment").ExtendedProperties.Add("Lookup", True)
                        End If
                        Efd.package.Connection.Fill(Efd.package, "dt_action_level", Connection.FillModes.All)
                        If Not Efd.package.Tables("dt_action_level").ExtendedProperties.Contains("Lookup") Then
                            Efd.package.Tables("dt_action_level").ExtendedProperties.Add("Lookup", True)
                        End If
                        Efd.package.Connection.Fill(Efd.package, "rt_mth_anl_group", Connection.FillModes.All)
                        If Not Efd.package.Tables("rt_mth_anl_group").ExtendedProperties.Contains("Lookup") Then
                            Efd.package.Tables("rt_mth_anl_group").ExtendedProperties.Add("Lookup", True)
                        End If
                    Catch ex As Exception
                    End Try
                End If

                ' The two instrument tables tested here share one AfterDataLoad handler and are
                ' wired only for non-EDGE files.
                If Efd.Tables.Contains("Geokon_4500") AndAlso Not IsEdge Then AddHandler CType(Efd.Tables("Geokon_4500"), EddTable).AfterDataLoad, AddressOf GeokonEDPDataLoaded
                If Efd.Tables.Contains("RST_DT2011B") AndAlso Not IsEdge Then AddHandler CType(Efd.Tables("RST_DT2011B"), EddTable).AfterDataLoad, AddressOf GeokonEDPDataLoaded

                ' Each segment field holds what GetRemapInternal returns for one internal segment
                ' code under the 'edge_segment_type' remap of the 'segment_type' column, read
                ' against the package. These are the last steps in the Try, so any earlier
                ' exception leaves all ten unassigned by this method.
                segment_END_CAP = GetRemapInternal("edge_segment_type", "segment_type", "END_CAP", Efd.package)
                segment_FILTER_PACK = GetRemapInternal("edge_segment_type", "segment_type", "FILTER_PACK", Efd.package)
                segment_GROUTED_ANNULUS = GetRemapInternal("edge_segment_type", "segment_type", "GROUTED_ANNULUS", Efd.package)
                segment_PROTECTIVE_COVER = GetRemapInternal("edge_segment_type", "segment_type", "PROTECTIVE_COVER", Efd.package)
                segment_SCREEN = GetRemapInternal("edge_segment_type", "segment_type", "SCREEN", Efd.package)
                segment_SUMP = GetRemapInternal("edge_segment_type", "segment_type", "SUMP", Efd.package)
                segment_SEAL = GetRemapInternal("edge_segment_type", "segment_type", "SEAL", Efd.package)
                segment_SOLID_WELL_RISER = GetRemapInternal("edge_segment_type", "segment_type", "SOLID_WELL_RISER", Efd.package)
                segment_TOP_OF_CAP = GetRemapInternal("edge_segment_type", "segment_type", "TOP_OF_CAP", Efd.package)
                segment_BASE_BACKFILL = GetRemapInternal("edge_segment_type", "segment_type", "BASE_BACKFILL", Efd.package) '4338

            Catch ex As Exception
                ' The exception is shown to the user rather than rethrown, so AddDataHandlers
                ' carries on and attaches the logger, field-check and plugin handlers below.
                Message.Show(ex)
            End Try

            ' Logger tables are wired only for non-EDGE files and only when the format contains
            ' them. Four of them share LiveDataLoggerDataLoaded, while the field logger and the
            ' gold-level table each have their own handler.
            If Efd.Tables.Contains(TABLE_FIELD_LOGGER_DATA) AndAlso Not IsEdge Then
                AddHandler CType(Efd.Tables(TABLE_FIELD_LOGGER_DATA), EddTable).AfterDataLoad, AddressOf DataLoggerDataLoaded
            End If

            If Efd.Tables.Contains(TABLE_LIVE_LOGGER_DATA) AndAlso Not IsEdge Then
                AddHandler CType(Efd.Tables(TABLE_LIVE_LOGGER_DATA), EddTable).AfterDataLoad, AddressOf LiveDataLoggerDataLoaded
            End If

            If Efd.Tables.Contains(TABLE_SOLINST_BAROLOGGER) AndAlso Not IsEdge Then
                AddHandler CType(Efd.Tables(TABLE_SOLINST_BAROLOGGER), EddTable).AfterDataLoad, AddressOf LiveDataLoggerDataLoaded
            End If
        If Efd.Tables.Contains(TABLE_SOLINST_GOLDLEVEL) AndAlso Not IsEdge Then
          AddHandler CType(Efd.Tables(TABLE_SOLINST_GOLDLEVEL), EddTable).AfterDataLoad, AddressOf SolinstGoldLevelDataLoaded
        End If

        If Efd.Tables.Contains(TABLE_INSITU_LEVEL500) AndAlso Not IsEdge Then
                AddHandler CType(Efd.Tables(TABLE_INSITU_LEVEL500), EddTable).AfterDataLoad, AddressOf LiveDataLoggerDataLoaded
            End If

            If Efd.Tables.Contains(TABLE_INSITU_TROLL) AndAlso Not IsEdge Then
                AddHandler CType(Efd.Tables(TABLE_INSITU_TROLL), EddTable).AfterDataLoad, AddressOf LiveDataLoggerDataLoaded
            End If

            ' fieldChecks is set by the enum walk above, so this test must stay after it.
            ' FieldSampleDataCheck becomes the last FieldSample_v1.ColumnChanged handler added
            ' here, while WaterLevel_v1 and SoilGas each gain a data check that follows any
            ' handler added earlier.
            If fieldChecks Then
                AddHandler FieldSample_v1.ColumnChanged, AddressOf FieldSampleDataCheck
                AddHandler WaterLevel_v1.ColumnChanged, AddressOf WaterLevelDataCheck
                AddHandler SoilGas.ColumnChanged, AddressOf SoilGasDataCheck
            End If

            'We need to do this last in EACH plugin.
            For Each plugin In _PluginHandlerObjects
            ' Plugins' AfterAddDataHandlers runs once the handlers above are in place and the
            ' schema settings are read, so a plugin can inspect those settings or add handlers
            ' that run after this class's. The non-EDGE AfterResultsLoad handler is attached after
            ' this loop, so it follows AfterDataLoad and any plugin handler on FieldResults_v1.
            plugin.AfterAddDataHandlers(Efd)
            Next

            '******************************************************************************
            'DataLoad Customizations
            '******************************************************************************
      If Not IsEdge Then AddHandler FieldResults_v1.AfterDataLoad, AddressOf AfterResultsLoad

    End Sub

#End Region

End Class
