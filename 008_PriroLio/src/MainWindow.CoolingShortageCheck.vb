' Checks whether the modeled cooling can meet the modeled heat load, and whether tile leakage
' stays within a tenth of the main unit airflow. checkforshortage first fixes one air density. It
' then sums flow and cooling or heat for crackObject units, the XDV and XDO supplemental coolers,
' racks and blocks, and counts tiles, baffles, cables and grilles. It splits FlowType 0 unit flow
' across tile, cable and block open areas. It compares cooling to heat as a percentage, showing a
' notice and calling changecrackccspec on a shortfall of 20 points or more. Totals are left in
' cfm_sup, cfm_rack, cool_crac, heat_total and flag.
Imports System.Runtime.Serialization.Formatters.Soap
Imports System.Drawing.Drawing2D
Imports System.Math
Imports PriroLio.UnitConversionClass
Imports PriroLio.MainWindowUpdateClass
Imports PriroLio.GridCls
Imports PriroLio.GraphCls
Imports PriroLio.ReportClass
Imports PriroLio.zoomClass
Imports PriroLio.ProjectClass
Imports PriroLio.DefaultSettingsClass
Imports System.Collections.ArrayList
Imports PriroLio.GridSetting
Imports PriroLio.RackStandardsClass



Partial Public Class MainWindow
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns 1 when the leakage check fails and 0 otherwise; with no As clause, the Integer comes
    ''' back as Object. It reads crackObject, SupCoolobject, rackObject, tileobject, blockObject,
    ''' cableObject and grilobject up to their count fields, so each count must not exceed its
    ''' array's length. The room length and width text boxes are parsed only when tile leakage is
    ''' enabled.
    ''' </summary>
    Public Function checkforshortage()
        Dim i As Integer
        Dim DenValue As Double
        ' density.method True means a density value was entered, and it is converted with
        ' returnDenusingUnit. Otherwise the density is derived from the entered height, which is
        ' first converted by returntoKm and then passed to returnTheDensity.
        If density.method = True Then
            DenValue = returnDenusingUnit(density.density, density.denunit)
        Else
            DenValue = returnTheDensity(returntoKm(density.height, density.hghunit))
        End If

        ' Rounding comes before the division, so every later 16.019 * DenValue / 1.225 reduces to
        ' the 3-decimal density divided by 1.225. Example: a rounded density of 1.225 gives a
        ' factor of 1, and 0.98 gives 0.8, so every capacity and heat load scaled by that factor
        ' shrinks by a fifth. Formulas that use DenValue alone (the flow times
        ' temperature-difference ones) carry the 1/16.019 scale instead.
        DenValue = Round(DenValue, 3)
        DenValue /= 16.019

        ' Each Select turns a UnitModule index into a display label; an index outside the listed
        ' cases leaves the label Nothing. FUnit becomes the suffix of the supplemental air flow
        ' text built further down.
        Dim ldunit As String
        Select Case UnitModule.ldUnit
            Case 0
                ldunit = "feet"
            Case 1
                ldunit = "inches"
            Case 2
                ldunit = "m"
            Case 3
                ldunit = "cm"
            Case 4
                ldunit = "mm"
        End Select

        Dim FUnit As String
        Select Case UnitModule.frUnit
            Case 0
                FUnit = "CFM"
            Case 1
                FUnit = "m3/sec"
        End Select

        Dim cpunit As String
        Select Case UnitModule.cpUnit
            Case 0
                cpunit = "kW"
            Case 1
                cpunit = "W"
            Case 2
                cpunit = "lbf-ft/sec"
            Case 3
                cpunit = "hp"
            Case 4
                cpunit = "Btu/h"
            Case 5
                cpunit = "erg/s"
            Case 6
                cpunit = "Tons"
        End Select

        Dim pwunit As String
        Select Case UnitModule.pwUnit
            Case 0
                pwunit = "kW"
            Case 1
                pwunit = "W"
            Case 2
                pwunit = "lbf-ft/sec"
            Case 3
                pwunit = "hp"
            Case 4
                pwunit = "Btu/h"
            Case 5
                pwunit = "erg/s"
        End Select

        Dim tempUnit As String
        Select Case UnitModule.tmUnit
            Case 0
                tempUnit = "F"
            Case 1
                tempUnit = "K"
            Case 2
                tempUnit = "C"
            Case 3
                tempUnit = "R"
        End Select

        findColumnArea()

        Dim i1 As Integer

        Dim totalCracHeat As Double
        Dim RackTotalHeatAir As Double
        Dim totalBlockHeat As Double
        Dim perprevRackin As Double
        Dim SupCooltotalHeatAir As Double
        Dim SupCooltotalFlowRateAir As Double
        Dim SupCooltotalHeatChill As Double
        Dim SupCooltotalFlowRateChill As Double
        Dim CrackFlowRate As Double
        Dim RackTotalFlowRateAir As Double

        Dim buffer As String

        Dim CrackCountAir As Integer
        Dim RackNoOfUnitsAir As Integer
        Dim BlockCountAir As Integer
        Dim SupCoolNoOfUnitsAir As Integer
        Dim SupCoolNoOfUnitsChill As Integer

        Dim TotalSupho As Double
        Dim TotalSupLiq As Double
        Dim TotalSupR134 As Double
        Dim TotalSupR134Flo As Double
        Dim CFMReqCrack As Double
        Dim TotalSupFlo As Double
        Dim CrackTotalHeatLiq As Double
        Dim CrackTotalHeatAir As Double

        Dim fltCracCount As New Font(Font, FontStyle.Bold)

        ' TotalCrackAir, TotalCrackFlow and HeatTotalWatt serve as shared scratch accumulators.
        ' Each equipment section zeroes them, fills them, then copies them into its own named
        ' totals, so a section that skipped the reset would inherit the previous section's sums.
        ' TotalCrackAir counts objects in every section, not only crackObject units.
        Dim TotalCrackAir As Integer = 0
        Dim TotalCrackFlow As Double = 0
        Dim HeatTotalWatt As Double = 0
        Dim tempDeltaT As Double = 0

        Dim TileCountAir As Integer
        Dim TotalBlkFlowAir As Double
        Dim GriCountforperOpen As Integer
        Dim RackCircoforperOpen As Integer

        Dim fildensita As Double
        Dim CablePerOpenofTile As Double
        Dim TilePerOpenTileArea As Double
        Dim temp As Double
        Dim CablePerOpenofGral As Double

        Dim Pcurvemaxheat As Double
        Dim MaxpHeatCap As Double
        Dim i6 As Integer
        Dim i7 As Integer
        Dim Pcurvetemp As Double
        Dim CoolHeatcap As Double
        Dim HeatRejecair As Double

        Dim supAirFound As Boolean
        Dim supChillFound As Boolean

        Dim retValue As Integer
        Dim volumtericFlowrate As Double


        ' Sums the crackObject units. Only entries with flag True and CrackStatus 0 count; the
        ' others add nothing to counts, flows or heat. FlowType 0, 1 and 2 each keep their own
        ' flow sum and counter. Only the FlowType 0 sum, CFMReqCrack, drives the open-area split
        ' and the leakage limit later.
        For i = 0 To crack_count - 1
            If crackObject(i).flag = True Then
                If crackObject(i).CrackStatus = 0 Then
                    TotalCrackAir += 1
                    If crackObject(i).FlowType = 0 Then
                        ' Each flow is rounded to a whole number before it is added, and the
                        ' ToString and CType round trip returns that rounded value, so 512.6 adds
                        ' 513. A FlowType other than 0, 1 or 2 adds no flow, but it is still
                        ' counted in TotalCrackAir and still contributes heat.
                        CFMReqCrack += CType(Math.Round(returntoCFM(crackObject(i).airFlow, crackObject(i).airFlowUnit), 0).ToString, Double)
                        TotalSupho += 1
                    End If

                    If crackObject(i).FlowType = 1 Then
                        TotalSupFlo += CType(Math.Round(returntoCFM(crackObject(i).airFlow, crackObject(i).airFlowUnit), 0).ToString, Double)
                        TotalSupLiq += 1
                    End If

                    If crackObject(i).FlowType = 2 Then
                        TotalSupR134Flo += CType(Math.Round(returntoCFM(crackObject(i).airFlow, crackObject(i).airFlowUnit), 0).ToString, Double)
                        TotalSupR134 += 1
                    End If

                    ' ccSpec chooses how cooling is derived. Every branch yields a value on one
                    ' common scale: the one later multiplied by 3517 against heat and by 3.517 for
                    ' cool_crac. A unit with coilstat False contributes zero, and a ccSpec outside
                    ' 0 to 3 contributes nothing. FlowType 0 heat goes to CrackTotalHeatAir and
                    ' any other FlowType to CrackTotalHeatLiq. Every case also adds to
                    ' HeatTotalWatt, which alone becomes totalCracHeat.
                    Select Case crackObject(i).ccSpec
                        Case 0 'Fixed Cooling Capacity
                            If crackObject(i).coilstat = True Then
                                'air flow and cooling capacity are independent each other.two different value should be taken into account for these two variable.
                                If crackObject(i).FlowType = 0 Then
                                    ' Rated capacity: the watts from returntoWatt are divided by
                                    ' 3517 and scaled by the density factor. Example: 35170 W at a
                                    ' rounded density of 1.225 adds 10.0; at 0.98 it adds 8.0.
                                    CrackTotalHeatAir += 16.019 * DenValue / 1.225 * returntoWatt(crackObject(i).heatRejec, crackObject(i).heatRejecUnit) / 3517.0
                                Else
                                    CrackTotalHeatLiq += 16.019 * DenValue / 1.225 * returntoWatt(crackObject(i).heatRejec, crackObject(i).heatRejecUnit) / 3517.0
                                End If
                                HeatTotalWatt += 16.019 * DenValue / 1.225 * returntoWatt(crackObject(i).heatRejec, crackObject(i).heatRejecUnit) / 3517.0
                            Else
                                HeatTotalWatt += 0.0
                                CrackTotalHeatAir += 0.0
                                CrackTotalHeatLiq += 0.0
                            End If
                        Case 1 'air temperature drop constant
                            If crackObject(i).coilstat = True Then
                                ' Temperature-drop case. The product is flow times 60 times 0.24
                                ' times DenValue times the drop, where the drop is taken through
                                ' Kelvin to a Fahrenheit difference. That product is divided by
                                ' 12001.0591 and rounded to 3 decimals. Example: a flow of 1000, a
                                ' 20 degree F drop and rounded density 1.225 (DenValue about
                                ' 0.076472) give 14400 × 0.076472 × 20 / 12001.0591 ≈ 1.835.
                                CoolHeatcap = returntoCFM(crackObject(i).airFlow, crackObject(i).airFlowUnit) * 60 * 0.24
                                tempDeltaT = returntoFahDiff(returntoKelvin(crackObject(i).tempDrop, crackObject(i).tempDropUnit))
                                CoolHeatcap = Math.Round(CoolHeatcap * DenValue * (tempDeltaT) / 12001.0591, 3)
                                If crackObject(i).FlowType = 0 Then
                                    CrackTotalHeatAir += CoolHeatcap
                                Else
                                    CrackTotalHeatLiq += CoolHeatcap
                                End If
                                HeatTotalWatt += CoolHeatcap
                            Else
                                HeatTotalWatt += 0.0
                                CrackTotalHeatAir += 0.0
                                CrackTotalHeatLiq += 0.0
                            End If
                        Case 2 'Performance curve
                            ' Both running maxima restart at -20 for each unit. A curve with num 0
                            ' leaves MaxpHeatCap at -20, and that value then enters the sum as it
                            ' stands: for method 0 as -20/3517 times the density factor, and for
                            ' methods 1 and 2 as a negative temperature difference. Only the
                            ' largest point of a curve affects the result.
                            Pcurvemaxheat = -20
                            MaxpHeatCap = -20
                            If crackObject(i).coilstat = True Then
                                If crackObject(i).pCurve.method = 0 Then
                                    ' Method 0: the largest data2 entry, converted to watts using
                                    ' heatu, is treated like a rated capacity. The running totals
                                    ' are rounded to 3 decimals after this addition, unlike
                                    ' methods 1 and 2.
                                    For i6 = 0 To crackObject(i).pCurve.num - 1
                                        Pcurvetemp = returntoWatt(crackObject(i).pCurve.data2(i6), crackObject(i).pCurve.heatu)
                                        If Pcurvetemp >= MaxpHeatCap Then 'finding out maximum heatcapacity in pcuver
                                            MaxpHeatCap = Pcurvetemp
                                        End If
                                    Next i6
                                    MaxpHeatCap /= 3517
                                    If crackObject(i).FlowType = 0 Then
                                        CrackTotalHeatAir = Round(CrackTotalHeatAir + 16.019 * DenValue / 1.225 * MaxpHeatCap, 3)
                                    Else
                                        CrackTotalHeatLiq = Round(CrackTotalHeatLiq + 16.019 * DenValue / 1.225 * MaxpHeatCap, 3)
                                    End If


                                    HeatTotalWatt = Round(HeatTotalWatt + 16.019 * DenValue / 1.225 * MaxpHeatCap, 3)
                                End If

                                If crackObject(i).pCurve.method = 1 Then
                                    For i7 = 0 To crackObject(i).pCurve.num - 1
                                        ' Method 1: for each point, data2 (in tempu) and data1 (in
                                        ' retu) are taken to absolute Kelvin and subtracted. The
                                        ' gap is turned into a Fahrenheit difference and made
                                        ' positive, and the largest gap stands in for the drop in
                                        ' the flow formula. Example: points at 20 C and 30 C give
                                        ' a 10 K gap, which becomes 18.
                                        Pcurvemaxheat = Abs(returntoFahDiff(returntokelvinAbsolute(crackObject(i).pCurve.data2(i7), crackObject(i).pCurve.tempu) - returntokelvinAbsolute(crackObject(i).pCurve.data1(i7), crackObject(i).pCurve.retu)))
                                        If Pcurvemaxheat >= MaxpHeatCap Then
                                            MaxpHeatCap = Pcurvemaxheat
                                        End If
                                    Next i7

                                    ' tempDeltaT is reused here as scratch for the heat value, not
                                    ' a temperature. It holds the same flow × 60 × 0.24 × DenValue
                                    ' × difference / 12001.0591 product as the temperature-drop
                                    ' case, but without that case's rounding.
                                    tempDeltaT = returntoCFM(crackObject(i).airFlow, crackObject(i).airFlowUnit) * 60 * 0.24
                                    tempDeltaT = tempDeltaT * DenValue * (MaxpHeatCap) / 12001.0591

                                    If crackObject(i).FlowType = 0 Then
                                        CrackTotalHeatAir += tempDeltaT
                                    Else
                                        CrackTotalHeatLiq += tempDeltaT
                                    End If


                                    HeatTotalWatt += tempDeltaT
                                End If


                                If crackObject(i).pCurve.method = 2 Then
                                    For i7 = 0 To crackObject(i).pCurve.num - 1
                                        ' Method 2: data2 holds drops in dropu. Each drop goes
                                        ' through returntoKelvin, rather than
                                        ' returntokelvinAbsolute as in method 1, and then to a
                                        ' Fahrenheit difference; the largest is used.
                                        Pcurvemaxheat = returntoFahDiff(returntoKelvin(crackObject(i).pCurve.data2(i7), crackObject(i).pCurve.dropu))
                                        If Pcurvemaxheat >= MaxpHeatCap Then
                                            MaxpHeatCap = Pcurvemaxheat
                                        End If
                                    Next i7

                                    tempDeltaT = returntoCFM(crackObject(i).airFlow, crackObject(i).airFlowUnit) * 60 * 0.24
                                    tempDeltaT = tempDeltaT * DenValue * (MaxpHeatCap) / 12001.0591

                                    If crackObject(i).FlowType = 0 Then
                                        CrackTotalHeatAir += tempDeltaT
                                    Else
                                        CrackTotalHeatLiq += tempDeltaT
                                    End If


                                    HeatTotalWatt += tempDeltaT
                                End If
                            Else
                                HeatTotalWatt += 0.0
                                CrackTotalHeatAir += 0.0
                                CrackTotalHeatLiq += 0.0
                            End If
                        Case 3 ' Cooling Demand Fixed
                            If crackObject(i).coilstat = True Then
                                CoolHeatcap = returntoCFM(crackObject(i).airFlow, crackObject(i).airFlowUnit) * 60 * 0.24
                                ' Fixed-demand case: the drop is fixed at 20 on the same
                                ' Fahrenheit-difference scale, with no rounding. So a flow of 1000
                                ' at rounded density 1.225 adds about 1.835, whatever the unit's
                                ' own drop or curve settings.
                                tempDeltaT = 20
                                CoolHeatcap = CoolHeatcap * DenValue * (tempDeltaT) / 12001.0591

                                If crackObject(i).FlowType = 0 Then
                                    CrackTotalHeatAir += CoolHeatcap
                                Else
                                    CrackTotalHeatLiq += CoolHeatcap
                                End If


                                HeatTotalWatt += CoolHeatcap
                            Else
                                HeatTotalWatt += 0.0
                                CrackTotalHeatAir += 0.0
                                CrackTotalHeatLiq += 0.0
                            End If
                    End Select
                End If
            End If
        Next i

        ' CrackCountAir keeps the unit count. When no unit qualifies, CrackFlowRate and
        ' totalCracHeat keep their default 0, which the final sums rely on. CrackFlowRate joins
        ' the flows of all three FlowTypes.
        CrackCountAir = TotalCrackAir
        If (TotalCrackAir > 0) Then
            CrackFlowRate = CFMReqCrack + TotalSupFlo + TotalSupR134Flo
            totalCracHeat = HeatTotalWatt
        End If

        TotalCrackAir = 0
        TotalCrackFlow = 0.0
        HeatTotalWatt = 0.0
        ' flag is not declared in this method, so it is shared state. It is cleared here and
        ' before each later section, and only the scans near the end set it True, leaving that
        ' result in place after the call returns.
        flag = False
        Dim TotalRack As Integer = 0
        ' Supplemental units of make XDV. Each flagged object counts once in TotalCrackAir, but
        ' each of its num sub-units adds flow and heat. With inds True, sub-unit i1 uses its own
        ' array entries. With inds False, every sub-unit reuses entry 0, so num 3 with a flow of
        ' 500 at entry 0 adds 1500.
        For i = 0 To SupCool_count - 1

            If (SupCoolobject(i).flag) Then
                If (SupCoolobject(i).make = SupCoolList.XDV) Then
                    supAirFound = True
                    TotalCrackAir = TotalCrackAir + 1
                    For i1 = 0 To SupCoolobject(i).num - 1
                        TotalRack = TotalRack + 1


                        If SupCoolobject(i).inds Then
                            ' A sub-unit whose fan is off adds neither flow nor cooling. Flow
                            ' needs only the fan on, while cooling also needs the coil on.
                            If SupCoolobject(i).fanstatus(i1) Then
                                TotalCrackFlow += Math.Round(returntoCFM(SupCoolobject(i).flowRate(i1), SupCoolobject(i).flowRateUnit(i1)), 0)
                            Else
                                TotalCrackFlow += 0
                            End If
                        Else
                            If SupCoolobject(i).fanstatus(0) Then
                                TotalCrackFlow += Math.Round(returntoCFM(SupCoolobject(i).flowRate(0), SupCoolobject(i).flowRateUnit(0)), 0)
                            Else
                                TotalCrackFlow += 0
                            End If
                        End If

                        ' Rated capacity, on the same scale as the crackObject rated case. Here
                        ' the running total is rounded to 2 decimals after each addition, so many
                        ' small units can drift from the unrounded sum. The coolSpec tests are
                        ' separate Ifs, not a Select; a value outside 0 to 3 adds no cooling,
                        ' while the flow still counts.
                        If (SupCoolobject(i).coolSpec = 0) Then 'Rated Cool Capacity
                            If SupCoolobject(i).inds Then
                                If SupCoolobject(i).fanstatus(i1) Then
                                    If SupCoolobject(i).coilstatus(i1) Then
                                        HeatTotalWatt = Math.Round(HeatTotalWatt + 16.019 * DenValue / 1.225 * returntoWatt(SupCoolobject(i).coolCap(i1), SupCoolobject(i).coolCapUnit(i1)) / 3517.0, 2)
                                    Else
                                        HeatTotalWatt = Math.Round(HeatTotalWatt + 0, 2)
                                    End If
                                Else
                                    HeatTotalWatt += 0
                                End If
                            Else
                                If SupCoolobject(i).fanstatus(0) Then
                                    If SupCoolobject(i).coilstatus(0) Then
                                        HeatTotalWatt = Math.Round(HeatTotalWatt + 16.019 * DenValue / 1.225 * returntoWatt(SupCoolobject(i).coolCap(0), SupCoolobject(i).coolCapUnit(0)) / 3517.0, 2)
                                    Else
                                        HeatTotalWatt += 0
                                    End If
                                Else
                                    HeatTotalWatt += 0
                                End If
                            End If

                        End If

                        If (SupCoolobject(i).coolSpec = 1) Then 'air temperture drop

                            If SupCoolobject(i).inds Then
                                If SupCoolobject(i).fanstatus(i1) Then
                                    If SupCoolobject(i).coilstatus(i1) Then
                                        CoolHeatcap = returntoCFM(SupCoolobject(i).flowRate(i1), SupCoolobject(i).flowRateUnit(i1)) * 60 * 0.24
                                        tempDeltaT = returntoFahDiff(returntoKelvin(SupCoolobject(i).tempDrop(i1), SupCoolobject(i).tempDropUnit(i1)))
                                        CoolHeatcap = Math.Round(CoolHeatcap * DenValue * (tempDeltaT) / 12001.0591, 3)
                                        HeatTotalWatt += CoolHeatcap
                                    Else
                                        HeatTotalWatt += 0
                                    End If
                                Else
                                    HeatTotalWatt += 0
                                End If
                            Else
                                If SupCoolobject(i).fanstatus(0) Then
                                    If SupCoolobject(i).coilstatus(0) Then
                                        CoolHeatcap = returntoCFM(SupCoolobject(i).flowRate(0), SupCoolobject(i).flowRateUnit(0)) * 60 * 0.24
                                        tempDeltaT = returntoFahDiff(returntoKelvin(SupCoolobject(i).tempDrop(0), SupCoolobject(i).tempDropUnit(0)))
                                        CoolHeatcap = Math.Round(CoolHeatcap * DenValue * (tempDeltaT) / 12001.0591, 3)
                                        HeatTotalWatt += CoolHeatcap
                                    Else
                                        HeatTotalWatt += 0
                                    End If
                                Else
                                    HeatTotalWatt += 0
                                End If
                            End If
                        End If

                        If (SupCoolobject(i).coolSpec = 2) Then 'performance curve mapped against temp drop.
                            ' The maxima are reset for every sub-unit, so one sub-unit's curve
                            ' never raises another's value. As with crackObject units, an empty
                            ' curve leaves -20 in the sum.
                            Pcurvemaxheat = -20
                            MaxpHeatCap = -20
                            If SupCoolobject(i).inds Then
                                If SupCoolobject(i).fanstatus(i1) Then
                                    If SupCoolobject(i).coilstatus(i1) Then
                                        If SupCoolobject(i).pcurve.method = 0 Then 'heat capacity constant.
                                            For i6 = 0 To SupCoolobject(i).pcurve.num - 1
                                                Pcurvetemp = returntoWatt(SupCoolobject(i).pcurve.data2(i6), SupCoolobject(i).pcurve.heatu)
                                                If Pcurvetemp >= MaxpHeatCap Then 'finding out maximum heatcapacity in pcuver
                                                    MaxpHeatCap = Pcurvetemp
                                                End If
                                            Next i6
                                            MaxpHeatCap /= 3517
                                            HeatTotalWatt = Math.Round(HeatTotalWatt + 16.019 * DenValue / 1.225 * MaxpHeatCap, 3)
                                        End If

                                        If SupCoolobject(i).pcurve.method = 1 Then 'heat capacity difference.
                                            For i7 = 0 To SupCoolobject(i).pcurve.num - 1

                                                Pcurvemaxheat = Abs(returntoFahDiff(returntokelvinAbsolute(SupCoolobject(i).pcurve.data2(i7), SupCoolobject(i).pcurve.tempu) - returntokelvinAbsolute(SupCoolobject(i).pcurve.data1(i7), SupCoolobject(i).pcurve.retu)))
                                                If Pcurvemaxheat >= MaxpHeatCap Then
                                                    MaxpHeatCap = Pcurvemaxheat
                                                End If

                                            Next i7

                                            ' This test sits inside the inds True branch, so it
                                            ' always takes entry i1. The matching test inside the
                                            ' inds False branch always takes entry 0.
                                            If SupCoolobject(i).inds Then
                                                CoolHeatcap = returntoCFM(SupCoolobject(i).flowRate(i1), SupCoolobject(i).flowRateUnit(i1)) * 60 * 0.24
                                            Else
                                                CoolHeatcap = returntoCFM(SupCoolobject(i).flowRate(0), SupCoolobject(i).flowRateUnit(0)) * 60 * 0.24
                                            End If

                                            CoolHeatcap = CoolHeatcap * DenValue * MaxpHeatCap / 12001.0591
                                            HeatTotalWatt += CoolHeatcap
                                        End If
                                        If (SupCoolobject(i).pcurve.method = 2) Then 'temp drop
                                            For i7 = 0 To SupCoolobject(i).pcurve.num - 1

                                                Pcurvemaxheat = returntoFahDiff(returntoKelvin(SupCoolobject(i).pcurve.data2(i7), SupCoolobject(i).pcurve.dropu))
                                                If Pcurvemaxheat >= MaxpHeatCap Then
                                                    MaxpHeatCap = Pcurvemaxheat
                                                End If

                                            Next i7

                                            If SupCoolobject(i).inds Then
                                                CoolHeatcap = returntoCFM(SupCoolobject(i).flowRate(i1), SupCoolobject(i).flowRateUnit(i1)) * 60 * 0.24
                                            Else
                                                CoolHeatcap = returntoCFM(SupCoolobject(i).flowRate(0), SupCoolobject(i).flowRateUnit(0)) * 60 * 0.24
                                            End If

                                            CoolHeatcap = CoolHeatcap * DenValue * MaxpHeatCap / 12001.0591
                                            HeatTotalWatt += CoolHeatcap
                                        End If
                                    Else
                                        HeatTotalWatt += 0
                                    End If
                                Else
                                    HeatTotalWatt += 0
                                End If
                            Else
                                If SupCoolobject(i).fanstatus(0) Then
                                    If SupCoolobject(i).coilstatus(0) Then
                                        If SupCoolobject(i).pcurve.method = 0 Then 'heat capacity constant.
                                            For i6 = 0 To SupCoolobject(i).pcurve.num - 1
                                                Pcurvetemp = returntoWatt(SupCoolobject(i).pcurve.data2(i6), SupCoolobject(i).pcurve.heatu)
                                                If Pcurvetemp >= MaxpHeatCap Then 'finding out maximum heatcapacity in pcuver
                                                    MaxpHeatCap = Pcurvetemp
                                                End If
                                            Next i6
                                            MaxpHeatCap /= 3517
                                            HeatTotalWatt = Math.Round(HeatTotalWatt + 16.019 * DenValue / 1.225 * MaxpHeatCap, 3)
                                        End If

                                        If SupCoolobject(i).pcurve.method = 1 Then 'heat capacity difference.
                                            For i7 = 0 To SupCoolobject(i).pcurve.num - 1

                                                Pcurvemaxheat = Abs(returntoFahDiff(returntokelvinAbsolute(SupCoolobject(i).pcurve.data2(i7), SupCoolobject(i).pcurve.tempu) - returntokelvinAbsolute(SupCoolobject(i).pcurve.data1(i7), SupCoolobject(i).pcurve.retu)))
                                                If Pcurvemaxheat >= MaxpHeatCap Then
                                                    MaxpHeatCap = Pcurvemaxheat
                                                End If

                                            Next i7

                                            If SupCoolobject(i).inds Then
                                                CoolHeatcap = returntoCFM(SupCoolobject(i).flowRate(i1), SupCoolobject(i).flowRateUnit(i1)) * 60 * 0.24
                                            Else
                                                CoolHeatcap = returntoCFM(SupCoolobject(i).flowRate(0), SupCoolobject(i).flowRateUnit(0)) * 60 * 0.24
                                            End If

                                            CoolHeatcap = CoolHeatcap * DenValue * MaxpHeatCap / 12001.0591
                                            HeatTotalWatt += CoolHeatcap
                                        End If
                                        If (SupCoolobject(i).pcurve.method = 2) Then 'temp drop
                                            For i7 = 0 To SupCoolobject(i).pcurve.num - 1

                                                Pcurvemaxheat = returntoFahDiff(returntoKelvin(SupCoolobject(i).pcurve.data2(i7), SupCoolobject(i).pcurve.dropu))
                                                If Pcurvemaxheat >= MaxpHeatCap Then
                                                    MaxpHeatCap = Pcurvemaxheat
                                                End If

                                            Next i7

                                            If SupCoolobject(i).inds Then
                                                CoolHeatcap = returntoCFM(SupCoolobject(i).flowRate(i1), SupCoolobject(i).flowRateUnit(i1)) * 60 * 0.24
                                            Else
                                                CoolHeatcap = returntoCFM(SupCoolobject(i).flowRate(0), SupCoolobject(i).flowRateUnit(0)) * 60 * 0.24
                                            End If

                                            CoolHeatcap = CoolHeatcap * DenValue * MaxpHeatCap / 12001.0591
                                            HeatTotalWatt += CoolHeatcap
                                        End If
                                    Else
                                        HeatTotalWatt += 0
                                    End If
                                Else
                                    HeatTotalWatt += 0
                                End If
                            End If

                        End If

                        ' Cooling demand: a fixed drop of 20 on the Fahrenheit-difference scale,
                        ' unrounded, exactly as in the crackObject fixed-demand case.
                        If (SupCoolobject(i).coolSpec = 3) Then 'cooling demand
                            If SupCoolobject(i).inds Then
                                If SupCoolobject(i).fanstatus(i1) Then
                                    If SupCoolobject(i).coilstatus(i1) Then
                                        CoolHeatcap = returntoCFM(SupCoolobject(i).flowRate(i1), SupCoolobject(i).flowRateUnit(i1)) * 60 * 0.24
                                        tempDeltaT = 20
                                        CoolHeatcap = CoolHeatcap * DenValue * tempDeltaT / 12001.0591
                                        HeatTotalWatt += CoolHeatcap
                                    Else
                                        HeatTotalWatt += 0
                                    End If
                                Else
                                    HeatTotalWatt += 0
                                End If
                            Else
                                If SupCoolobject(i).fanstatus(0) Then
                                    If SupCoolobject(i).coilstatus(0) Then
                                        CoolHeatcap = returntoCFM(SupCoolobject(i).flowRate(0), SupCoolobject(i).flowRateUnit(0)) * 60 * 0.24
                                        tempDeltaT = 20
                                        CoolHeatcap = CoolHeatcap * DenValue * tempDeltaT / 12001.0591
                                        HeatTotalWatt += CoolHeatcap
                                    Else
                                        HeatTotalWatt += 0
                                    End If
                                Else
                                    HeatTotalWatt += 0
                                End If
                            End If


                        End If

                    Next
                End If
            End If
        Next

        ' The XDV totals stay at their default 0 when no XDV unit qualifies. SupCoolNoOfUnitsAir
        ' still records the count for the later checks.
        SupCoolNoOfUnitsAir = TotalCrackAir
        If (TotalCrackAir > 0) Then
            SupCooltotalFlowRateAir = TotalCrackFlow
            SupCooltotalHeatAir = HeatTotalWatt
        End If


        '################################################################################# Supplemental Section chilled water #############################################################################
        TotalCrackAir = 0
        TotalCrackFlow = 0.0
        HeatTotalWatt = 0.0
        flag = False
        TotalRack = 0
        ' Chilled-water section for make XDO. It is step for step the same as the XDV section
        ' apart from the make test and the totals it fills, so an edit to either formula set must
        ' be repeated in the other to keep them in step.
        For i = 0 To SupCool_count - 1

            If (SupCoolobject(i).flag) Then
                If (SupCoolobject(i).make = SupCoolList.XDO) Then
                    supChillFound = True
                    TotalCrackAir = TotalCrackAir + 1
                    For i1 = 0 To SupCoolobject(i).num - 1
                        TotalRack = TotalRack + 1


                        If SupCoolobject(i).inds Then
                            If SupCoolobject(i).fanstatus(i1) Then
                                TotalCrackFlow += Math.Round(returntoCFM(SupCoolobject(i).flowRate(i1), SupCoolobject(i).flowRateUnit(i1)), 0)
                            Else
                                TotalCrackFlow += 0
                            End If
                        Else
                            If SupCoolobject(i).fanstatus(0) Then
                                TotalCrackFlow += Math.Round(returntoCFM(SupCoolobject(i).flowRate(0), SupCoolobject(i).flowRateUnit(0)), 0)
                            Else
                                TotalCrackFlow += 0
                            End If
                        End If

                        If (SupCoolobject(i).coolSpec = 0) Then 'Rated Cool Capacity
                            If SupCoolobject(i).inds Then
                                If SupCoolobject(i).fanstatus(i1) Then
                                    If SupCoolobject(i).coilstatus(i1) Then
                                        HeatTotalWatt = Math.Round(HeatTotalWatt + 16.019 * DenValue / 1.225 * returntoWatt(SupCoolobject(i).coolCap(i1), SupCoolobject(i).coolCapUnit(i1)) / 3517.0, 2)
                                    Else
                                        HeatTotalWatt = Math.Round(HeatTotalWatt + 0, 2)
                                    End If
                                Else
                                    HeatTotalWatt += 0
                                End If
                            Else
                                If SupCoolobject(i).fanstatus(0) Then
                                    If SupCoolobject(i).coilstatus(0) Then
                                        HeatTotalWatt = Math.Round(HeatTotalWatt + 16.019 * DenValue / 1.225 * returntoWatt(SupCoolobject(i).coolCap(0), SupCoolobject(i).coolCapUnit(0)) / 3517.0, 2)
                                    Else
                                        HeatTotalWatt += 0
                                    End If
                                Else
                                    HeatTotalWatt += 0
                                End If
                            End If

                        End If

                        If (SupCoolobject(i).coolSpec = 1) Then 'air temperture drop

                            If SupCoolobject(i).inds Then
                                If SupCoolobject(i).fanstatus(i1) Then
                                    If SupCoolobject(i).coilstatus(i1) Then
                                        CoolHeatcap = returntoCFM(SupCoolobject(i).flowRate(i1), SupCoolobject(i).flowRateUnit(i1)) * 60 * 0.24
                                        tempDeltaT = returntoFahDiff(returntoKelvin(SupCoolobject(i).tempDrop(i1), SupCoolobject(i).tempDropUnit(i1)))
                                        CoolHeatcap = Math.Round(CoolHeatcap * DenValue * (tempDeltaT) / 12001.0591, 3)
                                        HeatTotalWatt += CoolHeatcap
                                    Else
                                        HeatTotalWatt += 0
                                    End If
                                Else
                                    HeatTotalWatt += 0
                                End If
                            Else
                                If SupCoolobject(i).fanstatus(0) Then
                                    If SupCoolobject(i).coilstatus(0) Then
                                        CoolHeatcap = returntoCFM(SupCoolobject(i).flowRate(0), SupCoolobject(i).flowRateUnit(0)) * 60 * 0.24
                                        tempDeltaT = returntoFahDiff(returntoKelvin(SupCoolobject(i).tempDrop(0), SupCoolobject(i).tempDropUnit(0)))
                                        CoolHeatcap = Math.Round(CoolHeatcap * DenValue * (tempDeltaT) / 12001.0591, 3)
                                        HeatTotalWatt += CoolHeatcap
                                    Else
                                        HeatTotalWatt += 0
                                    End If
                                Else
                                    HeatTotalWatt += 0
                                End If
                            End If
                        End If

                        If (SupCoolobject(i).coolSpec = 2) Then 'performance curve mapped against temp drop.
                            Pcurvemaxheat = -20
                            MaxpHeatCap = -20
                            If SupCoolobject(i).inds Then
                                If SupCoolobject(i).fanstatus(i1) Then
                                    If SupCoolobject(i).coilstatus(i1) Then
                                        If SupCoolobject(i).pcurve.method = 0 Then 'heat capacity constant.
                                            For i6 = 0 To SupCoolobject(i).pcurve.num - 1
                                                Pcurvetemp = returntoWatt(SupCoolobject(i).pcurve.data2(i6), SupCoolobject(i).pcurve.heatu)
                                                If Pcurvetemp >= MaxpHeatCap Then 'finding out maximum heatcapacity in pcuver
                                                    MaxpHeatCap = Pcurvetemp
                                                End If
                                            Next i6
                                            MaxpHeatCap /= 3517
                                            HeatTotalWatt = Math.Round(HeatTotalWatt + 16.019 * DenValue / 1.225 * MaxpHeatCap, 3)
                                        End If

                                        If SupCoolobject(i).pcurve.method = 1 Then 'heat capacity difference.
                                            For i7 = 0 To SupCoolobject(i).pcurve.num - 1

                                                Pcurvemaxheat = Abs(returntoFahDiff(returntokelvinAbsolute(SupCoolobject(i).pcurve.data2(i7), SupCoolobject(i).pcurve.tempu) - returntokelvinAbsolute(SupCoolobject(i).pcurve.data1(i7), SupCoolobject(i).pcurve.retu)))
                                                If Pcurvemaxheat >= MaxpHeatCap Then
                                                    MaxpHeatCap = Pcurvemaxheat
                                                End If

                                            Next i7

                                            If SupCoolobject(i).inds Then
                                                CoolHeatcap = returntoCFM(SupCoolobject(i).flowRate(i1), SupCoolobject(i).flowRateUnit(i1)) * 60 * 0.24
                                            Else
                                                CoolHeatcap = returntoCFM(SupCoolobject(i).flowRate(0), SupCoolobject(i).flowRateUnit(0)) * 60 * 0.24
                                            End If

                                            CoolHeatcap = CoolHeatcap * DenValue * MaxpHeatCap / 12001.0591
                                            HeatTotalWatt += CoolHeatcap
                                        End If
                                        If (SupCoolobject(i).pcurve.method = 2) Then 'temp drop
                                            For i7 = 0 To SupCoolobject(i).pcurve.num - 1

                                                Pcurvemaxheat = returntoFahDiff(returntoKelvin(SupCoolobject(i).pcurve.data2(i7), SupCoolobject(i).pcurve.dropu))
                                                If Pcurvemaxheat >= MaxpHeatCap Then
                                                    MaxpHeatCap = Pcurvemaxheat
                                                End If

                                            Next i7

                                            If SupCoolobject(i).inds Then
                                                CoolHeatcap = returntoCFM(SupCoolobject(i).flowRate(i1), SupCoolobject(i).flowRateUnit(i1)) * 60 * 0.24
                                            Else
                                                CoolHeatcap = returntoCFM(SupCoolobject(i).flowRate(0), SupCoolobject(i).flowRateUnit(0)) * 60 * 0.24
                                            End If

                                            CoolHeatcap = CoolHeatcap * DenValue * MaxpHeatCap / 12001.0591
                                            HeatTotalWatt += CoolHeatcap
                                        End If
                                    Else
                                        HeatTotalWatt += 0
                                    End If
                                Else
                                    HeatTotalWatt += 0
                                End If
                            Else
                                If SupCoolobject(i).fanstatus(0) Then
                                    If SupCoolobject(i).coilstatus(0) Then
                                        If SupCoolobject(i).pcurve.method = 0 Then 'heat capacity constant.
                                            For i6 = 0 To SupCoolobject(i).pcurve.num - 1
                                                Pcurvetemp = returntoWatt(SupCoolobject(i).pcurve.data2(i6), SupCoolobject(i).pcurve.heatu)
                                                If Pcurvetemp >= MaxpHeatCap Then 'finding out maximum heatcapacity in pcuver
                                                    MaxpHeatCap = Pcurvetemp
                                                End If
                                            Next i6
                                            MaxpHeatCap /= 3517
                                            HeatTotalWatt = Math.Round(HeatTotalWatt + 16.019 * DenValue / 1.225 * MaxpHeatCap, 3)
                                        End If

                                        If SupCoolobject(i).pcurve.method = 1 Then 'heat capacity difference.
                                            For i7 = 0 To SupCoolobject(i).pcurve.num - 1

                                                Pcurvemaxheat = Abs(returntoFahDiff(returntokelvinAbsolute(SupCoolobject(i).pcurve.data2(i7), SupCoolobject(i).pcurve.tempu) - returntokelvinAbsolute(SupCoolobject(i).pcurve.data1(i7), SupCoolobject(i).pcurve.retu)))
                                                If Pcurvemaxheat >= MaxpHeatCap Then
                                                    MaxpHeatCap = Pcurvemaxheat
                                                End If

                                            Next i7

                                            If SupCoolobject(i).inds Then
                                                CoolHeatcap = returntoCFM(SupCoolobject(i).flowRate(i1), SupCoolobject(i).flowRateUnit(i1)) * 60 * 0.24
                                            Else
                                                CoolHeatcap = returntoCFM(SupCoolobject(i).flowRate(0), SupCoolobject(i).flowRateUnit(0)) * 60 * 0.24
                                            End If

                                            CoolHeatcap = CoolHeatcap * DenValue * MaxpHeatCap / 12001.0591
                                            HeatTotalWatt += CoolHeatcap
                                        End If
                                        If (SupCoolobject(i).pcurve.method = 2) Then 'temp drop
                                            For i7 = 0 To SupCoolobject(i).pcurve.num - 1

                                                Pcurvemaxheat = returntoFahDiff(returntoKelvin(SupCoolobject(i).pcurve.data2(i7), SupCoolobject(i).pcurve.dropu))
                                                If Pcurvemaxheat >= MaxpHeatCap Then
                                                    MaxpHeatCap = Pcurvemaxheat
                                                End If

                                            Next i7

                                            If SupCoolobject(i).inds Then
                                                CoolHeatcap = returntoCFM(SupCoolobject(i).flowRate(i1), SupCoolobject(i).flowRateUnit(i1)) * 60 * 0.24
                                            Else
                                                CoolHeatcap = returntoCFM(SupCoolobject(i).flowRate(0), SupCoolobject(i).flowRateUnit(0)) * 60 * 0.24
                                            End If

                                            CoolHeatcap = CoolHeatcap * DenValue * MaxpHeatCap / 12001.0591
                                            HeatTotalWatt += CoolHeatcap
                                        End If
                                    Else
                                        HeatTotalWatt += 0
                                    End If
                                Else
                                    HeatTotalWatt += 0
                                End If
                            End If

                        End If

                        If (SupCoolobject(i).coolSpec = 3) Then 'cooling demand
                            If SupCoolobject(i).inds Then
                                If SupCoolobject(i).fanstatus(i1) Then
                                    If SupCoolobject(i).coilstatus(i1) Then
                                        CoolHeatcap = returntoCFM(SupCoolobject(i).flowRate(i1), SupCoolobject(i).flowRateUnit(i1)) * 60 * 0.24
                                        tempDeltaT = 20
                                        CoolHeatcap = CoolHeatcap * DenValue * tempDeltaT / 12001.0591
                                        HeatTotalWatt += CoolHeatcap
                                    Else
                                        HeatTotalWatt += 0
                                    End If
                                Else
                                    HeatTotalWatt += 0
                                End If
                            Else
                                If SupCoolobject(i).fanstatus(0) Then
                                    If SupCoolobject(i).coilstatus(0) Then
                                        CoolHeatcap = returntoCFM(SupCoolobject(i).flowRate(0), SupCoolobject(i).flowRateUnit(0)) * 60 * 0.24
                                        tempDeltaT = 20
                                        CoolHeatcap = CoolHeatcap * DenValue * tempDeltaT / 12001.0591
                                        HeatTotalWatt += CoolHeatcap
                                    Else
                                        HeatTotalWatt += 0
                                    End If
                                Else
                                    HeatTotalWatt += 0
                                End If
                            End If


                        End If

                    Next
                End If
            End If
        Next

        ' The XDO totals feed the shortage ratio and the final outputs alongside the XDV totals.
        SupCoolNoOfUnitsChill = TotalCrackAir
        If (TotalCrackAir > 0) Then
            SupCooltotalFlowRateChill = TotalCrackFlow
            SupCooltotalHeatChill = HeatTotalWatt
        End If


        '################################################################################# Rack Section #############################################################################

        TotalCrackAir = 0
        TotalCrackFlow = 0.0
        HeatTotalWatt = 0.0
        flag = False
        TotalRack = 0
        Dim ServerList As ArrayList
        Dim RackBuilderObject As RackBuilderVO
        Dim FinalCollection() As Object


        ' Racks: RackBuilderFlag 0 uses the rack's own arrays, and any other value builds the rack
        ' from a server list. Only flagged racks count. Heat ends up as returntoWatt output over
        ' 1000, matching the × 1000 in the shortage ratio's denominator.
        For i = 0 To rack_count - 1
            If (rackObject(i).RackBuilderFlag = 0) Then
                If (rackObject(i).flag = True) Then
                    TotalCrackAir = TotalCrackAir + 1
                    For i1 = 0 To rackObject(i).num - 1
                        TotalRack = TotalRack + 1

                        ' With inds False, every sub-unit adds entry 0's flow, as in the
                        ' supplemental sections.
                        If rackObject(i).inds Then
                            TotalCrackFlow += System.Math.Round(returntoCFM(rackObject(i).flowRate(i1), rackObject(i).flowRateUnit(i1)), 0)
                        Else
                            TotalCrackFlow += System.Math.Round(returntoCFM(rackObject(i).flowRate(0), rackObject(i).flowRateUnit(0)), 0)
                        End If


                        'heat load is added based on power meter reading or flowrate multiply density and temperature difference.
                        If rackObject(i).thermalCond = 0 Then
                            If rackObject(i).inds Then
                                ' thermalCond 0: the power reading is converted by returntoWatt,
                                ' scaled by the density factor and divided by 1000. The total is
                                ' rounded to 2 decimals after each sub-unit. Example: 6454 W at
                                ' rounded density 1.225 adds 6.45.
                                HeatTotalWatt = Math.Round(HeatTotalWatt + DenValue * 16.019 / 1.225 * returntoWatt(rackObject(i).heatload(i1), rackObject(i).heatloadunit(i1)) / 1000.0, 2)
                            Else
                                HeatTotalWatt = Math.Round(HeatTotalWatt + DenValue * 16.019 / 1.225 * returntoWatt(rackObject(i).heatload(0), rackObject(i).heatloadunit(0)) / 1000.0, 2)
                            End If
                        Else
                            If (rackObject(i).inds) Then
                                tempDeltaT = returntoFahDiff(returntoKelvin(rackObject(i).tempRise(i1), rackObject(i).tempRiseunit(i1)))
                                ' Otherwise heat comes from flow × 60 × 0.24 × temperature rise,
                                ' then × DenValue / 3412.3. Example: a flow of 1000 and a 20 F
                                ' rise at rounded density 1.225 give 288000 × 0.076472 / 3412.3 ≈
                                ' 6.45. That is the same figure a 6454 W reading gives, so both
                                ' paths share one scale.
                                HeatRejecair = returntoCFM(rackObject(i).flowRate(i1), rackObject(i).flowRateUnit(i1)) * 60 * 0.24 * tempDeltaT
                            Else
                                tempDeltaT = returntoFahDiff(returntoKelvin(rackObject(i).tempRise(0), rackObject(i).tempRiseunit(0)))
                                HeatRejecair = returntoCFM(rackObject(i).flowRate(0), rackObject(i).flowRateUnit(0)) * 60 * 0.24 * tempDeltaT
                            End If
                            HeatRejecair = (HeatRejecair * DenValue / 3412.3)
                            HeatTotalWatt = Math.Round(HeatTotalWatt + HeatRejecair, 2)
                        End If

                    Next
                End If
            Else
                If (rackObject(i).flag = True) Then
                    TotalCrackAir = TotalCrackAir + 1
                    For i1 = 0 To rackObject(i).num - 1
                        TotalRack = TotalRack + 1
                        ' Builder racks: FindRackForModelFile is called on each pass for the
                        ' rack's name, and FinalCollection(i1) is taken as the built RackBuilderVO
                        ' for sub-unit i1. The collection must therefore hold at least num
                        ' entries.
                        FinalCollection = FindRackForModelFile(rackObject(i).name)
                        RackBuilderObject = New RackBuilderVO
                        ServerList = New ArrayList
                        RackBuilderObject = FinalCollection(i1)
                        ' A Nothing entry leaves ServerList as the fresh empty list, which sends
                        ' control to the fallback that uses the rack's own entry 0 values.
                        If Not RackBuilderObject Is Nothing Then
                            ServerList = RackBuilderObject.ArrServerInfo
                        End If
                        If ServerList.Count <> 0 Then
                            For ServerIndex As Integer = 0 To ServerList.Count - 1
                                Dim ServerObjectItem As New ServerVO
                                ServerObjectItem = CType(ServerList(ServerIndex), ServerVO)
                                ' Every server in the list adds its own rounded flow and its own
                                ' heat. The rack's thermalCond, not anything on the server,
                                ' decides between the power reading and the rise formula. The
                                ' rack's own flow and heat arrays are not read while servers
                                ' exist.
                                TotalCrackFlow += System.Math.Round(returntoCFM(ServerObjectItem.FlowRate, ServerObjectItem.FlowRateUnit), 0)
                                If rackObject(i).thermalCond = 0 Then
                                    HeatTotalWatt = Math.Round(HeatTotalWatt + DenValue * 16.019 / 1.225 * returntoWatt(ServerObjectItem.HeatLoad, ServerObjectItem.HeatLoadUnit) / 1000.0, 2)
                                Else
                                    tempDeltaT = returntoFahDiff(returntoKelvin(ServerObjectItem.TempRise, ServerObjectItem.TempRiseUnit))
                                    HeatRejecair = returntoCFM(ServerObjectItem.FlowRate, ServerObjectItem.FlowRateUnit) * 60 * 0.24 * tempDeltaT
                                    HeatRejecair = (HeatRejecair * DenValue / 3412.3)
                                    HeatTotalWatt = Math.Round(HeatTotalWatt + HeatRejecair, 2)
                                End If
                            Next
                        Else
                            ' Fallback when there is no server data: entry 0 is used for each
                            ' sub-unit, regardless of inds.
                            TotalCrackFlow += System.Math.Round(returntoCFM(rackObject(i).flowRate(0), rackObject(i).flowRateUnit(0)), 0)
                            If rackObject(i).thermalCond = 0 Then
                                HeatTotalWatt = Math.Round(HeatTotalWatt + DenValue * 16.019 / 1.225 * returntoWatt(rackObject(i).heatload(0), rackObject(i).heatloadunit(0)) / 1000.0, 2)
                            Else
                                tempDeltaT = returntoFahDiff(returntoKelvin(rackObject(i).tempRise(0), rackObject(i).tempRiseunit(0)))
                                HeatRejecair = returntoCFM(rackObject(i).flowRate(0), rackObject(i).flowRateUnit(0)) * 60 * 0.24 * tempDeltaT
                                HeatRejecair = (HeatRejecair * DenValue / 3412.3)
                                HeatTotalWatt = Math.Round(HeatTotalWatt + HeatRejecair, 2)
                            End If
                        End If
                    Next
                End If
            End If
        Next

        ' RackTotalHeatAir becomes part of heat_total and of the shortage ratio's denominator, and
        ' RackTotalFlowRateAir becomes cfm_rack.
        RackNoOfUnitsAir = TotalCrackAir
        If (TotalCrackAir > 0) Then
            RackTotalFlowRateAir = TotalCrackFlow
            RackTotalHeatAir = HeatTotalWatt
        End If

        '################################################################################# Floor Tile Section #############################################################################
        TotalCrackAir = 0
        TotalCrackFlow = 0.0
        HeatTotalWatt = 0.0
        flag = False
        i1 = 0
        TotalRack = 0
        ' Tiles feed only counts. TileCountAir ends as the number of sub-units over all flagged
        ' tiles; for example, two tiles of num 4 and 6 give 10. That count later divides the tile
        ' share of the flow.
        For i = 0 To tile_count - 1
            If (tileobject(i).flag = True) Then
                TotalCrackAir = TotalCrackAir + 1
                For i1 = 0 To tileobject(i).num - 1
                    TotalRack = TotalRack + 1
                Next
            End If
        Next

        TileCountAir = TotalRack
        If (TotalCrackAir > 0) Then
        End If

        '##############################################################################Block section#################################################################################################
        TotalCrackAir = 0
        TotalCrackFlow = 0.0
        HeatTotalWatt = 0.0
        flag = False
        i1 = 0
        TotalRack = 0
        TotalBlkFlowAir = 0
        For i = 0 To block_count - 1
            If (blockObject(i).flag) Then
                ' Only blocks with loc 3 count. Their heat is watts from returntoWatt over 1000,
                ' with no density factor. It becomes totalBlockHeat, which is added to rack heat
                ' in the shortage ratio and in heat_total.
                If blockObject(i).loc = 3 Then
                    TotalCrackAir = TotalCrackAir + 1
                    HeatTotalWatt += returntoWatt(blockObject(i).heat, blockObject(i).heatUnit) / 1000.0
                    ' The block flow is expressed through returnFlowtoSi and returnFlowUsingUnit
                    ' with unit index 0. TotalBlkFlowAir is set to 0 again before the area split,
                    ' which replaces this sum with the block share of FlowType 0 flow.
                    TotalBlkFlowAir += returnFlowUsingUnit(returnFlowtoSi(blockObject(i).flow, blockObject(i).flowUnit), 0)
                End If
            End If
        Next
        BlockCountAir = TotalCrackAir
        If (TotalCrackAir > 0) Then
            totalBlockHeat = HeatTotalWatt
        End If

        TotalCrackAir = 0
        TotalCrackFlow = 0.0
        HeatTotalWatt = 0.0
        flag = False
        i1 = 0
        TotalRack = 0
        '########################################################################Baffle Object ############################################################################

        For i = 0 To arlBaffleObject.Count - 1
            If (arlBaffleObject(i).flag = True) Then
                TotalCrackAir = TotalCrackAir + 1
            End If
        Next

        If (TotalCrackAir > 0) Then
        End If

        TotalCrackAir = 0
        TotalCrackFlow = 0.0
        HeatTotalWatt = 0.0
        flag = False
        i1 = 0
        TotalRack = 0
        '##############################################################################Cable section#################################################################################################
        For i = 0 To cable_count - 1
            If (cableObject(i).flag) Then
                TotalCrackAir = TotalCrackAir + 1
            End If
        Next

        If (TotalCrackAir > 0) Then
        End If

        TotalCrackAir = 0
        TotalCrackFlow = 0.0
        HeatTotalWatt = 0.0
        flag = False
        i1 = 0
        TotalRack = 0
        '#######################################################################grillobject###########################################################################################
        For i = 0 To gril_count - 1
            If (grilobject(i).flag) Then
                TotalCrackAir = TotalCrackAir + 1
            End If
        Next


        If (TotalCrackAir > 0) Then
        End If

        ' Formats the XDV flow in the user's flow unit. The total is read as unit 0, converted to
        ' SI and then to UnitModule.frUnit. It is shown as a whole number for frUnit 0 and with 2
        ' decimals otherwise, followed by FUnit.
        If (SupCoolNoOfUnitsAir > 0) Then
            If UnitModule.frUnit = 0 Then
                buffer = Math.Round(returnFlowUsingUnit(returnFlowtoSi(SupCooltotalFlowRateAir, 0), UnitModule.frUnit), 0).ToString & " " & FUnit
            Else
                buffer = Math.Round(returnFlowUsingUnit(returnFlowtoSi(SupCooltotalFlowRateAir, 0), UnitModule.frUnit), 2).ToString & " " & FUnit
            End If
        End If

        fildensita = 0
        TotalBlkFlowAir = 0


        For i = 0 To cable_count - 1
            If (cableObject(i).flag = True) Then
                ' Open-area weights for the flow split start here. Each flagged cable contributes
                ' open × length × width, with both lengths taken through returntofeetindex; for
                ' example, open 10 on a 2 by 2 cable adds 40.
                CablePerOpenofTile += cableObject(i).open * returntofeetindex(cableObject(i).len, cableObject(i).lenunit) * returntofeetindex(cableObject(i).wid, cableObject(i).widunit)
            End If
        Next


        For i = 0 To rack_count - 1
            If (rackObject(i).flag = True) Then
                For i1 = 0 To rackObject(i).num - 1
                    If (rackObject(i).cable.cable(i1) = True) Then
                        ' Rack cable cutouts add perflow × length × width for each sub-unit whose
                        ' cable flag is True. They use the rack-wide units lcu and wcu.
                        CablePerOpenofGral += rackObject(i).cable.perflow(i1) * returntofeetindex(rackObject(i).cable.lofcab(i1), rackObject(i).cable.lcu) * returntofeetindex(rackObject(i).cable.wofcab(i1), rackObject(i).cable.wcu)
                    End If
                Next
            End If
        Next

        ' The rack cutout weight joins the cable weight, so both take the cable share of the
        ' split.
        CablePerOpenofTile += CablePerOpenofGral
        For i = 0 To block_count - 1
            If (blockObject(i).flag) Then
                If blockObject(i).loc = 3 Then
                    ' Each loc 3 block adds 15 × length × width of its cub to temp, so a 2 by 2
                    ' block weighs 60.
                    temp += 15 * returntofeetindex(blockObject(i).cub.length, blockObject(i).cub.lUnit) * returntofeetindex(blockObject(i).cub.width, blockObject(i).cub.wUnit)
                End If
            End If
        Next

        Dim cabletotal As Integer

        cabletotal = 0
        For i = 0 To tile_count - 1
            If (tileobject(i).flag = True) Then
                ' cabletotal is reused as the sub-unit index. Each tile sub-unit adds perOpenArea
                ' × 4, from its own entry when inds is True and from entry 0 otherwise; ten tiles
                ' at 25 add 1000.
                For cabletotal = 0 To tileobject(i).num - 1
                    If tileobject(i).inds Then
                        TilePerOpenTileArea += tileobject(i).perOpenArea(cabletotal) * 4
                    Else
                        TilePerOpenTileArea += tileobject(i).perOpenArea(0) * 4
                    End If
                Next
            End If
        Next


        If TilePerOpenTileArea > 0 Then
            ' Each share is its weight / (tile + cable + block weights) × CFMReqCrack. Example:
            ' tile 1000, cable 40 and block 60 sum to 1100; with CFMReqCrack 11000, the shares are
            ' 10000, 400 and 600. The zero tests keep the division off a zero sum, since a
            ' positive weight guarantees a positive denominator. Math.Round rounds halves to even,
            ' so 2.5 becomes 2.
            GriCountforperOpen = CType(Math.Round((CType((TilePerOpenTileArea / (TilePerOpenTileArea + CablePerOpenofTile + temp)), Double) * (CFMReqCrack))), Integer)
        Else
            GriCountforperOpen = 0
        End If

        If CablePerOpenofTile > 0 Then
            RackCircoforperOpen = CType(Math.Round((CType((CablePerOpenofTile / (TilePerOpenTileArea + CablePerOpenofTile + temp)), Double) * (CFMReqCrack))), Integer)
        Else
            RackCircoforperOpen = 0
        End If

        If temp > 0 Then
            TotalBlkFlowAir = CType((temp / (TilePerOpenTileArea + CablePerOpenofTile + temp) * (CFMReqCrack)), Double)
        Else
            TotalBlkFlowAir = 0
        End If
        If (TileCountAir > 0) Then
            ' Turns the tile share into a per-tile figure: 10000 over 10 tile sub-units gives
            ' 1000. The / is floating division, and the result is rounded half to even before it
            ' is stored as Integer.
            GriCountforperOpen = System.Math.Round(GriCountforperOpen / TileCountAir, 0)
        Else
            GriCountforperOpen = 0
        End If

        Dim CablecountNoofCables As Integer

        For i = 0 To cable_count - 1
            If cableObject(i).flag Then
                CablecountNoofCables += 1
            End If

        Next

        If CablePerOpenofTile > 0 Then
            RackCircoforperOpen = System.Convert.ToInt32(Math.Round(RackCircoforperOpen, 0))
        Else
            RackCircoforperOpen = 0
        End If

        flag = False
        ' flag becomes True when any flagged XDV unit uses a coolSpec other than rated capacity.
        ' Exit For leaves only this loop. The XDO, crackObject, supplemental and rack scans below
        ' can also set flag, but none of them clears it.
        If SupCoolNoOfUnitsAir > 0 Then
            For i = 0 To SupCool_count - 1
                If SupCoolobject(i).flag Then
                    If SupCoolobject(i).make = SupCoolList.XDV Then
                        Dim CYesNo1 As Boolean = True
                        If SupCoolobject(i).coolSpec <> 0 Then
                            flag = True
                            Exit For
                        End If
                    End If
                End If
            Next
        End If

        If SupCoolNoOfUnitsChill > 0 Then
            For i = 0 To SupCool_count - 1
                If SupCoolobject(i).flag Then
                    If SupCoolobject(i).make = SupCoolList.XDO Then
                        Dim CYesNo1 As Boolean = True
                        If SupCoolobject(i).coolSpec <> 0 Then
                            flag = True
                            Exit For
                        End If
                    End If
                End If
            Next
        End If

        ' The crackObject and general supplemental scans run only when at least one cooling source
        ' was counted.
        If (CrackCountAir > 0) Or (SupCoolNoOfUnitsAir > 0) Or (SupCoolNoOfUnitsChill > 0) Then
            For i = 0 To crack_count - 1
                ' This scan checks only flag and ccSpec, not CrackStatus, so a unit left out of
                ' the totals can still set flag. The next loop checks every flagged supplemental
                ' unit, whatever its make.
                If crackObject(i).flag Then
                    If crackObject(i).ccSpec <> 0 Then
                        flag = True
                        Exit For
                    End If
                End If
            Next
            For i = 0 To SupCool_count - 1
                If SupCoolobject(i).flag Then
                    If SupCoolobject(i).coolSpec <> 0 Then
                        flag = True
                        Exit For
                    End If
                End If
            Next

        End If

        If RackNoOfUnitsAir > 0 Then
            For i = 0 To rack_count - 1
                If rackObject(i).flag Then
                    ' Any flagged rack whose heat comes from flow and temperature rise, rather
                    ' than a power reading, also sets flag.
                    If rackObject(i).thermalCond <> 0 Then
                        flag = True
                        Exit For
                    End If
                End If
            Next
            If flag = 0 Then
            End If

            ' The ratio is computed only when racks exist and at least one cooling source exists;
            ' otherwise no percentage text or notice is produced.
            If RackNoOfUnitsAir > 0 And (CrackCountAir > 0 Or SupCoolNoOfUnitsAir > 0 Or SupCoolNoOfUnitsChill > 0) Then
                ' Cooling over heat. The crackObject cooling goes through returntoWatt with unit
                ' index 6, and the supplemental cooling is multiplied by 3517. The sum is divided
                ' by (block heat + rack heat) × 1000 and made a whole percentage. Example:
                ' supplemental cooling of 10 gives 35170 and rack heat of 40 gives 40000, so 0.879
                ' rounds to 88, a 12-point shortfall. With zero heat, Double division gives
                ' Infinity or NaN rather than an exception, and both fall to the excess text.
                perprevRackin = (returntoWatt(totalCracHeat, 6) + SupCooltotalHeatAir * 3517 + SupCooltotalHeatChill * 3517) / ((totalBlockHeat + RackTotalHeatAir) * 1000)
                perprevRackin = Math.Round(perprevRackin * 100, 0)
                buffer = perprevRackin.ToString & " % ("
                If (100 - perprevRackin > 0) Then
                    buffer = perprevRackin.ToString & "% (" & (100 - perprevRackin).ToString & "% short to meet the cooling demand)"
                    ' A shortfall of 20 points or more, for example 75 percent coverage, triggers
                    ' the notice; a smaller one only builds the buffer text.
                    If (100 - perprevRackin >= 20) Then
                        Dim buf As String
                        Dim crlf As String = vbCrLf
                        buf = "The heat load exceeds the cooling capacity."
                        buf += crlf

                        ' The supply temperature quoted follows UnitModule.tmUnit; an index
                        ' outside 0 to 3 shows the notice without a temperature line.
                        Select Case UnitModule.tmUnit
                            Case 0
                                buf += "CRAC units will be set to deliver supply air at constant temperature of 60 F." + crlf
                            Case 1
                                buf += "CRAC units will be set to deliver supply air at constant temperature of 288.71 K." + crlf
                            Case 2
                                buf += "CRAC units will be set to deliver supply air at constant temperature of 15.56 C." + crlf
                            Case 3
                                buf += "CRAC units will be set to deliver supply air at constant temperature of 12.44 R." + crlf
                        End Select

                        MsgBox(buf, MsgBoxStyle.Information)
                        ' MsgBox is modal, so changecrackccspec runs only after the user closes
                        ' the notice, and it runs on every shortfall of 20 points or more.
                        changecrackccspec()

                    Else
                    End If
                Else
                    ' Also reached at exactly 100 percent, which then reads as 0% excess.
                    buffer = perprevRackin.ToString & "% (" & (perprevRackin - 100).ToString & "% excess than cooling demand)"
                End If
            End If
        End If


        ' The outputs are written on every call, with any missing group contributing its default
        ' 0. cfm_sup joins all crackObject flow types and both supplemental makes.
        cfm_sup = CrackFlowRate + SupCooltotalFlowRateAir + SupCooltotalFlowRateChill
        cfm_rack = RackTotalFlowRateAir
        ' cool_crac is the common cooling scale × 3.517, rounded to 2 decimals. A total of 10
        ' gives 35.17, the same 35170 used in the ratio, divided by 1000.
        cool_crac = Math.Round(totalCracHeat * 3.517 + SupCooltotalHeatAir * 3.517 + SupCooltotalHeatChill * 3.517, 2)
        heat_total = RackTotalHeatAir + totalBlockHeat
        '########################################################################################### Tile Leakage Section #############################################################################
        Dim density1 As Double
        ' Leakage check, active only with VolumetricFlowrateFlag 1. The limit is 10 percent of
        ' FlowType 0 unit flow, so 11000 gives 1100. The entered value, scaled by 0.09290304 for
        ' unit index 1, is later multiplied by the room's free area.
        If objTileLeakage.VolumetricFlowrateFlag = 1 Then
            density1 = Round(CFMReqCrack * 0.1, 4)
            volumtericFlowrate = Round(returntoCFM(objTileLeakage.VolumetricFlowrate, objTileLeakage.VolumetricFlowrateUnit), 4)
            If objTileLeakage.VolumetricFlowrateUnit = 1 Then
                volumtericFlowrate = Round(volumtericFlowrate * 0.09290304, 4)
            End If

            ' The room length and width are read from the edit boxes with CDbl, which throws
            ' InvalidCastException for text that is not a number, and then converted with
            ' returnToFeet.
            Dim widthlen As Double = returnToFeet(CDbl(editroomlen.Text), editroomlenUnit.SelectedItem)
            Dim widthwide As Double = returnToFeet(CDbl(editroomWid.Text), editroomWidUnit.SelectedItem)
            Dim areaOverallroom As Double = widthlen * widthwide
            ' CalObjectArea's result is subtracted, so leakage applies only to the remaining
            ' floor. Example: 50 by 40 minus 200 leaves 1800, and a value of 0.5 gives 900, which
            ' is under an 1100 limit.
            Dim areaObjectroom As Double = CalObjectArea()
            areaOverallroom = areaOverallroom - areaObjectroom
            volumtericFlowrate = areaOverallroom * volumtericFlowrate
        End If

        ' When the flag is not 1, both sides stay 0 and the check passes. retValue 1 reports the
        ' failed check to the caller after the critical message.
        If volumtericFlowrate > density1 Then
            MsgBox("Leakage Flow rate can not be greater than 10% of total Flow rate", MsgBoxStyle.Critical, "CoolSim")
            retValue = 1
        Else
            retValue = 0
        End If

        ' Releases the bold font made at the start of the method.
        fltCracCount.Dispose()
        Return retValue
    End Function


End Class
