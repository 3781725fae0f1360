' Fills the main form's edit panels for a supply cooler, a grille or a floor tile from the stored
' object arrays, and builds a new rack record from the rack creation inputs. Each edit routine
' first lists the names of flagged objects of its kind in editsubobjInput. It then takes the index
' of the object to show from DesignSurface1.SelectedObject.Count, stores it in a shared id field,
' and reads that array element into text boxes, combo boxes and check boxes. While the controls
' are filled, the design surface selection is set to Nothing and put back afterwards. rackUpdate
' writes rackObject(rack_count) from the dialog values and a clicked screen point, then passes
' screen-scaled geometry to createRackObject.
Imports Welvoro.CoolSim
Imports PriroLio.GraphicObjects
Imports System.IO.Ports
Imports System.Math
Imports Welvoro.Comm
Imports Welvoro.Comm.Graphics
Imports Welvoro.Comm.Gui

Partial Public Class MainWindow
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Loads the supply cooler at the selected index into the edit controls. Which panel is shown
    ''' follows the make, model and cooling spec indexes. SupCool_id is left pointing at the cooler
    ''' shown.
    ''' </summary>
    Public Sub editSupCoolUpdate()
        Dim i, j As Integer
        Dim selectedObjectGO As PriroLio.GraphicObjects.GraphicObject

        ' The list is rebuilt on each call from flagged coolers only, so unflagged slots in
        ' SupCoolobject are skipped and a list position need not equal an array index.
        editsubobjInput.Items.Clear()

        For i = 0 To SupCool_count - 1 Step 1
            If SupCoolobject(i).flag = True Then
                editsubobjInput.Items.Add(SupCoolobject(i).name)
            End If
        Next
        ' The Count of the selected graphic object is used as the index into SupCoolobject;
        ' SupCool_id keeps it for the fan and frequency reads below.
        i = DesignSurface1.SelectedObject.Count
        SupCool_id = i
        ' The selection is saved and cleared while the controls are filled, then restored at the
        ' end, so anything reading DesignSurface1.SelectedObject during the fill sees Nothing.
        selectedObjectGO = DesignSurface1.SelectedObject
        DesignSurface1.SelectedObject = Nothing


        editSupName.Text = SupCoolobject(i).name
        editDummySupName.Text = SupCoolobject(i).name
        editSupNum.Text = SupCoolobject(i).num
        editSupAlign.SelectedIndex = SupCoolobject(i).align
        editSupMake.SelectedIndex = SupCoolobject(i).make
        ' The model list depends on the make: make 0 offers two XDV models, make 1 offers two XDO
        ' models, and any other make clears and disables the list. The stored model index must fit
        ' the two entries just added.
        If editSupMake.SelectedIndex = 0 Then
            editSupModel.Enabled = True
            editSupModel.Items.Clear()
            editSupModel.Items.Add("XDV8")
            editSupModel.Items.Add("XDV10")
            editSupModel.SelectedIndex = SupCoolobject(i).model
        ElseIf editSupMake.SelectedIndex = 1 Then
            editSupModel.Enabled = True
            editSupModel.Items.Clear()
            editSupModel.Items.Add("XDO16")
            editSupModel.Items.Add("XDO20")
            editSupModel.SelectedIndex = SupCoolobject(i).model
        Else
            editSupModel.Items.Clear()
            editSupModel.Enabled = False
        End If
        ' Align 0 uses z flow directions and any other value uses x directions; in both cases the
        ' stored flowdir is an index into the two entries just added.
        If editSupAlign.SelectedIndex = 0 Then
            editSupFlowDir.Items.Clear()

            editSupFlowDir.Items.Add("+z")
            editSupFlowDir.Items.Add("-z")
            editSupFlowDir.SelectedIndex = SupCoolobject(i).flowdir
        Else
            editSupFlowDir.Items.Clear()

            editSupFlowDir.Items.Add("+x")
            editSupFlowDir.Items.Add("-x")
            editSupFlowDir.SelectedIndex = SupCoolobject(i).flowdir
        End If
        editSupinds.Checked = SupCoolobject(i).inds
        editSupCoolSpec.SelectedIndex = SupCoolobject(i).coolSpec

        ' The unit selector gets one entry per unit, numbered from 1. num must be at least 1,
        ' because setting SelectedIndex to 0 on an empty list raises an
        ' ArgumentOutOfRangeException.
        editSupindNum.Items.Clear()
        For j = 1 To SupCoolobject(i).num Step 1
            editSupindNum.Items.Add(j)
        Next
        editSupindNum.SelectedIndex = 0

        ' j is 0 here because the index was just set, so both branches show the first unit. This
        ' branch enables the unit selector and rounds the flow rate to 5 places instead of 3; for
        ' example, 1234.567891 shows as 1234.56789 here and as 1234.568 in the other branch.
        If editSupinds.Checked = True Then
            editSupindNum.Enabled = True

            j = editSupindNum.SelectedIndex

            editSupFlowRate.Text = Round(SupCoolobject(i).flowRate(j), 5)
            editSupFlowRateUnit.SelectedIndex = SupCoolobject(i).flowRateUnit(j)

            editsupcoolFanNum.SelectedIndex = SupCoolobject(SupCool_id).fan(j)
            editsupCoolFreq.SelectedIndex = SupCoolobject(SupCool_id).freq(j)

            editsupcoolOn.Checked = SupCoolobject(i).status(j)
            editsupcoolOn.Checked = SupCoolobject(i).fanstatus(j)
            ' The coil status box can be used only when the on box ends up checked, but its value
            ' is loaded either way.
            If editsupcoolOn.Checked = True Then
                editsupcoolCoilStatus.Enabled = True
            Else
                editsupcoolCoilStatus.Enabled = False
            End If
            editsupcoolCoilStatus.Checked = SupCoolobject(i).coilstatus(j)

            ' Specs 0, 1 and 3 each bring a different input panel forward but all fill the same
            ' temperature drop, capacity and supply temperature fields, so every panel holds the
            ' stored values if the spec is changed later. Spec 2 only shows the performance panel
            ' and loads none of these fields.
            If editSupCoolSpec.SelectedIndex = 0 Then
                editSupCoolCapPanel.BringToFront()

                editSupTempDrop.Text = Round(SupCoolobject(i).tempDrop(j), 3)
                editSupTempDropUnit.SelectedIndex = SupCoolobject(i).tempDropUnit(j)

                editSupCoolCap.Text = Round(SupCoolobject(i).coolCap(j), 3)
                editSupCoolCapUnit.SelectedIndex = SupCoolobject(i).coolCapUnit(j)

                editSupSupTemp.Text = Round(SupCoolobject(i).supTemp(j), 3)
                editSupSupTempUnit.SelectedIndex = SupCoolobject(i).supTempUnit(j)
            End If

            If editSupCoolSpec.SelectedIndex = 1 Then
                editSupTempDropPanel.BringToFront()

                editSupTempDrop.Text = Round(SupCoolobject(i).tempDrop(j), 3)
                editSupTempDropUnit.SelectedIndex = SupCoolobject(i).tempDropUnit(j)

                editSupCoolCap.Text = Round(SupCoolobject(i).coolCap(j), 3)
                editSupCoolCapUnit.SelectedIndex = SupCoolobject(i).coolCapUnit(j)

                editSupSupTemp.Text = Round(SupCoolobject(i).supTemp(j), 3)
                editSupSupTempUnit.SelectedIndex = SupCoolobject(i).supTempUnit(j)
            End If

            If editSupCoolSpec.SelectedIndex = 3 Then
                editSupSupTempPanel.BringToFront()

                editSupTempDrop.Text = Round(SupCoolobject(i).tempDrop(j), 3)
                editSupTempDropUnit.SelectedIndex = SupCoolobject(i).tempDropUnit(j)

                editSupCoolCap.Text = Round(SupCoolobject(i).coolCap(j), 3)
                editSupCoolCapUnit.SelectedIndex = SupCoolobject(i).coolCapUnit(j)

                editSupSupTemp.Text = Round(SupCoolobject(i).supTemp(j), 3)
                editSupSupTempUnit.SelectedIndex = SupCoolobject(i).supTempUnit(j)
            End If

            If editSupCoolSpec.SelectedIndex = 2 Then
                editsupcoolPerfPanel.BringToFront()
            End If
        Else
            editSupindNum.Enabled = False

            editSupFlowRate.Text = Round(SupCoolobject(i).flowRate(0), 3)
            editSupFlowRateUnit.SelectedIndex = SupCoolobject(i).flowRateUnit(0)
            editsupcoolFanNum.SelectedIndex = SupCoolobject(SupCool_id).fan(0)
            editsupCoolFreq.SelectedIndex = SupCoolobject(SupCool_id).freq(0)

            editsupcoolOn.Checked = SupCoolobject(i).status(0)
            editsupcoolOn.Checked = SupCoolobject(i).fanstatus(0)
            If editsupcoolOn.Checked = True Then
                editsupcoolCoilStatus.Enabled = True
            Else
                editsupcoolCoilStatus.Enabled = False
            End If
            editsupcoolCoilStatus.Checked = SupCoolobject(i).coilstatus(0)

            If editSupCoolSpec.SelectedIndex = 0 Then
                editSupCoolCapPanel.BringToFront()

                editSupTempDrop.Text = Round(SupCoolobject(i).tempDrop(0), 3)
                editSupTempDropUnit.SelectedIndex = SupCoolobject(i).tempDropUnit(0)

                editSupCoolCap.Text = Round(SupCoolobject(i).coolCap(0), 3)
                editSupCoolCapUnit.SelectedIndex = SupCoolobject(i).coolCapUnit(0)

                editSupSupTemp.Text = Round(SupCoolobject(i).supTemp(0), 3)
                editSupSupTempUnit.SelectedIndex = SupCoolobject(i).supTempUnit(0)
            End If

            If editSupCoolSpec.SelectedIndex = 1 Then
                editSupTempDropPanel.BringToFront()

                editSupTempDrop.Text = Round(SupCoolobject(i).tempDrop(0), 3)
                editSupTempDropUnit.SelectedIndex = SupCoolobject(i).tempDropUnit(0)

                editSupCoolCap.Text = Round(SupCoolobject(i).coolCap(0), 3)
                editSupCoolCapUnit.SelectedIndex = SupCoolobject(i).coolCapUnit(0)

                editSupSupTemp.Text = Round(SupCoolobject(i).supTemp(0), 3)
                editSupSupTempUnit.SelectedIndex = SupCoolobject(i).supTempUnit(0)
            End If

            If editSupCoolSpec.SelectedIndex = 3 Then
                editSupSupTempPanel.BringToFront()

                editSupTempDrop.Text = Round(SupCoolobject(i).tempDrop(0), 3)
                editSupTempDropUnit.SelectedIndex = SupCoolobject(i).tempDropUnit(0)

                editSupCoolCap.Text = Round(SupCoolobject(i).coolCap(0), 3)
                editSupCoolCapUnit.SelectedIndex = SupCoolobject(i).coolCapUnit(0)

                editSupSupTemp.Text = Round(SupCoolobject(i).supTemp(0), 3)
                editSupSupTempUnit.SelectedIndex = SupCoolobject(i).supTempUnit(0)
            End If

            If editSupCoolSpec.SelectedIndex = 2 Then
                editsupcoolPerfPanel.BringToFront()
            End If
        End If
        editSupColor.BackColor = SupCoolobject(i).color

        ' The location panel follows the make. Make 0 with model 0 or 1 shows the XDV panel with
        ' fan count and frequency enabled. Make 1 shows the XDO panel with only frequency enabled.
        ' Any other make shows the diffuser panel with both disabled.
        If editSupMake.SelectedIndex = 0 Then

            If editSupModel.SelectedIndex = 0 Or editSupModel.SelectedIndex = 1 Then
                editSupXDVPanel.BringToFront()
                ' The rack list is rebuilt from flagged racks only, so its positions need not
                ' match rackObject indexes.
                editXDVRackNum.Items.Clear()
                For j = 0 To rack_count - 1 Step 1
                    If (rackObject(j).flag = True) Then
                        editXDVRackNum.Items.Add(rackObject(j).name)
                    End If
                Next
                editXDVStacked.Checked = SupCoolobject(i).XDV.stacked

                ' X and Z start positions are rounded to 4 places; Y is shown as stored.
                editXDVStartX.Text = Round(SupCoolobject(i).XDV.sx, 4)
                editXDVStartZ.Text = Round(SupCoolobject(i).XDV.sz, 4)
                editXDVStartY.Text = SupCoolobject(i).XDV.sy
                editXDVStartXunit.SelectedIndex = SupCoolobject(i).XDV.sxunit
                editXDVStartZunit.SelectedIndex = SupCoolobject(i).XDV.szunit
                editXDVStartYunit.SelectedIndex = SupCoolobject(i).XDV.syunit

                editsupcoolFanNum.Enabled = True
                editsupCoolFreq.Enabled = True
            End If
        ElseIf editSupMake.SelectedIndex = 1 Then
            If editSupModel.SelectedIndex = 0 Or editSupModel.SelectedIndex = 1 Then
                editSupXDOPanel.BringToFront()

                editXDOStartX.Text = Round(SupCoolobject(i).XDO.sx, 4)
                editXDOStartZ.Text = Round(SupCoolobject(i).XDO.sz, 4)
                editXDOStartY.Text = SupCoolobject(i).XDO.sy
                editXDOStartXunit.SelectedIndex = SupCoolobject(i).XDO.sxunit
                editXDOStartZunit.SelectedIndex = SupCoolobject(i).XDO.szunit
                editXDOStartYunit.SelectedIndex = SupCoolobject(i).XDO.syunit

                editsupcoolFanNum.Enabled = False
                editsupCoolFreq.Enabled = True
            End If
        Else
            ' Diffusers also carry a length, width and height, each with its own unit index.
            editSupDiffPanel.BringToFront()
            editDiffStartX.Text = Round(SupCoolobject(i).Diff.sx, 4)
            editDiffStartZ.Text = Round(SupCoolobject(i).Diff.sz, 4)
            editDiffStartY.Text = SupCoolobject(i).Diff.sy
            editDiffStartXunit.SelectedIndex = SupCoolobject(i).Diff.sxunit
            editDiffStartZunit.SelectedIndex = SupCoolobject(i).Diff.szunit
            editDiffStartYunit.SelectedIndex = SupCoolobject(i).Diff.syunit

            editDiffLen.Text = SupCoolobject(i).Diff.len
            editDiffWid.Text = SupCoolobject(i).Diff.wid
            editDiffHgh.Text = SupCoolobject(i).Diff.hgh
            editDiffLenunit.SelectedIndex = SupCoolobject(i).Diff.lenunit
            editDiffWidunit.SelectedIndex = SupCoolobject(i).Diff.widunit
            editDiffHghunit.SelectedIndex = SupCoolobject(i).Diff.hghunit

            editsupcoolFanNum.Enabled = False
            editsupCoolFreq.Enabled = False
        End If
        editSupThermoStat.Text = SupCoolobject(i).thermoStat
        editSupThermoStatUnit.SelectedIndex = SupCoolobject(i).thermoStatUnit
        editsubobjInput.SelectedItem = SupCoolobject(i).name
        ' editXDVStacked is written only in the XDV branch, so for other makes this reads the
        ' value left from an earlier call.
        If editXDVStacked.Checked = True Then
            editXDVStartY.Enabled = False
        Else
            editXDVStartY.Enabled = True
        End If
        DesignSurface1.SelectedObject = selectedObjectGO
    End Sub
    ''' <summary>
    ''' Builds rackObject(rack_count) from the rack creation inputs and the point (org_x, org_y) on
    ''' the design surface, then draws it through createRackObject. rack_count is used as the slot
    ''' index and is not changed here.
    ''' </summary>
    Public Sub rackUpdate(org_x As Double, org_y As Double)
        Dim i, j As Integer
        Dim x As Double
        Dim y As Double
        Dim l As Double
        Dim w As Double
        Dim rackheight As Double
        ' The room height, converted to feet, caps the rack height further down.
        rackheight = returnToFeet(objRoom.RoomHeight, objRoom.RoomHUnit)
        rackObject(rack_count).name = rackname.Text
        rackObject(rack_count).make = CreateRackModule.createrackMake
        rackObject(rack_count).model = CreateRackModule.createrackModel
        rackObject(rack_count).VED = CreateRackModule.createrackVED
        rackObject(rack_count).VEDLength = CreateRackModule.createrackVEDLength
        rackObject(rack_count).VEDLengthunit = CreateRackModule.createrackVEDLengthUnit
        rackObject(rack_count).visibility = True
        rackObject(rack_count).rackAlign = RackAlignInput.SelectedIndex
        ' RackNum is parsed as a Double and converted to Integer when stored in i, so a fractional
        ' count is rounded.
        rackObject(rack_count).num = CDbl(RackNum.Text)
        i = rackObject(rack_count).num
        ' ReDim with upper bound i gives i+1 slots, and the loop below fills slots 0 to i-1. Every
        ' unit gets the same flow rate and unit from the dialog, and no duct object.
        ReDim rackObject(rack_count).flowRate(i), rackObject(rack_count).flowRateUnit(i)
        ReDim rackObject(rack_count).heatload(i), rackObject(rack_count).heatloadunit(i)
        ReDim rackObject(rack_count).tempRise(i), rackObject(rack_count).tempRiseunit(i)
        ReDim rackObject(rack_count).expectrise(i), rackObject(rack_count).expectriseunit(i)
        ReDim rackObject(rack_count).ductGraphicObject(i)
        ReDim rackObject(rack_count).cableGraphicObject(i)
        For j = 0 To i - 1 Step 1
            rackObject(rack_count).flowRate(j) = CDbl(RackAirFlowInput.Text)
            rackObject(rack_count).flowRateUnit(j) = RackAirFlowUnit.SelectedIndex
            rackObject(rack_count).ductGraphicObject(j) = Nothing
        Next
        ' The lid, width and height extras from CreateRackModule are copied only for make 0.
        If (rackObject(rack_count).make = 0) Then
            rackObject(rack_count).lid = CreateRackModule.createRacklid
            rackObject(rack_count).lidU = CreateRackModule.createRacklidU
            rackObject(rack_count).wid = CreateRackModule.createRackwid
            rackObject(rack_count).widU = CreateRackModule.createRackwidU
            rackObject(rack_count).hid = CreateRackModule.createRackhid
            rackObject(rack_count).hidU = CreateRackModule.createRackhidU
        End If
        rackObject(rack_count).length = CDbl(RackLen.Text)
        rackObject(rack_count).width = CDbl(RackWid.Text)
        ' A rack as tall as the room or taller is cut to one foot below the room height and
        ' written back in the chosen unit. For example, a 10 ft room and a rack entered as 12 ft
        ' give returnUsingUnit(9, unit), and that text is then stored as the height.
        If (returntofeetindex(CDbl(RackHgh.Text), (Rackhunit.SelectedIndex)) >= rackheight) Then
            RackHgh.Text = returnUsingUnit((rackheight - 1), Rackhunit.SelectedIndex)
        End If
        rackObject(rack_count).height = CDbl(RackHgh.Text)
        ' The clicked point is measured from the origin and divided by convertGraphLength. For
        ' example, org_x 250, Origin_x 50 and convertGraphLength 20 give xPos 10.
        rackObject(rack_count).xPos = ((org_x - Origin_x) / convertGraphLength)
        rackObject(rack_count).zPos = ((org_y - Origin_y) / convertGraphLength)
        rackObject(rack_count).lunit = Racklunit.SelectedIndex
        rackObject(rack_count).wunit = Rackwunit.SelectedIndex
        rackObject(rack_count).hunit = Rackhunit.SelectedIndex
        rackObject(rack_count).xunit = RackXDistUnit.SelectedIndex
        rackObject(rack_count).zunit = RackZDistUnit.SelectedIndex
        rackObject(rack_count).flowDir = RackAirflow.SelectedIndex
        rackObject(rack_count).inds = CBool(createindividualRack.CheckState)
        rackObject(rack_count).type = Racktype.SelectedIndex
        ' thermalCond is reassigned on each pass with the same value. If the unit count is 0, the
        ' loop does not run and thermalCond keeps whatever the record already held. Condition 0
        ' fills heat load and expected rise; condition 1 fills only temperature rise.
        For j = 0 To i - 1 Step 1
            rackObject(rack_count).thermalCond = RackThermalCond.SelectedIndex
            If rackObject(rack_count).thermalCond = 0 Then
                rackObject(rack_count).heatload(j) = CDbl(RackHeatLoadInput.Text)
                rackObject(rack_count).heatloadunit(j) = RackHeatLoadUnit.SelectedIndex
                rackObject(rack_count).expectrise(j) = CDbl(createRackExpectRise.Text)
                rackObject(rack_count).expectriseunit(j) = createRackExpectRiseunit.SelectedIndex
            End If
            If rackObject(rack_count).thermalCond = 1 Then
                rackObject(rack_count).tempRise(j) = CDbl(RackTempRiseInput.Text)
                rackObject(rack_count).tempRiseunit(j) = RackTempRiseUnit.SelectedIndex
            End If
        Next
        Dim cableList As ArrayList
        Dim k As Integer
        cableList = New ArrayList
        cableList.Clear()
        ' Cable data is copied from loadrack into arrays one slot longer than the count. cableList
        ' collects the cable entries in order for createRackObject.
        rackObject(rack_count).cable.num = loadrack.num
        ReDim rackObject(rack_count).cable.cable(rackObject(rack_count).cable.num)
        ReDim rackObject(rack_count).cable.perflow(rackObject(rack_count).cable.num)
        ReDim rackObject(rack_count).cable.lofcab(rackObject(rack_count).cable.num)
        ReDim rackObject(rack_count).cable.wofcab(rackObject(rack_count).cable.num)
        rackObject(rack_count).cable.lcu = loadrack.lcu
        rackObject(rack_count).cable.wcu = loadrack.wcu
        rackObject(rack_count).cable.indCable = loadrack.indCable
        For k = 0 To loadrack.num - 1 Step 1
            rackObject(rack_count).cable.cable(k) = loadrack.cable(k)
            rackObject(rack_count).cable.perflow(k) = loadrack.perflow(k)
            rackObject(rack_count).cable.lofcab(k) = loadrack.lofcab(k)
            rackObject(rack_count).cable.wofcab(k) = loadrack.wofcab(k)
            cableList.Add(rackObject(rack_count).cable.cable(k))
        Next
        rackObject(rack_count).color = RackColor.BackColor
        rackObject(rack_count).flag = True
        ' The screen point is rebuilt from xPos and zPos read with unit index 0, so this must run
        ' before they are converted to the chosen units below. Length and width are scaled by
        ' convertGraphLength from their own units.
        x = returntofeetindex(rackObject(rack_count).xPos, 0) * convertGraphLength + Origin_x
        y = returntofeetindex(rackObject(rack_count).zPos, 0) * convertGraphLength + Origin_y
        l = returntofeetindex(rackObject(rack_count).length, rackObject(rack_count).lunit) * convertGraphLength
        w = returntofeetindex(rackObject(rack_count).width, rackObject(rack_count).wunit) * convertGraphLength
        ' From here on, the stored position is in the units picked for x and z, not the value used
        ' for drawing.
        rackObject(rack_count).xPos = returnUsingUnit(rackObject(rack_count).xPos, rackObject(rack_count).xunit)
        rackObject(rack_count).zPos = returnUsingUnit(rackObject(rack_count).zPos, rackObject(rack_count).zunit)
        ' Passes the screen position, scaled size, unit count, color, name, slot index, alignment,
        ' type, flow direction, VED value and cable list to the drawing routine.
        createRackObject(x, y, l, w, rackObject(rack_count).num, rackObject(rack_count).color, rackObject(rack_count).name, rack_count, rackObject(rack_count).rackAlign, rackObject(rack_count).type, rackObject(rack_count).flowDir, rackObject(rack_count).VED, cableList)
    End Sub

    ''' <summary>
    ''' Loads the grille at the selected index into the grille edit controls. It follows the same
    ''' steps as the cooler editor: list the names, take the index from the selection Count into
    ''' Gril_id, detach the selection, fill the controls and restore the selection.
    ''' </summary>
    Public Sub editGrilUpdate()
        Dim i, j As Integer
        Dim selectedObjectGO As PriroLio.GraphicObjects.GraphicObject

        editsubobjInput.Items.Clear()

        ' Unlike the cooler list, a grille must be both flagged and visible to be listed.
        For i = 0 To gril_count - 1 Step 1
            If grilobject(i).flag = True Then
                If grilobject(i).visibility = True Then
                    editsubobjInput.Items.Add(grilobject(i).name)
                End If
            End If
        Next

        i = DesignSurface1.SelectedObject.Count
        Gril_id = i
        selectedObjectGO = DesignSurface1.SelectedObject
        DesignSurface1.SelectedObject = Nothing

        editgrilName.Text = grilobject(i).name
        editdummyGrilName.Text = grilobject(i).name
        editGrilStartXunit.SelectedIndex = grilobject(i).xunit
        editGrilStartZunit.SelectedIndex = grilobject(i).zunit
        editGrillunit.SelectedIndex = grilobject(i).lunit
        editGrilwunit.SelectedIndex = grilobject(i).wunit
        ' Positions and sizes are rounded to 4 places; percent open area is shown as stored.
        editGrilStartX.Text = Round(grilobject(i).xdist, 4)
        editGrilStartZ.Text = Round(grilobject(i).zdist, 4)
        editGrilLen.Text = Round(grilobject(i).len, 4)
        editGrilWid.Text = Round(grilobject(i).wid, 4)
        editGrilColor.BackColor = grilobject(i).color
        editgrilperopenArea.Text = grilobject(i).perOpenArea
        editGrilStartX.Text = Round(CDbl(editGrilStartX.Text), 4)
        editGrilStartZ.Text = Round(CDbl(editGrilStartZ.Text), 4)

        editsubobjInput.SelectedItem = grilobject(i).name
        DesignSurface1.SelectedObject = selectedObjectGO
    End Sub

    ''' <summary>
    ''' Loads the floor tile at the selected index into the tile edit controls. Tile_id keeps the
    ''' index, and per-tile values are shown for the first tile of the group.
    ''' </summary>
    Public Sub editTileUpdate()
        Dim i, j As Integer
        Dim selectedObjectGO As PriroLio.GraphicObjects.GraphicObject

        editsubobjInput.Items.Clear()

        ' A tile must be both flagged and visible to be listed.
        For i = 0 To tile_count - 1 Step 1
            If tileobject(i).flag = True Then
                If tileobject(i).visibility = True Then
                    editsubobjInput.Items.Add(tileobject(i).name)
                End If
            End If
        Next

        i = DesignSurface1.SelectedObject.Count
        Tile_id = i
        selectedObjectGO = DesignSurface1.SelectedObject
        DesignSurface1.SelectedObject = Nothing


        ' The selector gets one entry per tile, numbered from 1. tileobject(Tile_id) is the same
        ' element as tileobject(i), since both hold the selection Count. num must be at least 1
        ' for SelectedIndex 0 to be set below.
        editTileNumber.Items.Clear()
        For j = 1 To tileobject(Tile_id).num Step 1
            editTileNumber.Items.Add(j)
        Next

        editTileName.Text = tileobject(i).name
        editdummyTileName.Text = tileobject(i).name
        editTileNum.Text = tileobject(i).num
        editTileAlign.SelectedIndex = tileobject(i).align
        editTileXDistUnit.SelectedIndex = tileobject(i).xunit
        editTileZDistUnit.SelectedIndex = tileobject(i).zunit
        editTileXDistInput.Text = Round(tileobject(i).xdist, 4)
        editTileZDistInput.Text = Round(tileobject(i).zdist, 4)
        editTileColor.BackColor = tileobject(i).color
        editindividualtile.Checked = tileobject(i).inds

        editTileNumber.SelectedIndex = 0

        ' With individual tiles, the selector is enabled and per-tile arrays are read at j, which
        ' is 0 because the index was just set. Otherwise, index 0 is read directly and the
        ' selector is disabled.
        If editindividualtile.Checked = True Then

            Label133.Enabled = True
            editTileNumber.Enabled = True
            j = editTileNumber.SelectedIndex
            editTileopenAreaInput.Text = Round(tileobject(i).perOpenArea(j), 3)
            editTileOpenAreaUnit.SelectedIndex = tileobject(i).perOpenAreaUnit(j)
            editTileMake.SelectedItem = tileobject(i).tileMake(j)

            ' An adaptive flag of 1 loads the linked rack name and sensor height. Any other value
            ' empties the sensor text and sets both combo indexes to -1, which leaves them with no
            ' selection.
            If tileobject(i).AdaptiveTileFlag(j) = 1 Then
                chkAdaptiveTile.Checked = True
                cmbRacksForAdaptive.SelectedItem = tileobject(i).RackName(j)
                txtSensorHgh.Text = Round(tileobject(i).SensorHeight(j), 3)
                cmbSensorHghUnit.SelectedIndex = tileobject(i).SensorHghUnit(j)
            Else
                txtSensorHgh.Text = ""
                cmbRacksForAdaptive.SelectedIndex = -1
                cmbSensorHghUnit.SelectedIndex = -1
                chkAdaptiveTile.Checked = False
            End If
            ' Make index 0 gets a fixed list of eight catalog models, with the stored model
            ' selected by its text and the open area box disabled. Any other make gets a single
            ' "New" model and an editable open area.
            If editTileMake.SelectedIndex = 0 Then

                editTileModel.Items.Clear()
                editTileModel.Items.Add("GrateAire-24")
                editTileModel.Items.Add("GrateAire-24-with-damper")
                editTileModel.Items.Add("Perf800-24")
                editTileModel.Items.Add("Perf800-24-with-damper")
                editTileModel.Items.Add("Perf1000-24")
                editTileModel.Items.Add("Perf1000-24-with-damper")
                editTileModel.Items.Add("Perf1250-24")
                editTileModel.Items.Add("Perf1250-24-with-damper")

                editTileModel.SelectedItem = tileobject(i).tileModel(j)
                editTileopenAreaInput.Enabled = False
            Else
                editTileModel.Items.Clear()
                editTileModel.Items.Add("New")
                editTileModel.SelectedIndex = 0
                editTileopenAreaInput.Enabled = True
            End If

        Else
            ' This branch does not touch the adaptive tile controls, so they keep what an earlier
            ' call put there.
            Label133.Enabled = False
            editTileNumber.Enabled = False
            editTileOpenAreaUnit.SelectedIndex = Round(tileobject(i).perOpenAreaUnit(0), 3)
            editTileopenAreaInput.Text = tileobject(i).perOpenArea(0)
            editTileMake.SelectedItem = tileobject(i).tileMake(0)

            If editTileMake.SelectedIndex = 0 Then

                editTileModel.Items.Clear()
                editTileModel.Items.Add("GrateAire-24")
                editTileModel.Items.Add("GrateAire-24-with-damper")
                editTileModel.Items.Add("Perf800-24")
                editTileModel.Items.Add("Perf800-24-with-damper")
                editTileModel.Items.Add("Perf1000-24")
                editTileModel.Items.Add("Perf1000-24-with-damper")
                editTileModel.Items.Add("Perf1250-24")
                editTileModel.Items.Add("Perf1250-24-with-damper")

                editTileModel.SelectedItem = tileobject(i).tileModel(0)
                editTileopenAreaInput.Enabled = False
            Else
                editTileModel.Items.Clear()
                editTileModel.Items.Add("New")
                editTileModel.SelectedIndex = 0
                editTileopenAreaInput.Enabled = True
            End If
        End If
        ' The shared TileU and rctile arrays are set to the unit indexes now shown for X distance,
        ' Z distance and open area.
        TileU(0) = editTileXDistUnit.SelectedIndex
        TileU(1) = editTileZDistUnit.SelectedIndex
        rctile(2) = editTileOpenAreaUnit.SelectedIndex

        editTileXDistInput.Text = Round(CDbl(editTileXDistInput.Text), 4)
        editTileZDistInput.Text = Round(CDbl(editTileZDistInput.Text), 4)

        editsubobjInput.SelectedItem = tileobject(i).name
        DesignSurface1.SelectedObject = selectedObjectGO
    End Sub

End Class
