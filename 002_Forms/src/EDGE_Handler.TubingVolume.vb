' Computes the volume held in sampling tubing for one data row and writes it, with a derived purge
' volume, back into that same row. The handler receives the row through a column-change event. It
' checks that lengths, diameters, units and at least one equipment volume are present. It then
' converts the mixed length units into one cubic unit and scales the result to the row's volume
' unit. The per-row purge-calculation method decides whether the flow-cell volume is added to the
' tubing and pump volumes.
Imports SyreRa.EDGE.Common
Imports Infragistics.Win.UltraWinGrid
Imports SyreRa.EDGE.DataEntryForms
Imports SyreRa.EDGE.DataModel
Imports System.Data.SqlClient
Imports System.Data
Imports SyreRa.EDGE.Reports
Imports SyreRa.EDP

Partial Public Class EDGE_Handler
    Inherits EddCustomHandler
#Region "Calculations"

    ''' <summary>
    ''' Calculates tubing volume and grouped purge volume.
    ''' </summary>
    ''' <param name="e">The details of what data was changed.</param>
    Private Sub EDGE_CALC_TUBEVOL(ByVal e As System.Data.DataColumnChangeEventArgs)
        If IsLoading OrElse (Not IsEdge) Then Return
        ' Converted to text so that it can be compared further down with the exact string
        ' "Pump+Flowcell+Tubing".
        Dim purgecalcmethod As String = Get_purgecalcmethod(e.Row).ToString()

        ' Starts at zero. If a diameter unit or depth unit matches no case, the volume stays 0 and
        ' the purge figure falls back to the equipment volumes alone.
        Dim tubing_volume As Decimal = 0
        Dim tubing_length As Decimal = 0
        Dim tubiing_diameter As Decimal = 0
        Dim pump_volume As Decimal = 0
        Dim flowcell_volume As Decimal = 0
        ' Stays zero on the feet and inch paths. Only a metric depth unit sets it, and a non-zero
        ' value is what triggers the metric recalculation below.
        Dim multiple As Decimal = 0
        Dim drop_tubing_length As Decimal = 0
        Dim drop_tubing_diameter As Decimal = 0

        With e.Row
            ' All inputs must be present before anything is computed. If any is blank, the Else
            ' branch at the end clears both output fields.
            If .Item("tubing_length").ToString().Length > 0 AndAlso Not .IsNull("depth_unit") AndAlso .Item("tubing_diam").ToString().Length > 0 AndAlso .Item("tubing_diam_unit").ToString().Length > 0 AndAlso (.Item("pump_vol").ToString().Length > 0 Or .Item("flowcell_vol").ToString().Length > 0) AndAlso Not .IsNull("vol_unit") Then
                ' The non-short-circuit Or runs both parses, so pump and flow-cell volumes are
                ' each read when present. A failed parse leaves that volume at 0. If this whole
                ' test fails, neither output field is written and both keep their earlier values.
                If Decimal.TryParse(.Item("tubing_length").ToString(), tubing_length) AndAlso Decimal.TryParse(.Item("tubing_diam").ToString(), tubiing_diameter) AndAlso (Decimal.TryParse(.Item("pump_vol").ToString(), pump_volume) Or Decimal.TryParse(.Item("flowcell_vol").ToString(), flowcell_volume)) Then
                    ' Drop tubing is optional and is used only as a complete pair. If either value
                    ' fails to parse, both are zeroed so that a lone length or diameter adds
                    ' nothing.
                    If Not (Decimal.TryParse(.Item("drop_tubing_length").ToString(), drop_tubing_length) AndAlso Decimal.TryParse(.Item("drop_tubing_diam").ToString(), drop_tubing_diameter)) Then
                        drop_tubing_diameter = 0
                        drop_tubing_length = 0
                    End If
                    Dim depthUnit As String = .Item("depth_unit").ToString.Trim
                    Dim diameterUnit As String = .Item("tubing_diam_unit").ToString.Trim
                    ' The depth unit fixes the cubic base unit: cubic feet, cubic inches, or the
                    ' metric unit chosen through multiple. Math.PI and ^ work in Double, and the
                    ' result is converted back to Decimal on assignment.
                    Select Case depthUnit.ToLower
                        Case "ft", "feet", "ft."
                            Select Case diameterUnit.ToLower
                                Case "in", "inch", "in.", "inches"
                                    ' Dividing an inch diameter by 24 gives the radius in feet.
                                    ' For example, 100 ft of 0.25 in tubing: radius 0.0104167 ft,
                                    ' times π, times 100, gives 0.03409 cubic feet.
                                    tubing_volume = (tubing_length * Math.PI * (tubiing_diameter / 24) ^ 2) + (drop_tubing_length * Math.PI * (drop_tubing_diameter / 24) ^ 2)
                                Case "ft", "feet", "ft."
                                    tubing_volume = (tubing_length * Math.PI * (tubiing_diameter / 2) ^ 2) + (drop_tubing_length * Math.PI * (drop_tubing_diameter / 2) ^ 2)
                                Case "mm", "millimeter", "mm."
                                    ' 610 approximates 2 × 304.8 mm per foot, so the result is the
                                    ' radius in feet. The cm and m divisors below scale it by 10
                                    ' and by 1000.
                                    tubing_volume = (tubing_length * Math.PI * (tubiing_diameter / 610) ^ 2) + (drop_tubing_length * Math.PI * (drop_tubing_diameter / 610) ^ 2)
                                Case "cm", "centimeter", "cm."
                                    tubing_volume = (tubing_length * Math.PI * (tubiing_diameter / 61) ^ 2) + (drop_tubing_length * Math.PI * (drop_tubing_diameter / 61) ^ 2)
                                Case "m", "meter", "m."
                                    tubing_volume = (tubing_length * Math.PI * (tubiing_diameter / 0.61) ^ 2) + (drop_tubing_length * Math.PI * (drop_tubing_diameter / 0.61) ^ 2)
                            End Select

                            If Not .IsNull("vol_unit") Then
                                ' Factors are per cubic foot: 7.48 gal, 28.32 L, 28317 mL. The
                                ' example above gives 0.03409 × 7.48 = 0.255 gal. An unmatched
                                ' volume unit leaves the value in cubic feet.
                                Select Case .Item("vol_unit").ToString.Trim.ToLower
                                    Case "gallon", "gal", "gal.", "g", "gallons"
                                        tubing_volume = tubing_volume * 7.48
                                    Case "liter", "lit", "lit.", "l"
                                        tubing_volume = tubing_volume * 28.32
                                    Case "milliliter", "ml", "ml."
                                        tubing_volume = tubing_volume * 28317
                                End Select
                            Else
                                tubing_volume = tubing_volume * 7.48
                                .Item("vol_unit") = "gal"
                            End If
                        Case "in", "inch", "in.", "inches"
                            Select Case diameterUnit.ToLower
                                Case "in", "inch", "in.", "inches"
                                    ' With depth in inches, every diameter is converted to inches
                                    ' before halving, so the volume comes out in cubic inches.
                                    tubing_volume = (tubing_length * Math.PI * (tubiing_diameter / 2) ^ 2) + (drop_tubing_length * Math.PI * (drop_tubing_diameter / 2) ^ 2)
                                Case "ft", "feet", "ft."
                                    tubing_volume = (tubing_length * Math.PI * ((tubiing_diameter * 12) / 2) ^ 2) + (drop_tubing_length * Math.PI * ((drop_tubing_diameter * 12) / 2) ^ 2)
                                Case "mm", "millimeter", "mm."
                                    tubing_volume = (tubing_length * Math.PI * ((tubiing_diameter * 0.0393701) / 2) ^ 2) + (drop_tubing_length * Math.PI * ((drop_tubing_diameter * 0.0393701) / 2) ^ 2)
                                Case "cm", "centimeter", "cm."
                                    tubing_volume = (tubing_length * Math.PI * ((tubiing_diameter * 0.393701) / 2) ^ 2) + (drop_tubing_length * Math.PI * ((drop_tubing_diameter * 0.393701) / 2) ^ 2)
                                Case "m", "meter", "m."
                                    tubing_volume = (tubing_length * Math.PI * ((tubiing_diameter * 39.3701) / 2) ^ 2) + (drop_tubing_length * Math.PI * ((drop_tubing_diameter * 39.3701) / 2) ^ 2)
                            End Select

                            If Not .IsNull("vol_unit") Then
                                ' Factors are per cubic inch: 0.004329 gal, 0.0163871 L, 16.387064
                                ' mL. An unmatched unit leaves cubic inches.
                                Select Case .Item("vol_unit").ToString.Trim.ToLower
                                    Case "gallon", "gal", "gal.", "g", "gallons"
                                        tubing_volume = tubing_volume * 0.004329
                                    Case "liter", "lit", "lit.", "l"
                                        tubing_volume = tubing_volume * 0.0163871
                                    Case "milliliter", "ml", "ml."
                                        tubing_volume = tubing_volume * 16.387064
                                End Select
                            Else
                                tubing_volume = tubing_volume * 0.004329
                                .Item("vol_unit") = "gal"
                            End If
                        ' Metric depths only set multiple here. The volume itself is computed in
                        ' the block that follows, in cubic depth units.
                        Case "m", "meter", "m."
                            multiple = 1
                        Case "cm", "centimeter", "cm."
                            multiple = 100
                        Case "mm", "millimeter", "mm."
                            multiple = 1000
                    End Select

                    'Recalculate using the conversion multiple.
                    If multiple <> 0 Then
                        Select Case diameterUnit.ToLower

                            Case "in", "inch", "in.", "inches"
                                ' 78.7 is about 2 × 39.37 inches per metre, so 78.7 / multiple
                                ' converts an inch diameter into a radius in metres, centimetres
                                ' or millimetres to match the depth unit.
                                tubing_volume = (tubing_length * Math.PI * ((tubiing_diameter / (78.7 / multiple)) ^ 2)) + (drop_tubing_length * Math.PI * ((drop_tubing_diameter / (78.7 / multiple)) ^ 2))

                            Case "ft", "feet", "ft."
                                tubing_volume = (tubing_length * Math.PI * ((tubiing_diameter / (6.56 / multiple)) ^ 2)) + (drop_tubing_length * Math.PI * ((drop_tubing_diameter / (6.56 / multiple)) ^ 2))

                            Case "mm", "millimeter", "mm."
                                ' 2000 / multiple halves a millimetre diameter and rescales it.
                                ' For example, 10 m of 5 mm tubing with multiple 1 gives radius
                                ' 0.0025 m, times π, times 10, which is 0.000196 cubic metres.
                                tubing_volume = (tubing_length * Math.PI * ((tubiing_diameter / (2000 / multiple)) ^ 2)) + (drop_tubing_length * Math.PI * ((drop_tubing_diameter / (2000 / multiple)) ^ 2))

                            Case "cm", "centimeter", "cm."
                                tubing_volume = (tubing_length * Math.PI * ((tubiing_diameter / (200 / multiple)) ^ 2)) + (drop_tubing_length * Math.PI * ((drop_tubing_diameter / (200 / multiple)) ^ 2))

                            Case "m", "meter", "m."
                                tubing_volume = (tubing_length * Math.PI * ((tubiing_diameter / (2 / multiple)) ^ 2)) + (drop_tubing_length * Math.PI * ((drop_tubing_diameter / (2 / multiple)) ^ 2))

                        End Select

                        If Not .IsNull("vol_unit") Then
                            Select Case .Item("vol_unit").ToString.Trim.ToLower

                                Case "gallon", "gal", "gal.", "g", "gallons"
                                    ' Each factor is given per cubic metre and divided by multiple
                                    ' cubed to suit cm³ or mm³. The 5 mm example gives 0.000196 ×
                                    ' 1000 = 0.196 L, which rounds to 0.20.
                                    tubing_volume = tubing_volume * (264 / multiple ^ 3)
                                Case "liter", "lit", "lit.", "l"
                                    tubing_volume = tubing_volume * (1000 / multiple ^ 3)
                                Case "milliliter", "ml", "ml."
                                    tubing_volume = tubing_volume * (1000000 / multiple ^ 3)
                            End Select
                        Else
                            tubing_volume = tubing_volume * (1000 / multiple ^ 3)
                            .Item("vol_unit") = "L"
                        End If
                    End If

                    ' Rounding happens before the size check and before the volume is summed with
                    ' the equipment volumes, so the stored tubing volume and the purge total use
                    ' the same two-decimal figure.
                    tubing_volume = Math.Round(tubing_volume, 2)

                    ' Only volumes below this bound allow the flow-cell branch. Larger results
                    ' always use tubing plus pump.
                    If tubing_volume < 9999999 Then
                        If purgecalcmethod = "Pump+Flowcell+Tubing" Then
                            ' The flow-cell volume is included only when the method text matches
                            ' exactly. Every other method value, including an empty one, uses
                            ' tubing plus pump.
                            .Item("purge_vol_calc") = (tubing_volume + flowcell_volume + pump_volume).ToString()
                            .Item("tubing_vol") = tubing_volume.ToString()
                        Else
                            .Item("purge_vol_calc") = (tubing_volume + pump_volume).ToString()
                            .Item("tubing_vol") = tubing_volume.ToString()
                        End If
                    Else
                        .Item("purge_vol_calc") = (tubing_volume + pump_volume).ToString()
                        .Item("tubing_vol") = tubing_volume.ToString()
                    End If
                End If
            Else
                ' Both outputs are set to empty text rather than zero, so incomplete inputs show
                ' no calculated value at all.
                .Item("purge_vol_calc") = ""
                .Item("tubing_vol") = ""
            End If
        End With
    End Sub

#End Region

End Class
