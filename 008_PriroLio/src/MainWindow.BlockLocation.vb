' Handlers on the block tab of the form keep the block input controls consistent with the chosen
' location and with the stored block data. When the location combo changes, the main handler
' branches on location and shape type. It fills the position, height, unit and heat controls with
' defaults derived from the room's plenum, room and return-plenum heights. It then pushes those
' values to the selected graphic through updateBttn_Click and callTheUpdate. Every branch detaches
' DesignSurface1.SelectedObject while it writes controls and reattaches it afterwards, so handlers
' that test for a selection, such as the length and width unit handlers here, stay idle during
' that window. Those two handlers re-express the stored cub length or width in a newly chosen unit
' and record that unit's index.
Option Strict Off
Option Explicit On

Imports Welvoro.RSFLib

Imports Welvoro.CoolSim
Imports System.Math
Imports Welvoro.Comm
Imports Welvoro.Comm.Gui
Imports System.Windows.Forms
Imports System.Drawing
Imports System.IO
Imports Welvoro.Comm.Graphics
Imports PriroLio.GraphicObjects
Imports GraphicsSurface

Partial Public Class MainWindow
    Inherits System.Windows.Forms.Form

    '=====================================================================
    'This code is a part of the class file for Form, Mainwindow.vb.
    '=====================================================================
    'This code contains functions and definitions for the controls used
    'in the Equipment Tab entitled "Block"

    'Initialize various parameters for the Block Detail Tab
    Private Sub editBlockLocation_SelectedIndexChanged(ByVal sender As System.Object, _
        ByVal e As System.EventArgs) Handles editBlockLocation.SelectedIndexChanged

        ' Location and blocktype are read once here, so the later reset of editBlockType to 0 in
        ' locations 3 and 4 does not change which branch runs. Location 0 is the floor, 1 the
        ' plenum and 2 the ceiling; blocktype 0 is rectangular, 1 cylindrical and 2 polygonal.
        Dim location, blocktype As Integer

        ' With no selected graphic nothing is reset, and the final callTheUpdate is skipped as
        ' well. This guard makes the re-raised change a no-op when the ceiling branch restores the
        ' previous location, because that branch clears the selection first. It also ensures
        ' tmpObject is non-null where locations 3 and 4 read its X and Y.
        If Not DesignSurface1.SelectedObject Is Nothing Then

            location = editBlockLocation.SelectedIndex
            blocktype = editBlockType.SelectedIndex

            ' Heat input is enabled up front for every location and only the ceiling branch turns
            ' it off again, so moving a block away from the ceiling makes heat editable once more.
            editblockheatgenInput.Enabled = True
            editBlockHeatGenUnit.Enabled = True

            '=======================================================================================================

            Select Case location

                Case 0 'When the location of the block is on the floor

                    ' Each location gives the color swatch its own color: this ARGB value for
                    ' floor, Chocolate for plenum, SandyBrown for ceiling and red for locations 3
                    ' and 4.
                    Me.editBlockColor.BackColor = Color.FromArgb(255, 128, 128, 255)

                    'Setting the Shape and width of the floor tile
                    editBlockType.Enabled = True

                    '----------------------------------------------------------------
                    'based on the selected data on the first combo box, shape of the floor(?), the textboxes
                    'are updated. 
                    If blocktype = 0 Then

                        ' Detach the selection before writing controls. Handlers that test
                        ' DesignSurface1.SelectedObject for Nothing, like the length and width
                        ' unit handlers below, then skip their work, so setting a unit index here
                        ' does not rescale stored block values. The selection is restored
                        ' afterwards, and updateBttn_Click applies the new defaults once.
                        Dim tmpObject As GraphicObject = Me.DesignSurface1.SelectedObject
                        DesignSurface1.SelectedObject = Nothing

                        ' Re-enable the rectangle's Y and height inputs, which the ceiling branch
                        ' disables, so a block moved from the ceiling back to the floor becomes
                        ' editable again.
                        Me.editBlockYDistInput.Enabled = True
                        Me.editBlockYDistUnit.Enabled = True
                        Me.editblockHghInput.Enabled = True
                        Me.editblockHghUnit.Enabled = True
                        ' Floor defaults are a Y distance of 0 and a height of 6 passed through
                        ' returnUsingUnit for ldUnit, with both unit combos on ldUnit so that text
                        ' and unit agree. Numbers are assigned to Text by implicit conversion,
                        ' which Option Strict Off permits.
                        Me.editBlockYDistInput.Text = 0
                        Me.editBlockYDistUnit.SelectedIndex = ldUnit 'This is the default value of the "length unit"
                        Me.editblockHghInput.Text = returnUsingUnit(6, ldUnit)
                        Me.editblockHghUnit.SelectedIndex = ldUnit 'This is the default value of the "length unit"

                        DesignSurface1.SelectedObject = tmpObject

                        If Not DesignSurface1.SelectedObject Is Nothing Then

                            ' updateBttn_Click is called directly with this handler's sender and e
                            ' to push the new control values onto the restored selection; it runs
                            ' only while a graphic is selected.
                            Me.updateBttn_Click(sender, e)

                        End If

                    End If
                    '------------------------------------------------------------------
                    'This is the part where you decide which shape to present the block
                    'in the Document room. Now, there are only 2 choices: 1. rectangular,
                    '2. Circular

                    If blocktype = 1 Then

                        ' The cylinder branch covers both orientations. editVertCyl selects the
                        ' vertical controls (center Y and height); otherwise editblockplane index
                        ' 0 selects the xy-plane controls and any other index the yz-plane
                        ' controls.
                        Dim tmpObject As GraphicObject = Me.DesignSurface1.SelectedObject
                        DesignSurface1.SelectedObject = Nothing

                        If Me.editVertCyl.Checked Then

                            Me.editBlockYcent.Enabled = True
                            Me.editBlockYcentUnit.Enabled = True
                            Me.editBlockHgh.Enabled = True
                            Me.editBlockHghCylUnit.Enabled = True
                            Me.editBlockYcentUnit.SelectedIndex = ldUnit 'This is the default value of the "length unit"
                            Me.editBlockHghCylUnit.SelectedIndex = ldUnit 'This is the default value of the "length unit"
                            Me.editBlockYcent.Text = 0
                            Me.editBlockHgh.Text = returnUsingUnit(6, ldUnit)

                        Else

                            If Me.editblockplane.SelectedIndex = 0 Then
                                Me.editcylxyplaneyunit.SelectedIndex = ldUnit 'This is the default value of the "length unit"
                                Me.editcylxyplanerunit.SelectedIndex = 0 ' This is the default value of the distance unit is "ft".
                                Me.editcylxyplaneyinput.Text = returnUsingUnit(2, ldUnit)
                                ' The radius is the literal 1, not run through returnUsingUnit, so
                                ' it is paired with the fixed unit index 0 rather than with
                                ' ldUnit.
                                Me.editcylxyplanerinput.Text = 1
                            Else
                                Me.editcylyzplaneyunit.SelectedIndex = ldUnit 'This is the default value of the "length unit"
                                Me.editcylyzplanerunit.SelectedIndex = 0 ' This is the default value of the distance unit is "ft".
                                Me.editcylyzplaneyinput.Text = returnUsingUnit(2, ldUnit)
                                Me.editcylyzplanerinput.Text = 1
                            End If
                        End If

                        DesignSurface1.SelectedObject = tmpObject

                        If Not DesignSurface1.SelectedObject Is Nothing Then

                            Me.updateBttn_Click(sender, e)

                        End If

                    End If

                    If blocktype = 2 Then

                        ' Regular and irregular polygons use separate controls. The two checks are
                        ' independent Ifs, each of which detaches the selection, fills its
                        ' defaults and calls updateBttn_Click on its own.
                        If Me.regularPoly.Checked Then
                            Dim tmpObject As GraphicObject = Me.DesignSurface1.SelectedObject
                            DesignSurface1.SelectedObject = Nothing

                            Me.editBlockstartY.Enabled = True
                            Me.editBlockSYUnit.Enabled = True
                            Me.editblockReghgh.Enabled = True
                            Me.editBlockHghregUnit.Enabled = True
                            Me.editBlockSYUnit.SelectedIndex = ldUnit  'This is the default value of the "length unit"
                            Me.editBlockHghregUnit.SelectedIndex = ldUnit  'This is the default value of the "length unit"
                            Me.editBlockstartY.Text = 0
                            Me.editblockReghgh.Text = returnUsingUnit(6, ldUnit)
                            DesignSurface1.SelectedObject = tmpObject
                            If Not DesignSurface1.SelectedObject Is Nothing Then
                                Me.updateBttn_Click(sender, e)
                            End If

                        End If

                        If Me.irregularPoly.Checked Then

                            Dim tmpObject As GraphicObject = Me.DesignSurface1.SelectedObject
                            DesignSurface1.SelectedObject = Nothing
                            Me.editBlockIrregY.Enabled = True
                            Me.editBlockIrregYUnit.Enabled = True
                            Me.editBlockIrregHgh.Enabled = True
                            Me.editBlockIrregHghUnit.Enabled = True
                            Me.editBlockIrregYUnit.SelectedIndex = ldUnit 'This is the default value of the "length unit"
                            Me.editBlockIrregHghUnit.SelectedIndex = ldUnit 'This is the default value of the "length unit"
                            Me.editBlockIrregY.Text = 0
                            Me.editBlockIrregHgh.Text = returnUsingUnit(6, ldUnit)
                            DesignSurface1.SelectedObject = tmpObject

                            If Not DesignSurface1.SelectedObject Is Nothing Then

                                Me.updateBttn_Click(sender, e)

                            End If

                        End If

                    End If
                    '=======================================
                Case 1  'When the location of the block is on Plenum

                    Me.editBlockColor.BackColor = Color.Chocolate

                    'Setting the Shape and width of the floor tile
                    editBlockType.Enabled = True

                    '----------------------------------------------------------------
                    'based on the selected data on the first combo box, shape of the floor(?), the textboxes
                    'are updated. 
                    If blocktype = 0 Then

                        '=========================================================

                        Dim tmpObject As GraphicObject = Me.DesignSurface1.SelectedObject
                        DesignSurface1.SelectedObject = Nothing

                        ' Re-enable the inputs the ceiling branch disables, so they are editable
                        ' again when a block moves from the ceiling into the plenum.
                        Me.editBlockYDistInput.Enabled = True
                        Me.editBlockYDistUnit.Enabled = True
                        Me.editblockHghInput.Enabled = True
                        Me.editblockHghUnit.Enabled = True
                        ' The unit combos are first set to objRoom.RoomPUnit so that their
                        ' SelectedIndex supplies the plenum height's unit index to
                        ' returntofeetindex. They are switched to ldUnit only after the text is
                        ' computed, to match returnUsingUnit's target; switching them earlier
                        ' would convert the plenum height with the wrong index.
                        Me.editBlockYDistUnit.SelectedItem = objRoom.RoomPUnit
                        Me.editblockHghUnit.SelectedItem = objRoom.RoomPUnit
                        ' Plenum defaults place the block half a plenum below zero and make it a
                        ' third of the plenum tall. For example, a converted plenum height of 3
                        ' gives a Y of -1.5 and a height of 1.
                        Me.editBlockYDistInput.Text = -(returnUsingUnit(returntofeetindex(objRoom.PlenumHeight, editBlockYDistUnit.SelectedIndex), ldUnit)) / 2
                        Me.editblockHghInput.Text = (returnUsingUnit(returntofeetindex(objRoom.PlenumHeight, editblockHghUnit.SelectedIndex), ldUnit)) / 3
                        Me.editBlockYDistUnit.SelectedIndex = ldUnit
                        Me.editblockHghUnit.SelectedIndex = ldUnit

                        DesignSurface1.SelectedObject = tmpObject
                        If Not DesignSurface1.SelectedObject Is Nothing Then

                            Me.updateBttn_Click(sender, e)

                        End If

                    End If
                    '------------------------------------------------------------------
                    'This is the part where you decide which shape to present the block
                    'in the Document room. Now, there are only 2 choices: 1. rectangular,
                    '2. Circular
                    If blocktype = 1 Then

                        If Me.editVertCyl.Checked Then

                            Dim tmpObject As GraphicObject = Me.DesignSurface1.SelectedObject
                            DesignSurface1.SelectedObject = Nothing

                            Me.editBlockYcent.Enabled = True
                            Me.editBlockYcentUnit.Enabled = True
                            Me.editBlockHgh.Enabled = True
                            Me.editBlockHghCylUnit.Enabled = True

                            Me.editBlockYcentUnit.SelectedItem = objRoom.RoomPUnit
                            Me.editBlockHghCylUnit.SelectedItem = objRoom.RoomPUnit
                            ' A vertical cylinder in the plenum follows the same rule as the
                            ' rectangle: center Y at minus half, and height at one third, of the
                            ' converted plenum height.
                            Me.editBlockYcent.Text = -(returnUsingUnit(returntofeetindex(objRoom.PlenumHeight, editBlockYcentUnit.SelectedIndex), ldUnit)) / 2
                            Me.editBlockHgh.Text = (returnUsingUnit(returntofeetindex(objRoom.PlenumHeight, editBlockHghCylUnit.SelectedIndex), ldUnit)) / 3
                            Me.editBlockYcentUnit.SelectedIndex = ldUnit 'This is the default value of the "length unit"
                            Me.editBlockHghCylUnit.SelectedIndex = ldUnit 'This is the default value of the "length unit"

                            DesignSurface1.SelectedObject = tmpObject
                            If Not DesignSurface1.SelectedObject Is Nothing Then

                                Me.updateBttn_Click(sender, e)

                            End If

                        Else

                            If Me.editblockplane.SelectedIndex = 0 Then

                                Dim tmpObject As GraphicObject = Me.DesignSurface1.SelectedObject
                                DesignSurface1.SelectedObject = Nothing

                                Me.editcylxyplaneyinput.Enabled = True
                                Me.editcylxyplaneyunit.Enabled = True
                                Me.editcylxyplanerinput.Enabled = True
                                Me.editcylxyplanerunit.Enabled = True
                                Me.editcylxyplaneyunit.SelectedItem = objRoom.RoomPUnit
                                Me.editcylxyplanerunit.SelectedItem = objRoom.RoomPUnit
                                ' For a horizontal cylinder the plenum height is halved before
                                ' returntofeetindex and returnUsingUnit are applied, and the
                                ' result is negated to give the center Y.
                                Me.editcylxyplaneyinput.Text = -(returnUsingUnit(returntofeetindex(objRoom.PlenumHeight / 2, editcylxyplaneyunit.SelectedIndex), ldUnit))
                                ' The radius is a third of the raw PlenumHeight with no
                                ' conversion. Its unit combo stays on RoomPUnit instead of being
                                ' switched to ldUnit, so the number is read in the plenum's own
                                ' unit: a plenum of 3 gives a radius of 1 in that unit.
                                Me.editcylxyplanerinput.Text = (objRoom.PlenumHeight / 3)
                                Me.editcylxyplaneyunit.SelectedIndex = ldUnit 'This is the default value of the "length unit"

                                DesignSurface1.SelectedObject = tmpObject
                                If Not DesignSurface1.SelectedObject Is Nothing Then

                                    Me.updateBttn_Click(sender, e)

                                End If

                            End If

                            ' This is a separate If rather than an Else. An editblockplane index
                            ' other than 0 or 1 leaves both control sets untouched and skips
                            ' updateBttn_Click.
                            If Me.editblockplane.SelectedIndex = 1 Then

                                Dim tmpObject As GraphicObject = Me.DesignSurface1.SelectedObject
                                DesignSurface1.SelectedObject = Nothing

                                Me.editcylyzplaneyinput.Enabled = True
                                Me.editcylyzplaneyunit.Enabled = True
                                Me.editcylyzplanerinput.Enabled = True
                                Me.editcylyzplanerunit.Enabled = True
                                Me.editcylyzplaneyunit.SelectedItem = objRoom.RoomPUnit
                                Me.editcylyzplanerunit.SelectedItem = objRoom.RoomPUnit
                                Me.editcylyzplaneyinput.Text = -(returnUsingUnit(returntofeetindex(objRoom.PlenumHeight / 2, editcylyzplaneyunit.SelectedIndex), ldUnit))
                                Me.editcylyzplanerinput.Text = (objRoom.PlenumHeight / 3)
                                Me.editcylyzplaneyunit.SelectedIndex = ldUnit 'This is the default value of the "length unit"

                                DesignSurface1.SelectedObject = tmpObject
                                If Not DesignSurface1.SelectedObject Is Nothing Then

                                    Me.updateBttn_Click(sender, e)

                                End If

                            End If

                        End If

                    End If
                    '----------------------------------------------------------------------
                    If blocktype = 2 Then

                        If Me.regularPoly.Checked Then

                            Dim tmpObject As GraphicObject = Me.DesignSurface1.SelectedObject
                            DesignSurface1.SelectedObject = Nothing

                            ' Polygon controls are re-enabled here for the same reason as the
                            ' rectangle inputs, since the ceiling branch disables them.
                            Me.editBlockstartY.Enabled = True
                            Me.editBlockSYUnit.Enabled = True
                            Me.editblockReghgh.Enabled = True
                            Me.editBlockHghregUnit.Enabled = True
                            Me.editBlockSYUnit.SelectedItem = objRoom.RoomPUnit
                            Me.editBlockHghregUnit.SelectedItem = objRoom.RoomPUnit
                            Me.editBlockstartY.Text = -(returnUsingUnit(returntofeetindex(objRoom.PlenumHeight, editBlockSYUnit.SelectedIndex), ldUnit)) / 2
                            Me.editblockReghgh.Text = (returnUsingUnit(returntofeetindex(objRoom.PlenumHeight, editBlockHghregUnit.SelectedIndex), ldUnit)) / 3
                            Me.editBlockSYUnit.SelectedIndex = ldUnit
                            Me.editBlockHghregUnit.SelectedIndex = ldUnit

                            DesignSurface1.SelectedObject = tmpObject
                            If Not DesignSurface1.SelectedObject Is Nothing Then

                                Me.updateBttn_Click(sender, e)

                            End If

                        End If

                        If Me.irregularPoly.Checked Then

                            Dim tmpObject As GraphicObject = Me.DesignSurface1.SelectedObject
                            DesignSurface1.SelectedObject = Nothing

                            Me.editBlockIrregY.Enabled = True
                            Me.editBlockIrregYUnit.Enabled = True
                            Me.editBlockIrregHgh.Enabled = True
                            Me.editBlockIrregHghUnit.Enabled = True
                            Me.editBlockIrregYUnit.SelectedItem = objRoom.RoomPUnit
                            Me.editBlockIrregHghUnit.SelectedItem = objRoom.RoomPUnit
                            Me.editBlockIrregY.Text = -(returnUsingUnit(returntofeetindex(objRoom.PlenumHeight, editBlockIrregYUnit.SelectedIndex), ldUnit)) / 2
                            Me.editBlockIrregHgh.Text = (returnUsingUnit(returntofeetindex(objRoom.PlenumHeight, editBlockIrregHghUnit.SelectedIndex), ldUnit)) / 3
                            Me.editBlockIrregYUnit.SelectedIndex = ldUnit 'This is the default value of the "length unit"
                            Me.editBlockIrregHghUnit.SelectedIndex = ldUnit 'This is the default value of the "length unit"

                            DesignSurface1.SelectedObject = tmpObject
                            If Not DesignSurface1.SelectedObject Is Nothing Then

                                Me.updateBttn_Click(sender, e)

                            End If

                        End If

                    End If
                    '============================================================
                Case 2  'When the location of the block is Ceiling
                    ' A ceiling block carries no heat. The heat inputs are disabled, and the heat
                    ' on blockObject(Block_id) is zeroed directly in the stored object rather than
                    ' through the form.
                    Me.editBlockColor.BackColor = Color.SandyBrown
                    Me.editblockheatgenInput.Enabled = False
                    Me.editBlockHeatGenUnit.Enabled = False
                    ' Heat is kept only for a horizontal cylinder, the one case that is rejected
                    ' below and reverted to its previous location, so a refused change does not
                    ' wipe the stored heat. Rectangles, vertical cylinders and polygons all have
                    ' their heat set to 0.
                    If Not (blocktype = 1 And Not Me.editVertCyl.Checked) Then blockObject(Block_id).heat = 0
                    'Setting the Shape and width of the floor tile
                    editBlockType.Enabled = True

                    '----------------------------------------------------------------
                    'based on the selected data on the first combo box, shape of the floor(?), the textboxes
                    'are updated. 
                    If blocktype = 0 Then
                        Dim tmpObject As GraphicObject = Me.DesignSurface1.SelectedObject
                        DesignSurface1.SelectedObject = Nothing
                        ' Position and height are fixed for a ceiling block, so these inputs are
                        ' disabled and filled with computed values that the user cannot edit.
                        Me.editBlockYDistInput.Enabled = False
                        Me.editBlockYDistUnit.Enabled = False
                        Me.editblockHghInput.Enabled = False
                        Me.editblockHghUnit.Enabled = False
                        ' As in the plenum branch, the Y unit combo briefly holds RoomPUnit so
                        ' that its index can convert the plenum height; Y becomes minus the full
                        ' plenum height, expressed in ldUnit.
                        Me.editBlockYDistUnit.SelectedItem = objRoom.RoomPUnit
                        Me.editBlockYDistInput.Text = -(returnUsingUnit(returntofeetindex(objRoom.PlenumHeight, editBlockYDistUnit.SelectedIndex), ldUnit))
                        Me.editBlockYDistUnit.SelectedIndex = ldUnit
                        Me.editblockHghUnit.SelectedIndex = 0
                        ' Height spans room plus plenum, plus the return plenum when Retplenum is
                        ' set. Each term is passed through returnToFeet or returntofeetindex with
                        ' its own unit before the sum goes to returnUsingUnit. If the terms come
                        ' to 9, 2 and 2 in feet, the sum is 11 without a return plenum and 13 with
                        ' one.
                        If objRoom.Retplenum Then
                            Me.editblockHghInput.Text = ((returnUsingUnit(returnToFeet(objRoom.RoomHeight, objRoom.RoomHUnit) + returnToFeet(objRoom.PlenumHeight, objRoom.RoomPUnit) _
                            + returntofeetindex(objRoom.RetPlenumhtinput, objRoom.RetPlenumhtunit), ldUnit)))
                        Else
                            Me.editblockHghInput.Text = ((returnUsingUnit(returnToFeet(objRoom.RoomHeight, objRoom.RoomHUnit) + returnToFeet(objRoom.PlenumHeight, objRoom.RoomPUnit), ldUnit)))
                        End If
                        Me.editblockHghUnit.SelectedIndex = ldUnit

                        DesignSurface1.SelectedObject = tmpObject

                        If Not DesignSurface1.SelectedObject Is Nothing Then

                            Me.updateBttn_Click(sender, e)

                        End If

                    End If
                    If blocktype = 1 Then
                        ' A vertical cylinder on the ceiling gets the same locked values as the
                        ' rectangle: center Y at minus the plenum height, and height across room,
                        ' plenum and any return plenum.
                        If Me.editVertCyl.Checked Then
                            Dim tmpObject As GraphicObject = Me.DesignSurface1.SelectedObject
                            DesignSurface1.SelectedObject = Nothing
                            Me.editBlockYcent.Enabled = False
                            Me.editBlockYcentUnit.Enabled = False
                            Me.editBlockHgh.Enabled = False
                            Me.editBlockHghCylUnit.Enabled = False
                            Me.editBlockYcentUnit.SelectedItem = objRoom.RoomPUnit
                            Me.editBlockYcent.Text = -(returnUsingUnit(returntofeetindex(objRoom.PlenumHeight, editBlockYcentUnit.SelectedIndex), ldUnit))
                            Me.editBlockYcentUnit.SelectedIndex = ldUnit
                            Me.editBlockHghCylUnit.SelectedIndex = 0
                            If objRoom.Retplenum Then
                                Me.editBlockHgh.Text = ((returnUsingUnit(returnToFeet(objRoom.RoomHeight, objRoom.RoomHUnit) + returnToFeet(objRoom.PlenumHeight, objRoom.RoomPUnit) _
                                        + returntofeetindex(objRoom.RetPlenumhtinput, objRoom.RetPlenumhtunit), ldUnit)))
                            Else
                                Me.editBlockHgh.Text = ((returnUsingUnit(returnToFeet(objRoom.RoomHeight, objRoom.RoomHUnit) + returnToFeet(objRoom.PlenumHeight, objRoom.RoomPUnit), ldUnit)))
                            End If
                            Me.editBlockHghCylUnit.SelectedIndex = ldUnit

                            DesignSurface1.SelectedObject = tmpObject
                            If Not DesignSurface1.SelectedObject Is Nothing Then

                                Me.updateBttn_Click(sender, e)

                            End If

                        Else
                            ' A horizontal cylinder cannot sit on the ceiling. The stored location
                            ' is read before anything changes, the user is told, and the combo is
                            ' set back to that location. The selection is cleared first, so the
                            ' re-raised location change returns without acting, and the heat
                            ' inputs disabled above are enabled again.
                            Dim preLoc As Integer = blockObject(Block_id).loc
                            MsgBox("Horizontal Block can not be modeled as a Column.", MsgBoxStyle.Information + MsgBoxStyle.OkOnly, "CoolSim")
                            Dim tmpObject As GraphicObject = Me.DesignSurface1.SelectedObject
                            DesignSurface1.SelectedObject = Nothing
                            Me.editBlockLocation.SelectedIndex = preLoc
                            editblockheatgenInput.Enabled = True
                            editBlockHeatGenUnit.Enabled = True
                            ' No updateBttn_Click is called here because the block keeps its
                            ' former location, but callTheUpdate after the Select still runs
                            ' because the selection has been restored.
                            DesignSurface1.SelectedObject = tmpObject

                        End If
                    End If
                    If blocktype = 2 Then

                        ' Regular and irregular polygons get the same ceiling values as the
                        ' rectangle, with the plenum and room terms summed in the other order.
                        If Me.regularPoly.Checked Then

                            Dim tmpObject As GraphicObject = Me.DesignSurface1.SelectedObject

                            DesignSurface1.SelectedObject = Nothing
                            Me.editBlockstartY.Enabled = False
                            Me.editBlockSYUnit.Enabled = False
                            Me.editblockReghgh.Enabled = False
                            Me.editBlockHghregUnit.Enabled = False
                            Me.editBlockSYUnit.SelectedItem = objRoom.RoomPUnit
                            Me.editBlockstartY.Text = -(returnUsingUnit(returntofeetindex(objRoom.PlenumHeight, editBlockSYUnit.SelectedIndex), ldUnit))
                            Me.editBlockSYUnit.SelectedIndex = ldUnit
                            Me.editBlockHghregUnit.SelectedIndex = 0
                            If objRoom.Retplenum Then
                                Me.editblockReghgh.Text = ((returnUsingUnit(returnToFeet(objRoom.PlenumHeight, objRoom.RoomPUnit) + returnToFeet(objRoom.RoomHeight, objRoom.RoomHUnit) _
                                + returntofeetindex(objRoom.RetPlenumhtinput, objRoom.RetPlenumhtunit), ldUnit)))
                            Else
                                Me.editblockReghgh.Text = ((returnUsingUnit(returnToFeet(objRoom.PlenumHeight, objRoom.RoomPUnit) + returnToFeet(objRoom.RoomHeight, objRoom.RoomHUnit), ldUnit)))
                            End If
                            Me.editBlockHghregUnit.SelectedIndex = ldUnit

                            DesignSurface1.SelectedObject = tmpObject
                            If Not DesignSurface1.SelectedObject Is Nothing Then
                                Me.updateBttn_Click(sender, e)
                            End If

                        End If

                        If Me.irregularPoly.Checked Then

                            Dim tmpObject As GraphicObject = Me.DesignSurface1.SelectedObject

                            DesignSurface1.SelectedObject = Nothing
                            Me.editBlockIrregY.Enabled = False
                            Me.editBlockIrregYUnit.Enabled = False
                            Me.editBlockIrregHgh.Enabled = False
                            Me.editBlockIrregHghUnit.Enabled = False
                            Me.editBlockIrregYUnit.SelectedItem = objRoom.RoomPUnit
                            Me.editBlockIrregY.Text = -(returnUsingUnit(returntofeetindex(objRoom.PlenumHeight, editBlockIrregYUnit.SelectedIndex), ldUnit))
                            Me.editBlockIrregYUnit.SelectedIndex = ldUnit
                            Me.editBlockIrregHghUnit.SelectedIndex = 0
                            If objRoom.Retplenum Then
                                Me.editBlockIrregHgh.Text = ((returnUsingUnit(returnToFeet(objRoom.PlenumHeight, objRoom.RoomPUnit) + returnToFeet(objRoom.RoomHeight, objRoom.RoomHUnit) + _
                                returntofeetindex(objRoom.RetPlenumhtinput, objRoom.RetPlenumhtunit), ldUnit)))
                            Else
                                Me.editBlockIrregHgh.Text = ((returnUsingUnit(returnToFeet(objRoom.PlenumHeight, objRoom.RoomPUnit) + returnToFeet(objRoom.RoomHeight, objRoom.RoomHUnit), ldUnit)))
                            End If
                            Me.editBlockIrregHghUnit.SelectedIndex = ldUnit

                            DesignSurface1.SelectedObject = tmpObject
                            If Not DesignSurface1.SelectedObject Is Nothing Then

                                Me.updateBttn_Click(sender, e)

                            End If

                        End If

                    End If
                    '-------------------------------------------------------------------
                Case 3  'Setting the Shape and width of the floor tile

                    ' Location 3 allows only rectangles. For a cylinder or polygon the user is
                    ' told, editblockupdate is called and the handler exits, which also skips the
                    ' final callTheUpdate.
                    If editBlockType.SelectedIndex = 1 Or editBlockType.SelectedIndex = 2 Then

                        MsgBox("PDU shape can not be specified as cylindrical or polygonal. Please convert the shape to rectangular.", MsgBoxStyle.Information + MsgBoxStyle.OkOnly, "CoolSim")
                        Call editblockupdate()

                        Exit Sub
                    End If

                    Dim tmpObject As GraphicObject = Me.DesignSurface1.SelectedObject

                    DesignSurface1.SelectedObject = Nothing

                    'The 1st combo box editBlockType is set to rectangle. 
                    'This allows access to the edit block width data.
                    Me.editBlockType.SelectedIndex = 0
                    ' Forcing type 0 and then disabling the combo keeps the block rectangular at
                    ' this location. The rectangle panel is shown and the cylinder and polygon
                    ' panels are hidden to match.
                    Me.editBlockType.Enabled = False

                    'Make the Pannel for the Block Detail Visible = True
                    Me.editblockCubPanel.Visible = True

                    'Set the property of the selection methods to false.
                    Me.editBlockCylPanel.Visible = False

                    'Set the Panel of the poly shape block to false.
                    Me.polyPanel.Visible = False

                    Me.editBlockYDistInput.Enabled = True
                    Me.editBlockYDistUnit.Enabled = True
                    Me.editblockHghInput.Enabled = True
                    Me.editblockHghUnit.Enabled = True
                    'Enter the default values
                    Me.editBlockYDistUnit.SelectedIndex = ldUnit 'This is the default value of the "length unit"
                    Me.editblockHghUnit.SelectedIndex = ldUnit 'This is the default value of the "length unit"

                    'Initialize the lenth and width unit to same as the distance and height
                    Me.editblockLenUnit.SelectedIndex = ldUnit
                    ' All four rectangle unit combos move to ldUnit. With the selection detached,
                    ' the length and width unit handlers skip rescaling cub length and width,
                    ' which suits this branch because fresh lengths are written next.
                    Me.editblockWidUnit.SelectedIndex = ldUnit
                    Me.editblockXDistUnit.SelectedIndex = ldUnit
                    Me.editblockZDistUnit.SelectedIndex = ldUnit

                    'Enter the default values
                    Me.editBlockYDistInput.Text = 0
                    ' X and Z distances come from the graphic's position on the design surface:
                    ' the offset from the origin is divided by convertGraphLength and then passed
                    ' through returnUsingUnit for ldUnit. The surface's Y maps to the Z distance.
                    ' For example, an X of 250 with Origin_x 50 and convertGraphLength 20 gives 10
                    ' before returnUsingUnit.
                    Me.editblockXDistInput.Text = returnUsingUnit((tmpObject.X - Origin_x) / convertGraphLength, ldUnit)
                    Me.editblockZDistInput.Text = returnUsingUnit((tmpObject.Y - Origin_y) / convertGraphLength, ldUnit)
                    Me.editblockHghInput.Text = returnUsingUnit(6, ldUnit) '=========================
                    ' Location 3 defaults to a length of 2, a width of 3, a height of 6 and a Y of
                    ' 0, all passed through returnUsingUnit for ldUnit.
                    Me.editblockLenInput.Text = returnUsingUnit(2, ldUnit)
                    Me.editblockWidInput.Text = returnUsingUnit(3, ldUnit)
                    'Set the color of the block shape to red
                    Me.editBlockColor.BackColor = Color.FromArgb(255, 255, 0, 0)

                    ' Heat defaults to 1000 through returnCCapUsingUnit with pwUnit, and its unit
                    ' combo is set to pwUnit so that text and unit agree.
                    editBlockHeatGenUnit.SelectedIndex = pwUnit
                    editblockheatgenInput.Text = returnCCapUsingUnit(1000, pwUnit)

                    DesignSurface1.SelectedObject = tmpObject

                    If Not DesignSurface1.SelectedObject Is Nothing Then

                        Me.updateBttn_Click(sender, e)

                    End If

                Case 4  'Setting the Shape and width of the floor tile

                    ' This location returns early for type 1 or 2, so the defaults below run only
                    ' when type 0 is selected. Exit Sub skips the final callTheUpdate as well.
                    If editBlockType.SelectedIndex = 1 Or editBlockType.SelectedIndex = 2 Then

                        ' Unlike location 3, this location calls editblockupdate without showing a
                        ' message first.
                        Call editblockupdate()

                        Exit Sub
                    End If
                    Dim tmpObject As GraphicObject = Me.DesignSurface1.SelectedObject

                    DesignSurface1.SelectedObject = Nothing

                    'The 1st combo box editBlockType is set to rectangle. 
                    'This allows access to the edit block width data.
                    Me.editBlockType.SelectedIndex = 0
                    Me.editBlockType.Enabled = False

                    'Make the Pannel for the Block Detail Visible = True
                    Me.editblockCubPanel.Visible = True

                    'Set the property of the selection methods to false.
                    Me.editBlockCylPanel.Visible = False

                    'Set the Panel of the poly shape block to false.
                    Me.polyPanel.Visible = False

                    Me.editBlockYDistInput.Enabled = True
                    Me.editBlockYDistUnit.Enabled = True
                    Me.editblockHghInput.Enabled = True
                    Me.editblockHghUnit.Enabled = True
                    'Enter the default values
                    Me.editBlockYDistUnit.SelectedIndex = ldUnit 'This is the default value of the "length unit"
                    Me.editblockHghUnit.SelectedIndex = ldUnit 'This is the default value of the "length unit"

                    'Initialize the lenth and width unit to same as the distance and height
                    Me.editblockLenUnit.SelectedIndex = ldUnit
                    Me.editblockWidUnit.SelectedIndex = ldUnit
                    Me.editblockXDistUnit.SelectedIndex = ldUnit
                    Me.editblockZDistUnit.SelectedIndex = ldUnit

                    'Enter the default values
                    Me.editBlockYDistInput.Text = 0
                    Me.editblockXDistInput.Text = returnUsingUnit((tmpObject.X - Origin_x) / convertGraphLength, ldUnit)
                    Me.editblockZDistInput.Text = returnUsingUnit((tmpObject.Y - Origin_y) / convertGraphLength, ldUnit)
                    Me.editblockHghInput.Text = returnUsingUnit(6, ldUnit)
                    ' Location 4 matches location 3 except that the length defaults to 3 instead
                    ' of 2.
                    Me.editblockLenInput.Text = returnUsingUnit(3, ldUnit)
                    Me.editblockWidInput.Text = returnUsingUnit(3, ldUnit)
                    'Set the color of the block shape to red
                    Me.editBlockColor.BackColor = Color.FromArgb(255, 255, 0, 0)

                    editBlockHeatGenUnit.SelectedIndex = pwUnit
                    editblockheatgenInput.Text = returnCCapUsingUnit(1000, pwUnit)

                    DesignSurface1.SelectedObject = tmpObject

                    If Not DesignSurface1.SelectedObject Is Nothing Then

                        Me.updateBttn_Click(sender, e)

                    End If

            End Select

        End If

        '===============================================
        'Change the position value to reflect the change in origin
        If Not DesignSurface1.SelectedObject Is Nothing Then
            ' This runs after whichever branch was taken, as long as a graphic is selected,
            ' including the ceiling path that reverted the location. The early exits in locations
            ' 3 and 4 bypass it.
            Call callTheUpdate()
        End If


    End Sub

    ''' <summary>
    ''' When the length unit changes for a selected block, the stored length is passed through
    ''' returntofeetindex with its old unit index lUnit, then through returnUsingUnit with the new
    ''' index. The quantity is therefore re-expressed in the new unit rather than reinterpreted.
    ''' </summary>
    Private Sub editblockLenUnit_SelectedIndexChanged(ByVal sender As System.Object, _
    ByVal e As System.EventArgs) Handles editblockLenUnit.SelectedIndexChanged

        ' With no selection, or a selection that is not a block, the combo changes without
        ' touching stored data. The location handler relies on this when it detaches the selection
        ' before setting unit indexes.
        If Not DesignSurface1.SelectedObject Is Nothing Then
            If DesignSurface1.SelectedObject.Type = "BLOCK" Then


                blockObject(Block_id).cub.length = returnUsingUnit(returntofeetindex(blockObject(Block_id).cub.length, blockObject(Block_id).cub.lUnit), editblockLenUnit.SelectedIndex)
                ' lUnit must be updated after the conversion, because the conversion reads the old
                ' index; swapping the two lines would convert from the new unit to itself.
                blockObject(Block_id).cub.lUnit = editblockLenUnit.SelectedIndex
                ' Only the displayed text is rounded to 4 places, so 3.280839 shows as 3.2808. The
                ' stored length keeps full precision, so repeated unit switches do not accumulate
                ' rounding.
                editblockLenInput.Text = Math.Round(blockObject(Block_id).cub.length, 4)
            End If
        End If


    End Sub
    ''' <summary>
    ''' Width unit changes follow the same pattern as length, using cub.width and wUnit, and are
    ''' likewise skipped while no block is selected.
    ''' </summary>
    Private Sub editblockWidUnit_SelectedIndexChanged(ByVal sender As System.Object, _
    ByVal e As System.EventArgs) Handles editblockWidUnit.SelectedIndexChanged

        If Not DesignSurface1.SelectedObject Is Nothing Then
            If DesignSurface1.SelectedObject.Type = "BLOCK" Then


                blockObject(Block_id).cub.width = returnUsingUnit(returntofeetindex(blockObject(Block_id).cub.width, blockObject(Block_id).cub.wUnit), editblockWidUnit.SelectedIndex)
                ' wUnit is set after the conversion for the same reason as lUnit, and the
                ' displayed width is rounded to 4 places while the stored width is not.
                blockObject(Block_id).cub.wUnit = editblockWidUnit.SelectedIndex
                editblockWidInput.Text = Math.Round(blockObject(Block_id).cub.width, 4)

            End If
        End If

    End Sub

End Class
