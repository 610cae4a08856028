' Extends the EDGE handler with checks that fill derived fields on an edited field-data row, and
' with file opening. The column-change handlers write a purge volume converted to liters from
' historical micropurge data, the in-use data logger at the row's location taken from the
' package's dt_equipment table, and the install state of equipment in Equipment_v1 once both an
' installed flag and an install date exist in LocationParameter_v1. CheckEquipmentCode resolves an
' equipment code for a result row by matching equipment types between the location's
' measurement_equipment entry and dt_equipment. Open picks an instrument-specific loader from the
' file extension and table name, and falls back to a generic loader for the extension when none
' applied. Every handler except LoggerInstalledChecks runs only while IsEdge is set and IsLoading
' is not.
Imports System
Imports System.IO
Imports System.Data
Imports System.Linq
Imports SyreRa.EDP
Imports SyreRa.EDP.IO
Imports SyreRa.EDP.Extensions
Imports System.Text.RegularExpressions
Imports Infragistics.Win.UltraWinGrid
Imports Infragistics.Win.UltraWinEditors
Imports SyreRa.EDGE.Extras.GridModifiers
Imports System.Globalization.CultureInfo

Partial Public Class EDGE_Handler : Inherits SyreRa.EDP.EddCustomHandler

#Region " Variable Declarations "

#Region " Table Name Declarations "

#End Region

#End Region

#Region " Custom EDD Handler Sub-routines "

#Region " EDD Import Sub-routines "

#Region " Data-logger presence before hand validata "

    'Calculate Purge_Volume 
    Private Sub EDGE_CALC_DBVOL(ByVal e As DataColumnChangeEventArgs)
        ' Nothing is written unless EDGE_Historical is available; with no matching historical row
        ' the volume stays zero and the row is left untouched.
        If Not IsLoading AndAlso IsEdge AndAlso EDGE_Historical IsNot Nothing Then
            Dim purgeCalcMethod As String = Get_purgecalcmethod(e.Row).ToString
            ' Check if it is historical data and if an unit is present.
            Dim d_micropurge As Double = 0
            Dim f_volume As Decimal = New Decimal
            Dim s_unit As String = String.Empty
            Dim s_value As String = "value"
            Dim s_unit_col As String = "unit"
            ' Only the first MICROPURGE_VOLUME row for the location is used; single quotes in
            ' sys_loc_code are doubled so the filter expression stays valid.
            Dim rows() As DataRow = EDGE_Historical.Select(String.Format("sys_loc_code='{0}' and value_group = '{1}'", e.Row("sys_loc_code").Replace("'", "''"), "MICROPURGE_VOLUME"))
            ' The historical row counts only if it has both a numeric value and a unit; a
            ' non-numeric value or a missing unit keeps f_volume at zero, which skips the
            ' conversion below.
            If rows.Length > 0 AndAlso Not rows(0).IsNull(s_value) AndAlso Double.TryParse(rows(0)(s_value), d_micropurge) AndAlso Not rows(0).IsNull(s_unit_col) Then
                s_unit = rows(0)(s_unit_col).ToString
                f_volume = New Decimal(d_micropurge)
            End If
            ' Zero or negative volumes are not written, so purge_vol_calc keeps any earlier value
            ' in that case.
            If s_unit.Length > 0 AndAlso f_volume > Decimal.Zero Then
                With e.Row
                    ' Units are matched in lower case and converted to liters. Example: 2 with
                    ' unit "Gal" gives 2 × 3.78541 = 7.57082, stored as "7.571"; 250 with "mL"
                    ' gives 0.25. An unrecognised unit matches no case and the raw number is
                    ' stored unconverted.
                    Select Case s_unit.ToLower
                        Case "gallon", "gal", "gal.", "gallons", "g"
                            f_volume = CType(f_volume, Double) * 3.78541
                        Case "liter", "lit", "lit.", "l"
                            f_volume = f_volume
                        Case "milliliter", "ml", "ml."
                            f_volume = CType(f_volume, Double) * 0.001
                    End Select
                    ' Rounded to three decimals before being written as text.
                    .Item("purge_vol_calc") = Math.Round(f_volume, 3).ToString
                End With
            End If
        End If
    End Sub

    Private Function ConvertToTime(ByVal sampleTime As String) As String
        'This function will break up the event_time or Sample_time into pieces
        'Some events must be broken down in order for it to write to the table.

        Dim tResult As String = String.Empty

        ' Only a value of exactly four characters with no colon is changed, for example "1430"
        ' becomes "14:30". Everything else is returned as given. sampleTime must not be Nothing.
        If sampleTime.IndexOf(":"c) > 0 And sampleTime.Length <= 4 Then
            ' A short value that already has a colon after its first character, such as "9:30", is
            ' kept as is.
            tResult = sampleTime
        ElseIf sampleTime.Length = 4 Then
            ' Splits the four characters into hours and minutes, for example "0905" becomes
            ' "09:05"; the pieces are not checked to be digits or in range.
            sampleTime = Microsoft.VisualBasic.Left(sampleTime, 2) & ":" & Microsoft.VisualBasic.Right(sampleTime, 2)
            tResult = sampleTime
        Else
            tResult = sampleTime
        End If

        Return tResult

    End Function

