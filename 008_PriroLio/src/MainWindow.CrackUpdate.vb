' Copies the crack editor's inputs into the crackObject entry at crack_count and builds that
' entry's drawing pieces at the given origin. Values flow from the form controls and from the
' shared LoadCurve, LoadSpec, CracLibSpeciModule and CracSpeciModule state into the entry.
' Positions and sizes are converted to feet by unit index and then scaled by convertGraphLength
' before addArrow, drawtext_crac, drawrec_crac and createCrackObject draw with them. The room
' height read through objRoom caps the entered height. crack_count and Crac_id must index existing
' entries, and LoadCurve and LoadSpec must already hold this entry's curve and inlet and outlet
' data.
Option Strict Off
Option Explicit On
Imports System.Drawing.Drawing2D
Imports Welvoro.CoolSim
Imports System.Data.OleDb
Imports PriroLio.GraphicObjects
Imports PriroLio.GraphicsSurface

Partial Public Class MainWindow
	Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Overwrites every editable field of crackObject(crack_count) from the dialog, then rebuilds
    ''' its arrow, label, rectangle and region at org_x, org_y. Each text box goes through CDbl,
    ''' which throws InvalidCastException on non-numeric text. If that happens, the entry stays
    ''' partly updated, because the fields before the failing conversion have already been written.
    ''' </summary>
    Sub crackupdate(ByVal org_x As Double, ByVal org_y As Double)
        Dim crackno As Integer = 0
        ' Room height in the same base unit that returntofeetindex produces for the entered crack
        ' height, so the two can be compared directly.
        Dim maxCrackHgh As Double = returnToFeet(objRoom.RoomHeight, objRoom.RoomHUnit)

        crackObject(crack_count).remove_ext = createCrackRemoveExt.Checked
        crackObject(crack_count).name = crackName.Text
        crackObject(crack_count).loc = crac_Loc
        crackObject(crack_count).XPos = CDbl(crackX.Text)
        crackObject(crack_count).YPos = CDbl(crackY.Text)
        crackObject(crack_count).Len = CDbl(crackLength.Text)
        crackObject(crack_count).Wid = CDbl(crackWidth.Text)
        ' Clamps the height to one unit below the room height, and the test also fires when the
        ' two are equal. For example, if the room converts to 10 and the entry converts to 10 or
        ' more, the box is rewritten as returnUsingUnit(9, index). Hgh then reads the corrected
        ' text, in the unit the user selected.
        If returntofeetindex(CDbl(crackHeight.Text), crackHghUnit.SelectedIndex) >= maxCrackHgh Then
            crackHeight.Text = returnUsingUnit(maxCrackHgh - 1, crackHghUnit.SelectedIndex)
        End If
        crackObject(crack_count).Hgh = CDbl(crackHeight.Text)
        crackObject(crack_count).Xunit = crackXUnit.SelectedIndex
        crackObject(crack_count).Yunit = CrackYUnit.SelectedIndex
        crackObject(crack_count).lenUnit = crackLenUnit.SelectedIndex
        crackObject(crack_count).widUnit = crackWidUnit.SelectedIndex
        crackObject(crack_count).hghUnit = crackHghUnit.SelectedIndex
        crackObject(crack_count).CrackStatus = crackStatus.SelectedIndex
        crackObject(crack_count).coilstat = createcrackCoilstatus.Checked
        crackObject(crack_count).Frontflowdir = createFrontflowDir.SelectedItem
        ' The entry's loc ends as 1, and that is the value drawtext_crac and drawrec_crac receive
        ' further down.
        crackObject(crack_count).loc = 1
        crackObject(crack_count).visiblility = True

        ' When a library type is present, its name and type are copied. Otherwise the entry is
        ' marked User Defined, with udef set and library name "New". That type string later
        ' decides whether the library spec flags replace the ones chosen below.
        If Not libType = Nothing Then
            crackObject(crack_count).cracLib = libName
            crackObject(crack_count).cracLibType = libType
        Else
            crackObject(crack_count).cracLibType = "User Defined"
            crackObject(crack_count).udef = True
            crackObject(crack_count).cracLib = "New"
        End If

        crackObject(crack_count).turningVane = VaneselectionBttn.CheckState
        ' FlowType is only assigned further down, from raisedFloor, so the value tested here is
        ' whatever this entry held before this call.
        If (crackObject(crack_count).turningVane = True Or crackObject(crack_count).FlowType = 1) Then

            ' Direction and vane height are stored only on this path. The vane height keeps its
            ' own unit index and is not converted like the position and size are.
            crackObject(crack_count).FlowDirection = curvedDirInput.SelectedItem
            crackObject(crack_count).TurningVaneHgh = CDbl(txtVaneHgh.Text)
            crackObject(crack_count).TurninhVaneHghUnit = cmbVaneHghUnit.SelectedIndex

        Else
            ' Without a vane, FlowDirection is zeroed, and that zero is what createCrackObject
            ' receives.
            crackObject(crack_count).FlowDirection = 0
        End If

        ' Air flow is stored as typed, with its unit index, and no conversion is applied.
        crackObject(crack_count).airFlow = CDbl(crackaflowInput.Text)
        crackObject(crack_count).airFlowUnit = crackaflowUnit.SelectedIndex
        crackObject(crack_count).ccSpec = crackccSpecificInput.SelectedIndex


        ' The four cases copy the same data and differ only in which one of libcool, libtempdrop,
        ' libperform and libsuptemp they set. If the selection is -1 or any other value, no case
        ' runs, so the flags, heat inputs and pCurve keep their previous contents.
        Select Case crackObject(crack_count).ccSpec

            Case 0
                crackObject(crack_count).libcool = True
                crackObject(crack_count).libtempdrop = False
                crackObject(crack_count).libperform = False
                crackObject(crack_count).libsuptemp = False

                crackObject(crack_count).heatRejec = CDbl(heatrejecInput.Text)
                crackObject(crack_count).heatRejecUnit = heatrejecUnit.SelectedIndex
                crackObject(crack_count).tempDrop = CDbl(temdropInput.Text)
                crackObject(crack_count).tempDropUnit = tempdropUnit.SelectedIndex
                crackObject(crack_count).supTemp = CDbl(supTempInput.Text)
                crackObject(crack_count).supTempUnit = supTempUnit.SelectedIndex
                crackObject(crack_count).thermoStat = CDbl(createthermotemp.Text)
                crackObject(crack_count).thermoStatUnit = createthermotempUnit.SelectedIndex

                ' The curve header comes from the shared LoadCurve, so LoadCurve must describe
                ' this entry's performance curve before the call.
                crackObject(crack_count).pCurve.num = LoadCurve.num
                crackObject(crack_count).pCurve.method = LoadCurve.method
                crackObject(crack_count).pCurve.flowRate = LoadCurve.flowRate
                crackObject(crack_count).pCurve.flowRateUnit = LoadCurve.flowRateUnit
                crackObject(crack_count).pCurve.method = LoadCurve.method
                crackObject(crack_count).pCurve.tstat = LoadCurve.tstat
                crackObject(crack_count).pCurve.tstatu = LoadCurve.tstatu
                crackObject(crack_count).pCurve.retu = LoadCurve.retu
                crackObject(crack_count).pCurve.tempu = LoadCurve.tempu
                crackObject(crack_count).pCurve.dropu = LoadCurve.dropu
                crackObject(crack_count).pCurve.heatu = LoadCurve.heatu

                ' ReDim num creates num+1 slots and discards the old contents. For example, num =
                ' 5 gives six slots, and the loop fills indices 0 to 4, leaving the last slot at
                ' its default. With num = 0, the loop does not run.
                ReDim crackObject(crack_count).pCurve.data1(crackObject(crack_count).pCurve.num)
                ReDim crackObject(crack_count).pCurve.data2(crackObject(crack_count).pCurve.num)
                ReDim crackObject(crack_count).pCurve.data3(crackObject(crack_count).pCurve.num)
                ReDim crackObject(crack_count).pCurve.data4(crackObject(crack_count).pCurve.num)
                ReDim crackObject(crack_count).pCurve.data5(crackObject(crack_count).pCurve.num)
                ReDim crackObject(crack_count).pCurve.atu(crackObject(crack_count).pCurve.num)
                ReDim crackObject(crack_count).pCurve.hru(crackObject(crack_count).pCurve.num)
                ReDim crackObject(crack_count).pCurve.stu(crackObject(crack_count).pCurve.num)
                ReDim crackObject(crack_count).pCurve.tdu(crackObject(crack_count).pCurve.num)

                For kk As Integer = 0 To crackObject(crack_count).pCurve.num - 1
                    crackObject(crack_count).pCurve.data1(kk) = LoadCurve.data1(kk)
                    crackObject(crack_count).pCurve.data2(kk) = LoadCurve.data2(kk)
                    crackObject(crack_count).pCurve.data3(kk) = LoadCurve.data3(kk)
                    crackObject(crack_count).pCurve.data4(kk) = LoadCurve.data4(kk)
                    crackObject(crack_count).pCurve.data5(kk) = LoadCurve.data5(kk)
                    crackObject(crack_count).pCurve.atu(kk) = LoadCurve.atu(kk)
                    ' Only the unit array matching the method is filled: 0 fills hru, 1 fills stu
                    ' and 2 fills tdu. The other two remain freshly ReDimmed defaults.
                    If crackObject(crack_count).pCurve.method = 0 Then crackObject(crack_count).pCurve.hru(kk) = LoadCurve.hru(kk)
                    If crackObject(crack_count).pCurve.method = 1 Then crackObject(crack_count).pCurve.stu(kk) = LoadCurve.stu(kk)
                    If crackObject(crack_count).pCurve.method = 2 Then crackObject(crack_count).pCurve.tdu(kk) = LoadCurve.tdu(kk)
                Next


            ' Same copy as the cooling case, but flags the temperature-drop spec.
            Case 1
                crackObject(crack_count).libcool = False
                crackObject(crack_count).libtempdrop = True
                crackObject(crack_count).libperform = False
                crackObject(crack_count).libsuptemp = False

                crackObject(crack_count).heatRejec = CDbl(heatrejecInput.Text)
                crackObject(crack_count).heatRejecUnit = heatrejecUnit.SelectedIndex
                crackObject(crack_count).tempDrop = CDbl(temdropInput.Text)
                crackObject(crack_count).tempDropUnit = tempdropUnit.SelectedIndex
                crackObject(crack_count).supTemp = CDbl(supTempInput.Text)
                crackObject(crack_count).supTempUnit = supTempUnit.SelectedIndex
                crackObject(crack_count).thermoStat = CDbl(createthermotemp.Text)
                crackObject(crack_count).thermoStatUnit = createthermotempUnit.SelectedIndex

                ' As in the first case, LoadCurve supplies the header and num sets the array
                ' sizes.
                crackObject(crack_count).pCurve.num = LoadCurve.num
                crackObject(crack_count).pCurve.method = LoadCurve.method
                crackObject(crack_count).pCurve.flowRate = LoadCurve.flowRate
                crackObject(crack_count).pCurve.flowRateUnit = LoadCurve.flowRateUnit
                crackObject(crack_count).pCurve.method = LoadCurve.method
                crackObject(crack_count).pCurve.tstat = LoadCurve.tstat
                crackObject(crack_count).pCurve.tstatu = LoadCurve.tstatu
                crackObject(crack_count).pCurve.retu = LoadCurve.retu
                crackObject(crack_count).pCurve.tempu = LoadCurve.tempu
                crackObject(crack_count).pCurve.dropu = LoadCurve.dropu
                crackObject(crack_count).pCurve.heatu = LoadCurve.heatu

                ReDim crackObject(crack_count).pCurve.data1(crackObject(crack_count).pCurve.num)
                ReDim crackObject(crack_count).pCurve.data2(crackObject(crack_count).pCurve.num)
                ReDim crackObject(crack_count).pCurve.data3(crackObject(crack_count).pCurve.num)
                ReDim crackObject(crack_count).pCurve.data4(crackObject(crack_count).pCurve.num)
                ReDim crackObject(crack_count).pCurve.data5(crackObject(crack_count).pCurve.num)

                ReDim crackObject(crack_count).pCurve.atu(crackObject(crack_count).pCurve.num)
                ReDim crackObject(crack_count).pCurve.hru(crackObject(crack_count).pCurve.num)
                ReDim crackObject(crack_count).pCurve.stu(crackObject(crack_count).pCurve.num)
                ReDim crackObject(crack_count).pCurve.tdu(crackObject(crack_count).pCurve.num)

                For kk As Integer = 0 To crackObject(crack_count).pCurve.num - 1
                    crackObject(crack_count).pCurve.data1(kk) = LoadCurve.data1(kk)
                    crackObject(crack_count).pCurve.data2(kk) = LoadCurve.data2(kk)
                    crackObject(crack_count).pCurve.data3(kk) = LoadCurve.data3(kk)
                    crackObject(crack_count).pCurve.data4(kk) = LoadCurve.data4(kk)
                    crackObject(crack_count).pCurve.data5(kk) = LoadCurve.data5(kk)
                    crackObject(crack_count).pCurve.atu(kk) = LoadCurve.atu(kk)
                    ' Method selects which of hru, stu or tdu receives the copied units.
                    If crackObject(crack_count).pCurve.method = 0 Then crackObject(crack_count).pCurve.hru(kk) = LoadCurve.hru(kk)
                    If crackObject(crack_count).pCurve.method = 1 Then crackObject(crack_count).pCurve.stu(kk) = LoadCurve.stu(kk)
                    If crackObject(crack_count).pCurve.method = 2 Then crackObject(crack_count).pCurve.tdu(kk) = LoadCurve.tdu(kk)
                Next


            ' Same copy again, flagging the performance spec.
            Case 2

                crackObject(crack_count).libcool = False
                crackObject(crack_count).libtempdrop = False
                crackObject(crack_count).libperform = True
                crackObject(crack_count).libsuptemp = False

                crackObject(crack_count).heatRejec = CDbl(heatrejecInput.Text)
                crackObject(crack_count).heatRejecUnit = heatrejecUnit.SelectedIndex
                crackObject(crack_count).tempDrop = CDbl(temdropInput.Text)
                crackObject(crack_count).tempDropUnit = tempdropUnit.SelectedIndex
                crackObject(crack_count).supTemp = CDbl(supTempInput.Text)
                crackObject(crack_count).supTempUnit = supTempUnit.SelectedIndex
                crackObject(crack_count).thermoStat = CDbl(createthermotemp.Text)
                crackObject(crack_count).thermoStatUnit = createthermotempUnit.SelectedIndex

                ' Header copied from LoadCurve, as in the earlier cases.
                crackObject(crack_count).pCurve.num = LoadCurve.num
                crackObject(crack_count).pCurve.method = LoadCurve.method
                crackObject(crack_count).pCurve.flowRate = LoadCurve.flowRate
                crackObject(crack_count).pCurve.flowRateUnit = LoadCurve.flowRateUnit
                crackObject(crack_count).pCurve.method = LoadCurve.method
                crackObject(crack_count).pCurve.tstat = LoadCurve.tstat
                crackObject(crack_count).pCurve.tstatu = LoadCurve.tstatu
                crackObject(crack_count).pCurve.retu = LoadCurve.retu
                crackObject(crack_count).pCurve.tempu = LoadCurve.tempu
                crackObject(crack_count).pCurve.dropu = LoadCurve.dropu
                crackObject(crack_count).pCurve.heatu = LoadCurve.heatu

                ReDim crackObject(crack_count).pCurve.data1(crackObject(crack_count).pCurve.num)
                ReDim crackObject(crack_count).pCurve.data2(crackObject(crack_count).pCurve.num)
                ReDim crackObject(crack_count).pCurve.data3(crackObject(crack_count).pCurve.num)
                ReDim crackObject(crack_count).pCurve.data4(crackObject(crack_count).pCurve.num)
                ReDim crackObject(crack_count).pCurve.data5(crackObject(crack_count).pCurve.num)

                ReDim crackObject(crack_count).pCurve.atu(crackObject(crack_count).pCurve.num)
                ReDim crackObject(crack_count).pCurve.hru(crackObject(crack_count).pCurve.num)
                ReDim crackObject(crack_count).pCurve.stu(crackObject(crack_count).pCurve.num)
                ReDim crackObject(crack_count).pCurve.tdu(crackObject(crack_count).pCurve.num)

                For kk As Integer = 0 To crackObject(crack_count).pCurve.num - 1
                    crackObject(crack_count).pCurve.data1(kk) = LoadCurve.data1(kk)
                    crackObject(crack_count).pCurve.data2(kk) = LoadCurve.data2(kk)
                    crackObject(crack_count).pCurve.data3(kk) = LoadCurve.data3(kk)
                    crackObject(crack_count).pCurve.data4(kk) = LoadCurve.data4(kk)
                    crackObject(crack_count).pCurve.data5(kk) = LoadCurve.data5(kk)
                    crackObject(crack_count).pCurve.atu(kk) = LoadCurve.atu(kk)
                    ' Method selects which of hru, stu or tdu receives the copied units.
                    If crackObject(crack_count).pCurve.method = 0 Then crackObject(crack_count).pCurve.hru(kk) = LoadCurve.hru(kk)
                    If crackObject(crack_count).pCurve.method = 1 Then crackObject(crack_count).pCurve.stu(kk) = LoadCurve.stu(kk)
                    If crackObject(crack_count).pCurve.method = 2 Then crackObject(crack_count).pCurve.tdu(kk) = LoadCurve.tdu(kk)
                Next



            ' Same copy again, flagging the supply-temperature spec.
            Case 3
                crackObject(crack_count).libcool = False
                crackObject(crack_count).libtempdrop = False
                crackObject(crack_count).libperform = False
                crackObject(crack_count).libsuptemp = True

                crackObject(crack_count).heatRejec = CDbl(heatrejecInput.Text)
                crackObject(crack_count).heatRejecUnit = heatrejecUnit.SelectedIndex
                crackObject(crack_count).tempDrop = CDbl(temdropInput.Text)
                crackObject(crack_count).tempDropUnit = tempdropUnit.SelectedIndex
                crackObject(crack_count).supTemp = CDbl(supTempInput.Text)
                crackObject(crack_count).supTempUnit = supTempUnit.SelectedIndex
                crackObject(crack_count).thermoStat = CDbl(createthermotemp.Text)
                crackObject(crack_count).thermoStatUnit = createthermotempUnit.SelectedIndex

                ' Header copied from LoadCurve, as in the earlier cases.
                crackObject(crack_count).pCurve.num = LoadCurve.num
                crackObject(crack_count).pCurve.method = LoadCurve.method
                crackObject(crack_count).pCurve.flowRate = LoadCurve.flowRate
                crackObject(crack_count).pCurve.flowRateUnit = LoadCurve.flowRateUnit
                crackObject(crack_count).pCurve.method = LoadCurve.method
                crackObject(crack_count).pCurve.tstat = LoadCurve.tstat
                crackObject(crack_count).pCurve.tstatu = LoadCurve.tstatu
                crackObject(crack_count).pCurve.retu = LoadCurve.retu
                crackObject(crack_count).pCurve.tempu = LoadCurve.tempu
                crackObject(crack_count).pCurve.dropu = LoadCurve.dropu
                crackObject(crack_count).pCurve.heatu = LoadCurve.heatu

                ReDim crackObject(crack_count).pCurve.data1(crackObject(crack_count).pCurve.num)
                ReDim crackObject(crack_count).pCurve.data2(crackObject(crack_count).pCurve.num)
                ReDim crackObject(crack_count).pCurve.data3(crackObject(crack_count).pCurve.num)
                ReDim crackObject(crack_count).pCurve.data4(crackObject(crack_count).pCurve.num)
                ReDim crackObject(crack_count).pCurve.data5(crackObject(crack_count).pCurve.num)

                ReDim crackObject(crack_count).pCurve.atu(crackObject(crack_count).pCurve.num)
                ReDim crackObject(crack_count).pCurve.hru(crackObject(crack_count).pCurve.num)
                ReDim crackObject(crack_count).pCurve.stu(crackObject(crack_count).pCurve.num)
                ReDim crackObject(crack_count).pCurve.tdu(crackObject(crack_count).pCurve.num)

                For kk As Integer = 0 To crackObject(crack_count).pCurve.num - 1
                    crackObject(crack_count).pCurve.data1(kk) = LoadCurve.data1(kk)
                    crackObject(crack_count).pCurve.data2(kk) = LoadCurve.data2(kk)
                    crackObject(crack_count).pCurve.data3(kk) = LoadCurve.data3(kk)
                    crackObject(crack_count).pCurve.data4(kk) = LoadCurve.data4(kk)
                    crackObject(crack_count).pCurve.data5(kk) = LoadCurve.data5(kk)
                    crackObject(crack_count).pCurve.atu(kk) = LoadCurve.atu(kk)
                    ' Method selects which of hru, stu or tdu receives the copied units.
                    If crackObject(crack_count).pCurve.method = 0 Then crackObject(crack_count).pCurve.hru(kk) = LoadCurve.hru(kk)
                    If crackObject(crack_count).pCurve.method = 1 Then crackObject(crack_count).pCurve.stu(kk) = LoadCurve.stu(kk)
                    If crackObject(crack_count).pCurve.method = 2 Then crackObject(crack_count).pCurve.tdu(kk) = LoadCurve.tdu(kk)
                Next

        End Select

        ' For library entries, the four flags set by the Select Case are replaced by
        ' CracLibSpeciModule's flags, so the choice made in crackccSpecificInput only survives for
        ' User Defined entries. The curve's own three flags come from CracSpeciModule.
        If crackObject(crack_count).cracLibType <> "User Defined" Then
            crackObject(crack_count).libcool = CracLibSpeciModule.libcool
            crackObject(crack_count).libtempdrop = CracLibSpeciModule.libtempdrop
            crackObject(crack_count).libperform = CracLibSpeciModule.libperform
            crackObject(crack_count).libsuptemp = CracLibSpeciModule.libsuptemp

            crackObject(crack_count).pCurve.libcool = CracSpeciModule.libcool
            crackObject(crack_count).pCurve.libsuptemp = CracSpeciModule.libsuptemp
            crackObject(crack_count).pCurve.libtempdrop = CracSpeciModule.libtempdrop
        End If

        ' Records the shared heat_id as this entry's heat method.
        crackObject(crack_count).heattype.met = heat_id

        crackObject(crack_count).color = createCrackColor.BackColor
        crackObject(crack_count).Fill = createCrackFill.CheckState
        crackObject(crack_count).Visible = createCracVisible.CheckState


        ' Converts XPos to feet by unit index. Index 0 is feet, 1 is inches (divided by 12), 2 is
        ' metres, 3 is centimetres and 4 is millimetres. For example, 2 in metres gives 2 × 3.2808
        ' ≈ 6.56 ft. An index outside 0 to 4 leaves the value unchanged.
        Select Case crackXUnit.SelectedIndex
            Case 0
                crackObject(crack_count).XPos = 1 * crackObject(crack_count).XPos
            Case 1
                crackObject(crack_count).XPos = (1 / 12) * crackObject(crack_count).XPos
            Case 2
                crackObject(crack_count).XPos = 3.280839895013123 * crackObject(crack_count).XPos
            Case 3
                crackObject(crack_count).XPos = 0.03280839895013123 * crackObject(crack_count).XPos
            Case 4
                crackObject(crack_count).XPos = 0.0032808398950131233 * crackObject(crack_count).XPos
        End Select

        ' Same foot conversion for YPos, using the Y unit list.
        Select Case CrackYUnit.SelectedIndex

            Case 0
                crackObject(crack_count).YPos = 1 * crackObject(crack_count).YPos
            Case 1
                crackObject(crack_count).YPos = (1 / 12) * crackObject(crack_count).YPos
            Case 2
                crackObject(crack_count).YPos = 3.280839895013123 * crackObject(crack_count).YPos
            Case 3
                crackObject(crack_count).YPos = 0.03280839895013123 * crackObject(crack_count).YPos
            Case 4 'mm
                crackObject(crack_count).YPos = 0.0032808398950131233 * crackObject(crack_count).YPos
        End Select

        ' Same foot conversion for Len. Hgh is not converted and stays in its hghUnit.
        Select Case crackLenUnit.SelectedIndex
            Case 0
                crackObject(crack_count).Len = 1 * crackObject(crack_count).Len
            Case 1
                crackObject(crack_count).Len = (1 / 12) * crackObject(crack_count).Len
            Case 2
                crackObject(crack_count).Len = 3.280839895013123 * crackObject(crack_count).Len
            Case 3
                crackObject(crack_count).Len = 0.03280839895013123 * crackObject(crack_count).Len
            Case 4
                crackObject(crack_count).Len = 0.0032808398950131233 * crackObject(crack_count).Len
        End Select

        ' Same foot conversion for Wid.
        Select Case crackWidUnit.SelectedIndex
            Case 0
                crackObject(crack_count).Wid = 1 * crackObject(crack_count).Wid
            Case 1
                crackObject(crack_count).Wid = (1 / 12) * crackObject(crack_count).Wid
            Case 2
                crackObject(crack_count).Wid = 3.280839895013123 * crackObject(crack_count).Wid
            Case 3
                crackObject(crack_count).Wid = 0.03280839895013123 * crackObject(crack_count).Wid
            Case 4 'mm
                crackObject(crack_count).Wid = 0.0032808398950131233 * crackObject(crack_count).Wid
        End Select


        ' Scales the foot values into drawing units. Every drawing call below receives these
        ' scaled Len and Wid values.
        crackObject(crack_count).XPos = crackObject(crack_count).XPos * convertGraphLength
        crackObject(crack_count).YPos = crackObject(crack_count).YPos * convertGraphLength
        crackObject(crack_count).Len = crackObject(crack_count).Len * convertGraphLength
        crackObject(crack_count).Wid = crackObject(crack_count).Wid * convertGraphLength


        ' The arrow is sized from the scaled width and length and points along FlowDirection.
        ' Without a vane, both direction graphics are cleared.
        If crackObject(crack_count).turningVane Then
            crackObject(crack_count).dirObject = addArrow(org_x, org_y, crackObject(crack_count).Wid, crackObject(crack_count).Len, crackObject(crack_count).FlowDirection)

        Else
            crackObject(crack_count).dirObject = Nothing
            crackObject(crack_count).turobject = Nothing
        End If

        ' Status 0 places the marker 5 units in from the origin, and any other status places it 10
        ' units in. Its diameter is one seventh of the shorter side: for example, Len 70 and Wid
        ' 35 give 5. When Len equals Wid, Len is used.
        If crackObject(crack_count).CrackStatus = 0 Then
            Dim hg As EllipseGraphic

            If crackObject(crack_count).Len > crackObject(crack_count).Wid Then
                hg = New EllipseGraphic(org_x + 5, org_y + 5, crackObject(crack_count).Wid / 7, crackObject(crack_count).Wid / 7)

            Else
                hg = New EllipseGraphic(org_x + 5, org_y + 5, crackObject(crack_count).Len / 7, crackObject(crack_count).Len / 7)

            End If

            ' The fill and line colour left on the marker is the crack's own colour, assigned
            ' after the fixed green.
            hg.LineColor = Color.Green
            hg.FillColor = Color.Green
            hg.LineColor = crackObject(crack_count).color
            hg.FillColor = crackObject(crack_count).color
            hg.Fill = True
            crackObject(crack_count).statObject = Nothing
        Else
            ' Same sizing rule as the status 0 marker, with the larger offset.
            Dim hr As EllipseGraphic

            If crackObject(crack_count).Len > crackObject(crack_count).Wid Then
                hr = New EllipseGraphic(org_x + 10, org_y + 10, crackObject(crack_count).Wid / 7, crackObject(crack_count).Wid / 7)

            Else
                hr = New EllipseGraphic(org_x + 10, org_y + 10, crackObject(crack_count).Len / 7, crackObject(crack_count).Len / 7)

            End If

            ' As above, the crack colour replaces the fixed red.
            hr.LineColor = Color.Red
            hr.FillColor = Color.Red
            hr.LineColor = crackObject(crack_count).color
            hr.FillColor = crackObject(crack_count).color
            hr.Fill = True
            crackObject(crack_count).statObject = Nothing
        End If

        Dim len As Integer
        Dim tname As String
        ' A raised floor gives FlowType 0 and labels the entry with its library type. Otherwise,
        ' FlowType is 2, front flow is forced to "+X", the label reads "Top  Flow" and remove_ext
        ' is forced on, overriding the checkbox read at the start. In both branches, len is the
        ' length of the library type string.
        If raisedFloor.Checked Then
            crackObject(crack_count).FlowType = 0
            len = crackObject(crack_count).cracLibType.Length
            tname = crackObject(crack_count).cracLibType
        Else
            crackObject(crack_count).FlowType = 2
            crackObject(crack_count).Frontflowdir = "+X"
            len = crackObject(crack_count).cracLibType.Length
            tname = "Top  Flow"
            crackObject(crack_count).remove_ext = True
        End If

        ' Both branches above leave FlowType at 0 or 2, so the label is built here from the scaled
        ' size, loc, len and tname.
        If crackObject(crack_count).FlowType = 0 Or crackObject(crack_count).FlowType = 2 Then
            crackObject(crack_count).makeText = drawtext_crac(org_x, org_y, crackObject(crack_count).Len, crackObject(crack_count).Wid, Color.Black, 0, crackObject(crack_count).loc, len, tname)
        Else
            crackObject(crack_count).makeText = Nothing
        End If


        ' Outline rectangle built from the same origin, scaled size and loc as the label.
        crackObject(crack_count).recObject = drawrec_crac(org_x, org_y, crackObject(crack_count).Len, crackObject(crack_count).Wid, Color.Black, 0, crackObject(crack_count).loc)

        If raisedFloor.Checked = True Then

            ' Passes the scaled size, colour, name, status, direction graphics, label, outline,
            ' coil status and flow type together with crack_count to createCrackObject.
            createCrackObject(org_x, org_y, crackObject(crack_count).Len, crackObject(crack_count).Wid, crackObject(crack_count).color, crackObject(crack_count).name, crackObject(crack_count).CrackStatus, crackObject(crack_count).statObject, crackObject(crack_count).turningVane, crackObject(crack_count).dirObject, crackObject(crack_count).FlowDirection, crackObject(crack_count).turobject, crack_count, crackObject(crack_count).recObject, crackObject(crack_count).makeText, crackObject(crack_count).coilstat, crackObject(crack_count).FlowType)
        Else
            createCrackObject(org_x, org_y, crackObject(crack_count).Len, crackObject(crack_count).Wid, crackObject(crack_count).color, crackObject(crack_count).name, crackObject(crack_count).CrackStatus, crackObject(crack_count).statObject, crackObject(crack_count).turningVane, crackObject(crack_count).dirObject, crackObject(crack_count).FlowDirection, crackObject(crack_count).turobject, crack_count, crackObject(crack_count).recObject, crackObject(crack_count).makeText, crackObject(crack_count).coilstat, crackObject(crack_count).FlowType)

        End If


        crackno = crackno + 1

        ' Pat is shared, so it is reset before use. Without the reset, this rectangle would be
        ' added to figures left over from earlier calls. The Double arguments are implicitly
        ' converted to Integer with VB rounding, so a length of 12.5 becomes 12 and 13.5 becomes
        ' 14.
        Pat.Reset()
        Pat.AddRectangle(New System.Drawing.Rectangle(org_x, org_y, crackObject(crack_count).Len, crackObject(crack_count).Wid))

        ' reg stores a Region built from the rectangle path in drawing units.
        crackObject(crack_count).reg = New Region(Pat)
        ' Stores gObject as it stands after the createCrackObject call above.
        crackObject(crack_count).crackGraphicObject = gObject

        ' For floor flow, inlet count, size, units and per-inlet offsets are all copied from
        ' LoadSpec. Arrays get num+1 slots, and only the first num are filled.
        If crackObject(crack_count).FlowType = 0 Then
            crackObject(crack_count).inl.num = LoadSpec.inlet_num
            crackObject(crack_count).inl.len = LoadSpec.inlet_len
            crackObject(crack_count).inl.wid = LoadSpec.inlet_wid
            crackObject(crack_count).inl.lunit = LoadSpec.inlet_lenu
            crackObject(crack_count).inl.wunit = LoadSpec.inlet_widu
            ReDim crackObject(crack_count).inl.offx(crackObject(crack_count).inl.num)
            ReDim crackObject(crack_count).inl.offxu(crackObject(crack_count).inl.num)
            ReDim crackObject(crack_count).inl.offz(crackObject(crack_count).inl.num)
            ReDim crackObject(crack_count).inl.offzu(crackObject(crack_count).inl.num)
            For ii As Integer = 0 To crackObject(crack_count).inl.num - 1
                crackObject(crack_count).inl.offx(ii) = LoadSpec.inlet_offx(ii)
                crackObject(crack_count).inl.offz(ii) = LoadSpec.inlet_offz(ii)
                crackObject(crack_count).inl.offxu(ii) = LoadSpec.inlet_offxu(ii)
                crackObject(crack_count).inl.offzu(ii) = LoadSpec.inlet_offzu(ii)
            Next
        End If


        ' For top flow, the inlet count and size come from LoadSpec, but every offset and offset
        ' unit is set to 0 instead of LoadSpec's values.
        If crackObject(crack_count).FlowType = 2 Then
            crackObject(crack_count).inl.num = LoadSpec.inlet_num
            crackObject(crack_count).inl.len = LoadSpec.inlet_len
            crackObject(crack_count).inl.wid = LoadSpec.inlet_wid
            crackObject(crack_count).inl.lunit = LoadSpec.inlet_lenu
            crackObject(crack_count).inl.wunit = LoadSpec.inlet_widu
            ReDim crackObject(crack_count).inl.offx(crackObject(crack_count).inl.num)
            ReDim crackObject(crack_count).inl.offxu(crackObject(crack_count).inl.num)
            ReDim crackObject(crack_count).inl.offz(crackObject(crack_count).inl.num)
            ReDim crackObject(crack_count).inl.offzu(crackObject(crack_count).inl.num)
            For ii As Integer = 0 To crackObject(crack_count).inl.num - 1
                crackObject(crack_count).inl.offx(ii) = 0
                crackObject(crack_count).inl.offz(ii) = 0
                crackObject(crack_count).inl.offxu(ii) = 0
                crackObject(crack_count).inl.offzu(ii) = 0
            Next
        End If

        ' Outlets are copied from LoadSpec for every flow type, using the same num+1 sizing with
        ' num slots filled.
        crackObject(crack_count).out.num = LoadSpec.outlet_num
        crackObject(crack_count).out.len = LoadSpec.outlet_len
        crackObject(crack_count).out.wid = LoadSpec.outlet_wid
        crackObject(crack_count).out.lunit = LoadSpec.outlet_lenu
        crackObject(crack_count).out.wunit = LoadSpec.outlet_widu
        ReDim crackObject(crack_count).out.offx(crackObject(crack_count).out.num)
        ReDim crackObject(crack_count).out.offxu(crackObject(crack_count).out.num)
        ReDim crackObject(crack_count).out.offz(crackObject(crack_count).out.num)
        ReDim crackObject(crack_count).out.offzu(crackObject(crack_count).out.num)
        For ii As Integer = 0 To crackObject(crack_count).out.num - 1
            crackObject(crack_count).out.offx(ii) = LoadSpec.outlet_offx(ii)
            crackObject(crack_count).out.offz(ii) = LoadSpec.outlet_offz(ii)
            crackObject(crack_count).out.offxu(ii) = LoadSpec.outlet_offxu(ii)
            crackObject(crack_count).out.offzu(ii) = LoadSpec.outlet_offzu(ii)
        Next

        ' Marks the entry as set up.
        crackObject(crack_count).flag = True
        ' Position is taken from the entry at Crac_id and divided by convertGraphLength. When
        ' Crac_id equals crack_count, this returns XPos and YPos to feet, while Len and Wid stay
        ' in drawing units.
        crackObject(crack_count).XPos = crackObject(Crac_id).XPos / convertGraphLength
        crackObject(crack_count).YPos = crackObject(Crac_id).YPos / convertGraphLength

    End Sub

End Class
