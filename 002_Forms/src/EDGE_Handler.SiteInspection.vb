' Provides row-level helpers for a spreadsheet import handler. Predicates report whether a column
' of the incoming row holds a value, lookups resolve test, facility and location keys from sibling
' tables or from the database, and formatters shape dates and text. Most methods take the incoming
' row (eddRow) and, where they need the target data set, the row being filled (targetRow),
' reaching other tables through its DataSet. The site inspection code shares class state
' (SiteInspectionTable, Location_v1 and currentSiteInspectionFacilityId) with the rest of the
' class. A new facility id stored by GetCreateSiteInspectionFacilityId is seen by
' GetSiteInspectionFacilityId only if the create call runs first.
Imports System.Text
Imports SyreRa.Common.Data
Imports SyreRa.EDP
Imports SyreRa.EDGE.Import

Partial Public Class EDGE_Handler
    Inherits EddCustomHandler

    ' ------------------------------------------------------------------------------
    ' ----------------------------GLOBALVARIABLES-----------------------------------
    ' ------------------------------------------------------------------------------

    'Water Quality

    '----------------------UPDATE STARTS------------------------
    '----------------------UPDATE ENDS--------------------------

    Dim g As Dictionary(Of String, String)

#Region "ImportCustomFunctions"

#Region "Sampling Events"
#End Region

#End Region