#Region " Datalogger presence checks "

    ''' <summary>
    ''' Populates Datalogger in session on activity_type change to datalogger
    ''' </summary>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub PopulateDataLoggerInSession(ByVal e As DataColumnChangeEventArgs)
        ' Runs only for rows that have a location, since the lookup targets equipment recorded at
        ' that same location.
        If IsEdge AndAlso Not IsLoading AndAlso e.Row("sys_loc_code").ToString.Length > 0 Then
            Try
                Dim sysLocCode As String = ""
                Dim equipTable As DataTable = Nothing
                Dim operationStatus As String = String.Empty

                sysLocCode = e.Row("sys_loc_code")
                ' Only dt_equipment rows whose operation_status equals equipmentActivityInuse, the
                ' value LoggerInstalledChecks writes on a confirmed install, are considered.
                operationStatus = equipmentActivityInuse

                If Efd.package.Tables.Contains("dt_equipment") Then
                    equipTable = Efd.package.Tables("dt_equipment")
                End If

                If equipTable IsNot Nothing Then
                    ' equipment_code is filled only when activity_type equals
                    ' equipmentActivityType; the first matching in-use equipment row at the
                    ' location supplies it, and with no match the current value is kept.
                    If Not e.Row.IsNull("activity_type") AndAlso e.Row("activity_type") = equipmentActivityType Then
                        Dim rViewRow() As DataRow = equipTable.Select(String.Format("sys_loc_code = '{0}' and operation_status = '{1}'", sysLocCode.Replace("'", "''"), operationStatus))
                        If rViewRow.Count > 0 Then
                            e.Row("equipment_code") = rViewRow(0)("equipment_code").ToString
                        End If
                    End If
                End If
            Catch ex As Exception

            End Try
        End If
    End Sub

    ''' <summary>
    ''' Checks if Datalogger is present at the location
    ''' </summary>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub DataLoggerPresent(ByVal e As DataColumnChangeEventArgs)
        If IsEdge AndAlso Not IsLoading Then
            Try
                ' Defaults to "No" so the flag is reset when dt_equipment is missing or has no
                ' in-use row for the location.
                Dim datalogger_present As String = "No"
                Dim sysLocCode As String = ""
                Dim dt_equipmentTable As DataTable = Nothing
                Dim operationStatus As String = String.Empty

                sysLocCode = e.Row("sys_loc_code")
                operationStatus = equipmentActivityInuse

                If Efd.package.Tables.Contains("dt_equipment") Then
                    dt_equipmentTable = Efd.package.Tables("dt_equipment")
                End If

                If dt_equipmentTable IsNot Nothing Then
                    'We will always have one Datalogger in use at a location
                    Dim rViewRow() As DataRow = dt_equipmentTable.Select(String.Format("sys_loc_code = '{0}' and operation_status = '{1}'", sysLocCode.Replace("'", "''"), operationStatus))
                    If rViewRow.Count > 0 Then
                        datalogger_present = "Yes"
                        ' datalogger_specific is only written on a match, so an earlier code
                        ' remains when the flag goes back to "No".
                        e.Row("datalogger_specific") = rViewRow(0)("equipment_code").ToString
                    End If
                End If
                ' Written in both outcomes; an exception raised before this point skips the write
                ' and is caught below.
                e.Row("datalogger_present") = datalogger_present
            Catch ex As Exception

            End Try
        End If
    End Sub

#End Region

