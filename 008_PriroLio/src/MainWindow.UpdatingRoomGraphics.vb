Imports GraphicsSurface
Imports GraphicObjects
Imports System.Drawing
Imports System.Drawing.Point
Imports System
Imports Microsoft.VisualBasic

Partial Public Class MainWindow
    Inherits System.Windows.Forms.Form


#Region "update_room_grid()"
    ' ******** to update the weighting and the rack, blocks inside ********
    Sub updating_room_graphics()
        ' Checks the size typed into the room edit boxes against every placed object, trims
        ' obstructions and baffles to the new height, then redraws and reselects the room. objRoom
        ' still holds the size in force before the edit. On the first object that does not fit,
        ' the boxes are reset to that size, a message is shown, and the method returns without
        ' checking further objects or redrawing.
        SaveTheScratch()
        ' i is the one loop index for every equipment, block and baffle loop below. Each loop
        ' starts it again at 0, so no loop depends on where the one before it stopped.
        Dim i As Integer
        ' b drives the obstruction height pass, which is kept apart from the later block fit loop
        ' that runs on i.
        Dim a, b As Integer
        ' x and y receive the proposed room length and width for the block fit test. The other
        ' object kinds use their own local rx and ry instead.
        Dim x As Double
        Dim y As Double
        Dim obj As GraphicObjects.GraphicObject
        ' ----------------- Crack --------------
        For i = 0 To crack_count - 1
            ' Only entries with flag set are checked; cleared slots in the array are skipped.
            If crackObject(i).flag Then
                ' These locals are declared inside the flagged branch, and every object kind below
                ' repeats the same six-value save. A rejection from any loop therefore puts back
                ' the same objRoom values.
                Dim tmpL, tmpW, tmpH As Double
                Dim tmpLunit, tmpWunit, tmpHunit As String
                ' Saved from objRoom so that a rejection can put the previous size back into the
                ' boxes.
                tmpL = objRoom.RoomLength
                tmpW = objRoom.RoomWidth
                tmpH = objRoom.RoomHeight
                ' Units are saved as the strings that objRoom holds and are put back through
                ' SelectedItem. Each saved unit string has to match an entry in its unit list for
                ' the restore to select it, while the checks themselves read units by
                ' SelectedIndex.
                tmpLunit = objRoom.RoomLUnit
                tmpWunit = objRoom.RoomWUnit
                tmpHunit = objRoom.RoomHUnit
                ' xtemp and ytemp are the far corner of the unit in plan and htemp its top. rx, ry
                ' and rh are the proposed room length, width and height. All of them pass through
                ' returntofeetindex, so each comparison uses one unit whatever unit each field was
                ' entered in.
                Dim xtemp, ytemp, htemp, rx, ry, rh As Double
                ' The far edge along x is the position plus the drawn length. That length is kept
                ' in drawing scale, so it is divided by convertGraphLength before conversion.
                xtemp = returntofeetindex(crackObject(i).XPos, crackObject(i).Xunit) + returntofeetindex(crackObject(i).Len / convertGraphLength, 0)
                ' The width side mirrors the length side. The drawn Wid is unscaled the same way
                ' and given unit index 0, while the position keeps the crack's own Yunit. ytemp is
                ' tested against the room width, so plan y here is the room's width axis.
                ytemp = returntofeetindex(crackObject(i).YPos, crackObject(i).Yunit) + returntofeetindex(crackObject(i).Wid / convertGraphLength, 0)
                ' htemp is Hgh alone, with no base position added, so the unit is treated as
                ' standing at height zero when it is tested.
                htemp = returntofeetindex(crackObject(i).Hgh, crackObject(i).hghUnit)
                ' The proposed size is read from the edit boxes on each pass. CDbl throws on text
                ' that is not a number, and nothing here catches it.
                rx = returntofeetindex(CDbl(editroomlen.Text), editroomlenUnit.SelectedIndex)
                ' These reads happen only for flagged cracks. If no crack is flagged, this loop
                ' reads neither the boxes nor the unit lists.
                ry = returntofeetindex(CDbl(editroomWid.Text), editroomWidUnit.SelectedIndex)
                rh = returntofeetindex(CDbl(editroomHgh.Text), editroomHghUnit.SelectedIndex)
                ' Sizes are rounded to 3 decimals, and an overshoot of up to 0.01 is allowed so
                ' that rounding in unit conversion does not reject a flush fit. For example, an
                ' extent of 16.008 against a room of 16.000 passes, while 16.02 fails.
                If Math.Round(xtemp, 3) - Math.Round(rx, 3) > 0.01 Then
                    ' Only one axis is ever reported. The ElseIf chain stops at the first of
                    ' length, width and height that overshoots, and the message does not say which
                    ' axis failed.
                    MsgBox("CRAC will go outside Room, which is not allowed", MsgBoxStyle.Information)
                    ' The saved Double goes into the text box through an implicit conversion to
                    ' String. The box then shows objRoom's number in the current culture's format,
                    ' not the text that was typed.
                    editroomlen.Text = tmpL
                    editroomlenUnit.SelectedItem = tmpLunit
                    editroomWid.Text = tmpW
                    editroomWidUnit.SelectedItem = tmpWunit
                    editroomHgh.Text = tmpH
                    editroomHghUnit.SelectedItem = tmpHunit
                    ' Return leaves the whole method. No later object kind is tested, no block or
                    ' baffle is trimmed, and updateGraphics is not called. SaveTheScratch has
                    ' already run by this point, even though the edit is refused.
                    Return
                ElseIf Math.Round(ytemp, 3) - Math.Round(ry, 3) > 0.01 Then
                    ' A width failure restores all three boxes, not only the width, so a change
                    ' typed into length or height at the same time is discarded too.
                    MsgBox("CRAC will go outside Room, which is not allowed", MsgBoxStyle.Information)
                    editroomlen.Text = tmpL
                    editroomlenUnit.SelectedItem = tmpLunit
                    editroomWid.Text = tmpW
                    editroomWidUnit.SelectedItem = tmpWunit
                    editroomHgh.Text = tmpH
                    editroomHghUnit.SelectedItem = tmpHunit
                    Return
                ElseIf Math.Round(htemp, 3) - Math.Round(rh, 3) > 0.01 Then
                    MsgBox("CRAC will go outside Room, which is not allowed", MsgBoxStyle.Information)
                    editroomlen.Text = tmpL
                    editroomlenUnit.SelectedItem = tmpLunit
                    editroomWid.Text = tmpW
                    editroomWidUnit.SelectedItem = tmpWunit
                    editroomHgh.Text = tmpH
                    editroomHghUnit.SelectedItem = tmpHunit
                    Return
                End If
            End If
        Next i


        ' ----------------------- Rack ---------------
        For i = 0 To rack_count - 1
            ' Rack slots whose flag is clear are skipped, so they never stop the room from
            ' shrinking.
            If rackObject(i).flag Then
                Dim tmpL, tmpW, tmpH As Double
                Dim tmpLunit, tmpWunit, tmpHunit As String
                tmpL = objRoom.RoomLength
                tmpW = objRoom.RoomWidth
                tmpH = objRoom.RoomHeight
                tmpLunit = objRoom.RoomLUnit
                tmpWunit = objRoom.RoomWUnit
                tmpHunit = objRoom.RoomHUnit
                ' These are the same extent and room variables as for cracks, recomputed for each
                ' rack.
                Dim xtemp, ytemp, htemp, rx, ry, rh As Double
                If rackObject(i).rackAlign = 0 Then
                    ' With rackAlign 0 the num racks are laid end to end along x; otherwise they
                    ' run along z. For example, xPos 4 with 5 racks of length 2 puts the far edge
                    ' at 14.
                    xtemp = returntofeetindex(rackObject(i).xPos, rackObject(i).xunit) + rackObject(i).num * returntofeetindex(rackObject(i).length, rackObject(i).lunit)
                    ' In this orientation the row is one rack deep, so width is added only once.
                    ' For example, zPos 3 and width 3.5 give a z extent of 6.5, which is tested
                    ' against the room width.
                    ytemp = returntofeetindex(rackObject(i).zPos, rackObject(i).zunit) + returntofeetindex(rackObject(i).width, rackObject(i).wunit)
                Else
                    ' For any rackAlign other than 0 the roles swap: length is added once and
                    ' width num times. For example, zPos 2 with 4 racks of width 2 gives a z
                    ' extent of 10.
                    xtemp = returntofeetindex(rackObject(i).xPos, rackObject(i).xunit) + returntofeetindex(rackObject(i).length, rackObject(i).lunit)
                    ytemp = returntofeetindex(rackObject(i).zPos, rackObject(i).zunit) + rackObject(i).num * returntofeetindex(rackObject(i).width, rackObject(i).wunit)
                End If
                ' Rack height alone is compared to the room height, with no base offset or return
                ' plenum added.
                htemp = returntofeetindex(rackObject(i).height, rackObject(i).hunit)
                rx = returntofeetindex(CDbl(editroomlen.Text), editroomlenUnit.SelectedIndex)
                ry = returntofeetindex(CDbl(editroomWid.Text), editroomWidUnit.SelectedIndex)
                rh = returntofeetindex(CDbl(editroomHgh.Text), editroomHghUnit.SelectedIndex)
                If Math.Round(xtemp, 3) - Math.Round(rx, 3) > 0.01 Then
                    MsgBox("RACK will go outside Room, which is not allowed", MsgBoxStyle.Information)
                    editroomlen.Text = tmpL
                    editroomlenUnit.SelectedItem = tmpLunit
                    editroomWid.Text = tmpW
                    editroomWidUnit.SelectedItem = tmpWunit
                    editroomHgh.Text = tmpH
                    editroomHghUnit.SelectedItem = tmpHunit
                    ' As with cracks, this exits with the scratch already saved, the room boxes
                    ' reset and nothing redrawn.
                    Return
                ElseIf Math.Round(ytemp, 3) - Math.Round(ry, 3) > 0.01 Then
                    MsgBox("RACK will go outside Room, which is not allowed", MsgBoxStyle.Information)
                    editroomlen.Text = tmpL
                    editroomlenUnit.SelectedItem = tmpLunit
                    editroomWid.Text = tmpW
                    editroomWidUnit.SelectedItem = tmpWunit
                    editroomHgh.Text = tmpH
                    editroomHghUnit.SelectedItem = tmpHunit
                    Return
                ElseIf Math.Round(htemp, 3) - Math.Round(rh, 3) > 0.01 Then
                    ' Only the rack height failure has its own wording and a window title. Length
                    ' and width failures share the general RACK message.
                    MsgBox("Room height is too short to place the rack. Please change the height of the rack or height of the room.", MsgBoxStyle.Information, Title:="CoolSim")
                    editroomlen.Text = tmpL
                    editroomlenUnit.SelectedItem = tmpLunit
                    editroomWid.Text = tmpW
                    editroomWidUnit.SelectedItem = tmpWunit
                    editroomHgh.Text = tmpH
                    editroomHghUnit.SelectedItem = tmpHunit
                    Return
                End If
            End If
        Next i

        ' ----------------------- Cable Cutout ---------------
        For i = 0 To cable_count - 1
            ' Only flagged cutouts are tested, and each is a single point in plan.
            If cableObject(i).flag Then
                Dim tmpL, tmpW, tmpH As Double
                Dim tmpLunit, tmpWunit, tmpHunit As String
                tmpL = objRoom.RoomLength
                tmpW = objRoom.RoomWidth
                tmpH = objRoom.RoomHeight
                tmpLunit = objRoom.RoomLUnit
                tmpWunit = objRoom.RoomWUnit
                tmpHunit = objRoom.RoomHUnit
                ' Only xtemp and ztemp are filled for cutouts, so the test chain has two steps.
                Dim xtemp, ztemp, htemp, rx, ry, rh As Double
                ' Only the anchor position is tested. The cutout's own size is not added, and
                ' height is not checked.
                xtemp = returntofeetindex(cableObject(i).x, cableObject(i).xunit)
                ' ztemp is compared with ry, the proposed width. A cutout at z 12 in a room 12.005
                ' wide therefore passes.
                ztemp = returntofeetindex(cableObject(i).z, cableObject(i).zunit)
                rx = returntofeetindex(CDbl(editroomlen.Text), editroomlenUnit.SelectedIndex)
                ry = returntofeetindex(CDbl(editroomWid.Text), editroomWidUnit.SelectedIndex)
                rh = returntofeetindex(CDbl(editroomHgh.Text), editroomHghUnit.SelectedIndex)
                If Math.Round(xtemp, 3) - Math.Round(rx, 3) > 0.01 Then
                    ' Length and width failures for cutouts use slightly different wording: "Cable
                    ' Cutout" and "Cable".
                    MsgBox("Cable Cutout will go outside Room, which is not allowed", MsgBoxStyle.Information)
                    editroomlen.Text = tmpL
                    editroomlenUnit.SelectedItem = tmpLunit
                    editroomWid.Text = tmpW
                    editroomWidUnit.SelectedItem = tmpWunit
                    editroomHgh.Text = tmpH
                    editroomHghUnit.SelectedItem = tmpHunit
                    Return
                ElseIf Math.Round(ztemp, 3) - Math.Round(ry, 3) > 0.01 Then
                    MsgBox("Cable will go outside Room, which is not allowed", MsgBoxStyle.Information)
                    editroomlen.Text = tmpL
                    editroomlenUnit.SelectedItem = tmpLunit
                    editroomWid.Text = tmpW
                    editroomWidUnit.SelectedItem = tmpWunit
                    editroomHgh.Text = tmpH
                    editroomHghUnit.SelectedItem = tmpHunit
                    Return
                End If
            End If
        Next i

        ' ----------------------- Grill ---------------
        For i = 0 To gril_count - 1
            ' Only flagged grilles are tested, each in the same way as a cutout.
            If grilobject(i).flag Then
                Dim tmpL, tmpW, tmpH As Double
                Dim tmpLunit, tmpWunit, tmpHunit As String
                tmpL = objRoom.RoomLength
                tmpW = objRoom.RoomWidth
                tmpH = objRoom.RoomHeight
                tmpLunit = objRoom.RoomLUnit
                tmpWunit = objRoom.RoomWUnit
                tmpHunit = objRoom.RoomHUnit
                Dim xtemp, ztemp, htemp, rx, ry, rh As Double
                ' As with cutouts, only the grille position is compared; its size and height are
                ' not.
                xtemp = returntofeetindex(grilobject(i).xdist, grilobject(i).xunit)
                ' zdist is measured across the room width. A grille at xdist 10 in a room 9.995
                ' long passes, because the overshoot of 0.005 is within the 0.01 allowance.
                ztemp = returntofeetindex(grilobject(i).zdist, grilobject(i).zunit)
                rx = returntofeetindex(CDbl(editroomlen.Text), editroomlenUnit.SelectedIndex)
                ry = returntofeetindex(CDbl(editroomWid.Text), editroomWidUnit.SelectedIndex)
                rh = returntofeetindex(CDbl(editroomHgh.Text), editroomHghUnit.SelectedIndex)
                If Math.Round(xtemp, 3) - Math.Round(rx, 3) > 0.01 Then
                    MsgBox("Grill will go outside Room, which is not allowed", MsgBoxStyle.Information)
                    editroomlen.Text = tmpL
                    editroomlenUnit.SelectedItem = tmpLunit
                    editroomWid.Text = tmpW
                    editroomWidUnit.SelectedItem = tmpWunit
                    editroomHgh.Text = tmpH
                    editroomHghUnit.SelectedItem = tmpHunit
                    Return
                ElseIf Math.Round(ztemp, 3) - Math.Round(ry, 3) > 0.01 Then
                    MsgBox("Grill will go outside Room, which is not allowed", MsgBoxStyle.Information)
                    editroomlen.Text = tmpL
                    editroomlenUnit.SelectedItem = tmpLunit
                    editroomWid.Text = tmpW
                    editroomWidUnit.SelectedItem = tmpWunit
                    editroomHgh.Text = tmpH
                    editroomHghUnit.SelectedItem = tmpHunit
                    Return
                End If
            End If
        Next i

        ' ------------------- Supplemental Cooling ----------------
        For i = 0 To SupCool_count - 1
            ' Only flagged units are tested. The footprint depends on both align and make, so the
            ' code branches on align for the plan extent, then on make again for the top and the
            ' height limit.
            If SupCoolobject(i).flag Then
                Dim tmpL, tmpW, tmpH As Double
                Dim tmpLunit, tmpWunit, tmpHunit As String
                tmpL = objRoom.RoomLength
                tmpW = objRoom.RoomWidth
                tmpH = objRoom.RoomHeight
                tmpLunit = objRoom.RoomLUnit
                tmpWunit = objRoom.RoomWUnit
                tmpHunit = objRoom.RoomHUnit
                Dim xtemp, ztemp, htemp, rx, ry, rh As Double
                ' align 0 runs the num units along x; otherwise they run along z. The per-unit
                ' step is a fixed constant for make 0 and 1 and comes from Diff for other makes.
                ' For example, make 0, align 0, sx 5 and num 3 give an x extent of 5 + 3 * 2 = 11,
                ' and a z extent of sz + 3.25.
                If SupCoolobject(i).align = 0 Then
                    ' For XDV the step per unit along the run is the literal 2 and the depth
                    ' across it is 3.25. These constants are added to converted positions without
                    ' any unit conversion.
                    If SupCoolobject(i).make = SupCoolList.XDV Then
                        xtemp = returntofeetindex(SupCoolobject(i).XDV.sx, SupCoolobject(i).XDV.sxunit) + SupCoolobject(i).num * 2
                        ' For example, an XDV row with align 0 at sz 9.5 reaches z 12.75. That is
                        ' 0.05 beyond a room width of 12.7, so it is rejected.
                        ztemp = returntofeetindex(SupCoolobject(i).XDV.sz, SupCoolobject(i).XDV.szunit) + 3.25
                    Else
                        If SupCoolobject(i).make = SupCoolList.XDO Then
                            ' For XDO the step is also 2 but the depth is 6. For example, align 0,
                            ' sx 1 and num 4 give an x extent of 9 and a z extent of sz + 6.
                            xtemp = returntofeetindex(SupCoolobject(i).XDO.sx, SupCoolobject(i).XDO.sxunit) + SupCoolobject(i).num * 2
                            ztemp = returntofeetindex(SupCoolobject(i).XDO.sz, SupCoolobject(i).XDO.szunit) + 6
                        Else
                            ' Any make other than XDV or XDO takes its run step and depth from the
                            ' Diff record, each in its own unit. For example, len 1.5 with num 4
                            ' adds 6 to sx.
                            xtemp = returntofeetindex(SupCoolobject(i).Diff.sx, SupCoolobject(i).Diff.sxunit) + SupCoolobject(i).num * returntofeetindex(SupCoolobject(i).Diff.len, SupCoolobject(i).Diff.lenunit)
                            ztemp = returntofeetindex(SupCoolobject(i).Diff.sz, SupCoolobject(i).Diff.szunit) + returntofeetindex(SupCoolobject(i).Diff.wid, SupCoolobject(i).Diff.widunit)
                        End If
                    End If
                Else
                    ' With align other than 0 the fixed depth moves to x and the per-unit step
                    ' moves to z. For example, XDV with sx 2, sz 1 and num 3 gives x 5.25 and z 7.
                    If SupCoolobject(i).make = SupCoolList.XDV Then
                        xtemp = returntofeetindex(SupCoolobject(i).XDV.sx, SupCoolobject(i).XDV.sxunit) + 3.25
                        ztemp = returntofeetindex(SupCoolobject(i).XDV.sz, SupCoolobject(i).XDV.szunit) + SupCoolobject(i).num * 2
                    Else
                        If SupCoolobject(i).make = SupCoolList.XDO Then
                            ' For example, XDO with align 1, sx 4, sz 3 and num 5 gives x 10 and z
                            ' 13.
                            xtemp = returntofeetindex(SupCoolobject(i).XDO.sx, SupCoolobject(i).XDO.sxunit) + 6
                            ztemp = returntofeetindex(SupCoolobject(i).XDO.sz, SupCoolobject(i).XDO.szunit) + SupCoolobject(i).num * 2
                        Else
                            xtemp = returntofeetindex(SupCoolobject(i).Diff.sx, SupCoolobject(i).Diff.sxunit) + returntofeetindex(SupCoolobject(i).Diff.len, SupCoolobject(i).Diff.lenunit)
                            ' For Diff along z, the width is multiplied by num and the length is
                            ' added once.
                            ztemp = returntofeetindex(SupCoolobject(i).Diff.sz, SupCoolobject(i).Diff.szunit) + SupCoolobject(i).num * returntofeetindex(SupCoolobject(i).Diff.wid, SupCoolobject(i).Diff.widunit)
                        End If
                    End If
                End If
                ' The top of the unit is the base sy plus a fixed height for make 0 or 1, or
                ' Diff.hgh for other makes.
                If SupCoolobject(i).make = SupCoolList.XDV Then
                    ' The XDV top is its base sy plus the literal 1.16. For example, sy 8.5 gives
                    ' 9.66.
                    htemp = returntofeetindex(SupCoolobject(i).XDV.sy, SupCoolobject(i).XDV.syunit) + 1.16
                Else
                    If SupCoolobject(i).make = SupCoolList.XDO Then
                        ' The XDO top is sy plus 1.875. For example, sy 9 gives 10.875, which fits
                        ' a room 10 high only when the plenum adds at least 0.865, counting the
                        ' 0.01 allowance.
                        htemp = returntofeetindex(SupCoolobject(i).XDO.sy, SupCoolobject(i).XDO.syunit) + 1.875
                    Else
                        ' The Diff top uses its own sy and hgh, each converted from its own unit.
                        htemp = returntofeetindex(SupCoolobject(i).Diff.sy, SupCoolobject(i).Diff.syunit) + returntofeetindex(SupCoolobject(i).Diff.hgh, SupCoolobject(i).Diff.hghunit)
                    End If
                End If
                rx = returntofeetindex(CDbl(editroomlen.Text), editroomlenUnit.SelectedIndex)
                ' ry is the room width and is compared with ztemp, not with a y position.
                ry = returntofeetindex(CDbl(editroomWid.Text), editroomWidUnit.SelectedIndex)
                ' For make 1 the limit adds the return plenum height; make 0 is held to the room
                ' height alone.
                If SupCoolobject(i).make = SupCoolList.XDV Then
                    rh = returntofeetindex(CDbl(editroomHgh.Text), editroomHghUnit.SelectedIndex)
                Else
                    If SupCoolobject(i).make = SupCoolList.XDO Then
                        ' The plenum box is read here whether or not celReturn is checked, so for
                        ' XDO a plenum value always raises the limit. For example, room 10 with
                        ' plenum 2 allows a top of 12.
                        rh = returntofeetindex(CDbl(editroomHgh.Text), editroomHghUnit.SelectedIndex) + returntofeetindex(CDbl(returnPlenht.Text), returnPlenhtunit.SelectedIndex)
                    Else
                        ' Diff makes, like XDV, are limited to the room height alone.
                        rh = returntofeetindex(CDbl(editroomHgh.Text), editroomHghUnit.SelectedIndex)
                    End If
                End If
                ' The order is x, then z against the width, then the top against rh. All three
                ' failures share one message.
                If Math.Round(xtemp, 3) - Math.Round(rx, 3) > 0.01 Then
                    MsgBox("Supplemental Cooling Object will go outside Room, which is not allowed", MsgBoxStyle.Information)
                    editroomlen.Text = tmpL
                    editroomlenUnit.SelectedItem = tmpLunit
                    editroomWid.Text = tmpW
                    editroomWidUnit.SelectedItem = tmpWunit
                    editroomHgh.Text = tmpH
                    editroomHghUnit.SelectedItem = tmpHunit
                    Return
                ElseIf Math.Round(ztemp, 3) - Math.Round(ry, 3) > 0.01 Then
                    MsgBox("Supplemental Cooling Object will go outside Room, which is not allowed", MsgBoxStyle.Information)
                    editroomlen.Text = tmpL
                    editroomlenUnit.SelectedItem = tmpLunit
                    editroomWid.Text = tmpW
                    editroomWidUnit.SelectedItem = tmpWunit
                    editroomHgh.Text = tmpH
                    editroomHghUnit.SelectedItem = tmpHunit
                    Return
                ElseIf Math.Round(htemp, 3) - Math.Round(rh, 3) > 0.01 Then
                    MsgBox("Supplemental Cooling Object will go outside Room, which is not allowed", MsgBoxStyle.Information)
                    editroomlen.Text = tmpL
                    editroomlenUnit.SelectedItem = tmpLunit
                    editroomWid.Text = tmpW
                    editroomWidUnit.SelectedItem = tmpWunit
                    editroomHgh.Text = tmpH
                    editroomHghUnit.SelectedItem = tmpHunit
                    Return
                End If
            End If
        Next i
        ' --------- Perforated Tiles -----------------
        For i = 0 To tile_count - 1
            ' Only flagged tiles are tested.
            If tileobject(i).flag Then
                Dim tmpL, tmpW, tmpH As Double
                Dim tmpLunit, tmpWunit, tmpHunit As String
                tmpL = objRoom.RoomLength
                tmpW = objRoom.RoomWidth
                tmpH = objRoom.RoomHeight
                tmpLunit = objRoom.RoomLUnit
                tmpWunit = objRoom.RoomWUnit
                tmpHunit = objRoom.RoomHUnit
                Dim xtemp, ztemp, htemp, rx, ry, rh As Double
                ' Each tile adds 2 along the run, and the row is 2 deep across it. For example,
                ' align 1 with zdist 6 and num 4 gives a z extent of 14 and an x extent of xdist +
                ' 2.
                If tileobject(i).align = 0 Then
                    ' Along x each tile adds the literal 2 with no unit conversion, and the row is
                    ' 2 deep along z. For example, xdist 3 and num 5 give an x extent of 13 and a
                    ' z extent of zdist + 2.
                    xtemp = returntofeetindex(tileobject(i).xdist, tileobject(i).xunit) + tileobject(i).num * 2
                    ztemp = returntofeetindex(tileobject(i).zdist, tileobject(i).zunit) + 2
                Else
                    xtemp = returntofeetindex(tileobject(i).xdist, tileobject(i).xunit) + 2
                    ztemp = returntofeetindex(tileobject(i).zdist, tileobject(i).zunit) + tileobject(i).num * 2
                End If
                ' Tiles get only the two plan tests: length and then width.
                rx = returntofeetindex(CDbl(editroomlen.Text), editroomlenUnit.SelectedIndex)
                ry = returntofeetindex(CDbl(editroomWid.Text), editroomWidUnit.SelectedIndex)
                rh = returntofeetindex(CDbl(editroomHgh.Text), editroomHghUnit.SelectedIndex)
                ' A tile row that ends exactly on the wall passes. For example, an x extent of 16
                ' fits a room 16 long.
                If Math.Round(xtemp, 3) - Math.Round(rx, 3) > 0.01 Then
                    MsgBox("TILE will go outside Room, which is not allowed", MsgBoxStyle.Information)
                    editroomlen.Text = tmpL
                    editroomlenUnit.SelectedItem = tmpLunit
                    editroomWid.Text = tmpW
                    editroomWidUnit.SelectedItem = tmpWunit
                    editroomHgh.Text = tmpH
                    editroomHghUnit.SelectedItem = tmpHunit
                    Return
                ElseIf Math.Round(ztemp, 3) - Math.Round(ry, 3) > 0.01 Then
                    MsgBox("TILE will go outside Room, which is not allowed", MsgBoxStyle.Information)
                    editroomlen.Text = tmpL
                    editroomlenUnit.SelectedItem = tmpLunit
                    editroomWid.Text = tmpW
                    editroomWidUnit.SelectedItem = tmpWunit
                    editroomHgh.Text = tmpH
                    editroomHghUnit.SelectedItem = tmpHunit
                    Return
                End If
            End If
        Next i

        ' --------------------- check the block height with the room height -------------
        Dim hx1, hz1, lr1 As Double 'height room
        Dim rm As Double 'height block
        Dim x1 As Double
        Dim z1 As Double
        ' h2 and x1 serve only the irregular prism trim: h2 is the top limit and x1 the prism's
        ' top.
        Dim h2 As Double
        Dim r As Double
        ' hr and hm are the limit and the object's top in the cuboid, cylinder and regular prism
        ' trims. hm is also the top in the new_loc 7 test.
        Dim hr As Double 'height room
        Dim hb As Double  'height baffle
        ' ii walks the vertices of an irregular prism in the loc 2 branch.
        Dim ii, nn As Integer
        Dim hx, hz, lr As Double 'height room
        Dim hm As Double     'height block
        ' Height pass for obstructions. It runs only after every equipment check above has passed,
        ' and before the block fit check below, so that check sees the trimmed heights.
        For b = 0 To block_count - 1
            ' A flagged block can be changed by several of the steps below in turn, in this order:
            ' new_loc 7, type trim, loc 2.
            If (blockObject(b).flag = True) Then
                ' A new_loc 7 block that would reach above the top is collapsed to a slab of
                ' height 1 hanging from the top. When celReturn is checked, the top includes the
                ' return plenum. For example, with room 10 and plenum 2 the top is 12, and a block
                ' reaching 13 becomes height 1 starting at 11.
                If blockObject(b).new_loc = 7 Then
                    ' This step reads and writes only the cub record, with no check of the block's
                    ' type.
                    If celReturn.Checked = True Then
                        lr1 = returntofeetindex(CDbl(editroomHgh.Text), editroomHghUnit.SelectedIndex) + returntofeetindex(CDbl(returnPlenht.Text), returnPlenhtunit.SelectedIndex)
                        ' hm is the block's top, Ydist plus height, with each part converted from
                        ' its own unit.
                        hm = returntofeetindex(blockObject(b).cub.height, blockObject(b).cub.hUnit) + returntofeetindex(blockObject(b).cub.Ydist, blockObject(b).cub.yunit)
                        ' The test is strict, so a block whose top lands exactly on the limit
                        ' keeps its size.
                        If hm > lr1 Then
                            ' returnUsingUnit converts the value back into the block's own unit,
                            ' so hUnit and yunit stay as they were and only the numbers change.
                            blockObject(b).cub.height = returnUsingUnit(1.0, blockObject(b).cub.hUnit)
                            ' The slab's base goes 1 below the limit and is written back in yunit,
                            ' so its top ends exactly on the limit.
                            blockObject(b).cub.Ydist = returnUsingUnit(lr1 - 1.0, blockObject(b).cub.yunit)
                        End If
                    Else
                        ' Without celReturn the top is the room height alone. For example, in a
                        ' room 10 high a block reaching 10.5 becomes height 1 starting at 9.
                        lr1 = returntofeetindex(CDbl(editroomHgh.Text), editroomHghUnit.SelectedIndex)
                        hm = returntofeetindex(blockObject(b).cub.height, blockObject(b).cub.hUnit) + returntofeetindex(blockObject(b).cub.Ydist, blockObject(b).cub.yunit)
                        If hm > lr1 Then
                            blockObject(b).cub.height = returnUsingUnit(1.0, blockObject(b).cub.hUnit)
                            blockObject(b).cub.Ydist = returnUsingUnit(lr1 - 1.0, blockObject(b).cub.yunit)
                        End If
                    End If
                End If
                ' With a ceiling return, a cuboid whose base is below the top but whose top is
                ' above it is shortened so its top lands exactly on the top. For example, with top
                ' 12, Ydist 3 and height 10 it reaches 13, so height becomes 9. Without celReturn
                ' nothing is trimmed here.
                If blockObject(b).type = [CType].cub Then
                    If celReturn.Checked = True Then
                        ' A cuboid whose base is at or above the top is not trimmed here. It is
                        ' left for the fit test in the block loop, which then sees its full
                        ' height.
                        If returntofeetindex(blockObject(b).cub.Ydist, blockObject(b).cub.yunit) < returntofeetindex(CDbl(editroomHgh.Text), editroomHghUnit.SelectedIndex) + returntofeetindex(CDbl(returnPlenht.Text), returnPlenhtunit.SelectedIndex) Then
                            hr = returntofeetindex(CDbl(editroomHgh.Text), editroomHghUnit.SelectedIndex) + returntofeetindex(CDbl(returnPlenht.Text), returnPlenhtunit.SelectedIndex)
                            hm = returntofeetindex(blockObject(b).cub.height, blockObject(b).cub.hUnit) + returntofeetindex(blockObject(b).cub.Ydist, blockObject(b).cub.yunit)
                            If hm > hr Then
                                ' height + (hr - hm) equals hr - Ydist, so the new top is exactly
                                ' hr.
                                blockObject(b).cub.height = returnUsingUnit(returntofeetindex(blockObject(b).cub.height, blockObject(b).cub.hUnit) + (hr - hm), blockObject(b).cub.hUnit)
                            End If
                        Else
                        End If
                    End If
                End If
                

                ' A vertical cylinder is trimmed by height. A horizontal one reaches up to Ycent +
                ' Rad, so its radius is reduced instead.
                If blockObject(b).type = [CType].cyl Then
                    If celReturn.Checked = True Then
                        ' Cylinders use the same guard on the base, with Ycent as the base value.
                        If returntofeetindex(blockObject(b).cyl.Ycent, blockObject(b).cyl.yUnit) < returntofeetindex(CDbl(editroomHgh.Text), editroomHghUnit.SelectedIndex) + returntofeetindex(CDbl(returnPlenht.Text), returnPlenhtunit.SelectedIndex) Then
                            If blockObject(b).cyl.vert = True Then
                                hr = returntofeetindex(CDbl(editroomHgh.Text), editroomHghUnit.SelectedIndex) + returntofeetindex(CDbl(returnPlenht.Text), returnPlenhtunit.SelectedIndex)
                                ' For a vertical cylinder the top is Ycent + height, so Ycent acts
                                ' as its base, and the trim leaves height equal to hr - Ycent.
                                hm = returntofeetindex(blockObject(b).cyl.height, blockObject(b).cyl.hUnit) + returntofeetindex(blockObject(b).cyl.Ycent, blockObject(b).cyl.yUnit)
                                If hm > hr Then
                                    blockObject(b).cyl.height = returnUsingUnit(returntofeetindex(blockObject(b).cyl.height, blockObject(b).cyl.hUnit) + (hr - hm), blockObject(b).cyl.hUnit)
                                End If
                            Else
                                hr = returntofeetindex(CDbl(editroomHgh.Text), editroomHghUnit.SelectedIndex) + returntofeetindex(CDbl(returnPlenht.Text), returnPlenhtunit.SelectedIndex)
                                ' For a horizontal cylinder the top is Ycent + Rad.
                                hm = returntofeetindex(blockObject(b).cyl.Ycent, blockObject(b).cyl.yUnit) + returntofeetindex(blockObject(b).cyl.Rad, blockObject(b).cyl.rUnit)
                                If hm > hr Then
                                    ' Rad becomes hr - Ycent. For example, with top 12, Ycent 11
                                    ' and Rad 2 the cylinder reaches 13, so Rad becomes 1.
                                    ' Changing Rad also narrows the cylinder in plan.
                                    blockObject(b).cyl.Rad = returnUsingUnit(returntofeetindex(blockObject(b).cyl.Rad, blockObject(b).cyl.rUnit) + (hr - hm), blockObject(b).cyl.rUnit)
                                End If
                            End If
                        Else
                        End If
                    End If
                End If

                If blockObject(b).type = [CType].poly Then
                    If celReturn.Checked = True Then
                        ' A poly.type of 0 uses the reg record with its own StartY. Every other
                        ' type uses the irreg record.
                        If blockObject(b).poly.type = 0 Then
                            If returntofeetindex(blockObject(b).poly.reg.StartY, blockObject(b).poly.reg.sYUnit) < returntofeetindex(CDbl(editroomHgh.Text), editroomHghUnit.SelectedIndex) + returntofeetindex(CDbl(returnPlenht.Text), returnPlenhtunit.SelectedIndex) Then
                                hr = returntofeetindex(CDbl(editroomHgh.Text), editroomHghUnit.SelectedIndex) + returntofeetindex(CDbl(returnPlenht.Text), returnPlenhtunit.SelectedIndex)
                                hm = returntofeetindex(blockObject(b).poly.reg.height, blockObject(b).poly.reg.hUnit) + returntofeetindex(blockObject(b).poly.reg.StartY, blockObject(b).poly.reg.sYUnit)
                                If hm > hr Then
                                    ' This follows the cuboid rule: the new height is hr - StartY.
                                    blockObject(b).poly.reg.height = returnUsingUnit(returntofeetindex(blockObject(b).poly.reg.height, blockObject(b).poly.reg.hUnit) + (hr - hm), blockObject(b).poly.reg.hUnit)
                                End If
                            End If
                        Else
                            ' An irregular prism uses vert(0).y as the base for all of its
                            ' vertices. The full-height branch below keeps that true by giving
                            ' every vertex the same y.
                            If returntofeetindex(blockObject(b).poly.irreg.vert(0).y, blockObject(b).poly.irreg.vert(0).yunit) < returntofeetindex(CDbl(editroomHgh.Text), editroomHghUnit.SelectedIndex) + returntofeetindex(CDbl(returnPlenht.Text), returnPlenhtunit.SelectedIndex) Then
                                nn = blockObject(b).poly.irreg.num
                                ' This limit always includes the plenum, because this branch runs
                                ' only when celReturn is checked.
                                h2 = returntofeetindex(CDbl(editroomHgh.Text), editroomHghUnit.SelectedIndex) + returntofeetindex(CDbl(returnPlenht.Text), returnPlenhtunit.SelectedIndex)
                                x1 = returntofeetindex(blockObject(b).poly.irreg.height, blockObject(b).poly.irreg.hunit) + returntofeetindex(blockObject(b).poly.irreg.vert(0).y, blockObject(b).poly.irreg.vert(0).yunit)
                                ' The test is strict here too. For example, with top 12, vert(0).y
                                ' 4 and height 9 the prism reaches 13, so height becomes 8.
                                If x1 > h2 Then
                                    blockObject(b).poly.irreg.height = returnUsingUnit(returntofeetindex(blockObject(b).poly.irreg.height, blockObject(b).poly.irreg.hunit) + (h2 - x1), blockObject(b).poly.irreg.hunit)
                                End If
                            End If
                        End If
                    End If
                End If
                'check the height of the block w/ the pt value
                If blockObject(b).loc = 2 Then
                    ' A loc 2 block always spans the full depth, from -editroompt up through the
                    ' room and return plenum, whatever its previous size. For example, with pt 2,
                    ' room 10 and plenum 3, Ydist becomes -2 and height 15, so the top is at 13.
                    If blockObject(b).type = [CType].cub Then
                        ' The cuboid is resized whatever its earlier size, and the plenum is added
                        ' whether or not celReturn is checked. Each new value is converted into
                        ' the block's own unit.
                        blockObject(b).cub.height = returnUsingUnit(returntofeetindex(CDbl(editroomHgh.Text), editroomHghUnit.SelectedIndex) + returntofeetindex(CDbl(editroompt.Text), editroomptUnit.SelectedIndex) + returntofeetindex(CDbl(returnPlenht.Text), returnPlenhtunit.SelectedIndex), blockObject(b).cub.hUnit)
                        ' Ydist becomes minus the pt depth, converted into yunit, so the base sits
                        ' at -pt.
                        blockObject(b).cub.Ydist = -1.0 * returnUsingUnit(returntofeetindex(CDbl(editroompt.Text), editroomptUnit.SelectedIndex), blockObject(b).cub.yunit)

                    End If
                    ' Only vertical cylinders are stretched. A horizontal loc 2 cylinder keeps its
                    ' size and position.
                    If blockObject(b).type = [CType].cyl Then
                        If blockObject(b).cyl.vert = True Then
                            blockObject(b).cyl.height = returnUsingUnit(returntofeetindex(CDbl(editroomHgh.Text), editroomHghUnit.SelectedIndex) + returntofeetindex(CDbl(editroompt.Text), editroomptUnit.SelectedIndex) + returntofeetindex(CDbl(returnPlenht.Text), returnPlenhtunit.SelectedIndex), blockObject(b).cyl.hUnit)
                            ' Ycent becomes -pt in its own yUnit, so the cylinder rises from -pt
                            ' to the room top plus the plenum.
                            blockObject(b).cyl.Ycent = -1.0 * returnUsingUnit(returntofeetindex(CDbl(editroompt.Text), editroomptUnit.SelectedIndex), blockObject(b).cyl.yUnit)
                        End If
                    End If
                    If blockObject(b).type = [CType].poly Then
                        If blockObject(b).poly.type = 0 Then
                            blockObject(b).poly.reg.height = returnUsingUnit(returntofeetindex(CDbl(editroomHgh.Text), editroomHghUnit.SelectedIndex) + returntofeetindex(CDbl(editroompt.Text), editroomptUnit.SelectedIndex) + returntofeetindex(CDbl(returnPlenht.Text), returnPlenhtunit.SelectedIndex), blockObject(b).poly.reg.hUnit)
                            ' StartY becomes -pt in sYUnit, matching the cuboid rule.
                            blockObject(b).poly.reg.StartY = -1.0 * returnUsingUnit(returntofeetindex(CDbl(editroompt.Text), editroomptUnit.SelectedIndex), blockObject(b).poly.reg.sYUnit)
                        End If
                        If blockObject(b).poly.type = 1 Then
                            ' Only poly.type 0 and 1 are handled here; other values are left as
                            ' they are.
                            blockObject(b).poly.irreg.height = returnUsingUnit(returntofeetindex(CDbl(editroomHgh.Text), editroomHghUnit.SelectedIndex) + returntofeetindex(CDbl(editroompt.Text), editroomptUnit.SelectedIndex) + returntofeetindex(CDbl(returnPlenht.Text), returnPlenhtunit.SelectedIndex), blockObject(b).poly.irreg.hunit)
                            For ii = 0 To blockObject(b).poly.irreg.num - 1
                                ' Each vertex is converted in its own yunit, so every vertex
                                ' stands at the same depth even if their units differ.
                                blockObject(b).poly.irreg.vert(ii).y = -1.0 * returnUsingUnit(returntofeetindex(CDbl(editroompt.Text), editroomptUnit.SelectedIndex), blockObject(b).poly.irreg.vert(ii).yunit)
                            Next
                        End If
                      
                    End If
                End If
            End If
        Next b

        ' ------------------------ Block ---------------
        For i = 0 To block_count - 1
            ' Only flagged blocks are tested. Each yields a far x, a far z and a top, which are
            ' then tested against the proposed room.
            If blockObject(i).flag Then
                Dim tmpL, tmpW, tmpH As Double
                Dim tmpLunit, tmpWunit, tmpHunit As String
                ' hbl_y_min receives the block's top and hbl_y_max the allowed top. hbl_X and
                ' hbl_z are the far plan edges.
                Dim hbl_X, hbl_y_min, hbl_y_max, hbl_z As Double
                tmpL = objRoom.RoomLength
                tmpW = objRoom.RoomWidth
                tmpH = objRoom.RoomHeight
                tmpLunit = objRoom.RoomLUnit
                tmpWunit = objRoom.RoomWUnit
                tmpHunit = objRoom.RoomHUnit
                If blockObject(i).type = [CType].cub Then
                    ' A cuboid reaches Xdist + length in x and Zdist + width in z. For example,
                    ' Xdist 4 with length 3 gives 7.
                    hbl_X = returntofeetindex(blockObject(i).cub.Xdist, blockObject(i).cub.xUnit) + returntofeetindex(blockObject(i).cub.length, blockObject(i).cub.lUnit)
                    hbl_z = returntofeetindex(blockObject(i).cub.Zdist, blockObject(i).cub.zUnit) + returntofeetindex(blockObject(i).cub.width, blockObject(i).cub.wUnit)
                    ' The cuboid top is Ydist + height, with both parts converted from their own
                    ' units.
                    hbl_y_min = returntofeetindex(blockObject(i).cub.Ydist, blockObject(i).cub.yunit) + returntofeetindex(blockObject(i).cub.height, blockObject(i).cub.hUnit)
                End If

                If blockObject(i).type = [CType].cyl Then
                    If blockObject(i).cyl.vert = True Then
                        ' A vertical cylinder is centred at Xcent and zcent, so each far plan edge
                        ' is the centre plus Rad. For example, Xcent 5 with Rad 1.5 gives 6.5.
                        hbl_X = returntofeetindex(blockObject(i).cyl.Xcent, blockObject(i).cyl.xUnit) + returntofeetindex(blockObject(i).cyl.Rad, blockObject(i).cyl.rUnit)
                        hbl_z = returntofeetindex(blockObject(i).cyl.zcent, blockObject(i).cyl.zunit) + returntofeetindex(blockObject(i).cyl.Rad, blockObject(i).cyl.rUnit)
                        ' Its top is Ycent + height, matching Ycent as its base in the height
                        ' pass.
                        hbl_y_min = returntofeetindex(blockObject(i).cyl.Ycent, blockObject(i).cyl.yUnit) + returntofeetindex(blockObject(i).cyl.height, blockObject(i).cyl.hUnit)
                    Else
                        ' In plane xy a horizontal cylinder runs along z from zcent for its
                        ' height, and its top is Ycent + Rad.
                        If blockObject(i).cyl.plane = PLANEd.xy Then
                            hbl_X = returntofeetindex(blockObject(i).cyl.Xcent, blockObject(i).cyl.xUnit) + returntofeetindex(blockObject(i).cyl.Rad, blockObject(i).cyl.rUnit)
                            hbl_z = returntofeetindex(blockObject(i).cyl.zcent, blockObject(i).cyl.zunit) + returntofeetindex(blockObject(i).cyl.height, blockObject(i).cyl.hUnit)
                            hbl_y_min = returntofeetindex(blockObject(i).cyl.Ycent, blockObject(i).cyl.yUnit) + returntofeetindex(blockObject(i).cyl.Rad, blockObject(i).cyl.rUnit)
                        End If
                        If blockObject(i).cyl.plane = PLANEd.yz Then
                            ' In plane yz it runs along x for its height instead, with Rad across
                            ' z and upward.
                            hbl_X = returntofeetindex(blockObject(i).cyl.Xcent, blockObject(i).cyl.xUnit) + returntofeetindex(blockObject(i).cyl.height, blockObject(i).cyl.hUnit)
                            hbl_z = returntofeetindex(blockObject(i).cyl.zcent, blockObject(i).cyl.zunit) + returntofeetindex(blockObject(i).cyl.Rad, blockObject(i).cyl.rUnit)
                            hbl_y_min = returntofeetindex(blockObject(i).cyl.Ycent, blockObject(i).cyl.yUnit) + returntofeetindex(blockObject(i).cyl.Rad, blockObject(i).cyl.rUnit)
                        End If
                    End If
                End If
                ' pt holds the vertex count of the prism being tested.
                Dim pt, j As Integer
                Dim ptsx() As Double
                Dim ptsy() As Double
                If blockObject(i).type = [CType].poly Then
                    If blockObject(i).poly.type = 0 Then
                        ' The plan extent of a prism comes from the drawn outline, not from stored
                        ' vertex positions.
                        pt = blockObject(i).poly.reg.num
                        ' With a count of 0 the arrays are empty, and the later index pt - 1
                        ' throws.
                        ReDim ptsx(pt - 1)
                        ReDim ptsy(pt - 1)

                        For j = 0 To pt - 1
                            ' pts are drawing coordinates: X maps to room x and Y maps to room z.
                            ptsx(j) = blockObject(i).blockgraphicobject.pts(j).X
                            ptsy(j) = blockObject(i).blockgraphicobject.pts(j).Y
                        Next
                        ' Each list is sorted on its own, so the two maxima may come from
                        ' different vertices. Only the largest of each is used.
                        Array.Sort(ptsx)
                        Array.Sort(ptsy)
                        ' Sorting each coordinate list puts the largest value last. Subtracting
                        ' the origin and dividing by convertGraphLength turns that drawn
                        ' coordinate back into room distance. reg.num and irreg.num must not
                        ' exceed the number of points in pts.
                        hbl_X = (ptsx(pt - 1) - Origin_x) / convertGraphLength
                        ' For example, a largest drawn Y of Origin_y + 120 with convertGraphLength
                        ' 10 gives z 12.
                        hbl_z = (ptsy(pt - 1) - Origin_y) / convertGraphLength

                        ' A regular prism's top is StartY + height.
                        hbl_y_min = returntofeetindex(blockObject(i).poly.reg.StartY, blockObject(i).poly.reg.sYUnit) + returntofeetindex(blockObject(i).poly.reg.height, blockObject(i).poly.reg.hUnit)
                    End If
                    If blockObject(i).poly.type = 1 Then
                        pt = blockObject(i).poly.irreg.num
                        ReDim ptsx(pt - 1)
                        ReDim ptsy(pt - 1)

                        For j = 0 To pt - 1
                            ptsx(j) = blockObject(i).blockgraphicobject.pts(j).X
                            ptsy(j) = blockObject(i).blockgraphicobject.pts(j).Y
                        Next
                        Array.Sort(ptsx)
                        Array.Sort(ptsy)
                        ' The irregular prism uses the same outline method as the regular one.
                        hbl_X = (ptsx(pt - 1) - Origin_x) / convertGraphLength
                        hbl_z = (ptsy(pt - 1) - Origin_y) / convertGraphLength
                        ' The irregular prism's top uses vert(0).y as the base for the whole
                        ' prism.
                        hbl_y_min = returntofeetindex(blockObject(i).poly.irreg.vert(0).y, blockObject(i).poly.irreg.vert(0).yunit) + returntofeetindex(blockObject(i).poly.irreg.height, blockObject(i).poly.irreg.hunit)
                    End If


                End If
                ' Extents are rounded to 3 decimals before the fit checks.
                hbl_X = Math.Round(hbl_X, 3)
                hbl_y_min = Math.Round(hbl_y_min, 3)
                hbl_z = Math.Round(hbl_z, 3)

                ' The room size is read again for each flagged block.
                x = returntofeetindex(CDbl(editroomlen.Text), editroomlenUnit.SelectedIndex)
                y = returntofeetindex(CDbl(editroomWid.Text), editroomWidUnit.SelectedIndex)
                ' The vertical limit for blocks includes the return plenum only when celReturn is
                ' checked.
                If celReturn.Checked = True Then
                    ' With celReturn checked the plenum is added. For example, room 10 with plenum
                    ' 2 gives an allowed top of 12.
                    hbl_y_max = returntofeetindex(CDbl(editroomHgh.Text), editroomHghUnit.SelectedIndex) + returntofeetindex(CDbl(returnPlenht.Text), returnPlenhtunit.SelectedIndex)
                Else
                    hbl_y_max = returntofeetindex(CDbl(editroomHgh.Text), editroomHghUnit.SelectedIndex)
                End If
                ' For example, hbl_X 20.008 in a room 20 long passes, while 20.02 fails.
                If Math.Round(hbl_X, 3) - Math.Round(x, 3) > 0.01 Then
                    MsgBox("BLOCK will go outside Room, which is not allowed", MsgBoxStyle.Information)
                    editroomlen.Text = tmpL
                    editroomlenUnit.SelectedItem = tmpLunit
                    editroomWid.Text = tmpW
                    editroomWidUnit.SelectedItem = tmpWunit
                    editroomHgh.Text = tmpH
                    editroomHghUnit.SelectedItem = tmpHunit
                    Return
                ElseIf Math.Round(hbl_z, 3) - Math.Round(y, 3) > 0.01 Then
                    MsgBox("BLOCK will go outside Room, which is not allowed", MsgBoxStyle.Information)
                    editroomlen.Text = tmpL
                    editroomlenUnit.SelectedItem = tmpLunit
                    editroomWid.Text = tmpW
                    editroomWidUnit.SelectedItem = tmpWunit
                    editroomHgh.Text = tmpH
                    editroomHghUnit.SelectedItem = tmpHunit
                    Return
                ElseIf Math.Round(hbl_y_min, 2) - Math.Round(hbl_y_max, 2) > 0.01 Then
                    ' The vertical test rounds to 2 decimals instead of 3. For example, a top of
                    ' 12.004 against 12 rounds to 12.00 and passes.
                    MsgBox("BLOCK will go outside Room, which is not allowed", MsgBoxStyle.Information)
                    editroomlen.Text = tmpL
                    editroomlenUnit.SelectedItem = tmpLunit
                    editroomWid.Text = tmpW
                    editroomWidUnit.SelectedItem = tmpWunit
                    editroomHgh.Text = tmpH
                    editroomHghUnit.SelectedItem = tmpHunit
                    Return
                ElseIf blockObject(i).loc = 1 Then 'side mounted
                    ' This side-mounted branch runs only when all three fit tests passed. It
                    ' resizes the block after testing, so the tests saw the size from before this
                    ' change.
                    Dim htmp As Double
                    ' htmp uses returnToFeet with the selected item, not the selected index used
                    ' elsewhere.
                    htmp = returnToFeet(CDbl(editroompt.Text), editroomptUnit.SelectedItem)
                    If blockObject(i).type = [CType].cub Then
                        ' A cuboid taller than the pt depth is reset to fill exactly that depth
                        ' below zero.
                        hx = returntofeetindex(blockObject(i).cub.height, blockObject(i).cub.hUnit)
                        If hx > htmp Then
                            ' The new values are the raw box value and unit index, not converted,
                            ' so the block takes on the pt box's unit. For example, pt 2 gives
                            ' Ydist -2 and height 2.
                            blockObject(i).cub.Ydist = -CDbl(editroompt.Text)
                            blockObject(i).cub.yunit = editroomptUnit.SelectedIndex
                            blockObject(i).cub.height = CDbl(editroompt.Text)
                            blockObject(i).cub.hUnit = editroomptUnit.SelectedIndex
                        End If
                    End If

                    If blockObject(i).type = [CType].cyl Then
                        If blockObject(i).cyl.vert = True Then
                            ' Vertical cylinders follow the same rule on their height.
                            hx = returntofeetindex(blockObject(i).cyl.height, blockObject(i).cyl.hUnit)
                            If hx > htmp Then
                                blockObject(i).cyl.Ycent = -CDbl(editroompt.Text)
                                blockObject(i).cyl.yUnit = editroomptUnit.SelectedIndex
                                blockObject(i).cyl.height = CDbl(editroompt.Text)
                                blockObject(i).cyl.hUnit = editroomptUnit.SelectedIndex
                            End If
                        Else
                            If blockObject(i).cyl.plane = PLANEd.xy Then
                                ' A horizontal cylinder stands 2 * Rad tall in either plane; its
                                ' height field is its length.
                                hx = 2 * returntofeetindex(blockObject(i).cyl.Rad, blockObject(i).cyl.rUnit)
                                ' 2 * Rad is compared with the pt depth. For example, Rad 1.5
                                ' gives 3, which exceeds pt 2.
                                If hx > htmp Then
                                    ' For example, pt 2 gives Ycent -1 and Rad 1, so the cylinder
                                    ' spans -2 to 0.
                                    blockObject(i).cyl.Ycent = -CDbl(editroompt.Text) / 2
                                    blockObject(i).cyl.yUnit = editroomptUnit.SelectedIndex
                                    blockObject(i).cyl.Rad = CDbl(editroompt.Text) / 2
                                    blockObject(i).cyl.rUnit = editroomptUnit.SelectedIndex
                                End If
                            End If
                            ' Plane yz gets the same reset as plane xy, because the vertical size
                            ' is 2 * Rad in both.
                            If blockObject(i).cyl.plane = PLANEd.yz Then
                                hx = 2 * returntofeetindex(blockObject(i).cyl.Rad, blockObject(i).cyl.rUnit)
                                If hx > htmp Then
                                    blockObject(i).cyl.Ycent = -CDbl(editroompt.Text) / 2
                                    blockObject(i).cyl.yUnit = editroomptUnit.SelectedIndex
                                    blockObject(i).cyl.Rad = CDbl(editroompt.Text) / 2
                                    blockObject(i).cyl.rUnit = editroomptUnit.SelectedIndex
                                End If
                            End If
                        End If
                    End If

                    ' The block height is also compared with the room top hbl_y_max, which
                    ' includes the plenum when celReturn is checked.
                    If blockObject(i).type = [CType].cub Then
                        hx = returntofeetindex(blockObject(i).cub.height, blockObject(i).cub.hUnit)
                        ' After the pt reset the height equals pt. This test applies the same
                        ' reset when the height exceeds the allowed top hbl_y_max.
                        If hx > hbl_y_max Then
                            blockObject(i).cub.Ydist = -CDbl(editroompt.Text)
                            blockObject(i).cub.yunit = editroomptUnit.SelectedIndex
                            blockObject(i).cub.height = CDbl(editroompt.Text)
                            blockObject(i).cub.hUnit = editroomptUnit.SelectedIndex
                        End If
                    End If
                    If blockObject(i).type = [CType].cub Then
                        hx = returntofeetindex(blockObject(i).cub.height, blockObject(i).cub.hUnit)
                        If hx > hbl_y_max Then
                            blockObject(i).cub.Ydist = -CDbl(editroompt.Text)
                            blockObject(i).cub.yunit = editroomptUnit.SelectedIndex
                            blockObject(i).cub.height = CDbl(editroompt.Text)
                            blockObject(i).cub.hUnit = editroomptUnit.SelectedIndex
                        End If
                    End If
                End If

            End If
        Next i

        ' ------------------------- Baffle ----------------
        For i = 0 To arlBaffleObject.Count - 1
            ' Baffles are held in arlBaffleObject, whose Count bounds this loop. Only flagged
            ' entries are tested.
            If arlBaffleObject(i).flag Then
                Dim tmpL, tmpW, tmpH As Double
                Dim tmpLunit, tmpWunit, tmpHunit As String
                Dim ex, ez, ey, rlen, rwid, bz As Double
                tmpL = objRoom.RoomLength
                tmpW = objRoom.RoomWidth
                tmpH = objRoom.RoomHeight
                tmpLunit = objRoom.RoomLUnit
                tmpWunit = objRoom.RoomWUnit
                tmpHunit = objRoom.RoomHUnit
                ' The baffle extent is its end point Ex, Ez and Ey; no length or width is added.
                ex = returntofeetindex(CDbl(arlBaffleObject(i).Ex), arlBaffleObject(i).ExUnit)
                ' Ex and Ez go through CDbl before conversion; if they hold text that is not a
                ' number, this throws.
                ez = returntofeetindex(CDbl(arlBaffleObject(i).Ez), arlBaffleObject(i).EzUnit)
                ' A ceiling baffle (loc 2) is pulled down to the new room height before the fit
                ' check. Its height test below therefore cannot reject it while the plenum height
                ' is not negative.
                If arlBaffleObject(i).loc = 2 Then 'ceiling
                    ' Only a ceiling baffle whose Ey is above the new room height is moved. A
                    ' lower one keeps its Ey.
                    If returntofeetindex(CDbl(arlBaffleObject(i).Ey), arlBaffleObject(i).EyUnit) > returntofeetindex(CDbl(editroomHgh.Text), editroomHghUnit.SelectedIndex) Then
                        ' The clamped Ey is written back into the baffle in its own EyUnit, so the
                        ' change stays on the baffle. For example, Ey 12 in a room now 10 high
                        ' becomes 10.
                        arlBaffleObject(i).Ey = returnUsingUnit(returntofeetindex(CDbl(editroomHgh.Text), editroomHghUnit.SelectedIndex), arlBaffleObject(i).EyUnit)
                    End If
                End If
                ' ey is read after the clamp, so the height test sees the new value.
                ey = returntofeetindex(CDbl(arlBaffleObject(i).Ey), arlBaffleObject(i).EyUnit)
                rlen = returntofeetindex(CDbl(editroomlen.Text), editroomlenUnit.SelectedIndex)
                rwid = returntofeetindex(CDbl(editroomWid.Text), editroomWidUnit.SelectedIndex)
                ' When celReturn is checked, the baffle height limit includes the return plenum.
                If celReturn.Checked = False Then
                    ' Without celReturn the limit is the room height. For example, a floor baffle
                    ' with Ey 10.5 in a room 10 high fails.
                    bz = returntofeetindex(CDbl(editroomHgh.Text), editroomHghUnit.SelectedIndex)
                Else
                    ' With celReturn the limit includes the plenum. For example, room 10 with
                    ' plenum 2 allows Ey up to 12.
                    bz = returntofeetindex(CDbl(editroomHgh.Text), editroomHghUnit.SelectedIndex) + returntofeetindex(CDbl(returnPlenht.Text), returnPlenhtunit.SelectedIndex)
                End If

                ' The order is again x, then z against the width, then the top.
                If Math.Round(ex, 3) - Math.Round(rlen, 3) > 0.01 Then
                    MsgBox("BAFFLE will go outside Room, which is not allowed", MsgBoxStyle.Information)
                    editroomlen.Text = tmpL
                    editroomlenUnit.SelectedItem = tmpLunit
                    editroomWid.Text = tmpW
                    editroomWidUnit.SelectedItem = tmpWunit
                    editroomHgh.Text = tmpH
                    editroomHghUnit.SelectedItem = tmpHunit
                    ' A rejection here comes after the block pass and the baffle clamps have
                    ' already changed objects in place. The restore covers only the room boxes and
                    ' does not undo those changes.
                    Return
                ElseIf Math.Round(ez, 3) - Math.Round(rwid, 3) > 0.01 Then
                    MsgBox("BAFFLE will go outside Room, which is not allowed", MsgBoxStyle.Information)
                    editroomlen.Text = tmpL
                    editroomlenUnit.SelectedItem = tmpLunit
                    editroomWid.Text = tmpW
                    editroomWidUnit.SelectedItem = tmpWunit
                    editroomHgh.Text = tmpH
                    editroomHghUnit.SelectedItem = tmpHunit
                    Return
                ElseIf Math.Round(ey, 3) - Math.Round(bz, 3) > 0.01 Then
                    MsgBox("BAFFLE will go outside Room, which is not allowed", MsgBoxStyle.Information)
                    editroomlen.Text = tmpL
                    editroomlenUnit.SelectedItem = tmpLunit
                    editroomWid.Text = tmpW
                    editroomWidUnit.SelectedItem = tmpWunit
                    editroomHgh.Text = tmpH
                    editroomHghUnit.SelectedItem = tmpHunit
                    Return
                End If
            End If
        Next i
        ' All checks have passed at this point: redraw, select the room, and show only the room
        ' edit tabs.
        updateGraphics()
        ' The room graphic becomes the selection, so the surface and the room tabs show the same
        ' object.
        DesignSurface1.SelectedObject = roomGraphicobject
        ' Only the room editing tab stays visible; every other edit tab listed here is hidden.
        editRoomTabControl.Visible = True
        editCrackTabControl.Visible = False
        editTileTabControl.Visible = False
        editRackTabControl.Visible = False
        editbaffleTabControl.Visible = False
        editblockTabControl.Visible = False
        editCableTabcontrol.Visible = False
        ' The sub-object list is rebuilt with a single entry, the room name, so index 0 below
        ' selects it.
        editsubobjInput.Items.Clear()
        editsubobjInput.Items.Add(objRoom.RoomName)
        Dim tmpobj As GraphicObjects.GraphicObject
        ' tmpobj keeps the selection, which is roomGraphicobject as set just above.
        tmpobj = DesignSurface1.SelectedObject
        ' SelectedObject is cleared while the list indices are set and restored afterwards, so any
        ' change handlers fired by these assignments see nothing selected.
        DesignSurface1.SelectedObject = Nothing
        editsubobjInput.SelectedIndex = 0
        ' editobjTypeInput is also set to its first entry while nothing is selected.
        editobjTypeInput.SelectedIndex = 0
        DesignSurface1.SelectedObject = tmpobj
        ' editroomupdate runs last, after the room has been selected again.
        Call editroomupdate()
    End Sub
#End Region


End Class
