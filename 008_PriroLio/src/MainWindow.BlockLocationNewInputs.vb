' Turns a choice in the editblocklocnew list into a preset for the selected block's editor fields,
' then commits it, mostly through updateBttn_Click. Each preset sets editBlockLocation,
' editBlockType, panel visibility, unit boxes (mostly ldUnit), default sizes and a colour. It
' takes the X/Z position from the selected graphic's corner, or its first polygon point, measured
' from Origin_x/Origin_y and divided by convertGraphLength. The "New" text boxes copy a typed
' value into the matching main box, shifting it down by plenum height when the block's loc is 1.
' Their Leave handlers replay the Enter path so that leaving a box also commits it.
Option Strict On

Imports PriroLio.GraphicObjects
Imports System.Math
Imports System.Convert

Partial Public Class MainWindow
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Every branch reads blockObject(Block_id) as the block being edited, so Block_id must already
    ''' point at the entry that owns the selected graphic. Cases 0, 3 and 7 commit only when the
    ''' graphic is still non-null. Cases 4, 5 and 6 call updateBttn_Click without that check. Case 2
    ''' commits through editBlockLocation_SelectedIndexChanged. Case 1 calls that handler only when
    ''' raisedFloor is checked.
    ''' </summary>
    Private Sub editblocklocnew_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles editblocklocnew.SelectedIndexChanged

        ' Each branch reads the selected graphic's position or size, so with no selection the
        ' handler does nothing.
        If Not (DesignSurface1.SelectedObject Is Nothing) Then
            Select Case editblocklocnew.SelectedIndex
                Case 0
                    ' Case 0 acts only when the block type is already cuboid (index 0); with any
                    ' other type the choice changes no field.
                    If editBlockType.SelectedIndex = 0 Then
                        ' The graphic is held in a local while the surface selection is cleared,
                        ' and the fields are filled with no selection. The same graphic is put
                        ' back before the commit.
                        Dim blockgraphic As GraphicObject = DesignSurface1.SelectedObject
                        DesignSurface1.SelectedObject = Nothing
                        editBlockLocation.SelectedIndex = 0
                        editBlockType.Enabled = True
                        editblockCubPanel.Visible = True
                        editBlockCylPanel.Visible = False
                        polyPanel.Visible = False
                        editBlockYDistInput.Enabled = True
                        editBlockYDistUnit.Enabled = True
                        editblockHghInput.Enabled = True
                        editblockHghUnit.Enabled = True

                        ' All six cuboid unit boxes move to ldUnit first, so every number written
                        ' below is in that unit.
                        editBlockYDistUnit.SelectedIndex = ldUnit
                        editblockHghUnit.SelectedIndex = ldUnit
                        editblockLenUnit.SelectedIndex = ldUnit
                        editblockWidUnit.SelectedIndex = ldUnit
                        editblockXDistUnit.SelectedIndex = ldUnit
                        editblockZDistUnit.SelectedIndex = ldUnit

                        ' Y offset 0 puts the block's base at the zero level.
                        editBlockYDistInput.Text = CStr(0)

                        ' A polygon has no usable X/Y corner, so its first vertex pts(0) serves as
                        ' the reference point.
                        If Not (blockgraphic.polygon) Then
                            ' Example: X=250, Origin_x=50 and convertGraphLength=20 give
                            ' (250-50)/20 = 10 base lengths, which returnUsingUnit then expresses
                            ' in ldUnit. Z comes from the screen Y axis the same way.
                            editblockXDistInput.Text = CStr((returnUsingUnit((blockgraphic.X - Origin_x) / convertGraphLength, ldUnit)))
                            editblockZDistInput.Text = CStr((returnUsingUnit((blockgraphic.Y - Origin_y) / convertGraphLength, ldUnit)))
                        Else
                            editblockXDistInput.Text = CStr((returnUsingUnit((blockgraphic.pts(0).X - Origin_x) / convertGraphLength, ldUnit)))
                            editblockZDistInput.Text = CStr((returnUsingUnit((blockgraphic.pts(0).Y - Origin_y) / convertGraphLength, ldUnit)))
                        End If

                        ' The defaults (height 6, length 2, width 3, converted to ldUnit) replace
                        ' the current size only when Prev_loc is neither 3 nor 0, the index chosen
                        ' here. For example, Prev_loc 2 resets the size, while Prev_loc 0 or 3
                        ' keeps it.
                        If Not (blockObject(Block_id).Prev_loc = 3) Then
                            If Not (blockObject(Block_id).Prev_loc = editblocklocnew.SelectedIndex) Then
                                editblockHghInput.Text = CStr((returnUsingUnit(6, ldUnit)))
                                editblockLenInput.Text = CStr((returnUsingUnit(2, ldUnit)))
                                editblockWidInput.Text = CStr((returnUsingUnit(3, ldUnit)))
                            End If
                        End If

                        editBlockColor.BackColor = Color.FromArgb(255, 128, 128, 255)
                        ' The graphic is reattached before the commit, and the following check
                        ' skips the update if it was null.
                        DesignSurface1.SelectedObject = blockgraphic

                        If Not (DesignSurface1.SelectedObject Is Nothing) Then updateBttn_Click(sender, e)
                    End If

                Case 1
                    ' Index 1 maps to location 1 and its handler only when raisedFloor is checked.
                    ' Otherwise the location falls back to 0 without any handler being called
                    ' here.
                    If raisedFloor.Checked = True Then
                        editBlockLocation.SelectedIndex = 1
                        editBlockLocation_SelectedIndexChanged(sender, e)
                    Else
                        editBlockLocation.SelectedIndex = 0
                    End If

                Case 2
                    ' Both locals refer to the same selected graphic. blockgraphic is restored at
                    ' the end of the case, and blockgraphic1 is restored by the cuboid branch.
                    Dim blockgraphic, blockgraphic1 As GraphicObject
                    blockgraphic = DesignSurface1.SelectedObject
                    blockgraphic1 = DesignSurface1.SelectedObject
                    DesignSurface1.SelectedObject = Nothing
                    If editBlockType.SelectedIndex = 1 Then
                        ' yce is the cylinder's default height: the room height, plus the return
                        ' plenum height when celReturn is checked. For example, a room height of 9
                        ' plus a plenum of 2 gives 11.
                        Dim hghtroom, yce As Double
                        hghtroom = returnToFeet(objRoom.PlenumHeight, objRoom.RoomPUnit)
                        If celReturn.Checked = True Then
                            yce = returnToFeet(objRoom.RoomHeight, objRoom.RoomHUnit) + returntofeetindex(objRoom.RetPlenumhtinput, objRoom.RetPlenumhtunit)
                        Else
                            yce = returnToFeet(objRoom.RoomHeight, objRoom.RoomHUnit)
                        End If
                        editVertCyl.Checked = True
                        ' The cylinder fields keep the unit indexes stored on the block's cyl
                        ' record instead of switching to ldUnit, so each value below is converted
                        ' into its own box's unit.
                        editBlockRadUnit.SelectedIndex = blockObject(Block_id).cyl.rUnit
                        editBlockHghCylUnit.SelectedIndex = blockObject(Block_id).cyl.hUnit
                        editBlockXcentUnit.SelectedIndex = blockObject(Block_id).cyl.xUnit
                        editBlockYcentUnit.SelectedIndex = blockObject(Block_id).cyl.yUnit
                        editBlockZcentUnit.SelectedIndex = blockObject(Block_id).cyl.zunit
                        ' The default radius is 1 base length, shown in the stored radius unit.
                        editBlockRad.Text = CStr((returnUsingUnit(1, blockObject(Block_id).cyl.rUnit)))
                        editBlockHgh.Text = CStr((returnUsingUnit(yce, blockObject(Block_id).cyl.hUnit)))
                        ' The selection is put back briefly because the centre values below are
                        ' read through DesignSurface1.SelectedObject. It is cleared again right
                        ' after.
                        DesignSurface1.SelectedObject = blockgraphic
                        ' The centre is the left edge plus half the width, scaled and rounded to 3
                        ' decimals. Example: X=150, Origin_x=50, Width=40 and
                        ' convertGraphLength=20 give (100+20)/20 = 6.
                        editBlockXcent.Text = CStr((returnUsingUnit((Round((((DesignSurface1.SelectedObject.X - Origin_x) + (DesignSurface1.SelectedObject.Width / 2)) / convertGraphLength), 3)), blockObject(Block_id).cyl.xUnit)))
                        ' The Y centre is the negated plenum height, so a plenum of 2 gives -2
                        ' before unit conversion.
                        editBlockYcent.Text = CStr((-returnUsingUnit(hghtroom, blockObject(Block_id).cyl.yUnit)))
                        editBlockZcent.Text = CStr((returnUsingUnit((Round((((DesignSurface1.SelectedObject.Y - Origin_y) + (DesignSurface1.SelectedObject.Height / 2)) / convertGraphLength), 3)), blockObject(Block_id).cyl.zunit)))
                        DesignSurface1.SelectedObject = Nothing

                    End If
                    ' The cuboid branch sets only the X/Z position and the default length 2 and
                    ' width 3. The height and Y offset texts stay as they were.
                    If editBlockType.SelectedIndex = 0 Then
                        DesignSurface1.SelectedObject = Nothing
                        editBlockType.Enabled = True
                        editblockCubPanel.Visible = True
                        editBlockCylPanel.Visible = False
                        polyPanel.Visible = False
                        editBlockYDistInput.Enabled = True
                        editBlockYDistUnit.Enabled = True
                        editblockHghUnit.Enabled = True


                        editblockLenUnit.SelectedIndex = ldUnit
                        editblockWidUnit.SelectedIndex = ldUnit
                        editblockXDistUnit.SelectedIndex = ldUnit
                        editblockZDistUnit.SelectedIndex = ldUnit

                        If Not (blockgraphic1.polygon) Then
                            editblockXDistInput.Text = CStr((returnUsingUnit((blockgraphic1.X - Origin_x) / convertGraphLength, ldUnit)))
                            editblockZDistInput.Text = CStr((returnUsingUnit((blockgraphic1.Y - Origin_y) / convertGraphLength, ldUnit)))
                        Else
                            editblockXDistInput.Text = CStr((returnUsingUnit((blockgraphic1.pts(0).X - Origin_x) / convertGraphLength, ldUnit)))
                            editblockZDistInput.Text = CStr((returnUsingUnit((blockgraphic1.pts(0).Y - Origin_y) / convertGraphLength, ldUnit)))
                        End If
                        editblockLenInput.Text = CStr((returnUsingUnit(2, ldUnit)))
                        editblockWidInput.Text = CStr((returnUsingUnit(3, ldUnit)))
                        editBlockColor.BackColor = Color.FromArgb(255, 128, 128, 255)
                        DesignSurface1.SelectedObject = blockgraphic1

                    End If

                    ' Both branches end at location 2 with the graphic reattached. The commit is
                    ' left to the location handler instead of calling updateBttn_Click here.
                    editBlockLocation.SelectedIndex = 2
                    DesignSurface1.SelectedObject = blockgraphic
                    editBlockLocation_SelectedIndexChanged(sender, e)
                ' Case 3 forces the cuboid type and locks the type box, so this location cannot
                ' become a cylinder. Unlike the other cases, it does not clear the selection while
                ' filling the fields.
                Case 3

                    Dim blockgraphic As GraphicObject
                    blockgraphic = DesignSurface1.SelectedObject
                    editBlockType.SelectedIndex = 0
                    editBlockLocation.SelectedIndex = 3
                    editBlockType.Enabled = False
                    editblockCubPanel.Visible = True
                    editBlockCylPanel.Visible = False
                    polyPanel.Visible = False
                    editBlockYDistInput.Enabled = True
                    editBlockYDistUnit.Enabled = True
                    editblockHghInput.Enabled = True
                    editblockHghUnit.Enabled = True

                    editBlockYDistUnit.SelectedIndex = ldUnit
                    editblockHghUnit.SelectedIndex = ldUnit
                    editblockLenUnit.SelectedIndex = ldUnit
                    editblockWidUnit.SelectedIndex = ldUnit
                    editblockXDistUnit.SelectedIndex = ldUnit
                    editblockZDistUnit.SelectedIndex = ldUnit

                    editBlockYDistInput.Text = CStr(0)

                    If Not (blockgraphic.polygon) Then
                        editblockXDistInput.Text = CStr((returnUsingUnit((blockgraphic.X - Origin_x) / convertGraphLength, ldUnit)))
                        editblockZDistInput.Text = CStr((returnUsingUnit((blockgraphic.Y - Origin_y) / convertGraphLength, ldUnit)))
                    Else
                        editblockXDistInput.Text = CStr((returnUsingUnit((blockgraphic.pts(0).X - Origin_x) / convertGraphLength, ldUnit)))
                        editblockZDistInput.Text = CStr((returnUsingUnit((blockgraphic.pts(0).Y - Origin_y) / convertGraphLength, ldUnit)))
                    End If

                    ' The default size is written only when the previous location was neither 0
                    ' nor 3 (3 being the index chosen here). This mirrors Case 0 with the roles of
                    ' 0 and 3 swapped.
                    If blockObject(Block_id).Prev_loc <> 0 Then
                        If Not (blockObject(Block_id).Prev_loc = editblocklocnew.SelectedIndex) Then
                            editblockHghInput.Text = CStr((returnUsingUnit(6, ldUnit)))
                            editblockLenInput.Text = CStr((returnUsingUnit(2, ldUnit)))
                            editblockWidInput.Text = CStr((returnUsingUnit(3, ldUnit)))
                        End If
                    End If

                    ' This is the only case that also fills the heat generation and flow rate
                    ' fields after setting its colour.
                    editBlockColor.BackColor = Color.FromArgb(255, 255, 0, 0)


                    ' Heat generation defaults to 1000 base units, shown in pwUnit through
                    ' returnCCapUsingUnit. The flow rate default goes through returnFlowUsingUnit
                    ' into frUnit in the same way.
                    editBlockHeatGenUnit.SelectedIndex = pwUnit
                    editblockheatgenInput.Text = CStr((returnCCapUsingUnit(1000, pwUnit)))

                    editblockflowRateUnit.SelectedIndex = frUnit
                    editblockflowRate.Text = CStr((returnFlowUsingUnit(0.07362380125349241, frUnit)))

                    DesignSurface1.SelectedObject = blockgraphic

                    If Not (DesignSurface1.SelectedObject Is Nothing) Then updateBttn_Click(sender, e)

                Case 4
                    ' Case 4 builds a horizontal cylinder in plane index 1 at location 1, using
                    ' the yz-plane cylinder fields.
                    Dim blockgraphic1 As GraphicObject
                    blockgraphic1 = DesignSurface1.SelectedObject
                    DesignSurface1.SelectedObject = Nothing

                    editblockplane.SelectedIndex = 1
                    editBlockType.SelectedIndex = 1

                    editBlockColor.BackColor = Color.Chocolate
                    editHorzCyl.Checked = True
                    Dim hghtroom, yce As Double
                    hghtroom = objRoom.PlenumHeight
                    yce = objRoom.RoomWidth / 2
                    hghtroom = -4
                    ' The radius and Y unit boxes start at index 1 so that the raw numbers written
                    ' next are read in that unit. They move to ldUnit only after conversion.
                    editcylyzplanerunit.SelectedIndex = 1
                    editcylyzplanehunit.SelectedIndex = ldUnit
                    editcylyzplaneyunit.SelectedIndex = 1
                    editcylyzplanexunit.SelectedIndex = ldUnit
                    editcylyzplanezunit.SelectedIndex = ldUnit


                    editcylyzplanerinput.Text = CStr(3)
                    ' Height is 4 read in unit index 0, turned into base length by
                    ' returntofeetindex, then shown in ldUnit.
                    editcylyzplanehinput.Text = CStr((returnUsingUnit(returntofeetindex(4, 0), ldUnit)))
                    ' The raw Y is minus the plenum height times 12, plus 4, in unit index 1. For
                    ' example, a plenum of 2 gives -24+4 = -20 before the conversion two lines
                    ' down.
                    editcylyzplaneyinput.Text = CStr((-returnToFeet(objRoom.PlenumHeight, objRoom.RoomPUnit) * 12) + 4)
                    editcylyzplanexinput.Text = CStr((returnUsingUnit(6, ldUnit)))
                    ' This converts the Y and radius texts from unit index 1 into ldUnit, so it
                    ' must run before the unit boxes switch to ldUnit. Otherwise the raw numbers
                    ' would be shown under the wrong unit.
                    editcylyzplaneyinput.Text = CStr((returnUsingUnit(returntofeetindex(CDbl(editcylyzplaneyinput.Text), editcylyzplaneyunit.SelectedIndex), ldUnit)))
                    editcylyzplanerinput.Text = CStr((returnUsingUnit(returntofeetindex(CDbl(editcylyzplanerinput.Text), editcylyzplanerunit.SelectedIndex), ldUnit)))

                    editcylyzplaneyunit.SelectedIndex = ldUnit
                    editcylyzplanerunit.SelectedIndex = ldUnit
                    ' This reads the block's own graphic in blockObject rather than the local,
                    ' because the surface selection is cleared at this point.
                    If Not (blockObject(Block_id).blockgraphicobject.polygon) Then
                        editcylyzplanezinput.Text = CStr(returnUsingUnit((((blockObject(Block_id).blockgraphicobject.Y - Origin_y) / convertGraphLength)), ldUnit))
                        editcylyzplanexinput.Text = CStr(returnUsingUnit((((blockObject(Block_id).blockgraphicobject.X - Origin_x) / convertGraphLength)), ldUnit))
                    Else
                        editcylyzplanezinput.Text = CStr(returnUsingUnit((((blockObject(Block_id).blockgraphicobject.pts(0).Y - Origin_y) / convertGraphLength)), ldUnit))
                        editcylyzplanexinput.Text = CStr(returnUsingUnit((((blockObject(Block_id).blockgraphicobject.pts(0).X - Origin_x) / convertGraphLength)), ldUnit))
                    End If
                    ' Location 1 is set before the graphic is reattached and committed.
                    editBlockLocation.SelectedIndex = 1
                    DesignSurface1.SelectedObject = blockgraphic1
                    updateBttn_Click(sender, e)
                Case 5
                    ' Case 5 makes a thin cuboid at location 1: 6 long, 2 wide and 0.5 high, in
                    ' RosyBrown.
                    Dim blockgraphic1 As GraphicObject
                    blockgraphic1 = DesignSurface1.SelectedObject
                    DesignSurface1.SelectedObject = Nothing
                    editBlockType.SelectedIndex = 0
                    editBlockColor.BackColor = Color.RosyBrown
                    editBlockLocation.SelectedIndex = 1
                    Dim hghtroom, yce As Double
                    hghtroom = objRoom.PlenumHeight
                    yce = objRoom.RoomWidth / 2
                    editBlockYDistUnit.SelectedIndex = ldUnit
                    editblockHghUnit.SelectedIndex = ldUnit
                    editblockLenUnit.SelectedIndex = ldUnit
                    editblockWidUnit.SelectedIndex = ldUnit
                    editblockXDistUnit.SelectedIndex = ldUnit
                    editblockZDistUnit.SelectedIndex = ldUnit
                    If Not (blockObject(Block_id).blockgraphicobject.polygon) Then

                        editblockXDistInput.Text = CStr(returnUsingUnit((((blockObject(Block_id).blockgraphicobject.X - Origin_x) / convertGraphLength)), ldUnit))
                        editblockZDistInput.Text = CStr(returnUsingUnit((((blockObject(Block_id).blockgraphicobject.Y - Origin_y) / convertGraphLength)), ldUnit))
                    Else
                        editblockXDistInput.Text = CStr(returnUsingUnit((((blockObject(Block_id).blockgraphicobject.pts(0).X - Origin_x) / convertGraphLength)), ldUnit))
                        editblockZDistInput.Text = CStr(returnUsingUnit((((blockObject(Block_id).blockgraphicobject.pts(0).Y - Origin_y) / convertGraphLength)), ldUnit))
                    End If
                    ' A Y offset of -0.5 with a height of 0.5 puts the block's top exactly at
                    ' level 0.
                    editBlockYDistInput.Text = CStr((returnUsingUnit(-0.5, ldUnit)))
                    editblockHghInput.Text = CStr((returnUsingUnit(0.5, ldUnit)))
                    editblockLenInput.Text = CStr((returnUsingUnit(6, ldUnit)))
                    editblockWidInput.Text = CStr((returnUsingUnit(2, ldUnit)))
                    DesignSurface1.SelectedObject = blockgraphic1


                    updateBttn_Click(sender, e)
                Case 6
                    ' Case 6 makes a thin cuboid at location 0: 0.5 high, with its base at 7. Its
                    ' colour is green with alpha 128, so it draws half transparent.
                    Dim blockgraphic1 As GraphicObject
                    blockgraphic1 = DesignSurface1.SelectedObject
                    DesignSurface1.SelectedObject = Nothing
                    editBlockType.SelectedIndex = 0
                    editBlockColor.BackColor = Color.FromArgb(128, Color.Green.R, Color.Green.G, Color.Green.B)
                    editBlockLocation.SelectedIndex = 0
                    Dim hghtroom, yce, ycei As Double
                    hghtroom = objRoom.PlenumHeight
                    yce = objRoom.RoomWidth / 2
                    ycei = returnToFeet(objRoom.RoomHeight, objRoom.RoomHUnit)



                    editBlockYDistUnit.SelectedIndex = ldUnit
                    editblockHghUnit.SelectedIndex = ldUnit
                    editblockLenUnit.SelectedIndex = ldUnit
                    editblockWidUnit.SelectedIndex = ldUnit
                    editblockXDistUnit.SelectedIndex = ldUnit
                    editblockZDistUnit.SelectedIndex = ldUnit
                    If Not (blockObject(Block_id).blockgraphicobject.polygon) Then
                        editblockXDistInput.Text = CStr(returnUsingUnit((((blockObject(Block_id).blockgraphicobject.X - Origin_x) / convertGraphLength)), ldUnit))
                        editblockZDistInput.Text = CStr(returnUsingUnit((((blockObject(Block_id).blockgraphicobject.Y - Origin_y) / convertGraphLength)), ldUnit))
                    Else
                        editblockXDistInput.Text = CStr(returnUsingUnit((((blockObject(Block_id).blockgraphicobject.pts(0).X - Origin_x) / convertGraphLength)), ldUnit))
                        editblockZDistInput.Text = CStr(returnUsingUnit((((blockObject(Block_id).blockgraphicobject.pts(0).Y - Origin_y) / convertGraphLength)), ldUnit))
                    End If
                    editBlockYDistInput.Text = CStr((returnUsingUnit(7, ldUnit)))
                    editblockHghInput.Text = CStr((returnUsingUnit(0.5, ldUnit)))
                    editblockLenInput.Text = CStr((returnUsingUnit(6, ldUnit)))
                    editblockWidInput.Text = CStr((returnUsingUnit(2, ldUnit)))
                    DesignSurface1.SelectedObject = blockgraphic1
                    updateBttn_Click(sender, e)
                Case 7
                    ' Case 7 makes a strip 1 wide and 1 high along the room length, starting at X
                    ' 0. It stays at the block's own Z, and its type box is locked to cuboid.
                    Dim blockgraphic As GraphicObject
                    blockgraphic = DesignSurface1.SelectedObject
                    DesignSurface1.SelectedObject = Nothing
                    editBlockType.SelectedIndex = 0
                    editBlockLocation.SelectedIndex = 0
                    editBlockType.Enabled = False
                    editblockCubPanel.Visible = True
                    editBlockCylPanel.Visible = False
                    polyPanel.Visible = False
                    editBlockYDistInput.Enabled = True
                    editBlockYDistUnit.Enabled = True
                    editblockHghInput.Enabled = True
                    editblockHghUnit.Enabled = True

                    editBlockYDistUnit.SelectedIndex = ldUnit
                    editblockHghUnit.SelectedIndex = ldUnit
                    editblockLenUnit.SelectedIndex = ldUnit
                    editblockWidUnit.SelectedIndex = ldUnit
                    editblockXDistUnit.SelectedIndex = ldUnit
                    editblockZDistUnit.SelectedIndex = ldUnit

                    ' The Y offset is one length below the ceiling, so the 1-high strip touches
                    ' it. For example, a room height of 9 gives 8, or 10 when a return plenum of 2
                    ' is added under celReturn.
                    If celReturn.Checked = False Then
                        editBlockYDistInput.Text = CStr((returnUsingUnit(returnToFeet(objRoom.RoomHeight, objRoom.RoomHUnit), ldUnit) - returnUsingUnit(1, ldUnit)))
                    Else
                        editBlockYDistInput.Text = CStr((returnUsingUnit(returnToFeet(objRoom.RoomHeight, objRoom.RoomHUnit), ldUnit) - returnUsingUnit(1, ldUnit) + returnUsingUnit(returntofeetindex(objRoom.RetPlenumhtinput, objRoom.RetPlenumhtunit), ldUnit)))
                    End If

                    editblockXDistInput.Text = CStr((returnUsingUnit(0, ldUnit)))
                    ' Only Z follows the graphic, because X is pinned to 0 above and the length
                    ' spans the room.
                    If Not (blockObject(Block_id).blockgraphicobject.polygon) Then
                        editblockZDistInput.Text = CStr((returnUsingUnit((blockObject(Block_id).blockgraphicobject.Y - Origin_y) / convertGraphLength, ldUnit)))
                    Else
                        editblockZDistInput.Text = CStr((returnUsingUnit((blockObject(Block_id).blockgraphicobject.pts(0).Y - Origin_y) / convertGraphLength, ldUnit)))
                    End If

                    editblockHghInput.Text = CStr((returnUsingUnit(1, ldUnit)))
                    editblockLenInput.Text = CStr((returnUsingUnit(objRoom.RoomLength, ldUnit)))
                    editblockWidInput.Text = CStr((returnUsingUnit(1, ldUnit)))
                    editBlockColor.BackColor = Color.Gray

                    DesignSurface1.SelectedObject = blockgraphic
                    If Not (DesignSurface1.SelectedObject Is Nothing) Then updateBttn_Click(sender, e)
            End Select
        End If

    End Sub


    ''' <summary>
    ''' Enter on the "New" Y box copies a numeric value into editBlockYDistInput and commits. Text
    ''' that is not numeric is ignored without a message. The Leave handler reuses this path with a
    ''' synthetic Enter.
    ''' </summary>
    Private Sub editBlockYDistInputNew_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles editBlockYDistInputNew.KeyDown
        If e.KeyValue = Keys.Enter Then
            If Not (DesignSurface1.SelectedObject Is Nothing) Then
                If Not IsNumeric(editBlockYDistInputNew.Text) Then Exit Sub
                editBlockYDistInput.Text = CStr(CDbl(editBlockYDistInputNew.Text))
                ' For a block with new_loc 7, the height is set to fill the gap up to the ceiling
                ' or return plenum top. For example, a ceiling at 9 with Y 8 gives a height of 1.
                If blockObject(Block_id).new_loc = 7 Then
                    Dim yce As Double
                    If celReturn.Checked = True Then
                        yce = returnToFeet(objRoom.RoomHeight, objRoom.RoomHUnit) + returntofeetindex(objRoom.RetPlenumhtinput, objRoom.RetPlenumhtunit)
                    Else
                        yce = returnToFeet(objRoom.RoomHeight, objRoom.RoomHUnit)
                    End If
                    ' This uses the Y value before the loc 1 shift below, so the height is
                    ' measured from the value as typed.
                    editblockHghInput.Text = CStr((returnUsingUnit(yce - returntofeetindex((CDbl(editBlockYDistInput.Text)), editBlockYDistUnit.SelectedIndex), editblockHghUnit.SelectedIndex)))
                End If


                ' For loc 1 blocks, the typed Y is taken as measured from the plenum floor and
                ' stored relative to level 0 by subtracting the plenum height. For example, 3
                ' typed with a plenum of 2 is stored as 1. The typed text is read in
                ' editBlockYDistUnit's unit.
                If blockObject(Block_id).loc = 1 Then
                    Dim hghtroom, yce As Double
                    hghtroom = returnToFeet(objRoom.PlenumHeight, objRoom.RoomPUnit)

                    yce = returntofeetindex(CDbl(editBlockYDistInputNew.Text), editBlockYDistUnit.SelectedIndex)
                    yce = yce - hghtroom
                    editBlockYDistInput.Text = CStr((returnUsingUnit(yce, editBlockYDistUnit.SelectedIndex)))
                End If

                updateBttn_Click(sender, e)
            End If
        End If
    End Sub
    ''' <summary>
    ''' This follows the same steps as the Y offset box, for the cylinder's Y centre, with its own
    ''' unit box. There is no ceiling-height adjustment here.
    ''' </summary>
    Private Sub editBlockYcentNew_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles editBlockYcentNew.KeyDown
        If e.KeyValue = Keys.Enter Then
            If Not (DesignSurface1.SelectedObject Is Nothing) Then
                If Not IsNumeric(editBlockYcentNew.Text) Then Exit Sub
                editBlockYcent.Text = CStr(CDbl(editBlockYcentNew.Text))


                If blockObject(Block_id).loc = 1 Then
                    Dim hghtroom, yce As Double
                    hghtroom = returnToFeet(objRoom.PlenumHeight, objRoom.RoomPUnit)
                    ' Example: 5 typed with a plenum of 2 gives a stored Y centre of 3 for a loc 1
                    ' block.
                    yce = returntofeetindex(CDbl(editBlockYcentNew.Text), editBlockYcentUnit.SelectedIndex)
                    yce = yce - hghtroom
                    editBlockYcent.Text = CStr((returnUsingUnit(yce, editBlockYcentUnit.SelectedIndex)))
                End If
                updateBttn_Click(sender, e)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Leaving the box behaves like pressing Enter, so a value typed and then tabbed away from is
    ''' still applied.
    ''' </summary>
    Private Sub editBlockYDistInputNew_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles editBlockYDistInputNew.Leave
        If Not (DesignSurface1.SelectedObject Is Nothing) Then
            ' A KeyEventArgs built from Keys.Enter passes the KeyValue test in the KeyDown
            ' handler.
            Dim e2 As New System.Windows.Forms.KeyEventArgs(Keys.Enter)
            editBlockYDistInputNew_KeyDown(sender, e2)
        End If
    End Sub

    Private Sub editBlockYcentNew_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles editBlockYcentNew.Leave
        If Not (DesignSurface1.SelectedObject Is Nothing) Then
            Dim e2 As New System.Windows.Forms.KeyEventArgs(Keys.Enter)
            editBlockYcentNew_KeyDown(sender, e2)
        End If
    End Sub

    ''' <summary>
    ''' The main radius box receives half of the typed value, so 4 typed here becomes 2.
    ''' </summary>
    Private Sub editBlockRadNew_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles editBlockRadNew.KeyDown
        If e.KeyValue = Keys.Enter Then
            If Not (DesignSurface1.SelectedObject Is Nothing) Then
                If Not IsNumeric(editBlockRadNew.Text) Then Exit Sub
                editBlockRad.Text = CStr((CDbl(editBlockRadNew.Text) / 2))
                updateBttn_Click(sender, e)
            End If
        End If
    End Sub
    Private Sub editBlockRadNew_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles editBlockRadNew.Leave
        If Not (DesignSurface1.SelectedObject Is Nothing) Then
            Dim e2 As New System.Windows.Forms.KeyEventArgs(Keys.Enter)
            editBlockRadNew_KeyDown(sender, e2)
        End If
    End Sub

    ''' <summary>
    ''' This follows the same steps as the Y offset box, for a start Y field read in
    ''' editBlockSYUnit's unit, with the same plenum shift for loc 1 blocks.
    ''' </summary>
    Private Sub editBlockstartYNew_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles editBlockstartYNew.KeyDown

        If e.KeyValue = Keys.Enter Then
            If Not (DesignSurface1.SelectedObject Is Nothing) Then


                If Not IsNumeric(editBlockstartYNew.Text) Then Exit Sub
                editBlockstartY.Text = CStr(CDbl(editBlockstartYNew.Text))
                If blockObject(Block_id).loc = 1 Then
                    Dim hghtroom, yss As Double
                    hghtroom = returnToFeet(objRoom.PlenumHeight, objRoom.RoomPUnit)
                    yss = returntofeetindex(CDbl(editBlockstartYNew.Text), editBlockSYUnit.SelectedIndex)

                    ' Example: 6 typed with a plenum of 2 stores 4.
                    yss = yss - hghtroom
                    editBlockstartY.Text = CStr((returnUsingUnit(yss, editBlockSYUnit.SelectedIndex)))
                End If
                updateBttn_Click(sender, e)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Leaving the start Y box commits it through the Enter path, but only while a shape is
    ''' selected.
    ''' </summary>
    Private Sub editBlockstartYNew_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles editBlockstartYNew.Leave
        If Not (DesignSurface1.SelectedObject Is Nothing) Then
            Dim e2 As New System.Windows.Forms.KeyEventArgs(Keys.Enter)
            editBlockstartYNew_KeyDown(sender, e2)
        End If
    End Sub
End Class
