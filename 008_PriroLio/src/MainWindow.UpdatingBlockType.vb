' Keeps the block editor in step with the location and shape chosen for the block selected on the
' design surface. updatingBlockType works in two passes. The first pass fills the vertical base
' and height fields for the chosen location: zero and fixed defaults for location 0, values below
' the plenum for location 1, and full room height for location 2, where heat input is also locked
' to zero. The second pass shows the panel for the chosen shape, works out a grid-snapped anchor
' point from the drawn shape, and rewrites the stored dimensions of blockObject(Block_id) in the
' ldUnit display unit. Form state shared by both passes (DesignSurface1.SelectedObject,
' blockObject(Block_id), objRoom, ldUnit and the reused path Pat) ties the steps together. Apart
' from a cube that stays a cube, each shape result is tested with intersect, and a hit puts the
' type combo back to the previous type.
Option Strict Off
Option Explicit On

Imports System.Runtime.Serialization.Formatters.Soap
Imports System.Runtime.Serialization.Formatters.Binary
Imports Welvoro.CoolSim.DTC
Imports Welvoro.CoolSim.Controls
Imports PriroLio.GraphicObjects
Imports PriroLio.GraphicsSurface


Partial Public Class MainWindow
    Inherits System.Windows.Forms.Form

#Region "Functions"
    ''' <summary>
    ''' Takes no parameters and reads both combos itself, so it must run after editBlockLocation and
    ''' editBlockType hold the new choice. Neither Select does anything while
    ''' DesignSurface1.SelectedObject is Nothing. The dummyblock cleanup still runs in that case.
    ''' </summary>
    Public Sub updatingBlockType()
        ' x and y hold the snapped anchor passed to recentBlockupdate. They start at 0 and stay 0
        ' in any branch where no stored type matches the tests below.
        Dim x As Double
        Dim y As Double

        If Not DesignSurface1.SelectedObject Is Nothing Then
            ' blockloc picks the vertical defaults: 0, 1 and 2 fill fields, and 3 has an empty
            ' case. Any other index, including -1, matches no case. s is the shape index the
            ' branch comments use: 0 cube, 1 cylinder, 2 polygon.
            Dim blockloc As Integer = editBlockLocation.SelectedIndex
            Dim s As Integer = editBlockType.SelectedIndex

            ' Heat input is re-enabled before the Select, so only location 2 leaves it disabled,
            ' and choosing any other location gives the input back.
            editblockheatgenInput.Enabled = True
            editBlockHeatGenUnit.Enabled = True

            Select Case blockloc
                Case 0
                    If s = 0 Then 'updating cube block default values for underfloor
                        editBlockYDistInput.Enabled = True
                        editBlockYDistUnit.Enabled = True
                        editblockHghInput.Enabled = True
                        editblockHghUnit.Enabled = True
                        ' Location 0 defaults are a base Y of 0 and a height of returnUsingUnit(6,
                        ' ldUnit). Each unit combo is set to ldUnit alongside its text, so the
                        ' number and its unit agree.
                        editBlockYDistInput.Text = 0
                        editBlockYDistUnit.SelectedIndex = ldUnit
                        editblockHghInput.Text = returnUsingUnit(6, ldUnit)
                        editblockHghUnit.SelectedIndex = ldUnit
                    End If
                    If s = 1 Then 'updating cylinderical block default values for underfloor
                        ' The selection is detached while editVertCyl changes and restored right
                        ' after, so anything run by that change sees no selected object. The same
                        ' wrapping guards the unit resets further down in this branch.
                        Dim savedSelection As GraphicObjects.GraphicObject = DesignSurface1.SelectedObject
                        DesignSurface1.SelectedObject = Nothing
                        editVertCyl.Checked = True
                        DesignSurface1.SelectedObject = savedSelection
                        editBlockYcent.Enabled = True
                        editBlockYcentUnit.Enabled = True
                        editBlockHgh.Enabled = True
                        editBlockHghCylUnit.Enabled = True
                        editBlockYcent.Text = 0
                        editBlockHgh.Text = returnUsingUnit(6, ldUnit)

                        ' The radius is converted using the unit index it is currently shown in,
                        ' before editBlockRadUnit moves to index 0. Resetting the combo first
                        ' would make returntofeetindex read index 0 as the source unit.
                        editBlockRad.Text = returntofeetindex(editBlockRad.Text, editBlockRadUnit.SelectedIndex)
                        Dim mm As GraphicObjects.GraphicObject = DesignSurface1.SelectedObject
                        DesignSurface1.SelectedObject = Nothing
                        editBlockRadUnit.SelectedIndex = 0
                        editBlockYcentUnit.SelectedIndex = ldUnit
                        editBlockHghCylUnit.SelectedIndex = ldUnit
                        editBlockXcentUnit.SelectedIndex = 0
                        editBlockZcentUnit.SelectedIndex = 0
                        DesignSurface1.SelectedObject = mm
                    End If
                    If s = 2 Then 'updating polygon block default values for underfloor
                        If regularPoly.Checked = True Then
                            editBlockstartY.Enabled = True
                            editBlockSYUnit.Enabled = True
                            editblockReghgh.Enabled = True
                            editBlockHghregUnit.Enabled = True
                            editBlockSYUnit.SelectedIndex = ldUnit
                            editBlockHghregUnit.SelectedIndex = ldUnit
                            editBlockstartY.Text = 0
                            editblockReghgh.Text = returnUsingUnit(6, ldUnit)
                            editblockreglenunit.SelectedIndex = ldUnit
                            ' Regular polygons also get a default side length of
                            ' returnUsingUnit(2, ldUnit), in ldUnit like the height.
                            editblockreglen.Text = returnUsingUnit(2, ldUnit)
                        End If
                        ' The two polygon checkboxes are tested independently, so if neither is
                        ' checked no polygon field changes here.
                        If irregularPoly.Checked = True Then
                            editBlockIrregY.Enabled = True
                            editBlockIrregYUnit.Enabled = True
                            editBlockIrregHgh.Enabled = True
                            editBlockIrregHghUnit.Enabled = True
                            editBlockIrregYUnit.SelectedIndex = ldUnit
                            editBlockIrregHghUnit.SelectedIndex = ldUnit
                            editBlockIrregY.Text = 0
                            editBlockIrregHgh.Text = returnUsingUnit(6, ldUnit)
                        End If
                    End If
                Case 1
                    If s = 0 Then 'updating cube block default values for plenum
                        editBlockYDistInput.Enabled = True
                        editBlockYDistUnit.Enabled = True
                        editblockHghInput.Enabled = True
                        editblockHghUnit.Enabled = True
                        ' SelectedItem is set to the room's plenum unit first, so SelectedIndex
                        ' names that unit when PlenumHeight is converted. The combos switch to
                        ' ldUnit only after the text has been written.
                        editBlockYDistUnit.SelectedItem = objRoom.RoomPUnit
                        editblockHghUnit.SelectedItem = objRoom.RoomPUnit

                        ' The base Y is the negated plenum height and the height is the plenum
                        ' height itself. If PlenumHeight converts to 2 in ldUnit, Y shows -2 and
                        ' height shows 2.
                        editBlockYDistInput.Text = -returnUsingUnit(returntofeetindex(objRoom.PlenumHeight, editBlockYDistUnit.SelectedIndex), ldUnit)
                        editblockHghInput.Text = returnUsingUnit(returntofeetindex(objRoom.PlenumHeight, editblockHghUnit.SelectedIndex), ldUnit)

                        editBlockYDistUnit.SelectedIndex = ldUnit
                        editblockHghUnit.SelectedIndex = ldUnit
                    End If
                    If s = 1 Then 'updating cylinderical block default values for plenum
                        Dim savedSelection As GraphicObjects.GraphicObject = DesignSurface1.SelectedObject
                        DesignSurface1.SelectedObject = Nothing
                        editVertCyl.Checked = True
                        DesignSurface1.SelectedObject = savedSelection
                        editBlockYcent.Enabled = True
                        editBlockYcentUnit.Enabled = True
                        editBlockHgh.Enabled = True
                        editBlockHghCylUnit.Enabled = True

                        ' Same order as the cube case: plenum unit item first, conversion through
                        ' that index, then ldUnit.
                        editBlockYcentUnit.SelectedItem = objRoom.RoomPUnit
                        editBlockHghCylUnit.SelectedItem = objRoom.RoomPUnit
                        editBlockYcent.Text = -returnUsingUnit(returntofeetindex(objRoom.PlenumHeight, editBlockYcentUnit.SelectedIndex), ldUnit)
                        editBlockHgh.Text = returnUsingUnit(returntofeetindex(objRoom.PlenumHeight, editBlockHghCylUnit.SelectedIndex), ldUnit)

                        editBlockYcentUnit.SelectedIndex = ldUnit
                        editBlockHghCylUnit.SelectedIndex = ldUnit
                    End If
                    If s = 2 Then 'updating polygon block default values for plenum
                        If regularPoly.Checked = True Then
                            editBlockstartY.Enabled = True
                            editBlockSYUnit.Enabled = True
                            editblockReghgh.Enabled = True
                            editBlockHghregUnit.Enabled = True
                            editBlockSYUnit.SelectedItem = objRoom.RoomPUnit
                            editBlockHghregUnit.SelectedItem = objRoom.RoomPUnit
                            ' Regular polygon on the plenum gets the same -plenum base and plenum
                            ' height, using its own start-Y and height combos for the source
                            ' index.
                            editBlockstartY.Text = -returnUsingUnit(returntofeetindex(objRoom.PlenumHeight, editBlockSYUnit.SelectedIndex), ldUnit)
                            editblockReghgh.Text = returnUsingUnit(returntofeetindex(objRoom.PlenumHeight, editBlockHghregUnit.SelectedIndex), ldUnit)
                            editBlockSYUnit.SelectedIndex = ldUnit
                            editBlockHghregUnit.SelectedIndex = ldUnit
                        End If
                        If irregularPoly.Checked = True Then
                            editBlockIrregY.Enabled = True
                            editBlockIrregYUnit.Enabled = True
                            editBlockIrregHgh.Enabled = True
                            editBlockIrregHghUnit.Enabled = True
                            ' Irregular polygon follows the same sequence with its own Y and
                            ' height combos.
                            editBlockIrregYUnit.SelectedItem = objRoom.RoomPUnit
                            editBlockIrregHghUnit.SelectedItem = objRoom.RoomPUnit
                            editBlockIrregY.Text = -returnUsingUnit(returntofeetindex(objRoom.PlenumHeight, editBlockIrregYUnit.SelectedIndex), ldUnit)
                            editBlockIrregHgh.Text = returnUsingUnit(returntofeetindex(objRoom.PlenumHeight, editBlockIrregHghUnit.SelectedIndex), ldUnit)
                            editBlockIrregYUnit.SelectedIndex = ldUnit
                            editBlockIrregHghUnit.SelectedIndex = ldUnit
                        End If
                    End If
                ' Location 3 leaves every field as it was; only the heat-input enabling done
                ' before the Select applies.
                Case 3

                Case 2
                    ' In the room location, heat input is locked and the stored heat is zeroed, so
                    ' a block moved here loses any heat value it carried.
                    editblockheatgenInput.Enabled = False
                    editBlockHeatGenUnit.Enabled = False
                    blockObject(Block_id).heat = 0
                    If s = 0 Then 'updating default values for room
                        ' Y and height are disabled because both are derived from objRoom rather
                        ' than typed in.
                        editBlockYDistInput.Enabled = False
                        editBlockYDistUnit.Enabled = False
                        editblockHghInput.Enabled = False
                        editblockHghUnit.Enabled = False
                        editBlockYDistUnit.SelectedItem = objRoom.RoomPUnit
                        editBlockYDistInput.Text = -returnUsingUnit(returntofeetindex(objRoom.PlenumHeight, editBlockYDistUnit.SelectedIndex), ldUnit)
                        editBlockYDistUnit.SelectedIndex = ldUnit
                        ' The height unit goes straight to ldUnit because the height below is
                        ' built from the room's own units, not from this combo.
                        editblockHghUnit.SelectedIndex = ldUnit
                        ' Height covers room plus plenum, and also the return plenum when
                        ' objRoom.Retplenum is set and editblocklocnew2 is at index 6. If the
                        ' three conversions give 9, 2 and 1, the sum passed to returnUsingUnit is
                        ' 12; otherwise it is 11. VB And evaluates both operands.
                        If (objRoom.Retplenum) And (editblocklocnew2.SelectedIndex = 6) Then
                            editblockHghInput.Text = returnUsingUnit(returnToFeet(objRoom.RoomHeight, objRoom.RoomHUnit) + returnToFeet(objRoom.PlenumHeight, objRoom.RoomPUnit) + returntofeetindex(objRoom.RetPlenumhtinput, objRoom.RetPlenumhtunit), ldUnit)
                        Else
                            editblockHghInput.Text = returnUsingUnit(returnToFeet(objRoom.RoomHeight, objRoom.RoomHUnit) + returnToFeet(objRoom.PlenumHeight, objRoom.RoomPUnit), ldUnit)
                        End If

                    End If
                    If s = 1 Then 'updating default values for cylinderical block for room
                        Dim savedSelection As GraphicObjects.GraphicObject = DesignSurface1.SelectedObject
                        DesignSurface1.SelectedObject = Nothing
                        editVertCyl.Checked = True
                        DesignSurface1.SelectedObject = savedSelection
                        ' The cylinder's centre Y and height are disabled for the same reason:
                        ' they come from the room, not from the user.
                        editBlockYcent.Enabled = False
                        editBlockYcentUnit.Enabled = False
                        editBlockHgh.Enabled = False
                        editBlockHghCylUnit.Enabled = False
                        editBlockYcentUnit.SelectedItem = objRoom.RoomPUnit
                        editBlockYcent.Text = -returnUsingUnit(returntofeetindex(objRoom.PlenumHeight, editBlockYcentUnit.SelectedIndex), ldUnit)
                        editBlockYcentUnit.SelectedIndex = ldUnit
                        editBlockHghCylUnit.SelectedIndex = ldUnit
                        ' Same room-height sum as the cube, including the return plenum only under
                        ' both conditions.
                        If (objRoom.Retplenum) And editblocklocnew2.SelectedIndex = 6 Then
                            editBlockHgh.Text = returnUsingUnit(returnToFeet(objRoom.RoomHeight, objRoom.RoomHUnit) + returnToFeet(objRoom.PlenumHeight, objRoom.RoomPUnit) + returntofeetindex(objRoom.RetPlenumhtinput, objRoom.RetPlenumhtunit), ldUnit)
                        Else
                            editBlockHgh.Text = returnUsingUnit(returnToFeet(objRoom.RoomHeight, objRoom.RoomHUnit) + returnToFeet(objRoom.PlenumHeight, objRoom.RoomPUnit), ldUnit)
                        End If
                    End If
                    If s = 2 Then 'updating default values for polygon block of room
                        If regularPoly.Checked = True Then
                            ' The regular polygon's start Y and height become read-only, derived
                            ' values in the room location.
                            editBlockstartY.Enabled = False
                            editBlockSYUnit.Enabled = False
                            editblockReghgh.Enabled = False
                            editBlockHghregUnit.Enabled = False
                            editBlockSYUnit.SelectedItem = objRoom.RoomPUnit
                            editBlockstartY.Text = -returnUsingUnit(returntofeetindex(objRoom.PlenumHeight, editBlockSYUnit.SelectedIndex), ldUnit)
                            editBlockSYUnit.SelectedIndex = ldUnit
                            editBlockHghregUnit.SelectedIndex = ldUnit
                            If (objRoom.Retplenum) And (editblocklocnew2.SelectedIndex = 6) Then
                                editblockReghgh.Text = returnUsingUnit(returnToFeet(objRoom.RoomHeight, objRoom.RoomHUnit) + returnToFeet(objRoom.PlenumHeight, objRoom.RoomPUnit) + returntofeetindex(objRoom.RetPlenumhtinput, objRoom.RetPlenumhtunit), ldUnit)
                            Else
                                editblockReghgh.Text = returnUsingUnit(returnToFeet(objRoom.RoomHeight, objRoom.RoomHUnit) + returnToFeet(objRoom.PlenumHeight, objRoom.RoomPUnit), ldUnit)
                            End If
                        End If
                        If irregularPoly.Checked = True Then
                            ' The irregular polygon takes the same derived, read-only values as
                            ' the regular one.
                            editBlockIrregY.Enabled = False
                            editBlockIrregYUnit.Enabled = False
                            editBlockIrregHgh.Enabled = False
                            editBlockIrregHghUnit.Enabled = False
                            editBlockIrregYUnit.SelectedItem = objRoom.RoomPUnit
                            editBlockIrregY.Text = -returnUsingUnit(returntofeetindex(objRoom.PlenumHeight, editBlockIrregYUnit.SelectedIndex), ldUnit)
                            editBlockIrregYUnit.SelectedIndex = ldUnit
                            editBlockIrregHghUnit.SelectedIndex = ldUnit
                            If (objRoom.Retplenum) And (editblocklocnew2.SelectedIndex = 6) Then
                                editBlockIrregHgh.Text = returnUsingUnit(returnToFeet(objRoom.RoomHeight, objRoom.RoomHUnit) + returnToFeet(objRoom.PlenumHeight, objRoom.RoomPUnit) + returntofeetindex(objRoom.RetPlenumhtinput, objRoom.RetPlenumhtunit), ldUnit)
                            Else
                                editBlockIrregHgh.Text = returnUsingUnit(returnToFeet(objRoom.RoomHeight, objRoom.RoomHUnit) + returnToFeet(objRoom.PlenumHeight, objRoom.RoomPUnit), ldUnit)
                            End If
                        End If
                    End If
            End Select
        End If
        ' Any leftover dummyblock is removed from the surface and cleared before the shape pass,
        ' whether or not a block is selected.
        If Not dummyblock Is Nothing Then
            DesignSurface1.DeleteObject(dummyblock)
            dummyblock = Nothing
        End If
        ' The type index is read again after the location pass, which has since changed several
        ' controls.
        Dim a As Integer = editBlockType.SelectedIndex
        If Not DesignSurface1.SelectedObject Is Nothing Then
            Select Case a
                Case 0
                    ' The cube choice resets the centre units to index 0 and shows only the cube
                    ' panel.
                    editBlockXcentUnit.SelectedIndex = 0

                    editBlockZcentUnit.SelectedIndex = 0

                    editBlockCylPanel.Visible = False
                    editblockCubPanel.Visible = True
                    polyPanel.Visible = False

                    ' prev keeps the stored type from before this change. It is written into
                    ' editBlockType.SelectedIndex when the intersect test fails, which restores
                    ' the old choice only while type values match combo positions.
                    Dim prev As Integer = blockObject(Block_id).type

                    If Not DesignSurface1.SelectedObject Is Nothing Then
                        If blockObject(Block_id).type = [CType].cub Then 'updating cube panel based on last saved values
                            ' Worked snap: X 130, Origin_x 100, sdx 0 and convertGraphLength 10
                            ' give 3 grid units. If snapToGrid returns 3, x is 3*10+100 = 130. sdx
                            ' is subtracted but never added back, so x differs from the shape's X
                            ' by sdx.
                            x = snapToGrid((DesignSurface1.SelectedObject.X - Origin_x - sdx) / convertGraphLength, 0) * convertGraphLength + Origin_x
                            y = snapToGrid((DesignSurface1.SelectedObject.Y - Origin_y - sdz) / convertGraphLength, 2) * convertGraphLength + Origin_y
                            editBlockName.Text = blockObject(Block_id).name
                            editBlockLocation.SelectedIndex = blockObject(Block_id).loc
                            editblockXDistUnit.SelectedIndex = 0

                            editblockZDistUnit.SelectedIndex = 0

                            ' recentBlockupdate gets the snapped point before the stored sizes are
                            ' converted. editblockupdate runs last, so it sees values already in
                            ' ldUnit.
                            recentBlockupdate(x, y)
                            ' Each stored cube value is converted from its own unit and only then
                            ' has its unit set to ldUnit. Reversing the order would treat ldUnit
                            ' as the source unit.
                            blockObject(Block_id).cub.Xdist = returnUsingUnit(returntofeetindex(blockObject(Block_id).cub.Xdist, blockObject(Block_id).cub.xUnit), ldUnit)
                            blockObject(Block_id).cub.Zdist = returnUsingUnit(returntofeetindex(blockObject(Block_id).cub.Zdist, blockObject(Block_id).cub.zUnit), ldUnit)
                            blockObject(Block_id).cub.length = returnUsingUnit(returntofeetindex(blockObject(Block_id).cub.length, blockObject(Block_id).cub.lUnit), ldUnit)
                            blockObject(Block_id).cub.width = returnUsingUnit(returntofeetindex(blockObject(Block_id).cub.width, blockObject(Block_id).cub.wUnit), ldUnit)
                            blockObject(Block_id).cub.xUnit = ldUnit
                            blockObject(Block_id).cub.zUnit = ldUnit
                            blockObject(Block_id).cub.lUnit = ldUnit
                            blockObject(Block_id).cub.wUnit = ldUnit
                            editblockupdate()
                        End If
                        ' When a cylinder becomes a cube, the cub fields are converted the same
                        ' way, and then the drawn bounds are tested for overlap.
                        If blockObject(Block_id).type = [CType].cyl Then 'for updating spanel
                            x = snapToGrid((DesignSurface1.SelectedObject.X - Origin_x - sdx) / convertGraphLength, 0) * convertGraphLength + Origin_x
                            ' Coming from a cylinder, y is measured from the shape's Y, as x is
                            ' from its X.
                            y = snapToGrid((DesignSurface1.SelectedObject.Y - sdz - Origin_y) / convertGraphLength, 2) * convertGraphLength + Origin_y
                            editBlockName.Text = blockObject(Block_id).name
                            editBlockLocation.SelectedIndex = blockObject(Block_id).loc
                            editblockXDistUnit.SelectedIndex = 0
                            editblockZDistUnit.SelectedIndex = 0

                            recentBlockupdate(x, y)
                            blockObject(Block_id).cub.Xdist = returnUsingUnit(returntofeetindex(blockObject(Block_id).cub.Xdist, blockObject(Block_id).cub.xUnit), ldUnit)
                            blockObject(Block_id).cub.Zdist = returnUsingUnit(returntofeetindex(blockObject(Block_id).cub.Zdist, blockObject(Block_id).cub.zUnit), ldUnit)
                            blockObject(Block_id).cub.length = returnUsingUnit(returntofeetindex(blockObject(Block_id).cub.length, blockObject(Block_id).cub.lUnit), ldUnit)
                            blockObject(Block_id).cub.width = returnUsingUnit(returntofeetindex(blockObject(Block_id).cub.width, blockObject(Block_id).cub.wUnit), ldUnit)
                            blockObject(Block_id).cub.xUnit = ldUnit
                            blockObject(Block_id).cub.zUnit = ldUnit
                            blockObject(Block_id).cub.lUnit = ldUnit
                            blockObject(Block_id).cub.wUnit = ldUnit

                            ' Pat is the shared path, so it is reset before the bounding rectangle
                            ' is added. Otherwise earlier figures would enlarge the region.
                            Dim reg As Region
                            With DesignSurface1.SelectedObject
                                Pat.Reset()
                                Pat.AddRectangle(New Rectangle(CInt(.X), CInt(.Y), CInt(.Width), CInt(.Height)))
                                reg = New Region(Pat)
                            End With

                            ' intersect gets the region, Block_id, -1 in the other slots, and
                            ' create_intersect. A True result shows the message and returns the
                            ' type combo to prev. reg is disposed in both outcomes.
                            If intersect(reg, -1, Block_id, -1, -1, -1, -1, -1, -1, create_intersect) = True Then
                                MsgBox("Newly Cretaed object is either out of room or intersects with other objects, hence deleting the newly created object and retaining the old configuration", MsgBoxStyle.Information)
                                editBlockType.SelectedIndex = prev
                            End If
                            reg.Dispose()
                            editblockupdate()
                        End If
                        ' When a polygon becomes a cube, the anchor comes from the first vertex
                        ' pts(0) rather than X/Y. The overlap test here runs before
                        ' recentBlockupdate, unlike the cylinder branch.
                        If blockObject(Block_id).type = [CType].poly Then 'updating panel based on last saved values
                            x = snapToGrid((DesignSurface1.SelectedObject.pts(0).X - sdx - Origin_x) / convertGraphLength, 0) * convertGraphLength + Origin_x
                            y = snapToGrid((DesignSurface1.SelectedObject.pts(0).Y - sdz - Origin_y) / convertGraphLength, 2) * convertGraphLength + Origin_y
                            editBlockName.Text = blockObject(Block_id).name
                            editBlockLocation.SelectedIndex = blockObject(Block_id).loc
                            editblockXDistUnit.SelectedIndex = 0

                            editblockZDistUnit.SelectedIndex = 0
                            Dim reg As Region
                            With DesignSurface1.SelectedObject
                                Pat.Reset()
                                Pat.AddRectangle(New Rectangle(CInt(.X), CInt(.Y), CInt(.Width), CInt(.Height)))
                                reg = New Region(Pat)
                            End With
                            If intersect(reg, -1, Block_id, -1, -1, -1, -1, -1, -1, create_intersect) = True Then
                                MsgBox("Newly Cretaed object is either out of room or intersects with other objects, hence deleting the newly created object and retaining the old configuration", MsgBoxStyle.Information)
                                editBlockType.SelectedIndex = prev
                            End If
                            reg.Dispose()

                            recentBlockupdate(x, y)
                            blockObject(Block_id).cub.Xdist = returnUsingUnit(returntofeetindex(blockObject(Block_id).cub.Xdist, blockObject(Block_id).cub.xUnit), ldUnit)
                            blockObject(Block_id).cub.Zdist = returnUsingUnit(returntofeetindex(blockObject(Block_id).cub.Zdist, blockObject(Block_id).cub.zUnit), ldUnit)
                            blockObject(Block_id).cub.length = returnUsingUnit(returntofeetindex(blockObject(Block_id).cub.length, blockObject(Block_id).cub.lUnit), ldUnit)
                            blockObject(Block_id).cub.width = returnUsingUnit(returntofeetindex(blockObject(Block_id).cub.width, blockObject(Block_id).cub.wUnit), ldUnit)
                            blockObject(Block_id).cub.xUnit = ldUnit
                            blockObject(Block_id).cub.zUnit = ldUnit
                            blockObject(Block_id).cub.lUnit = ldUnit
                            blockObject(Block_id).cub.wUnit = ldUnit
                            editblockupdate()
                        End If
                    End If
                Case 1
                    ' prev is captured before any conversion, for the same revert as the cube
                    ' case.
                    Dim prev As Integer = blockObject(Block_id).type
                    editBlockCylPanel.Visible = True
                    editblockCubPanel.Visible = False
                    polyPanel.Visible = False

                    ' Both cube and centre unit combos go to index 0 so the snapped point below is
                    ' shown in that unit.
                    editblockXDistUnit.SelectedIndex = 0
                    editblockZDistUnit.SelectedIndex = 0
                    editBlockXcentUnit.SelectedIndex = 0
                    editBlockZcentUnit.SelectedIndex = 0

                    If Not DesignSurface1.SelectedObject Is Nothing Then
                        If blockObject(Block_id).type = [CType].cub Then 'updating cylinderical default values based on the last set values
                            ' The cylinder anchor is the centre of the bounds. X 100 with Width 40
                            ' gives 120 before the origin and sdx offsets. Cube and cylinder use
                            ' the same formula.
                            x = snapToGrid((DesignSurface1.SelectedObject.X + DesignSurface1.SelectedObject.Width / 2.0 - sdx - Origin_x) / convertGraphLength, 0) * convertGraphLength + Origin_x
                            y = snapToGrid((DesignSurface1.SelectedObject.Y + DesignSurface1.SelectedObject.Height / 2.0 - sdz - Origin_y) / convertGraphLength, 2) * convertGraphLength + Origin_y

                        End If
                        If blockObject(Block_id).type = [CType].cyl Then
                            x = snapToGrid((DesignSurface1.SelectedObject.X + DesignSurface1.SelectedObject.Width / 2.0 - sdx - Origin_x) / convertGraphLength, 0) * convertGraphLength + Origin_x
                            y = snapToGrid((DesignSurface1.SelectedObject.Y + DesignSurface1.SelectedObject.Height / 2.0 - sdz - Origin_y) / convertGraphLength, 2) * convertGraphLength + Origin_y


                        End If
                        If blockObject(Block_id).type = [CType].poly Then 'updating cylinderical based on the last set values
                            ' From a polygon, the centre is estimated as the first vertex plus
                            ' half the regular side length. That length is converted with the unit
                            ' shown in editblockreglenunit and scaled by convertGraphLength.
                            ' Length 4 at scale 10 gives 40, so pts(0).X 200 becomes 220 before
                            ' offsets.
                            Dim length As Double = blockObject(Block_id).poly.reg.length
                            length = returnToFeet(length, editblockreglenunit.SelectedItem)
                            length *= convertGraphLength
                            x = snapToGrid((DesignSurface1.SelectedObject.pts(0).X + length / 2.0 - sdx - Origin_x) / convertGraphLength, 0) * convertGraphLength + Origin_x
                            y = snapToGrid((DesignSurface1.SelectedObject.pts(0).Y + length / 2.0 - sdz - Origin_y) / convertGraphLength, 2) * convertGraphLength + Origin_y

                        End If
                        ' Name and location are refilled from the stored block, so the panel shows
                        ' saved values rather than what was typed before the switch.
                        editBlockName.Text = blockObject(Block_id).name
                        editBlockLocation.SelectedIndex = blockObject(Block_id).loc
                        Dim reg As Region
                        With DesignSurface1.SelectedObject
                            Pat.Reset()
                            ' The region is the ellipse inscribed in the bounds, so corners
                            ' outside the round outline do not count as overlap.
                            Pat.AddEllipse(New Rectangle(CInt(.X), CInt(.Y), CInt(.Width), CInt(.Height)))
                            reg = New Region(Pat)
                        End With
                        ' Unlike the cube case, this test runs for every stored type once a shape
                        ' is selected.
                        If intersect(reg, -1, Block_id, -1, -1, -1, -1, -1, -1, create_intersect) = True Then
                            MsgBox("Newly Created object is either out of room or intersects with other objects, hence deleting the newly created object and retaining the old configuration", MsgBoxStyle.Information)
                            editBlockType.SelectedIndex = prev
                        End If
                        reg.Dispose()

                        recentBlockupdate(x, y)
                        ' Centre X, centre Z and radius are converted from their own units, then
                        ' all three units become ldUnit.
                        blockObject(Block_id).cyl.Xcent = returnUsingUnit(returntofeetindex(blockObject(Block_id).cyl.Xcent, blockObject(Block_id).cyl.xUnit), ldUnit)
                        blockObject(Block_id).cyl.zcent = returnUsingUnit(returntofeetindex(blockObject(Block_id).cyl.zcent, blockObject(Block_id).cyl.zunit), ldUnit)
                        blockObject(Block_id).cyl.Rad = returnUsingUnit(returntofeetindex(blockObject(Block_id).cyl.Rad, blockObject(Block_id).cyl.rUnit), ldUnit)
                        blockObject(Block_id).cyl.rUnit = ldUnit
                        blockObject(Block_id).cyl.xUnit = ldUnit
                        blockObject(Block_id).cyl.zunit = ldUnit
                        editblockupdate()

                    End If

                Case 2
                    polyPanel.Visible = True
                    editBlockCylPanel.Visible = False
                    editblockCubPanel.Visible = False
                    ' Start X and Z units and centre units reset to index 0 so the snapped point
                    ' is shown in that unit.
                    editBlockSXUnit.SelectedIndex = 0
                    editBlockSZUnit.SelectedIndex = 0
                    editBlockXcentUnit.SelectedIndex = 0
                    editBlockZcentUnit.SelectedIndex = 0
                    Dim prev As Integer = blockObject(Block_id).type
                    If Not DesignSurface1.SelectedObject Is Nothing Then
                        ' The default anchor is the top-left of the bounds. For a block already
                        ' stored as a polygon, it is replaced by the first vertex just below.
                        x = snapToGrid((DesignSurface1.SelectedObject.X - sdx - Origin_x) / convertGraphLength, 0) * convertGraphLength + Origin_x
                        y = snapToGrid((DesignSurface1.SelectedObject.Y - sdz - Origin_y) / convertGraphLength, 2) * convertGraphLength + Origin_y
                        If blockObject(Block_id).type = [CType].poly Then
                            x = snapToGrid((DesignSurface1.SelectedObject.pts(0).X - sdx - Origin_x) / convertGraphLength, 0) * convertGraphLength + Origin_x
                            y = snapToGrid((DesignSurface1.SelectedObject.pts(0).Y - sdz - Origin_y) / convertGraphLength, 2) * convertGraphLength + Origin_y
                        End If
                        editBlockName.Text = blockObject(Block_id).name
                        editBlockLocation.SelectedIndex = blockObject(Block_id).loc


                        ' Regular mode is forced whenever the type becomes polygon, so the
                        ' irregular choice is not restored here.
                        regularPoly.Checked = True

                        editBlockSXUnit.SelectedIndex = 0
                        editBlockSZUnit.SelectedIndex = 0
                        recentBlockupdate(x, y)
                        ' Side length, start X and start Z are converted from their own units,
                        ' then set to ldUnit. The order matters for the same reason as in the cube
                        ' conversion.
                        blockObject(Block_id).poly.reg.length = returnUsingUnit(returntofeetindex(blockObject(Block_id).poly.reg.length, blockObject(Block_id).poly.reg.lUnit), ldUnit)
                        blockObject(Block_id).poly.reg.startX = returnUsingUnit(returntofeetindex(blockObject(Block_id).poly.reg.startX, blockObject(Block_id).poly.reg.sXUnit), ldUnit)
                        blockObject(Block_id).poly.reg.startz = returnUsingUnit(returntofeetindex(blockObject(Block_id).poly.reg.startz, blockObject(Block_id).poly.reg.sZUnit), ldUnit)
                        blockObject(Block_id).poly.reg.lUnit = ldUnit
                        blockObject(Block_id).poly.reg.sXUnit = ldUnit
                        blockObject(Block_id).poly.reg.sZUnit = ldUnit
                        Dim reg As Region
                        With DesignSurface1.SelectedObject
                            Pat.Reset()
                            ' The polygon test uses the actual vertices rather than the bounding
                            ' box. It is built after recentBlockupdate has run.
                            Pat.AddPolygon(.pts)
                            reg = New Region(Pat)
                        End With
                        If intersect(reg, -1, Block_id, -1, -1, -1, -1, -1, -1, create_intersect) = True Then
                            MsgBox("Newly Created object is either out of room or intersects with other objects, hence deleting the newly created object and retaining the old configuration", MsgBoxStyle.Information)
                            editBlockType.SelectedIndex = prev
                        End If
                        reg.Dispose()
                        editblockupdate()
                    End If

            End Select
        End If
        ' callTheUpdate runs only if a shape is still selected after both passes.
        If Not DesignSurface1.SelectedObject Is Nothing Then callTheUpdate()

    End Sub 'updatingBlockType
#End Region
End Class 'MainWindow
