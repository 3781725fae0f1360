' Loads one block's stored record into the block edit panel, switches a polygon block between its
' regular and irregular forms, and resets every object collection before a file is loaded.
' editblockupdate reads blockObject at the index it takes from DesignSurface1.SelectedObject and
' records that index in Block_id. regCheck and iregcheck then rely on that Block_id. Both remove
' the dummy preview block, derive coordinates from the selected shape's points and pass them to
' recentBlockupdate. They finish by calling editblockupdate so the controls match the changed
' record. before_load_a_file empties the arrays, counters, lists and design surface, then runs
' Form1_Load on that empty state.
Imports GUILib.Gui.MessageBox
Imports System.Environment
Imports PriroLio.FormatNum
Imports System.Drawing.Drawing2D
Imports IFC
Imports System.Runtime.Serialization.Formatters.Soap
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Drawing.Printing
Imports Microsoft.Win32
Imports System.Security.Cryptography
Imports System.Threading.Thread
Partial Public Class MainWindow
    Inherits System.Windows.Forms.Form
#Region " Windows Form Designer generated code "

    ''' <summary>
    ''' Fills every edit control from the block at the selected index, then sets which controls are
    ''' enabled from loc and new_loc. Several Enabled flags are set more than once, so the later
    ''' steps decide the final state.
    ''' </summary>
    Sub editblockupdate()

        ' The list is cleared first so repeated calls do not add duplicates. Only blocks whose
        ' flag and visibility are both True are listed, so list positions need not match
        ' blockObject indexes.
        editsubobjInput.Items.Clear()

        Dim k, id As Integer
        ' Walks indexes 0 to block_count - 1; when block_count is 0 the body never runs.
        For k = 0 To block_count - 1
            If (blockObject(k).flag = True) Then
                If blockObject(k).visibility = True Then
                    editsubobjInput.Items.Add(blockObject(k).name)
                End If
            End If
        Next

        'setting up edit block box values
        id = DesignSurface1.SelectedObject.Count
        ' The Count of the selected object is used as the block index, and Block_id keeps it for
        ' the rest of this method and for regCheck and iregcheck.
        Block_id = id
        ' The selection is held in gob and cleared while the controls are filled, then put back on
        ' the last line. An exception in between would leave nothing selected on the surface.
        Dim gob As GraphicObjects.GraphicObject = DesignSurface1.SelectedObject
        DesignSurface1.SelectedObject = Nothing
        ' The combo index is set straight from the stored type value, so the order of the type
        ' items must follow the CType values.
        editBlockType.SelectedIndex = blockObject(id).type
        editBlockName.Text = blockObject(id).name
        editdummyBlockName.Text = blockObject(id).name
        editsubobjInput.SelectedItem = blockObject(id).name
        DesignSurface1.SelectedObject = Nothing


        ' Each shape has its own set of controls, and only the set matching the stored type is
        ' loaded here.
        Select Case blockObject(id).type

            Case [CType].cub

                'block rectangular

                editblockLenUnit.SelectedIndex = blockObject(id).cub.lUnit
                editblockWidUnit.SelectedIndex = blockObject(id).cub.wUnit
                editblockHghUnit.SelectedIndex = blockObject(id).cub.hUnit
                editblockXDistUnit.SelectedIndex = blockObject(id).cub.xUnit
                editBlockYDistUnit.SelectedIndex = blockObject(id).cub.yunit
                editblockZDistUnit.SelectedIndex = blockObject(id).cub.zUnit
                ' Values are shown rounded to 4 decimals; the record keeps full precision until
                ' the user edits a field.
                editblockLenInput.Text = Math.Round(blockObject(id).cub.length, 4)
                editblockWidInput.Text = Math.Round(blockObject(id).cub.width, 4)
                editblockHghInput.Text = Math.Round(blockObject(id).cub.height, 4)
                editblockXDistInput.Text = Math.Round(blockObject(id).cub.Xdist, 4)
                editBlockYDistInput.Text = Math.Round(blockObject(id).cub.Ydist, 4)
                editblockZDistInput.Text = Math.Round(blockObject(id).cub.Zdist, 4)

                ' The "New" Y box shows a height that depends on location. Loc 1 adds the plenum
                ' height in feet to the stored Y in feet and converts the sum to the Y unit; loc 2
                ' shows 0; any other loc copies the value. Example: plenum 2 ft and Ydist 1 ft in
                ' feet gives 3.
                If blockObject(id).loc = 1 Then
                    Dim plenumheight, temp, temp2 As Double
                    plenumheight = returnToFeet(objRoom.PlenumHeight, objRoom.RoomPUnit)
                    temp = returntofeetindex(blockObject(id).cub.Ydist, blockObject(id).cub.yunit)
                    temp2 = plenumheight + temp
                    editBlockYDistInputNew.Text = returnUsingUnit(temp2, editBlockYDistUnit.SelectedIndex)

                ElseIf blockObject(id).loc = 2 Then

                    editBlockYDistInputNew.Text = returnUsingUnit(0, editBlockYDistUnit.SelectedIndex)
                Else
                    ' Parses the rounded text written just above, so this copy carries at most 4
                    ' decimals.
                    editBlockYDistInputNew.Text = CDbl(editBlockYDistInput.Text)
                End If

            Case [CType].cyl

                'block cylinder
                If blockObject(id).cyl.vert = True Then
                    ' A vertical cylinder uses the single cylinder field set, so the plane combo
                    ' is disabled and both horizontal-plane panels are sent back.
                    editblockplane.Enabled = False
                    editVertCyl.Checked = True
                    editcylxypanel.SendToBack()
                    editcylyzpanel.SendToBack()
                    editBlockRadUnit.SelectedIndex = blockObject(id).cyl.rUnit
                    editBlockHghCylUnit.SelectedIndex = blockObject(id).cyl.hUnit
                    editBlockXcentUnit.SelectedIndex = blockObject(id).cyl.xUnit
                    editBlockYcentUnit.SelectedIndex = blockObject(id).cyl.yUnit
                    editBlockZcentUnit.SelectedIndex = blockObject(id).cyl.zunit
                    editBlockRad.Text = Math.Round(blockObject(id).cyl.Rad, 4)
                    ' The second radius box holds twice the rounded radius; for example, a radius
                    ' of 0.75 shows 1.5.
                    editBlockRadNew.Text = 2 * CDbl(editBlockRad.Text)
                    editBlockHgh.Text = Math.Round(blockObject(id).cyl.height, 4)
                    editBlockXcent.Text = Math.Round(blockObject(id).cyl.Xcent, 4)
                    editBlockYcent.Text = Math.Round(blockObject(id).cyl.Ycent, 4)
                    editBlockZcent.Text = Math.Round(blockObject(id).cyl.zcent, 4)

                    If blockObject(id).loc = 1 Then

                        Dim plenumheight, temp, temp2 As Double
                        plenumheight = returnToFeet(objRoom.PlenumHeight, objRoom.RoomPUnit)
                        temp = returntofeetindex(blockObject(id).cyl.Ycent, blockObject(id).cyl.yUnit)
                        temp2 = plenumheight + temp
                        editBlockYcentNew.Text = returnUsingUnit(temp2, editBlockYcentUnit.SelectedIndex)

                    ElseIf blockObject(id).loc = 2 Then
                        editBlockYcentNew.Text = returnUsingUnit(0, editBlockYcentUnit.SelectedIndex)
                    Else
                        editBlockYcentNew.Text = CDbl(editBlockYcent.Text)
                    End If

                Else

                    ' A horizontal cylinder shows the xy or the yz panel according to its plane;
                    ' the two branches fill parallel control sets the same way.
                    editHorzCyl.Checked = True
                    editblockplane.Enabled = True

                    If blockObject(id).cyl.plane = PLANEd.xy Then

                        editblockplane.SelectedIndex = 0
                        editcylyzpanel.SendToBack()
                        editcylxypanel.BringToFront()

                        editcylxyplanerunit.SelectedIndex = blockObject(id).cyl.rUnit
                        editcylxyplanehunit.SelectedIndex = blockObject(id).cyl.hUnit
                        editcylxyplanexunit.SelectedIndex = blockObject(id).cyl.xUnit
                        editcylxyplaneyunit.SelectedIndex = blockObject(id).cyl.yUnit
                        editcylxyplanezunit.SelectedIndex = blockObject(id).cyl.zunit
                        editcylxyplanerinput.Text = Math.Round(blockObject(id).cyl.Rad, 4)
                        editcylxyplanerinputNew.Text = 2 * CDbl(editcylxyplanerinput.Text)
                        editcylxyplanehinput.Text = Math.Round(blockObject(id).cyl.height, 4)
                        editcylxyplanexinput.Text = Math.Round(blockObject(id).cyl.Xcent, 4)
                        editcylxyplaneyinput.Text = Math.Round(blockObject(id).cyl.Ycent, 4)
                        editcylxyplanezinput.Text = Math.Round(blockObject(id).cyl.zcent, 4)

                        If blockObject(id).loc = 1 Then

                            Dim plenumheight, temp, temp2 As Double
                            plenumheight = returnToFeet(objRoom.PlenumHeight, objRoom.RoomPUnit)
                            temp = returntofeetindex(blockObject(id).cyl.Ycent, blockObject(id).cyl.yUnit)
                            'ASHRAE 9.9 to comply PlenumHeight - Rad
                            temp2 = plenumheight + temp - returntofeetindex(blockObject(Block_id).cyl.Rad, blockObject(Block_id).cyl.rUnit)
                            ' For a horizontal cylinder at loc 1, the radius in feet is also
                            ' subtracted. Example: plenum 2 ft, Ycent 1 ft and radius 0.5 ft give
                            ' 2.5 ft. Block_id equals id here, so both read the same record.
                            editcylxyplaneyinputNew.Text = returnUsingUnit(temp2, editcylxyplaneyunit.SelectedIndex)

                        ElseIf blockObject(id).loc = 2 Then
                            editcylxyplaneyinputNew.Text = returnUsingUnit(0, editcylxyplaneyunit.SelectedIndex)
                        Else
                            editcylxyplaneyinputNew.Text = CDbl(editcylxyplaneyinput.Text)
                        End If

                    End If


                    ' This is a separate If rather than an ElseIf. A plane other than xy or yz
                    ' loads neither panel and leaves them as they were.
                    If blockObject(id).cyl.plane = PLANEd.yz Then

                        editcylxypanel.SendToBack()
                        editcylyzpanel.BringToFront()
                        editblockplane.SelectedIndex = 1

                        editcylyzplanerunit.SelectedIndex = blockObject(id).cyl.rUnit
                        editcylyzplanehunit.SelectedIndex = blockObject(id).cyl.hUnit
                        editcylyzplanexunit.SelectedIndex = blockObject(id).cyl.xUnit
                        editcylyzplaneyunit.SelectedIndex = blockObject(id).cyl.yUnit
                        editcylyzplanezunit.SelectedIndex = blockObject(id).cyl.zunit
                        editcylyzplanerinput.Text = Math.Round(blockObject(id).cyl.Rad, 4)
                        editcylyzplanerinputNew.Text = 2 * CDbl(editcylyzplanerinput.Text)
                        editcylyzplanehinput.Text = Math.Round(blockObject(id).cyl.height, 4)
                        editcylyzplanexinput.Text = Math.Round(blockObject(id).cyl.Xcent, 4)
                        editcylyzplaneyinput.Text = Math.Round(blockObject(id).cyl.Ycent, 4)
                        editcylyzplanezinput.Text = Math.Round(blockObject(id).cyl.zcent, 4)

                        If blockObject(id).loc = 1 Then

                            Dim plenumheight, temp, temp2 As Double
                            plenumheight = returnToFeet(objRoom.PlenumHeight, objRoom.RoomPUnit)
                            temp = returntofeetindex(blockObject(id).cyl.Ycent, blockObject(id).cyl.yUnit)
                            'ASHRAE 9.9 to comply PlenumHeight - Rad
                            temp2 = plenumheight + temp - returntofeetindex(blockObject(Block_id).cyl.Rad, blockObject(Block_id).cyl.rUnit)
                            ' Same plenum-minus-radius rule as the xy branch, written to the yz
                            ' panel's Y box.
                            editcylyzplaneyinputNew.Text = returnUsingUnit(temp2, editcylyzplaneyunit.SelectedIndex)

                        ElseIf blockObject(id).loc = 2 Then
                            editcylyzplaneyinputNew.Text = returnUsingUnit(0, editcylyzplaneyunit.SelectedIndex)
                        Else
                            editcylyzplaneyinputNew.Text = CDbl(editcylyzplaneyinput.Text)
                        End If

                    End If

                End If

            ' poly.type 0 loads the regular polygon panel and poly.type 1 loads the irregular one;
            ' only one panel is visible at a time.
            Case [CType].poly
                'block polygon

                If blockObject(Block_id).poly.type = 0 Then
                    regularPoly.Checked = True
                    'block polygon regular
                    editblockirregPanel.Visible = False
                    editBlockRegPanel.Visible = True

                    editBlockHghregUnit.SelectedIndex = blockObject(id).poly.reg.hUnit
                    editblockreglenunit.SelectedIndex = blockObject(id).poly.reg.lUnit
                    editBlockSXUnit.SelectedIndex = blockObject(id).poly.reg.sXUnit
                    editBlockSYUnit.SelectedIndex = blockObject(id).poly.reg.sYUnit
                    editBlockSZUnit.SelectedIndex = blockObject(id).poly.reg.sZUnit
                    editblockReghgh.Text = Math.Round(blockObject(id).poly.reg.height, 4)
                    editblockreglen.Text = Math.Round(blockObject(id).poly.reg.length, 4)
                    editblockstartX.Text = Math.Round(blockObject(id).poly.reg.startX, 4)
                    editBlockstartY.Text = Math.Round(blockObject(id).poly.reg.StartY, 4)
                    editBlockstartZ.Text = Math.Round(blockObject(id).poly.reg.startz, 4)
                    ' The side count is shown as stored, without rounding.
                    editBlocknumSides.Text = blockObject(id).poly.reg.num


                    If blockObject(id).loc = 1 Then

                        Dim plenumheight, temp, temp2 As Double
                        plenumheight = returnToFeet(objRoom.PlenumHeight, objRoom.RoomPUnit)
                        temp = returntofeetindex(blockObject(id).poly.reg.StartY, blockObject(id).poly.reg.sYUnit)
                        temp2 = plenumheight + temp
                        editBlockstartYNew.Text = returnUsingUnit(temp2, editBlockSYUnit.SelectedIndex)

                    ElseIf blockObject(id).loc = 2 Then
                        editBlockstartYNew.Text = returnUsingUnit(0, editBlockSYUnit.SelectedIndex)
                    Else
                        editBlockstartYNew.Text = CDbl(editBlockstartY.Text)
                    End If

                    ' BlockU slots 11 to 15 record the unit indexes of the regular polygon fields
                    ' just loaded into the combos.
                    BlockU(11) = editBlockSXUnit.SelectedIndex
                    BlockU(12) = editBlockSYUnit.SelectedIndex
                    BlockU(13) = editBlockSZUnit.SelectedIndex
                    BlockU(14) = editblockreglenunit.SelectedIndex
                    BlockU(15) = editBlockHghregUnit.SelectedIndex
                End If

                If blockObject(Block_id).poly.type = 1 Then
                    irregularPoly.Checked = True
                    editblockirregPanel.Visible = True
                    editBlockRegPanel.Visible = False
                    editBlockIrregHgh.Text = blockObject(Block_id).poly.irreg.height
                    editBlockIrregHghUnit.SelectedIndex = blockObject(Block_id).poly.irreg.hunit
                    Dim id1, x As Integer
                    irregList.Items.Clear()

                    ' Adds one list entry per stored vertex; labels start at 1 while vertex
                    ' indexes start at 0.
                    For x = 0 To blockObject(id).poly.irreg.num - 1
                        irregList.Items.Add("Vertex-" + (x + 1).ToString)
                    Next
                    ' Clear has just removed any selection, so the first vertex is always picked.
                    ' Setting index 0 needs at least one vertex in the list.
                    If irregList.SelectedIndex < 0 Then irregList.SelectedIndex = 0
                    id1 = irregList.SelectedIndex

                    ' Only the selected vertex, here the first, is loaded into the X, Y and Z
                    ' boxes.
                    editBlockIrregXUnit.SelectedIndex = blockObject(id).poly.irreg.vert(id1).xunit
                    editBlockIrregYUnit.SelectedIndex = blockObject(id).poly.irreg.vert(id1).yunit
                    editBlockIrregZUnit.SelectedIndex = blockObject(id).poly.irreg.vert(id1).zunit
                    editBlockIrregX.Text = Math.Round(blockObject(id).poly.irreg.vert(id1).x, 4)
                    editBlockIrregY.Text = Math.Round(blockObject(id).poly.irreg.vert(id1).y, 4)
                    editBlockIrregZ.Text = Math.Round(blockObject(id).poly.irreg.vert(id1).z, 4)

                    If blockObject(id).loc = 1 Then

                        Dim plenumheight, temp, temp2 As Double
                        plenumheight = returnToFeet(objRoom.PlenumHeight, objRoom.RoomPUnit)
                        temp = returntofeetindex(blockObject(id).poly.irreg.vert(id1).y, blockObject(id).poly.irreg.vert(id1).yunit)
                        temp2 = plenumheight + temp
                        editBlockIrregYNew.Text = returnUsingUnit(temp2, editBlockIrregYUnit.SelectedIndex)

                    ElseIf blockObject(id).loc = 2 Then
                        editBlockIrregYNew.Text = returnUsingUnit(0, editBlockIrregYUnit.SelectedIndex)
                    Else
                        ' For other locations the "New" box repeats the rounded Y of the shown
                        ' vertex.
                        editBlockIrregYNew.Text = CDbl(editBlockIrregY.Text)
                    End If


                End If

        End Select

        ' The heat shows 3 decimals. This text is replaced with 0 further down whenever the
        ' location index is not 3.
        editblockheatgenInput.Text = Math.Round(blockObject(id).heat, 3)
        editBlockHeatGenUnit.SelectedIndex = blockObject(id).heatUnit
        editBlockColor.BackColor = blockObject(id).color
        editBlockVisible.Checked = blockObject(id).visible
        editBlockFill.Checked = blockObject(id).fill
        DesignSurface1.SelectedObject = Nothing

        ' Location comes from loc, and the second location combo comes from new_loc.
        editBlockLocation.SelectedIndex = blockObject(id).loc 'raised floor location
        editblocklocnew.SelectedIndex = blockObject(id).new_loc 'non-raised floor location
        Dim temp3 = editblocklocnew.SelectedIndex
        ' new_loc is mapped onto a second combo whose item order differs by floor type. Raised: 0
        ' and 1 stay the same, 2 becomes 6, 3 to 6 become 2 to 5, and 7 stays 7. Non-raised: 0, 1,
        ' 4 and 5 become 0, 3 becomes 1, 6 becomes 2, 2 becomes 3, and 7 becomes 4. Values outside
        ' 0 to 7 leave the combo unchanged.
        If raisedFloor.Checked Then
            Select Case temp3
                Case 0
                    editblocklocnew2.SelectedIndex = 0
                Case 1
                    editblocklocnew2.SelectedIndex = 1
                Case 2
                    editblocklocnew2.SelectedIndex = 6
                Case 3
                    editblocklocnew2.SelectedIndex = 2
                Case 4
                    editblocklocnew2.SelectedIndex = 3
                Case 5
                    editblocklocnew2.SelectedIndex = 4
                Case 6
                    editblocklocnew2.SelectedIndex = 5
                Case 7
                    editblocklocnew2.SelectedIndex = 7 'combo
            End Select
        Else
            Select Case temp3
                Case 0
                    cmbBlocklocNonRaised.SelectedIndex = 0
                Case 1
                    cmbBlocklocNonRaised.SelectedIndex = 0
                Case 2
                    cmbBlocklocNonRaised.SelectedIndex = 3
                Case 3
                    cmbBlocklocNonRaised.SelectedIndex = 1
                Case 4
                    cmbBlocklocNonRaised.SelectedIndex = 0
                Case 5
                    cmbBlocklocNonRaised.SelectedIndex = 0
                Case 6
                    cmbBlocklocNonRaised.SelectedIndex = 2
                Case 7
                    cmbBlocklocNonRaised.SelectedIndex = 4 'combo
            End Select
        End If

        ' At location index 2, heat entry is disabled and Y position and height are locked for
        ' rectangles, vertical cylinders and both polygon kinds. Horizontal cylinder fields are
        ' not touched.
        If editBlockLocation.SelectedIndex = 2 Then 'if on floor

            Dim q1 As Integer
            ' q1 equals the stored type value, because editBlockType was set from it at the top.
            q1 = editBlockType.SelectedIndex
            'heat generation
            editblockheatgenInput.Enabled = False
            editBlockHeatGenUnit.Enabled = False
            editBlockType.Enabled = True

            If q1 = 0 Then
                editBlockYDistInput.Enabled = False
                editBlockYDistInputNew.Enabled = False
                editBlockYDistUnit.Enabled = False
                editblockHghInput.Enabled = False
                editblockHghUnit.Enabled = False
            End If

            If q1 = 1 Then
                If editVertCyl.Checked Then
                    editBlockYcent.Enabled = False
                    editBlockYcentNew.Enabled = False
                    editBlockYcentUnit.Enabled = False
                    editBlockHgh.Enabled = False
                    editBlockHghCylUnit.Enabled = False
                End If
            End If

            If q1 = 2 Then
                If regularPoly.Checked Then
                    editBlockstartY.Enabled = False
                    editBlockstartYNew.Enabled = False
                    editBlockSYUnit.Enabled = False
                    editblockReghgh.Enabled = False
                    editBlockHghregUnit.Enabled = False
                End If
                If irregularPoly.Checked Then
                    editBlockIrregY.Enabled = False
                    editBlockIrregYNew.Enabled = False
                    editBlockIrregYUnit.Enabled = False
                    editBlockIrregHgh.Enabled = False
                    editBlockIrregHghUnit.Enabled = False
                End If
            End If

        Else
            ' This branch re-enables the same fields, because controls keep the Enabled state left
            ' by the previous block loaded.
            Dim q1 As Integer
            q1 = editBlockType.SelectedIndex
            'heat generation
            editblockheatgenInput.Enabled = True
            editBlockHeatGenUnit.Enabled = True
            editBlockType.Enabled = True

            If q1 = 0 Then
                editBlockYDistInput.Enabled = True
                editBlockYDistUnit.Enabled = True
                editBlockYDistInputNew.Enabled = True
                editblockHghInput.Enabled = True
                editblockHghUnit.Enabled = True
            End If
            If q1 = 1 Then
                If editVertCyl.Checked Then
                    editBlockYcent.Enabled = True
                    editBlockYcentNew.Enabled = True
                    editBlockYcentUnit.Enabled = True
                    editBlockHgh.Enabled = True
                    editBlockHghCylUnit.Enabled = True
                End If
            End If
            If q1 = 2 Then
                If regularPoly.Checked Then
                    editBlockstartY.Enabled = True
                    editBlockstartYNew.Enabled = True
                    editBlockSYUnit.Enabled = True
                    editblockReghgh.Enabled = True
                    editBlockHghregUnit.Enabled = True
                End If
                If irregularPoly.Checked Then
                    editBlockIrregY.Enabled = True
                    editBlockIrregYNew.Enabled = True
                    editBlockIrregYUnit.Enabled = True
                    editBlockIrregHgh.Enabled = True
                    editBlockIrregHghUnit.Enabled = True
                End If
            End If
        End If

        ' At location index 3, the type is locked, the Y distance is disabled, and the block's
        ' stored flow and flow unit are loaded.
        If editBlockLocation.SelectedIndex = 3 Then 'perforated
            editBlockType.Enabled = False 'polygon
            editblockheatgenInput.Enabled = True
            editBlockHeatGenUnit.Enabled = True
            editBlockYDistInput.Enabled = False
            editBlockYDistInputNew.Enabled = False
            editBlockYDistUnit.Enabled = False

            'flow rate for block
            editblockflowRate.Enabled = True
            editblockflowRateUnit.Enabled = True

            editblockflowRateUnit.SelectedIndex = blockObject(Block_id).flowUnit
            editblockflowRate.Text = blockObject(Block_id).flow

        Else
            ' For every other location, the flow falls back to unit frUnit and 0, and the heat
            ' text is forced to 0 and disabled, replacing the heat loaded above.
            editBlockType.Enabled = True 'polygon
            editblockheatgenInput.Enabled = False
            editBlockHeatGenUnit.Enabled = False
            editblockflowRateUnit.SelectedIndex = frUnit
            editblockflowRate.Text = 0
            editblockheatgenInput.Text = 0
            editblockflowRate.Enabled = False
            editblockflowRateUnit.Enabled = False
        End If


        ' This chain of new_loc checks runs in order, and each check can re-enable what an earlier
        ' one disabled, so the guards exclude the other locking values. Trace for 4: locked, then
        ' neither later check re-enables. Trace for 2: every guard passes, so location and type
        ' end up enabled.
        If blockObject(Block_id).new_loc = 4 Then 'AT Return
            editBlockLocation.Enabled = False
            editBlockType.Enabled = False
            editVertCyl.Enabled = False
            editHorzCyl.Enabled = False
        Else
            If blockObject(Block_id).new_loc <> 5 And blockObject(Block_id).new_loc <> 6 Then
                editBlockLocation.Enabled = True
                editBlockType.Enabled = True
                editVertCyl.Enabled = True
                editHorzCyl.Enabled = True
            End If
        End If

        If blockObject(Block_id).new_loc = 5 Then
            editBlockLocation.Enabled = False
            editBlockType.Enabled = False
        Else

            ' Values 2, 4 and 6 are left alone here; the checks before and after decide them.
            If blockObject(Block_id).new_loc <> 2 And blockObject(Block_id).new_loc <> 4 And blockObject(Block_id).new_loc <> 6 Then
                editBlockLocation.Enabled = True
                editBlockType.Enabled = True
            End If
        End If

        If blockObject(Block_id).new_loc = 6 Then
            editBlockLocation.Enabled = False
            editBlockType.Enabled = False
        Else
            If blockObject(Block_id).new_loc <> 4 And blockObject(Block_id).new_loc <> 5 Then
                editBlockLocation.Enabled = True
                editBlockType.Enabled = True
            End If
        End If

        ' The perforated lock is repeated after the chain, because the chain may have re-enabled
        ' the type combo.
        If editBlockLocation.SelectedIndex = 3 Then
            editBlockType.Enabled = False
            editblockheatgenInput.Enabled = True
            editBlockHeatGenUnit.Enabled = True
        End If


        ' Placed last, so value 7 keeps location, type and height locked whatever the chain set.
        If blockObject(Block_id).new_loc = 7 Then 'dummy UD block
            editBlockLocation.Enabled = False
            editBlockType.Enabled = False
            editblockHghInput.Enabled = False
            editblockHghUnit.Enabled = False
        End If
        ' Restores the selection cleared at the start.
        DesignSurface1.SelectedObject = gob
    End Sub

    ''' <summary>
    ''' Runs when the regular polygon option is chosen. It shows the regular panel, drops the
    ''' preview block, and feeds the first point of the selected shape back through
    ''' recentBlockupdate.
    ''' </summary>
    Sub regCheck()

        If regularPoly.Checked = True Then

            editBlockRegPanel.Visible = True
            editblockirregPanel.Visible = False
            ' Deletes the preview from the surface and clears the reference, so later code does
            ' not delete it twice.
            If Not dummyblock Is Nothing Then
                DesignSurface1.DeleteObject(dummyblock)
                dummyblock = Nothing
            End If

            If Not DesignSurface1.SelectedObject Is Nothing Then

                ' Screen X minus sdx and Origin_x, divided by convertGraphLength, gives a length
                ' that is snapped (axis 0 for X, axis 2 for the screen Y that holds Z). It is then
                ' scaled back and Origin_x added, but sdx is not re-added. Example: X 150, sdx 10,
                ' origin 40, scale 20 gives 5; if 5 is on the grid, the result is 140.
                Dim selectedX, selectedY As Double
                'changing the while drawing values to new values
                selectedX = snapToGrid((DesignSurface1.SelectedObject.pts(0).X - sdx - Origin_x) / convertGraphLength, 0) _
                            * convertGraphLength + Origin_x
                selectedY = snapToGrid((DesignSurface1.SelectedObject.pts(0).Y - sdz - Origin_y) / convertGraphLength, 2) _
                            * convertGraphLength + Origin_y
                'While Drawing Values have already been updated to feet
                editBlockSXUnit.SelectedIndex = 0
                ' The X and Z unit combos are set to index 0 only while recentBlockupdate reads
                ' them, then restored to ldUnit.
                editBlockSZUnit.SelectedIndex = 0

                recentBlockupdate(selectedX, selectedY)

                editBlockSXUnit.SelectedIndex = ldUnit
                editBlockSZUnit.SelectedIndex = ldUnit

                ' Reloads the controls from the record that recentBlockupdate changed.
                editblockupdate()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Turns the selected regular polygon into an irregular one. It copies each screen vertex into
    ''' the record as a snapped coordinate in ldUnit, then refreshes the controls.
    ''' </summary>
    Sub iregcheck()

        If irregularPoly.Checked = True Then

            If Not DesignSurface1.SelectedObject Is Nothing Then
                Dim i, n As Integer
                Dim tempx, tempy As Double


                If Not dummyblock Is Nothing Then
                    DesignSurface1.DeleteObject(dummyblock)
                    dummyblock = Nothing
                End If

                editBlockRegPanel.Visible = False
                editblockirregPanel.Visible = True

                ' The vertex count comes from the regular polygon's side count, so the two counts
                ' stay equal.
                n = blockObject(Block_id).poly.reg.num
                blockObject(Block_id).poly.irreg.num = n

                Dim selectedX As PointF()
                ' The selected shape's point array must hold at least n points, since the loop
                ' reads indexes 0 to n - 1.
                selectedX = DesignSurface1.SelectedObject.pts

                ' ReDim without Preserve discards any earlier vertices. A bound of n gives n + 1
                ' slots, of which the loop fills 0 to n - 1.
                ReDim blockObject(Block_id).poly.irreg.vert(n)
                irregList.Items.Clear()
                For i = 0 To n - 1
                    irregList.Items.Add("Vertex-" + CStr(i + 1))
                Next

                For i = 0 To n - 1
                    ' Converts screen to model the same way as regCheck (snap axis 0 for x, 2 for
                    ' z) but does not scale back, so the values stay lengths.
                    blockObject(Block_id).poly.irreg.vert(i).x = snapToGrid((selectedX(i).X - sdx - Origin_x) / convertGraphLength, 0)
                    blockObject(Block_id).poly.irreg.vert(i).z = snapToGrid((selectedX(i).Y - sdz - Origin_y) / convertGraphLength, 2)

                    ' Every vertex takes the regular polygon's start Y and its unit.
                    blockObject(Block_id).poly.irreg.vert(i).y = blockObject(Block_id).poly.reg.StartY
                    blockObject(Block_id).poly.irreg.vert(i).yunit = blockObject(Block_id).poly.reg.sYUnit

                    ' Converts from the vertex's current unit, whatever xunit or zunit holds after
                    ' the ReDim, to feet and then to ldUnit.
                    blockObject(Block_id).poly.irreg.vert(i).x = returnUsingUnit(returntofeetindex(blockObject(Block_id).poly.irreg.vert(i).x, _
                    blockObject(Block_id).poly.irreg.vert(i).xunit), ldUnit)
                    blockObject(Block_id).poly.irreg.vert(i).z = returnUsingUnit(returntofeetindex(blockObject(Block_id).poly.irreg.vert(i).z, _
                blockObject(Block_id).poly.irreg.vert(i).zunit), ldUnit)

                    ' The unit fields are changed only after the conversion, because the
                    ' conversion reads the old unit.
                    blockObject(Block_id).poly.irreg.vert(i).xunit = ldUnit
                    blockObject(Block_id).poly.irreg.vert(i).zunit = ldUnit

                Next
                ' The regular polygon's height and unit carry over to the irregular height fields.
                editBlockIrregHgh.Text = blockObject(Block_id).poly.reg.height
                editBlockIrregHghUnit.SelectedIndex = blockObject(Block_id).poly.reg.hUnit

                irregList.SelectedIndex = 0

                ' SaveTheScratch runs before recentBlockupdate. tempx and tempy are never
                ' assigned, so both pass 0.
                SaveTheScratch()
                recentBlockupdate(tempx, tempy)
                editblockupdate()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Returns the program to an empty state before a file is loaded: mode flags, names, counters,
    ''' object arrays, grid lists and the design surface. It then reruns Form1_Load.
    ''' </summary>
    Sub before_load_a_file(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Resets the mode flags; move_intersect is the only one set True.
        justflag = False
        editmcp = False
        create_intersect = False
        copy_intersect = False
        move_intersect = True
        fname = Nothing
        pname = Nothing
        lname = Nothing
        tName = Nothing
        pan = False
        DesignSurface1.Cursor = Cursors.Cross

        ' Each Array.Clear resets only the first count entries to defaults and keeps the array
        ' size. It must run before the counts are zeroed below, since the counts give the length.
        Array.Clear(crackObject, 0, crack_count) 'clear crac
        Array.Clear(rackObject, 0, rack_count) 'clear rac
        Array.Clear(blockObject, 0, block_count) 'clear block
        Array.Clear(tileobject, 0, tile_count) 'clear tile
        Array.Clear(grilobject, 0, gril_count) 'clear grile
        ' Baffles live in an ArrayList, so the whole list is cleared.
        arlBaffleObject.Clear() 'clear baffle
        Array.Clear(cableObject, 0, cable_count) 'clear cable
        Array.Clear(SupCoolobject, 0, SupCool_count) 'clear Sup_Cool

        ' update the default name of each object
        crackName.Text = "CRAC_0"
        rackname.Text = "RackRow_0"
        tileName.Text = "TileRow_0"
        blockName.Text = "Block_0"
        baffleName.Text = "Baffle_0"
        createCableName.Text = "Cable_0"
        createSupName.Text = "Sup_Cool_0"

        ' count of each object = 0 and flag = True
        room_count = 0
        crack_count = 0
        rack_count = 0
        tile_count = 0
        block_count = 0
        baffle_count = 0
        cable_count = 0
        SupCool_count = 0
        testing = False
        flag = True


        ' if there is a dummy object then delete it
        If (Not dummyblock Is Nothing) Then
            DesignSurface1.DeleteObject(dummyblock)
            dummyblock = Nothing
        End If

        ' clear all arrylist
        arlGridObject1.Clear()
        gridObjectCount = 0
        arlColObject.Clear()
        colObjectCount = 0
        arlRowObject.Clear()
        rowObjectCount = 0
        ' Duct and rack info get new lists rather than being cleared, so any other holder of the
        ' old lists keeps their contents.
        ArrAllDuctInfo = New ArrayList
        ArrAllRackInfo = New ArrayList

        ' delete all objects in designsurface
        DesignSurface1.DeleteAllObjects()
        ' delete what selected
        DesignSurface1.SelectedObject = Nothing

        ' The object type list is emptied, and Form1_Load runs last with the forwarded sender and
        ' e, so it starts from the reset state.
        editobjTypeInput.Items.Clear()
        Form1_Load(sender, e)
    End Sub


#End Region

End Class
