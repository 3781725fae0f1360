' Computes the report totals for one ParaSim scenario: supply airflow, cooling capacity and heat
' load. It walks the form's equipment arrays in a fixed order: cooling units named in the
' scenario, then SupCool units of make XDV, then those of make XDO, then racks, tiles and blocks.
' Every section adds into the same running locals (total_sup_count, halon_sup_cfm,
' halon_sup_cool), copies them into its own section totals and then zeroes them, so each reset
' must stay between its section and the next. The air density is worked out once at the top and
' scales every capacity figure. The results are written to the form fields cfm_sup, cfm_rack,
' cool_crac and heat_total.
Option Strict Off
Imports System.Drawing
Imports System.Runtime.Serialization.Formatters.Soap.SoapFormatter
Imports System.Runtime.Serialization.Formatters.Binary
Imports Welvoro.CoolSim
Imports System.Math
Partial Public Class MainWindow
    Inherits System.Windows.Forms.Form

#Region " Deceleration "
#End Region
#Region "ParaSim"
    ''' <summary>
    ''' id is an index into ArrAllParaSim and only limits which crackObject entries are counted; the
    ''' SupCool, rack, tile and block sections ignore it. The method returns nothing and works only
    ''' through form fields. All accumulators are locals starting at zero, so calling it again
    ''' recomputes the four result fields from scratch instead of adding to them.
    ''' </summary>
    Public Sub assessthereportforParaSim(ByVal id As Integer)
        Dim dens As Double
        ' density.method True means a density was entered directly with its own unit. Otherwise
        ' the density is derived from the site height, which is first converted to kilometres by
        ' returntoKm and then passed to returnTheDensity.
        If density.method = True Then
            dens = returnDenusingUnit(density.density, density.denunit)
        Else
            dens = returnTheDensity(returntoKm(density.height, density.hghunit))
        End If
        ' Rounding to three decimals happens before the unit change below, so tiny differences in
        ' the entered density do not reach the results. Math.Round rounds halves to even.
        dens = Math.Round(dens, 3)

        ' 16.019 is the kg/m³ value of one lb/ft³, so dens is kept in lb/ft³ for the CFM-based
        ' formulas. Wherever a capacity is scaled, (dens * 16.019) / 1.225 undoes this step and
        ' divides by 1.225, the standard sea-level air density in kg/m³. For example, a rounded
        ' density of 1.2 gives dens = 0.07491 and a scale factor of 1.2 / 1.225 = 0.9796.
        dens = dens / 16.019
        Dim i As Integer
        Dim j As Integer
        ' total_sup_count, halon_sup_cfm and halon_sup_cool are scratch accumulators shared by
        ' every equipment section. Each section's result is only valid after the reset that
        ' precedes it.
        Dim total_sup_count As Integer
        Dim halon_sup_count As Double
        Dim halon_sup_cfm As Double
        Dim halon_sup_cool As Double
        Dim total_rack_count As Integer
        Dim total_rack_supcount As Integer
        Dim crac_sup_count As Integer
        Dim ahu_sup_count As Integer
        Dim simple_ahu_sup_count As Integer
        Dim rack_sup_count As Integer
        Dim block_sup_count As Integer
        Dim ahu_fan_count As Integer
        Dim simple_ahu_fan_count As Integer
        Dim Tile_sup_count As Integer
        Dim halon_crac_cfm As Double
        Dim halon_crac_cool As Double
        Dim halon_ahu_cfm As Double
        Dim halon_ahu_cool As Double
        Dim halon_simple_ahu_cfm As Double
        Dim halon_simple_ahu_cool As Double
        Dim halon_rack_cfm As Double
        Dim halon_rack_heat As Double
        ' total_rack_cfm is filled only by the block section near the end and is never reset. It
        ' is added to the rack airflow in cfm_rack.
        Dim total_rack_cfm As Double
        Dim Block_sup_cfm As Double
        Dim halon_block_heat As Double
        Dim halon_total_sup_cfm As Double
        Dim halon_total_heat As Double
        Dim stemp_var1 As Double
        Dim stemp_var2 As Double
        Dim halon_room_area As Double

        'Changes related to Parasim

        'checking  whether the number of ParaSim files are greater than zero and the flag is enabled.
        If (ParaSimFlag = 1 And (ArrAllParaSim.Count > 0)) Then
            'counting the total number of cracks modeled
            For i = 0 To crack_count - 1
                ' Disabled units (flag False) are skipped. The scenario entry is fetched again for
                ' every enabled crack, and its ArrCracks list decides whether this crack belongs
                ' to the scenario.
                If crackObject(i).flag = True Then
                    Dim objParaSimVO As New ParaSimVO
                    Dim ArrCracks As New ArrayList
                    ' id must be a valid index into ArrAllParaSim, because the ArrayList indexer
                    ' throws for an out-of-range index. CType throws InvalidCastException if the
                    ' stored item is not a ParaSimVO.
                    objParaSimVO = CType(ArrAllParaSim(id), ParaSimVO)
                    ArrCracks = objParaSimVO.ArrCracks

                    For x As Integer = 0 To ArrCracks.Count - 1

                        ' Matching is by name text only. A crack whose name is absent from
                        ' ArrCracks contributes nothing, and a name listed twice in ArrCracks adds
                        ' that crack's count, airflow and cooling twice.
                        If ArrCracks.Item(x).ToString = crackObject(i).name.ToString Then

                            ' Only cracks with CrackStatus 0 are counted. Any other status leaves
                            ' the count, airflow and cooling untouched.
                            If crackObject(i).CrackStatus = 0 Then
                                total_sup_count = total_sup_count + 1
                                ' The airflow is converted to CFM and rounded to a whole number
                                ' before it is added, and it counts whether or not the coil is on.
                                ' Math.Round rounds halves to even, so 1500.5 becomes 1500 and
                                ' 1501.5 becomes 1502.
                                halon_sup_cfm = halon_sup_cfm + CType(Round(returntoCFM(crackObject(i).airFlow, crackObject(i).airFlowUnit), 0).ToString, Double)

                                ' ccSpec selects how the cooling capacity is derived. A ccSpec
                                ' outside 0 to 3 still adds to the count and the airflow but adds
                                ' no cooling.
                                Select Case crackObject(i).ccSpec
                                    'Air Cooled
                                    Case 0
                                        If (crackObject(i).coilstat = True) Then
                                            ' Heat rejection in watts divided by 3517 gives tons
                                            ' of refrigeration, scaled by the density ratio. For
                                            ' example, 35170 W is 10 tons, which becomes 9.796 at
                                            ' a density factor of 0.9796. When coilstat is False
                                            ' the unit adds airflow but no cooling.
                                            halon_sup_cool = halon_sup_cool + ((dens * 16.019) / 1.225) * returntoWatt(crackObject(i).heatRejec, crackObject(i).heatRejecUnit) / 3517
                                        Else
                                            halon_sup_cool = halon_sup_cool + 0
                                        End If
                                        'Water/ Chilled water
                                    Case 1
                                        If (crackObject(i).coilstat = True) Then
                                            ' CFM × 60 gives cubic feet per hour; multiplying by
                                            ' dens (lb/ft³) gives mass flow, and by 0.24 (BTU per
                                            ' lb·°F) gives BTU/h per °F of temperature drop.
                                            Dim cracktemp2 As Double = returntoCFM(crackObject(i).airFlow, crackObject(i).airFlowUnit) * 60 * 0.24
                                            stemp_var1 = returntoFahDiff(returntoKelvin(crackObject(i).tempDrop, crackObject(i).tempDropUnit))
                                            ' The drop is converted to a Fahrenheit difference
                                            ' before use. For example, 10000 CFM × 60 × 0.24 =
                                            ' 144000; × 0.075 lb/ft³ = 10800; × 20 °F = 216000; ÷
                                            ' 12001.0591 ≈ 17.998 tons, rounded here to three
                                            ' decimals before it is added.
                                            cracktemp2 = Round(cracktemp2 * dens * stemp_var1 / 12001.0591, 3)
                                            halon_sup_cool = halon_sup_cool + cracktemp2
                                        Else
                                            halon_sup_cool = halon_sup_cool + 0
                                        End If
                                        'Parasim
                                    Case 2
                                        ' Both maxima start at -20 and are declared with an
                                        ' initializer inside the Case, so every crack starts
                                        ' afresh. Any curve value at or above -20 replaces the
                                        ' start value. If pCurve.num is 0 the loops do not run and
                                        ' -20 goes into the sum, which makes the contribution
                                        ' slightly negative.
                                        Dim max_heat_rejec As Double = -20
                                        Dim max_watts As Double = -20
                                        If (crackObject(i).coilstat = True) Then
                                            ' pCurve.method selects which curve column gives the
                                            ' peak. A method other than 0, 1 or 2 adds no cooling
                                            ' even with the coil on.
                                            If (crackObject(i).pCurve.method = 0) Then
                                                For k As Integer = 0 To crackObject(i).pCurve.num - 1
                                                    ' Method 0: data2 holds heat values in unit heatu.
                                                    ' The largest value in watts is kept, then converted
                                                    ' to tons and scaled by density like the
                                                    ' fixed-capacity case.
                                                    Dim watt As Double = returntoWatt(crackObject(i).pCurve.data2(k), crackObject(i).pCurve.heatu)
                                                    If (watt >= max_watts) Then
                                                        max_watts = watt
                                                    End If
                                                Next
                                                max_watts = max_watts / 3517
                                                ' Rounding is applied to the whole running total,
                                                ' not just to this unit's term, so totals added
                                                ' earlier are rounded again here.
                                                halon_sup_cool = Math.Round(halon_sup_cool + ((dens * 16.019) / 1.225) * max_watts, 3)
                                            End If
                                            If (crackObject(i).pCurve.method = 1) Then
                                                For k As Integer = 0 To crackObject(i).pCurve.num - 1
                                                    ' Method 1: data2 and data1 are absolute
                                                    ' temperatures in units tempu and retu. Both are
                                                    ' converted to kelvin, their difference becomes a
                                                    ' Fahrenheit difference, and the absolute value is
                                                    ' taken, so the order of the two columns does not
                                                    ' matter. The largest difference over all points is
                                                    ' kept.
                                                    stemp_var1 = Math.Abs(returntoFahDiff(returntokelvinAbsolute(crackObject(i).pCurve.data2(k), crackObject(i).pCurve.tempu) - returntokelvinAbsolute(crackObject(i).pCurve.data1(k), crackObject(i).pCurve.retu)))
                                                    If (stemp_var1 >= max_heat_rejec) Then
                                                        max_heat_rejec = stemp_var1
                                                    End If
                                                Next
                                                ' The unit's fixed airflow is combined with the peak
                                                ' temperature difference from the curve, using the
                                                ' same mass-flow formula as ccSpec 1 but without
                                                ' rounding the term.
                                                stemp_var2 = returntoCFM(crackObject(i).airFlow, crackObject(i).airFlowUnit) * 60 * 0.24
                                                stemp_var2 = stemp_var2 * dens * max_heat_rejec / 12001.0591
                                                halon_sup_cool = halon_sup_cool + stemp_var2
                                            End If
                                            If (crackObject(i).pCurve.method = 2) Then
                                                For k As Integer = 0 To crackObject(i).pCurve.num - 1
                                                    ' Method 2: data2 is read directly as temperature
                                                    ' drops in unit dropu. They are converted to
                                                    ' Fahrenheit differences and the largest is kept.
                                                    stemp_var1 = returntoFahDiff(returntoKelvin(crackObject(i).pCurve.data2(k), crackObject(i).pCurve.dropu))
                                                    If (stemp_var1 >= max_heat_rejec) Then
                                                        max_heat_rejec = stemp_var1
                                                    End If
                                                Next
                                                stemp_var2 = returntoCFM(crackObject(i).airFlow, crackObject(i).airFlowUnit) * 60 * 0.24
                                                stemp_var2 = stemp_var2 * dens * max_heat_rejec / 12001.0591
                                                halon_sup_cool = halon_sup_cool + stemp_var2
                                            End If
                                        Else
                                            halon_sup_cool = halon_sup_cool + 0
                                        End If
                                        'Refrigerant c1
                                    Case 3
                                        If (crackObject(i).coilstat = True) Then
                                            Dim cracktemp1 As Double = returntoCFM(crackObject(i).airFlow, crackObject(i).airFlowUnit) * 60 * 0.24
                                            ' With no temperature data available, a fixed 20 °F
                                            ' difference is used. For example, 5000 CFM × 60 ×
                                            ' 0.24 × 0.075 × 20 ÷ 12001.0591 ≈ 9.0 tons.
                                            stemp_var1 = 20 'Default
                                            cracktemp1 = cracktemp1 * dens * stemp_var1 / 12001.0591
                                            halon_sup_cool = halon_sup_cool + cracktemp1
                                        Else
                                            halon_sup_cool = halon_sup_cool + 0
                                        End If
                                End Select
                            End If
                        End If
                    Next

                End If
            Next
        End If
        'end cracks

        crac_sup_count = total_sup_count
        ' Section totals are copied only when at least one crack was counted. With no matching
        ' cracks, for example when ParaSimFlag is not 1 or ArrAllParaSim is empty, they keep their
        ' default of 0.
        If total_sup_count > 0 Then
            halon_crac_cfm = halon_sup_cfm
            halon_crac_cool = halon_sup_cool
        End If

        ' These resets must come before the next section, because the SupCool loops add into the
        ' same accumulators.
        total_sup_count = 0
        halon_sup_cfm = 0
        halon_sup_cool = 0
        ' flag is a form-level field and is cleared between sections. None of the loops here read
        ' it.
        flag = False

        'For AHU files
        ahu_fan_count = 0
        ' SupCool units are scanned twice: this pass takes make XDV and the next takes XDO. A unit
        ' of any other make is counted in neither.
        For i = 0 To SupCool_count - 1
            If SupCoolobject(i).flag = True Then

                ' total_sup_count counts units, while ahu_fan_count below counts every fan of the
                ' unit, whatever its status.
                If (SupCoolobject(i).make = SupCoolList.XDV) Then
                    Dim ahu_flag As Boolean = True
                    total_sup_count = total_sup_count + 1
                    For j = 0 To SupCoolobject(i).num - 1
                        ahu_fan_count = ahu_fan_count + 1
                        ' With inds True, each fan j has its own flowRate, fanstatus and unit
                        ' entries. With inds False, every fan reuses entry 0, so a three-fan unit
                        ' at 2000 CFM in entry 0 adds 6000 CFM when fan 0 is on, and nothing when
                        ' it is off. Airflow depends only on fan status, not on the coil.
                        If (SupCoolobject(i).inds = True) Then
                            If (SupCoolobject(i).fanstatus(j) = True) Then
                                halon_sup_cfm = halon_sup_cfm + Math.Round(returntoCFM(SupCoolobject(i).flowRate(j), SupCoolobject(i).flowRateUnit(j)), 0)
                            Else
                                halon_sup_cfm = halon_sup_cfm + 0
                            End If
                        Else
                            If (SupCoolobject(i).fanstatus(0) = True) Then
                                halon_sup_cfm = halon_sup_cfm + Math.Round(returntoCFM(SupCoolobject(i).flowRate(0), SupCoolobject(i).flowRateUnit(0)), 0)
                            Else
                                halon_sup_cfm = halon_sup_cfm + 0
                            End If
                        End If
                        'Water cooled
                        If (Me.SupCoolobject(i).coolSpec = 0) Then
                            'individual flag

                            If (SupCoolobject(i).inds = True) Then
                                ' coolSpec 0: capacity comes from coolCap in watts, divided by
                                ' 3517 to give tons and scaled by density. The fan and its coil
                                ' must both be on. The running total is rounded to two decimals
                                ' after each addition.
                                If (SupCoolobject(i).fanstatus(j) = True) Then
                                    If (SupCoolobject(i).coilstatus(j) = True) Then
                                        halon_sup_cool = Math.Round(halon_sup_cool + ((dens * 16.019) / 1.225) * returntoWatt(SupCoolobject(i).coolCap(j), SupCoolobject(i).coolCapUnit(j)) / 3517, 2)
                                    Else
                                        halon_sup_cool = Math.Round(halon_sup_cool + 0, 2)
                                    End If
                                Else
                                    halon_sup_cool = halon_sup_cool + 0
                                End If
                            Else
                                ' Non-individual units take the status, capacity and unit from
                                ' entry 0 for every fan. Cooling is therefore multiplied by the
                                ' number of fans, just like airflow.
                                If (SupCoolobject(i).fanstatus(0) = True) Then
                                    If (SupCoolobject(i).coilstatus(0) = True) Then
                                        halon_sup_cool = Math.Round(halon_sup_cool + ((dens * 16.019) / 1.225) * returntoWatt(SupCoolobject(i).coolCap(0), SupCoolobject(i).coolCapUnit(0)) / 3517, 2)
                                    Else
                                        halon_sup_cool = halon_sup_cool + 0
                                    End If
                                Else
                                    halon_sup_cool = halon_sup_cool + 0
                                End If
                            End If
                        End If

                        ' coolSpec 1: cooling comes from the fan's own airflow and temperature
                        ' drop, using the mass-flow formula. Each term is rounded to three
                        ' decimals before it is added.
                        If (Me.SupCoolobject(i).coolSpec = 1) Then

                            'individual flag
                            If (SupCoolobject(i).inds = True) Then
                                If (SupCoolobject(i).fanstatus(j) = True) Then
                                    If (SupCoolobject(i).coilstatus(j) = True) Then
                                        Dim ahutemp2 As Double = returntoCFM(SupCoolobject(i).flowRate(j), SupCoolobject(i).flowRateUnit(j)) * 60 * 0.24
                                        stemp_var1 = returntoFahDiff(returntoKelvin(SupCoolobject(i).tempDrop(j), SupCoolobject(i).tempDropUnit(j)))
                                        ahutemp2 = Math.Round(ahutemp2 * dens * stemp_var1 / 12001.0591, 3)
                                        halon_sup_cool = halon_sup_cool + ahutemp2
                                    Else
                                        halon_sup_cool = halon_sup_cool + 0
                                    End If
                                Else
                                    halon_sup_cool = halon_sup_cool + 0
                                End If
                            Else
                                If (SupCoolobject(i).fanstatus(0) = True) Then
                                    If (SupCoolobject(i).coilstatus(0) = True) Then
                                        Dim ahutemp2 As Double = returntoCFM(SupCoolobject(i).flowRate(0), SupCoolobject(i).flowRateUnit(0)) * 60 * 0.24
                                        stemp_var1 = returntoFahDiff(returntoKelvin(SupCoolobject(i).tempDrop(0), SupCoolobject(i).tempDropUnit(0)))
                                        ahutemp2 = Math.Round(ahutemp2 * dens * stemp_var1 / 12001.0591, 3)
                                        halon_sup_cool = halon_sup_cool + ahutemp2
                                    Else
                                        halon_sup_cool = halon_sup_cool + 0
                                    End If
                                Else
                                    halon_sup_cool = halon_sup_cool + 0
                                End If
                            End If
                        End If

                        ' coolSpec 2 takes the peak from the unit's performance curve. The two
                        ' maxima are declared with initializers inside the fan loop, so every fan
                        ' restarts at -20, and an empty curve leaves -20 in the sum.
                        If (Me.SupCoolobject(i).coolSpec = 2) Then
                            Dim max_heat_rejec As Double = -20
                            Dim max_watts As Double = -20
                            'individual flag
                            If (SupCoolobject(i).inds = True) Then
                                If (SupCoolobject(i).fanstatus(j) = True) Then
                                    If (SupCoolobject(i).coilstatus(j) = True) Then
                                        ' Method 0 is the peak heat value in watts. The same curve
                                        ' is scanned again for every fan, so a unit with num fans
                                        ' adds the curve peak num times when every fan and coil is
                                        ' on.
                                        If (Me.SupCoolobject(i).pcurve.method = 0) Then
                                            For k As Integer = 0 To SupCoolobject(i).pcurve.num - 1
                                                Dim watt As Double = returntoWatt(SupCoolobject(i).pcurve.data2(k), SupCoolobject(i).pcurve.heatu)
                                                If (watt >= max_watts) Then
                                                    max_watts = watt
                                                End If
                                            Next
                                            max_watts = max_watts / 3517
                                            ' Here the running total is rounded to three decimals,
                                            ' while the coolSpec 0 branch rounds to two, so the
                                            ' final value depends on the order in which units are
                                            ' processed.
                                            halon_sup_cool = Math.Round(halon_sup_cool + ((dens * 16.019) / 1.225) * max_watts, 3)
                                        End If
                                        ' Method 1 is the peak absolute gap between the data2 and
                                        ' data1 temperatures, converted to a Fahrenheit
                                        ' difference.
                                        If (Me.SupCoolobject(i).pcurve.method = 1) Then
                                            For k As Integer = 0 To SupCoolobject(i).pcurve.num - 1
                                                stemp_var1 = Math.Abs(returntoFahDiff(returntokelvinAbsolute(SupCoolobject(i).pcurve.data2(k), SupCoolobject(i).pcurve.tempu) - returntokelvinAbsolute(SupCoolobject(i).pcurve.data1(k), SupCoolobject(i).pcurve.retu)))
                                                If (stemp_var1 >= max_heat_rejec) Then
                                                    max_heat_rejec = stemp_var1
                                                End If
                                            Next
                                            ' krate is the fan's mass-flow term (CFM × 60 × 0.24),
                                            ' taken from entry j for individual units or entry 0
                                            ' otherwise. It is multiplied by dens and the peak
                                            ' difference and divided by 12001.0591 to give tons in
                                            ' the same scale as the /3517 branches.
                                            Dim krate As Double
                                            If Me.SupCoolobject(i).inds = True Then
                                                krate = returntoCFM(SupCoolobject(i).flowRate(j), SupCoolobject(i).flowRateUnit(j)) * 60 * 0.24
                                            Else
                                                krate = returntoCFM(SupCoolobject(i).flowRate(0), SupCoolobject(i).flowRateUnit(0)) * 60 * 0.24
                                            End If
                                            krate = krate * dens * max_heat_rejec / 12001.0591
                                            halon_sup_cool = halon_sup_cool + krate
                                        End If
                                        ' Method 2 reads data2 directly as temperature drops in
                                        ' unit dropu and keeps the largest drop.
                                        If (Me.SupCoolobject(i).pcurve.method = 2) Then
                                            For k As Integer = 0 To SupCoolobject(i).pcurve.num - 1
                                                stemp_var1 = returntoFahDiff(returntoKelvin(SupCoolobject(i).pcurve.data2(k), SupCoolobject(i).pcurve.dropu))
                                                If (stemp_var1 >= max_heat_rejec) Then
                                                    max_heat_rejec = stemp_var1
                                                End If
                                            Next
                                            Dim krate As Double
                                            If Me.SupCoolobject(i).inds = True Then
                                                krate = returntoCFM(SupCoolobject(i).flowRate(j), SupCoolobject(i).flowRateUnit(j)) * 60 * 0.24
                                            Else
                                                krate = returntoCFM(SupCoolobject(i).flowRate(0), SupCoolobject(i).flowRateUnit(0)) * 60 * 0.24
                                            End If
                                            krate = krate * dens * max_heat_rejec / 12001.0591
                                            halon_sup_cool = halon_sup_cool + krate
                                        End If
                                    Else
                                        halon_sup_cool = halon_sup_cool + 0
                                    End If
                                Else
                                    halon_sup_cool = halon_sup_cool + 0
                                End If
                            Else
                                ' The non-individual path gates on entry 0's fan and coil status
                                ' and uses entry 0's flow, so every fan repeats the same figure.
                                If (SupCoolobject(i).fanstatus(0) = True) Then
                                    If (SupCoolobject(i).coilstatus(0) = True) Then
                                        If (Me.SupCoolobject(i).pcurve.method = 0) Then
                                            For k As Integer = 0 To SupCoolobject(i).pcurve.num - 1
                                                Dim watt As Double = returntoWatt(SupCoolobject(i).pcurve.data2(k), SupCoolobject(i).pcurve.heatu)
                                                If (watt >= max_watts) Then
                                                    max_watts = watt
                                                End If
                                            Next
                                            max_watts = max_watts / 3517
                                            halon_sup_cool = Math.Round(halon_sup_cool + ((dens * 16.019) / 1.225) * max_watts, 3)
                                        End If
                                        If (Me.SupCoolobject(i).pcurve.method = 1) Then
                                            For k As Integer = 0 To SupCoolobject(i).pcurve.num - 1
                                                stemp_var1 = Math.Abs(returntoFahDiff(returntokelvinAbsolute(SupCoolobject(i).pcurve.data2(k), SupCoolobject(i).pcurve.tempu) - returntokelvinAbsolute(SupCoolobject(i).pcurve.data1(k), SupCoolobject(i).pcurve.retu)))
                                                If (stemp_var1 >= max_heat_rejec) Then
                                                    max_heat_rejec = stemp_var1
                                                End If
                                            Next
                                            Dim krate As Double
                                            If Me.SupCoolobject(i).inds = True Then
                                                krate = returntoCFM(SupCoolobject(i).flowRate(j), SupCoolobject(i).flowRateUnit(j)) * 60 * 0.24
                                            Else
                                                krate = returntoCFM(SupCoolobject(i).flowRate(0), SupCoolobject(i).flowRateUnit(0)) * 60 * 0.24
                                            End If
                                            krate = krate * dens * max_heat_rejec / 12001.0591
                                            halon_sup_cool = halon_sup_cool + krate
                                        End If
                                        If (Me.SupCoolobject(i).pcurve.method = 2) Then
                                            For k As Integer = 0 To SupCoolobject(i).pcurve.num - 1
                                                stemp_var1 = returntoFahDiff(returntoKelvin(SupCoolobject(i).pcurve.data2(k), SupCoolobject(i).pcurve.dropu))
                                                If (stemp_var1 >= max_heat_rejec) Then
                                                    max_heat_rejec = stemp_var1
                                                End If
                                            Next
                                            Dim krate As Double
                                            If Me.SupCoolobject(i).inds = True Then
                                                krate = returntoCFM(SupCoolobject(i).flowRate(j), SupCoolobject(i).flowRateUnit(j)) * 60 * 0.24
                                            Else
                                                krate = returntoCFM(SupCoolobject(i).flowRate(0), SupCoolobject(i).flowRateUnit(0)) * 60 * 0.24
                                            End If
                                            krate = krate * dens * max_heat_rejec / 12001.0591
                                            halon_sup_cool = halon_sup_cool + krate
                                        End If
                                    Else
                                        halon_sup_cool = halon_sup_cool + 0
                                    End If
                                Else
                                    halon_sup_cool = halon_sup_cool + 0
                                End If
                            End If
                        End If

                        ' coolSpec 3 has no temperature input and uses a fixed 20 °F difference
                        ' with the fan's airflow. A coolSpec outside 0 to 3 adds airflow but no
                        ' cooling.
                        If Me.SupCoolobject(i).coolSpec = 3 Then
                            'individual flag
                            If (SupCoolobject(i).inds = True) Then
                                If (SupCoolobject(i).fanstatus(j) = True) Then
                                    If (SupCoolobject(i).coilstatus(j) = True) Then
                                        Dim ahutemp1 As Double = returntoCFM(SupCoolobject(i).flowRate(j), SupCoolobject(i).flowRateUnit(j)) * 60 * 0.24
                                        stemp_var1 = 20 'Default
                                        ahutemp1 = ahutemp1 * dens * stemp_var1 / 12001.0591
                                        halon_sup_cool = halon_sup_cool + ahutemp1
                                    Else
                                        halon_sup_cool = halon_sup_cool + 0
                                    End If
                                Else
                                    halon_sup_cool = halon_sup_cool + 0
                                End If
                            Else
                                If (SupCoolobject(i).fanstatus(0) = True) Then
                                    If (SupCoolobject(i).coilstatus(0) = True) Then
                                        Dim ahutemp1 As Double = returntoCFM(SupCoolobject(i).flowRate(0), SupCoolobject(i).flowRateUnit(0)) * 60 * 0.24
                                        stemp_var1 = 20 'Default
                                        ahutemp1 = ahutemp1 * dens * stemp_var1 / 12001.0591
                                        halon_sup_cool = halon_sup_cool + ahutemp1
                                    Else
                                        halon_sup_cool = halon_sup_cool + 0
                                    End If
                                Else
                                    halon_sup_cool = halon_sup_cool + 0
                                End If
                            End If
                        End If
                    Next
                End If
            End If
        Next
        ' The XDV totals are stored here. The later cool_crac sum relies on halon_ahu_cool being
        ' in tons.
        ahu_sup_count = total_sup_count
        If total_sup_count > 0 Then
            halon_ahu_cfm = halon_sup_cfm
            halon_ahu_cool = halon_sup_cool
        End If
        ' The reset is required because the XDO pass below adds into the same accumulators.
        total_sup_count = 0
        halon_sup_cfm = 0
        halon_sup_cool = 0
        flag = False

        'for simple AHU
        simple_ahu_fan_count = 0
        ' Second pass over the same SupCool array for make XDO. The capacity rules per coolSpec
        ' and per inds mode are the same as in the XDV pass, so a change to one pass usually needs
        ' the same change in the other.
        For i = 0 To SupCool_count - 1
            If SupCoolobject(i).flag = True Then

                If SupCoolobject(i).make = SupCoolList.XDO Then
                    Dim simple_ahu_flag As Boolean = True
                    total_sup_count = total_sup_count + 1
                    ' simple_ahu_fan_count counts every fan of each XDO unit, whatever its status.
                    For j = 0 To SupCoolobject(i).num - 1
                        simple_ahu_fan_count = simple_ahu_fan_count + 1
                        If (SupCoolobject(i).inds = True) Then
                            If (SupCoolobject(i).fanstatus(j) = True) Then
                                halon_sup_cfm = halon_sup_cfm + Math.Round(returntoCFM(SupCoolobject(i).flowRate(j), SupCoolobject(i).flowRateUnit(j)), 0)
                            Else
                                halon_sup_cfm = halon_sup_cfm + 0
                            End If
                        Else
                            If (SupCoolobject(i).fanstatus(0) = True) Then
                                halon_sup_cfm = halon_sup_cfm + Math.Round(returntoCFM(SupCoolobject(i).flowRate(0), SupCoolobject(i).flowRateUnit(0)), 0)
                            Else
                                halon_sup_cfm = halon_sup_cfm + 0
                            End If
                        End If
                        'Water cooled
                        If (Me.SupCoolobject(i).coolSpec = 0) Then
                            'individual flag
                            If (SupCoolobject(i).inds = True) Then
                                ' As in the XDV pass, cooling needs both fan j and coil j to be
                                ' on, and the running total is rounded to two decimals after each
                                ' addition.
                                If (SupCoolobject(i).fanstatus(j) = True) Then
                                    If (SupCoolobject(i).coilstatus(j) = True) Then
                                        halon_sup_cool = Math.Round(halon_sup_cool + ((dens * 16.019) / 1.225) * returntoWatt(SupCoolobject(i).coolCap(j), SupCoolobject(i).coolCapUnit(j)) / 3517, 2)
                                    Else
                                        halon_sup_cool = Math.Round(halon_sup_cool + 0, 2)
                                    End If
                                Else
                                    halon_sup_cool = halon_sup_cool + 0
                                End If
                            Else
                                If (SupCoolobject(i).fanstatus(0) = True) Then
                                    If (SupCoolobject(i).coilstatus(0) = True) Then
                                        halon_sup_cool = Math.Round(halon_sup_cool + ((dens * 16.019) / 1.225) * returntoWatt(SupCoolobject(i).coolCap(0), SupCoolobject(i).coolCapUnit(0)) / 3517, 2)
                                    Else
                                        halon_sup_cool = halon_sup_cool + 0
                                    End If
                                Else
                                    halon_sup_cool = halon_sup_cool + 0
                                End If
                            End If
                        End If

                        If (Me.SupCoolobject(i).coolSpec = 1) Then

                            'individual flag
                            If (SupCoolobject(i).inds = True) Then
                                If (SupCoolobject(i).fanstatus(j) = True) Then
                                    If (SupCoolobject(i).coilstatus(j) = True) Then
                                        Dim ahutemp2 As Double = returntoCFM(SupCoolobject(i).flowRate(j), SupCoolobject(i).flowRateUnit(j)) * 60 * 0.24
                                        stemp_var1 = returntoFahDiff(returntoKelvin(SupCoolobject(i).tempDrop(j), SupCoolobject(i).tempDropUnit(j)))
                                        ahutemp2 = Math.Round(ahutemp2 * dens * stemp_var1 / 12001.0591, 3)
                                        halon_sup_cool = halon_sup_cool + ahutemp2
                                    Else
                                        halon_sup_cool = halon_sup_cool + 0
                                    End If
                                Else
                                    halon_sup_cool = halon_sup_cool + 0
                                End If
                            Else
                                If (SupCoolobject(i).fanstatus(0) = True) Then
                                    If (SupCoolobject(i).coilstatus(0) = True) Then
                                        Dim ahutemp2 As Double = returntoCFM(SupCoolobject(i).flowRate(0), SupCoolobject(i).flowRateUnit(0)) * 60 * 0.24
                                        stemp_var1 = returntoFahDiff(returntoKelvin(SupCoolobject(i).tempDrop(0), SupCoolobject(i).tempDropUnit(0)))
                                        ahutemp2 = Math.Round(ahutemp2 * dens * stemp_var1 / 12001.0591, 3)
                                        halon_sup_cool = halon_sup_cool + ahutemp2
                                    Else
                                        halon_sup_cool = halon_sup_cool + 0
                                    End If
                                Else
                                    halon_sup_cool = halon_sup_cool + 0
                                End If
                            End If
                        End If

                        ' The maxima restart at -20 for each fan, and an empty curve adds a small
                        ' negative term.
                        If (Me.SupCoolobject(i).coolSpec = 2) Then
                            Dim max_heat_rejec As Double = -20
                            Dim max_watts As Double = -20
                            'individual flag
                            If (SupCoolobject(i).inds = True) Then
                                If (SupCoolobject(i).fanstatus(j) = True) Then
                                    If (SupCoolobject(i).coilstatus(j) = True) Then
                                        If (Me.SupCoolobject(i).pcurve.method = 0) Then
                                            For k As Integer = 0 To SupCoolobject(i).pcurve.num - 1
                                                Dim watt As Double = returntoWatt(SupCoolobject(i).pcurve.data2(k), SupCoolobject(i).pcurve.heatu)
                                                If (watt >= max_watts) Then
                                                    max_watts = watt
                                                End If
                                            Next
                                            max_watts = max_watts / 3517
                                            halon_sup_cool = Math.Round(halon_sup_cool + ((dens * 16.019) / 1.225) * max_watts, 3)
                                        End If
                                        If (Me.SupCoolobject(i).pcurve.method = 1) Then
                                            For k As Integer = 0 To SupCoolobject(i).pcurve.num - 1
                                                stemp_var1 = Math.Abs(returntoFahDiff(returntokelvinAbsolute(SupCoolobject(i).pcurve.data2(k), SupCoolobject(i).pcurve.tempu) - returntokelvinAbsolute(SupCoolobject(i).pcurve.data1(k), SupCoolobject(i).pcurve.retu)))
                                                If (stemp_var1 >= max_heat_rejec) Then
                                                    max_heat_rejec = stemp_var1
                                                End If
                                            Next
                                            Dim krate As Double
                                            If Me.SupCoolobject(i).inds = True Then
                                                krate = returntoCFM(SupCoolobject(i).flowRate(j), SupCoolobject(i).flowRateUnit(j)) * 60 * 0.24
                                            Else
                                                krate = returntoCFM(SupCoolobject(i).flowRate(0), SupCoolobject(i).flowRateUnit(0)) * 60 * 0.24
                                            End If
                                            krate = krate * dens * max_heat_rejec / 12001.0591
                                            halon_sup_cool = halon_sup_cool + krate
                                        End If
                                        If (Me.SupCoolobject(i).pcurve.method = 2) Then
                                            For k As Integer = 0 To SupCoolobject(i).pcurve.num - 1
                                                stemp_var1 = returntoFahDiff(returntoKelvin(SupCoolobject(i).pcurve.data2(k), SupCoolobject(i).pcurve.dropu))
                                                If (stemp_var1 >= max_heat_rejec) Then
                                                    max_heat_rejec = stemp_var1
                                                End If
                                            Next
                                            Dim krate As Double
                                            If Me.SupCoolobject(i).inds = True Then
                                                krate = returntoCFM(SupCoolobject(i).flowRate(j), SupCoolobject(i).flowRateUnit(j)) * 60 * 0.24
                                            Else
                                                krate = returntoCFM(SupCoolobject(i).flowRate(0), SupCoolobject(i).flowRateUnit(0)) * 60 * 0.24
                                            End If
                                            krate = krate * dens * max_heat_rejec / 12001.0591
                                            halon_sup_cool = halon_sup_cool + krate
                                        End If
                                    Else
                                        halon_sup_cool = halon_sup_cool + 0
                                    End If
                                Else
                                    halon_sup_cool = halon_sup_cool + 0
                                End If
                            Else
                                If (SupCoolobject(i).fanstatus(0) = True) Then
                                    If (SupCoolobject(i).coilstatus(0) = True) Then
                                        If (Me.SupCoolobject(i).pcurve.method = 0) Then
                                            For k As Integer = 0 To SupCoolobject(i).pcurve.num - 1
                                                Dim watt As Double = returntoWatt(SupCoolobject(i).pcurve.data2(k), SupCoolobject(i).pcurve.heatu)
                                                If (watt >= max_watts) Then
                                                    max_watts = watt
                                                End If
                                            Next
                                            max_watts = max_watts / 3517
                                            halon_sup_cool = Math.Round(halon_sup_cool + ((dens * 16.019) / 1.225) * max_watts, 3)
                                        End If
                                        If (Me.SupCoolobject(i).pcurve.method = 1) Then
                                            For k As Integer = 0 To SupCoolobject(i).pcurve.num - 1
                                                stemp_var1 = Math.Abs(returntoFahDiff(returntokelvinAbsolute(SupCoolobject(i).pcurve.data2(k), SupCoolobject(i).pcurve.tempu) - returntokelvinAbsolute(SupCoolobject(i).pcurve.data1(k), SupCoolobject(i).pcurve.retu)))
                                                If (stemp_var1 >= max_heat_rejec) Then
                                                    max_heat_rejec = stemp_var1
                                                End If
                                            Next
                                            Dim krate As Double
                                            If Me.SupCoolobject(i).inds = True Then
                                                krate = returntoCFM(SupCoolobject(i).flowRate(j), SupCoolobject(i).flowRateUnit(j)) * 60 * 0.24
                                            Else
                                                krate = returntoCFM(SupCoolobject(i).flowRate(0), SupCoolobject(i).flowRateUnit(0)) * 60 * 0.24
                                            End If
                                            krate = krate * dens * max_heat_rejec / 12001.0591
                                            halon_sup_cool = halon_sup_cool + krate
                                        End If
                                        If (Me.SupCoolobject(i).pcurve.method = 2) Then
                                            For k As Integer = 0 To SupCoolobject(i).pcurve.num - 1
                                                stemp_var1 = returntoFahDiff(returntoKelvin(SupCoolobject(i).pcurve.data2(k), SupCoolobject(i).pcurve.dropu))
                                                If (stemp_var1 >= max_heat_rejec) Then
                                                    max_heat_rejec = stemp_var1
                                                End If
                                            Next
                                            Dim krate As Double
                                            If Me.SupCoolobject(i).inds = True Then
                                                krate = returntoCFM(SupCoolobject(i).flowRate(j), SupCoolobject(i).flowRateUnit(j)) * 60 * 0.24
                                            Else
                                                krate = returntoCFM(SupCoolobject(i).flowRate(0), SupCoolobject(i).flowRateUnit(0)) * 60 * 0.24
                                            End If
                                            krate = krate * dens * max_heat_rejec / 12001.0591
                                            halon_sup_cool = halon_sup_cool + krate
                                        End If
                                    Else
                                        halon_sup_cool = halon_sup_cool + 0
                                    End If
                                Else
                                    halon_sup_cool = halon_sup_cool + 0
                                End If
                            End If
                        End If

                        ' Fixed 20 °F difference when the unit has no temperature input.
                        If Me.SupCoolobject(i).coolSpec = 3 Then
                            'individual flag
                            If (SupCoolobject(i).inds = True) Then
                                If (SupCoolobject(i).fanstatus(j) = True) Then
                                    If (SupCoolobject(i).coilstatus(j) = True) Then
                                        Dim ahutemp1 As Double = returntoCFM(SupCoolobject(i).flowRate(j), SupCoolobject(i).flowRateUnit(j)) * 60 * 0.24
                                        stemp_var1 = 20 'Default
                                        ahutemp1 = ahutemp1 * dens * stemp_var1 / 12001.0591
                                        halon_sup_cool = halon_sup_cool + ahutemp1
                                    Else
                                        halon_sup_cool = halon_sup_cool + 0
                                    End If
                                Else
                                    halon_sup_cool = halon_sup_cool + 0
                                End If
                            Else
                                If (SupCoolobject(i).fanstatus(0) = True) Then
                                    If (SupCoolobject(i).coilstatus(0) = True) Then
                                        Dim ahutemp1 As Double = returntoCFM(SupCoolobject(i).flowRate(0), SupCoolobject(i).flowRateUnit(0)) * 60 * 0.24
                                        stemp_var1 = 20 'Default
                                        ahutemp1 = ahutemp1 * dens * stemp_var1 / 12001.0591
                                        halon_sup_cool = halon_sup_cool + ahutemp1
                                    Else
                                        halon_sup_cool = halon_sup_cool + 0
                                    End If
                                Else
                                    halon_sup_cool = halon_sup_cool + 0
                                End If
                            End If
                        End If
                    Next
                End If
            End If
        Next
        ' The XDO totals are stored here and added to the crac and XDV totals in cfm_sup and
        ' cool_crac.
        simple_ahu_sup_count = total_sup_count
        If total_sup_count > 0 Then
            halon_simple_ahu_cfm = halon_sup_cfm
            halon_simple_ahu_cool = halon_sup_cool
        End If

        ' Both the scratch accumulators and the per-entry counter total_rack_count are zeroed
        ' before the rack section.
        total_sup_count = 0
        halon_sup_cfm = 0
        halon_sup_cool = 0
        flag = False
        total_rack_count = 0
        ' Racks report heat load rather than cooling, in kilowatts. halon_sup_cool is reused to
        ' hold that heat.
        For i = 0 To rack_count - 1
            ' RackBuilderFlag 0 takes values from the rack's own arrays. Any other value looks up
            ' rack-builder data by the rack's name.
            If rackObject(i).RackBuilderFlag = 0 Then
                If rackObject(i).flag = True Then
                    'individual flag
                    Dim halon_room_sup_temp As Double
                    total_sup_count = total_sup_count + 1
                    ' num is the number of entries in this rack object. With inds False, every
                    ' entry repeats the values at index 0, so both airflow and heat scale with
                    ' num.
                    For j = 0 To rackObject(i).num - 1
                        total_rack_count = total_rack_count + 1
                        If (rackObject(i).inds = True) Then
                            ' Rack airflow has no status check: every enabled rack entry adds its
                            ' rounded CFM.
                            halon_sup_cfm = halon_sup_cfm + Math.Round(returntoCFM(rackObject(i).flowRate(j), rackObject(i).flowRateUnit(j)), 0)
                        Else
                            halon_sup_cfm = halon_sup_cfm + Math.Round(returntoCFM(rackObject(i).flowRate(0), rackObject(i).flowRateUnit(0)), 0)
                        End If
                        ' thermalCond 0 takes the heat load in watts, divides by 1000 to give kW
                        ' and scales it by density. For example, 5000 W at a factor of 0.9796 adds
                        ' 4.898 kW, and the running total is rounded to two decimals.
                        If (rackObject(i).thermalCond = 0) Then
                            If (rackObject(i).inds = True) Then
                                halon_sup_cool = Math.Round(halon_sup_cool + ((dens * 16.019) / 1.225) * returntoWatt(rackObject(i).heatload(j), rackObject(i).heatloadunit(j)) / 1000, 2)
                            Else
                                halon_sup_cool = Math.Round(halon_sup_cool + ((dens * 16.019) / 1.225) * returntoWatt(rackObject(i).heatload(0), rackObject(i).heatloadunit(0)) / 1000, 2)
                            End If
                        Else
                            ' Any other thermalCond derives heat from airflow and temperature
                            ' rise: CFM × 60 × 0.24 × ΔT(°F) gives BTU/h per lb/ft³ of air
                            ' density.
                            If (rackObject(i).inds = True) Then
                                stemp_var1 = returntoFahDiff(returntoKelvin(rackObject(i).tempRise(j), rackObject(i).tempRiseunit(j)))
                                halon_room_sup_temp = returntoCFM(rackObject(i).flowRate(j), rackObject(i).flowRateUnit(j)) * 60 * 0.24 * stemp_var1
                            Else
                                stemp_var1 = returntoFahDiff(returntoKelvin(rackObject(i).tempRise(0), rackObject(i).tempRiseunit(0)))
                                halon_room_sup_temp = returntoCFM(rackObject(i).flowRate(0), rackObject(i).flowRateUnit(0)) * 60 * 0.24 * stemp_var1
                            End If
                            ' Multiplying by dens gives BTU/h, and 3412.3 BTU/h per kW converts to
                            ' kW. For example, 800 CFM with a 20 °F rise gives 230400; × 0.07491 ≈
                            ' 17259; ÷ 3412.3 ≈ 5.06 kW.
                            halon_room_sup_temp = halon_room_sup_temp * dens / 3412.3
                            halon_sup_cool = Math.Round(halon_sup_cool + halon_room_sup_temp, 2)
                        End If
                    Next
                End If
            Else
                ' Rack-builder racks are read from the structure returned by FindRackForModelFile,
                ' not from the rack's own arrays.
                If rackObject(i).flag = True Then
                    Dim halon_du_curve As Double
                    'individual flag
                    total_sup_count = total_sup_count + 1
                    For j = 0 To rackObject(i).num - 1
                        total_rack_count = total_rack_count + 1
                        Dim arrObjRackServerInfoVO1 As Object()
                        ' The lookup is repeated for every entry j. When it returns Nothing, this
                        ' entry adds no airflow or heat, but total_sup_count and total_rack_count
                        ' have already been incremented.
                        arrObjRackServerInfoVO1 = FindRackForModelFile(rackObject(i).name)
                        If Not arrObjRackServerInfoVO1 Is Nothing Then
                            Dim objRackBuilderVO As New RackBuilderVO
                            Dim arrServerInfo As New ArrayList
                            ' Element j of the returned array belongs to entry j, so the array
                            ' needs at least rackObject(i).num elements. A Nothing element leaves
                            ' arrServerInfo as the new empty list, which sends control to the
                            ' Count = 0 branch, where the Nothing check prevents any property
                            ' access.
                            objRackBuilderVO = arrObjRackServerInfoVO1(j)
                            If Not objRackBuilderVO Is Nothing Then
                                arrServerInfo = objRackBuilderVO.ArrServerInfo
                            End If
                            ' With no servers listed, the rack-level values are used, but only
                            ' when IndividualFlag is 1. Any other flag makes the entry contribute
                            ' nothing.
                            If arrServerInfo.Count = 0 Then
                                If Not objRackBuilderVO Is Nothing AndAlso objRackBuilderVO.IndividualFlag = 1 Then
                                    halon_sup_cfm = halon_sup_cfm + Math.Round(returntoCFM(objRackBuilderVO.FlowRate, objRackBuilderVO.FlowRateUnit), 0)
                                    If (rackObject(i).thermalCond = 0) Then
                                        halon_sup_cool = Math.Round(halon_sup_cool + ((dens * 16.019) / 1.225) * returntoWatt(objRackBuilderVO.HeatLoad, objRackBuilderVO.HeatLoadUnit) / 1000, 2)
                                    Else
                                        stemp_var1 = returntoFahDiff(returntoKelvin(objRackBuilderVO.TempRise, objRackBuilderVO.TempRiseUnit))
                                        halon_du_curve = returntoCFM(objRackBuilderVO.FlowRate, objRackBuilderVO.FlowRateUnit) * 60 * 0.24 * stemp_var1
                                        halon_du_curve = halon_du_curve * dens / 3412.3
                                        halon_sup_cool = Math.Round(halon_sup_cool + halon_du_curve, 2)
                                    End If
                                End If
                            Else
                                ' When servers are listed, each server adds its own rounded CFM
                                ' and heat. The rack-level FlowRate and HeatLoad are not used in
                                ' this case.
                                Dim recount As Object
                                recount = 0
                                For recount1 As Integer = 0 To (arrServerInfo.Count - 1)
                                    Dim objserverVO As New ServerVO
                                    objserverVO = arrServerInfo(recount1)
                                    halon_sup_cfm = halon_sup_cfm + Math.Round(returntoCFM(objserverVO.FlowRate, objserverVO.FlowRateUnit), 0)
                                    ' thermalCond comes from the rack object, not the server, so
                                    ' every server in the rack uses the same method: load in
                                    ' watts, or flow with temperature rise.
                                    If (rackObject(i).thermalCond = 0) Then
                                        halon_sup_cool = Math.Round(halon_sup_cool + ((dens * 16.019) / 1.225) * returntoWatt(objserverVO.HeatLoad, objserverVO.HeatLoadUnit) / 1000, 2)
                                    Else
                                        stemp_var1 = returntoFahDiff(returntoKelvin(objserverVO.TempRise, objserverVO.TempRiseUnit))
                                        halon_du_curve = returntoCFM(objserverVO.FlowRate, objserverVO.FlowRateUnit) * 60 * 0.24 * stemp_var1
                                        halon_du_curve = halon_du_curve * dens / 3412.3
                                        halon_sup_cool = Math.Round(halon_sup_cool + halon_du_curve, 2)
                                    End If

                                Next
                            End If
                        End If

                    Next
                End If
            End If
        Next
        ' The rack totals are stored here. halon_rack_heat is in kW and goes into heat_total and,
        ' with the block airflow, halon_rack_cfm goes into cfm_rack.
        rack_sup_count = total_sup_count
        If total_sup_count > 0 Then
            halon_rack_cfm = halon_sup_cfm
            halon_rack_heat = halon_sup_cool
        End If
        ' j and total_rack_count are cleared too, because the tile section reuses them.
        total_sup_count = 0
        halon_sup_cfm = 0
        halon_sup_cool = 0
        flag = False
        j = 0
        total_rack_count = 0

        ' Enabled tiles add no airflow or heat. Each tile adds its num to total_rack_count, which
        ' is then stored in total_rack_supcount.
        For i = 0 To tile_count - 1
            If tileobject(i).flag = True Then
                total_sup_count = total_sup_count + 1
                For j = 0 To tileobject(i).num - 1
                    total_rack_count = total_rack_count + 1
                Next
            End If
        Next
        total_rack_supcount = total_rack_count
        total_sup_count = 0
        halon_sup_cfm = 0
        halon_sup_cool = 0
        flag = False
        j = 0
        total_rack_count = 0

        ' Only enabled blocks with loc 3 contribute heat and airflow. Blocks with any other loc
        ' are left out of every total.
        For i = 0 To block_count - 1
            If blockObject(i).flag = True Then
                If blockObject(i).loc = 3 Then
                    total_sup_count = total_sup_count + 1
                    ' Block heat in watts is divided by 1000 and scaled by density to give kW.
                    ' Unlike the other sections, the running total is not rounded here.
                    halon_sup_cool = halon_sup_cool + ((dens * 16.019) / 1.225) * returntoWatt(blockObject(i).heat, blockObject(i).heatUnit) / 1000
                    ' Block airflow is converted to SI and then to unit index 0 through
                    ' returnFlowUsingUnit, without rounding. It goes into total_rack_cfm, not into
                    ' the supply totals.
                    total_rack_cfm = total_rack_cfm + returnFlowUsingUnit(returnFlowtoSi(blockObject(i).flow, blockObject(i).flowUnit), 0)
                End If
            End If
        Next

        block_sup_count = total_sup_count

        ' When no block qualifies, halon_block_heat stays 0. halon_sup_cool would also be 0 in
        ' that case, because only the loop adds to it.
        If total_sup_count > 0 Then
            halon_block_heat = halon_sup_cool
        End If
        ' Supply airflow is the sum of the crac, XDV and XDO sections. Rack and block airflow are
        ' kept apart in cfm_rack.
        halon_total_sup_cfm = halon_crac_cfm + halon_ahu_cfm + halon_simple_ahu_cfm
        halon_total_heat = halon_block_heat + halon_rack_heat
        ' / and * have the same precedence and are evaluated left to right, so this divides the
        ' heat by RoomLength and then multiplies by RoomWidth. For example, 20 / 10 * 5 = 10. A
        ' RoomLength of 0 gives Infinity, or NaN when the heat is also 0, rather than an
        ' exception.
        halon_room_area = halon_total_heat / objRoom.RoomLength * objRoom.RoomWidth
        ' The area figure is multiplied by 1000 and rounded to two decimals. It feeds none of the
        ' four result fields set below.
        halon_room_area = Math.Round(halon_room_area * 1000, 2)
        ' cfm_sup, cfm_rack, cool_crac and heat_total are form fields, and each is overwritten on
        ' every call.
        cfm_sup = halon_crac_cfm + halon_ahu_cfm + halon_simple_ahu_cfm
        cfm_rack = halon_rack_cfm + total_rack_cfm
        ' The three cooling totals are in tons, and 3.517 converts tons to kW. For example, 10
        ' tons of crac plus 4 tons of XDV gives 14 × 3.517 = 49.238, stored as 49.24.
        cool_crac = Math.Round(((halon_crac_cool * 3.517) + (halon_ahu_cool * 3.517) + (halon_simple_ahu_cool * 3.517)), 2)
        ' Rack and block heat are both already in kW, so heat_total can be compared directly with
        ' cool_crac.
        heat_total = halon_rack_heat + halon_block_heat
    End Sub
#End Region
End Class
