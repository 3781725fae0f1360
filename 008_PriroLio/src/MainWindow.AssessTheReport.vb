' Totals the airflow, cooling and heat figures of the current room model in
' MainWindow.assessthereport and stores four results in form fields. It first derives one air
' density from the form's density settings. It then walks the CRAC units, the XDV super-cool
' units, the XDO super-cool units, the racks, the tiles and the blocks, in that order. Every
' section reuses the same running sums cfm_sup_crac, cool_crac1 and count, which are zeroed before
' the next section starts, so a section can only be moved together with its reset. At the end the
' section totals are combined into cfm_sup, cfm_rack, cool_crac and heat_total, while
' objTileLeakage only stores an object for other code.
Imports Welvoro.CoolSim
Imports Welvoro.RsfLib
Imports System.Runtime.Serialization.Formatters.Soap
Imports System.Runtime.Serialization.Formatters.Binary
Imports PriroLio.DTC

Partial Public Class MainWindow
    Inherits Form
    ''' <summary>
    ''' Backing field of the objTileLeakage property; assessthereport neither reads nor writes it.
    ''' </summary>
    Private m_objTileLeakage As TileLekageVO
    ''' <summary>
    ''' Supply airflow of the CRAC, XDV and XDO units from the last assessthereport call. Every call
    ''' overwrites it, and it becomes 0 when none of those units is active because the section sums
    ''' start at 0 on each call.
    ''' </summary>
    Private cfm_sup As Double
    ''' <summary>
    ''' Rack airflow plus the block flow summed in the block section, from the last assessthereport
    ''' call.
    ''' </summary>
    Private cfm_rack As Double
    ''' <summary>
    ''' Combined cooling of CRAC and super-cool units from the last assessthereport call, rescaled
    ''' at the end of that method by a factor of 3.517.
    ''' </summary>
    Private cool_crac As Double
    ''' <summary>
    ''' Rack heat plus heat of blocks with loc 3, from the last assessthereport call; both parts are
    ''' in the same watts-over-1000 scale.
    ''' </summary>
    Private heat_total As Double

    ''' <summary>
    ''' Recomputes cfm_sup, cfm_rack, cool_crac and heat_total from the form's equipment arrays,
    ''' room size and density settings. All sums are plain locals that start at 0 on entry, so
    ''' results never carry over from an earlier call.
    ''' </summary>
    Public Sub assessthereport(ByVal id As Integer)
        Dim suppdensity As Double
        ' When density.method is True the entered density and its unit are used directly;
        ' otherwise a density is derived from density.height after returntoKm converts it with
        ' hghunit.
        If density.method = True Then
            suppdensity = returnDenusingUnit(density.density, density.denunit)
        Else
            suppdensity = returnTheDensity(returntoKm(density.height, density.hghunit))
        End If
        ' Rounding to 3 places happens before the division, so every formula below sees the
        ' rounded value. For example, a raw 1.2254 becomes 1.225, and 1.225 / 16.019 ≈ 0.07647.
        suppdensity = Math.Round(suppdensity, 3)
        suppdensity = suppdensity / 16.019
        ' check and Heat_crac1 are scratch values shared by several sections; each use assigns
        ' them before it reads them, so no value leaks from one unit to the next.
        Dim cfm_sup_crac, cool_crac1, Heat_crac1, check As Double
        Dim cfm_sup_supcool_cw, cfm_sup_supcool_dx, cool_supcool_cw, cool_supcool_dx, Heat_supcool_cw, Heat_supcool_dx, check1, check2 As Double
        Dim count, count1, tile_count1, rack_count1, block_count1, loca As Integer
        Dim cfm_sup_rack, heat_rack, CFm_bypass As Double
        Dim cfm_crac_total, cool_crac_total, heat_block As Double
        Dim count1_rack As Integer
        Dim checkIntFun As Integer
        Dim j As Integer
        ' These sums serve the CRAC section first; the later sections reuse the same variables
        ' after explicit resets.
        cfm_sup_crac = 0.0
        cool_crac1 = 0.0
        Heat_crac1 = 0.0
        count = 0


        '---------------------------------
        'CRAC

        For checkIntFun = 0 To crack_count - 1
            ' A unit contributes only when flag is True and CrackStatus is 0. count records how
            ' many units do, and only that count decides below whether the section totals are
            ' kept.
            If crackObject(checkIntFun).flag = True Then
                If (crackObject(checkIntFun).CrackStatus = 0) Then
                    count = count + 1
                    ' Airflow is added for every counted unit whether or not its coil is on, and
                    ' each unit's CFM is rounded to a whole number before it is added.
                    cfm_sup_crac = cfm_sup_crac + Math.Round(returntoCFM(crackObject(checkIntFun).airFlow, crackObject(checkIntFun).airFlowUnit), 0).ToString()
                    ' ccSpec selects how cooling is found: 0 from a stated heat rejection, 1 from
                    ' airflow and a stated temperature drop, 2 from a performance curve, and 3
                    ' from airflow with a fixed difference of 20. Any coil that is off adds
                    ' nothing.
                    If crackObject(checkIntFun).ccSpec = 0 Then
                        If crackObject(checkIntFun).coilstat = True Then
                            ' Multiplying by 16.019 undoes the earlier division, so the factor is
                            ' the rounded density over 1.225. At a density of 1.225 the factor is
                            ' 1, and a heat rejection of 35170 W adds exactly 10.
                            cool_crac1 += (suppdensity * 16.019 / 1.225) * (returntoWatt(crackObject(checkIntFun).heatRejec, crackObject(checkIntFun).heatRejecUnit)) / 3517
                        Else
                            cool_crac1 += 0
                        End If
                    End If
                    If crackObject(checkIntFun).ccSpec = 1 Then
                        If crackObject(checkIntFun).coilstat = True Then
                            Dim coolcapelec As Double
                            ' The result is airflow × 60 × 0.24 × density × temperature difference
                            ' / 12001.0591. For example, 10000 CFM at density 0.07647 with a drop
                            ' of 20 gives 144000 × 0.07647 × 20 / 12001.0591 ≈ 18.351.
                            coolcapelec = returntoCFM(crackObject(checkIntFun).airFlow, crackObject(checkIntFun).airFlowUnit) * 60 * 0.24
                            Heat_crac1 = returntoFahDiff(returntoKelvin(crackObject(checkIntFun).tempDrop, crackObject(checkIntFun).tempDropUnit))
                            ' Each unit's own contribution is rounded to 3 places before it joins
                            ' the total; ccSpec 3 below adds its value unrounded.
                            coolcapelec = Math.Round((coolcapelec * suppdensity * Heat_crac1) / 12001.0591, 3)
                            cool_crac1 += coolcapelec
                        Else
                            cool_crac1 += 0

                        End If
                    End If
                    If crackObject(checkIntFun).ccSpec = 2 Then
                        Dim chAir, chWat, cool_crac_coil, chermax As Double
                        ' Both maxima are seeded with -20 and reset for every unit. If the curve
                        ' has no points (num = 0), the loops do not run and the seed itself
                        ' becomes the maximum: method 0 then adds -20/3517 scaled by density, and
                        ' methods 1 and 2 use -20 as the temperature difference.
                        chAir = -20
                        chermax = -20
                        If crackObject(checkIntFun).coilstat = True Then
                            ' Method 0 reads data2 as heat values in unit heatu and takes the
                            ' largest as the unit's capacity; the running total is then rounded to
                            ' 3 places, which also rounds everything added before it.
                            If crackObject(checkIntFun).pCurve.method = 0 Then
                                For k As Integer = 0 To crackObject(checkIntFun).pCurve.num - 1
                                    chWat = returntoWatt(crackObject(checkIntFun).pCurve.data2(k), crackObject(checkIntFun).pCurve.heatu)
                                    If (chWat >= chermax) Then
                                        chermax = chWat
                                    End If
                                Next
                                chermax = chermax / 3517
                                cool_crac1 = Math.Round(cool_crac1 + (suppdensity * 16.019 / 1.225) * chermax, 3)
                            End If
                            ' Method 1 turns each curve point into the absolute difference between
                            ' data2, read in tempu, and data1, read in retu. The largest
                            ' difference then enters the airflow formula; for example, points
                            ' whose differences convert to 20 and 22 use 22.
                            If crackObject(checkIntFun).pCurve.method = 1 Then
                                For k As Integer = 0 To crackObject(checkIntFun).pCurve.num - 1
                                    ' Both readings go through the absolute-temperature conversion
                                    ' before they are subtracted, so each column's own unit offset
                                    ' cancels correctly. Abs makes the result independent of which
                                    ' column holds the warmer value.
                                    Heat_crac1 = Math.Abs(returntoFahDiff(returntokelvinAbsolute(crackObject(checkIntFun).pCurve.data2(k), crackObject(checkIntFun).pCurve.tempu) - returntokelvinAbsolute(crackObject(checkIntFun).pCurve.data1(k), crackObject(checkIntFun).pCurve.retu)))
                                    If (Heat_crac1 >= chAir) Then
                                        chAir = Heat_crac1
                                    End If
                                Next
                                ' The airflow is the unit's own airFlow, not a value from the
                                ' curve, so only the temperature side comes from pCurve in this
                                ' method.
                                chWat = returntoCFM(crackObject(checkIntFun).airFlow, crackObject(checkIntFun).airFlowUnit) * 60 * 0.24
                                chWat = chWat * suppdensity * chAir / 12001.0591
                                cool_crac1 += chWat
                            End If
                            ' Method 2 reads data2 directly as temperature drops in unit dropu and
                            ' keeps the largest; the airflow formula is the same as in method 1.
                            If crackObject(checkIntFun).pCurve.method = 2 Then
                                For k As Integer = 0 To crackObject(checkIntFun).pCurve.num - 1
                                    Heat_crac1 = returntoFahDiff(returntoKelvin(crackObject(checkIntFun).pCurve.data2(k), crackObject(checkIntFun).pCurve.dropu))
                                    If (Heat_crac1 >= chAir) Then
                                        chAir = Heat_crac1
                                    End If
                                Next
                                chWat = returntoCFM(crackObject(checkIntFun).airFlow, crackObject(checkIntFun).airFlowUnit) * 60 * 0.24
                                chWat = chWat * suppdensity * chAir / 12001.0591

                                cool_crac1 = cool_crac1 + chWat

                            End If
                        Else
                            cool_crac1 += 0

                        End If
                    End If
                    ' The fixed difference of 20 takes the place of an entered drop. For example,
                    ' 5000 CFM at density 0.07647 adds 72000 × 0.07647 × 20 / 12001.0591 ≈ 9.18,
                    ' without rounding.
                    If crackObject(checkIntFun).ccSpec = 3 Then
                        If crackObject(checkIntFun).coilstat = True Then

                            Dim coolimpelec As Double
                            coolimpelec = returntoCFM(crackObject(checkIntFun).airFlow, crackObject(checkIntFun).airFlowUnit) * 60 * 0.24
                            Heat_crac1 = 20
                            coolimpelec = (coolimpelec * suppdensity * Heat_crac1) / 12001.0591
                            cool_crac1 += coolimpelec
                        Else
                            cool_crac1 += 0
                        End If

                    End If


                End If
            End If
        Next checkIntFun
        count1 = count
        ' With no qualifying CRAC, cfm_crac_total and cool_crac_total keep their starting value of
        ' 0, and the final sums rely on that.
        If count > 0 Then
            cfm_crac_total = cfm_sup_crac
            cool_crac_total = cool_crac1
        End If
        ' Clears the shared sums and the form-level flag so the XDV pass starts from zero.
        count = 0
        cfm_sup_crac = 0.0
        cool_crac1 = 0.0
        flag = False
        '-------------------------------
        'Super Cool CW 
        count1 = 0
        ' The super-cool array is scanned twice: this pass keeps only make XDV and the next keeps
        ' only XDO. Each object therefore lands in at most one of the two totals.
        For checkIntFun = 0 To SupCool_count - 1
            If SupCoolobject(checkIntFun).flag = True Then
                If SupCoolobject(checkIntFun).make = SupCoolList.XDV Then
                    Dim cwFlag As Boolean
                    cwFlag = True
                    count = count + 1

                    ' num is the number of modules in the object. When inds is False, every module
                    ' reuses the entries at index 0; for example, num = 3 with a flowRate(0) that
                    ' converts to 500 CFM and fan 0 on adds 1500.
                    For j = 0 To SupCoolobject(checkIntFun).num - 1
                        count1 = count1 + 1
                        If SupCoolobject(checkIntFun).inds = True Then
                            ' A module whose fan is off adds no airflow, and in every coolSpec
                            ' below it adds no cooling either, even if its coil flag is set.
                            If SupCoolobject(checkIntFun).fanstatus(j) = True Then
                                cfm_sup_crac = cfm_sup_crac + Math.Round(returntoCFM(SupCoolobject(checkIntFun).flowRate(j), SupCoolobject(checkIntFun).flowRateUnit(j)), 0)
                            Else
                                cfm_sup_crac = cfm_sup_crac + 0
                            End If
                        Else
                            If SupCoolobject(checkIntFun).fanstatus(0) = True Then
                                cfm_sup_crac = cfm_sup_crac + Math.Round(returntoCFM(SupCoolobject(checkIntFun).flowRate(0), SupCoolobject(checkIntFun).flowRateUnit(0)), 0)
                            Else
                                cfm_sup_crac = cfm_sup_crac + 0
                            End If
                        End If


                        ' coolSpec 0 uses the stated capacity coolCap with the same density factor
                        ' and 3517 divisor as CRAC ccSpec 0. Unlike the CRAC section, the running
                        ' total is rounded to 2 places after every module.
                        If SupCoolobject(checkIntFun).coolSpec = 0 Then
                            If SupCoolobject(checkIntFun).inds = True Then
                                If SupCoolobject(checkIntFun).fanstatus(j) = True Then
                                    If SupCoolobject(checkIntFun).coilstatus(j) = True Then
                                        cool_crac1 = Math.Round(cool_crac1 + ((suppdensity * 16.019 / 1.225) * (returntoWatt(SupCoolobject(checkIntFun).coolCap(j), SupCoolobject(checkIntFun).coolCapUnit(j))) / 3517), 2)
                                    Else
                                        cool_crac1 = Math.Round(cool_crac1 + 0, 2)
                                    End If
                                Else
                                    cool_crac1 += 0
                                End If
                            Else
                                ' Without individual settings, fan 0 and coil 0 decide for every
                                ' module, so one switch turns all of the object's modules on or
                                ' off together.
                                If SupCoolobject(checkIntFun).fanstatus(0) = True Then
                                    If SupCoolobject(checkIntFun).coilstatus(0) = True Then
                                        cool_crac1 = Math.Round(cool_crac1 + ((suppdensity * 16.019 / 1.225) * (returntoWatt(SupCoolobject(checkIntFun).coolCap(0), SupCoolobject(checkIntFun).coolCapUnit(0))) / 3517), 2)
                                    Else
                                        cool_crac1 += 0
                                    End If
                                Else
                                    cool_crac1 += 0
                                End If
                            End If

                        End If
                        ' coolSpec 1 mirrors CRAC ccSpec 1. It takes this module's own flow and
                        ' tempDrop when inds is True, and module 0's values otherwise, and rounds
                        ' each module's value to 3 places.
                        If SupCoolobject(checkIntFun).coolSpec = 1 Then
                            If SupCoolobject(checkIntFun).inds = True Then
                                If SupCoolobject(checkIntFun).fanstatus(j) = True Then
                                    If SupCoolobject(checkIntFun).coilstatus(j) = True Then
                                        Dim coolcapelec As Double
                                        coolcapelec = returntoCFM(SupCoolobject(checkIntFun).flowRate(j), SupCoolobject(checkIntFun).flowRateUnit(j)) * 60 * 0.24
                                        Heat_crac1 = returntoFahDiff(returntoKelvin(SupCoolobject(checkIntFun).tempDrop(j), SupCoolobject(checkIntFun).tempDropUnit(j)))
                                        coolcapelec = Math.Round((coolcapelec * suppdensity * Heat_crac1) / 12001.0591, 3)
                                        cool_crac1 += coolcapelec
                                    Else
                                        cool_crac1 += 0

                                    End If

                                Else
                                    cool_crac1 += 0
                                End If
                            Else
                                If SupCoolobject(checkIntFun).fanstatus(0) = True Then
                                    If SupCoolobject(checkIntFun).coilstatus(0) = True Then
                                        Dim coolcapelec As Double
                                        coolcapelec = returntoCFM(SupCoolobject(checkIntFun).flowRate(0), SupCoolobject(checkIntFun).flowRateUnit(0)) * 60 * 0.24
                                        Heat_crac1 = returntoFahDiff(returntoKelvin(SupCoolobject(checkIntFun).tempDrop(0), SupCoolobject(checkIntFun).tempDropUnit(0)))
                                        coolcapelec = Math.Round((coolcapelec * suppdensity * Heat_crac1) / 12001.0591, 3)
                                        cool_crac1 += coolcapelec
                                    Else
                                        cool_crac1 += 0

                                    End If

                                Else
                                    cool_crac1 += 0
                                End If
                            End If

                        End If

                        ' The curve pcurve belongs to the object, not to the module, so every
                        ' module gets the same curve maximum; only the airflow factor in methods 1
                        ' and 2 can differ between modules.
                        If SupCoolobject(checkIntFun).coolSpec = 2 Then
                            Dim chAir, chWat, cool_crac_coil, chermax As Double
                            ' The seeds are set again for every module, so a maximum found for one
                            ' module never carries into the next.
                            chAir = -20
                            chermax = -20
                            If SupCoolobject(checkIntFun).inds = True Then
                                If SupCoolobject(checkIntFun).fanstatus(j) = True Then
                                    If SupCoolobject(checkIntFun).coilstatus(j) = True Then
                                        If SupCoolobject(checkIntFun).pcurve.method = 0 Then
                                            For k As Integer = 0 To SupCoolobject(checkIntFun).pcurve.num - 1
                                                chWat = returntoWatt(SupCoolobject(checkIntFun).pcurve.data2(k), SupCoolobject(checkIntFun).pcurve.heatu)
                                                If (chWat >= chermax) Then
                                                    chermax = chWat
                                                End If
                                            Next
                                            chermax = chermax / 3517
                                            ' As in the CRAC curve method 0, the whole running
                                            ' total is rounded to 3 places at this step, even
                                            ' though the rest of coolSpec 0 rounds to 2.
                                            cool_crac1 = Math.Round(cool_crac1 + (suppdensity * 16.019 / 1.225) * chermax, 3)
                                        End If
                                        If SupCoolobject(checkIntFun).pcurve.method = 1 Then
                                            For k As Integer = 0 To SupCoolobject(checkIntFun).pcurve.num - 1
                                                Heat_crac1 = Math.Abs(returntoFahDiff(returntokelvinAbsolute(SupCoolobject(checkIntFun).pcurve.data2(k), SupCoolobject(checkIntFun).pcurve.tempu) - returntokelvinAbsolute(SupCoolobject(checkIntFun).pcurve.data1(k), SupCoolobject(checkIntFun).pcurve.retu)))
                                                If (Heat_crac1 >= chAir) Then
                                                    chAir = Heat_crac1
                                                End If
                                            Next
                                            ' This code runs only inside the inds True branch, so
                                            ' the j-indexed flow is always the one taken here.
                                            If SupCoolobject(checkIntFun).inds = True Then
                                                chWat = returntoCFM(SupCoolobject(checkIntFun).flowRate(j), SupCoolobject(checkIntFun).flowRateUnit(j)) * 60 * 0.24
                                            Else
                                                chWat = returntoCFM(SupCoolobject(checkIntFun).flowRate(0), SupCoolobject(checkIntFun).flowRateUnit(0)) * 60 * 0.24
                                            End If
                                            chWat = chWat * suppdensity * chAir / 12001.0591
                                            cool_crac1 += chWat
                                        End If
                                        If SupCoolobject(checkIntFun).pcurve.method = 2 Then
                                            For k As Integer = 0 To SupCoolobject(checkIntFun).pcurve.num - 1
                                                Heat_crac1 = returntoFahDiff(returntoKelvin(SupCoolobject(checkIntFun).pcurve.data2(k), SupCoolobject(checkIntFun).pcurve.dropu))
                                                If (Heat_crac1 >= chAir) Then
                                                    chAir = Heat_crac1
                                                End If
                                            Next
                                            If SupCoolobject(checkIntFun).inds = True Then
                                                chWat = returntoCFM(SupCoolobject(checkIntFun).flowRate(j), SupCoolobject(checkIntFun).flowRateUnit(j)) * 60 * 0.24
                                            Else
                                                chWat = returntoCFM(SupCoolobject(checkIntFun).flowRate(0), SupCoolobject(checkIntFun).flowRateUnit(0)) * 60 * 0.24
                                            End If
                                            chWat = chWat * suppdensity * chAir / 12001.0591
                                            cool_crac1 += chWat
                                        End If
                                    Else
                                        cool_crac1 += 0

                                    End If
                                Else
                                    cool_crac1 += 0
                                End If
                            Else
                                ' From here on inds is False, so fan, coil and flow all come from
                                ' index 0, while the curve is read the same way as above.
                                If SupCoolobject(checkIntFun).fanstatus(0) = True Then
                                    If SupCoolobject(checkIntFun).coilstatus(0) = True Then
                                        If SupCoolobject(checkIntFun).pcurve.method = 0 Then
                                            For k As Integer = 0 To SupCoolobject(checkIntFun).pcurve.num - 1
                                                chWat = returntoWatt(SupCoolobject(checkIntFun).pcurve.data2(k), SupCoolobject(checkIntFun).pcurve.heatu)
                                                If (chWat >= chermax) Then
                                                    chermax = chWat
                                                End If
                                            Next
                                            chermax = chermax / 3517
                                            cool_crac1 = Math.Round(cool_crac1 + (suppdensity * 16.019 / 1.225) * chermax, 3)
                                        End If
                                        If SupCoolobject(checkIntFun).pcurve.method = 1 Then
                                            For k As Integer = 0 To SupCoolobject(checkIntFun).pcurve.num - 1
                                                Heat_crac1 = Math.Abs(returntoFahDiff(returntokelvinAbsolute(SupCoolobject(checkIntFun).pcurve.data2(k), SupCoolobject(checkIntFun).pcurve.tempu) - returntokelvinAbsolute(SupCoolobject(checkIntFun).pcurve.data1(k), SupCoolobject(checkIntFun).pcurve.retu)))
                                                If (Heat_crac1 >= chAir) Then
                                                    chAir = Heat_crac1
                                                End If
                                            Next
                                            ' inds is False in this branch, so the index-0 flow is
                                            ' always chosen.
                                            If SupCoolobject(checkIntFun).inds = True Then
                                                chWat = returntoCFM(SupCoolobject(checkIntFun).flowRate(j), SupCoolobject(checkIntFun).flowRateUnit(j)) * 60 * 0.24
                                            Else
                                                chWat = returntoCFM(SupCoolobject(checkIntFun).flowRate(0), SupCoolobject(checkIntFun).flowRateUnit(0)) * 60 * 0.24
                                            End If
                                            chWat = chWat * suppdensity * chAir / 12001.0591
                                            cool_crac1 += chWat
                                        End If
                                        If SupCoolobject(checkIntFun).pcurve.method = 2 Then
                                            For k As Integer = 0 To SupCoolobject(checkIntFun).pcurve.num - 1
                                                Heat_crac1 = returntoFahDiff(returntoKelvin(SupCoolobject(checkIntFun).pcurve.data2(k), SupCoolobject(checkIntFun).pcurve.dropu))
                                                If (Heat_crac1 >= chAir) Then
                                                    chAir = Heat_crac1
                                                End If
                                            Next
                                            If SupCoolobject(checkIntFun).inds = True Then
                                                chWat = returntoCFM(SupCoolobject(checkIntFun).flowRate(j), SupCoolobject(checkIntFun).flowRateUnit(j)) * 60 * 0.24
                                            Else
                                                chWat = returntoCFM(SupCoolobject(checkIntFun).flowRate(0), SupCoolobject(checkIntFun).flowRateUnit(0)) * 60 * 0.24
                                            End If
                                            chWat = chWat * suppdensity * chAir / 12001.0591
                                            cool_crac1 += chWat
                                        End If
                                    Else
                                        cool_crac1 += 0
                                    End If
                                Else
                                    cool_crac1 += 0
                                End If
                            End If

                        End If

                        ' coolSpec 3 applies the fixed difference of 20 per module, with the
                        ' module's flow chosen by inds, and adds the value unrounded.
                        If SupCoolobject(checkIntFun).coolSpec = 3 Then
                            If SupCoolobject(checkIntFun).inds = True Then
                                If SupCoolobject(checkIntFun).fanstatus(j) = True Then
                                    If SupCoolobject(checkIntFun).coilstatus(j) = True Then
                                        Dim coolimpelec As Double
                                        coolimpelec = returntoCFM(SupCoolobject(checkIntFun).flowRate(j), SupCoolobject(checkIntFun).flowRateUnit(j)) * 60 * 0.24
                                        Heat_crac1 = 20
                                        coolimpelec = (coolimpelec * suppdensity * Heat_crac1) / 12001.0591
                                        cool_crac1 += coolimpelec
                                    Else
                                        cool_crac1 += 0
                                    End If

                                Else
                                    cool_crac1 += 0
                                End If
                            Else
                                If SupCoolobject(checkIntFun).fanstatus(0) = True Then
                                    If SupCoolobject(checkIntFun).coilstatus(0) = True Then
                                        Dim coolimpelec As Double
                                        coolimpelec = returntoCFM(SupCoolobject(checkIntFun).flowRate(0), SupCoolobject(checkIntFun).flowRateUnit(0)) * 60 * 0.24
                                        Heat_crac1 = 20
                                        coolimpelec = (coolimpelec * suppdensity * Heat_crac1) / 12001.0591
                                        cool_crac1 += coolimpelec
                                    Else
                                        cool_crac1 += 0
                                    End If
                                Else
                                    cool_crac1 += 0

                                End If
                            End If
                        End If
                    Next
                End If
            End If
        Next checkIntFun
        count1_rack = count
        ' count holds the number of XDV objects, not modules; the airflow and cooling totals are
        ' kept only if at least one was found, and otherwise stay 0.
        If count > 0 Then
            cfm_sup_supcool_cw = cfm_sup_crac
            cool_supcool_cw = cool_crac1
        End If
        count = 0
        cfm_sup_crac = 0.0
        cool_crac1 = 0.0
        ' Clears the shared sums and the flag before the XDO pass.
        flag = False
        '-------------------------------
        'Super Cool DX
        'Compute for DX Super Cool
        count1 = 0
        ' The XDO pass repeats the XDV logic branch for branch, only with make XDO. The two totals
        ' stay computed the same way only as long as both passes remain identical.
        For checkIntFun = 0 To SupCool_count - 1
            If SupCoolobject(checkIntFun).flag = True Then
                If (SupCoolobject(checkIntFun).make = SupCoolList.XDO) Then
                    Dim dxFlag As Boolean
                    dxFlag = True
                    count = count + 1
                    ' Module handling matches the XDV pass: airflow is counted per module only
                    ' while that module's fan (or fan 0) is on.
                    For j = 0 To SupCoolobject(checkIntFun).num - 1
                        count1 = count1 + 1
                        If SupCoolobject(checkIntFun).inds = True Then
                            If SupCoolobject(checkIntFun).fanstatus(j) = True Then
                                cfm_sup_crac = cfm_sup_crac + Math.Round(returntoCFM(SupCoolobject(checkIntFun).flowRate(j), SupCoolobject(checkIntFun).flowRateUnit(j)), 0)
                            Else
                                cfm_sup_crac = cfm_sup_crac + 0
                            End If
                        Else
                            If SupCoolobject(checkIntFun).fanstatus(0) = True Then
                                cfm_sup_crac = cfm_sup_crac + Math.Round(returntoCFM(SupCoolobject(checkIntFun).flowRate(0), SupCoolobject(checkIntFun).flowRateUnit(0)), 0)
                            Else
                                cfm_sup_crac = cfm_sup_crac + 0
                            End If
                        End If

                        ' The running total is again rounded to 2 places per module, so each
                        ' capacity-based module can shift the sum by up to 0.005.
                        If SupCoolobject(checkIntFun).coolSpec = 0 Then
                            If SupCoolobject(checkIntFun).inds = True Then
                                If SupCoolobject(checkIntFun).fanstatus(j) = True Then
                                    If SupCoolobject(checkIntFun).coilstatus(j) = True Then
                                        cool_crac1 = Math.Round(cool_crac1 + ((suppdensity * 16.019 / 1.225) * (returntoWatt(SupCoolobject(checkIntFun).coolCap(j), SupCoolobject(checkIntFun).coolCapUnit(j))) / 3517), 2)
                                    Else
                                        cool_crac1 = Math.Round(cool_crac1 + 0, 2)
                                    End If
                                Else
                                    cool_crac1 += 0
                                End If
                            Else
                                If SupCoolobject(checkIntFun).fanstatus(0) = True Then
                                    If SupCoolobject(checkIntFun).coilstatus(0) = True Then
                                        cool_crac1 = Math.Round(cool_crac1 + ((suppdensity * 16.019 / 1.225) * (returntoWatt(SupCoolobject(checkIntFun).coolCap(0), SupCoolobject(checkIntFun).coolCapUnit(0))) / 3517), 2)
                                    Else
                                        cool_crac1 += 0
                                    End If
                                Else
                                    cool_crac1 += 0

                                End If
                            End If
                        End If

                        ' Airflow-based cooling for XDO modules, using the module's own or module
                        ' 0's tempDrop and flow as inds dictates.
                        If SupCoolobject(checkIntFun).coolSpec = 1 Then
                            If SupCoolobject(checkIntFun).inds = True Then
                                If SupCoolobject(checkIntFun).fanstatus(j) = True Then
                                    If SupCoolobject(checkIntFun).coilstatus(j) = True Then
                                        Dim coolcapelec As Double
                                        coolcapelec = returntoCFM(SupCoolobject(checkIntFun).flowRate(j), SupCoolobject(checkIntFun).flowRateUnit(j)) * 60 * 0.24
                                        Heat_crac1 = returntoFahDiff(returntoKelvin(SupCoolobject(checkIntFun).tempDrop(j), SupCoolobject(checkIntFun).tempDropUnit(j)))
                                        coolcapelec = Math.Round((coolcapelec * suppdensity * Heat_crac1) / 12001.0591, 3)
                                        cool_crac1 += coolcapelec
                                    Else
                                        cool_crac1 += 0

                                    End If

                                Else
                                    cool_crac1 += 0

                                End If

                            Else
                                If SupCoolobject(checkIntFun).fanstatus(0) = True Then
                                    If SupCoolobject(checkIntFun).coilstatus(0) = True Then
                                        Dim coolcapelec As Double
                                        coolcapelec = returntoCFM(SupCoolobject(checkIntFun).flowRate(0), SupCoolobject(checkIntFun).flowRateUnit(0)) * 60 * 0.24
                                        Heat_crac1 = returntoFahDiff(returntoKelvin(SupCoolobject(checkIntFun).tempDrop(0), SupCoolobject(checkIntFun).tempDropUnit(0)))
                                        coolcapelec = Math.Round((coolcapelec * suppdensity * Heat_crac1) / 12001.0591, 3)
                                        cool_crac1 += coolcapelec
                                    Else
                                        cool_crac1 += 0
                                    End If
                                Else
                                    cool_crac1 += 0

                                End If
                            End If
                        End If

                        If SupCoolobject(checkIntFun).coolSpec = 2 Then

                            ' The curve maxima are seeded with -20 anew for each XDO module, with
                            ' the same empty-curve result as in the other passes.
                            Dim chAir, chWat, cool_crac_coil, chermax As Double
                            chAir = -20
                            chermax = -20
                            If SupCoolobject(checkIntFun).inds = True Then
                                If SupCoolobject(checkIntFun).fanstatus(j) = True Then
                                    If SupCoolobject(checkIntFun).coilstatus(j) = True Then
                                        If SupCoolobject(checkIntFun).pcurve.method = 0 Then
                                            For k As Integer = 0 To SupCoolobject(checkIntFun).pcurve.num - 1
                                                chWat = returntoWatt(SupCoolobject(checkIntFun).pcurve.data2(k), SupCoolobject(checkIntFun).pcurve.heatu)
                                                If (chWat >= chermax) Then
                                                    chermax = chWat
                                                End If
                                            Next
                                            chermax = chermax / 3517
                                            cool_crac1 = Math.Round(cool_crac1 + (suppdensity * 16.019 / 1.225) * chermax, 3)
                                        End If
                                        ' The maximum absolute temperature difference over the
                                        ' curve points is scaled by this module's airflow when
                                        ' inds is True, and by module 0's otherwise.
                                        If SupCoolobject(checkIntFun).pcurve.method = 1 Then
                                            For k As Integer = 0 To SupCoolobject(checkIntFun).pcurve.num - 1
                                                Heat_crac1 = Math.Abs(returntoFahDiff(returntokelvinAbsolute(SupCoolobject(checkIntFun).pcurve.data2(k), SupCoolobject(checkIntFun).pcurve.tempu) - returntokelvinAbsolute(SupCoolobject(checkIntFun).pcurve.data1(k), SupCoolobject(checkIntFun).pcurve.retu)))
                                                If (Heat_crac1 >= chAir) Then
                                                    chAir = Heat_crac1
                                                End If
                                            Next
                                            If SupCoolobject(checkIntFun).inds = True Then
                                                chWat = returntoCFM(SupCoolobject(checkIntFun).flowRate(j), SupCoolobject(checkIntFun).flowRateUnit(j)) * 60 * 0.24
                                            Else
                                                chWat = returntoCFM(SupCoolobject(checkIntFun).flowRate(0), SupCoolobject(checkIntFun).flowRateUnit(0)) * 60 * 0.24
                                            End If
                                            chWat = chWat * suppdensity * chAir / 12001.0591
                                            cool_crac1 += chWat
                                        End If
                                        If SupCoolobject(checkIntFun).pcurve.method = 2 Then
                                            For k As Integer = 0 To SupCoolobject(checkIntFun).pcurve.num - 1
                                                Heat_crac1 = returntoFahDiff(returntoKelvin(SupCoolobject(checkIntFun).pcurve.data2(k), SupCoolobject(checkIntFun).pcurve.dropu))
                                                If (Heat_crac1 >= chAir) Then
                                                    chAir = Heat_crac1
                                                End If
                                            Next
                                            If SupCoolobject(checkIntFun).inds = True Then
                                                chWat = returntoCFM(SupCoolobject(checkIntFun).flowRate(j), SupCoolobject(checkIntFun).flowRateUnit(j)) * 60 * 0.24
                                            Else
                                                chWat = returntoCFM(SupCoolobject(checkIntFun).flowRate(0), SupCoolobject(checkIntFun).flowRateUnit(0)) * 60 * 0.24
                                            End If
                                            chWat = chWat * suppdensity * chAir / 12001.0591
                                            cool_crac1 += chWat
                                        End If
                                    Else
                                        cool_crac1 += 0

                                    End If
                                Else
                                    cool_crac1 += 0

                                End If
                            Else
                                ' With shared settings, fan 0 and coil 0 gate every module's
                                ' curve-based cooling.
                                If SupCoolobject(checkIntFun).fanstatus(0) = True Then
                                    If SupCoolobject(checkIntFun).coilstatus(0) = True Then
                                        If SupCoolobject(checkIntFun).pcurve.method = 0 Then
                                            For k As Integer = 0 To SupCoolobject(checkIntFun).pcurve.num - 1
                                                chWat = returntoWatt(SupCoolobject(checkIntFun).pcurve.data2(k), SupCoolobject(checkIntFun).pcurve.heatu)
                                                If (chWat >= chermax) Then
                                                    chermax = chWat
                                                End If
                                            Next
                                            chermax = chermax / 3517
                                            cool_crac1 = Math.Round(cool_crac1 + (suppdensity * 16.019 / 1.225) * chermax, 3)
                                        End If
                                        If SupCoolobject(checkIntFun).pcurve.method = 1 Then
                                            For k As Integer = 0 To SupCoolobject(checkIntFun).pcurve.num - 1
                                                Heat_crac1 = Math.Abs(returntoFahDiff(returntokelvinAbsolute(SupCoolobject(checkIntFun).pcurve.data2(k), SupCoolobject(checkIntFun).pcurve.tempu) - returntokelvinAbsolute(SupCoolobject(checkIntFun).pcurve.data1(k), SupCoolobject(checkIntFun).pcurve.retu)))
                                                If (Heat_crac1 >= chAir) Then
                                                    chAir = Heat_crac1
                                                End If
                                            Next
                                            If SupCoolobject(checkIntFun).inds = True Then
                                                chWat = returntoCFM(SupCoolobject(checkIntFun).flowRate(j), SupCoolobject(checkIntFun).flowRateUnit(j)) * 60 * 0.24
                                            Else
                                                chWat = returntoCFM(SupCoolobject(checkIntFun).flowRate(0), SupCoolobject(checkIntFun).flowRateUnit(0)) * 60 * 0.24
                                            End If
                                            chWat = chWat * suppdensity * chAir / 12001.0591
                                            cool_crac1 += chWat
                                        End If
                                        If SupCoolobject(checkIntFun).pcurve.method = 2 Then
                                            For k As Integer = 0 To SupCoolobject(checkIntFun).pcurve.num - 1
                                                Heat_crac1 = returntoFahDiff(returntoKelvin(SupCoolobject(checkIntFun).pcurve.data2(k), SupCoolobject(checkIntFun).pcurve.dropu))
                                                If (Heat_crac1 >= chAir) Then
                                                    chAir = Heat_crac1
                                                End If
                                            Next
                                            If SupCoolobject(checkIntFun).inds = True Then
                                                chWat = returntoCFM(SupCoolobject(checkIntFun).flowRate(j), SupCoolobject(checkIntFun).flowRateUnit(j)) * 60 * 0.24
                                            Else
                                                chWat = returntoCFM(SupCoolobject(checkIntFun).flowRate(0), SupCoolobject(checkIntFun).flowRateUnit(0)) * 60 * 0.24
                                            End If
                                            chWat = chWat * suppdensity * chAir / 12001.0591
                                            cool_crac1 += chWat
                                        End If
                                    Else
                                        cool_crac1 += 0

                                    End If
                                Else
                                    cool_crac1 += 0
                                End If
                            End If
                        End If
                        ' Fixed difference of 20, as in the other passes, with no rounding of the
                        ' module's value.
                        If SupCoolobject(checkIntFun).coolSpec = 3 Then
                            If SupCoolobject(checkIntFun).inds = True Then
                                If SupCoolobject(checkIntFun).fanstatus(j) = True Then
                                    If SupCoolobject(checkIntFun).coilstatus(j) = True Then
                                        Dim coolimpelec As Double
                                        coolimpelec = returntoCFM(SupCoolobject(checkIntFun).flowRate(j), SupCoolobject(checkIntFun).flowRateUnit(j)) * 60 * 0.24
                                        Heat_crac1 = 20
                                        coolimpelec = (coolimpelec * suppdensity * Heat_crac1) / 12001.0591
                                        cool_crac1 += coolimpelec
                                    Else
                                        cool_crac1 += 0
                                    End If

                                Else
                                    cool_crac1 += 0
                                End If
                            Else
                                If SupCoolobject(checkIntFun).fanstatus(0) = True Then
                                    If SupCoolobject(checkIntFun).coilstatus(0) = True Then
                                        Dim coolimpelec As Double
                                        coolimpelec = returntoCFM(SupCoolobject(checkIntFun).flowRate(0), SupCoolobject(checkIntFun).flowRateUnit(0)) * 60 * 0.24
                                        Heat_crac1 = 20
                                        coolimpelec = (coolimpelec * suppdensity * Heat_crac1) / 12001.0591
                                        cool_crac1 += coolimpelec
                                    Else
                                        cool_crac1 += 0
                                    End If
                                Else
                                    cool_crac1 += 0

                                End If
                            End If
                        End If
                    Next

                End If


            End If
        Next checkIntFun
        Dim count1_rack_dx As Integer


        count1_rack_dx = count
        ' Keeps the XDO totals only if at least one XDO object was active; otherwise
        ' cfm_sup_supcool_dx and cool_supcool_dx stay 0.
        If count > 0 Then
            cfm_sup_supcool_dx = cfm_sup_crac
            cool_supcool_dx = cool_crac1
        End If
        count = 0
        cfm_sup_crac = 0.0
        cool_crac1 = 0.0
        ' Resets before the rack section, which reuses the same sums for airflow and heat.
        flag = False

        '---------------------------
        'Rack
        '---------------------------
        count1_rack = 0
        ' RackBuilderFlag 0 marks a rack described by its own per-module arrays. Any other value
        ' makes the rack's figures come from a model file found by its name.
        For checkIntFun = 0 To rack_count - 1
            If (rackObject(checkIntFun).RackBuilderFlag = 0) Then
                If rackObject(checkIntFun).flag = True Then
                    count = count + 1

                    ' Every module of an active plain rack adds its airflow without condition;
                    ' this section reads no fan or coil switches for racks.
                    For j = 0 To rackObject(checkIntFun).num - 1
                        count1_rack = count1_rack + 1
                        If rackObject(checkIntFun).inds = True Then
                            cfm_sup_crac = cfm_sup_crac + Math.Round(returntoCFM(rackObject(checkIntFun).flowRate(j), rackObject(checkIntFun).flowRateUnit(j)), 0)
                        Else
                            cfm_sup_crac = cfm_sup_crac + Math.Round(returntoCFM(rackObject(checkIntFun).flowRate(0), rackObject(checkIntFun).flowRateUnit(0)), 0)
                        End If
                        ' thermalCond 0 takes heat from the stated heatload, converted to watts,
                        ' divided by 1000 and scaled by the density factor. Any other value
                        ' derives heat from airflow and temperature rise.
                        If rackObject(checkIntFun).thermalCond = 0 Then
                            If rackObject(checkIntFun).inds = True Then
                                cool_crac1 = Math.Round(cool_crac1 + ((suppdensity * 16.019 / 1.225) * (returntoWatt(rackObject(checkIntFun).heatload(j), rackObject(checkIntFun).heatloadunit(j))) / 1000), 2)
                            Else
                                cool_crac1 = Math.Round(cool_crac1 + ((suppdensity * 16.019 / 1.225) * (returntoWatt(rackObject(checkIntFun).heatload(0), rackObject(checkIntFun).heatloadunit(0))) / 1000), 2)
                            End If
                        Else
                            If rackObject(checkIntFun).inds = True Then
                                Heat_crac1 = returntoFahDiff(returntoKelvin(rackObject(checkIntFun).tempRise(j), rackObject(checkIntFun).tempRiseunit(j)))
                                check = returntoCFM(rackObject(checkIntFun).flowRate(j), rackObject(checkIntFun).flowRateUnit(j)) * 60 * 0.24 * Heat_crac1
                            Else
                                Heat_crac1 = returntoFahDiff(returntoKelvin(rackObject(checkIntFun).tempRise(0), rackObject(checkIntFun).tempRiseunit(0)))
                                check = returntoCFM(rackObject(checkIntFun).flowRate(0), rackObject(checkIntFun).flowRateUnit(0)) * 60 * 0.24 * Heat_crac1
                            End If
                            ' Dividing by 3412.3 puts this branch on the heatload branch's scale.
                            ' For example, 1000 CFM with a rise of 20 at density 0.07647 gives
                            ' 288000 × 0.07647 / 3412.3 ≈ 6.45, the same as a 6454 W heatload at
                            ' factor 1.
                            check = check * suppdensity / 3412.3
                            cool_crac1 = Math.Round((cool_crac1 + check), 2)
                        End If
                    Next

                End If
            Else
                If rackObject(checkIntFun).flag = True Then
                    count = count + 1

                    For j = 0 To rackObject(checkIntFun).num - 1
                        count1_rack = count1_rack + 1
                        Dim obj_rackModel As Object()
                        ' The model lookup runs once per module, and element j of the returned
                        ' array is taken as module j's rack, so the array needs at least num
                        ' entries.
                        obj_rackModel = FindRackForModelFile(rackObject(checkIntFun).name)
                        If (obj_rackModel IsNot Nothing) Then

                            Dim obj_rack As RackBuilderVO
                            obj_rack = New RackBuilderVO
                            Dim al_server As ArrayList
                            ' Starting with an empty list means a Nothing rack falls through to
                            ' the branch below. There the IndividualFlag test also checks for
                            ' Nothing, so such a module adds nothing.
                            al_server = New ArrayList()
                            obj_rack = CType(obj_rackModel(j), RackBuilderVO)
                            If (obj_rack IsNot Nothing) Then
                                al_server = obj_rack.ArrServerInfo
                            End If
                            ' When servers are listed, they replace the rack's own values: each
                            ' server's flow and heat are added, and the rack's thermalCond picks
                            ' the heat formula for every server.
                            If (al_server.Count <> 0) Then
                                For i As Integer = 0 To al_server.Count - 1
                                    Dim obj_server As ServerVO
                                    obj_server = New ServerVO
                                    obj_server = CType(al_server.Item(i), ServerVO)
                                    cfm_sup_crac = cfm_sup_crac + Math.Round(returntoCFM(obj_server.FlowRate, obj_server.FlowRateUnit), 0)
                                    If (rackObject(checkIntFun).thermalCond = 0) Then
                                        cool_crac1 = Math.Round(cool_crac1 + ((suppdensity * 16.019 / 1.225) * (returntoWatt(obj_server.HeatLoad, obj_server.HeatLoadUnit)) / 1000), 2)
                                    Else
                                        Heat_crac1 = returntoFahDiff(returntoKelvin(obj_server.TempRise, obj_server.TempRiseUnit))
                                        check = returntoCFM(obj_server.FlowRate, obj_server.FlowRateUnit) * 60 * 0.24 * Heat_crac1
                                        check = check * suppdensity / 3412.3
                                        cool_crac1 = Math.Round((cool_crac1 + check), 2)
                                    End If
                                Next
                            Else
                                ' With no servers, the rack's own flow and heat count only when
                                ' IndividualFlag is 1; otherwise the module adds neither airflow
                                ' nor heat.
                                If (obj_rack IsNot Nothing AndAlso obj_rack.IndividualFlag = 1) Then
                                    cfm_sup_crac = cfm_sup_crac + Math.Round(returntoCFM(obj_rack.FlowRate, obj_rack.FlowRateUnit), 0)
                                    If (rackObject(checkIntFun).thermalCond = 0) Then
                                        cool_crac1 = Math.Round(cool_crac1 + ((suppdensity * 16.019 / 1.225) * (returntoWatt(obj_rack.HeatLoad, obj_rack.HeatLoadUnit)) / 1000), 2)
                                    Else
                                        Heat_crac1 = returntoFahDiff(returntoKelvin(obj_rack.TempRise, obj_rack.TempRiseUnit))
                                        check = returntoCFM(obj_rack.FlowRate, obj_rack.FlowRateUnit) * 60 * 0.24 * Heat_crac1
                                        check = check * suppdensity / 3412.3
                                        cool_crac1 = Math.Round((cool_crac1 + check), 2)
                                    End If
                                End If
                            End If
                        End If

                    Next
                End If
            End If

        Next checkIntFun

        count1_rack = count
        ' count is the number of active racks of either kind; cfm_sup_rack and heat_rack stay 0 if
        ' there are none.
        If count > 0 Then
            cfm_sup_rack = cfm_sup_crac
            heat_rack = cool_crac1
        End If
        '--------------
        'tile
        '---------------
        count = 0
        cfm_sup_crac = 0.0
        cool_crac1 = 0.0
        flag = False
        j = 0
        count1_rack = 0
        ' Tiles only add to a module count. tile_count1 ends as the sum of num over flagged tiles,
        ' for example 4 + 2 = 6 for two tiles, and no airflow or heat is taken from them.
        For checkIntFun = 0 To tile_count - 1
            If tileobject(checkIntFun).flag = True Then
                count = count + 1

                For j = 0 To tileobject(checkIntFun).num - 1
                    count1_rack = count1_rack + 1
                Next

            End If
        Next checkIntFun
        tile_count1 = count1_rack

        '-----------------------------------------
        'Blocks
        '----------------------------------------
        count = 0
        cfm_sup_crac = 0.0
        cool_crac1 = 0.0
        flag = False
        j = 0
        count1_rack = 0
        ' Only flagged blocks with loc 3 contribute. Their heat is scaled like a rack heatload but
        ' without per-step rounding, and their flow is summed separately into CFm_bypass.
        For checkIntFun = 0 To block_count - 1
            If (blockObject(checkIntFun).flag = True) Then
                If (blockObject(checkIntFun).loc = 3) Then
                    count = count + 1
                    cool_crac1 = cool_crac1 + ((suppdensity * 16.019 / 1.225) * (returntoWatt(blockObject(checkIntFun).heat, blockObject(checkIntFun).heatUnit)) / 1000)
                    ' The block flow is converted to SI with its own unit and then out again with
                    ' unit index 0. CFm_bypass starts at 0 on every call because it is a plain
                    ' local.
                    CFm_bypass += returnFlowUsingUnit(returnFlowtoSi(blockObject(checkIntFun).flow, blockObject(checkIntFun).flowUnit), (0))
                End If

            End If
        Next checkIntFun
        Dim count1_block As Integer
        count1_block = count
        ' With no qualifying block, heat_block stays 0, so heat_total below equals the rack heat
        ' alone.
        If count > 0 Then
            heat_block = cool_crac1
        End If
        Dim cfm_sup_total, CFM_Heat, cfm_dens As Double
        ' cfm_sup_total and cfm_dens are kept only for the length of the call; only the four
        ' fields assigned below outlive it.
        cfm_sup_total = cfm_crac_total + cfm_sup_supcool_cw + cfm_sup_supcool_dx
        CFM_Heat = heat_block + heat_rack
        ' Division and multiplication bind left to right, so this evaluates (CFM_Heat /
        ' RoomLength) × RoomWidth. For example, heat 10 with length 5 and width 4 gives 8, which
        ' the next line turns into 8000.
        cfm_dens = CFM_Heat / objRoom.RoomLength * objRoom.RoomWidth
        cfm_dens = Math.Round(cfm_dens * 1000, 2)
        cfm_sup = cfm_crac_total + cfm_sup_supcool_cw + cfm_sup_supcool_dx
        ' The block flow is added to the rack airflow, not to the supply airflow, so cfm_sup and
        ' cfm_rack can be compared directly.
        cfm_rack = cfm_sup_rack + CFm_bypass
        ' Capacity-based sums were divided by 3517, so multiplying by 3.517 nets to watts over
        ' 1000. For example, a 35170 W unit at density factor 1 contributes 10 and ends as 35.17.
        ' Airflow-based values, divided by 12001.0591, are scaled by the same 3.517.
        cool_crac = Math.Round((cool_crac_total * 3.517) + (cool_supcool_cw * 3.517) + (cool_supcool_dx * 3.517), 2)
        heat_total = heat_rack + heat_block


    End Sub

#Region "Property"
    ''' <summary>
    ''' Plain get and set over m_objTileLeakage with no checks, so Nothing is accepted and returned
    ''' unchanged.
    ''' </summary>
    Public Property objTileLeakage() As TileLekageVO
        Get
            Return m_objTileLeakage
        End Get
        Set(ByVal value As TileLekageVO)
            m_objTileLeakage = value
        End Set
    End Property
#End Region


End Class
