' Supplies the row tests and value builders for a custom EDD handler that loads well-survey rows
' into target tables. Most Has* functions report whether a named column of the incoming row holds
' a non-null value. Some also require a mapping mode, read from mapLocationParameter, or a True
' result from HasSysSampleCode. The Get* functions derive target values from the row: reading
' codes from the five numbered reading columns, length-capped subfacility codes, a test_id found
' in the dt_test table, joined water-use text and a county description from rt_lookup.
' GetSurveyInfo2TestID stores its result in the shared testID field and leaves a RowFilter on
' dt_test's default view. Two column-change handlers fill facility_name from Facility_ReadOnly and
' copy topic and attendee values into matching *_text columns.
Imports System.Text
Imports SyreRa.EDP
Imports SyreRa.EDGE.Extra
Imports SyreRa.EDGE.GenericForms
Imports SyreRa.Common.Forms
Imports SyreRa.Common.Utilities
imports SyreRa.EDGE.DataManagement
Imports SyreRa.Common.IO

Partial Public Class EDGE_Handler
    Inherits SyreRa.EDP.EddCustomHandler

#Region "Variables"

    Private n As String
    Private y As Integer

#End Region

#Region "Functions for EDD WQ Delivery"

    ''' <summary>
    ''' Each plain presence check returns True when the named column holds anything other than
    ''' DBNull, so an empty string or an "N" still counts as present. DataRow.IsNull throws
    ''' ArgumentException for an unknown column name, so every column tested here must exist in the
    ''' incoming table.
    ''' </summary>
    Public Function HasObservedSheen(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("observed_sheen")
    End Function

    Public Function HasObservEffervescence(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("observ_effervescence")
    End Function

    ' *************************** Treatment (Baseline Mapping) ***************************

    Public Function HasTreatmentNone(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("treatment_none")
    End Function

    Public Function HasTreatmentSoftening(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("treatment_softening")
    End Function

    Public Function HasTreatmentChlor(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("treatment_chlor")
    End Function

    Public Function HasTreatmentIron(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("treatment_iron")
    End Function

    Public Function HasTreatmentSediment(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("treatment_sediment")
    End Function

    Public Function HasTreatmentCharcoal(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("treatment_charcoal")
    End Function

    Public Function HasTreatmentUvLight(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("treatment_uv_light")
    End Function

    Public Function HasTreatmentPhAdjust(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("treatment_ph_adjust")
    End Function

    Public Function HasTreatmentTypeOther(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("treatment_type_other")
    End Function

    Public Function HasTreatmentFunction(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("treatment_function")
    End Function

    ''' <summary>
    ''' Pump, property, occupancy and tank checks ignore the mapping mode. The water-use, depth,
    ''' sample-point, purge and treatment-location checks below also test IsLocationParameter or
    ''' IsLocationParameter_Sub.
    ''' </summary>
    Public Function HasPumpType(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("pump_type")
    End Function

    Public Function HasPumpTypeOther(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("pump_type_other")
    End Function

    Public Function HasPumpCapacity(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("pump_capacity")
    End Function

    Public Function HasWaterComments(ByVal eddRow As DataRow) As Boolean
        ' AndAlso binds tighter than OrElse, so this reads (water_comments present AndAlso
        ' location-parameter mode) OrElse (no_sample_taken starts with "y" in any case). For
        ' example, null comments with no_sample_taken "Yes" give True in any mode, and comments
        ' with no_sample_taken "No" give True only in location-parameter mode.
        Return Not eddRow.IsNull("water_comments") AndAlso IsLocationParameter() _
                             OrElse (Not eddRow.IsNull("no_sample_taken") AndAlso _
                             eddRow("no_sample_taken").ToString().ToLower().StartsWith("y"))
    End Function

    Public Function HasWaterComments_Sub(ByVal eddRow As DataRow) As Boolean
        ' All three conditions must hold: comments present, baseline-mapping mode, and
        ' no_sample_taken either null or starting with "n". A "Yes" there makes this False even
        ' though HasWaterComments then returns True, so the two variants cover opposite sample
        ' cases.
        Return Not eddRow.IsNull("water_comments") AndAlso IsLocationParameter_Sub() AndAlso _
                             (eddRow.IsNull("no_sample_taken") OrElse eddRow("no_sample_taken").ToString().ToLower().StartsWith("n"))
    End Function

    Public Function HasOtherPropertiesYn(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("other_properties_yn")
    End Function

    Public Function HasOtherProperties(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("other_properties")
    End Function

    Public Function HasOnPropertyYn(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("on_property_yn")
    End Function

    Public Function HasOnPropExplination(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("on_prop_explination")
    End Function

    Public Function HasNumberPeople(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("number_people")
    End Function

    Public Function HasGalPerDay(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("gal_per_day")
    End Function

    Public Function HasGalPerDayActual(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("gal_per_day_actual")
    End Function

    Public Function HasPressureTank(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("pressure_tank")
    End Function

    Public Function HasTankSize(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("tank_size")
    End Function

    Public Function HasTankActualSize(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("tank_actual_size")
    End Function

    Public Function HasWaterUse(ByVal eddRow As DataRow) As Boolean
        ' The result is True only in location-parameter mode when any of the four water-use
        ' columns is non-null, and an "N" flag counts. GetWaterUse can therefore still return an
        ' empty string for a row that passes here. Plain And does not short-circuit, so the column
        ' checks run even when the mode check is False.
        Return IsLocationParameter() And (Not eddRow.IsNull("water_use_domestic") OrElse _
                             Not eddRow.IsNull("water_use_other") OrElse Not eddRow.IsNull("water_use_husbandry") OrElse _
                             Not eddRow.IsNull("water_use_irrigation"))
    End Function

    Public Function HasWaterSourceDry(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("water_source_dry")
    End Function

    Public Function HasWaterSourceType(ByVal eddRow As DataRow) As Boolean
        ' Not binds tighter than And, so this reads (value present) And (location-parameter mode).
        ' The _Sub twin pairs the same column with baseline-mapping mode. The two mode strings
        ' differ, so at most one function of each such pair returns True for a row.
        Return Not eddRow.IsNull("water_source_type") And IsLocationParameter()
    End Function

    Public Function HasWaterSourceType_Sub(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("water_source_type") And IsLocationParameter_Sub()
    End Function

    Public Function HasWellConstruction(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("well_construction")
    End Function

    Public Function HasOtherWell(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("other_well")
    End Function

    Public Function HasTotalWellDepth(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("total_well_depth") And IsLocationParameter()
    End Function

    Public Function HasTotalWellDepth_Sub(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("total_well_depth") And IsLocationParameter_Sub()
    End Function

    Public Function HasBadAdaptor(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("bad_adaptor")
    End Function

    Public Function HasWaterLevelDepth(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("water_level_depth")
    End Function

    Public Function HasWaterLevelDepth_lp(ByVal eddRow As DataRow) As Boolean
        ' This variant adds the location-parameter mode test to the ungated HasWaterLevelDepth
        ' above. No baseline-mapping twin exists for water_level_depth.
        Return Not eddRow.IsNull("water_level_depth") And IsLocationParameter()
    End Function

    Public Function HasPumpDepth(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("pump_depth")
    End Function

    Public Function HasDrillersName(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("drillers_name")
    End Function

    Public Function HasWellLocation(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("well_location")
    End Function

    Public Function HasOtherLocation(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("other_location")
    End Function

    Public Function HasDrillerLog(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("driller_log")
    End Function

    Public Function HasDischargePipe(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("discharge_pipe")
    End Function

    Public Function HasSeep(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("seep")
    End Function

    Public Function HasSpringHouse(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("spring_house")
    End Function

    Public Function HasVault(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("vault")
    End Function

    Public Function HasCisternSize(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("cistern_size")

    End Function

    Public Function HasCisternActualSize(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("cistern_actual_size")
    End Function

    Public Function HasCisternSource(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("cistern_source")
    End Function

    ''' <summary>
    ''' The cover, casing, erosion and burial flags are plain presence tests. Any non-null marker
    ''' makes them True, whatever its value.
    ''' </summary>
    Public Function HasBadCover(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("bad_cover")
    End Function

    Public Function HasEvidence(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("evidence")
    End Function

    Public Function HasBadCasing(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("bad_casing")
    End Function

    Public Function HasOpenToSw(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("open_to_sw")
    End Function

    Public Function HasAdditionalTank(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("additional_tank")
    End Function

    Public Function HasCoverFlush(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("cover_flush")
    End Function

    Public Function HasErosion(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("erosion")
    End Function

    Public Function HasSecured(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("secured")
    End Function

    Public Function HasBuried(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("buried")
    End Function

    Public Function HasLocationUnknown(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("location_unknown")
    End Function

    Public Function HasOtherDescription(ByVal eddRow As DataRow) As Boolean
        ' Only the location-parameter mode is checked here. No _Sub twin exists for
        ' other_description.
        Return Not eddRow.IsNull("other_description") And IsLocationParameter()
    End Function

    Public Function HasGroundSloping(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("ground_sloping")
    End Function

    ''' <summary>
    ''' Septic, odor and nearby-source checks are ungated presence tests. Each looks at one column
    ''' only.
    ''' </summary>
    Public Function HasDowngradientSeptic(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("downgradient_septic")
    End Function

    Public Function HasFailingSeptic(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("failing_septic")
    End Function

    Public Function HasSoggyGround(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("soggy_ground")
    End Function

    Public Function HasFoulOdor(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("foul_odor")
    End Function

    Public Function HasCloseToGarden(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("close_to_garden")
    End Function

    Public Function HasCloseToOrchard(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("close_to_orchard")
    End Function

    Public Function HasCloseToGreenhouse(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("close_to_greenhouse")
    End Function

    Public Function HasCloseToDump(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("close_to_dump")
    End Function

    Public Function HasCloseToJunkyard(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("close_to_junkyard")
    End Function

    Public Function HasCloseToLandfill(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("close_to_landfill")
    End Function

    Public Function HasCloseToGarage(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("close_to_garage")
    End Function

    Public Function HasCloseToEqpStorage(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("close_to_eqp_storage")
    End Function

    Public Function HasCloseToFuel(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("close_to_fuel")
    End Function

    Public Function HasInsideBarn(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("inside_barn")
    End Function

    Public Function HasCloseToLivestock(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("close_to_livestock")
    End Function

    Public Function HasCloseToBarnyard(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("close_to_barnyard")
    End Function

    Public Function HasCloseToOutBuild(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("close_to_out_build")
    End Function

    Public Function HasCloseToSalt(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("close_to_salt")
    End Function

    Public Function HasWaterSourceRemarks(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("water_source_remarks")
    End Function

    Public Function HasSamplePointLoc(ByVal eddRow As DataRow) As Boolean
        ' Sample-point presence is gated by mode like the other _Sub pairs. GetSampleLoc reads the
        ' same column and swaps in sample_point_other when the location is "other".
        Return Not eddRow.IsNull("sample_point_loc") And IsLocationParameter()
    End Function

    Public Function HasSamplePointLoc_Sub(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("sample_point_loc") And IsLocationParameter_Sub()
    End Function


    Public Function HasSamplePointOther(ByVal eddRow As DataRow) As Boolean
        ' Unlike sample_point_loc, this column has no baseline-mapping twin, so it reports True
        ' only in location-parameter mode.
        Return Not eddRow.IsNull("sample_point_other") And IsLocationParameter()
    End Function

    Public Function HasPurged(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("purged")
    End Function

    Public Function HasPurgeVolume(ByVal eddRow As DataRow) As Boolean
        ' Purge volume is mode-gated like the other _Sub pairs. The purge flag and purge time
        ' checks around it are not.
        Return Not eddRow.IsNull("purge_volume") And IsLocationParameter()
    End Function

    Public Function HasPurgeVolume_Sub(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("purge_volume") And IsLocationParameter_Sub()
    End Function

    Public Function HasPurgeTime(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("purge_time")
    End Function

    Public Function HasRunWater(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("run_water")
    End Function

    Public Function HasRunWaterExplanation(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("run_water_explanation")
    End Function

    Public Function HasWaterUsage(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("water_usage")
    End Function

    Public Function HasTurbidity(ByVal eddRow As DataRow) As Boolean
        ' Each measured value (turbidity, dissolved oxygen, TDS, ORP, pH, conductivity,
        ' temperature) also needs HasSysSampleCode to be True for the row. AndAlso skips that call
        ' when the value is null. The matching unit checks stand alone.
        Return Not eddRow.IsNull("turbidity") AndAlso HasSysSampleCode(eddRow)
    End Function

    Public Function HasTurbidityUnit(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("turbidity_unit")
    End Function

    Public Function HasDissolvedOxygen(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("dissolved_oxygen") AndAlso HasSysSampleCode(eddRow)
    End Function

    Public Function HasTDS(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("tds") AndAlso HasSysSampleCode(eddRow)
    End Function

    Public Function HasORP(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("orp") AndAlso HasSysSampleCode(eddRow)
    End Function

    Public Function HasPh(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("ph") AndAlso HasSysSampleCode(eddRow)
    End Function

    Public Function HasPhUnit(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("ph_unit")
    End Function

    Public Function HasConductivity(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("conductivity") AndAlso HasSysSampleCode(eddRow)
    End Function

    Public Function HasCondUnit(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("cond_unit")
    End Function

    Public Function HasTemperature(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("temperature") AndAlso HasSysSampleCode(eddRow)
    End Function

    Public Function HasTempUnit(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("temp_unit")
    End Function


    ''' <summary>
    ''' Used by meter vocs
    ''' </summary>
    ''' <param name="eddRow"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function HasReading1Loc(ByVal eddRow As DataRow) As Boolean
        ' A reading location by itself is enough here. The value checks further down need both the
        ' value and this location.
        Return Not eddRow.IsNull("reading_1_loc")
    End Function

    ''' <summary>
    ''' The *_type checks for the wellhead and for each of the five numbered readings are ungated
    ''' presence tests, one column each.
    ''' </summary>
    Public Function HasWellheadPpmType(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("wellhead_ppm_type")
    End Function

    Public Function HasWellheadGasType(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("wellhead_gas_type")
    End Function

    Public Function HasWellheadLelType(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("wellhead_lel_type")
    End Function

    Public Function HasReading1PpmType(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("reading_1_ppm_type")
    End Function

    Public Function HasReading1LelType(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("reading_1_lel_type")
    End Function

    Public Function HasReading1GasType(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("reading_1_gas_type")
    End Function

    Public Function HasReading2Loc(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("reading_2_loc")
    End Function

    Public Function HasReading2PpmType(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("reading_2_ppm_type")
    End Function

    Public Function HasReading2LelType(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("reading_2_lel_type")
    End Function

    Public Function HasReading2GasType(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("reading_2_gas_type")
    End Function

    Public Function HasReading3Loc(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("reading_3_loc")
    End Function

    Public Function HasReading3PpmType(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("reading_3_ppm_type")
    End Function

    Public Function HasReading3LelType(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("reading_3_lel_type")
    End Function

    Public Function HasReading3GasType(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("reading_3_gas_type")
    End Function

    Public Function HasReading4Loc(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("reading_4_loc")
    End Function

    Public Function HasReading4PpmType(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("reading_4_ppm_type")
    End Function

    Public Function HasReading4LelType(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("reading_4_lel_type")
    End Function

    Public Function HasReading4GasType(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("reading_4_gas_type")
    End Function

    Public Function HasReading5Loc(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("reading_5_loc")
    End Function

    Public Function HasReading5PpmType(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("reading_5_ppm_type")
    End Function

    Public Function HasReading5LelType(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("reading_5_lel_type")
    End Function

    Public Function HasReading5GasType(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("reading_5_gas_type")
    End Function

    Public Function HasWellheadPpm(ByVal eddRow As DataRow) As Boolean
        ' GetReading probes these wellhead columns by name when a numbered reading's location
        ' normalizes to a code starting with "wellhead".
        Return Not eddRow.IsNull("wellhead_ppm")
    End Function

    Public Function HasWellheadLel(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("wellhead_lel")
    End Function

    Public Function HasWellheadGas(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("wellhead_gas")
    End Function

    'Reading 1

    Public Function HasReading1Ppm(ByVal eddRow As DataRow) As Boolean
        ' Each value check also requires reading_N_loc. GetReading returns an empty code when the
        ' location is null, so a value without a location would have no code to map to.
        Return Not eddRow.IsNull("reading_1_ppm") AndAlso Not eddRow.IsNull("reading_1_loc")
    End Function

    Public Function GetReading1Ppm(ByVal eddRow As DataRow) As String
        ' The type is passed in uppercase. GetReading lowercases it for the returned code but puts
        ' it into the probed column names as given. DataTable column lookup falls back to a
        ' case-insensitive match, so "reading_1_PPM" finds reading_1_ppm.
        Return GetReading(eddRow, 1, "PPM")
    End Function

    Public Function HasReading1Lel(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("reading_1_lel") AndAlso Not eddRow.IsNull("reading_1_loc")
    End Function

    Public Function GetReading1Lel(ByVal eddRow As DataRow) As String
        Return GetReading(eddRow, 1, "LEL")
    End Function

    Public Function HasReading1Gas(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("reading_1_gas") AndAlso Not eddRow.IsNull("reading_1_loc")
    End Function

    Public Function GetReading1Gas(ByVal eddRow As DataRow) As String
        Return GetReading(eddRow, 1, "GAS")
    End Function

    'Reading 2

    Public Function HasReading2Ppm(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("reading_2_ppm") AndAlso Not eddRow.IsNull("reading_2_loc")
    End Function

    Public Function GetReading2Ppm(ByVal eddRow As DataRow) As String
        Return GetReading(eddRow, 2, "PPM")
    End Function

    Public Function HasReading2Lel(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("reading_2_lel") AndAlso Not eddRow.IsNull("reading_2_loc")
    End Function

    Public Function GetReading2Lel(ByVal eddRow As DataRow) As String
        Return GetReading(eddRow, 2, "LEL")
    End Function

    Public Function HasReading2Gas(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("reading_2_gas") AndAlso Not eddRow.IsNull("reading_2_loc")
    End Function

    Public Function GetReading2Gas(ByVal eddRow As DataRow) As String
        Return GetReading(eddRow, 2, "GAS")
    End Function

    'Reading 3

    Public Function HasReading3Ppm(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("reading_3_ppm") AndAlso Not eddRow.IsNull("reading_3_loc")
    End Function

    Public Function GetReading3Ppm(ByVal eddRow As DataRow) As String
        Return GetReading(eddRow, 3, "PPM")
    End Function

    Public Function HasReading3Lel(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("reading_3_lel") AndAlso Not eddRow.IsNull("reading_3_loc")
    End Function
    Public Function GetReading3Lel(ByVal eddRow As DataRow) As String
        Return GetReading(eddRow, 3, "LEL")
    End Function

    Public Function HasReading3Gas(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("reading_3_gas") AndAlso Not eddRow.IsNull("reading_3_loc")
    End Function

    Public Function GetReading3Gas(ByVal eddRow As DataRow) As String
        Return GetReading(eddRow, 3, "GAS")
    End Function

    'Reading 4

    Public Function HasReading4Ppm(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("reading_4_ppm") AndAlso Not eddRow.IsNull("reading_4_loc")
    End Function

    Public Function GetReading4Ppm(ByVal eddRow As DataRow) As String
        Return GetReading(eddRow, 4, "PPM")
    End Function

    Public Function HasReading4Lel(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("reading_4_lel") AndAlso Not eddRow.IsNull("reading_4_loc")
    End Function

    Public Function GetReading4Lel(ByVal eddRow As DataRow) As String
        Return GetReading(eddRow, 4, "LEL")
    End Function

    Public Function HasReading4Gas(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("reading_4_gas") AndAlso Not eddRow.IsNull("reading_4_loc")
    End Function

    Public Function GetReading4Gas(ByVal eddRow As DataRow) As String
        Return GetReading(eddRow, 4, "GAS")
    End Function

    'Reading 5

    Public Function HasReading5Ppm(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("reading_5_ppm") AndAlso Not eddRow.IsNull("reading_5_loc")
    End Function

    Public Function GetReading5Ppm(ByVal eddRow As DataRow) As String
        Return GetReading(eddRow, 5, "PPM")
    End Function

    Public Function HasReading5Lel(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("reading_5_lel") AndAlso Not eddRow.IsNull("reading_5_loc")
    End Function

    Public Function GetReading5Lel(ByVal eddRow As DataRow) As String
        Return GetReading(eddRow, 5, "LEL")
    End Function

    Public Function HasReading5Gas(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("reading_5_gas") AndAlso Not eddRow.IsNull("reading_5_loc")
    End Function

    Public Function GetReading5Gas(ByVal eddRow As DataRow) As String
        Return GetReading(eddRow, 5, "GAS")
    End Function

    Public Function GetReading(ByVal eddRow As DataRow, ByVal position As Integer, ByVal readingType As String) As String
        ' Builds a code from the reading's location plus the reading type, numbering repeats so
        ' that several readings at one location stay distinct. The result is empty when
        ' reading_<position>_loc is null.
        Dim ReadingCode As String = String.Empty
        'Check if respective reading loc is not Nulls
        If Not eddRow.IsNull("reading_" + position.ToString() + "_loc") Then
            'Create reading code basing on related reading loc
            ReadingCode = eddRow("reading_" + position.ToString() + "_loc").ToString().Replace(" "c, "_"c).ToLower()
            ' count starts at 1 for this reading. It grows by one for each earlier slot, from
            ' position-1 down to 1, whose normalized location matches and whose value of the same
            ' type is non-null. Later slots are never examined, so the first occurrence of a
            ' location gets no suffix.
            Dim count As Integer = 1
            For i As Integer = (position - 1) To 1 Step -1
                If Not eddRow.IsNull("reading_" + i.ToString() + "_loc") AndAlso _
                    eddRow("reading_" + i.ToString() + "_loc").ToString().Replace(" "c, "_"c).ToLower().Equals(ReadingCode) AndAlso _
                    Not eddRow.IsNull("reading_" + i.ToString() + "_" + readingType.ToString()) Then
                    count += 1
                End If
            Next
            ReadingCode = ReadingCode + "_" + readingType.ToString().ToLower()
            ' For a location like "Wellhead" the code becomes "wellhead_ppm". If that column
            ' exists and holds a value, the dedicated wellhead reading counts as an earlier
            ' occurrence, pushing this reading to "_2". Contains is checked first so that codes
            ' with no such column do not make IsNull throw.
            If ReadingCode.StartsWith("wellhead") AndAlso eddRow.Table.Columns.Contains(ReadingCode) AndAlso Not eddRow.IsNull(ReadingCode) Then
                count += 1
            End If
            ' Example: reading_1_loc "Kitchen Tap" with reading_1_ppm set, and reading_3_loc
            ' "kitchen tap". GetReading(row, 3, "PPM") normalizes to "kitchen_tap". Slot 2 has a
            ' different location, slot 1 matches, so count is 2 and the result is
            ' "kitchen_tap_ppm_2". For position 1 the count stays 1 and the result is
            ' "kitchen_tap_ppm".
            If count > 1 Then
                ReadingCode = ReadingCode + "_" + count.ToString()
            End If
        End If
        Return ReadingCode
    End Function

    Public Function GetSubfacilityCode(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As String
        ' Starts from parcel_number, or an empty string when that column is missing or null, and
        ' then adds a suffix that depends on subfacility_type.
        Dim SubfacilityCode As String = String.Empty
        If eddRow.Table.Columns.Contains("parcel_number") AndAlso eddRow("parcel_number") IsNot DBNull.Value Then
            SubfacilityCode = eddRow("parcel_number").ToString()
        End If
        If targetRow.Table.Columns.Contains("subfacility_type") AndAlso targetRow("subfacility_type") IsNot DBNull.Value AndAlso targetRow("subfacility_type").ToString().Length > 0 Then
            ' With a non-empty type, the parcel part is capped at 18 characters, then "-" and the
            ' type's first letter in uppercase are appended, so the result has at most 20
            ' characters. Example: parcel "1234" with type "well" gives "1234-W". A missing parcel
            ' gives "-W".
            If SubfacilityCode.Length > 18 Then
                SubfacilityCode = SubfacilityCode.Substring(0, 18)
            End If
            SubfacilityCode = SubfacilityCode + "-" + targetRow("subfacility_type").ToString().[Substring](0, 1).ToUpper()
        Else
            ' Get number of rows of target table
            Dim RowCount As Integer = targetRow.Table.Rows.Count
            ' Without a type, the parcel part is cut to 19 minus the row count of the target
            ' table (no lower than zero), and "-" plus that count is appended. Example: with 3 rows, a 25-character
            ' parcel becomes 16 characters plus "-3". The limit shrinks as the table grows.
            If SubfacilityCode.Length > (19 - RowCount) Then
                ' Math.Max keeps the Substring length from going negative. Once the table holds 19
                ' or more rows, the parcel part is dropped entirely; with 25 rows, for example,
                ' the result is just "-25".
                SubfacilityCode = SubfacilityCode.Substring(0, Math.Max(0, 19 - RowCount))
            End If
            SubfacilityCode = SubfacilityCode + "-" + RowCount.ToString()
        End If
        Return SubfacilityCode
    End Function

    ''' <summary>
    ''' Overwritten by every call to GetSurveyInfo2TestID, so between calls it holds the last
    ''' test_id returned, or -1.
    ''' </summary>
    Dim testID As Integer

    ''' <summary>
    ''' Determine a test_id for survey_info_2_test table
    ''' </summary>
    ''' <param name="eddRow"></param>
    ''' <param name="targetRow"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetSurveyInfo2TestID(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As Integer
        'Init StringBuilder
        Dim SbFilter As New StringBuilder(255)
        ' Single quotes in the sample id are doubled so the RowFilter string literal stays well
        ' formed. Only tests whose analytic_method is FIELD MEASURE are matched.
        SbFilter.Append("sample_id = '" & Replace(CStr(MyBase.GetSampleId(eddRow, targetRow)), "'", "''") & "' AND analytic_method = 'FIELD MEASURE' ")
        If Not eddRow.IsNull("sample_date") Then
            ' CDate throws if sample_date cannot be converted to a date. When the date is null or
            ' Date.MinValue, no date clause is added and any FIELD MEASURE test of the sample on
            ' any date can match. Otherwise the #...# literal is compared for equality, time of
            ' day included.
            Dim Sdate As Date = CDate(eddRow("sample_date"))
            If Not Sdate.Equals(Date.MinValue) Then
                SbFilter.Append(" AND analysis_date = #" & Sdate.ToString("yyyy-MM-dd HH:mm:ss") & "# ")
            End If
        End If
        ' These fixed clauses limit matches to the initial, non-fractionated test with
        ' column_number NA.
        SbFilter.Append(" AND fraction = 'N' ")
        SbFilter.Append(" AND test_type = 'INITIAL' ")
        SbFilter.Append(" AND column_number = 'NA' ")
        ' targetRow must sit in a table inside a DataSet that contains dt_test. This is that
        ' table's shared DefaultView, so the filter set here stays on the view after the call and
        ' affects anything else that reads it.
        Dim DvTestOutput As DataView = targetRow.Table.DataSet.Tables("dt_test").DefaultView
        DvTestOutput.RowFilter = SbFilter.ToString()
        ' The first row in view order wins when several tests match. -1 signals that no test was
        ' found.
        If DvTestOutput.Count > 0 Then
            testID = CInt(DvTestOutput(0)("test_id"))
        Else
            testID = -1
        End If
        Return testID
    End Function

    Public Function GetSampleLoc(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As String
        Dim sb As New StringBuilder
        'If SAMPLE_POINT_LOC = "OTHER",...
        If Not eddRow.IsNull("sample_point_loc") AndAlso eddRow("sample_point_loc").ToString().ToLower().Equals("other") Then
            If Not eddRow.IsNull("sample_point_other") AndAlso eddRow("sample_point_other").ToString().Length > 0 Then
                sb.Append(eddRow("sample_point_other").ToString())
            Else
                sb.Append("Other")
            End If
        ElseIf Not eddRow.IsNull("sample_point_loc") AndAlso eddRow("sample_point_loc").ToString().Length > 0 Then
            sb.Append(eddRow("sample_point_loc").ToString())
        End If

        Return sb.ToString()
    End Function

    Public Function GetWaterUse(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As String
        Dim sb As New StringBuilder
        ' A flag counts only when its value is exactly "y", ignoring case, so "Yes" or "1" is
        ' skipped. Example: domestic "Y", husbandry "N", irrigation "y" and other "stock pond"
        ' give "domestic, irrigation, stock pond".
        If Not eddRow.IsNull("water_use_domestic") AndAlso eddRow("water_use_domestic").ToString().ToLower().Equals("y") Then
            sb.Append("domestic")
        End If
        If Not eddRow.IsNull("water_use_husbandry") AndAlso eddRow("water_use_husbandry").ToString().ToLower().Equals("y") Then
            If sb.Length > 0 Then
                sb.Append(", ")
            End If
            sb.Append("husbandry")
        End If
        If Not eddRow.IsNull("water_use_irrigation") AndAlso eddRow("water_use_irrigation").ToString().ToLower().Equals("y") Then
            If sb.Length > 0 Then
                sb.Append(", ")
            End If
            sb.Append("irrigation")
        End If
        ' The free-text other use is appended unchanged after the fixed labels. The separator is
        ' added only when something precedes it.
        If Not eddRow.IsNull("water_use_other") AndAlso eddRow("water_use_other").ToString().Length > 0 Then
            If sb.Length > 0 Then
                sb.Append(", ")
            End If
            sb.Append(eddRow("water_use_other").ToString())
        End If
        Return sb.ToString()
    End Function

    ''' <summary>
    ''' Joins water uses the same way as GetWaterUse, then caps the text at 20 characters.
    ''' </summary>
    Public Function GetWaterUseLocPurpose(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As String
        Dim sb As New StringBuilder
        Dim trimCodedValue As String = String.Empty
        If Not eddRow.IsNull("water_use_domestic") AndAlso eddRow("water_use_domestic").ToString().ToLower().Equals("y") Then
            sb.Append("domestic")
        End If
        If Not eddRow.IsNull("water_use_husbandry") AndAlso eddRow("water_use_husbandry").ToString().ToLower().Equals("y") Then
            If sb.Length > 0 Then
                sb.Append(", ")
            End If
            sb.Append("husbandry")
        End If
        If Not eddRow.IsNull("water_use_irrigation") AndAlso eddRow("water_use_irrigation").ToString().ToLower().Equals("y") Then
            If sb.Length > 0 Then
                sb.Append(", ")
            End If
            sb.Append("irrigation")
        End If
        If Not eddRow.IsNull("water_use_other") AndAlso eddRow("water_use_other").ToString().Length > 0 Then
            If sb.Length > 0 Then
                sb.Append(", ")
            End If
            sb.Append(eddRow("water_use_other").ToString())
        End If
        trimCodedValue = sb.ToString()
        ' Example: "domestic, husbandry, irrigation" has 31 characters and is cut to "domestic,
        ' husbandry," with a trailing comma. The cut ignores word boundaries.
        If Len(trimCodedValue) > 20 Then
            trimCodedValue = Left(trimCodedValue, 20)
        End If
        Return trimCodedValue
    End Function

    Public Function HasTreatmentSampLoc(ByVal eddRow As DataRow) As Boolean
        ' Same mode-gated pairing as the other _Sub checks, applied to treatment_samp_loc.
        Return Not eddRow.IsNull("treatment_samp_loc") And IsLocationParameter()
    End Function

    Public Function HasTreatmentSampLoc_Sub(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("treatment_samp_loc") And IsLocationParameter_Sub()
    End Function

    Public Function HasWaterSourceDate(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("water_source_date")
    End Function

    Public Function IsLocationParameter() As Boolean
        ' String.Equals is an exact, case-sensitive match. Any mode value other than these two
        ' strings makes every mode-gated check in this file return False.
        Return mapLocationParameter.Equals("dt_location_parameter")
    End Function

    Public Function IsLocationParameter_Sub() As Boolean
        Return mapLocationParameter.Equals("baseline mapping")
    End Function

    Public Function GetCountyCHK(ByVal eddrow As DataRow) As String
        ' Looks up a county description from the rt_lookup table of the Efd package, using the
        ' state code as remark and the county code as lookup_code.
        With eddrow
            If .IsNull("county_code") Then
                Return String.Empty
            Else
                Dim county_code As String = .Item("county_code").ToString().Replace("'", "''")
                ' state_code must exist as a column. A null state code turns into an empty string
                ' through DBNull.ToString, so it matches only lookup rows with an empty remark.
                Dim state_code As String = .Item("state_code").ToString.Replace("'", "''")
                ' Quotes in both codes were doubled above so the Select filter stays well formed.
                ' Efd.package must be a DataSet that contains rt_lookup.
                Dim lookupRows As DataRow() = DirectCast(Efd.package, DataSet).Tables("rt_lookup").Select(String.Format("remark='{0}' and lookup_code='{1}'", state_code, county_code))
                If lookupRows.Length > 0 Then
                    ' The first matching row is used. CStr throws if its lookup_desc is DBNull, so
                    ' matched rows need a description.
                    Return CStr(lookupRows(0).Item("lookup_desc"))
                Else
                    Return String.Empty
                End If
            End If
        End With
    End Function
#End Region

#Region "EventHandlers References"

    Private Sub AutoPopulateFacilityName(ByVal sender As Object, ByVal e As System.Data.DataColumnChangeEventArgs)
        ' Runs only while facility_name is still DBNull, so a name that is already set is never
        ' overwritten.
        If e.Row("facility_name").Equals(DBNull.Value) Then
            Dim dRows As DataRowCollection = Facility_ReadOnly.Rows
            Dim carrierDataRow As DataRow = Nothing
            ' With two or more facility rows, the second is used only when the first is a comment
            ' row; if the first is not a comment, no source row is chosen. With exactly one row,
            ' it is used unless it is a comment. With no rows, nothing happens.
            If dRows.Count > 1 Then
                If Facility_ReadOnly.IsCommentRow(dRows(0)) Then
                    carrierDataRow = dRows(1)
                End If
            ElseIf dRows.Count > 0 Then
                If Not Facility_ReadOnly.IsCommentRow(dRows(0)) Then
                    carrierDataRow = dRows(0)
                End If
            End If
            If carrierDataRow IsNot Nothing Then
                Dim facilityName As String = carrierDataRow("facility_name").ToString()
                ' An empty facility name falls back to the facility code. If both are empty, the
                ' empty string is still written.
                If facilityName.Equals(String.Empty) Then
                    facilityName = carrierDataRow("facility_code").ToString()
                End If
                ' This assignment changes facility_name itself. If the handler fires again for
                ' that change, the DBNull check stops it from repeating.
                e.Row("facility_name") = facilityName
            End If
        End If
    End Sub

    Private Sub SafetyTopicPopulate(ByVal sender As Object, ByVal e As System.Data.DataColumnChangeEventArgs)
        Dim dr As DataRow = e.Row
        ' The changed column's name is lowercased before matching. Only the three columns below
        ' are handled; changes to any other column are ignored.
        Select Case e.Column.ColumnName.ToLower()
            Case "topics"
                ' Copies the topic into topic_text, a singular name, while topics2 goes to
                ' topics2_text. A null topic leaves the text column as it was.
                If dr("topics").Equals(DBNull.Value) = False Then
                    Dim topicString As String = dr("topics").ToString()
                    dr("topic_text") = topicString
                End If

            Case "topics2"
                If dr("topics2").Equals(DBNull.Value) = False Then
                    Dim topicString As String = dr("topics2").ToString()
                    dr("topics2_text") = topicString
                End If

            Case "attendee"
                ' A null attendee leaves attendee_text unchanged. Any other value is copied as its
                ' string form.
                If Not dr("attendee").Equals(DBNull.Value) Then
                    Dim attendeeString As String = dr("attendee").ToString()
                    dr("attendee_text") = attendeeString
                End If
        End Select
    End Sub

#End Region


End Class
