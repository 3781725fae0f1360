' Keeps the room layout consistent in a cooling-design form. The floor-type and return-type checks
' refuse a switch while objects that depend on the old setting are still present. checkTheRack
' rejects racks whose type or flow direction does not suit a position at the room height or at a
' room edge. The XDV routines compare a cooling unit's plan rectangle with those of blocks, CRACs,
' racks and other units, using two ycheckIntersect calls per pair (one per axis), after converting
' sizes to feet with returntofeetindex. The unit being edited is SupCoolobject(SupCool_id);
' findtheObject snaps it onto the object it overlaps, applies the position through
' recentsupcoolupdate and then refreshes it with editSupCoolUpdate, and uses the class field nft
' as a one-shot warning switch.
Imports Welvoro.CoolSim
Imports System.Math
Imports Welvoro.CoolSim.Core
Imports Welvoro.Comm.Graphics
Imports Welvoro.Comm.Gui
Imports Welvoro.RSFLib
Imports System.ComponentModel
Imports System.Linq
'------------------------------------------------------
Partial Public Class MainWindow
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    ''' <summary>
    ''' Unit selector paired with editXDVStartY; findtheObject sets it to index 0 when it resets a
    ''' stacked XDV's start height to 6.
    ''' </summary>
    Friend WithEvents editXDVStartYunit As System.Windows.Forms.ComboBox

#End Region

    'Class level variables to keep track of stuff
    Dim nft As Integer
    ''' <summary>
    ''' Gates CheckRaisedForGrill: the grill scan runs only while this is False.
    ''' </summary>
    Dim firsttime As Boolean

    ''' <summary>
    ''' Takes the open area as a percentage and returns a loss coefficient. For open = 50 the
    ''' fraction is 0.5, the bracket 0.707·0.5^0.375 + 0.5 ≈ 1.045, squared ≈ 1.092, divided by 0.25
    ''' ≈ 4.37, then scaled by 12·3.2808/3 ≈ 13.12 to give about 57.3. At 100 the result is 0, at 0
    ''' the Double division gives positive infinity, and above 100 Math.Pow of the negative 1 - open
    ''' yields NaN.
    ''' </summary>
    Public Function returnPorousCoeff(ByVal open As Double) As Double
        ' The caller passes a percentage; the formula below works on the fraction.
        open /= 100
        Dim K As Double
        K = Math.Pow(0.707 * Math.Pow(1 - open, 0.375) + 1 - open, 2) / Math.Pow(open, 2)
        K = K * 12 * 3.2808 / 3
        Return K
    End Function

    ''' <summary>
    ''' Returns 1 and reverts the layout choice when non-raised floor is selected while the room
    ''' still holds cables, tiles or downflow CRACs, and 0 otherwise, including whenever
    ''' nonRaisedFloor is not checked. Only the first blocking object is reported, so one message
    ''' appears per attempt.
    ''' </summary>
    Public Function ValidityCheckForNonRaise() As Integer
        Dim i, flag, j As Integer
        flag = 0
        j = 0
        If nonRaisedFloor.Checked Then
            ' Scans indices 0 through cable_count inclusive. An entry counts as present when its
            ' name is non-empty; VB compares a Nothing string as equal to "", so an unset name is
            ' passed over.
            For j = 0 To cable_count
                If cableObject(j).name <> "" Or cableObject(j).name <> Nothing Then
                    MsgBox("To change room layout from Raised floor to Nonraised floor, first remove all Cable objects from room ", MsgBoxStyle.Exclamation, "CoolSim")
                    ' Checking raisedFloor again puts the layout selection back, so the form does
                    ' not show a floor type the remaining objects contradict.
                    raisedFloor.Checked = True
                    flag = 1
                    ' Leaves at once, so the tile and CRAC lists are not checked after a cable has
                    ' blocked the change.
                    GoTo line
                End If
            Next
            ' Tiles follow the same rule over 0 through tile_count inclusive.
            For j = 0 To tile_count
                If tileobject(j).name <> "" Or tileobject(j).name <> Nothing Then
                    MsgBox("To change room layout from Raised floor to Nonraised floor, first remove all Tile objects from room ", MsgBoxStyle.Exclamation, "CoolSim")
                    raisedFloor.Checked = True
                    flag = 1
                    GoTo line
                End If
            Next
            ' CRACs are scanned over the whole crackObject collection (0 to Count - 1). Only named
            ' units with FlowType 0 block the change, and the message calls these downflow units.
            For i = 0 To crackObject.Count - 1
                If crackObject(i).name <> "" And crackObject(i).FlowType = 0 Then
                    MsgBox("To change room layout from Raised floor to Nonraised floor, first remove all Downflow CRAC objects from room ", MsgBoxStyle.Exclamation, "CoolSim")
                    raisedFloor.Checked = True
                    flag = 1
                    GoTo line
                End If
            Next
        End If