#Region " Equipment Checks "

    ''' <summary>
    ''' Keeps Equipment_v1 in step with two location parameters, the installed flag
    ''' (equipmentActivityInstalled) and the install date (equipmentActivityInstalledDate).
    ''' Whichever of the two is edited, the other is looked up for the same location and equipment,
    ''' and Equipment_v1 changes only when both exist.
    ''' </summary>
    Private Sub LoggerInstalledChecks(ByVal e As DataColumnChangeEventArgs)
        Dim row As DataRow = e.Row
        Dim sysLocCode As String = ""
        Dim equipmentCode As String = ""
        Dim parameterCode As String = ""
        ' Acts only on equipment activity rows with a non-empty proposed value and an equipment
        ' code.
        If e.Row("activity_type").ToString.Equals(equipmentActivityType) AndAlso Not e.ProposedValue.ToString.Equals(String.Empty) AndAlso Not e.Row("equipment_code").ToString.Equals(String.Empty) Then
            ' parameterCode is set to the partner of the edited parameter, not the edited one
            ' itself; any other parameter returns at once.
            If e.Row("parameter_code").ToString.Equals(equipmentActivityInstalled) Then
                parameterCode = equipmentActivityInstalledDate
            ElseIf e.Row("parameter_code").ToString.Equals(equipmentActivityInstalledDate) Then
                parameterCode = equipmentActivityInstalled
            Else
                Return
            End If
            sysLocCode = e.Row("sys_loc_code").ToString
            equipmentCode = e.Row("equipment_code").ToString
            ' Quotes are doubled in all three values; only the first partner row found is read.
            Dim rViewRow() As DataRow = LocationParameter_v1.Select(String.Format("sys_loc_code = '{0}' AND parameter_code = '{1}' AND equipment_code = '{2}'", sysLocCode.Replace("'", "''"), parameterCode.Replace("'", "''"), equipmentCode.Replace("'", "''")))
            If rViewRow.Count > 0 Then
                'install_date
                If parameterCode = equipmentActivityInstalledDate Then
                    If e.Row("parameter_value").ToString.Equals("Y") Then
                        'Find all entries in equipment where equipment_code = ? and set 
                        'install_date, operation_status = in use and sys_loc_code
                        For Each storageRow As DataRow In Equipment_v1.Rows
                            ' Equipment codes are compared case-insensitively, and every
                            ' Equipment_v1 row with that code is updated, not just the first.
                            If storageRow("equipment_code").ToString.ToUpper = equipmentCode.ToString.ToUpper Then
                                ' The date comes from the partner row, so a flag set to "Y" before
                                ' any date row exists changes nothing until the date is entered.
                                storageRow("install_date") = rViewRow(0)("parameter_value").ToString
                                storageRow("operation_status") = equipmentActivityInuse
                                storageRow("sys_loc_code") = sysLocCode
                            End If
                        Next
                    ElseIf e.Row("parameter_value").ToString.Equals("N") Then
                        'operation_status = in-storage
                        For Each storageRow As DataRow In Equipment_v1.Rows
                            If storageRow("equipment_code").ToString.ToUpper = equipmentCode.ToString.ToUpper Then
                                ' An "N" flag only moves the equipment to storage; install_date
                                ' and sys_loc_code are left as they were.
                                storageRow("operation_status") = equipmentActivityInstorage
                            End If
                        Next
                    End If
                ElseIf parameterCode = equipmentActivityInstalled Then
                    ' In this branch the edited row is the install date and the partner flag
                    ' decides the outcome; flag values other than "Y" or "N" change nothing.
                    If rViewRow(0)("parameter_value").ToString.Equals("Y") Then
                        'Enter install_date, sys_loc_code, operation_status to Datalogger in location equipment

                        For Each equipmentRow As DataRow In Equipment_v1.Rows
                            If equipmentRow("equipment_code").ToString.ToUpper = equipmentCode.ToString.ToUpper Then
                                ' The install date comes from the edited row's own
                                ' parameter_value.
                                equipmentRow("install_date") = e.Row("parameter_value").ToString
                                equipmentRow("operation_status") = equipmentActivityInuse
                                equipmentRow("sys_loc_code") = sysLocCode
                            End If
                        Next
                    ElseIf rViewRow(0)("parameter_value").ToString.Equals("N") Then
                        For Each equipmentRow As DataRow In Equipment_v1.Rows
                            If equipmentRow("equipment_code").ToString.ToUpper = equipmentCode.ToString.ToUpper Then
                                equipmentRow("operation_status") = equipmentActivityInstorage
                            End If
                        Next
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Returns the row's equipment_code when it is set; otherwise tries to derive one, returning an
    ''' empty string when any lookup step finds nothing.
    ''' </summary>
    Public Function CheckEquipmentCode(ByVal eddRow As DataRow) As String

        Dim equipment_code As String = ""
        Dim methodAnalyteGroupCode As String = ""
        Dim MEquipmentTable As DataTable = Nothing
        Dim rtEquipmentTable As DataTable = Nothing
        Dim rViewRow() As DataRow = Nothing
        Dim casRn As String = ""
        Dim equipmentType As String = ""
        Dim sysLocationCode As String = ""
        Dim LocationEquipmentColumnList As New List(Of String)
        Dim equipmentTypeDict As New Dictionary(Of String, String)
        Dim EquipmentCodeReturned As String = ""


        equipment_code = eddRow("equipment_code").ToString
        ' The remark column is read as a method analyte group code for the lookup below.
        methodAnalyteGroupCode = eddRow("remark").ToString
        casRn = eddRow("cas_rn").ToString
        sysLocationCode = eddRow("sys_loc_code").ToString

        If equipment_code.Equals(String.Empty) Then
            If Not String.IsNullOrEmpty(methodAnalyteGroupCode) Then
                'Get The Equipment_type to use in lookups
                'remarks to methodAnalyteGroupCode
                If Efd.package.Tables.Contains("rt_mth_anl_group_member") Then
                    ' The group member row for this group and CAS number gives the equipment_type
                    ' the result needs; only the first match is used.
                    rViewRow = Efd.package.Tables("rt_mth_anl_group_member").Select(String.Format("method_analyte_group_code = '{0}' AND cas_rn = '{1}'", methodAnalyteGroupCode, casRn))
                    If rViewRow.Count > 0 Then
                        equipmentType = rViewRow(0)("equipment_type").ToString
                        'Get all equipment codes of the location from the measurement_equipment layer
                        'and look them up in the dt_equipment layer
                        'If a match of the equipment_type is found fill that Equipment_code
                        If Efd.Tables.Contains("measurement_equipment") Then
                            MEquipmentTable = Efd.Tables("measurement_equipment")
                        End If
                        If Efd.package.Tables.Contains("dt_equipment") Then
                            rtEquipmentTable = Efd.package.Tables("dt_equipment")
                        End If
                        If rtEquipmentTable IsNot Nothing AndAlso MEquipmentTable IsNot Nothing Then
                            ' Only the first measurement_equipment row for the location is used.
                            Dim rows() As DataRow = MEquipmentTable.Select(String.Format("sys_loc_code = '{0}'", sysLocationCode.Replace("'", "''")))
                            If rows.Count > 0 Then
                                ' Every value in that row is tried as an equipment code,
                                ' sys_loc_code included; values matching zero or several
                                ' dt_equipment rows are skipped, and the first value matching
                                ' exactly one row of the wanted equipment_type is returned.
                                For Each col As Object In rows(0).ItemArray
                                    Dim results() As DataRow = rtEquipmentTable.Select(String.Format("equipment_code = '{0}'", col.ToString.Replace("'", "''")))
                                    If results.Count = 1 Then
                                        If results(0)("equipment_type").ToString.Equals(equipmentType) Then
                                            EquipmentCodeReturned = col
                                            Exit For
                                        End If
                                    End If
                                Next
                            End If
                        End If
                    End If
                End If
            End If
        Else
            EquipmentCodeReturned = equipment_code
        End If

        Return EquipmentCodeReturned
    End Function

