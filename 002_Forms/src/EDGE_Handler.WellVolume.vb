' Computes a well's water volume for a row being edited, as a cylinder: water-column length times
' pi times the squared radius. The radius is first converted into the depth unit, and the cube of
' that unit is then scaled into the row's purge volume unit. The depth unit chooses one of three
' branches: feet, inches or metric. When the purge unit is empty, a default is written back into
' the row. The result is rounded and stored as text of at most seven characters, unless the
' per-row purge calculation method replaces it.
Imports SyreRa.EDGE.Extra
Imports SyreRa.EDP

Partial Public Class EDGE_Handler
    Inherits EddCustomHandler

#Region " Table Events "

#Region " Row Events "

    Private Sub EDGE_CALC02(ByVal e As System.Data.DataColumnChangeEventArgs)
        ' While IsLoading is true the handler does nothing, so rows keep whatever well_volume they
        ' already hold.
        If Not IsLoading Then
            '+CALC02 - calculate well volume.
            '   needed to implement this as a table handler, since we need one to read 'purgecalcmethod' user property

            'volmult is dependent on both diameter and purge volume units:
            Dim volmult As Decimal = 0D
            ' These hold the parsed inputs and the result. If a unit falls through every Case,
            ' wellvol stays 0 and "0" is written.
            Dim wellvol, wellcoldec, welldiam As Decimal
            wellvol = 0D : wellcoldec = 0D : welldiam = 0D

            '--once both well diam and top of water are defined, compute well volume:
            If Not e.Row.IsNull("length_of_water_column") AndAlso Not e.Row.IsNull("depth_unit") AndAlso Not e.Row.IsNull("well_diameter") AndAlso Not e.Row.IsNull("diameter_unit") Then

                With e.Row
                    ' If either value is not numeric, the row is left unchanged.
                    If Decimal.TryParse(.Item("length_of_water_column").ToString(), wellcoldec) AndAlso Decimal.TryParse(.Item("well_diameter").ToString(), welldiam) Then
                        Dim depunit As String = .Item("depth_unit").ToString().Trim()
                        Dim diunit As String = .Item("diameter_unit").ToString().Trim()

                        '--first, depunit:
                        Select Case depunit.ToLower()
                            Case "ft", "feet", "ft."
                                '--then, diunit:
                                Select Case diunit.ToLower()
                                    Case "in", "inch", "in."
                                        ' Each divisor turns a diameter into a radius in feet: 24
                                        ' in, 2 ft, 610 mm, 61 cm or 0.61 m per foot of diameter.
                                        ' For example, a 10 ft column and 2 in diameter give
                                        ' 10·pi·(2/24)² ≈ 0.218 ft³.
                                        wellvol = wellcoldec * Math.PI * (welldiam / 24D) ^ 2 ' ft^3
                                    Case "ft", "feet", "ft."
                                        wellvol = wellcoldec * Math.PI * (welldiam / 2D) ^ 2
                                    Case "mm", "millimeter", "mm."
                                        wellvol = wellcoldec * Math.PI * (welldiam / 610D) ^ 2
                                    Case "cm", "centimeter", "cm."
                                        wellvol = wellcoldec * Math.PI * (welldiam / 61D) ^ 2
                                    Case "m", "meter", "m."
                                        wellvol = wellcoldec * Math.PI * (welldiam / 0.61) ^ 2
                                End Select

                                If Not .IsNull("purge_vol_unit") Then
                                    Select Case .Item("purge_vol_unit").ToString().Trim().ToLower()
                                        Case "gallon", "gal", "gal.", "g", "gallons"
                                            ' This scales cubic feet to the purge unit. Continuing
                                            ' the example, 0.218 × 7.48 ≈ 1.63 gal.
                                            wellvol *= 7.48
                                        Case "liter", "lit", "lit.", "l"
                                            '1 CF = 28.32L
                                            wellvol *= 28.32
                                        Case "milliliter", "ml", "ml."
                                            '1CF = 28316.8mL
                                            wellvol *= 28317D
                                    End Select
                                Else
                                    '--should never get here, but just in case:
                                    wellvol *= 7.48
                                    ' A missing purge unit is treated as gallons, and "gal" is
                                    ' written back so the stored unit matches the value.
                                    .Item("purge_vol_unit") = "gal"
                                End If
                            Case "in", "inch", "in."
                                '--then, diunit:
                                Select Case diunit.ToLower()
                                    Case "in", "inch", "in."
                                        ' With depth in inches, the radius is converted to inches,
                                        ' giving a volume in cubic inches.
                                        wellvol = wellcoldec * Math.PI * (welldiam / 2D) ^ 2
                                    Case "ft", "feet", "ft."
                                        wellvol = wellcoldec * Math.PI * (welldiam * 12D / 2D) ^ 2
                                    Case "mm", "millimeter", "mm."
                                        wellvol = wellcoldec * Math.PI * (welldiam * 0.0393701 / 2.0) ^ 2
                                    Case "cm", "centimeter", "cm."
                                        wellvol = wellcoldec * Math.PI * (welldiam * 0.393701 / 2.0) ^ 2
                                    Case "m", "meter", "m."
                                        wellvol = wellcoldec * Math.PI * (welldiam * 39.3701 / 2.0) ^ 2
                                End Select

                                If Not .IsNull("purge_vol_unit") Then
                                    Select Case .Item("purge_vol_unit").ToString().Trim().ToLower()
                                        Case "gallon", "gal", "gal.", "g", "gallons"
                                            ' These factors scale cubic inches to gallons, liters
                                            ' or millilitres.
                                            wellvol *= 0.004329
                                        Case "liter", "lit", "lit.", "l"
                                            wellvol *= 0.0163871
                                        Case "milliliter", "ml", "ml."
                                            wellvol *= 16.387064
                                    End Select
                                Else
                                    '--should never get here, but just in case:
                                    wellvol *= 0.004329
                                    ' As in the feet branch, a missing unit defaults to gallons
                                    ' and is stored back.
                                    .Item("purge_vol_unit") = "gal"
                                End If
                            Case "mm", "millimeter", "mm."
                                ' volmult is the number of depth units per meter. The feet and
                                ' inch branches leave it at 0, so only metric depths reach the
                                ' block below.
                                volmult = 1000
                            Case "cm", "centimeter", "cm."
                                volmult = 100
                            Case "m", "meter", "m."
                                volmult = 1
                        End Select

                        If volmult <> 0D Then
                            Select Case diunit.ToLower()
                                Case "in", "inch", "in."
                                    ' Each constant is the number of diameter units per 2 m,
                                    ' divided by volmult, so the result is a radius in the depth
                                    ' unit. For example, with depth in mm and diameter in cm,
                                    ' 200/1000 = 0.2, so 5 cm / 0.2 = 25 mm.
                                    wellvol = wellcoldec * Math.PI * (welldiam / (78.7 / volmult)) ^ 2
                                Case "ft", "feet", "ft."
                                    wellvol = wellcoldec * Math.PI * (welldiam / (6.56 / volmult)) ^ 2
                                Case "mm", "millimeter", "mm."
                                    wellvol = wellcoldec * Math.PI * (welldiam / (2000D / volmult)) ^ 2
                                Case "cm", "centimeter", "cm."
                                    wellvol = wellcoldec * Math.PI * (welldiam / (200D / volmult)) ^ 2
                                Case "m", "meter", "m."
                                    wellvol = wellcoldec * Math.PI * (welldiam / (2D / volmult)) ^ 2
                            End Select

                            If Not .IsNull("purge_vol_unit") Then
                                Select Case .Item("purge_vol_unit").ToString().Trim().ToLower()
                                    Case "gallon", "gal", "gal.", "g", "gallons"
                                        ' Dividing by volmult³ turns depth-unit³ into m³, which is
                                        ' then scaled to gallons, liters or mL. For example, a 3 m
                                        ' column with 5 cm diameter gives 3·pi·0.025² ≈ 0.00589 m³
                                        ' × 1000 ≈ 5.89 L.
                                        wellvol *= (264 / (volmult ^ 3))
                                    Case "liter", "lit", "lit.", "l"
                                        wellvol *= (1000 / (volmult ^ 3))
                                    Case "milliliter", "ml", "ml."
                                        wellvol *= (1000000 / (volmult ^ 3))
                                End Select
                            Else
                                '--should never get here, but just in case:
                                wellvol *= (1000 / (volmult ^ 3))
                                ' In the metric branch, a missing purge unit defaults to liters
                                ' instead of gallons.
                                .Item("purge_vol_unit") = "L"
                            End If
                        End If

                        ' Rounding to two decimals happens before the text is truncated.
                        wellvol = Math.Round(wellvol, 2)

                        '--volume should be 7 chars max (xxxx.xx):
                        If wellvol < 9999999 Then
                            ' Left keeps only the first seven characters, so larger values lose
                            ' trailing digits. For example, 12345.67 becomes "12345.6".
                            Dim wellvola As String = Left(wellvol.ToString(), 7)
                            .Item("well_volume") = wellvola
                            ' When the row's purge calculation method is "well_l/f"
                            ' (case-insensitive), the cylinder result is discarded. Column length
                            ' × 0.03 is stored instead, ignoring diameter and units.
                            If Get_purgecalcmethod(e.Row).ToString().ToLower = "well_l/f" Then
                                .Item("well_volume") = Left((wellcoldec * 0.03).ToString(), 7)
                            End If
                        Else
                            ' Values of 9999999 or more are stored as the rounded Decimal without
                            ' truncation or the "well_l/f" override.
                            .Item("well_volume") = wellvol
                        End If
                    End If
                End With

            End If
        End If
    End Sub

#End Region

#End Region


End Class
