' Validates the dimensions and vertical placement typed into the block editor before a
' cylinder-type or regular-polygon block is accepted. Each function reads the editor text boxes
' and unit combos and converts lengths to feet with returntofeetindex or returnToFeet. It then
' checks them against the room heights held in objRoom. In the room (location index 0) a block
' must lie between 0 and the floor height plus the return height. In the plenum (location index 1)
' coordinates are non-positive, and the block must stay at or below 0 and, where checked, at or
' above minus the plenum height. On the first failed rule a function shows a message, reloads the
' offending fields from blockObject(Block_id) and returns False, so Block_id must index the block
' being edited before either is called.
Partial Public Class MainWindow
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns True only if no rule in the chosen branch fails. It branches first on cyl.vert,
    ''' then, for a non-vertical cylinder, on editblockplane, then on editBlockLocation. A plane or
    ''' location index other than 0 or 1 matches no branch and falls through to True. CDbl throws on
    ''' empty or non-numeric text, and nothing here catches it.
    ''' </summary>
    Public Function checkforCylBlock() As Boolean

        ' Vertical cylinder: Y center and height describe a column rising from its Y position, so
        ' Y is the bottom and Y plus height is the top.
        If blockObject(Block_id).cyl.vert = True Then
            'cylindrical
            If CDbl(editBlockXcent.Text) < 0 Then
                MsgBox("X center of Block can not be less than or equal to 0.", MsgBoxStyle.Information, "CoolSim")
                Return False
            ElseIf CDbl(editBlockZcent.Text) < 0 Then
                MsgBox("Z center of Block can not be less than or equal to 0.", MsgBoxStyle.Information, "CoolSim")
                Return False
            End If
            ' Room placement: both the height and the Y position are converted to feet through the
            ' selected combo index, so mixed units compare correctly.
            If editBlockLocation.SelectedIndex = 0 Then


                Dim blockycentTemp As Double = returntofeetindex(CDbl(editBlockYcent.Text), editBlockYcentUnit.SelectedIndex)

                ' The cylinder height uses its own unit combo, independent of the Y unit.
                Dim blockHghTemp As Double = returntofeetindex(CDbl(editBlockHgh.Text), editBlockHghCylUnit.SelectedIndex)

                Dim flrSurfaceTemp As Double = returnToFeet(objRoom.RoomHeight, objRoom.RoomHUnit) 'floor surface vertical location in room
                Dim ClgSurfaceTemp As Double = returnToFeet(objRoom.PlenumHeight, objRoom.RoomPUnit) 'ceiling surface vertical location in room
                ' The return height raises the allowed top above the floor height, letting a block
                ' reach into the return zone.
                Dim ClgReturnHt As Double = returntofeetindex(objRoom.RetPlenumhtinput, objRoom.RetPlenumhtunit) 'Introducing vertical return section zone

                ' The radius is read raw, without unit conversion, because only its sign is tested
                ' below.
                Dim radTemp As Double = CDbl(editBlockRad.Text)

                ' Checks run in a fixed order: radius, height, bottom, top. Each failure puts back
                ' only the value and unit of the fields it involves from the stored block, so the
                ' form again shows the last accepted values.
                If radTemp <= 0 Then
                    MsgBox("Radius of a Block can not be less than or equal to 0.", MsgBoxStyle.Information, "CoolSim")
                    editBlockRadUnit.SelectedIndex = blockObject(Block_id).cyl.rUnit
                    editBlockRad.Text = CStr(blockObject(Block_id).cyl.Rad)
                    Return False
                ElseIf blockHghTemp <= 0 Then
                    MsgBox("Height of a Block can not be less than or equal to 0.", MsgBoxStyle.Information, "CoolSim")
                    editBlockHghCylUnit.SelectedIndex = blockObject(Block_id).cyl.hUnit
                    editBlockHgh.Text = CStr(blockObject(Block_id).cyl.height)
                    Return False
                ElseIf blockycentTemp < 0 Then
                    MsgBox("Block can not be placed out of the Room.", MsgBoxStyle.Information, "CoolSim")
                    editBlockYcentUnit.SelectedIndex = blockObject(Block_id).cyl.yUnit
                    editBlockYcent.Text = CStr(blockObject(Block_id).cyl.Ycent)
                    Return False
                ElseIf (blockycentTemp + blockHghTemp > (flrSurfaceTemp + ClgReturnHt)) Then 'Introducing the cyl height to clg height if case is going for return
                    MsgBox("Block can not be placed out of the Room.", MsgBoxStyle.Information, "CoolSim")
                    editBlockHghCylUnit.SelectedIndex = blockObject(Block_id).cyl.hUnit
                    editBlockHgh.Text = CStr(blockObject(Block_id).cyl.height)
                    editBlockYcentUnit.SelectedIndex = blockObject(Block_id).cyl.yUnit
                    editBlockYcent.Text = CStr(blockObject(Block_id).cyl.Ycent)
                    Return False
                End If
            End If

            'for cylindrical located in the plenum
            If editBlockLocation.SelectedIndex = 1 Then


                ' Plenum placement uses the same conversions, but the allowed band runs from minus
                ' the plenum height up to 0.
                Dim blockycentTemp As Double = returntofeetindex(CDbl(editBlockYcent.Text), editBlockYcentUnit.SelectedIndex)

                Dim blockHghTemp As Double = returntofeetindex(CDbl(editBlockHgh.Text), editBlockHghCylUnit.SelectedIndex)

                Dim flrSurfaceTemp As Double = returnToFeet(objRoom.RoomHeight, objRoom.RoomHUnit) 'floor surface vertical location in room
                Dim ClgSurfaceTemp As Double = returnToFeet(objRoom.PlenumHeight, objRoom.RoomPUnit) 'ceiling surface vertical location in room

                Dim radTemp As Double = CDbl(editBlockRad.Text)

                If radTemp <= 0 Then
                    MsgBox("Radius of a Block can not be less than or equal to 0.", MsgBoxStyle.Information, "CoolSim")
                    editBlockRadUnit.SelectedIndex = blockObject(Block_id).cyl.rUnit
                    editBlockRad.Text = CStr(blockObject(Block_id).cyl.Rad)
                    Return False
                ElseIf blockycentTemp < -ClgSurfaceTemp Then
                    MsgBox("Block can not be placed out of the Plenum.", MsgBoxStyle.Information, "CoolSim")
                    editBlockYcentUnit.SelectedIndex = blockObject(Block_id).cyl.yUnit
                    editBlockYcent.Text = CStr(blockObject(Block_id).cyl.Ycent)
                    Return False

                ElseIf blockHghTemp <= 0 Then
                    MsgBox("Height of a Block can not be less than or equal to 0", MsgBoxStyle.Information, "CoolSim")
                    editBlockHghCylUnit.SelectedIndex = blockObject(Block_id).cyl.hUnit
                    editBlockHgh.Text = CStr(blockObject(Block_id).cyl.height)
                    Return False

                ElseIf (blockycentTemp + blockHghTemp > 0) Then 'Removed tray height
                    MsgBox("Block can not be placed out of the Plenum", MsgBoxStyle.Information, "CoolSim")
                    editBlockHghCylUnit.SelectedIndex = blockObject(Block_id).cyl.hUnit
                    editBlockHgh.Text = CStr(blockObject(Block_id).cyl.height)
                    editBlockYcentUnit.SelectedIndex = blockObject(Block_id).cyl.yUnit
                    editBlockYcent.Text = CStr(blockObject(Block_id).cyl.Ycent)
                    Return False
                End If
            End If

        Else

            'for irregular
            If editblockplane.SelectedIndex = 0 Then
                'location in room
                If editBlockLocation.SelectedIndex = 0 Then

                    ' Cylinder lying in plane index 0, in the room. Pt1 is the axis height, Pt2
                    ' the radius and Pt3 the length, all in feet, so the vertical extent is Pt1
                    ' minus Pt2 up to Pt1 plus Pt2.
                    Dim blockyPt1Temp As Double = returntofeetindex(CDbl(editcylxyplaneyinputNew.Text), editcylxyplaneyunit.SelectedIndex)
                    Dim blockyPt2Temp As Double = returntofeetindex(CDbl(editcylxyplanerinput.Text), editcylxyplanerunit.SelectedIndex)
                    Dim blockyPt3Temp As Double = returntofeetindex(CDbl(editcylxyplanehinput.Text), editcylxyplanehunit.SelectedIndex)
                    Dim flrSurfaceTemp As Double = returnToFeet(objRoom.RoomHeight, objRoom.RoomHUnit) 'floor surface vertical location in room
                    Dim ClgReturnHt As Double = returntofeetindex(objRoom.RetPlenumhtinput, objRoom.RetPlenumhtunit) 'Introducing vertical return ht 
                    Dim ClgSurfaceTemp As Double = returnToFeet(objRoom.PlenumHeight, objRoom.RoomPUnit)
                    ' The raw radius text is sign-checked separately, while blockyPt2Temp holds
                    ' the same radius converted to feet for the bound checks.
                    Dim radTemp As Double = CDbl(editcylxyplanerinput.Text)
                    ' A failed radius or length check restores the plane's own input box and unit
                    ' from the stored cyl fields.
                    If radTemp <= 0 Then
                        MsgBox("Radius of a Block can not be less than or equal to 0.", MsgBoxStyle.Information, "CoolSim")
                        editcylxyplanerunit.SelectedIndex = blockObject(Block_id).cyl.rUnit
                        editcylxyplanerinput.Text = CStr(blockObject(Block_id).cyl.Rad)
                        Return False
                    ElseIf blockyPt3Temp <= 0 Then
                        MsgBox("Length of a Block can not be less than or equal to 0.", MsgBoxStyle.Information, "CoolSim")
                        editcylxyplanehunit.SelectedIndex = blockObject(Block_id).cyl.hUnit
                        editcylxyplanehinput.Text = CStr(blockObject(Block_id).cyl.height)
                        Return False
                    ElseIf (blockyPt1Temp - blockyPt2Temp) < 0 Then
                        'modified offset as we are calculating wrt center of the block
                        MsgBox("Block can not be placed out of the Room.", MsgBoxStyle.Information, "CoolSim")
                        ' Failed bottom check: the axis must sit at least one radius above the
                        ' floor. Example: radius 1 ft with axis 0.5 ft gives a bottom of -0.5 ft
                        ' and fails; axis 1.5 ft gives 0.5 ft and passes.
                        editcylxyplaneyunit.SelectedIndex = blockObject(Block_id).cyl.yUnit
                        editcylxyplaneyinputNew.Text = CStr(blockObject(Block_id).cyl.Ycent)
                        Return False
                    ElseIf (2 * blockyPt2Temp) > flrSurfaceTemp Then
                        MsgBox("Block can not be placed out of the Room.", MsgBoxStyle.Information, "CoolSim")
                        ' These failures reload editBlockHgh and editBlockYcent with their units
                        ' from the stored block, not the plane input boxes, so the plane values
                        ' stay as typed.
                        editBlockHghCylUnit.SelectedIndex = blockObject(Block_id).cyl.hUnit
                        editBlockHgh.Text = CStr(blockObject(Block_id).cyl.height)
                        editBlockYcentUnit.SelectedIndex = blockObject(Block_id).cyl.yUnit
                        editBlockYcent.Text = CStr(blockObject(Block_id).cyl.Ycent)
                        Return False
                    ElseIf (blockyPt1Temp + blockyPt2Temp > (flrSurfaceTemp + ClgReturnHt)) Then
                        'adding ret ht stuff in above if statement
                        MsgBox("Block can not be placed out of the Room.", MsgBoxStyle.Information, "CoolSim")
                        ' Failed top check, where the top is axis plus radius against floor plus
                        ' return height. Example: floor 10 ft, return 2 ft, radius 1 ft, axis 11.5
                        ' ft gives 12.5 ft and fails.
                        editBlockHghCylUnit.SelectedIndex = blockObject(Block_id).cyl.hUnit
                        editBlockHgh.Text = CStr(blockObject(Block_id).cyl.height)
                        editBlockYcentUnit.SelectedIndex = blockObject(Block_id).cyl.yUnit
                        editBlockYcent.Text = CStr(blockObject(Block_id).cyl.Ycent)
                        Return False
                    End If
                End If
                'location in plenum
                If editBlockLocation.SelectedIndex = 1 Then


                    ' Plenum branch for plane index 0. The axis height is read from
                    ' editcylxyplaneyinput here, while the room branch reads
                    ' editcylxyplaneyinputNew.
                    Dim blockyPt1Temp As Double = returntofeetindex(CDbl(editcylxyplaneyinput.Text), editcylxyplaneyunit.SelectedIndex)
                    Dim blockyPt2Temp As Double = returntofeetindex(CDbl(editcylxyplanerinput.Text), editcylxyplanerunit.SelectedIndex)
                    Dim blockyPt3Temp As Double = returntofeetindex(CDbl(editcylxyplanehinput.Text), editcylxyplanehunit.SelectedIndex)

                    Dim flrSurfaceTemp As Double = returnToFeet(objRoom.RoomHeight, objRoom.RoomHUnit) 'floor surface vertical location in room
                    Dim ClgSurfaceTemp As Double = returnToFeet(objRoom.PlenumHeight, objRoom.RoomPUnit) 'ceiling surface vertical location in room

                    Dim radTemp As Double = CDbl(editcylxyplanerinput.Text)


                    ' In this branch a failure restores the vertical-cylinder radius and height
                    ' boxes instead of the plane inputs.
                    If radTemp <= 0 Then
                        MsgBox("Radius of a Block can not be less than or equal to 0.", MsgBoxStyle.Information, "CoolSim")
                        editBlockRadUnit.SelectedIndex = blockObject(Block_id).cyl.rUnit
                        editBlockRad.Text = CStr(blockObject(Block_id).cyl.Rad)
                        Return False
                    ElseIf blockyPt3Temp <= 0 Then
                        MsgBox("Length of a Block can not be less than or equal to 0.", MsgBoxStyle.Information, "CoolSim")
                        editBlockHghCylUnit.SelectedIndex = blockObject(Block_id).cyl.hUnit
                        editBlockHgh.Text = CStr(blockObject(Block_id).cyl.height)
                        Return False
                    ElseIf (2 * blockyPt2Temp) > ClgSurfaceTemp Then
                        MsgBox("Block can not be placed out of the Plenum.", MsgBoxStyle.Information, "CoolSim")
                        editBlockHghCylUnit.SelectedIndex = blockObject(Block_id).cyl.hUnit
                        editBlockHgh.Text = CStr(blockObject(Block_id).cyl.height)
                        editBlockYcentUnit.SelectedIndex = blockObject(Block_id).cyl.yUnit
                        editBlockYcent.Text = CStr(blockObject(Block_id).cyl.Ycent)
                        Return False
                    ElseIf (blockyPt1Temp + blockyPt2Temp > 0) Then 'Removed tray height
                        MsgBox("Block can not be placed out of the Plenum.", MsgBoxStyle.Information, "CoolSim")
                        editBlockHghCylUnit.SelectedIndex = blockObject(Block_id).cyl.hUnit
                        editBlockHgh.Text = CStr(blockObject(Block_id).cyl.height)
                        editBlockYcentUnit.SelectedIndex = blockObject(Block_id).cyl.yUnit
                        editBlockYcent.Text = CStr(blockObject(Block_id).cyl.Ycent)
                        Return False
                    End If
                End If
            End If

            ' Cylinder lying in plane index 1 reads its own set of input boxes and repeats the
            ' plane index 0 checks in the same order.
            If editblockplane.SelectedIndex = 1 Then
                'location in room
                If editBlockLocation.SelectedIndex = 0 Then


                    ' Pt1 is the axis height, Pt2 the radius and Pt3 the length, each converted
                    ' through its own unit combo.
                    Dim blockyPt1Temp As Double = returntofeetindex(CDbl(editcylyzplaneyinput.Text), editcylyzplaneyunit.SelectedIndex)
                    Dim blockyPt2Temp As Double = returntofeetindex(CDbl(editcylyzplanerinput.Text), editcylyzplanerunit.SelectedIndex)
                    Dim blockyPt3Temp As Double = returntofeetindex(CDbl(editcylyzplanehinput.Text), editcylyzplanehunit.SelectedIndex)
                    Dim flrSurfaceTemp As Double = returnToFeet(objRoom.RoomHeight, objRoom.RoomHUnit) 'floor surface vertical location in room
                    Dim ClgSurfaceTemp As Double = returnToFeet(objRoom.PlenumHeight, objRoom.RoomPUnit) 'ceiling surface vertical location in room
                    Dim radTemp As Double = CDbl(editcylyzplanerinput.Text)

                    If radTemp <= 0 Then
                        MsgBox("Radius of a Block can not be less than or equal to 0.", MsgBoxStyle.Information, "CoolSim")
                        editBlockRadUnit.SelectedIndex = blockObject(Block_id).cyl.rUnit
                        editBlockRad.Text = CStr(blockObject(Block_id).cyl.Rad)
                        Return False
                    ElseIf blockyPt3Temp <= 0 Then
                        MsgBox("Length of a Block can not be less than or equal to 0.", MsgBoxStyle.Information, "CoolSim")
                        editBlockHghCylUnit.SelectedIndex = blockObject(Block_id).cyl.hUnit
                        editBlockHgh.Text = CStr(blockObject(Block_id).cyl.height)
                        Return False
                    ElseIf blockyPt1Temp - blockyPt2Temp < 0 Then
                        ' The bottom, axis minus radius, must stay at or above the floor at 0.
                        MsgBox("Block can not be placed out of the Room.", MsgBoxStyle.Information, "CoolSim")
                        editBlockYcentUnit.SelectedIndex = blockObject(Block_id).cyl.yUnit
                        editBlockYcent.Text = CStr(blockObject(Block_id).cyl.Ycent)
                        Return False
                    ElseIf 2 * blockyPt2Temp > flrSurfaceTemp Then
                        MsgBox("Block can not be placed out of the Room.", MsgBoxStyle.Information, "CoolSim")
                        editBlockHghCylUnit.SelectedIndex = blockObject(Block_id).cyl.hUnit
                        editBlockHgh.Text = CStr(blockObject(Block_id).cyl.height)
                        editBlockYcentUnit.SelectedIndex = blockObject(Block_id).cyl.yUnit
                        editBlockYcent.Text = CStr(blockObject(Block_id).cyl.Ycent)
                        Return False
                    ElseIf (blockyPt1Temp + blockyPt2Temp > (flrSurfaceTemp + returntofeetindex(objRoom.RetPlenumhtinput, objRoom.RetPlenumhtunit))) Then
                        MsgBox("Block can not be placed out of the Room.", MsgBoxStyle.Information, "CoolSim")
                        editBlockHghCylUnit.SelectedIndex = blockObject(Block_id).cyl.hUnit
                        editBlockHgh.Text = CStr(blockObject(Block_id).cyl.height)
                        editBlockYcentUnit.SelectedIndex = blockObject(Block_id).cyl.yUnit
                        editBlockYcent.Text = CStr(blockObject(Block_id).cyl.Ycent)
                        Return False
                    End If
                End If

                'location in plenum
                If editBlockLocation.SelectedIndex = 1 Then


                    ' Plenum placement for plane index 1 uses the same diameter and top rules as
                    ' plane index 0 in the plenum.
                    Dim blockyPt1Temp As Double = returntofeetindex(CDbl(editcylyzplaneyinput.Text), editcylyzplaneyunit.SelectedIndex)
                    Dim blockyPt2Temp As Double = returntofeetindex(CDbl(editcylyzplanerinput.Text), editcylyzplanerunit.SelectedIndex)
                    Dim blockyPt3Temp As Double = returntofeetindex(CDbl(editcylyzplanehinput.Text), editcylyzplanehunit.SelectedIndex)

                    Dim flrSurfaceTemp As Double = returnToFeet(objRoom.RoomHeight, objRoom.RoomHUnit) 'floor surface vertical location in room
                    Dim ClgSurfaceTemp As Double = returnToFeet(objRoom.PlenumHeight, objRoom.RoomPUnit) 'ceiling surface vertical location in room
                    Dim radTemp As Double = CDbl(editcylyzplanerinput.Text)

                    If radTemp <= 0 Then
                        MsgBox("Radius of a Block can not be less than or equal to 0.", MsgBoxStyle.Information, "CoolSim")
                        editBlockRadUnit.SelectedIndex = blockObject(Block_id).cyl.rUnit
                        editBlockRad.Text = CStr(blockObject(Block_id).cyl.Rad)
                        Return False
                    ElseIf blockyPt3Temp <= 0 Then
                        MsgBox("Length of a Block can not be less than or equal to 0.", MsgBoxStyle.Information, "CoolSim")
                        editBlockHghCylUnit.SelectedIndex = blockObject(Block_id).cyl.hUnit
                        editBlockHgh.Text = CStr(blockObject(Block_id).cyl.height)
                        Return False

                    ElseIf (2 * blockyPt2Temp) > ClgSurfaceTemp Then
                        MsgBox("Block can not be placed out of the Plenum.", MsgBoxStyle.Information, "CoolSim")
                        editBlockHghCylUnit.SelectedIndex = blockObject(Block_id).cyl.hUnit
                        editBlockHgh.Text = CStr(blockObject(Block_id).cyl.height)
                        editBlockYcentUnit.SelectedIndex = blockObject(Block_id).cyl.yUnit
                        editBlockYcent.Text = CStr(blockObject(Block_id).cyl.Ycent)
                        Return False

                    ElseIf (blockyPt1Temp + blockyPt2Temp > 0) Then
                        MsgBox("Block can not be placed out of the Plenum.", MsgBoxStyle.Information, "CoolSim")
                        editBlockHghCylUnit.SelectedIndex = blockObject(Block_id).cyl.hUnit
                        editBlockHgh.Text = CStr(blockObject(Block_id).cyl.height)
                        editBlockYcentUnit.SelectedIndex = blockObject(Block_id).cyl.yUnit
                        editBlockYcent.Text = CStr(blockObject(Block_id).cyl.Ycent)
                        Return False
                    End If

                End If

            End If

        End If


        ' Reached when every applicable check passes or when no branch matched the selected
        ' indices.
        Return True
    End Function
    ''' <summary>
    ''' Validates a regular polygon prism. Start X, Start Z and side length are checked on the raw
    ''' numbers first for both locations, then start Y and height are checked against the chosen
    ''' location. It returns False at the first failure, and only the vertical failures restore
    ''' fields.
    ''' </summary>
    Public Function checkforRegPolyBlock() As Boolean

        ' Sign-only tests need no unit conversion, so the raw text values are compared directly.
        If CDbl(editblockstartX.Text) < 0 Then
            MsgBox("Start X of a Block can not be negative", MsgBoxStyle.Information, "CoolSim")
            Return False

        ElseIf CDbl(editBlockstartZ.Text) < 0 Then
            MsgBox("Start Z of a Block can not be negative", MsgBoxStyle.Information, "CoolSim")
            Return False

        ElseIf CDbl(editblockreglen.Text) <= 0 Then
            MsgBox("Length of side of a polygonal Block can not be less than or equal to 0", MsgBoxStyle.Information, "CoolSim")
            Return False
        End If

        ' Room: start Y is the prism's base and Y plus height its top, using the same band as the
        ' vertical cylinder.
        If editBlockLocation.SelectedIndex = 0 Then 'if it is being placed in the room

            Dim blocksyTemp As Double = returntofeetindex(CDbl(editBlockstartY.Text), editBlockSYUnit.SelectedIndex)

            Dim blockHghTemp As Double = returntofeetindex(CDbl(editblockReghgh.Text), editBlockHghregUnit.SelectedIndex)

            Dim flrSurfaceTemp As Double = returnToFeet(objRoom.RoomHeight, objRoom.RoomHUnit) 'floor surface vertical location in room
            Dim ClgSurfaceTemp As Double = returnToFeet(objRoom.PlenumHeight, objRoom.RoomPUnit) 'ceiling surface vertical location in room

            ' The return height extends the upper limit beyond the floor height.
            Dim ClgReturnHt As Double = returntofeetindex(objRoom.RetPlenumhtinput, objRoom.RetPlenumhtunit) 'Introducing vertical return ht 


            'introduced comparison with ret ht for while placing regpoly block
            If blockHghTemp <= 0 Then
                ' Height is checked before position here, so a bad height is reported even when Y
                ' is also out of range.
                MsgBox("Height of a Block can not be less than or equal to 0", MsgBoxStyle.Information, "CoolSim")
                editBlockHghregUnit.SelectedIndex = blockObject(Block_id).poly.reg.hUnit
                editblockReghgh.Text = CStr(blockObject(Block_id).poly.reg.height)
                Return False

            ElseIf blocksyTemp < 0 Then
                ' A negative start Y would put the base below the floor at 0.
                MsgBox("Block can not be placed out of the Room", MsgBoxStyle.Information, "CoolSim")
                editBlockSYUnit.SelectedIndex = blockObject(Block_id).poly.reg.sYUnit
                editBlockstartY.Text = CStr(blockObject(Block_id).poly.reg.StartY)
                Return False

            ElseIf blocksyTemp + blockHghTemp > (flrSurfaceTemp + ClgReturnHt) Then
                ' Example: floor 9 ft, return 1.5 ft gives a limit of 10.5 ft. Start Y 2 ft with
                ' height 8 ft reaches 10 ft and passes; height 9 ft reaches 11 ft and fails,
                ' restoring height and start Y.
                MsgBox("Block can not be placed out of the Room", MsgBoxStyle.Information, "CoolSim")
                editBlockHghregUnit.SelectedIndex = blockObject(Block_id).poly.reg.hUnit
                editblockReghgh.Text = CStr(blockObject(Block_id).poly.reg.height)
                editBlockSYUnit.SelectedIndex = blockObject(Block_id).poly.reg.sYUnit
                editBlockstartY.Text = CStr(blockObject(Block_id).poly.reg.StartY)
                Return False

            End If
        End If
        'for placing the block in plenum
        If editBlockLocation.SelectedIndex = 1 Then

            ' Plenum: coordinates run from minus the plenum height up to 0.
            Dim blocksyTemp As Double = returntofeetindex(CDbl(editBlockstartY.Text), editBlockSYUnit.SelectedIndex)

            Dim blockHghTemp As Double = returntofeetindex(CDbl(editblockReghgh.Text), editBlockHghregUnit.SelectedIndex)

            Dim flrSurfaceTemp As Double = returnToFeet(objRoom.RoomHeight, objRoom.RoomHUnit) 'floor surface vertical location in room
            Dim ClgSurfaceTemp As Double = returnToFeet(objRoom.PlenumHeight, objRoom.RoomPUnit) 'ceiling surface vertical location in room

            ' In this branch the base is checked before the height. With a 2 ft plenum, start Y
            ' -2.5 ft fails.
            If blocksyTemp < -ClgSurfaceTemp Then
                MsgBox("Block can not be placed out of the Plenum", MsgBoxStyle.Information, "CoolSim")
                editBlockSYUnit.SelectedIndex = blockObject(Block_id).poly.reg.sYUnit
                editBlockstartY.Text = CStr(blockObject(Block_id).poly.reg.StartY)
                Return False

            ElseIf blockHghTemp <= 0 Then
                MsgBox("Height of a Block can not be less than or equal to 0", MsgBoxStyle.Information, "CoolSim")
                editBlockHghregUnit.SelectedIndex = blockObject(Block_id).poly.reg.hUnit
                editblockReghgh.Text = CStr(blockObject(Block_id).poly.reg.height)
                Return False

            ElseIf blocksyTemp + blockHghTemp > 0 Then 'Removed trayht
                ' Failed top check. Example: plenum 2 ft, start Y -1.5 ft, height 1 ft gives a top
                ' of -0.5 ft and passes; height 2 ft gives 0.5 ft and fails.
                MsgBox("Block can not be placed out of the Plenum", MsgBoxStyle.Information, "CoolSim")
                editBlockHghregUnit.SelectedIndex = blockObject(Block_id).poly.reg.hUnit
                editblockReghgh.Text = CStr(blockObject(Block_id).poly.reg.height)
                editBlockSYUnit.SelectedIndex = blockObject(Block_id).poly.reg.sYUnit
                editBlockstartY.Text = CStr(blockObject(Block_id).poly.reg.StartY)
                Return False
            End If
        End If

        ' Returned when every check passes or when the location index is neither 0 nor 1.
        Return True
    End Function
End Class
