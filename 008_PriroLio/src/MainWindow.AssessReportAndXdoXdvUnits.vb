' Estimates a room's cooling balance and keeps the results in form fields. It adds up the airflow
' and cooling capacity of CRAC units and of XDV and XDO supplemental coolers, and the airflow and
' heat of racks and heat-producing blocks. It reads each object array up to its count field and
' converts values to CFM, tons, kW and °F with the unit helpers. It then stores total supply and
' demand airflow, cooling in kW, total heat and the rack air temperature rise. The remaining
' routines set the min/max unit labels for XDO and XDV, and undo one step by popping a
' scratch-file prefix from sfname, reloading that drawing and its companion data, and deleting
' both files.
Imports System
Imports Microsoft.VisualBasic.ControlChars
Imports PriroLio.GraphicObjects
Imports Microsoft.VisualBasic
Imports System.Drawing.Imaging
Imports System.IO
Imports util
Imports System.Threading.Thread
Imports Microsoft.Win32
Imports Extensions.String

Partial Public Class MainWindow
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Stack of scratch-file prefixes used for undo. readTheScratch pops the newest prefix first
    ''' and opens "&lt;prefix&gt;scratch.gds" and "&lt;prefix&gt;dtcscr.dtc" from it, so each push
    ''' should match one step of undo_level.
    ''' </summary>
    Dim sfname As Stack
    ''' <summary>
    ''' Rack air temperature rise in °F that assessthereport computes last, from rack heat, rack
    ''' airflow and density.
    ''' </summary>
    Dim rise_temp As Double
    ''' <summary>
    ''' Runs one pass per equipment kind. Each pass reuses the crackcount, flowpercrack and
    ''' crackloadwatt accumulators, copies them into kind-specific totals, then resets them. The
    ''' final block turns those totals into form-level results. A kind with no flagged objects keeps
    ''' its totals at the Double default of 0.
    ''' </summary>
    Sub assessthereport()
        Dim denvalue As Double
        ' Density comes either from a value entered with its unit or from a lookup by site height
        ' converted to km.
        If density.method Then
            denvalue = returnDenusingUnit(density.density, density.denunit)
        Else
            denvalue = returnTheDensity(returntoKm(density.height, density.hghunit))
        End If
        ' 16.019 is the number of kg/m³ in one lb/ft³. After this step denvalue is used as lb/ft³
        ' in the Btu/h heat terms below.
        denvalue = denvalue / 16.019
        ' craccool, supcooling and rackcooling build up in tons. racksensheatload and bldgheatgen
        ' build up in kW. The *flow variables are CFM sums.
        Dim craccool, racksensheatload, bldgheatgen, totalpropheat, supcooling, rackcooling, cracflow, rackflow, supflow, rackcoolflow As Double
        Dim reptext As String
        Dim craccount, rackcount, blockcount, supcoolcount, rackcoolcount As Integer
        Dim boldFont As Font
        boldFont = New Font(Me.Font, FontStyle.Bold)
        Dim blockflow As Double
        Dim i, j, k, dig, crackcount, ennum As Integer
        Dim crackloadwatt, flowpercrack, slop, krate As Double
        Dim scratoVis As Boolean
        Dim heatwatt, totalsenflowpercrac, convTemp As Double
        Dim linebreak As String

        blockflow = 0
        crackcount = 0
        flowpercrack = 0
        dig = 0
        crackloadwatt = 0.0
        slop = 0
        ' Only CRACs that are flagged and have CrackStatus 0 add to the count, flow and capacity.
        ' ccSpec picks how capacity is derived.
        For i = 0 To crack_count - 1
            If crackObject(i).flag = True Then
                If crackObject(i).CrackStatus = 0 Then
                    crackcount += 1
                    ' Each unit's CFM is rounded to a whole number before it is added, so the
                    ' total is a sum of rounded values. The Round result passes through a string
                    ' and back to Double.
                    flowpercrack += CDbl(Math.Round(returntoCFM(crackObject(i).airFlow, crackObject(i).airFlowUnit), 0).ToString)
                    Select Case crackObject(i).ccSpec
                        Case 0
                            ' A given heat rejection is converted to watts and then to tons at
                            ' 3517 W per ton, e.g. 35170 W adds 10 tons.
                            crackloadwatt = crackloadwatt + returntoWatt(crackObject(i).heatRejec, crackObject(i).heatRejecUnit) / 3517.0
                        Case 1
                            ' This is the sensible-heat form, CFM × 60 × 0.24 × density × ΔT°F /
                            ' 12001.0591, in tons. For example 1000 CFM with density 0.075 and a
                            ' 20°F drop gives 14400 × 0.075 × 20 / 12001.0591 ≈ 1.800 tons,
                            ' rounded to 3 places.
                            krate = returntoCFM(crackObject(i).airFlow, crackObject(i).airFlowUnit) * 60 * 0.24
                            ' The drop is converted as a temperature difference, not an absolute
                            ' temperature, so no offset is applied.
                            slop = returntoFahDiff(returntoKelvin(crackObject(i).tempDrop, crackObject(i).tempDropUnit))
                            krate = Math.Round(krate * denvalue * slop / 12001.0591, 3)
                            crackloadwatt = crackloadwatt + krate
                        Case 2
                            Dim tempsum, temp, max_watts As Double
                            ' Both maxima start at -20. If the curve has zero points the loops
                            ' never run and -20 is used as is: for method 0 that adds -20/3517
                            ' tons.
                            tempsum = -20
                            max_watts = -20
                            ' Method 0 takes the largest heat value on the curve, converted with
                            ' the first heat unit, as the unit's capacity in tons. The running
                            ' total is then rounded to 3 places.
                            If crackObject(i).pCurve.method = 0 Then
                                For k = 0 To crackObject(i).pCurve.num - 1
                                    temp = returntoWatt(crackObject(i).pCurve.data2(k), crackObject(i).pCurve.hru(0))
                                    If temp >= max_watts Then max_watts = temp
                                Next
                                max_watts = max_watts / 3517.0
                                crackloadwatt = Math.Round(crackloadwatt + max_watts, 3)

                            End If
                            If crackObject(i).pCurve.method = 1 Then
                                For k = 0 To crackObject(i).pCurve.num - 1
                                    ' Method 1 uses the largest absolute difference between the
                                    ' two temperature series at the same index. Both series are
                                    ' converted with returntokelvinAbsolute before the difference is
                                    ' taken.
                                    slop = Math.Abs(returntoFahDiff(returntokelvinAbsolute(crackObject(i).pCurve.data2(k), crackObject(i).pCurve.stu(0)) - returntokelvinAbsolute(crackObject(i).pCurve.data1(k), crackObject(i).pCurve.retu)))
                                    If slop >= tempsum Then tempsum = slop
                                Next
                                ' Unlike ccSpec 1, this branch does not use denvalue. 39.758/(°F +
                                ' 460) gives air density from temperature, taken here as 60 plus
                                ' the largest difference. For 1000 CFM and a 20° difference: 14400
                                ' × (39.758/540 ≈ 0.07363) × 20 / 12001.0591 ≈ 1.767 tons.
                                temp = returntoCFM(crackObject(i).airFlow, crackObject(i).airFlowUnit) * 60.0 * 0.24
                                temp = temp * (39.758 / (60.0 + tempsum + 460.0)) * tempsum / 12001.0591
                                crackloadwatt = crackloadwatt + temp
                            End If
                            If crackObject(i).pCurve.method = 2 Then
                                For k = 0 To crackObject(i).pCurve.num - 1
                                    ' Method 2 reads the data2 values themselves as temperature
                                    ' drops and keeps the largest one. The rise is then computed
                                    ' with the same density-by-temperature formula as method 1.
                                    slop = returntoFahDiff(returntoKelvin(crackObject(i).pCurve.data2(k), crackObject(i).pCurve.stu(0)))
                                    If slop >= tempsum Then tempsum = slop
                                Next
                                temp = returntoCFM(crackObject(i).airFlow, crackObject(i).airFlowUnit) * 60.0 * 0.24
                                temp = temp * (39.758 / (60.0 + tempsum + 460.0)) * tempsum / 12001.0591
                                crackloadwatt = crackloadwatt + temp
                            End If

                        Case 3
                            Dim tempsum, temp As Double
                            temp = returntoCFM(crackObject(i).airFlow, crackObject(i).airFlowUnit) * 60.0 * 0.24
                            ' Case 3 has no stored drop, so a fixed difference of 20 is used. It
                            ' appears both in the rise term and in the density temperature, which
                            ' starts from the supply temperature in °F.
                            tempsum = 20.0
                            temp = temp * (39.758 / (returntoFah(returntokelvinAbsolute(crackObject(i).supTemp, crackObject(i).supTempUnit)) + tempsum + 460.0)) * tempsum / 12001.0591
                            crackloadwatt = crackloadwatt + temp
                    End Select
                End If
            End If
        Next

        ' The CRAC count is saved first. The flow and capacity totals are copied only when at
        ' least one CRAC qualified.
        craccount = crackcount
        If crackcount > 0 Then
            cracflow = flowpercrack
            craccool = crackloadwatt
        End If
        crackcount = 0
        flowpercrack = 0
        crackloadwatt = 0.0
        ' flag is a form-level field. It is cleared here and set again near the end from the CRAC
        ' and rack specs. ennum counts individual units within the current pass.
        flag = False
        ennum = 0
        ' XDV supplemental coolers. crackcount goes up once per object, while flow and capacity
        ' are added once for each of its num units.
        For i = 0 To SupCool_count - 1
            If (SupCoolobject(i).flag) Then
                If SupCoolobject(i).make = SupCoolList.XDV Then
                    scratoVis = True
                    crackcount = crackcount + 1
                    For j = 0 To SupCoolobject(i).num - 1
                        ennum = ennum + 1
                        ' When inds is False, every unit reuses entry 0 of the per-unit arrays. An
                        ' object with num 3 and one flow entry therefore adds that flow three
                        ' times.
                        If SupCoolobject(i).inds Then
                            flowpercrack = flowpercrack + Math.Round(returntoCFM(SupCoolobject(i).flowRate(j), SupCoolobject(i).flowRateUnit(j)), 0)
                        Else
                            flowpercrack = flowpercrack + Math.Round(returntoCFM(SupCoolobject(i).flowRate(0), SupCoolobject(i).flowRateUnit(0)), 0)
                        End If
                        ' Unlike the CRAC case, coolSpec 0 rounds the running total to 2 places
                        ' after each addition.
                        If SupCoolobject(i).coolSpec = 0 Then
                            If SupCoolobject(i).inds Then
                                ' coolSpec 0 adds the capacity converted to tons at 3517 W per ton.
                                ' The other specs add the ton results of the formulas used in the
                                ' CRAC loop.
                                crackloadwatt = Math.Round(crackloadwatt + (returntoWatt(SupCoolobject(i).coolCap(j), SupCoolobject(i).coolCapUnit(j)) / 3517.0), 2)
                            Else
                                crackloadwatt = Math.Round(crackloadwatt + (returntoWatt(SupCoolobject(i).coolCap(0), SupCoolobject(i).coolCapUnit(0)) / 3517.0), 2)
                            End If
                        End If
                        ' Same formula as CRAC ccSpec 1, using the unit's own flow, drop and their
                        ' units, or entry 0 when inds is False.
                        If SupCoolobject(i).coolSpec = 1 Then
                            If SupCoolobject(i).inds Then
                                krate = returntoCFM(SupCoolobject(i).flowRate(j), SupCoolobject(i).flowRateUnit(j)) * 60 * 0.24
                                slop = returntoFahDiff(returntoKelvin(SupCoolobject(i).tempDrop(j), SupCoolobject(i).tempDropUnit(j)))
                                krate = Math.Round(krate * denvalue * slop / 12001.0591, 3)
                                crackloadwatt = crackloadwatt + krate
                            Else
                                krate = returntoCFM(SupCoolobject(i).flowRate(0), SupCoolobject(i).flowRateUnit(0)) * 60 * 0.24
                                slop = returntoFahDiff(returntoKelvin(SupCoolobject(i).tempDrop(0), SupCoolobject(i).tempDropUnit(0)))
                                krate = Math.Round(krate * denvalue * slop / 12001.0591, 3)
                                crackloadwatt = crackloadwatt + krate
                            End If
                        End If
                        ' The curve is evaluated again for every unit j. Its maximum is therefore
                        ' added once per unit even for method 0, which does not depend on j.
                        If SupCoolobject(i).coolSpec = 2 Then
                            Dim tempsum, temp, max_watts As Double
                            tempsum = -20.0
                            max_watts = -20
                            ' Supplemental curves carry their own unit fields: heatu for capacity
                            ' values, tempu and retu for the two temperature series, and dropu for
                            ' drops.
                            If SupCoolobject(i).pcurve.method = 0 Then
                                For k = 0 To SupCoolobject(i).pcurve.num - 1
                                    temp = returntoWatt(SupCoolobject(i).pcurve.data2(k), SupCoolobject(i).pcurve.heatu)
                                    If temp >= max_watts Then max_watts = temp
                                Next
                                max_watts = max_watts / 3517.0
                                crackloadwatt = Math.Round(crackloadwatt + max_watts, 3)

                            End If
                            ' Method 1 keeps the largest absolute difference in °F between the
                            ' supply and return temperatures at the same curve index. It then
                            ' applies the density-by-temperature formula to the unit's flow.
                            If SupCoolobject(i).pcurve.method = 1 Then
                                For k = 0 To SupCoolobject(i).pcurve.num - 1
                                    slop = Math.Abs(returntoFahDiff(returntokelvinAbsolute(SupCoolobject(i).pcurve.data2(k), SupCoolobject(i).pcurve.tempu) - returntokelvinAbsolute(SupCoolobject(i).pcurve.data1(k), SupCoolobject(i).pcurve.retu)))
                                    If slop >= tempsum Then tempsum = slop
                                Next
                                If SupCoolobject(i).inds Then
                                    temp = returntoCFM(SupCoolobject(i).flowRate(j), SupCoolobject(i).flowRateUnit(j)) * 60.0 * 0.24
                                Else
                                    temp = returntoCFM(SupCoolobject(i).flowRate(0), SupCoolobject(i).flowRateUnit(0)) * 60.0 * 0.24
                                End If

                                temp = temp * (39.758 / (60.0 + tempsum + 460.0)) * tempsum / 12001.0591
                                crackloadwatt = crackloadwatt + temp
                            End If
                            If SupCoolobject(i).pcurve.method = 2 Then
                                For k = 0 To SupCoolobject(i).pcurve.num - 1
                                    ' The drops are converted as differences using dropu, and the
                                    ' largest one is kept.
                                    slop = returntoFahDiff(returntoKelvin(SupCoolobject(i).pcurve.data2(k), SupCoolobject(i).pcurve.dropu))
                                    If slop >= tempsum Then tempsum = slop
                                Next
                                If SupCoolobject(i).inds Then
                                    temp = returntoCFM(SupCoolobject(i).flowRate(j), SupCoolobject(i).flowRateUnit(j)) * 60.0 * 0.24
                                Else
                                    temp = returntoCFM(SupCoolobject(i).flowRate(0), SupCoolobject(i).flowRateUnit(0)) * 60.0 * 0.24
                                End If

                                temp = temp * (39.758 / (60.0 + tempsum + 460.0)) * tempsum / 12001.0591
                                crackloadwatt = crackloadwatt + temp
                            End If

                        End If
                        ' As with CRAC case 3, a fixed 20° difference is used. The density
                        ' temperature starts from the unit's own supply temperature, or entry 0
                        ' when inds is False.
                        If SupCoolobject(i).coolSpec = 3 Then

                            If SupCoolobject(i).inds Then
                                Dim tempsum, temp As Double
                                temp = returntoCFM(SupCoolobject(i).flowRate(j), SupCoolobject(i).flowRateUnit(j)) * 60.0 * 0.24
                                tempsum = 20.0
                                temp = temp * (39.758 / (returntoFah(returntokelvinAbsolute(SupCoolobject(i).supTemp(j), SupCoolobject(i).supTempUnit(j))) + tempsum + 460.0)) * tempsum / 12001.0591
                                crackloadwatt = crackloadwatt + temp
                            Else
                                Dim tempsum, temp As Double
                                temp = returntoCFM(SupCoolobject(i).flowRate(0), SupCoolobject(i).flowRateUnit(0)) * 60.0 * 0.24
                                tempsum = 20.0
                                temp = temp * (39.758 / (returntoFah(returntokelvinAbsolute(SupCoolobject(i).supTemp(0), SupCoolobject(i).supTempUnit(0))) + tempsum + 460.0)) * tempsum / 12001.0591
                                crackloadwatt = crackloadwatt + temp
                            End If
                        End If
                    Next
                End If
            End If
        Next

        ' supcoolcount counts XDV objects, not units. supflow and supcooling hold CFM and tons.
        supcoolcount = crackcount
        If crackcount > 0 Then
            supflow = flowpercrack
            supcooling = crackloadwatt
        End If

        crackcount = 0
        flowpercrack = 0
        crackloadwatt = 0.0
        flag = False
        ennum = 0
        ' XDO pass: the same per-object and per-unit logic as the XDV pass. The totals go into
        ' rackcoolcount, rackcoolflow and rackcooling instead.
        For i = 0 To SupCool_count - 1
            If (SupCoolobject(i).flag) Then
                If SupCoolobject(i).make = SupCoolList.XDO Then
                    scratoVis = True
                    crackcount = crackcount + 1
                    For j = 0 To SupCoolobject(i).num - 1
                        ennum = ennum + 1
                        If SupCoolobject(i).inds Then
                            flowpercrack = flowpercrack + Math.Round(returntoCFM(SupCoolobject(i).flowRate(j), SupCoolobject(i).flowRateUnit(j)), 0)
                        Else
                            flowpercrack = flowpercrack + Math.Round(returntoCFM(SupCoolobject(i).flowRate(0), SupCoolobject(i).flowRateUnit(0)), 0)
                        End If
                        If SupCoolobject(i).coolSpec = 0 Then
                            If SupCoolobject(i).inds Then
                                crackloadwatt = Math.Round(crackloadwatt + (returntoWatt(SupCoolobject(i).coolCap(j), SupCoolobject(i).coolCapUnit(j)) / 3517.0), 2)
                            Else
                                crackloadwatt = Math.Round(crackloadwatt + (returntoWatt(SupCoolobject(i).coolCap(0), SupCoolobject(i).coolCapUnit(0)) / 3517.0), 2)
                            End If
                        End If
                        If SupCoolobject(i).coolSpec = 1 Then
                            If SupCoolobject(i).inds Then
                                krate = returntoCFM(SupCoolobject(i).flowRate(j), SupCoolobject(i).flowRateUnit(j)) * 60 * 0.24
                                slop = returntoFahDiff(returntoKelvin(SupCoolobject(i).tempDrop(j), SupCoolobject(i).tempDropUnit(j)))
                                krate = Math.Round(krate * denvalue * slop / 12001.0591, 3)
                                crackloadwatt = crackloadwatt + krate
                            Else
                                krate = returntoCFM(SupCoolobject(i).flowRate(0), SupCoolobject(i).flowRateUnit(0)) * 60 * 0.24
                                slop = returntoFahDiff(returntoKelvin(SupCoolobject(i).tempDrop(0), SupCoolobject(i).tempDropUnit(0)))
                                krate = Math.Round(krate * denvalue * slop / 12001.0591, 3)
                                crackloadwatt = crackloadwatt + krate
                            End If
                        End If
                        If SupCoolobject(i).coolSpec = 2 Then
                            Dim tempsum, temp, max_watts As Double
                            tempsum = -20
                            max_watts = -20.0
                            If SupCoolobject(i).pcurve.method = 0 Then
                                For k = 0 To SupCoolobject(i).pcurve.num - 1
                                    temp = returntoWatt(SupCoolobject(i).pcurve.data2(k), SupCoolobject(i).pcurve.heatu)
                                    If temp >= max_watts Then max_watts = temp
                                Next
                                max_watts = max_watts / 3517.0
                                crackloadwatt = Math.Round(crackloadwatt + max_watts, 3)

                            End If
                            If SupCoolobject(i).pcurve.method = 1 Then
                                For k = 0 To SupCoolobject(i).pcurve.num - 1
                                    slop = Math.Abs(returntoFahDiff(returntokelvinAbsolute(SupCoolobject(i).pcurve.data2(k), SupCoolobject(i).pcurve.tempu) - returntokelvinAbsolute(SupCoolobject(i).pcurve.data1(k), SupCoolobject(i).pcurve.retu)))
                                    If slop >= tempsum Then tempsum = slop
                                Next
                                If SupCoolobject(i).inds Then
                                    temp = returntoCFM(SupCoolobject(i).flowRate(j), SupCoolobject(i).flowRateUnit(j)) * 60.0 * 0.24
                                Else
                                    temp = returntoCFM(SupCoolobject(i).flowRate(0), SupCoolobject(i).flowRateUnit(0)) * 60.0 * 0.24
                                End If

                                temp = temp * (39.758 / (60.0 + tempsum + 460.0)) * tempsum / 12001.0591
                                crackloadwatt = crackloadwatt + temp
                            End If
                            If SupCoolobject(i).pcurve.method = 2 Then
                                For k = 0 To SupCoolobject(i).pcurve.num - 1
                                    slop = returntoFahDiff(returntoKelvin(SupCoolobject(i).pcurve.data2(k), SupCoolobject(i).pcurve.dropu))
                                    If slop >= tempsum Then tempsum = slop
                                Next
                                If SupCoolobject(i).inds Then
                                    temp = returntoCFM(SupCoolobject(i).flowRate(j), SupCoolobject(i).flowRateUnit(j)) * 60.0 * 0.24
                                Else
                                    temp = returntoCFM(SupCoolobject(i).flowRate(0), SupCoolobject(i).flowRateUnit(0)) * 60.0 * 0.24
                                End If

                                temp = temp * (39.758 / (60.0 + tempsum + 460.0)) * tempsum / 12001.0591
                                crackloadwatt = crackloadwatt + temp
                            End If

                        End If
                        If SupCoolobject(i).coolSpec = 3 Then

                            If SupCoolobject(i).inds Then
                                Dim tempsum, temp As Double
                                temp = returntoCFM(SupCoolobject(i).flowRate(j), SupCoolobject(i).flowRateUnit(j)) * 60.0 * 0.24
                                tempsum = 20.0
                                temp = temp * (39.758 / (returntoFah(returntokelvinAbsolute(SupCoolobject(i).supTemp(j), SupCoolobject(i).supTempUnit(j))) + tempsum + 460.0)) * tempsum / 12001.0591
                                crackloadwatt = crackloadwatt + temp
                            Else
                                Dim tempsum, temp As Double
                                temp = returntoCFM(SupCoolobject(i).flowRate(0), SupCoolobject(i).flowRateUnit(0)) * 60.0 * 0.24
                                tempsum = 20.0
                                temp = temp * (39.758 / (returntoFah(returntokelvinAbsolute(SupCoolobject(i).supTemp(0), SupCoolobject(i).supTempUnit(0))) + tempsum + 460.0)) * tempsum / 12001.0591
                                crackloadwatt = crackloadwatt + temp
                            End If
                        End If
                    Next
                End If
            End If
        Next

        ' In the final block these XDO totals are added to the CRAC and XDV supply flow and
        ' cooling.
        rackcoolcount = crackcount
        If crackcount > 0 Then
            rackcoolflow = flowpercrack
            rackcooling = crackloadwatt
        End If
        crackcount = 0
        flowpercrack = 0
        crackloadwatt = 0.0
        flag = False
        ennum = 0
        ' Rack pass: flow is summed as demand airflow, and heat is summed in kW. Each flagged rack
        ' counts once, with one contribution per unit.
        For i = 0 To rack_count - 1
            If rackObject(i).flag Then
                crackcount = crackcount + 1
                For j = 0 To rackObject(i).num - 1
                    ennum = ennum + 1
                    If rackObject(i).inds Then
                        flowpercrack = flowpercrack + Math.Round(returntoCFM(rackObject(i).flowRate(j), rackObject(i).flowRateUnit(j)), 0)
                    Else
                        flowpercrack = flowpercrack + Math.Round(returntoCFM(rackObject(i).flowRate(0), rackObject(i).flowRateUnit(0)), 0)
                    End If
                    ' thermalCond 0 means a heat load is given. It is converted to watts, divided
                    ' by 1000 for kW, and the total is rounded to 2 places after each unit.
                    If rackObject(i).thermalCond = 0 Then
                        If rackObject(i).inds Then
                            crackloadwatt = Math.Round(crackloadwatt + (returntoWatt(rackObject(i).heatload(j), rackObject(i).heatloadunit(j)) / 1000.0), 2)
                        Else
                            crackloadwatt = Math.Round(crackloadwatt + (returntoWatt(rackObject(i).heatload(0), rackObject(i).heatloadunit(0)) / 1000.0), 2)
                        End If
                    Else
                        ' Otherwise the heat is derived from the rack's temperature rise, taken as
                        ' a °F difference.
                        If rackObject(i).inds Then
                            slop = returntoFahDiff(returntoKelvin(rackObject(i).tempRise(j), rackObject(i).tempRiseunit(j)))
                        Else
                            slop = returntoFahDiff(returntoKelvin(rackObject(i).tempRise(0), rackObject(i).tempRiseunit(0)))
                        End If
                        ' The inline If picks the same index as the rise branch: j with inds, else
                        ' 0.
                        krate = returntoCFM(rackObject(i).flowRate(If(rackObject(i).inds, j, 0)), rackObject(i).flowRateUnit(If(rackObject(i).inds, j, 0))) * 60.0 * 0.24 * slop
                        ' Btu/h divided by 3412.3 gives kW, with air density from 60°F plus the
                        ' rise. For 500 CFM and a 20°F rise: 500 × 60 × 0.24 × 20 = 144000, ×
                        ' 0.07363 ≈ 10603, / 3412.3 ≈ 3.107 kW.
                        krate = krate * (39.758 / (60.0 + slop + 460.0)) / 3412.3
                        crackloadwatt = Math.Round(crackloadwatt + krate, 2)
                    End If
                Next
            End If
        Next
        rackcount = crackcount
        If crackcount > 0 Then
            rackflow = flowpercrack
            racksensheatload = crackloadwatt
        End If
        crackcount = 0
        flowpercrack = 0
        crackloadwatt = 0.0
        flag = False
        j = 0
        ennum = 0
        ' Counts flagged tiles and their units into crackcount and ennum. Both are reset again
        ' before the next totals are read.
        For i = 0 To tile_count - 1
            If tileobject(i).flag Then
                crackcount = crackcount + 1
                For j = 0 To tileobject(i).num - 1
                    ennum += 1
                Next
            End If
        Next

        crackcount = 0
        flowpercrack = 0
        crackloadwatt = 0.0
        flag = False
        j = 0
        ennum = 0
        ' Blocks count only when flagged and with heat above zero. A block with zero heat adds
        ' neither heat nor flow.
        For i = 0 To block_count - 1
            If blockObject(i).flag Then
                If blockObject(i).heat > 0.0 Then
                    crackcount += 1
                    crackloadwatt = crackloadwatt + returntoWatt(blockObject(i).heat, blockObject(i).heatUnit) / 1000.0
                    ' Block flow is first converted to SI and then expressed in flow unit index 0.
                    ' It is added to blockflow, which counts as demand airflow next to rack flow.
                    blockflow = blockflow + returnFlowUsingUnit(returnFlowtoSi(blockObject(i).flow, blockObject(i).flowUnit), 0)
                End If
            End If
        Next
        ' Unlike the other passes, these are assigned even when the count is 0, which gives 0
        ' heat.
        blockcount = crackcount
        bldgheatgen = crackloadwatt

        crackcount = 0
        flowpercrack = 0
        crackloadwatt = 0.0
        flag = False
        j = 0
        ennum = 0
        ' Baffles are kept in a collection, so its Count bounds the loop instead of a separate
        ' count field.
        For i = 0 To arlBaffleObject.Count - 1
            If arlBaffleObject(i).flag = True Then
                crackcount += 1
            End If
        Next
        crackcount = 0
        flowpercrack = 0
        crackloadwatt = 0.0
        flag = False
        j = 0
        ennum = 0
        For i = 0 To cable_count - 1
            If cableObject(i).flag Then
                crackcount = crackcount + 1
            End If
        Next

        crackcount = 0
        flowpercrack = 0
        crackloadwatt = 0.0
        flag = False
        j = 0
        ennum = 0
        For i = 0 To gril_count - 1
            If grilobject(i).flag Then
                crackcount = crackcount + 1
            End If
        Next

        ' flag ends True if any flagged CRAC has a capacity spec other than 0, or any flagged rack
        ' has thermalCond other than 0. The CRAC check does not look at CrackStatus.
        If craccount > 0 Then
            For i = 0 To crack_count - 1
                If crackObject(i).flag Then
                    If crackObject(i).ccSpec <> 0 Then
                        flag = True
                        Exit For
                    End If
                End If
            Next
        End If
        If rackcount > 0 Then
            For i = 0 To rack_count - 1
                If rackObject(i).flag Then
                    If rackObject(i).thermalCond <> 0 Then
                        flag = True
                        Exit For
                    End If
                End If
            Next
        End If

        ' Total heat in kW from blocks and racks.
        totalpropheat = bldgheatgen + racksensheatload
        ' kW divided by the floor area in square feet, then × 1000 gives W/ft². For example, 30 kW
        ' over 1500 ft² is 20 W/sq.ft.
        heatwatt = totalpropheat / (returnToFeet(objRoom.RoomLength, objRoom.RoomLUnit) * returnToFeet(objRoom.RoomWidth, objRoom.RoomWUnit))
        heatwatt = Math.Round(heatwatt * 1000.0, 2)
        reptext = heatwatt.ToString() & " W/sq.ft."
        ' Unit index 6 matches the "Ton" entry in the capacity-unit lists below. CRAC tons in
        ' watts are divided by total heat in watts, e.g. 10 tons = 35170 W against 30 kW gives 117
        ' %.
        totalpropheat = returntoWatt(craccool, 6) / ((bldgheatgen + racksensheatload) * 1000.0)
        totalpropheat = Math.Round(totalpropheat * 100.0, 0)
        reptext = totalpropheat.ToString() & " %"
        linebreak = CrLf

        ' Excess of supply airflow over demand airflow as a percentage of demand. For example,
        ' 12000 CFM supply against 10000 CFM demand gives 20 %. With zero demand the Double
        ' division yields Infinity or NaN rather than an exception.
        totalsenflowpercrac = (cracflow + supflow + rackcoolflow - (blockflow + rackflow)) / (rackflow + blockflow) * 100.0
        reptext = Math.Round(totalsenflowpercrac, 0).ToString() & " %"

        ' The rise solves the sensible-heat form for ΔT: kW × 1000 × 3.4123 Btu/h per W, divided
        ' by CFM × 60 × 0.24 and by density. For 30 kW, 10000 CFM and density 0.075 this gives ≈
        ' 9.48 °F.
        convTemp = racksensheatload * 1000.0 * 3.4123 / (rackflow * 60.0 * 0.24)
        convTemp = convTemp / denvalue
        ' Results are kept in form-level fields. reptext is a local that gets overwritten and is
        ' not stored.
        cfm_sup = cracflow + supflow + rackcoolflow
        cfm_rack = rackflow + blockflow
        ' Tons × 3.517 gives kW, so cool_crac is total CRAC, XDV and XDO cooling in kW, rounded to
        ' 2 places.
        cool_crac = Math.Round(craccool * 3.517 + supcooling * 3.517 + rackcooling * 3.517, 2)
        heat_total = racksensheatload + bldgheatgen
        rise_temp = convTemp

    End Sub

    ''' <summary>
    ''' Sets both XDO min/max labels from a temperature-unit index: 0 F, 1 K, 2 C, 3 R. Any other
    ''' index leaves the labels unchanged.
    ''' </summary>
    Sub disXDOtempunit(ByVal id As Integer)
        Select Case id
            Case 0
                minXDOunit.Text = "F"
                maxXDOunit.Text = "F"
            Case 1
                minXDOunit.Text = "K"
                maxXDOunit.Text = "K"
            Case 2
                minXDOunit.Text = "C"
                maxXDOunit.Text = "C"
            Case 3
                minXDOunit.Text = "R"
                maxXDOunit.Text = "R"
        End Select
    End Sub
    ''' <summary>
    ''' Sets both XDO labels from a capacity-unit index from 0 to 6. Index 6 is "Ton", the unit
    ''' passed to returntoWatt in assessthereport. Indexes outside 0 to 6 change nothing.
    ''' </summary>
    Sub disXDOccapunit(ByVal tid As Integer)
        Select Case tid
            Case 0
                minXDOunit.Text = "kW"
                maxXDOunit.Text = "kW"
            Case 1
                minXDOunit.Text = "W"
                maxXDOunit.Text = "W"
            Case 2
                minXDOunit.Text = "lbf-ft/sec"
                maxXDOunit.Text = "lbf-ft/sec"
            Case 3
                minXDOunit.Text = "hp"
                maxXDOunit.Text = "hp"
            Case 4
                minXDOunit.Text = "Btu/h"
                maxXDOunit.Text = "Btu/h"
            Case 5
                minXDOunit.Text = "erg/sec"
                maxXDOunit.Text = "erg/sec"
            Case 6
                minXDOunit.Text = "Ton"
                maxXDOunit.Text = "Ton"

        End Select
    End Sub

    ''' <summary>
    ''' XDV counterpart of disXDOtempunit, with the same index order.
    ''' </summary>
    Sub disXDVtempunit(ByVal id As Integer)
        Select Case id
            Case 0
                minXDVunit.Text = "F"
                maxXDVunit.Text = "F"
            Case 1
                minXDVunit.Text = "K"
                maxXDVunit.Text = "K"
            Case 2
                minXDVunit.Text = "C"
                maxXDVunit.Text = "C"
            Case 3
                minXDVunit.Text = "R"
                maxXDVunit.Text = "R"
        End Select

    End Sub
    ''' <summary>
    ''' XDV counterpart of disXDOccapunit, with the same index order.
    ''' </summary>
    Sub disXDVccapunit(ByVal tid As Integer)
        Select Case tid
            Case 0
                minXDVunit.Text = "kW"
                maxXDVunit.Text = "kW"
            Case 1
                minXDVunit.Text = "W"
                maxXDVunit.Text = "W"
            Case 2
                minXDVunit.Text = "lbf-ft/sec"
                maxXDVunit.Text = "lbf-ft/sec"
            Case 3
                minXDVunit.Text = "hp"
                maxXDVunit.Text = "hp"
            Case 4
                minXDVunit.Text = "Btu/h"
                maxXDVunit.Text = "Btu/h"
            Case 5
                minXDVunit.Text = "erg/sec"
                maxXDVunit.Text = "erg/sec"
            Case 6
                minXDVunit.Text = "Ton"
                maxXDVunit.Text = "Ton"
        End Select
    End Sub

    ''' <summary>
    ''' Undoes one step by restoring the most recent scratch snapshot from the sfname stack. Each
    ''' snapshot can be used only once, because its files are deleted after loading.
    ''' </summary>
    Sub readTheScratch()
        Dim fname_l, scratdir As String

        ' fname is saved before loading and written back afterwards, so the undo leaves fname as
        ' it was before the call.
        fname_l = fname
        ' With no undo levels left, both counters are forced to 0 and a message is shown. sfname
        ' is not touched, so Pop is never called on this path.
        If undo_level = 0 Then
            undo_level = 0
            undo_count = 0
            MsgBox("There are currently no undo levels set.", MsgBoxStyle.Information, "CoolSim")
        Else
            Dim currentdir, scratcurdir As String

            currentdir = Directory.GetCurrentDirectory()
            scratcurdir = currentdir + "\GDS_Scratch"
            scratdir = scratch_dir

            ' The level and count go down and the prefix is popped before the file check. If the
            ' snapshot file is missing, that undo step is still consumed and nothing is reloaded.
            ' Pop on an empty Stack throws InvalidOperationException.
            undo_level = undo_level - 1
            undo_count = undo_count - 1
            Dim sname As String
            sname = sfname.Pop()
            If File.Exists(sname + "scratch.gds") Then
                ' before_load_a_file runs before the design surface is replaced from the .gds
                ' snapshot. readTheDtc then reads the companion data for the same prefix.
                before_load_a_file()
                DesignSurface1.LoadFromFile(sname + "scratch.gds")
                readTheDtc(sname)
                ' Both snapshot files are removed so that a later pop cannot load the same step
                ' again.
                File.Delete(sname + "scratch.gds")
                File.Delete(sname + "dtcscr.dtc")
            Else
                Exit Sub
            End If
            fname = fname_l
            ' If nothing is multi-selected, the multi-selection rectangle is removed from the
            ' surface. The Contains check avoids calling DeleteObject on a rectangle that is not
            ' there.
            If mselectobject3.Count = 0 Then
                If DesignSurface1.drawingObjects.Contains(mselectrect) Then
                    DesignSurface1.DeleteObject(mselectrect)
                End If
            End If
            ' The same cleanup for the single-selection rectangle when selectobject3 is empty.
            If selectobject3.Count = 0 Then
                If DesignSurface1.drawingObjects.Contains(selectRect) Then
                    DesignSurface1.DeleteObject(selectRect)
                End If
            End If
        End If
    End Sub
End Class
