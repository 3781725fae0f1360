' Keeps object names and stored quantities consistent with the window's display settings. One
' routine scans every active object of eight kinds and lists, in a separate form, those whose
' names are longer than eleven characters. The other routines re-express heat capacity, power,
' airflow and temperature values when a target unit changes. Each value is first brought to a base
' unit by a returnto helper, using the unit it is currently stored in. It is then converted out to
' the target unit, and only then is the stored unit index overwritten. The create and edit text
' boxes and their unit combo boxes go through the same steps as the per-object arrays, so they
' stay in step.
Imports System.Math
Imports System.Data.OleDb
Imports System.Runtime.Serialization.Formatters.Soap
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Resources
Imports System.Windows.Forms

Imports Welvoro.CoolSim
Imports System.Linq
Partial Public Class MainWindow
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Text box for the expected rise when a rack is created. changetheTempUnit treats its value as
    ''' a temperature difference and converts it to tmUnit together with the combo box below.
    ''' </summary>
    Friend WithEvents createRackExpectRise As System.Windows.Forms.TextBox
    Friend WithEvents createRackExpectRiseunit As System.Windows.Forms.ComboBox

    ''' <summary>
    ''' Builds the list in a new ObjNamesFailForm and shows the form only when at least one name was
    ''' too long. flag stays -1 until a match sets it to 0, so with no long names, or with every
    ''' count at zero, the form is created but never shown. The test is strictly greater than 11, so
    ''' an 11-character name passes and a 12-character name such as RACK_ROW_A12 is listed.
    ''' </summary>
    Public Function checkthenames()
        Dim checkname As String
        Dim flag As Integer = -1
        Dim lvitem As ListViewItem
        Dim str As String
        str = vbNewLine
        Dim failform As New ObjNamesFailForm
        Dim i As Integer
        ' Only slots whose flag is True are checked, so inactive slots below crack_count are
        ' skipped. The same rule holds in every loop below.
        For i = 0 To crack_count - 1
            If crackObject(i).flag = True Then
                checkname = crackObject(i).name
                If checkname.Length > 11 Then
                    lvitem = New ListViewItem
                    lvitem.Text = crackObject(i).name
                    ' The second column names the object kind, so one name used by two kinds shows
                    ' up as two separate rows.
                    lvitem.SubItems.Add("CRAC")
                    failform.NAMESList.Items.Add(lvitem)
                    flag = 0
                End If
            End If
        Next

        For i = 0 To rack_count - 1
            If rackObject(i).flag = True Then
                checkname = rackObject(i).name
                If checkname.Length > 11 Then
                    lvitem = New ListViewItem
                    lvitem.Text = rackObject(i).name
                    lvitem.SubItems.Add("RACK")
                    failform.NAMESList.Items.Add(lvitem)
                    flag = 0
                End If
            End If
        Next

        For i = 0 To tile_count - 1
            If tileobject(i).flag = True Then
                checkname = tileobject(i).name
                If checkname.Length > 11 Then
                    lvitem = New ListViewItem
                    lvitem.Text = tileobject(i).name
                    lvitem.SubItems.Add("TILE")
                    failform.NAMESList.Items.Add(lvitem)
                    flag = 0
                End If
            End If
        Next

        For i = 0 To block_count - 1
            If blockObject(i).flag = True Then
                checkname = blockObject(i).name
                If checkname.Length > 11 Then
                    lvitem = New ListViewItem
                    lvitem.Text = blockObject(i).name
                    lvitem.SubItems.Add("BLOCK")
                    failform.NAMESList.Items.Add(lvitem)
                    flag = 0
                End If
            End If
        Next

        ' Baffles are held in a collection, so the loop bound comes from its Count. An empty
        ' collection gives 0 To -1 and no passes.
        For i = 0 To arlBaffleObject.Count - 1
            If arlBaffleObject(i).flag = True Then
                checkname = arlBaffleObject(i).name
                If checkname.Length > 11 Then
                    lvitem = New ListViewItem
                    lvitem.Text = arlBaffleObject(i).name
                    lvitem.SubItems.Add("BAFFLE")
                    failform.NAMESList.Items.Add(lvitem)
                    flag = 0
                End If
            End If
        Next


        For i = 0 To cable_count - 1
            If cableObject(i).flag = True Then
                checkname = cableObject(i).name
                If checkname.Length > 11 Then
                    lvitem = New ListViewItem
                    lvitem.Text = cableObject(i).name
                    lvitem.SubItems.Add("CABLE")
                    failform.NAMESList.Items.Add(lvitem)
                    flag = 0
                End If
            End If
        Next

        For i = 0 To gril_count - 1
            If grilobject(i).flag = True Then
                checkname = grilobject(i).name
                If checkname.Length > 11 Then
                    lvitem = New ListViewItem
                    lvitem.Text = grilobject(i).name
                    lvitem.SubItems.Add("GRIL")
                    failform.NAMESList.Items.Add(lvitem)
                    flag = 0
                End If
            End If
        Next

        For i = 0 To SupCool_count - 1
            If SupCoolobject(i).flag = True Then
                checkname = SupCoolobject(i).name
                If checkname.Length > 11 Then
                    lvitem = New ListViewItem
                    lvitem.Text = SupCoolobject(i).name
                    lvitem.SubItems.Add("SUPCOOL")
                    failform.NAMESList.Items.Add(lvitem)
                    flag = 0
                End If
            End If
        Next

        If flag <> -1 Then
            failform.Show()
        End If

    End Function

    ''' <summary>
    ''' Converts CRAC heat rejection, CRAC performance curves, supplemental cooler capacities and
    ''' their curves to cpUnit. Values go out through returntoWatt and back through
    ''' returnCCapUsingUnit.
    ''' </summary>
    Public Function changetheCCapUnit(ByVal id As Integer)
        ' The text is converted under the combo box index it was entered with, so this must run
        ' before the next line resets that index.
        heatrejecInput.Text = returnCCapUsingUnit(returntoWatt(heatrejecInput.Text, heatrejecUnit.SelectedIndex), cpUnit)
        heatrejecUnit.SelectedIndex = cpUnit
        Dim i As Integer
        For i = 0 To crack_count - 1
            If crackObject(i).flag = True Then
                crackObject(i).heatRejec = returnCCapUsingUnit(returntoWatt(crackObject(i).heatRejec, crackObject(i).heatRejecUnit), cpUnit)
                crackObject(i).heatRejecUnit = cpUnit
                Dim k As Integer
                ' Curve points use the curve-wide heatu unit. data2 holds a capacity only for
                ' method 0 and is left to changetheTempUnit for methods 1 and 2, while data4 is
                ' converted for every method.
                For k = 0 To crackObject(i).pCurve.num - 1
                    If crackObject(i).pCurve.method = 0 Then
                        crackObject(i).pCurve.data2(k) = returnCCapUsingUnit(returntoWatt(crackObject(i).pCurve.data2(k), crackObject(i).pCurve.heatu), cpUnit)
                    End If
                    crackObject(i).pCurve.data4(k) = returnCCapUsingUnit(returntoWatt(crackObject(i).pCurve.data4(k), crackObject(i).pCurve.heatu), cpUnit)
                Next
                ' heatu is shared by all points, so it is set once after the loop. Setting it
                ' inside the loop would make later points convert from the new unit instead of the
                ' old one.
                crackObject(i).pCurve.heatu = cpUnit
            End If
        Next

        createSupCoolCap.Text = returnCCapUsingUnit(returntoWatt(createSupCoolCap.Text, createSupCoolCapUnit.SelectedIndex), cpUnit)
        createSupCoolCapUnit.SelectedIndex = cpUnit

        For i = 0 To SupCool_count - 1
            If SupCoolobject(i).flag = True Then
                Dim j As Integer
                ' When inds is True, each of the num entries has its own unit and is converted
                ' separately. Otherwise only entry 0 is converted, once on each of the num passes.
                ' After the first pass its unit already equals cpUnit, so later passes convert
                ' from cpUnit to cpUnit. With num equal to 0, entry 0 is not touched.
                For j = 0 To SupCoolobject(i).num - 1
                    If SupCoolobject(i).inds = True Then
                        SupCoolobject(i).coolCap(j) = returnCCapUsingUnit(returntoWatt(SupCoolobject(i).coolCap(j), SupCoolobject(i).coolCapUnit(j)), cpUnit)
                        SupCoolobject(i).coolCapUnit(j) = cpUnit
                    Else
                        SupCoolobject(i).coolCap(0) = returnCCapUsingUnit(returntoWatt(SupCoolobject(i).coolCap(0), SupCoolobject(i).coolCapUnit(0)), cpUnit)
                        SupCoolobject(i).coolCapUnit(0) = cpUnit
                    End If
                Next
                Dim k As Integer
                For k = 0 To SupCoolobject(i).pcurve.num - 1
                    If SupCoolobject(i).pcurve.method = 0 Then
                        SupCoolobject(i).pcurve.data2(k) = returnCCapUsingUnit(returntoWatt(SupCoolobject(i).pcurve.data2(k), SupCoolobject(i).pcurve.heatu), cpUnit)
                    End If
                    SupCoolobject(i).pcurve.data4(k) = returnCCapUsingUnit(returntoWatt(SupCoolobject(i).pcurve.data4(k), SupCoolobject(i).pcurve.heatu), cpUnit)
                Next
                ' Set after all points are read, for the same reason as the CRAC curve above.
                SupCoolobject(i).pcurve.heatu = cpUnit
            End If
        Next

    End Function

    ''' <summary>
    ''' Uses the same steps as the heat capacity routine, with pwUnit as the target, for rack heat
    ''' loads and block heat generation. Power and capacity share returntoWatt and
    ''' returnCCapUsingUnit.
    ''' </summary>
    Public Function changethePowUnit(ByVal id As Integer)
        RackHeatLoadInput.Text = returnCCapUsingUnit(returntoWatt(RackHeatLoadInput.Text, RackHeatLoadUnit.SelectedIndex), pwUnit)
        RackHeatLoadUnit.SelectedIndex = pwUnit

        Dim i, j As Integer
        For i = 0 To rack_count - 1
            If rackObject(i).flag = True Then
                ' The inds rule matches the supplemental coolers: per-entry units when True, only
                ' entry 0 when False, and nothing when num is 0.
                For j = 0 To rackObject(i).num - 1
                    If rackObject(i).inds = True Then
                        rackObject(i).heatload(j) = returnCCapUsingUnit(returntoWatt(rackObject(i).heatload(j), rackObject(i).heatloadunit(j)), pwUnit)
                        rackObject(i).heatloadunit(j) = pwUnit
                    Else
                        rackObject(i).heatload(0) = returnCCapUsingUnit(returntoWatt(rackObject(i).heatload(0), rackObject(i).heatloadunit(0)), pwUnit)
                        rackObject(i).heatloadunit(0) = pwUnit
                    End If
                Next
            End If
        Next

        blockheatgenInput.Text = returnCCapUsingUnit(returntoWatt(blockheatgenInput.Text, blockheatgenUnit.SelectedIndex), pwUnit)
        blockheatgenUnit.SelectedIndex = pwUnit

        For i = 0 To block_count - 1
            If blockObject(i).flag = True Then
                ' Each block keeps a single heat value, so it is converted once and its unit
                ' replaced.
                blockObject(i).heat = returnCCapUsingUnit(returntoWatt(blockObject(i).heat, blockObject(i).heatUnit), pwUnit)
                blockObject(i).heatUnit = pwUnit
            End If
        Next

    End Function

    ''' <summary>
    ''' Converts a flow already in the base unit that returnFlowtoSi gives into unit index id. For
    ''' id 0 the value is multiplied by 2118.88 and rounded to a whole number: 0.5 gives 1059.44,
    ''' then 1059. For id 1, and for any other id, the value is kept as is. The final Round keeps
    ''' three decimals, so 1.23456 returns 1.235.
    ''' </summary>
    Public Function returnFlowUsingUnit(ByVal val As Double, ByVal id As Integer)
        Select Case id
            Case 1
                val = 1 * val
            Case 0
                ' Math.Round rounds exact midpoints to the even digit by default, so a product of
                ' 1058.5 becomes 1058 while 1059.5 becomes 1060.
                val = Round(val * 2118.88)

        End Select
        Return Round(val, 3)
    End Function

    ''' <summary>
    ''' Converts the airflow of CRACs, racks, supplemental coolers and blocks, plus their create
    ''' fields, to frUnit. Each value goes in through returnFlowtoSi with its current unit and out
    ''' through returnFlowUsingUnit. For id 0 the outward step drops the fraction, so those values
    ''' lose precision each time the unit is changed.
    ''' </summary>
    Public Function changetheFlowUnit(ByVal id As Integer)
        crackaflowInput.Text = returnFlowUsingUnit(returnFlowtoSi(crackaflowInput.Text, crackaflowUnit.SelectedIndex), frUnit)
        crackaflowUnit.SelectedIndex = frUnit
        Dim i As Integer

        For i = 0 To crack_count - 1
            If crackObject(i).flag = True Then
                ' The value is converted under the old airFlowUnit before that unit is replaced,
                ' so swapping these two lines would convert from the target unit.
                crackObject(i).airFlow = returnFlowUsingUnit(returnFlowtoSi(crackObject(i).airFlow, crackObject(i).airFlowUnit), frUnit)
                crackObject(i).airFlowUnit = frUnit
            End If
        Next
        RackAirFlowInput.Text = returnFlowUsingUnit(returnFlowtoSi(RackAirFlowInput.Text, RackAirFlowUnit.SelectedIndex), frUnit)
        RackAirFlowUnit.SelectedIndex = frUnit

        Dim j As Integer
        For i = 0 To rack_count - 1
            If rackObject(i).flag = True Then
                For j = 0 To rackObject(i).num - 1
                    If rackObject(i).inds = True Then
                        ' Per-entry flow units when inds is True. Otherwise entry 0 is revisited
                        ' on each of the num passes, as in the capacity routine.
                        rackObject(i).flowRate(j) = returnFlowUsingUnit(returnFlowtoSi(rackObject(i).flowRate(j), rackObject(i).flowRateUnit(j)), frUnit)
                        rackObject(i).flowRateUnit(j) = frUnit
                    Else
                        rackObject(i).flowRate(0) = returnFlowUsingUnit(returnFlowtoSi(rackObject(i).flowRate(0), rackObject(i).flowRateUnit(0)), frUnit)
                        rackObject(i).flowRateUnit(0) = frUnit
                    End If
                Next
            End If

        Next

        createSupFlowRate.Text = returnFlowUsingUnit(returnFlowtoSi(createSupFlowRate.Text, createSupFlowRateunit.SelectedIndex), frUnit)
        createSupFlowRateunit.SelectedIndex = frUnit


        For i = 0 To SupCool_count - 1
            If SupCoolobject(i).flag = True Then
                Dim k As Integer
                For k = 0 To SupCoolobject(i).num - 1
                    If SupCoolobject(i).inds = True Then
                        ' Supplemental coolers keep per-entry flow units, following the same inds
                        ' rule as racks.
                        SupCoolobject(i).flowRate(k) = returnFlowUsingUnit(returnFlowtoSi(SupCoolobject(i).flowRate(k), SupCoolobject(i).flowRateUnit(k)), frUnit)
                        SupCoolobject(i).flowRateUnit(k) = frUnit
                    Else
                        SupCoolobject(i).flowRate(0) = returnFlowUsingUnit(returnFlowtoSi(SupCoolobject(i).flowRate(0), SupCoolobject(i).flowRateUnit(0)), frUnit)
                        SupCoolobject(i).flowRateUnit(0) = frUnit
                    End If
                Next
            End If

        Next

        createblockflowRate.Text = returnFlowUsingUnit(returnFlowtoSi(createblockflowRate.Text, createblockflowRateUnit.SelectedIndex), frUnit)
        createblockflowRateUnit.SelectedIndex = frUnit

        For i = 0 To block_count - 1
            If blockObject(i).flag = True Then
                ' Each block has one flow value and one unit.
                blockObject(i).flow = returnFlowUsingUnit(returnFlowtoSi(blockObject(i).flow, blockObject(i).flowUnit), frUnit)
                blockObject(i).flowUnit = frUnit
            End If
        Next

    End Function

    ' The following procedures are changing the unit of properties when units are changed.

    Public Function changetheTempUnit(ByVal id As Integer)
        ' Two target units are used. id covers supply temperatures and drops of CRAC units,
        ' supplemental coolers and the create fields for them. tmUnit covers thermostats,
        ' performance curves, rack rises and room temperature. Absolute values go through
        ' returntokelvinAbsolute and returntempusingUnitAbsolute, while drops and rises go through
        ' returntoKelvin and returntempusingUnit. Each field must keep its pair.
        supTempInput.Text = returntempusingUnitAbsolute(returntokelvinAbsolute(supTempInput.Text, supTempUnit.SelectedIndex), id)
        ' The drop is converted under tempdropUnit before either combo box is reset, so each
        ' conversion reads the unit the text was entered in.
        temdropInput.Text = returntempusingUnit(returntoKelvin(temdropInput.Text, tempdropUnit.SelectedIndex), id)
        tempdropUnit.SelectedIndex = id
        supTempUnit.SelectedIndex = id


        ' The thermostat fields follow tmUnit, not id, matching the thermostat values stored on
        ' each CRAC below.
        editthermotemp.Text = returntempusingUnitAbsolute(returntokelvinAbsolute(editthermotemp.Text, editthermotempUnit.SelectedIndex), tmUnit)
        editthermotempUnit.SelectedIndex = tmUnit

        createthermotemp.Text = returntempusingUnitAbsolute(returntokelvinAbsolute(createthermotemp.Text, createthermotempUnit.SelectedIndex), tmUnit)
        createthermotempUnit.SelectedIndex = tmUnit
        Dim i As Integer
        Dim j As Integer

        For i = 0 To crack_count - 1
            If crackObject(i).flag = True Then
                crackObject(i).supTemp = returntempusingUnitAbsolute(returntokelvinAbsolute(crackObject(i).supTemp, crackObject(i).supTempUnit), id)
                crackObject(i).supTempUnit = id
                ' Supply temperature and drop both target id but use different pairs, so an offset
                ' between units shifts the supply value and not the drop.
                crackObject(i).tempDrop = returntempusingUnit(returntoKelvin(crackObject(i).tempDrop, crackObject(i).tempDropUnit), id)
                crackObject(i).tempDropUnit = id
                crackObject(i).thermoStat = returntempusingUnitAbsolute(returntokelvinAbsolute(crackObject(i).thermoStat, crackObject(i).thermoStatUnit), tmUnit)
                crackObject(i).thermoStatUnit = tmUnit
                crackObject(i).pCurve.tstat = returntempusingUnitAbsolute(returntokelvinAbsolute(crackObject(i).pCurve.tstat, crackObject(i).pCurve.tstatu), tmUnit)
                crackObject(i).pCurve.tstatu = tmUnit
                ' Curve columns carry different units. data1 uses retu, data3 uses tempu and data5
                ' uses dropu. For method 1, data2 is an absolute temperature under tempu. For
                ' method 2 it is a difference under dropu. Otherwise it is left to
                ' changetheCCapUnit, which converts it as a capacity for method 0.
                For j = 0 To crackObject(i).pCurve.num - 1
                    crackObject(i).pCurve.data1(j) = returntempusingUnitAbsolute(returntokelvinAbsolute(crackObject(i).pCurve.data1(j), crackObject(i).pCurve.retu), tmUnit)
                    If crackObject(i).pCurve.method = 1 Then
                        crackObject(i).pCurve.data2(j) = returntempusingUnitAbsolute(returntokelvinAbsolute(crackObject(i).pCurve.data2(j), crackObject(i).pCurve.tempu), tmUnit)
                    End If
                    If crackObject(i).pCurve.method = 2 Then
                        crackObject(i).pCurve.data2(j) = returntempusingUnit(returntoKelvin(crackObject(i).pCurve.data2(j), crackObject(i).pCurve.dropu), tmUnit)
                    End If
                    crackObject(i).pCurve.data3(j) = returntempusingUnitAbsolute(returntokelvinAbsolute(crackObject(i).pCurve.data3(j), crackObject(i).pCurve.tempu), tmUnit)
                    crackObject(i).pCurve.data5(j) = returntempusingUnit(returntoKelvin(crackObject(i).pCurve.data5(j), crackObject(i).pCurve.dropu), tmUnit)
                Next
                ' The three curve unit fields are set only after every point is converted, since
                ' each point reads them as its source units.
                crackObject(i).pCurve.tempu = tmUnit
                crackObject(i).pCurve.dropu = tmUnit
                crackObject(i).pCurve.retu = tmUnit
            End If
        Next

        ' Rack rises are differences and follow tmUnit, not id.
        RackTempRiseInput.Text = returntempusingUnit(returntoKelvin(RackTempRiseInput.Text, RackTempRiseUnit.SelectedIndex), tmUnit)
        RackTempRiseUnit.SelectedIndex = tmUnit
        createRackExpectRise.Text = returntempusingUnit(returntoKelvin(createRackExpectRise.Text, createRackExpectRiseunit.SelectedIndex), tmUnit)
        createRackExpectRiseunit.SelectedIndex = tmUnit

        For i = 0 To rack_count - 1
            If rackObject(i).flag = True Then
                For j = 0 To rackObject(i).num - 1
                    If rackObject(i).inds = True Then
                        ' When inds is True, each entry's rise and expected rise carry their own
                        ' units. Otherwise only entry 0 is converted, once on each of the num
                        ' passes.
                        rackObject(i).tempRise(j) = returntempusingUnit(returntoKelvin(rackObject(i).tempRise(j), rackObject(i).tempRiseunit(j)), tmUnit)
                        rackObject(i).tempRiseunit(j) = tmUnit
                        rackObject(i).expectrise(j) = returntempusingUnit(returntoKelvin(rackObject(i).expectrise(j), rackObject(i).expectriseunit(j)), tmUnit)
                        rackObject(i).expectriseunit(j) = tmUnit
                    Else
                        rackObject(i).tempRise(0) = returntempusingUnit(returntoKelvin(rackObject(i).tempRise(0), rackObject(i).tempRiseunit(0)), tmUnit)
                        rackObject(i).tempRiseunit(0) = tmUnit
                        rackObject(i).expectrise(0) = returntempusingUnit(returntoKelvin(rackObject(i).expectrise(0), rackObject(i).expectriseunit(0)), tmUnit)
                        rackObject(i).expectriseunit(0) = tmUnit
                    End If
                Next
            End If
        Next
        ' The create fields for supplemental coolers follow id, the same target as the CRAC supply
        ' temperature and drop.
        createSupSupTemp.Text = returntempusingUnitAbsolute(returntokelvinAbsolute(createSupSupTemp.Text, createSupSupTempUnit.SelectedIndex), id)
        createSupSupTempUnit.SelectedIndex = id
        createSupTempDrop.Text = returntempusingUnit(returntoKelvin(createSupTempDrop.Text, createSupTempDropUnit.SelectedIndex), id)
        createSupTempDropUnit.SelectedIndex = id

        For i = 0 To SupCool_count - 1
            If SupCoolobject(i).flag = True Then
                Dim k As Integer
                For k = 0 To SupCoolobject(i).num - 1
                    If SupCoolobject(i).inds = True Then
                        ' Supply temperature is absolute and drop is a difference, each with its
                        ' own unit array indexed like the values.
                        SupCoolobject(i).supTemp(k) = returntempusingUnitAbsolute(returntokelvinAbsolute(SupCoolobject(i).supTemp(k), SupCoolobject(i).supTempUnit(k)), id)
                        SupCoolobject(i).supTempUnit(k) = id
                        SupCoolobject(i).tempDrop(k) = returntempusingUnit(returntoKelvin(SupCoolobject(i).tempDrop(k), SupCoolobject(i).tempDropUnit(k)), id)
                        SupCoolobject(i).tempDropUnit(k) = id
                    Else
                        SupCoolobject(i).supTemp(0) = returntempusingUnitAbsolute(returntokelvinAbsolute(SupCoolobject(i).supTemp(0), SupCoolobject(i).supTempUnit(0)), id)
                        SupCoolobject(i).supTempUnit(0) = id
                        SupCoolobject(i).tempDrop(0) = returntempusingUnit(returntoKelvin(SupCoolobject(i).tempDrop(0), SupCoolobject(i).tempDropUnit(0)), id)
                        SupCoolobject(i).tempDropUnit(0) = id
                    End If
                Next
                ' Supplemental cooler curves follow tmUnit with the same column rules as the CRAC
                ' curves, even though these coolers' supply temperatures and drops above follow
                ' id.
                SupCoolobject(i).pcurve.tstat = returntempusingUnitAbsolute(returntokelvinAbsolute(SupCoolobject(i).pcurve.tstat, SupCoolobject(i).pcurve.tstatu), tmUnit)
                SupCoolobject(i).pcurve.tstatu = tmUnit
                Dim pc As Integer
                For pc = 0 To SupCoolobject(i).pcurve.num - 1
                    SupCoolobject(i).pcurve.data1(pc) = returntempusingUnitAbsolute(returntokelvinAbsolute(SupCoolobject(i).pcurve.data1(pc), SupCoolobject(i).pcurve.retu), tmUnit)
                    If SupCoolobject(i).pcurve.method = 1 Then
                        SupCoolobject(i).pcurve.data2(pc) = returntempusingUnitAbsolute(returntokelvinAbsolute(SupCoolobject(i).pcurve.data2(pc), SupCoolobject(i).pcurve.tempu), tmUnit)
                    End If
                    If SupCoolobject(i).pcurve.method = 2 Then
                        SupCoolobject(i).pcurve.data2(pc) = returntempusingUnit(returntoKelvin(SupCoolobject(i).pcurve.data2(pc), SupCoolobject(i).pcurve.dropu), tmUnit)
                    End If
                    SupCoolobject(i).pcurve.data3(pc) = returntempusingUnitAbsolute(returntokelvinAbsolute(SupCoolobject(i).pcurve.data3(pc), SupCoolobject(i).pcurve.tempu), tmUnit)
                    SupCoolobject(i).pcurve.data5(pc) = returntempusingUnit(returntoKelvin(SupCoolobject(i).pcurve.data5(pc), SupCoolobject(i).pcurve.dropu), tmUnit)
                Next
                ' Unit fields are replaced after the point loop, so every point was converted from
                ' the old units.
                SupCoolobject(i).pcurve.tempu = tmUnit
                SupCoolobject(i).pcurve.dropu = tmUnit
                SupCoolobject(i).pcurve.retu = tmUnit
            End If
        Next
        ' The room temperature is kept in a field rather than a text box. It is an absolute value,
        ' so it goes through the absolute pair and is stored with tmUnit.
        AdroomTemp = returntempusingUnitAbsolute(returntokelvinAbsolute(AdroomTemp, AdroomTempUnit), tmUnit)
        AdroomTempUnit = tmUnit
    End Function

End Class