#End Region
#End Region

#End Region

#Region " EDD IO Overrides "

    ''' <summary>
    ''' Loads filename into Efd in two stages: an instrument-specific loader chosen by extension and
    ''' table name, then a generic loader by extension when the first stage set nothing.
    ''' </summary>
    Public Overrides Function Open(ByVal filename As String, ByRef Efd As EddFormatDefinition, Optional ByVal tablename As String = "") As Boolean
        ' Nothing means no loader has run yet; a False result from a specific loader still counts
        ' as a value and prevents the fallback.
        Dim rVal As Boolean? = Nothing
        If IsEdge Then

            ' If there are multiple control types, the the override can also be modified to allow for different file extensions and/or tables. 
            Dim sExt As String = Path.GetExtension(filename).ToLower
            Select Case sExt

                Case ".xls", ".xlsx"

                    Select Case tablename.ToUpper
                        Case "GENERIC_FIELD_RESULTS"
                            rVal = LoadGenericFieldResults(filename, Efd)
                        Case "QED_MP20"
                            rVal = SyreRa.EDP.IO.ExcelFile.LoadWorkbook(filename, Efd, "QED_MP20")
                        Case "LIVE_LOGGER_DATA"
                            rVal = LoadGenericLiveData(filename, Efd)
                    End Select


                ' The same Solinst table names go to XML loaders for .xle files and to separate
                ' CSV loaders below.
                Case ".xle"

                    Select Case tablename.ToUpper
                        Case "SOLINST_GOLDLEVEL"
                            rVal = LoadSolinst_GoldLevel_XML(filename, Efd)
                        Case "SOLINST_BAROLOGGER"
                            rVal = LoadSolinst_Barologger_XML(filename, Efd)
                    End Select

                Case ".csv"

                    Select Case tablename.ToUpper
                        Case "HYDROLAB_MS5"
                            rVal = LoadMS5New(filename, Efd)
                        Case "YSI_556"
                            rVal = LoadYSI556ProPlus(filename, Efd)
                        Case "YSI_PROPLUS"
                            rVal = LoadYSI556ProPlus(filename, Efd)
                        Case "YSI_6600V2", "YSI_6920"
                            rVal = LoadYSI6600v2(filename, Efd)
                        Case "YSI_EXO1"
                            rVal = LoadEXO1(filename, Efd)
                        Case "SOLINST_GOLDLEVEL"
                            rVal = LoadSolinst_GoldLevel(filename, Efd)
                        Case "SOLINST_BAROLOGGER"
                            rVal = LoadSolinst_Barologger(filename, Efd)
                        Case "QED_MP20"
                            rVal = LoadQEDMP20(filename, Efd)
                        Case TABLE_LANDTEC_GA2000.ToUpper
                            rVal = LoadGA2000(filename, Efd)
                        Case "Horiba_U".ToUpper
                            rVal = LoadHoribaU(filename, Efd)
                        Case "RST".ToUpper
                            rVal = LoadRST(filename, Efd)
                        Case "GEOKON_4500"
                            ' If the Geokon_4500 table is absent, rVal stays Nothing and the file
                            ' goes to the generic CSV loader instead.
                            If Efd.Tables.Contains("Geokon_4500") Then
                                rVal = LoadGeokon(filename, Efd.Tables("Geokon_4500"))
                            End If
                        Case "In-Situ_SmarTroll".ToUpper
                            rVal = LoadInsituSmarTroll(filename, Efd)
                        Case TABLE_INSITU_LEVEL500.ToUpper
                            rVal = LoadLevelTroll500(filename, Efd)
                    End Select

                Case ".dat"

                    Select Case tablename.ToUpper
                        Case "TOA5"
                            rVal = LoadTOA5(filename, Efd)
                    End Select

                ' TOA5 files use the same loader whether they end in .dat or .txt.
                Case ".txt"

                    Select Case tablename.ToUpper
                        Case "TOA5"
                            rVal = LoadTOA5(filename, Efd)
                        Case "IN-SITU_TROLL9500".ToUpper
                            rVal = LoadTroll9500(filename, Efd)
                        Case TABLE_INSITU_TROLL.ToUpper
                            rVal = LoadInsituTroll(filename, Efd)
                    End Select
            End Select
        End If

        ' Also taken when IsEdge is off or the table name matches none of the cases above.
        If Not rVal.HasValue Then

            Select Case Path.GetExtension(filename).ToLower
                Case ".xls", ".xlsx"
                    rVal = SyreRa.EDP.IO.ExcelFile.LoadWorkbook(filename, Efd)
                Case ".xml"
                    rVal = SyreRa.EDP.IO.XmlFile.LoadFile(filename, Efd)
                Case ".csv"
                    ' The CSV fallback splits on commas with double quotes around fields, into the
                    ' table named by tablename.
                    rVal = SyreRa.EDP.IO.TextFile.LoadFile(filename, Efd.GetTable(tablename), ","c, """"c)
                Case ".zip", ".edd"
                    rVal = SyreRa.EDP.IO.ZipFile.LoadFile(filename, Efd)
                Case ".mdb", ".gpj", ".accdb"
                    rVal = SyreRa.EDP.IO.MdbFile.LoadDatabase(filename, Efd)
                Case Else
                    ' Any other extension, including .xle, .dat and .txt whose table name was not
                    ' matched, is read as a text file with no separator or quote character given.
                    rVal = SyreRa.EDP.IO.TextFile.LoadFile(filename, Efd.GetTable(tablename))
            End Select
        End If
        ' Every fallback branch assigns rVal, so a value is always returned here.
        Return rVal
    End Function


#End Region

#End Region

End Class 'EDGE_Handler
