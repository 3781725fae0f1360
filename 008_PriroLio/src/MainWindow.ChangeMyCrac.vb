' Rewrites every stored quantity of the crack object selected by Crac_id into the currently chosen
' units: lengths into ldUnit, temperatures into tmUnit, heat values into cpUnit and air flow into
' frUnit. Each value goes first to a base unit (feet, kelvin, watt or SI flow) using the unit it
' was stored with, and then out to the target unit. Its unit field is then overwritten, so running
' it again with unchanged targets leaves the values as they are.
Imports System.Math
Imports Welvoro.CoolSim.Geometry
Imports System.Drawing.Drawing2D
Partial Public Class MainWindow
    Inherits System.Windows.Forms.Form
    Public Sub changeMyCRAC()

        Dim i As Integer = Crac_id


        ' Records whose flag is False are left unchanged.
        If crackObject(i).flag Then


            crackObject(i).lenUnit = ldUnit
            ' Each value must be converted before its unit field is overwritten, because the
            ' conversion reads the old unit.
            crackObject(i).XPos = returnUsingUnit(returntofeetindex(crackObject(i).XPos, crackObject(i).Xunit), ldUnit)
            crackObject(i).Xunit = ldUnit

            crackObject(i).inl.len = returnUsingUnit(returntofeetindex(crackObject(i).inl.len, crackObject(i).inl.lunit), ldUnit)
            crackObject(i).inl.wid = returnUsingUnit(returntofeetindex(crackObject(i).inl.wid, crackObject(i).inl.wunit), ldUnit)
            crackObject(i).inl.lunit = ldUnit
            crackObject(i).inl.wunit = ldUnit
            Dim j, pos As Integer
            ' Inlet offsets each carry their own unit, so every entry is converted from its own
            ' stored unit; only the first num entries are touched.
            For j = 0 To crackObject(i).inl.num - 1
                crackObject(i).inl.offx(j) = returnUsingUnit(returntofeetindex(crackObject(i).inl.offx(j), crackObject(i).inl.offxu(j)), ldUnit)
                crackObject(i).inl.offz(j) = returnUsingUnit(returntofeetindex(crackObject(i).inl.offz(j), crackObject(i).inl.offzu(j)), ldUnit)
                crackObject(i).inl.offxu(j) = ldUnit
                crackObject(i).inl.offzu(j) = ldUnit
            Next j
            crackObject(i).out.len = returnUsingUnit(returntofeetindex(crackObject(i).out.len, crackObject(i).out.lunit), ldUnit)
            crackObject(i).out.wid = returnUsingUnit(returntofeetindex(crackObject(i).out.wid, crackObject(i).out.wunit), ldUnit)
            crackObject(i).out.lunit = ldUnit
            crackObject(i).out.wunit = ldUnit
            For j = 0 To crackObject(i).out.num - 1
                crackObject(i).out.offx(j) = returnUsingUnit(returntofeetindex(crackObject(i).out.offx(j), crackObject(i).out.offxu(j)), ldUnit)
                crackObject(i).out.offz(j) = returnUsingUnit(returntofeetindex(crackObject(i).out.offz(j), crackObject(i).out.offzu(j)), ldUnit)
                crackObject(i).out.offxu(j) = ldUnit
                crackObject(i).out.offzu(j) = ldUnit
            Next j
            crackObject(i).widUnit = ldUnit
            crackObject(i).YPos = returnUsingUnit(returntofeetindex(crackObject(i).YPos, crackObject(i).Yunit), ldUnit)
            crackObject(i).Yunit = ldUnit
            crackObject(i).Hgh = returnUsingUnit(returntofeetindex(crackObject(i).Hgh, crackObject(i).hghUnit), ldUnit)
            crackObject(i).hghUnit = ldUnit

            pos = UnitModule.tmUnit
            ' Absolute temperatures such as the supply temperature and the thermostat use the
            ' absolute converters.
            crackObject(i).supTemp = returntempusingUnitAbsolute(returntokelvinAbsolute(crackObject(i).supTemp, crackObject(i).supTempUnit), pos)
            crackObject(i).supTempUnit = pos
            ' The drop is a difference, so it uses the non-absolute pair. For example, going from
            ' Celsius to Fahrenheit, an absolute 20 becomes 68 while a drop of 10 becomes 18.
            crackObject(i).tempDrop = returntempusingUnit(returntoKelvin(crackObject(i).tempDrop, crackObject(i).tempDropUnit), pos)
            crackObject(i).tempDropUnit = pos
            crackObject(i).thermoStat = returntempusingUnitAbsolute(returntokelvinAbsolute(crackObject(i).thermoStat, crackObject(i).thermoStatUnit), tmUnit)
            crackObject(i).thermoStatUnit = tmUnit
            crackObject(i).pCurve.tstat = returntempusingUnitAbsolute(returntokelvinAbsolute(crackObject(i).pCurve.tstat, crackObject(i).pCurve.tstatu), tmUnit)
            crackObject(i).pCurve.tstatu = tmUnit
            ' Curve columns share one unit field per kind: retu for data1, tempu for data3, dropu
            ' for data5, and tempu or dropu for data2.
            For j = 0 To crackObject(i).pCurve.num - 1
                crackObject(i).pCurve.data1(j) = returntempusingUnitAbsolute(returntokelvinAbsolute(crackObject(i).pCurve.data1(j), crackObject(i).pCurve.retu), tmUnit)
                ' The meaning of data2 depends on method: 1 is an absolute temperature, 2 is a
                ' drop and 0 is a heat value handled in the later loop. With any other method,
                ' data2 is left unchanged.
                If crackObject(i).pCurve.method = 1 Then crackObject(i).pCurve.data2(j) = returntempusingUnitAbsolute(returntokelvinAbsolute(crackObject(i).pCurve.data2(j), crackObject(i).pCurve.tempu), tmUnit)
                If crackObject(i).pCurve.method = 2 Then crackObject(i).pCurve.data2(j) = returntempusingUnit(returntoKelvin(crackObject(i).pCurve.data2(j), crackObject(i).pCurve.dropu), tmUnit)
                crackObject(i).pCurve.data3(j) = returntempusingUnitAbsolute(returntokelvinAbsolute(crackObject(i).pCurve.data3(j), crackObject(i).pCurve.tempu), tmUnit)
                crackObject(i).pCurve.data5(j) = returntempusingUnit(returntoKelvin(crackObject(i).pCurve.data5(j), crackObject(i).pCurve.dropu), tmUnit)

            Next j
            ' These unit fields are set only after the loop, because every iteration reads them;
            ' setting them earlier would convert later entries from the wrong unit.
            crackObject(i).pCurve.tempu = tmUnit
            crackObject(i).pCurve.dropu = tmUnit
            crackObject(i).pCurve.retu = tmUnit
            pos = UnitModule.cpUnit
            crackObject(i).heatRejec = returnCCapUsingUnit(returntoWatt(crackObject(i).heatRejec, crackObject(i).heatRejecUnit), cpUnit)
            crackObject(i).heatRejecUnit = cpUnit
            ' A second pass converts the heat columns, reading heatu before it is updated below.
            For j = 0 To crackObject(i).pCurve.num - 1
                If crackObject(i).pCurve.method = 0 Then crackObject(i).pCurve.data2(j) = returnCCapUsingUnit(returntoWatt(crackObject(i).pCurve.data2(j), crackObject(i).pCurve.heatu), cpUnit)
                crackObject(i).pCurve.data4(j) = returnCCapUsingUnit(returntoWatt(crackObject(i).pCurve.data4(j), crackObject(i).pCurve.heatu), cpUnit)
            Next j
            crackObject(i).pCurve.heatu = cpUnit
            ' Air flow goes through SI and then to frUnit, the last quantity brought into the
            ' current units.
            crackObject(i).airFlow = returnFlowUsingUnit(returnFlowtoSi(crackObject(i).airFlow, crackObject(i).airFlowUnit), frUnit)
            crackObject(i).airFlowUnit = frUnit
        End If
    End Sub
End Class
