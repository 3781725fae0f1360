' Handles rack and tile inputs of the main window: turning the rack builder on or off for the
' current rack, copying a rack's rack builder entries to a newly added rack, checking the adaptive
' tile sensor height against a chosen rack, filtering and unit-converting the sensor and turning
' vane heights, locking CRAC geometry fields, and opening the duct form for CRACs whose FlowType
' is 2. Rack builder data lives in ArrAllRackInfo, a list of Object arrays of RackBuilderVO
' matched by the RackUnitName of their first element, together with each rack's RackBuilderFlag.
' Height boxes hold a number whose unit is a combo index, and a unit change converts the text to
' feet and then to the new unit, using a stored previous index (SensorIndex, VaneHghIndex). Many
' handlers raise one another by setting Checked or SelectedIndex, and several swallow exceptions
' silently.
#Region " Imports "

Imports System.Runtime.Serialization.Formatters.Soap
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Drawing.Printing
Imports System.Math


Imports Welvoro.Comm.Graphics
Imports Welvoro.CoolSim
Imports Welvoro.Comm.Gui
Imports Welvoro.Comm.DynLib
Imports System.Runtime.InteropServices.Marshal
Imports Microsoft.Win32



#End Region

Partial Public Class MainWindow
    Inherits System.Windows.Forms.Form

    ''Rack Name, Type, Height, Vertical Duct Empty [For Cable Utility- Modification]
    Private Sub chbRackBuilder_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkRackBuilder.CheckedChanged
        ' Any exception in this handler is swallowed, so a failure partway leaves whichever
        ' controls were already toggled in their new state.
        Try

            ' Static, so the value lasts between calls and is visible to the nested call that
            ' setting Checked raises.
            Static flag As Integer = 0 ''Variable for checking the condition

            editRackAirflow.Visible = False ''Making the Rack Airflow info invisible in Rack Tab-Page

            If chkRackBuilder.Checked Then

                ''Checking Vertical duct is empty or not
                If editRackVED.Checked = True Or rackObject(Rack_id).cableGraphicObject(0) IsNot Nothing Then
                    ' The builder is refused while the rack has a vertical duct or any first cable
                    ' graphic, because the checked path below replaces the cable arrays.
                    MsgBox("To use RBT(Rack Builder Tool) first remove all cable cutout and vertical duct from Rack", MsgBoxStyle.Critical, "CoolSim")
                    flag = 1
                    ' Setting Checked here raises this handler again with Checked False. flag is kept
                    ' between calls, so that nested call sees flag at 1 and skips the prompt.
                    chkRackBuilder.Checked = False
                    flag = 0
                    Exit Sub
                End If

            End If

            ' Checked is read again because the block above may have exited; reaching here with
            ' Checked True means the rack passed the duct and cable test.
            If chkRackBuilder.Checked Then

                btnRackBuilder.Enabled = True

                ' Setting the type index can raise its own change handler, so rack type is forced
                ' before the type control is locked; setting Checked to True again raises no event
                ' since it is already True.
                editRacktype.SelectedIndex = 0
                chkRackBuilder.Checked = True
                editRacktype.Enabled = False
                GroupBox11.Enabled = False
                cableUnderRack.Enabled = False
                editRackVED.Checked = False
                GroupBox31.Enabled = False

                ' Each cable array is replaced by a new one of num + 1 elements (VB array bounds
                ' are inclusive), so any earlier per-cable values are discarded.
                rackObject(Rack_id).cable.cable = New Boolean(rackObject(Rack_id).cable.num) {}
                rackObject(Rack_id).cable.perflow = New Double(rackObject(Rack_id).cable.num) {}
                rackObject(Rack_id).cable.lofcab = New Double(rackObject(Rack_id).cable.num) {}
                rackObject(Rack_id).cable.wofcab = New Double(rackObject(Rack_id).cable.num) {}


                ' Only when something is selected is the selection moved to this rack's graphic
                ' and the rack panel refreshed from its X and Y.
                If Not DesignSurface1.SelectedObject Is Nothing Then
                    DesignSurface1.SelectedObject = rackObject(Rack_id).rackGraphicobject
                    recentrackupdate(DesignSurface1.SelectedObject.X, DesignSurface1.SelectedObject.Y)
                End If

                editRacktype.Enabled = False
                editRackHgh.Enabled = False
                editracknum.Enabled = False
                editRackAlign.Enabled = False

            Else

                btnRackBuilder.Enabled = False

                '' Nav 1421
                If flag = 0 Then
                    ' Only racks that were actually built with the tool (RackBuilderFlag 1)
                    ' prompt; unchecking a rack with no builder data just disables the button.
                    If rackObject(Rack_id).RackBuilderFlag = 1 Then
                        Dim ans As Integer = MsgBox("All racks will be modeled with an average heat load. Do you wish to continue? ", MsgBoxStyle.YesNo, "CoolSim")
                        If ans = vbYes Then
                            btnRackBuilder.Enabled = False
                            GroupBox11.Enabled = True
                            cableUnderRack.Enabled = True
                            editRacktype.Enabled = True
                            GroupBox31.Enabled = True
                            editRacktype.Enabled = True
                            editRackHgh.Enabled = True
                            editracknum.Enabled = True
                            editRackAlign.Enabled = True
                            rackObject(Rack_id).RackBuilderFlag = 0
                            Dim i As Integer

                            ' Walks backwards so removing an entry does not shift the indices
                            ' still to be visited; every entry whose first element names this rack
                            ' is removed, not only the first.
                            For i = ArrAllRackInfo.Count - 1 To 0 Step -1
                                Dim oDummyArr() As Object
                                Dim oDummy As New RackBuilderVO
                                oDummyArr = ArrAllRackInfo.Item(i)
                                oDummy = oDummyArr(0)
                                If oDummy.RackUnitName = rackObject(Rack_id).name Then
                                    ArrAllRackInfo.Remove(oDummyArr)
                                End If
                            Next

                        Else
                            ' Declining re-checks the box, which raises this handler again on the
                            ' checked path and so reruns the duct test and the cable array reset.
                            chkRackBuilder.Checked = True
                        End If
                    End If
                End If

            End If

        Catch ex As Exception
        End Try
    End Sub


    ''' <summary>
    ''' Deep-copies the rack builder entry of Rackname and files the copy under the most recently
    ''' added rack, rackObject(rack_count - 1). Each RackBuilderVO and each of its ServerVO items is
    ''' rebuilt field by field, so later edits to the copy do not touch the source objects;
    ''' IndvRackNames is not copied and is filled from the new name instead. Errors are shown in a
    ''' message box.
    ''' </summary>
    Private Sub CopyRackBuilder(ByVal Rackname As String)
        ''code written on 3 April 2015 Nav 33 in nav reference
        Try

            Dim i As Integer = 0
            Dim j As Integer = 0
            Dim k As Integer = 0

            ' The upper bound is fixed when the loop starts, and the Exit For below stops it after
            ' the first match, so the entry added during the loop is never itself copied.
            For i = 0 To ArrAllRackInfo.Count - 1
                Dim SpcUnitInfoDummyObject As RackBuilderVO
                Dim SpcUnitArr() As Object
                Dim SpcUnitArrTemp() As Object
                SpcUnitArr = ArrAllRackInfo.Item(i)
                ' The temp array has the same length as the source array, one slot per
                ' RackBuilderVO.
                ReDim SpcUnitArrTemp(SpcUnitArr.Count - 1)

                For k = 0 To SpcUnitArr.Count() - 1
                    SpcUnitInfoDummyObject = New RackBuilderVO
                    Dim SpcUnitInfoDummyObjectTemp As New RackBuilderVO
                    SpcUnitInfoDummyObject = SpcUnitArr(k)

                    ''code to copy SpcUnitInfoDummyObject to SpcUnitInfoDummyObjectTemp 
                    Dim numServTemp As Integer = 0
                    Dim ArrServerTemp As New ArrayList

                    ' Each server is rebuilt as a new ServerVO so the copy and the source hold
                    ' separate server objects in separate ArrayLists.
                    For numServTemp = 0 To SpcUnitInfoDummyObject.ArrServerInfo.Count - 1
                        Dim objServerOrg As New ServerVO
                        Dim objServerCopy As New ServerVO
                        objServerOrg = SpcUnitInfoDummyObject.ArrServerInfo(numServTemp)
                        With objServerCopy
                            .EndLocation = objServerOrg.EndLocation
                            .FlowRate = objServerOrg.FlowRate
                            .FlowRateUnit = objServerOrg.FlowRateUnit
                            .HeatLoad = objServerOrg.HeatLoad
                            .HeatLoadUnit = objServerOrg.HeatLoadUnit
                            .DeratedHeatLoad = objServerOrg.DeratedHeatLoad
                            .DeratedPerc = objServerOrg.DeratedPerc
                            .LastBlockFlag = objServerOrg.LastBlockFlag
                            .Make = objServerOrg.Make
                            .Model = objServerOrg.Model
                            .Name = objServerOrg.Name
                            .Size = objServerOrg.Size
                            .StartLocation = objServerOrg.StartLocation
                            .TempRise = objServerOrg.TempRise
                            .TempRiseUnit = objServerOrg.TempRiseUnit
                            .ThermalSpec = objServerOrg.ThermalSpec
                            .Type = objServerOrg.Type
                            .x = objServerOrg.x
                            .y1 = objServerOrg.y1
                            .y2 = objServerOrg.y2
                            .z = objServerOrg.z

                        End With
                        ArrServerTemp.Add(objServerCopy)

                    Next
                    SpcUnitInfoDummyObjectTemp.ArrServerInfo = ArrServerTemp

                    SpcUnitInfoDummyObjectTemp.FlowRate = SpcUnitInfoDummyObject.FlowRate
                    SpcUnitInfoDummyObjectTemp.FlowRateUnit = SpcUnitInfoDummyObject.FlowRateUnit
                    SpcUnitInfoDummyObjectTemp.HeatLoad = SpcUnitInfoDummyObject.HeatLoad
                    SpcUnitInfoDummyObjectTemp.HeatLoadUnit = SpcUnitInfoDummyObject.HeatLoadUnit
                    SpcUnitInfoDummyObjectTemp.IndividualFlag = SpcUnitInfoDummyObject.IndividualFlag
                    SpcUnitInfoDummyObjectTemp.NoOfRacks = SpcUnitInfoDummyObject.NoOfRacks
                    SpcUnitInfoDummyObjectTemp.RackHeight = SpcUnitInfoDummyObject.RackHeight
                    SpcUnitInfoDummyObjectTemp.RackLength = SpcUnitInfoDummyObject.RackLength
                    SpcUnitInfoDummyObjectTemp.RackUnitName = SpcUnitInfoDummyObject.RackUnitName
                    SpcUnitInfoDummyObjectTemp.RackWidth = SpcUnitInfoDummyObject.RackWidth
                    SpcUnitInfoDummyObjectTemp.SizeOfRack = SpcUnitInfoDummyObject.SizeOfRack
                    SpcUnitInfoDummyObjectTemp.TempRise = SpcUnitInfoDummyObject.TempRise
                    SpcUnitInfoDummyObjectTemp.TempRiseUnit = SpcUnitInfoDummyObject.TempRiseUnit
                    SpcUnitInfoDummyObjectTemp.ThermalSpec = SpcUnitInfoDummyObject.ThermalSpec
                    SpcUnitInfoDummyObjectTemp.ThermalSpeciFlag = SpcUnitInfoDummyObject.ThermalSpeciFlag
                    SpcUnitInfoDummyObjectTemp.TotServers = SpcUnitInfoDummyObject.TotServers
                    SpcUnitInfoDummyObjectTemp.TotSizeofRack = SpcUnitInfoDummyObject.TotSizeofRack
                    SpcUnitArrTemp(k) = SpcUnitInfoDummyObjectTemp

                Next

                ' The whole entry is copied before its name is checked; only an entry whose first
                ' element carries Rackname is kept, and the other copies are dropped.
                Dim SpcUnitCheck As New RackBuilderVO
                SpcUnitCheck = SpcUnitArrTemp(0)
                If SpcUnitCheck IsNot Nothing Then
                    If SpcUnitCheck.RackUnitName = Rackname Then
                        For j = 0 To SpcUnitArrTemp.Count - 1
                            Dim objVOCopy As New RackBuilderVO
                            objVOCopy = SpcUnitArrTemp(j)
                            ' Every VO in the copy is renamed after the newest rack, not after
                            ' Rack_id.
                            objVOCopy.RackUnitName = rackObject(rack_count - 1).name
                            Dim n As Integer = 0
                            ' Adds one name per rack in the unit: for a new rack named R5 with
                            ' NoOfRacks 3 this appends R5_1, R5_2 and R5_3; NoOfRacks 0 adds none.
                            For n = 0 To objVOCopy.NoOfRacks - 1
                                objVOCopy.IndvRackNames.Add(rackObject(rack_count - 1).name + "_" + (n + 1).ToString)
                            Next
                            SpcUnitArrTemp(j) = objVOCopy
                        Next
                        ' The flag that marks builder data is set on Rack_id, while the copied
                        ' entry is named after rackObject(rack_count - 1).
                        ArrAllRackInfo.Add(SpcUnitArrTemp)
                        rackObject(Rack_id).RackBuilderFlag = 1
                        Exit For
                    End If
                End If
            Next

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub


    ''' <summary>
    ''' Turning adaptive tile on enables the rack and sensor height inputs; turning it off clears
    ''' and locks them.
    ''' </summary>
    Private Sub chkAdaptiveTile_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkAdaptiveTile.CheckedChanged


        If chkAdaptiveTile.Checked = True Then
            cmbRacksForAdaptive.Enabled = True
            txtSensorHgh.Enabled = True
            cmbSensorHghUnit.Enabled = True
            ' Setting this index raises cmbSensorHghUnit_SelectedIndexChanged, which reconverts
            ' whatever text is in the box into the ldUnit unit.
            cmbSensorHghUnit.SelectedIndex = ldUnit
        Else
            ' The text is cleared before the unit index is reset, so the unit handler raised by
            ' the reset has no value to convert; its exceptions are swallowed there.
            cmbRacksForAdaptive.SelectedIndex = -1
            txtSensorHgh.Text = ""
            cmbSensorHghUnit.SelectedIndex = -1
            cmbRacksForAdaptive.Enabled = False
            txtSensorHgh.Enabled = False
            cmbSensorHghUnit.Enabled = False
        End If

    End Sub

    ''' <summary>
    ''' On leaving the sensor box, rejects zero or negative values and caps the height at the chosen
    ''' rack's height, then applies the tile through updateBttn_Click. Nothing is checked or applied
    ''' when no object is selected on the design surface.
    ''' </summary>
    Private Sub txtSensorHgh_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtSensorHgh.Leave

        Dim k As Integer = 0
        Dim RackHghinFeet As Double
        Dim SensorHghinFeet As Double

        If Not DesignSurface1.SelectedObject Is Nothing Then


            ' Val returns 0 for text that does not start with a number, so non-numeric text is
            ' rejected here as well; editTileUpdate then refreshes the tile fields.
            If Val(txtSensorHgh.Text) <= 0 Then
                MsgBox("Sensor Height can not be less than or equal to 0", MsgBoxStyle.Information)
                editTileUpdate()
                Exit Sub
            End If

            ' With no rack chosen there is nothing to compare against and the value is not
            ' applied.
            If cmbRacksForAdaptive.SelectedIndex = -1 Then Exit Sub

            ' Matches racks by name and compares both heights in feet, e.g. rack 7 ft and sensor 8
            ' ft gives 7 < 8, so the sensor is set to 7 with unit index 0. With duplicate names
            ' every match is tested.
            For k = 0 To rack_count - 1
                If cmbRacksForAdaptive.Text = rackObject(k).name Then
                    RackHghinFeet = returntofeetindex(rackObject(k).height, rackObject(k).hunit)
                    SensorHghinFeet = returntofeetindex(txtSensorHgh.Text, cmbSensorHghUnit.SelectedIndex)
                    If RackHghinFeet < SensorHghinFeet Then
                        ' The clamped value is in feet, and index 0 is set to match it. The index
                        ' is set first, so cmbSensorHghUnit_SelectedIndexChanged rewrites the old
                        ' text before the clamped value is written.
                        cmbSensorHghUnit.SelectedIndex = 0
                        ' The Double is turned into text by implicit conversion.
                        txtSensorHgh.Text = RackHghinFeet
                        MsgBox("Sensor Height can not be gretter than rack height", MsgBoxStyle.Information)
                        ' The clamped value is applied at once, and focus returns to the box so
                        ' the user sees the corrected height.
                        updateBttn_Click(sender, e)
                        txtSensorHgh.Focus()
                        Exit Sub
                    End If
                End If
            Next

            ' Reached when no matching rack is lower than the sensor, including when no rack name
            ' matches.
            updateBttn_Click(sender, e)

        End If

    End Sub

    ''' <summary>
    ''' Runs the same rack height cap as the Leave handler when a different rack is chosen, but
    ''' without the zero check or the design surface check; exceptions are swallowed.
    ''' </summary>
    Private Sub cmbRacksForAdaptive_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbRacksForAdaptive.SelectedIndexChanged
        Try

            Dim k As Integer = 0
            Dim RackHghinFeet As Double
            Dim SensorHghinFeet As Double

            ' Index -1 comes from clearing the combo, as when adaptive tile is turned off, and
            ' needs no check.
            If cmbRacksForAdaptive.SelectedIndex = -1 Then Exit Sub

            For k = 0 To rack_count - 1
                If cmbRacksForAdaptive.Text = rackObject(k).name Then
                    RackHghinFeet = returntofeetindex(rackObject(k).height, rackObject(k).hunit)
                    SensorHghinFeet = returntofeetindex(txtSensorHgh.Text, cmbSensorHghUnit.SelectedIndex)
                    If RackHghinFeet < SensorHghinFeet Then
                        cmbSensorHghUnit.SelectedIndex = 0
                        txtSensorHgh.Text = RackHghinFeet
                        MsgBox("Sensor Height can not be gretter than rack height", MsgBoxStyle.Information)
                        updateBttn_Click(sender, e)
                        txtSensorHgh.Focus()
                        Exit Sub
                    End If
                End If
            Next


        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Blocks space and every printable ASCII symbol and letter, leaving digits and control keys
    ''' such as Backspace; the two checks below then let one decimal point and a leading minus back
    ''' in.
    ''' </summary>
    Private Sub txtSensorHgh_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtSensorHgh.KeyPress
        If (e.KeyChar >= "!" And e.KeyChar <= "/") _
                                Or (e.KeyChar >= ":" And e.KeyChar <= "~") _
                                Or (e.KeyChar = " ") Then
            e.Handled = True
        End If
        ' A point is allowed only while the text has none, e.g. "12" accepts "." but "1.2" does
        ' not.
        If e.KeyChar = "." And txtSensorHgh.Text.LastIndexOf(".") = -1 Then
            e.Handled = False
        End If
        ' Minus is allowed only in an empty box; the Leave handler still rejects a value of zero
        ' or below.
        If e.KeyChar = "-" And txtSensorHgh.Text = "" Then
            e.Handled = False
        End If
    End Sub

    ''' <summary>
    ''' Locks the CRAC spec controls and the geometry fields on the editcrackGeometry page. The
    ''' field groups are switched through their member references, but only when one of the names in
    ''' the group is found as a direct child of that page.
    ''' </summary>
    Private Sub DesableCracGeoForDuct()
        inOutSpecBttn.Enabled = False
        editCrackCoilStatus.Enabled = False
        editCrackStatus.Enabled = False
        editCrackCCspec.Enabled = False

        Dim i As Integer
        ' The page is found by its Name, so renaming it in the designer makes this loop skip the
        ' geometry fields.
        For Each Control As Control In editCrackTabControl.Controls

            If Control.Name = "editcrackGeometry" Then
                Dim aControl As New TabPage
                aControl = Control
                For Each chcontrol As Control In aControl.Controls
                    ' Any one name from a group disables the whole group together with the matched
                    ' child.
                    If chcontrol.Name = "cracType" Or chcontrol.Name = "cmbNonRaiseCracFlowType" Or chcontrol.Name = "cracManf" Then
                        cracType.Enabled = False
                        cracManf.Enabled = False
                        cmbNonRaiseCracFlowType.Enabled = False
                        chcontrol.Enabled = False
                    End If
                    If chcontrol.Name = "editCrackLenInput" Or chcontrol.Name = "editCracklenUnit" Or chcontrol.Name = "editCrackWidInput" Or chcontrol.Name = "editCrackWidUnit" Then
                        editCrackLenInput.Enabled = False
                        editCracklenUnit.Enabled = False
                        editCrackWidInput.Enabled = False
                        editCrackWidUnit.Enabled = False
                        chcontrol.Enabled = False
                    End If
                    If chcontrol.Name = "editCrackHghInput" Or chcontrol.Name = "editCrackHghUnit" Or chcontrol.Name = "editCrackXInput" Or chcontrol.Name = "editCrackXUnit" Then
                        editCrackHghInput.Enabled = False
                        editCrackHghUnit.Enabled = False
                        editCrackXInput.Enabled = False
                        editCrackXUnit.Enabled = False
                        chcontrol.Enabled = False
                    End If
                    If chcontrol.Name = "editCrackYInput" Or chcontrol.Name = "editCrackYUnit" Or chcontrol.Name = "GroupBox38" Or chcontrol.Name = "editCrackName" Then
                        editCrackYInput.Enabled = False
                        editCrackYUnit.Enabled = False
                        chcontrol.Enabled = False
                        editCrackName.Enabled = False
                        GroupBox38.Enabled = False
                    End If
                Next
            End If

        Next

    End Sub

    ''' <summary>
    ''' Unlocks what DesableCracGeoForDuct locked, with the same name-based search of the geometry
    ''' page.
    ''' </summary>
    Private Sub EnableCracGeoForDuct()
        inOutSpecBttn.Enabled = True
        editCrackCoilStatus.Enabled = True
        editCrackStatus.Enabled = True
        editCrackCCspec.Enabled = True

        For Each Control As Control In editCrackTabControl.Controls

            If Control.Name = "editcrackGeometry" Then
                Dim aControl As New TabPage
                aControl = Control
                For Each chcontrol As Control In aControl.Controls
                    ' Only the flow-type combo is re-enabled for this group; cracType, cracManf
                    ' and the matched child keep their current state.
                    If chcontrol.Name = "cracType" Or chcontrol.Name = "cmbNonRaiseCracFlowType" Or chcontrol.Name = "cracManf" Then
                        cmbNonRaiseCracFlowType.Enabled = True
                    End If
                    If chcontrol.Name = "editCrackLenInput" Or chcontrol.Name = "editCracklenUnit" Or chcontrol.Name = "editCrackWidInput" Or chcontrol.Name = "editCrackWidUnit" Then
                        editCrackLenInput.Enabled = True
                        editCracklenUnit.Enabled = True
                        editCrackWidInput.Enabled = True
                        editCrackWidUnit.Enabled = True
                        chcontrol.Enabled = True
                    End If
                    If chcontrol.Name = "editCrackHghInput" Or chcontrol.Name = "editCrackHghUnit" Or chcontrol.Name = "editCrackXInput" Or chcontrol.Name = "editCrackXUnit" Then
                        editCrackHghInput.Enabled = True
                        editCrackHghUnit.Enabled = True
                        editCrackXInput.Enabled = True
                        editCrackXUnit.Enabled = True
                        chcontrol.Enabled = True
                    End If
                    If chcontrol.Name = "editCrackYInput" Or chcontrol.Name = "editCrackYUnit" Or chcontrol.Name = "GroupBox38" Or chcontrol.Name = "editCrackName" Then
                        editCrackYInput.Enabled = True
                        editCrackYUnit.Enabled = True
                        GroupBox38.Enabled = True
                        editCrackName.Enabled = True
                        chcontrol.Enabled = True
                    End If
                Next
            End If

        Next
    End Sub

    '23July2010
    Private Sub btnDuct_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDuct.Click
        ' Opens the duct form, or restores it if a form named DuctInputForm is already open. The
        ' new form gets one InlineCrackInfoVO per CRAC that has a name, has flag set and has
        ' FlowType 2, with sizes and positions in feet (unit index 0), then shows modally and is
        ' disposed on close.
        Try
            Dim frmForDuctConfig As DuctForm
            Dim i As Integer

            Dim fm As New Form
            ' Looked up by form Name, which is why the new form below is given this exact name.
            fm = Application.OpenForms("DuctInputForm")

            If Not fm Is Nothing Then
                fm.WindowState = FormWindowState.Normal
                fm.BringToFront()
            Else
                frmForDuctConfig = New DuctForm()
                frmForDuctConfig.Name = "DuctInputForm"
                fm = frmForDuctConfig
                For i = 0 To crack_count - 1
                    ' CrackID keeps the index into crackObject so the form can refer back to the
                    ' CRAC.
                    If crackObject(i).name <> "" Then

                        If crackObject(i).flag Then
                            If crackObject(i).FlowType = 2 Then


                                Dim InlineCrackDummyObject As New InlineCrackInfoVO

                                InlineCrackDummyObject.CrackID = i
                                InlineCrackDummyObject.CrackName = crackObject(i).name
                                InlineCrackDummyObject.DuctFlag = crackObject(i).Ductflag
                                InlineCrackDummyObject.Direction = crackObject(i).FlowDirection
                                ' Length and width are stored in graphic units, so they are
                                ' divided by convertGraphLength before conversion; all sizes are
                                ' rounded to 3 decimals, e.g. 6.66666 becomes 6.667.
                                InlineCrackDummyObject.Length = Math.Round(returntofeetindex(crackObject(i).Len / convertGraphLength, 0), 3)
                                InlineCrackDummyObject.LUnit = 0
                                InlineCrackDummyObject.Width = Math.Round(returntofeetindex(crackObject(i).Wid / convertGraphLength, 0), 3)
                                InlineCrackDummyObject.WUnit = 0
                                ' Height and positions carry their own unit fields and go through
                                ' returntofeetindex with them.
                                InlineCrackDummyObject.Height = Math.Round(returntofeetindex(crackObject(i).Hgh, crackObject(i).hghUnit), 3)
                                InlineCrackDummyObject.HUnit = 0
                                InlineCrackDummyObject.StartX = Math.Round(returntofeetindex(crackObject(i).XPos, crackObject(i).Xunit), 3)
                                InlineCrackDummyObject.UnitX = 0
                                InlineCrackDummyObject.StartZ = Math.Round(returntofeetindex(crackObject(i).YPos, crackObject(i).Yunit), 3)
                                InlineCrackDummyObject.UnitZ = 0
                                InlineCrackDummyObject.RoomLen = objRoom.RoomLength
                                InlineCrackDummyObject.RoomLenUnit = 0
                                InlineCrackDummyObject.RoomWid = objRoom.RoomWidth
                                InlineCrackDummyObject.RoomWidUnit = 0
                                ' Room length and width are copied as stored, while room height
                                ' goes through returnToFeet with its unit.
                                InlineCrackDummyObject.RoomHgh = returnToFeet(objRoom.RoomHeight, objRoom.RoomHUnit)
                                InlineCrackDummyObject.RoomHghUnit = 0
                                ' Air flow is converted to SI and then scaled by the factor
                                ' 1.2185; temperature goes to absolute kelvin.
                                InlineCrackDummyObject.FlowRate = 1.2185 * returnFlowtoSi(crackObject(i).airFlow, crackObject(i).airFlowUnit)
                                InlineCrackDummyObject.Temprature = returntokelvinAbsolute(crackObject(i).supTemp, crackObject(i).supTempUnit)
                                frmForDuctConfig.ArrAllTFCrackInfo.Add(InlineCrackDummyObject)

                            End If
                        End If
                    End If
                Next
                ' The form gets the main window's duct list and a reference to this window, and
                ' ShowDialog blocks until it closes, so Dispose only runs after that.
                frmForDuctConfig.ArrAllDuctInfo = ArrAllDuctInfo
                frmForDuctConfig.frm = Me
                frmForDuctConfig.ShowDialog()
                frmForDuctConfig.Dispose()
            End If

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Sub

    'CODE START -- nav 1609 (112608)
    Private Sub cmbSensorHghUnit_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbSensorHghUnit.SelectedIndexChanged
        Try
            ' The source unit is always the tile's stored sensor unit, not the combo's previous
            ' selection, and it replaces any value cmbSensorHghUnit_Click stored.
            SensorIndex = tileobject(Tile_id).SensorHghUnit(editTileNumber.SelectedIndex)
            ' Converts the text from the stored unit to feet and then into the newly chosen unit;
            ' a failure such as no tile selected is swallowed and the text is left alone.
            txtSensorHgh.Text = returnUsingUnit(returntofeetindex(txtSensorHgh.Text, SensorIndex), cmbSensorHghUnit.SelectedIndex)

        Catch ex As Exception
        End Try
    End Sub


    ''' <summary>
    ''' Records the index before a change, but the next SelectedIndexChanged overwrites SensorIndex
    ''' from the tile.
    ''' </summary>
    Private Sub cmbSensorHghUnit_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbSensorHghUnit.Click
        SensorIndex = cmbSensorHghUnit.SelectedIndex

    End Sub
    'CODE END -- nav 1609 (112608)


    Private Sub DesignSurface1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DesignSurface1.Load

    End Sub
    ''' <summary>
    ''' Same key filter as the sensor height box: digits, control keys, one point and a minus only
    ''' in an empty box.
    ''' </summary>
    Private Sub txtVaneHgh_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtVaneHgh.KeyPress
        If (e.KeyChar >= "!" And e.KeyChar <= "/") _
                                Or (e.KeyChar >= ":" And e.KeyChar <= "~") _
                                Or (e.KeyChar = " ") Then
            e.Handled = True
        End If
        If e.KeyChar = "." And txtVaneHgh.Text.LastIndexOf(".") = -1 Then
            e.Handled = False
        End If
        If e.KeyChar = "-" And txtVaneHgh.Text = "" Then
            e.Handled = False
        End If

    End Sub

    ''' <summary>
    ''' On leaving the vane box while a vane is enabled, resets a value at or below zero or above
    ''' the plenum height to the plenum height, then stores the text and unit index on
    ''' crackObject(Crac_id).
    ''' </summary>
    Private Sub txtVaneHgh_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtVaneHgh.Leave

        If Not DesignSurface1.SelectedObject Is Nothing Then
            If editVaneCheck.Checked Then
                If Val(txtVaneHgh.Text) <= 0 Then
                    ' Order matters: moving to index 0 converts the old text to feet, VaneHghIndex
                    ' 0 marks the text as feet, the plenum height in feet is written, and
                    ' switching to ldUnit converts it from feet into the display unit; if ldUnit
                    ' is 0 no event fires and the feet value stays.
                    cmbVaneHghUnit.SelectedIndex = 0
                    VaneHghIndex = 0
                    txtVaneHgh.Text = returnToFeet(objRoom.PlenumHeight, objRoom.RoomPUnit)
                    cmbVaneHghUnit.SelectedIndex = ldUnit
                    crackObject(Crac_id).TurningVaneHgh = txtVaneHgh.Text
                    crackObject(Crac_id).TurninhVaneHghUnit = cmbVaneHghUnit.SelectedIndex
                    MsgBox("Turning Vane Height can not be less than or equal to 0", MsgBoxStyle.Information, "CoolSim")
                    Exit Sub
                End If
                ' Both sides are compared in feet, e.g. plenum 2 ft and entry 3 ft gives 3 > 2, so
                ' the entry is reset to 2 ft and shown in ldUnit.
                If returntofeetindex(txtVaneHgh.Text, cmbVaneHghUnit.SelectedIndex) > returnToFeet(objRoom.PlenumHeight, objRoom.RoomPUnit) Then
                    cmbVaneHghUnit.SelectedIndex = 0
                    VaneHghIndex = 0
                    txtVaneHgh.Text = returnToFeet(objRoom.PlenumHeight, objRoom.RoomPUnit)
                    cmbVaneHghUnit.SelectedIndex = ldUnit
                    crackObject(Crac_id).TurningVaneHgh = txtVaneHgh.Text
                    crackObject(Crac_id).TurninhVaneHghUnit = cmbVaneHghUnit.SelectedIndex
                    MsgBox("Turning Vane Height can not be gretter than plenum height", MsgBoxStyle.Information, "CoolSim")
                    Exit Sub
                Else
                    ' A value in range is stored as typed, in the combo's current unit.
                    crackObject(Crac_id).TurningVaneHgh = txtVaneHgh.Text
                    crackObject(Crac_id).TurninhVaneHghUnit = cmbVaneHghUnit.SelectedIndex
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' VaneHghIndex always holds the unit the text is currently in, so each change converts from it
    ''' through feet into the new unit and then records the new unit.
    ''' </summary>
    Private Sub cmbVaneHghUnit_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbVaneHghUnit.SelectedIndexChanged
        Try
            txtVaneHgh.Text = returnUsingUnit(returntofeetindex(txtVaneHgh.Text, VaneHghIndex), cmbVaneHghUnit.SelectedIndex)
            ' Only updated after a conversion that succeeded; if the conversion throws, the old
            ' index stays and the text is unchanged.
            VaneHghIndex = cmbVaneHghUnit.SelectedIndex
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Records the current unit before the user picks a new one, keeping VaneHghIndex in step with
    ''' the text.
    ''' </summary>
    Private Sub cmbVaneHghUnit_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbVaneHghUnit.Click
        VaneHghIndex = cmbVaneHghUnit.SelectedIndex
    End Sub
End Class