#Region "ImportCustomFunctions"

    ''' <summary>
    ''' Each of the six MethodOther wrappers uses the text of one method_otherN column as the
    ''' analytic method and passes no fraction, so the fraction clause is left out of the filter.
    ''' </summary>
    Function GetWaterQualityMethodOther1TestID(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As Integer
        Return GetWaterQualityTestID(eddRow, targetRow, eddRow("method_other1").ToString())
    End Function

    Function GetWaterQualityMethodOther2TestID(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As Integer
        Return GetWaterQualityTestID(eddRow, targetRow, eddRow("method_other2").ToString())
    End Function

    Function GetWaterQualityMethodOther3TestID(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As Integer
        Return GetWaterQualityTestID(eddRow, targetRow, eddRow("method_other3").ToString())
    End Function

    Function GetWaterQualityMethodOther4TestID(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As Integer
        Return GetWaterQualityTestID(eddRow, targetRow, eddRow("method_other4").ToString())
    End Function

    Function GetWaterQualityMethodOther5TestID(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As Integer
        Return GetWaterQualityTestID(eddRow, targetRow, eddRow("method_other5").ToString())
    End Function

    Function GetWaterQualityMethodOther6TestID(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As Integer
        Return GetWaterQualityTestID(eddRow, targetRow, eddRow("method_other6").ToString())
    End Function

    ''' <summary>
    ''' Finds a dt_test row by sample id, analytic method, analysis_date equal to this row's
    ''' sample_date and, optionally, fraction. Values are placed between single quotes in a DataView
    ''' filter, with single quotes in the sample id and analytic method doubled. Returns -1 when nothing matches.
    ''' </summary>
    Function GetWaterQualityTestID(ByVal eddRow As DataRow, ByVal targetRow As DataRow, _
                                   ByVal analyticMethod As String, _
                                   ByVal fraction As String) As Integer
        ' The filter is built as plain expression text, so quotes are doubled: sample id A'1
        ' becomes sample_id = 'A''1', which the DataView expression parser reads back as A'1.
        Dim sb As New StringBuilder(255)
        sb.Append("sample_id = '" & Replace(CStr(MyBase.GetSampleId(eddRow, targetRow)), "'", "''") & "'")
        sb.Append(String.Format(" AND analytic_method = '{0}' ", Replace(analyticMethod, "'", "''")))
        ' sample_date is inserted as its ToString text, and the filter parses that text when
        ' comparing it with analysis_date.
        sb.Append(String.Format(" AND analysis_date = '{0}' ", eddRow("sample_date").ToString()))
        ' A fraction that is Nothing or empty leaves the clause out, so tests of any fraction
        ' match.
        If Not String.IsNullOrEmpty(fraction) Then
            sb.AppendFormat(" AND fraction = '{0}' ", fraction)
        End If

        ' The filter is set on the table's DefaultView, which every user of that view shares, and
        ' it stays set after this method returns.
        Dim dv As DataView = targetRow.Table.DataSet.Tables("dt_test").DefaultView
        dv.RowFilter = sb.ToString()

        ' When several rows match, the last row in the view is used. A test_id that cannot be
        ' converted to Integer, such as DBNull, goes to the Catch and yields -1, the same as no
        ' match.
        If (dv.Count > 0) Then
            Try
                Return CInt(dv.Item(dv.Count - 1).Item("test_id"))
            Catch ex As Exception
                Return -1
            End Try
        Else
            Return -1
        End If
    End Function

    ''' <summary>
    ''' This three-argument overload is used by the MethodOther wrappers and passes Nothing as the
    ''' fraction.
    ''' </summary>
    Private Function GetWaterQualityTestID(ByVal eddRow As DataRow, ByVal targetRow As DataRow, _
                                   ByVal analyticMethod As String) As Integer
        Return GetWaterQualityTestID(eddRow, targetRow, analyticMethod, Nothing)
    End Function

    ''' <summary>
    ''' Each Has... predicate returns True when the named column of the incoming row is not DBNull.
    ''' DataRow.IsNull throws if the name is not a column of the row's table, so each name must
    ''' match a column of the import format.
    ''' </summary>
    Function HasStreamOutletCondition(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("stream_outlet_cond")
    End Function

    Function HasGeneralConditions(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("general_conditions")
    End Function

    Function HasFieldFlow(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("field_flow")
    End Function

    Function HasFieldPh(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("field_ph")
    End Function

    Function HasFieldTemperature(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("field_temperature")
    End Function

    Function HasFieldDO(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("field_d_o")
    End Function

    Function HasFieldConductivity(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("field_conductivity")
    End Function

    Function HasFieldChlorine(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("field_chlorine")
    End Function

    Function HasFieldOilGrease(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("field_oil_grease")
    End Function

    Function HasLabAlkalinity(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("lab_alkalinity")
    End Function

    Function HasLabHardness(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("lab_hardness")
    End Function

    Function HasLabEColi(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("lab_e_coli")
    End Function

    Function HasLabFecalColiform(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("lab_fecal_coliform")
    End Function

    Function HasLabToc(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("lab_toc")
    End Function

    Function HasLabTotAmmonia(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("lab_tot_ammonia")
    End Function

    Function HasLabNitrite(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("lab_nitrite")
    End Function

    Function HasLabNitrate(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("lab_nitrate")
    End Function

    Function HasLabTkn(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("lab_tkn")
    End Function

    Function HasLabTotPhosphorous(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("lab_tot_phosphorous")
    End Function

    Function HasLabOrthoPhosphate(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("lab_ortho_phosphate")
    End Function

    Function HasLabTds(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("lab_tds")
    End Function

    Function HasLabTss(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("lab_tss")
    End Function

    Function HasLabChloride(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("lab_chloride")
    End Function

    Function HasLabSulfate(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("lab_sulfate")
    End Function

    Function HasFieldTurbidity(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("field_turbidity")
    End Function

    ''' <summary>
    ''' HasOther1Test and HasOther5Test need only the result and CAS values, while the Other2, 3, 4
    ''' and 6 checks also need the method column to hold a value.
    ''' </summary>
    Function HasOther1Test(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("result_other1") AndAlso Not eddRow.IsNull("cas_other1")
    End Function

    Function HasOther2Test(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("result_other2") AndAlso Not eddRow.IsNull("cas_other2") AndAlso Not eddRow.IsNull("method_other2")
    End Function

    Function HasOther3Test(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("result_other3") AndAlso Not eddRow.IsNull("cas_other3") AndAlso Not eddRow.IsNull("method_other3")
    End Function

    Function HasOther4Test(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("result_other4") AndAlso Not eddRow.IsNull("cas_other4") AndAlso Not eddRow.IsNull("method_other4")
    End Function

    Function HasOther5Test(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("result_other5") AndAlso Not eddRow.IsNull("cas_other5")
    End Function

    Function HasOther6Test(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("result_other6") AndAlso Not eddRow.IsNull("cas_other6") AndAlso Not eddRow.IsNull("method_other6")
    End Function

    ''' <summary>
    ''' The result is an Object. When both minutes and measurement_date parse, it is a short
    ''' date-time string in the current culture's "g" format; otherwise it is the raw
    ''' measurement_date value, DBNull included.
    ''' </summary>
    Function GetMeasurementDateTime(ByVal eddRow As DataRow)

        Dim stringMinutes As String = eddRow("minutes").ToString()
        Dim doubleMinutes As Double
        Dim measurementDate As DateTime

        ' minutes must parse as a whole number. "90" added to a date at midnight gives 01:30 on
        ' that day, while "1.5" or an empty cell fails and falls through to the raw value.
        If Integer.TryParse(stringMinutes, doubleMinutes) AndAlso DateTime.TryParse(eddRow("measurement_date").ToString(), measurementDate) Then
            Return measurementDate.AddMinutes(doubleMinutes).ToString("g")
        Else
            Return eddRow("measurement_date")
        End If

    End Function

    ''' <summary>
    ''' Function to get Facility ID based on Faciltiy Code .
    ''' </summary>
    ''' <param name="eddRow">Datarow to take the current row of Excel Sheet</param>
    ''' <returns>Facility ID </returns>
    Function GetFacilityIDFromFacilityCode(ByVal eddRow As DataRow)
        ' Searches the package's in-memory dt_facility table rather than the database, with quotes
        ' in the code doubled. The first matching row wins, and no match returns Nothing.
        Dim Dt_Facility As DataTable = Efd.package.Tables("dt_facility")
        Dim FItems As String = String.Format("{0} = '{1}'", "facility_code", eddRow("facility_code").ToString().Replace("'", "''"))
        Dim Facilityrows As DataRow() = Dt_Facility.Select(FItems)
        Dim strFacilityID As String = String.Empty
        If Facilityrows.Count > 0 Then
            strFacilityID = CStr(Facilityrows(0)("facility_id"))
        Else
            Return Nothing
        End If
        Return strFacilityID
    End Function

    ''' <summary>
    ''' Returns measurement_date as stored, without the minutes offset that GetMeasurementDateTime
    ''' applies.
    ''' </summary>
    Function GetMeasurementDateTimeForFacility(ByVal eddRow As DataRow)

        Return eddRow("measurement_date")

    End Function

    ''' <summary>
    ''' Returns "Y" when the fld_qualifier text equals the class member fldQualifierValue, using a
    ''' case-sensitive ordinal comparison. Otherwise it passes dry_indicator_yn through as text,
    ''' with DBNull becoming an empty string.
    ''' </summary>
    Function CheckFldQualifier(ByVal eddRow As DataRow) As String
        Dim fldQualifierRead As String = ""
        Dim dryIndicator As String = eddRow("fld_qualifier").ToString()
        fldQualifierRead = ""

        If dryIndicator.Equals(fldQualifierValue) Then
            fldQualifierRead = "Y"
        Else
            fldQualifierRead = eddRow("dry_indicator_yn").ToString()
        End If

        Return fldQualifierRead

    End Function

    ''' <summary>
    ''' Follows the same rule as GetMeasurementDateTime but uses start_date: a whole-number minutes
    ''' value and a parseable start_date give a "g"-formatted string, and anything else returns
    ''' start_date untouched.
    ''' </summary>
    Function GetStartDateTime(ByVal eddRow As DataRow)

        Dim stringMinutes As String = eddRow("minutes").ToString()
        Dim doubleMinutes As Double
        Dim startDate As DateTime

        If Integer.TryParse(stringMinutes, doubleMinutes) AndAlso DateTime.TryParse(eddRow("start_date").ToString(), startDate) Then
            Return startDate.AddMinutes(doubleMinutes).ToString("g")
        Else
            Return eddRow("start_date")
        End If

    End Function

    ''' <summary>
    ''' When the incoming end_date is DBNull or empty text (DBNull.ToString gives an empty string),
    ''' the target row's existing value is returned. Any other value replaces it.
    ''' </summary>
    Function GetEndDateTime(ByVal eddRow As DataRow, ByVal targetRow As DataRow)

        If String.IsNullOrEmpty(eddRow("end_date").ToString()) Then
            Return targetRow("end_date")
        Else
            Return eddRow("end_date")
        End If


    End Function


    ''' <summary>
    ''' ConvertToUpper is a class setting read as text. When it equals "Y" in any letter case, the
    ''' column text is upper-cased; otherwise the stored value is returned converted to String. A
    ''' DBNull column gives an empty string in both cases.
    ''' </summary>
    Public Function GetUpperValue(ByVal eddrow As DataRow, ByVal Field As String) As String

        GetUpperValue = String.Empty
        Dim ConvertToLower As String = ConvertToUpper
        If Not IsDBNull(eddrow(Field)) Then
            If ConvertToLower.ToUpper() = "Y" Then
                GetUpperValue = eddrow(Field).ToString.ToUpper
            Else
                GetUpperValue = eddrow(Field)
            End If
        End If

    End Function

#Region "Site Inspection"

    'Staging Site Inspection Table
    Function HasWeather(ByVal eddRow As DataRow) As Boolean
        ' The site inspection predicates follow the same DBNull test, using the column named in
        ' each body. For HasRegUSTTotal, HasRegASTTotal, HasPropOBProdWellsYN and Has_OthObs, that
        ' column (RegUSTYNTotal, RegASTYNTotal, PropOBProdWells, Comment) differs from the method
        ' name.
        Return Not eddRow.IsNull("Weather")
    End Function

    Function HasTemp(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("Temp")
    End Function

    Function HasMethReconn(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("MethReconn")
    End Function


    Function HasPropAccess(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("PropAccess")
    End Function

    Function HasInAttend(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("InAttend")
    End Function

    Function HasSiteRepPres(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("SiteRepPres")
    End Function

    Function HasLandUseW(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("LandUseW")
    End Function

    Function HasLandUseN(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("LandUseN")
    End Function

    Function HasLandUseE(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("LandUseE")
    End Function

    Function HasLandUseS(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("LandUseS")
    End Function

    Function HasRegUSTYN(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("RegUSTYN")
    End Function

    Function HasRegUSTTotal(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("RegUSTYNTotal")
    End Function

    Function HasRegASTYN(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("RegASTYN")
    End Function

    Function HasRegASTTotal(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("RegASTYNTotal")
    End Function


    Function HasPropGrdCov(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("PropGrdCov")
    End Function

    Function HasPropGrdDisturb(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("PropGrdDisturb")
    End Function

    Function HasPropSurfTopo(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("PropSurfTopo")
    End Function

    Function HasPropOBVegStressYN(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("PropOBVegStressYN")
    End Function

    Function HasPropOBSurfH2O(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("PropOBSurfH2O")
    End Function

    Function HasPropOBstmH2OYN(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("PropOBstmH2OYN")
    End Function

    Function HasPropOBdemoDebrisYN(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("PropOBdemoDebrisYN")
    End Function

    Function HasPropOBStndSoilYN(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("PropOBStndSoilYN")
    End Function

    Function HasPropOBStndPavYN(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("PropOBStndPavYN")
    End Function

    Function HasPropOBLiqDschgFROMYN(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("PropOBLiqDschgFROMYN")
    End Function

    Function HasPropOBLiqDschgAWAYYN(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("PropOBLiqDschgAWAYYN")
    End Function

    Function HasPropHisHazSub(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("PropHisHazSub")
    End Function

    Function HasPropHisPetroSub(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("PropHisPetroSub")
    End Function

    Function HasRegMWellsYN(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("RegMWellsYN")
    End Function


    Function HasRegMWellsTotal(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("RegMWellsTotal")
    End Function

    Function HasPropOBMWellsYN(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("PropOBMWellsYN")
    End Function

    Function HasRegHisH2OWellsYN(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("RegHisH2OWellsYN")
    End Function


    Function HasRegHisH2OWellsTotal(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("RegHisH2OWellsTotal")
    End Function

    Function HasPropOBH2OWellsYN(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("PropOBH2OWellsYN")
    End Function

    Function HasPropOBProdWellsYN(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("PropOBProdWells")
    End Function

    Function HasPropOBProdWellsTotal(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("PropOBProdWellsTotal")
    End Function

    Function HasPropOBPiplneYN(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("PropOBPiplneYN")
    End Function

    Function HasPropOBRRailYN(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("PropOBRRailYN")
    End Function

    Function HasPropOBTransfmYN(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("PropOBTransfmYN")
    End Function

    Function HasPropOBChemStor(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("PropOBChemStor")
    End Function

    Function HasPropOBChemOdor(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("PropOBChemOdor")
    End Function

    Function HasPropOBSeptDrnYN(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("PropOBSeptDrnYN")
    End Function

    Function HasPropOBSanitServYN(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("PropOBSanitServYN")
    End Function

    Function HasPropOBInertDebrisYN(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("PropOBInertDebrisYN")
    End Function

    Function HasPropUnkPipelinYN(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("PropUnkPipelinYN")
    End Function

    Function HasPropOBStructYN(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("PropOBStructYN")
    End Function

    Function HasPropOBStructTotal(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("PropOBStructTotal")
    End Function

    Function HasPropOthObsTotal(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("PropOthObsTotal")
    End Function

    Function HasASTOKCondYN(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("ASTOKCondYN")
    End Function

    Function HasASTLeakYN(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("ASTLeakYN")
    End Function

    Function HasAST2ContainYN(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("AST2ContainYN")
    End Function

    Function HasUSTVisYN(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("USTVisYN")
    End Function

    Function HasSTRUCT1OCCPDYN(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("STRUCT1OCCPDYN")
    End Function

    Function HasSTRUCT1Levels(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("STRUCT1Levels")
    End Function

    Function HasSTRUCT1BasemtYN(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("STRUCT1BasemtYN")
    End Function

    Function HasSTRUCT1ConstMat(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("STRUCT1ConstMat")
    End Function

    Function HasSTRUCT1RoofDrn(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("STRUCT1RoofDrn")
    End Function

    Function Has_OthObs(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("Comment")
    End Function

    ''' <summary>
    ''' Function to check the X and Y Coordinates.
    ''' </summary>
    ''' <param name="eddRow">datarow row Object </param>
    ''' <returns>Boolean value</returns>
    Function Has_Coordinate(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As Boolean
        ' Returns True only when both coordinates are present and the location's parent row exists
        ' in dt_location, so a location without a resolvable parent fails even when it has
        ' coordinates.
        If Not eddRow.IsNull("x_coord") AndAlso Not eddRow.IsNull("y_coord") AndAlso GetParentCoordTypeCode(eddRow, targetRow) IsNot Nothing Then
            Return True


        Else
            Return False
        End If

    End Function

    ''' <summary>
    ''' Function to get the parent coordinate type code
    ''' </summary>
    ''' <param name="eddRow">row object of the EDDFormat</param>
    ''' <returns>parent coordinate type code</returns>
    Function GetParentCoordTypeCode(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As String

        ' Makes two lookups in dt_location: first the row for this sys_loc_code, then the row
        ' whose sys_loc_code equals that row's parent_loc_code. For location T1 with parent S1,
        ' the result is S1 only if an S1 row exists; despite the method name, it returns that
        ' parent row's sys_loc_code.
        If Not eddRow.IsNull("sys_loc_code") Then

            ' When the target data set has no dt_location table, the method returns Nothing
            ' instead of failing.
            If targetRow.Table.DataSet.Tables.Contains("dt_location") Then

                Dim Condition As String = String.Format("{0} = '{1}'", "sys_loc_code", eddRow("sys_loc_code").ToString().Replace("'", "''"))
                Dim locationrows As DataRow() = targetRow.Table.DataSet.Tables("dt_location").Select(Condition)
                If locationrows.Count > 0 Then
                    If Not locationrows(0).IsNull("parent_loc_code") Then
                        Dim Condition2 As String = String.Format("{0} = '{1}'", "sys_loc_code", locationrows(0)("parent_loc_code").ToString().Replace("'", "''"))
                        Dim locationrowsParent As DataRow() = targetRow.Table.DataSet.Tables("dt_location").Select(Condition2)
                        If locationrowsParent.Count > 0 Then
                            Return CStr(locationrowsParent(0)("sys_loc_code"))
                        End If


                    End If
                End If
            End If


        End If
        Return Nothing

    End Function

    ''' <param name="eddRow">datarow object of the eddformatdefinition</param>
    ''' <param name="targetRow">datarow object of the target dataset</param>
    ''' <returns>string type inspector info</returns>
    Function GetInspector(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As String

        ' Uses the first dt_location row with this sys_loc_code. A matching row whose inspector is
        ' DBNull returns Nothing.
        If Not eddRow.IsNull("sys_loc_code") Then
            ' A missing dt_location table, a null sys_loc_code or no matching row all fall through
            ' to Nothing.
            If targetRow.Table.DataSet.Tables.Contains("dt_location") Then
                Dim Condition As String = String.Format("{0} = '{1}'", "sys_loc_code", eddRow("sys_loc_code").ToString().Replace("'", "''"))
                Dim locationrows As DataRow() = targetRow.Table.DataSet.Tables("dt_location").Select(Condition)
                If locationrows.Count > 0 AndAlso Not locationrows(0).IsNull("inspector") Then
                    Return CStr(locationrows(0)("inspector"))
                End If
            End If
        End If
        Return Nothing
    End Function

    ''' <param name="eddRow">datarow object of the eddformatdefinition</param>
    ''' <param name="targetRow">datarow object of the target dataset</param>
    ''' <returns>string type Inspection Date info</returns>
    Function GetInspectionDate(ByVal eddRow As DataRow, ByVal targetRow As DataRow) As String

        ' Converts start_date from the first dt_location row with this sys_loc_code to String. A
        ' null code, a missing table or no matching row gives Nothing.
        If Not eddRow.IsNull("sys_loc_code") Then
            If targetRow.Table.DataSet.Tables.Contains("dt_location") Then
                Dim condition As String = String.Format("{0} = '{1}'", "sys_loc_code", eddRow("sys_loc_code").ToString().Replace("'", "''"))
                Dim locationrows As DataRow() = targetRow.Table.DataSet.Tables("dt_location").Select(condition)
                If locationrows.Count > 0 Then
                    Return CStr(locationrows(0)("start_date"))

                End If
            End If
        End If
        Return Nothing

    End Function

    ''' <summary>
    ''' Handles a tank table's TableNewRow event. It gives the new row a generated sys_loc_code,
    ''' adds a location row with that code to Location_v1 and updates the tank total on the first
    ''' site inspection row. Nothing happens when SiteInspectionTable has no rows.
    ''' </summary>
    Private Sub NewTankRecord(ByVal sender As Object, ByVal e As System.Data.DataTableNewRowEventArgs)

        Dim tank_id As String = String.Empty

        If SiteInspectionTable.Rows.Count > 0 Then

            If Not IsDBNull(SiteInspectionTable(0).Item("property_id")) Then

                tank_id = SiteInspectionTable(0).Item("property_id")

                ' Table names containing "AST" get the "_AST_" infix and all others "_UST_". The
                ' suffix is the row count before the new row is added, so for property_id P7 and
                ' an AST table already holding 2 rows, the code is P7_AST_2.
                If e.Row.Table.TableName.Contains("AST") Then
                    tank_id = tank_id & "_AST_"
                Else
                    tank_id = tank_id & "_UST_"
                End If

                tank_id = tank_id & e.Row.Table.Rows.Count.ToString
            End If

            ' When property_id is DBNull, tank_id is still empty here, so the new row and the
            ' Location_v1 row both get an empty sys_loc_code.
            e.Row.Item("sys_loc_code") = tank_id

            'Start Update inserting New Record
            'EDGe-1539-Error in inserting the record in the dt_location_v1 table

            Dim drtank_id As DataRow = Location_v1.NewRow()
            drtank_id.Item("sys_loc_code") = tank_id
            drtank_id.Item("Is_Well_YN") = "N"

            Location_v1.Rows.Add(drtank_id)
            ' TableNewRow fires while the new row is still detached, so Rows.Count leaves it out.
            ' Adding 1 makes ast_total or ust_total include the row being created: with 2 existing
            ' rows, the total becomes 3.
            If e.Row.Table.TableName.Contains("AST") Then
                SiteInspectionTable(0).Item("ast_total") = e.Row.Table.Rows.Count + 1
            Else
                SiteInspectionTable(0).Item("ust_total") = e.Row.Table.Rows.Count + 1
            End If

        End If
    End Sub

    ''' <summary>
    ''' Builds sys_sample_code only when location, sample type, matrix and a parseable sample_date
    ''' are all present; otherwise the row's existing code is left unchanged.
    ''' </summary>
    Private Sub SiteInspection_SampleGeneration(ByVal e As DataColumnChangeEventArgs)
        Dim datevalue As Date
        If Not IsDBNull(e.Row("sys_loc_code")) AndAlso Not IsDBNull(e.Row("sample_type_code")) AndAlso Not IsDBNull(e.Row("sample_matrix_code")) AndAlso _
                                                  Not IsDBNull(e.Row("sample_date")) AndAlso Date.TryParse(CStr(e.Row("sample_date")), datevalue) Then

            Dim propid As String = GetSiteInspectionPropertyId(e.Row("sys_loc_code").ToString())
            Dim sampletype As String = CStr(e.Row("sample_type_code"))
            Dim locatinid As String = CStr(e.Row("sys_loc_code"))
            Dim startdepth As String

            ' Water and Groundwater samples put start_depth in the code and are skipped entirely
            ' when it is DBNull. Every other matrix uses the literal "PSID" in its place. Both
            ' comparisons are case-sensitive.
            If e.Row("sample_matrix_code").ToString().Equals("Groundwater") Or e.Row("sample_matrix_code").ToString().Equals("Water") Then
                If IsDBNull(e.Row("start_depth")) Then
                    Return
                End If
                startdepth = CStr(e.Row("start_depth"))
            Else
                startdepth = "PSID"
            End If
            ' The code is the property id, an underscore, the sample type followed directly by the
            ' location code, then the depth and a six-digit yyMMdd date. Property P7, type N,
            ' location L2 and matrix Soil give P7_NL2_PSID_ followed by the date.
            e.Row("sys_sample_code") = String.Concat(propid, "_", sampletype, locatinid, "_", startdepth, "_", datevalue.ToString("yyMMdd"))
        End If

    End Sub

    ''' <summary>
    ''' Returns "0000" when Efd has no SiteInspection_v1 table or the table is empty; otherwise it
    ''' returns the first row's property_id as text.
    ''' </summary>
    Private Function GetSiteInspectionPropertyId(ByVal sysLocCode As String) As String
        Dim id As String = "0000"
        If Efd.Tables.Contains("SiteInspection_v1") AndAlso _
            Efd.Tables("SiteInspection_v1").Rows.Count > 0 Then
            id = Efd.Tables("SiteInspection_v1").Rows(0)("property_id").ToString()
        End If
        Return id
    End Function

    'Create Facility Id.
    'Site Inspection Sample Matrix

    Function GetCreateSiteInspectionFacilityId(ByVal eddRow As DataRow, ByVal targetRow As DataRow)

        ' facilityId starts empty, so any path without a lookup hit or a new id ends in DBNull.
        Dim facilityId As Integer?
        facilityId = Nothing

        Dim prop_Id As String = "UNKNOWN"
        ' Rows.Count - 1 picks the last SiteInspection_v1 row of the incoming data set, whereas
        ' GetSiteInspectionPropertyId reads row 0; with more than one row the two can differ. The
        ' "UNKNOWN" start value and an empty id both skip the lookup.
        If eddRow.Table.DataSet.Tables.Contains("SiteInspection_v1") AndAlso _
        eddRow.Table.DataSet.Tables("SiteInspection_v1").Rows.Count > 0 Then
            prop_Id = eddRow.Table.DataSet.Tables("SiteInspection_v1").Rows(eddRow.Table.DataSet.Tables("SiteInspection_v1").Rows.Count - 1)("property_id").ToString()
        End If
        If prop_Id.Length > 0 AndAlso prop_Id <> "UNKNOWN" Then
            ' This query runs against the database through the package connection, not against the
            ' in-memory dt_facility. Doubling the quotes keeps an id such as A'1 inside the
            ' literal.
            Dim query As String = String.Format("SELECT facility_id FROM dt_facility WHERE facility_code = '{0}'", prop_Id.Replace("'", "''"))
            Dim ds As New DataSet

            ' Fill loads the matching rows into a new dt_facility table inside the local ds, which
            ' is separate from the package's own dt_facility table.
            Efd.package.Connection.Fill(ds, "dt_facility", query)

            If ds.Tables("dt_facility").Rows.Count > 0 Then
                facilityId = CInt(ds.Tables("dt_facility").Rows(0).Item(0))
            Else

                ' With no existing facility, a new Facility id is drawn from the connection and
                ' also cached as text in currentSiteInspectionFacilityId, so later
                ' GetSiteInspectionFacilityId calls return it without querying. Each call that
                ' finds no facility draws another id.
                facilityId = Efd.package.Connection.NewId(SyreRa.Common.Data.Connection.Ids.Facility)
                currentSiteInspectionFacilityId = CStr(facilityId.Value)

            End If
        End If

        ' The result is either a boxed Integer or DBNull.Value, so it can be assigned directly to
        ' a DataRow column.
        If facilityId.HasValue Then
            Return facilityId
        Else
            Return DBNull.Value
        End If

    End Function

    ''' <summary>
    ''' The cached id from GetCreateSiteInspectionFacilityId takes priority and comes back as a
    ''' String, for every later row regardless of that row's property id. A database hit comes back
    ''' as a boxed Integer. An empty property id or no match returns DBNull without allocating a new
    ''' id.
    ''' </summary>
    Function GetSiteInspectionFacilityId(ByVal eddRow As DataRow, ByVal targetRow As DataRow)

        If currentSiteInspectionFacilityId IsNot Nothing Then

            Return currentSiteInspectionFacilityId

        End If

        Dim facilityId As Integer?
        facilityId = Nothing

        Dim prop_Id As String = String.Empty
        If eddRow.Table.DataSet.Tables.Contains("SiteInspection_v1") AndAlso _
        eddRow.Table.DataSet.Tables("SiteInspection_v1").Rows.Count > 0 Then
            prop_Id = eddRow.Table.DataSet.Tables("SiteInspection_v1").Rows(eddRow.Table.DataSet.Tables("SiteInspection_v1").Rows.Count - 1)("property_id").ToString()
        End If
        If prop_Id.Length > 0 Then

            Dim query As String = String.Format("SELECT facility_id FROM dt_facility WHERE facility_code = '{0}'", prop_Id.Replace("'", "''"))
            Dim ds As New DataSet
            Efd.package.Connection.Fill(ds, "dt_facility", query)

            If ds.Tables("dt_facility").Rows.Count > 0 Then
                facilityId = CInt(ds.Tables("dt_facility").Rows(0).Item(0))
            End If
        End If

        If facilityId.HasValue Then
            Return facilityId
        Else
            Return DBNull.Value
        End If

    End Function

    'Site Inspection Sample Matrix
    Function HasReportOwner(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("report_owner")
    End Function

    Function HasReportTitle(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("report_title")
    End Function

    Function HasInvestPurpose(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("invest_purpose")
    End Function

    Function HasReportContam(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("report_contam")
    End Function

    Function HasWellsInstalled(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("wells_installed")
    End Function

    Function HasContamIdentified(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("contam_identified")
    End Function

    Function HasEnviroReport(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("enviro_report")
    End Function

    Function HasEnviroReportReview(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("enviro_report_review")
    End Function

    Function HasSize(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("size")
    End Function

    Function HasSizeConfirmed(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("size_confirmed")
    End Function

    Function HasActiveDecommisioned(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("active_decommisioned")
    End Function

    Function HasDecommisionedHow(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("decommisioned_how")
    End Function

    Function HasAstAge(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("ast_age")
    End Function

#End Region

#End Region
    'Change X Record of the Location Table
    Function HasLocationAstEastings(ByVal eddRow As DataRow) As Boolean
        ' These location predicates test only the loc_ast_eastings and loc_ast_northings columns
        ' and, unlike Has_Coordinate, do not look up any parent location.
        Return Not eddRow.IsNull("loc_ast_eastings")
    End Function

    Function HasLocationAstNorthings(ByVal eddRow As DataRow) As Boolean
        Return Not eddRow.IsNull("loc_ast_northings")
    End Function

End Class