' Common exit: flag is still 0 unless a blocking object was found.
line:
        Return flag
    End Function


    ''' <summary>
    ''' Mirror of the non-raised check for the opposite switch. When raised floor is chosen while a
    ''' named CRAC with FlowType 2 exists (the message calls these topflow), it warns, re-checks
    ''' nonRaisedFloor and returns 1; otherwise it returns 0.
    ''' </summary>
    Public Function ValidityCheckForTFCrack() As Integer
        Dim i, flag As Integer
        flag = 0
        If raisedFloor.Checked Then
            For i = 0 To crackObject.Count - 1
                If crackObject(i).name <> "" And crackObject(i).FlowType = 2 Then
                    MsgBox("To change room layout from NonRaised floor to Raised floor, first remove all Topflow CRAC objects from room ", MsgBoxStyle.Exclamation, "CoolSim")
                    nonRaisedFloor.Checked = True
                    flag = 1
                    GoTo line
                End If
            Next
        End If
line:
        Return flag
    End Function
    ''' <summary>
    ''' Returns 1 when room return is chosen after the first pass (firsttime False) while any grill
    ''' entry from 0 to gril_count has a non-empty name. Unlike the floor checks it leaves
    ''' roomReturn as it is, so any reverting is left to the caller.
    ''' </summary>
    Public Function CheckRaisedForGrill() As Integer
        Dim j, flag As Integer
        flag = 0
        If roomReturn.Checked = True And firsttime = False Then
            For j = 0 To gril_count
                If grilobject(j).name <> "" Or grilobject(j).name <> Nothing Then
                    MsgBox("To change room layout from Cel Return to Room Return, first remove all Grill objects from room ", MsgBoxStyle.Exclamation, "CoolSim")
                    flag = 1
                    GoTo line
                End If
            Next
        End If
line:
        Return flag
    End Function


    ''' <summary>
    ''' Walks racks 0 through rack_count, skipping any whose flag is False. At the first rack that
    ''' breaks a rule it names the rack in a message and returns False; it returns True when every
    ''' rack passes. A difference under 0.001 ft counts as touching.
    ''' </summary>
    Public Function checkTheRack() As Boolean
        Dim i As Integer
        For i = 0 To rack_count
            If rackObject(i).flag Then
                ' A rack whose height in feet equals the room height may not be type 1 or 2. For
                ' example, a 9 ft type 2 rack in a 9 ft room fails here.
                If Abs(returntofeetindex(rackObject(i).height, rackObject(i).hunit) - returnToFeet(objRoom.RoomHeight, objRoom.RoomHUnit)) < 0.001 Then
                    If rackObject(i).type = 1 Or rackObject(i).type = 2 Then
                        MsgBox("""" & (rackObject(i).name) & """" & " has not a valid flow direction.", MsgBoxStyle.Critical, "CoolSim")
                        Return False
                    End If
                End If
                'check the align 1

                If returntofeetindex(rackObject(i).xPos, rackObject(i).xunit) < 0.001 And rackObject(i).rackAlign = 1 Then
                    ' At the X = 0 edge with rackAlign 1, only a type 1 rack can pass, and only if
                    ' flowDir is not 0; every other type fails outright. For example, xPos 0, type
                    ' 1 and flowDir 0 returns False.
                    If rackObject(i).type = 1 Then
                        If rackObject(i).flowDir = 0 Then
                            MsgBox("""" & (rackObject(i).name) & """" & " has not a valid flow direction.", MsgBoxStyle.Critical, "CoolSim")
                            Return False
                        End If
                    Else
                        MsgBox("""" & (rackObject(i).name) & """" & " has not a valid flow direction.", MsgBoxStyle.Critical, "CoolSim")
                        Return False
                    End If
                End If
                ' Far X edge: xPos + length in feet lies within 0.001 of objRoom.RoomLength, which
                ' is used as stored. Here a type 1 rack fails with flowDir 1, the mirror of the
                ' near-edge rule.
                If (Abs(returntofeetindex(rackObject(i).xPos, rackObject(i).xunit) + returntofeetindex(rackObject(i).length, rackObject(i).lunit) - objRoom.RoomLength)) < 0.001 And rackObject(i).rackAlign = 1 Then
                    If rackObject(i).type = 1 Then
                        If rackObject(i).flowDir = 1 Then
                            MsgBox("""" & (rackObject(i).name) & """" & " has not a valid flow direction.", MsgBoxStyle.Critical, "CoolSim")
                            Return False
                        End If
                    Else
                        MsgBox("""" & (rackObject(i).name) & """" & " has not a valid flow direction.", MsgBoxStyle.Critical, "CoolSim")
                        Return False

                    End If
                End If
                'check the align 0


                If returntofeetindex(rackObject(i).zPos, rackObject(i).zunit) < 0.001 And rackObject(i).rackAlign = 0 Then
                    ' The same pair of edge rules applies to rackAlign 0 along Z, using zPos and
                    ' width against 0 and objRoom.RoomWidth. At zPos 0 a type 1 rack fails with
                    ' flowDir 0.
                    If rackObject(i).type = 1 Then
                        If rackObject(i).flowDir = 0 Then
                            MsgBox("""" & (rackObject(i).name) & """" & " has not a valid flow direction.", MsgBoxStyle.Critical, "CoolSim")
                            Return False
                        End If
                    Else
                        MsgBox("""" & (rackObject(i).name) & """" & " has not a valid flow direction.", MsgBoxStyle.Critical, "CoolSim")
                        Return False
                    End If
                End If
                ' At the far Z edge a type 1 rack fails with flowDir 1, and any other type fails.
                If (Abs(returntofeetindex(rackObject(i).zPos, rackObject(i).zunit) + returntofeetindex(rackObject(i).width, rackObject(i).wunit) - objRoom.RoomWidth) < 0.001) And rackObject(i).rackAlign = 0 Then
                    If rackObject(i).type = 1 Then
                        If rackObject(i).flowDir = 1 Then
                            MsgBox("""" & (rackObject(i).name) & """" & " has not a valid flow direction.", MsgBoxStyle.Critical, "CoolSim")
                            Return False
                        End If
                    Else
                        MsgBox("""" & (rackObject(i).name) & """" & " has not a valid flow direction.", MsgBoxStyle.Critical, "CoolSim")
                        Return False

                    End If
                End If
            End If
        Next
        ' Reached only when no flagged rack broke a rule.
        Return True
    End Function

    ''' <summary>
    ''' Builds the selected unit's XDO plan rectangle in feet and tests it against CRACs, racks, the
    ''' XDV rectangles of the other units, and cube blocks, in that order. An object matches only
    ''' when both the X and the Z intervals intersect. Each loop stops at its first match.
    ''' </summary>
    Public Function findTheObjectForXDO()
        Dim i As Integer
        Dim x11, y11 As Double
        Dim x22, y22 As Double
        Dim x33, y33 As Double
        Dim x44, y44 As Double
        ' Corner of the XDO rectangle, taken from XDO.sx and XDO.sz and converted to feet with
        ' their own unit indices.
        x11 = returntofeetindex(SupCoolobject(SupCool_id).XDO.sx, SupCoolobject(SupCool_id).XDO.sxunit)
        y11 = returntofeetindex(SupCoolobject(SupCool_id).XDO.sz, SupCoolobject(SupCool_id).XDO.szunit)

        ' align 0 lays num modules along X at 2 ft each, with a 6 ft depth in Z; any other align
        ' swaps the axes. For example, sx 10, sz 4, num 3 and align 0 give X 10–16 and Z 4–10.
        If SupCoolobject(SupCool_id).align = 0 Then
            x22 = x11 + 2 * SupCoolobject(SupCool_id).num
            y22 = y11 + 6
        Else
            x22 = x11 + 6
            y22 = y11 + 2 * SupCoolobject(SupCool_id).num
        End If
        For i = 0 To crack_count - 1
            If crackObject(i).flag Then
                x33 = returntofeetindex(crackObject(i).XPos, crackObject(i).Xunit)
                y33 = returntofeetindex(crackObject(i).YPos, crackObject(i).Yunit)
                ' CRAC Len and Wid are divided by convertGraphLength and converted with unit index
                ' 0, while the other object types use their stored unit indices.
                x44 = x33 + returntofeetindex(crackObject(i).Len / convertGraphLength, 0)
                y44 = y33 + returntofeetindex(crackObject(i).Wid / convertGraphLength, 0)
                If ycheckIntersect(x11, x22, x33, x44) And ycheckIntersect(y11, y22, y33, y44) Then
                    Dim objtype As String = "CRAC"
                    Dim objName As String = crackObject(i).name
                    Exit For
                End If
            End If
        Next
        For i = 0 To rack_count - 1
            If rackObject(i).flag Then
                x33 = returntofeetindex(rackObject(i).xPos, rackObject(i).xunit)
                y33 = returntofeetindex(rackObject(i).zPos, rackObject(i).zunit)
                If rackObject(i).rackAlign = 0 Then
                    ' A rack row extends by length × num along X when rackAlign is 0, and by width
                    ' × num along Z otherwise. For example, length 2 ft with num 5 gives 10 ft.
                    x44 = x33 + returntofeetindex(rackObject(i).length, rackObject(i).lunit) * rackObject(i).num
                    y44 = y33 + returntofeetindex(rackObject(i).width, rackObject(i).wunit)
                Else
                    x44 = x33 + returntofeetindex(rackObject(i).length, rackObject(i).lunit)
                    y44 = y33 + returntofeetindex(rackObject(i).width, rackObject(i).wunit) * rackObject(i).num
                End If
                If ycheckIntersect(x11, x22, x33, x44) And ycheckIntersect(y11, y22, y33, y44) Then
                    Dim objtype As String = "Rack"
                    Dim objName As String = rackObject(i).name
                    Exit For
                End If
            End If
        Next
        ' Skipping i = SupCool_id keeps the unit from matching itself. The other units' XDV
        ' rectangles are 3.25 ft deep rather than 6.
        For i = 0 To SupCool_count - 1
            If Not i = SupCool_id Then
                If SupCoolobject(i).flag Then
                    x33 = returntofeetindex(SupCoolobject(i).XDV.sx, SupCoolobject(i).XDV.sxunit)
                    y33 = returntofeetindex(SupCoolobject(i).XDV.sz, SupCoolobject(i).XDV.szunit)
                    If SupCoolobject(i).align = 0 Then
                        x44 = x33 + 2 * SupCoolobject(i).num
                        y44 = y33 + 3.25
                    Else
                        x44 = x33 + 3.25
                        y44 = y33 + 2 * SupCoolobject(i).num
                    End If
                    If ycheckIntersect(x11, x22, x33, x44) And ycheckIntersect(y11, y22, y33, y44) Then
                        Dim objtype As String = "supcool"
                        Dim objName As String = SupCoolobject(i).name
                        Exit For
                    End If
                End If
            End If
        Next
        For i = 0 To block_count - 1
            If blockObject(i).flag Then
                ' Only cube-type blocks are tested, using the Xdist/Zdist corner and the
                ' length/width of the block.
                If blockObject(i).type = [CType].cub Then
                    x33 = returntofeetindex(blockObject(i).cub.Xdist, blockObject(i).cub.xUnit)
                    y33 = returntofeetindex(blockObject(i).cub.Zdist, blockObject(i).cub.zUnit)
                    x44 = x33 + returntofeetindex(blockObject(i).cub.length, blockObject(i).cub.lUnit)
                    y44 = y33 + returntofeetindex(blockObject(i).cub.width, blockObject(i).cub.wUnit)
                    If ycheckIntersect(x11, x22, x33, x44) And ycheckIntersect(y11, y22, y33, y44) Then
                        Dim objtype As String = "Block"
                        Dim objName As String = blockObject(i).name
                        Exit For
                    End If
                End If
            End If
        Next

    End Function

    ''' <summary>
    ''' Returns True, after a message, as soon as a flagged unit of make XDV overlaps a type 1 or 2
    ''' rack in plan and the unit's base height sy equals the rack height within 0.001 ft. With no
    ''' such pair the function reaches End Function and returns the Boolean default, False.
    ''' </summary>
    Public Function finalCehck() As Boolean
        Dim i, j As Integer
        Dim x11, y11, x22, y22, x33, y33, z11, z22 As Double
        Dim z33, z44 As Double
        j = 0
        For i = 0 To SupCool_count - 1
            If SupCoolobject(i).flag Then
                If SupCoolobject(i).make = SupCoolList.XDV Then
                    ' z11 and z22 hold the unit's X and Z corner and z44 its base height. x11 and
                    ' y11 become the far corners, at 2 ft per module by 3.25 ft.
                    z11 = returntofeetindex(SupCoolobject(i).XDV.sx, SupCoolobject(i).XDV.sxunit)
                    z22 = returntofeetindex(SupCoolobject(i).XDV.sz, SupCoolobject(i).XDV.szunit)
                    z44 = returntofeetindex(SupCoolobject(i).XDV.sy, SupCoolobject(i).XDV.syunit)
                    If SupCoolobject(i).align = 0 Then
                        x11 = z11 + 2 * SupCoolobject(i).num
                        y11 = z22 + 3.25
                    Else
                        x11 = z11 + 3.25
                        y11 = z22 + 2 * SupCoolobject(i).num
                    End If
                    For j = 0 To rack_count - 1
                        If rackObject(j).flag Then
                            If rackObject(j).type = 1 Or rackObject(j).type = 2 Then
                                x22 = returntofeetindex(rackObject(j).xPos, rackObject(j).xunit)
                                y22 = returntofeetindex(rackObject(j).zPos, rackObject(j).zunit)
                                If rackObject(j).rackAlign = 0 Then
                                    x33 = x22 + returntofeetindex(rackObject(j).length, rackObject(j).lunit) * rackObject(j).num
                                    y33 = y22 + returntofeetindex(rackObject(j).width, rackObject(j).wunit)
                                Else
                                    x33 = x22 + returntofeetindex(rackObject(j).length, rackObject(j).lunit)
                                    y33 = y22 + returntofeetindex(rackObject(j).width, rackObject(j).wunit) * rackObject(j).num
                                End If
                                z33 = returntofeetindex(rackObject(j).height, rackObject(j).hunit)
                                ' Worked case: an XDV spanning X 10–16 and Z 4–7.25 with sy 7 ft,
                                ' and a rack at xPos 12, zPos 5 with length 2, width 4 and num 1,
                                ' which spans X 12–14 and Z 5–9 and is 7 ft tall. Both axes
                                ' overlap and the heights match, so the result is True.
                                If ycheckIntersect(z11, x11, x22, x33) And ycheckIntersect(z22, y11, y22, y33) And Math.Abs(z44 - z33) < 0.001 Then
                                    MsgBox("XDV unit can not be placed on top of Racks of type F-T or F-R-T.", MsgBoxStyle.Information, "CoolSim")
                                    Return True
                                End If
                            End If
                        End If
                    Next


                End If

            End If
        Next
    End Function
    ''' <summary>
    ''' Moves the selected XDV onto whatever its plan rectangle overlaps. It finds at most one match
    ''' of each kind, then dispatches on obj1type: it recomputes the unit's drawn position from the
    ''' matched object's drawn edges, snaps that position to the grid, and sets the unit's base
    ''' height from the object's top. With no overlap it only snaps the current position and clears
    ''' a stacked setting.
    ''' </summary>
    Public Function findtheObject()
        Dim i As Integer
        Dim x11, y11, x22, y22, x33, y33, x44, y44 As Double
        Dim obj1type, obj1name As String
        Dim supcoolX, supcoolY As Double
        ' Rectangle of the unit being edited, from its XDV start point: 2 ft per module by 3.25
        ' ft, with the axes chosen by align.
        x11 = returntofeetindex(SupCoolobject(SupCool_id).XDV.sx, SupCoolobject(SupCool_id).XDV.sxunit)
        y11 = returntofeetindex(SupCoolobject(SupCool_id).XDV.sz, SupCoolobject(SupCool_id).XDV.szunit)

        If SupCoolobject(SupCool_id).align = 0 Then
            x22 = x11 + 2 * SupCoolobject(SupCool_id).num
            y22 = y11 + 3.25
        Else
            x22 = x11 + 3.25
            y22 = y11 + 2 * SupCoolobject(SupCool_id).num
        End If
        ' Blocks, CRACs, then racks, then other XDVs are searched in that order. Each loop stops at
        ' its first hit, but a later list overwrites obj1type, so an XDV match wins over a rack, a
        ' rack over a CRAC and a CRAC over a block.
        For i = 0 To block_count - 1
            If blockObject(i).flag Then
                If blockObject(i).type = [CType].cub Then
                    x33 = returntofeetindex(blockObject(i).cub.Xdist, blockObject(i).cub.xUnit)
                    y33 = returntofeetindex(blockObject(i).cub.Zdist, blockObject(i).cub.zUnit)
                    x44 = x33 + returntofeetindex(blockObject(i).cub.length, blockObject(i).cub.lUnit)
                    y44 = y33 + returntofeetindex(blockObject(i).cub.width, blockObject(i).cub.wUnit)
                    If ycheckIntersect(x11, x22, x33, x44) And ycheckIntersect(y11, y22, y33, y44) Then
                        obj1type = "Block"
                        obj1name = blockObject(i).name
                        Exit For
                    End If
                End If
            End If
        Next
        For i = 0 To crack_count - 1
            If crackObject(i).flag Then
                x33 = returntofeetindex(crackObject(i).XPos, crackObject(i).Xunit)
                y33 = returntofeetindex(crackObject(i).YPos, crackObject(i).Yunit)
                x44 = x33 + returntofeetindex(crackObject(i).Len / convertGraphLength, 0)
                y44 = y33 + returntofeetindex(crackObject(i).Wid / convertGraphLength, 0)
                If ycheckIntersect(x11, x22, x33, x44) And ycheckIntersect(y11, y22, y33, y44) Then
                    obj1type = "CRAC"
                    obj1name = crackObject(i).name
                    Exit For
                End If
            End If
        Next
        ' Racks use the same row extent as elsewhere, length × num or width × num depending on
        ' rackAlign.
        For i = 0 To rack_count - 1
            If rackObject(i).flag Then
                x33 = returntofeetindex(rackObject(i).xPos, rackObject(i).xunit)
                y33 = returntofeetindex(rackObject(i).zPos, rackObject(i).zunit)
                If rackObject(i).rackAlign = 0 Then
                    x44 = x33 + returntofeetindex(rackObject(i).length, rackObject(i).lunit) * rackObject(i).num
                    y44 = y33 + returntofeetindex(rackObject(i).width, rackObject(i).wunit)
                Else
                    x44 = x33 + returntofeetindex(rackObject(i).length, rackObject(i).lunit)
                    y44 = y33 + returntofeetindex(rackObject(i).width, rackObject(i).wunit) * rackObject(i).num
                End If
                If ycheckIntersect(x11, x22, x33, x44) And ycheckIntersect(y11, y22, y33, y44) Then
                    ' While nft is -1, landing on a type 1 or 2 rack shows a warning, sets nft to
                    ' 0 and leaves without moving anything. Once nft is 0, the same overlap falls
                    ' through and the unit is snapped onto the rack, so the warning appears once
                    ' each time nft is set to -1.
                    If nft = -1 And (rackObject(i).type = 1 Or rackObject(i).type = 2) Then
                        MsgBox("XDV unit can not be placed on top of Racks of type F-T or F-R-T. Please move the XDV away from top of this Rack.", MsgBoxStyle.Information, "CoolSim")
                        nft = 0
                        GoTo line
                    End If

                    obj1type = "Rack"
                    obj1name = rackObject(i).name
                    Exit For
                End If
            End If
        Next
        ' The unit itself is skipped here as well, so only other units count as stacking targets.
        For i = 0 To SupCool_count - 1
            If Not i = SupCool_id Then
                If SupCoolobject(i).flag Then
                    x33 = returntofeetindex(SupCoolobject(i).XDV.sx, SupCoolobject(i).XDV.sxunit)
                    y33 = returntofeetindex(SupCoolobject(i).XDV.sz, SupCoolobject(i).XDV.szunit)
                    If SupCoolobject(i).align = 0 Then
                        x44 = x33 + 2 * SupCoolobject(i).num
                        y44 = y33 + 3.25
                    Else
                        x44 = x33 + 3.25
                        y44 = y33 + 2 * SupCoolobject(i).num
                    End If
                    If ycheckIntersect(x11, x22, x33, x44) And ycheckIntersect(y11, y22, y33, y44) Then
                        obj1type = "supcool"
                        obj1name = SupCoolobject(i).name
                        Exit For
                    End If
                End If
            End If
        Next
        ' obj1type and obj1name start as Nothing and stay Nothing when nothing overlaps; because
        ' VB compares a Nothing string as equal to "", the obj1type = "" branch handles that case.
        ' Each branch looks the object up again by name, so the first flagged object with a
        ' matching name is used.
        If obj1type = "CRAC" Then
            For i = 0 To crack_count - 1
                If crackObject(i).flag Then
                    If crackObject(i).name = obj1name Then
                        x33 = returntofeetindex(crackObject(i).XPos, crackObject(i).Xunit)
                        y33 = returntofeetindex(crackObject(i).YPos, crackObject(i).Yunit)
                        x44 = x33 + returntofeetindex(crackObject(i).Len / convertGraphLength, crackObject(i).lenUnit)
                        y44 = y33 + returntofeetindex(crackObject(i).Wid / convertGraphLength, crackObject(i).widUnit)
                        ' For a CRAC the unit keeps its own align and flowdir. flowdir 0 sets the
                        ' depth coordinate to the CRAC's drawn position plus its drawn size, less
                        ' 2.25 ft. flowdir 1 sets it 1 ft before the drawn position. The
                        ' coordinate along the row keeps the current selection's value.
                        If SupCoolobject(SupCool_id).align = 0 Then
                            If SupCoolobject(SupCool_id).flowdir = 0 Then
                                supcoolX = DesignSurface1.SelectedObject.X
                                supcoolY = crackObject(i).crackGraphicObject.Y + crackObject(i).crackGraphicObject.Height - 2.25 * convertGraphLength
                            End If
                            If SupCoolobject(SupCool_id).flowdir = 1 Then
                                supcoolX = DesignSurface1.SelectedObject.X
                                supcoolY = crackObject(i).crackGraphicObject.Y - 1 * convertGraphLength
                            End If
                        Else
                            If SupCoolobject(SupCool_id).flowdir = 0 Then
                                supcoolX = crackObject(i).crackGraphicObject.X + crackObject(i).crackGraphicObject.Width - 2.25 * convertGraphLength
                                supcoolY = DesignSurface1.SelectedObject.Y
                            End If
                            If SupCoolobject(SupCool_id).flowdir = 1 Then
                                supcoolX = crackObject(i).crackGraphicObject.X - 1 * convertGraphLength
                                supcoolY = DesignSurface1.SelectedObject.Y
                            End If
                        End If
                        ' Converts the drawing coordinate to feet from the origin, snaps it, maps
                        ' it back, and then subtracts sdx (sdz for Y). For example, with Origin_x
                        ' 100 and convertGraphLength 10, X 153 becomes 5.3 ft before snapping, and
                        ' a snapped value s comes back as s·10 + 100 − sdx. X and Y pass different
                        ' second arguments, 0 and 2, to snapToGrid.
                        supcoolX = snapToGrid((supcoolX - Origin_x) / convertGraphLength, 0) * convertGraphLength + Origin_x - sdx
                        supcoolY = snapToGrid((supcoolY - Origin_y) / convertGraphLength, 2) * convertGraphLength + Origin_y - sdz

                        ' The position is applied first and the base height next;
                        ' editSupCoolUpdate runs only after both are set.
                        recentsupcoolupdate(supcoolX, supcoolY)
                        ' The base height becomes the CRAC height, converted to feet and then back
                        ' into the unit's own syunit, so the unit keeps its stored unit.
                        SupCoolobject(SupCool_id).XDV.sy = returnUsingUnit(returntofeetindex(crackObject(i).Hgh, crackObject(i).hghUnit), SupCoolobject(SupCool_id).XDV.syunit)
                        editSupCoolUpdate()
                        GoTo line
                    End If
                End If
            Next

        ElseIf obj1type = "Rack" Then

            ' For a rack, the unit takes over the rack's alignment. editSupAlign is set to match,
            ' and the flow-direction list is rebuilt with the axis labels (+Z/−Z for rackAlign 0,
            ' +X/−X otherwise) before an index is chosen.
            For i = 0 To rack_count - 1
                If rackObject(i).flag Then
                    If rackObject(i).name = obj1name Then
                        'code to check for the rack
                        x33 = returntofeetindex(rackObject(i).xPos, rackObject(i).xunit)
                        y33 = returntofeetindex(rackObject(i).zPos, rackObject(i).zunit)
                        If rackObject(i).rackAlign = 0 Then
                            x44 = x33 + returntofeetindex(rackObject(i).length, rackObject(i).lunit) * rackObject(i).num
                            y44 = y33 + returntofeetindex(rackObject(i).width, rackObject(i).wunit)
                        Else
                            x44 = x33 + returntofeetindex(rackObject(i).length, rackObject(i).lunit)
                            y44 = y33 + returntofeetindex(rackObject(i).width, rackObject(i).wunit) * rackObject(i).num
                        End If
                        If rackObject(i).rackAlign = 0 Then
                            editSupAlign.SelectedIndex = 0
                            editSupFlowDir.Items.Clear()
                            editSupFlowDir.Items.Add("+Z")
                            editSupFlowDir.Items.Add("-Z")
                            ' Rack flowDir 0 selects list index 1 and places the unit 1 ft before
                            ' the rack's drawn edge. flowDir 1 selects index 0 and places it at
                            ' the drawn far edge less 2.25 ft.
                            If rackObject(i).flowDir = 0 Then
                                editSupFlowDir.SelectedIndex = 1
                                supcoolX = DesignSurface1.SelectedObject.X
                                supcoolY = rackObject(i).rackGraphicobject.Y - 1 * convertGraphLength
                            End If
                            If rackObject(i).flowDir = 1 Then
                                editSupFlowDir.SelectedIndex = 0
                                supcoolX = DesignSurface1.SelectedObject.X
                                supcoolY = rackObject(i).rackGraphicobject.Y + rackObject(i).rackGraphicobject.Height - 2.25 * convertGraphLength
                            End If
                        Else
                            editSupAlign.SelectedIndex = 1
                            editSupFlowDir.Items.Clear()
                            editSupFlowDir.Items.Add("+X")
                            editSupFlowDir.Items.Add("-X")
                            If rackObject(i).flowDir = 0 Then
                                editSupFlowDir.SelectedIndex = 1
                                supcoolY = DesignSurface1.SelectedObject.Y
                                supcoolX = rackObject(i).rackGraphicobject.X - 1 * convertGraphLength
                            End If
                            If rackObject(i).flowDir = 1 Then
                                editSupFlowDir.SelectedIndex = 0
                                supcoolY = DesignSurface1.SelectedObject.Y
                                supcoolX = rackObject(i).rackGraphicobject.X + rackObject(i).rackGraphicobject.Width - 2.25 * convertGraphLength
                            End If
                        End If

                        supcoolX = snapToGrid((supcoolX - Origin_x) / convertGraphLength, 0) * convertGraphLength + Origin_x - sdx
                        supcoolY = snapToGrid((supcoolY - Origin_y) / convertGraphLength, 2) * convertGraphLength + Origin_y - sdz

                        recentsupcoolupdate(supcoolX, supcoolY)

                        ' The base height becomes the rack height, so the unit sits at the rack
                        ' top, expressed in its own syunit.
                        SupCoolobject(SupCool_id).XDV.sy = returnUsingUnit(returntofeetindex(rackObject(i).height, rackObject(i).hunit), SupCoolobject(SupCool_id).XDV.syunit)
                        editSupCoolUpdate()
                        GoTo line
                        'code to check for the rack ends
                    End If

                End If
            Next

        ElseIf (obj1type = "") Then
            'code for the check of block starts
            Dim selectedobject As PriroLio.GraphicObjects.GraphicObject
            ' The selection is stashed and cleared while the stacked settings are reset, then put
            ' back before the position update runs. Only a stacked unit gets the start height 6 in
            ' unit index 0, stacked turned off and the SteelBlue colour.
            selectedobject = DesignSurface1.SelectedObject
            supcoolX = DesignSurface1.SelectedObject.X
            supcoolY = DesignSurface1.SelectedObject.Y

            DesignSurface1.SelectedObject = Nothing
            If SupCoolobject(SupCool_id).XDV.stacked Then
                editXDVStartY.Text = 6
                editXDVStartYunit.SelectedIndex = 0
                editXDVStacked.Checked = False
                editSupColor.BackColor = Color.SteelBlue
            End If
            DesignSurface1.SelectedObject = selectedobject

            ' With no object to align to, the current position is only snapped to the grid; the
            ' base height is not touched in this branch.
            supcoolX = snapToGrid((supcoolX - Origin_x) / convertGraphLength, 0) * convertGraphLength + Origin_x - sdx
            supcoolY = snapToGrid((supcoolY - Origin_y) / convertGraphLength, 2) * convertGraphLength + Origin_y - sdz
            recentsupcoolupdate(supcoolX, supcoolY)
            editSupCoolUpdate()
            GoTo line
            'code for check for block ends
        ElseIf obj1type = "supcool" Then
            ' Against another unit, the edited unit copies that unit's align and keeps the same
            ' flow-direction index (flowdir 0 gives 0, 1 gives 1). It is offset 1 ft past or
            ' before the other unit's drawn edge on the depth axis.
            For i = 0 To SupCool_count - 1
                If Not i = SupCool_id Then
                    If SupCoolobject(i).flag Then
                        If SupCoolobject(i).name = obj1name Then
                            x33 = returntofeetindex(SupCoolobject(i).XDV.sx, SupCoolobject(i).XDV.sxunit)
                            y33 = returntofeetindex(SupCoolobject(i).XDV.sz, SupCoolobject(i).XDV.szunit)
                            If SupCoolobject(i).align = 0 Then
                                x44 = x33 + 2 * SupCoolobject(i).num
                                y44 = y33 + 3.25
                            Else
                                x44 = x33 + 3.25
                                y44 = y33 + 2 * SupCoolobject(i).num
                            End If
                            If SupCoolobject(i).align = 0 Then
                                editSupAlign.SelectedIndex = 0
                                editSupFlowDir.Items.Clear()
                                editSupFlowDir.Items.Add("+Z")
                                editSupFlowDir.Items.Add("-Z")
                                If SupCoolobject(i).flowdir = 0 Then

                                    editSupFlowDir.SelectedIndex = 0
                                    Dim j333 As Integer
                                    j333 = Math.Round((DesignSurface1.SelectedObject.X - SupCoolobject(i).SupCoolGraphicobject.X) / (2 * convertGraphLength))

                                    supcoolX = DesignSurface1.SelectedObject.X
                                    supcoolY = SupCoolobject(i).SupCoolGraphicobject.Y + 1 * convertGraphLength
                                End If
                                If SupCoolobject(i).flowdir = 1 Then
                                    editSupFlowDir.SelectedIndex = 1
                                    Dim j333 As Integer
                                    j333 = Math.Round((DesignSurface1.SelectedObject.X - SupCoolobject(i).SupCoolGraphicobject.X) / (2 * convertGraphLength))
                                    supcoolX = DesignSurface1.SelectedObject.X
                                    supcoolY = SupCoolobject(i).SupCoolGraphicobject.Y - 1 * convertGraphLength
                                End If
                            Else
                                editSupAlign.SelectedIndex = 1
                                editSupFlowDir.Items.Clear()
                                editSupFlowDir.Items.Add("+X")
                                editSupFlowDir.Items.Add("-X")
                                If SupCoolobject(i).flowdir = 0 Then
                                    editSupFlowDir.SelectedIndex = 0
                                    Dim j333 As Integer
                                    j333 = Math.Round((DesignSurface1.SelectedObject.Y - SupCoolobject(i).SupCoolGraphicobject.Y) / (2 * convertGraphLength))
                                    supcoolY = DesignSurface1.SelectedObject.Y
                                    supcoolX = SupCoolobject(i).SupCoolGraphicobject.X + 1 * convertGraphLength
                                End If
                                If SupCoolobject(i).flowdir = 1 Then
                                    editSupFlowDir.SelectedIndex = 1
                                    Dim j333 As Integer
                                    j333 = Math.Round((DesignSurface1.SelectedObject.Y - SupCoolobject(i).SupCoolGraphicobject.Y) / (2 * convertGraphLength))

                                    supcoolY = DesignSurface1.SelectedObject.Y
                                    supcoolX = SupCoolobject(i).SupCoolGraphicobject.X - 1 * convertGraphLength
                                End If
                            End If
                            supcoolX = snapToGrid((supcoolX - Origin_x) / convertGraphLength, 0) * convertGraphLength + Origin_x - sdx
                            supcoolY = snapToGrid((supcoolY - Origin_y) / convertGraphLength, 2) * convertGraphLength + Origin_y - sdz

                            Dim selectedobject As PriroLio.GraphicObjects.GraphicObject
                            selectedobject = DesignSurface1.SelectedObject

                            DesignSurface1.SelectedObject = Nothing
                            ' The selection is again cleared around the control edits. A unit not
                            ' marked stacked has the stacked box cleared and its colour set to
                            ' SteelBlue.
                            If Not SupCoolobject(SupCool_id).XDV.stacked Then
                                editXDVStacked.Checked = False
                                editSupColor.BackColor = Color.SteelBlue
                            Else

                            End If

                            DesignSurface1.SelectedObject = selectedobject

                            recentsupcoolupdate(supcoolX, supcoolY)
                            ' Stacking: the base height becomes the other unit's sy in feet plus
                            ' 1.16 ft, converted into this unit's syunit. For example, a unit
                            ' below at 6 ft gives 7.16 ft.
                            SupCoolobject(SupCool_id).XDV.sy = returnUsingUnit(returntofeetindex(SupCoolobject(i).XDV.sy, SupCoolobject(i).XDV.syunit) + 1.16, SupCoolobject(SupCool_id).XDV.syunit)
                            editSupCoolUpdate()
                            GoTo line
                        End If
                    End If
                End If
            Next
            'code for block
        ElseIf obj1type = "Block" Then
            ' Only blocks with loc 0 and cube type are handled; any other matched block falls
            ' through to the exit with nothing changed.
            For i = 0 To block_count - 1
                If blockObject(i).flag Then
                    If blockObject(i).name = obj1name Then
                        If blockObject(i).loc = 0 Then
                            If blockObject(i).type = [CType].cub Then
                                x33 = returntofeetindex(blockObject(i).cub.Xdist, blockObject(i).cub.xUnit)
                                y33 = returntofeetindex(blockObject(i).cub.Zdist, blockObject(i).cub.zUnit)
                                x44 = x33 + returntofeetindex(blockObject(i).cub.length, blockObject(i).cub.lUnit)
                                y44 = y33 + returntofeetindex(blockObject(i).cub.width, blockObject(i).cub.wUnit)
                                ' Placement follows the unit's own align and flowdir, exactly as
                                ' in the CRAC branch, measured from the block's drawn rectangle.
                                If SupCoolobject(SupCool_id).align = 0 Then
                                    If SupCoolobject(SupCool_id).flowdir = 0 Then
                                        supcoolX = DesignSurface1.SelectedObject.X
                                        supcoolY = blockObject(i).blockgraphicobject.Y + blockObject(i).blockgraphicobject.Height - 2.25 * convertGraphLength
                                    End If
                                    If SupCoolobject(SupCool_id).flowdir = 1 Then
                                        supcoolX = DesignSurface1.SelectedObject.X
                                        supcoolY = blockObject(i).blockgraphicobject.Y - 1 * convertGraphLength
                                    End If
                                Else
                                    If SupCoolobject(SupCool_id).flowdir = 0 Then
                                        supcoolX = blockObject(i).blockgraphicobject.X + blockObject(i).blockgraphicobject.Width - 2.25 * convertGraphLength
                                        supcoolY = DesignSurface1.SelectedObject.Y
                                    End If
                                    If SupCoolobject(SupCool_id).flowdir = 1 Then
                                        supcoolX = blockObject(i).blockgraphicobject.X - 1 * convertGraphLength
                                        supcoolY = DesignSurface1.SelectedObject.Y
                                    End If
                                End If
                                supcoolX = snapToGrid((supcoolX - Origin_x) / convertGraphLength, 0) * convertGraphLength + Origin_x - sdx
                                supcoolY = snapToGrid((supcoolY - Origin_y) / convertGraphLength, 2) * convertGraphLength + Origin_y - sdz

                                recentsupcoolupdate(supcoolX, supcoolY)
                                ' The base height is the top of the block, height plus Ydist. For
                                ' example, a 3 ft block raised 1 ft gives 4 ft.
                                SupCoolobject(SupCool_id).XDV.sy = returnUsingUnit(returntofeetindex(blockObject(i).cub.height, blockObject(i).cub.hUnit) + returntofeetindex(blockObject(i).cub.Ydist, blockObject(i).cub.yunit), SupCoolobject(SupCool_id).XDV.syunit)
                                editSupCoolUpdate()
                                GoTo line
                            End If
                        End If
                    End If
                End If
            Next
        End If

' Common exit for every branch and for the rack warning; nothing runs after it.
line:
    End Function


End Class
