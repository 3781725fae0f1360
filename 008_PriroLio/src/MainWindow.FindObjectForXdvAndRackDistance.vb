' Places and checks supply coolers on the floor plan, working from the racks, blocks and other
' coolers already there. The placement methods first pick a target: the rack or floor block that
' the edited cooler's footprint overlaps, the nearest rack or rack bay to a point, or the nearest
' other XDV cooler. They then set editSupAlign and editSupFlowDir to match, work out a drawing
' position offset from an edge of the target, snap it to the grid, and pass it to
' recentsupcoolupdate followed by editSupCoolUpdate. Every scan of rackObject, blockObject and
' SupCoolobject skips entries whose flag is not True. The remaining methods check stacking height
' and XDV-versus-rack counts, detect whether the staged performance curve differs from the
' cooler's stored one, convert between heat load, airflow and temperature rise, and total the
' floor area of column blocks into column_area.
Partial Public Class MainWindow
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Total floor area of every flagged loc 2 block, built from returntofeetindex values. Only
    ''' findColumnArea writes it, and it replaces the old total rather than adding to it.
    ''' </summary>
    Private column_area As Double

    ''' <summary>
    ''' Finds the rack or floor block that the edited cooler's footprint overlaps and snaps the
    ''' cooler beside it. The function has no declared type and assigns no result, so it returns
    ''' Nothing. Its effect is the repositioning done through recentsupcoolupdate and
    ''' editSupCoolUpdate.
    ''' </summary>
    Public Function findtheObjectXDV()
        'find p1.X of the newly selected XDV
        Dim x1, y1 As Double
        Dim x2, y2, tx2, ty2 As Double
        ' sx and sz give the cooler's corner after conversion by returntofeetindex. The z value
        ' pairs with the drawing's Y, which is why it is later snapped with Origin_y and sdz.
        x1 = returntofeetindex(SupCoolobject(SupCool_id).XDV.sx, SupCoolobject(SupCool_id).XDV.sxunit)
        y1 = returntofeetindex(SupCoolobject(SupCool_id).XDV.sz, SupCoolobject(SupCool_id).XDV.szunit)
        Dim tx1, ty1 As Double
        ' The footprint is 2 per num unit along the aligned axis and 3.25 across it. Example:
        ' align 0, num 3, x1 10 and y1 5 span x 10..16 and z 5..8.25. Any align other than 0 swaps
        ' which extent gets 2*num.
        If SupCoolobject(SupCool_id).align = 0 Then
            tx1 = x1 + 2 * SupCoolobject(SupCool_id).num
            ty1 = y1 + 2 * 1.625
        Else
            tx1 = x1 + 2 * 1.625
            ty1 = y1 + 2 * SupCoolobject(SupCool_id).num
        End If
        'check through for the items on the floor

        Dim tp As String = ""
        Dim i As Integer
        Dim tpName As String = ""
        For i = 0 To rack_count - 1
            If rackObject(i).flag = True Then
                x2 = returntofeetindex(rackObject(i).xPos, rackObject(i).xunit)
                y2 = returntofeetindex(rackObject(i).zPos, rackObject(i).zunit)
                ' Rack footprints grow with num along the axis given by rackAlign. A value of 0
                ' multiplies the length along x; any other value multiplies the width along z.
                ' Example: length 2, width 4, num 5 and rackAlign 0 cover 10 by 4.
                If rackObject(i).rackAlign = 0 Then
                    tx2 = x2 + (returntofeetindex(rackObject(i).length, rackObject(i).lunit)) * rackObject(i).num
                    ty2 = y2 + returntofeetindex(rackObject(i).width, rackObject(i).wunit)
                Else
                    tx2 = x2 + (returntofeetindex(rackObject(i).length, rackObject(i).lunit))
                    ty2 = y2 + (returntofeetindex(rackObject(i).width, rackObject(i).wunit)) * rackObject(i).num
                End If
                ' An overlap needs both axis tests to pass. VB's And evaluates both calls without
                ' short-circuiting, and the first overlapping rack in array order wins.
                If (ycheckIntersect(x1, tx1, x2, tx2) And ycheckIntersect(y1, ty1, y2, ty2)) Then
                    tp = "Rack"
                    tpName = rackObject(i).name
                    Exit For
                End If
            End If
        Next
        For i = 0 To block_count - 1
            If blockObject(i).flag = True Then
                ' Only loc 0 blocks of type 0 update x2 and ty2 and take the overlap test.
                If blockObject(i).loc = 0 Then
                    If blockObject(i).type = [CType].cub Then
                        ' A cub footprint is its Xdist/Zdist corner plus length along x and width
                        ' along z, with no num multiplier as racks have.
                        x2 = returntofeetindex(blockObject(i).cub.Xdist, blockObject(i).cub.xUnit)
                        y2 = returntofeetindex(blockObject(i).cub.Zdist, blockObject(i).cub.zUnit)
                        tx2 = x2 + returntofeetindex(blockObject(i).cub.length, blockObject(i).cub.lUnit)
                        ty2 = y2 + returntofeetindex(blockObject(i).cub.width, blockObject(i).cub.wUnit)
                        ' The block pass runs even after a rack hit, so a floor block that
                        ' overlaps the footprint replaces the rack as the snap target.
                        If (ycheckIntersect(x1, tx1, x2, tx2) And ycheckIntersect(y1, ty1, y2, ty2)) Then
                            tp = "Block"
                            tpName = blockObject(i).name
                            Exit For
                        End If
                    End If
                End If
            End If
        Next
        ' Each case looks its target up again by name among the flagged entries. A duplicated name
        ' therefore resolves to the first flagged entry that carries it.
        Select Case tp
            Case "CRAC"
                For i = 0 To crack_count - 1
                    If crackObject(i).flag = True Then
                        If crackObject(i).name = tpName Then
                            x2 = returntofeetindex(crackObject(i).XPos, crackObject(i).Xunit)
                            y2 = returntofeetindex(crackObject(i).YPos, crackObject(i).Yunit)
                            tx2 = x2 + returntofeetindex(crackObject(i).Len / convertGraphLength, crackObject(i).lenUnit)
                            ty2 = y2 + returntofeetindex(crackObject(i).Wid / convertGraphLength, crackObject(i).widUnit)
                            Dim tempx, tempy As Double
                            If SupCoolobject(SupCool_id).align = 0 Then
                                If SupCoolobject(SupCool_id).flowdir = 0 Then
                                    tempx = DesignSurface1.SelectedObject.X
                                    tempy = crackObject(i).crackGraphicObject.Y + crackObject(i).crackGraphicObject.Height - 2.25 * convertGraphLength
                                ElseIf SupCoolobject(SupCool_id).flowdir = 1 Then
                                    tempx = DesignSurface1.SelectedObject.X
                                    tempy = crackObject(i).crackGraphicObject.Y - 1 * convertGraphLength
                                End If
                            Else
                                If SupCoolobject(SupCool_id).flowdir = 0 Then
                                    tempx = crackObject(i).crackGraphicObject.X + crackObject(i).crackGraphicObject.Width - 2.25 * convertGraphLength
                                    tempy = DesignSurface1.SelectedObject.Y
                                ElseIf SupCoolobject(SupCool_id).flowdir = 1 Then
                                    tempx = crackObject(i).crackGraphicObject.X - 1 * convertGraphLength
                                    tempy = DesignSurface1.SelectedObject.Y
                                End If
                            End If
                            tempx = snapToGrid((tempx - Origin_x) / convertGraphLength, 0) * convertGraphLength + Origin_x - sdx
                            tempy = snapToGrid((tempy - Origin_y) / convertGraphLength, 2) * convertGraphLength + Origin_y - sdz
                            Call recentsupcoolupdate(tempx, tempy)
                            Call editSupCoolUpdate()
                            Exit For
                        End If
                    End If
                Next
            ' Here the rack, not the cooler, decides alignment and flow. editSupAlign follows
            ' rackAlign, and editSupFlowDir is cleared and refilled with the axis pair before an
            ' index is chosen, so index 0 always means the + entry and 1 the - entry.
            Case "Rack"
                For i = 0 To rack_count - 1
                    If rackObject(i).flag = True Then
                        If rackObject(i).name = tpName Then
                            x2 = returntofeetindex(rackObject(i).xPos, rackObject(i).xunit)
                            y2 = returntofeetindex(rackObject(i).zPos, rackObject(i).zunit)
                            If rackObject(i).rackAlign = 0 Then
                                tx2 = x2 + (returntofeetindex(rackObject(i).length, rackObject(i).lunit)) * rackObject(i).num
                                ty2 = y2 + returntofeetindex(rackObject(i).width, rackObject(i).wunit)
                            Else
                                tx2 = x2 + (returntofeetindex(rackObject(i).length, rackObject(i).lunit))
                                ty2 = y2 + (returntofeetindex(rackObject(i).width, rackObject(i).wunit)) * rackObject(i).num
                            End If
                            Dim tempx, tempy As Double
                            If rackObject(i).rackAlign = 0 Then
                                editSupAlign.SelectedIndex = 0
                                editSupFlowDir.Items().Clear()
                                editSupFlowDir.Items().Add("+Z")
                                editSupFlowDir.Items().Add("-Z")
                                ' Rack flowDir 0 selects the minus entry and puts the cooler at
                                ' the rack's drawn Y minus one convertGraphLength, keeping the
                                ' dragged X. flowDir 1 selects plus and puts it at the bottom edge
                                ' minus 2.25 units. For any other flowDir, tempx and tempy keep
                                ' their default of 0.
                                If rackObject(i).flowDir = 0 Then
                                    editSupFlowDir.SelectedIndex = 1
                                    tempx = DesignSurface1.SelectedObject.X
                                    tempy = rackObject(i).rackGraphicobject.Y - 1 * convertGraphLength
                                End If
                                If rackObject(i).flowDir = 1 Then
                                    editSupFlowDir.SelectedIndex = 0
                                    tempx = DesignSurface1.SelectedObject.X
                                    tempy = rackObject(i).rackGraphicobject.Y + rackObject(i).rackGraphicobject.Height - 2.25 * convertGraphLength
                                End If
                            Else
                                ' For rackAlign other than 0 the same rule applies on X. flowDir 0
                                ' places the cooler one unit left of the rack's X, and flowDir 1
                                ' places it at the right edge less 2.25 units; the dragged Y is
                                ' kept in both.
                                editSupAlign.SelectedIndex = 1
                                editSupFlowDir.Items().Clear()
                                editSupFlowDir.Items().Add("+X")
                                editSupFlowDir.Items().Add("-X")
                                If rackObject(i).flowDir = 0 Then
                                    editSupFlowDir.SelectedIndex = 1
                                    tempy = DesignSurface1.SelectedObject.Y
                                    tempx = rackObject(i).rackGraphicobject.X - 1 * convertGraphLength
                                End If
                                If rackObject(i).flowDir = 1 Then
                                    editSupFlowDir.SelectedIndex = 0
                                    tempy = DesignSurface1.SelectedObject.Y
                                    tempx = rackObject(i).rackGraphicobject.X + rackObject(i).rackGraphicobject.Width - 2.25 * convertGraphLength
                                End If
                            End If
                            ' The drawing position becomes an offset from the origin in
                            ' convertGraphLength units, goes through snapToGrid, is scaled back,
                            ' gets the origin re-added and has sdx or sdz removed. Example:
                            ' Origin_x 100, convertGraphLength 10 and tempx 153 pass 5.3 to
                            ' snapToGrid.
                            tempx = snapToGrid((tempx - Origin_x) / convertGraphLength, 0) * convertGraphLength + Origin_x - sdx
                            tempy = snapToGrid((tempy - Origin_y) / convertGraphLength, 2) * convertGraphLength + Origin_y - sdz
                            ' recentsupcoolupdate gets the snapped position first and
                            ' editSupCoolUpdate runs after it. Every placement path in this class
                            ' calls the pair in this order.
                            Call recentsupcoolupdate(tempx, tempy)
                            Call editSupCoolUpdate()
                            Exit For
                        End If
                    End If
                Next
            ' Unlike the rack case, the cooler keeps its own align and flowdir here. Only its
            ' position follows the block's drawn rectangle.
            Case "Block"
                For i = 0 To block_count - 1
                    If blockObject(i).flag = True Then
                        If blockObject(i).name = tpName Then
                            If blockObject(i).loc = 0 Then
                                If blockObject(i).type = [CType].cub Then
                                    x2 = returntofeetindex(blockObject(i).cub.Xdist, blockObject(i).cub.xUnit)
                                    y2 = returntofeetindex(blockObject(i).cub.Zdist, blockObject(i).cub.zUnit)
                                    tx2 = x2 + returntofeetindex(blockObject(i).cub.length, blockObject(i).cub.lUnit)
                                    ty2 = y2 + returntofeetindex(blockObject(i).cub.width, blockObject(i).cub.wUnit)
                                    Dim tempx, tempy As Double
                                    If SupCoolobject(SupCool_id).align = 0 Then
                                        ' With align 0, flowdir 0 puts the cooler 2.25 units above
                                        ' the block's bottom edge and flowdir 1 puts it one unit
                                        ' before its top Y, with X kept where it was dragged. This
                                        ' pairing is the reverse of the rack case, where flowDir 0
                                        ' takes the near edge. Align other than 0 mirrors the rule
                                        ' on X.
                                        If SupCoolobject(SupCool_id).flowdir = 0 Then
                                            tempx = DesignSurface1.SelectedObject.X
                                            tempy = blockObject(i).blockgraphicobject.Y + blockObject(i).blockgraphicobject.Height - 2.25 * convertGraphLength
                                        ElseIf SupCoolobject(SupCool_id).flowdir = 1 Then
                                            tempx = DesignSurface1.SelectedObject.X
                                            tempy = blockObject(i).blockgraphicobject.Y - 1 * convertGraphLength
                                        End If
                                    Else
                                        If SupCoolobject(SupCool_id).flowdir = 0 Then
                                            tempx = blockObject(i).blockgraphicobject.X + blockObject(i).blockgraphicobject.Width - 2.25 * convertGraphLength
                                            tempy = DesignSurface1.SelectedObject.Y
                                        ElseIf SupCoolobject(SupCool_id).flowdir = 1 Then
                                            tempx = blockObject(i).blockgraphicobject.X - 1 * convertGraphLength
                                            tempy = DesignSurface1.SelectedObject.Y
                                        End If
                                    End If
                                    tempx = snapToGrid((tempx - Origin_x) / convertGraphLength, 0) * convertGraphLength + Origin_x - sdx
                                    tempy = snapToGrid((tempy - Origin_y) / convertGraphLength, 2) * convertGraphLength + Origin_y - sdz
                                    Call recentsupcoolupdate(tempx, tempy)
                                    Call editSupCoolUpdate()
                                    Exit For
                                End If
                            End If
                        End If
                    End If
                Next

        End Select
    End Function
    ''' <summary>
    ''' Snaps the cooler to the nearest bay of any flagged rack. Each rack's drawn rectangle is
    ''' split into num equal bays along its aligned axis, and the distance from (x, z) to every bay
    ''' centre is measured. The closest bay sets the position. Nothing assigns the result, so
    ''' callers get the Integer default of 0.
    ''' </summary>
    Public Function findtheDistance(ByVal x As Double, ByVal z As Double) As Integer
        ' showing x = , z=  from the mouse move position
        'find the shortest distance point to the existing rack...along the front align
        ' check on the other end of the side
        'update the value


        Dim i, j As Integer
        Dim p1x, p1z, l, w As Double
        ' The start value is larger than any expected distance. If minCol is still -1 after the
        ' loop, no flagged rack was scanned.
        Dim minDistance As Double = 100000000
        Dim minCol As Integer = -1
        Dim minRow As Object = -1
        For i = 0 To rack_count - 1
            If rackObject(i).flag = True Then
                p1x = rackObject(i).rackGraphicobject.X
                p1z = rackObject(i).rackGraphicobject.Y
                l = rackObject(i).rackGraphicobject.Width
                w = rackObject(i).rackGraphicobject.Height


                ' Bay size comes from dividing the width by num when rackAlign is 0, and the
                ' height otherwise. Example: Width 60, Height 12, num 3 and rackAlign 0 give 20 by
                ' 12 bays with centres at X+10, X+30 and X+50.
                If rackObject(i).rackAlign = 0 Then
                    l = l / rackObject(i).num
                Else
                    w = w / rackObject(i).num
                End If
                ' The first bay centre lies half a bay in from the rectangle's corner on both
                ' axes.
                If rackObject(i).rackAlign = 0 Then
                    p1x = rackObject(i).rackGraphicobject.X + l / 2
                    p1z = rackObject(i).rackGraphicobject.Y + (w) / 2
                Else
                    p1x = rackObject(i).rackGraphicobject.X + (l) / 2
                    p1z = rackObject(i).rackGraphicobject.Y + w / 2

                End If

                For j = 0 To rackObject(i).num - 1
                    Dim dist As Double = Math.Sqrt((p1x - x) * (p1x - x) + (p1z - z) * (p1z - z))
                    ' Strict less-than keeps the earlier rack or bay when two distances tie.
                    If dist < minDistance Then
                        minDistance = dist
                        minCol = i
                        minRow = j
                    End If
                    ' Moves the centre one bay along the aligned axis for the next j.
                    If rackObject(i).rackAlign = 0 Then
                        p1x = p1x + l
                    Else
                        p1z = p1z + w

                    End If
                Next
            End If

        Next
        ' With no flagged rack, the cooler defaults to align 0 and "-Z". It is snapped at
        ' DesignSurface1.SelectedObject's current X and Y.
        If minCol = -1 Then
            editSupAlign.SelectedIndex = 0
            editSupFlowDir.Items().Clear()
            editSupFlowDir.Items().Add("+Z")
            editSupFlowDir.Items().Add("-Z")
            editSupFlowDir.SelectedIndex = 1
            Dim tempx, tempy As Double
            tempx = DesignSurface1.SelectedObject.X
            tempy = DesignSurface1.SelectedObject.Y
            tempx = snapToGrid((tempx - Origin_x) / convertGraphLength, 0) * convertGraphLength + Origin_x - sdx
            tempy = snapToGrid((tempy - Origin_y) / convertGraphLength, 2) * convertGraphLength + Origin_y - sdz
            Call recentsupcoolupdate(tempx, tempy)
            Call editSupCoolUpdate()
        Else

            Dim tempx, tempy As Double
            ' The chosen bay's left edge is X plus minRow bay widths: minRow 2 on the 60-wide, num
            ' 3 rack gives X+40. flowDir then sets the Y side as in the rack case above. A value
            ' of 0 selects -Z one unit before Y, and 1 selects +Z at the bottom edge less 2.25
            ' units.
            If rackObject(minCol).rackAlign = 0 Then
                editSupAlign.SelectedIndex = 0
                editSupFlowDir.Items().Clear()
                editSupFlowDir.Items().Add("+Z")
                editSupFlowDir.Items().Add("-Z")
                If rackObject(minCol).flowDir = 0 Then
                    editSupFlowDir.SelectedIndex = 1
                    tempx = rackObject(minCol).rackGraphicobject.X + (minRow * (rackObject(minCol).rackGraphicobject.Width / rackObject(minCol).num))
                    tempy = rackObject(minCol).rackGraphicobject.Y - 1 * convertGraphLength

                End If
                If rackObject(minCol).flowDir = 1 Then
                    editSupFlowDir.SelectedIndex = 0
                    tempx = rackObject(minCol).rackGraphicobject.X + (minRow * (rackObject(minCol).rackGraphicobject.Width / rackObject(minCol).num))
                    tempy = rackObject(minCol).rackGraphicobject.Y + rackObject(minCol).rackGraphicobject.Height - 2.25 * convertGraphLength
                End If
            Else
                editSupAlign.SelectedIndex = 1
                editSupFlowDir.Items().Clear()
                editSupFlowDir.Items().Add("+X")
                editSupFlowDir.Items().Add("-X")

                ' For rackAlign other than 0 the bays run along Y, so minRow bay heights move
                ' tempy and flowDir picks the left or right side in X.
                If rackObject(minCol).flowDir = 0 Then
                    editSupFlowDir.SelectedIndex = 1
                    tempy = rackObject(minCol).rackGraphicobject.Y + (minRow * (rackObject(minCol).rackGraphicobject.Height / rackObject(minCol).num))
                    tempx = rackObject(minCol).rackGraphicobject.X - 1 * convertGraphLength

                End If
                If rackObject(minCol).flowDir = 1 Then
                    editSupFlowDir.SelectedIndex = 0
                    tempy = rackObject(minCol).rackGraphicobject.Y + (minRow * (rackObject(minCol).rackGraphicobject.Height / rackObject(minCol).num))
                    tempx = rackObject(minCol).rackGraphicobject.X + rackObject(minCol).rackGraphicobject.Width - 2.25 * convertGraphLength

                End If

            End If
            ' Same grid snap as in findtheObjectXDV, applied to the bay-aligned position.
            tempx = snapToGrid((tempx - Origin_x) / convertGraphLength, 0) * convertGraphLength + Origin_x - sdx
            tempy = snapToGrid((tempy - Origin_y) / convertGraphLength, 2) * convertGraphLength + Origin_y - sdz
            Call recentsupcoolupdate(tempx, tempy)
            Call editSupCoolUpdate()
        End If
    End Function
    ''' <summary>
    ''' Returns the index of the flagged rack whose drawn rectangle centre is closest to (x, z), or
    ''' -1 when no rack is flagged. Whole racks are compared, not bays. A point at the end of a rack
    ''' 100 wide is 50 from its centre, so a short neighbour whose centre is 30 away wins.
    ''' </summary>
    Public Function findtherackId(ByVal x As Double, ByVal z As Double) As Integer

        'find the shortest distance point to the existing rack


        Dim i, j As Integer
        Dim p1x, p1z, l, w As Double
        Dim minDistance As Double = 100000000
        Dim minCol As Integer = -1
        Dim minRow As Object = -1
        For i = 0 To rack_count - 1
            If rackObject(i).flag = True Then
                p1x = rackObject(i).rackGraphicobject.X
                p1z = rackObject(i).rackGraphicobject.Y
                l = rackObject(i).rackGraphicobject.Width
                w = rackObject(i).rackGraphicobject.Height


                p1x = rackObject(i).rackGraphicobject.X + (l / 2)
                p1z = rackObject(i).rackGraphicobject.Y + (w / 2)


                Dim dist As Double = Math.Sqrt((p1x - x) * (p1x - x) + (p1z - z) * (p1z - z))
                If dist < minDistance Then
                    minDistance = dist
                    minCol = i
                    minRow = j
                End If

            End If

        Next

        findtherackId = minCol

    End Function
    ''' <summary>
    ''' Returns False and shows a message when the stack height exceeds the room height. The height
    ''' is the edited cooler's sy in feet plus 1.16 twice: sy 6 gives 8.32, which fails in an 8-foot
    ''' room and passes in a 9-foot one. A non-XDV cooler leaves totHt at 0, which passes for any
    ''' non-negative room height.
    ''' </summary>
    Public Function checkStackXDVht() As Boolean
        Dim checkHt As Boolean
        Dim totHt As Double
        Dim RoomHt = returnToFeet(objRoom.RoomHeight, objRoom.RoomHUnit)
        If SupCoolobject(SupCool_id).make = SupCoolList.XDV Then
            checkHt = True
            totHt = returntofeetindex(SupCoolobject(SupCool_id).XDV.sy, SupCoolobject(SupCool_id).XDV.syunit) + 1.16 + 1.16
        End If
        If totHt > RoomHt Then
            MsgBox("Stacked XDV will go out of the Room, please change the Room height first.", MsgBoxStyle.Information, "CoolSim")
            ' editSupCoolUpdate runs only on the failing path, before False is returned.
            Call editSupCoolUpdate()
            Return False
        Else
            Return True
        End If

    End Function

    ''' <summary>
    ''' Returns True while the flagged XDV coolers number no more than the flagged racks. Example: 3
    ''' XDVs and 2 racks give False, while 2 and 2 give True. The edited cooler counts like any
    ''' other if it is flagged and is an XDV.
    ''' </summary>
    Public Function checktheNumberofXDVleft() As Boolean

        'count the XDV left and racks left

        Dim i As Integer
        Dim xdvCount As Integer = 0
        Dim rackCount As Integer = 0
        Dim isStacked As Boolean
        For i = 0 To SupCool_count - 1
            If SupCoolobject(i).flag = True Then
                If SupCoolobject(i).make = SupCoolList.XDV Then
                    isStacked = True
                    xdvCount = xdvCount + 1
                End If
            End If
        Next

        For i = 0 To rack_count - 1
            If rackObject(i).flag = True Then
                rackCount = rackCount + 1
            End If
        Next
        If xdvCount > rackCount Then
            Return False
        Else
            Return True
        End If

    End Function
    ''' <summary>
    ''' Picks the flagged rack with the nearest drawn centre, as findtherackId does. It then sets
    ''' the alignment and flow lists from that rack and places the cooler at the rack's start corner
    ''' rather than at a bay. flowDir 0 selects minus, one unit before Y (or X); flowDir 1 selects
    ''' plus, at the far edge less 2.25 units. Callers get the Integer default of 0.
    ''' </summary>
    Public Function findtheRack(ByVal x As Double, ByVal z As Double) As Integer

        'find the shortest distance point to the existing rack


        Dim i, j As Integer
        Dim p1x, p1z, l, w As Double
        Dim minDistance As Double = 100000000
        Dim minCol As Integer = -1
        Dim minRow As Object = -1
        For i = 0 To rack_count - 1
            If rackObject(i).flag = True Then
                p1x = rackObject(i).rackGraphicobject.X
                p1z = rackObject(i).rackGraphicobject.Y
                l = rackObject(i).rackGraphicobject.Width
                w = rackObject(i).rackGraphicobject.Height


                p1x = rackObject(i).rackGraphicobject.X + (l / 2)
                p1z = rackObject(i).rackGraphicobject.Y + (w / 2)


                Dim dist As Double = Math.Sqrt((p1x - x) * (p1x - x) + (p1z - z) * (p1z - z))
                If dist < minDistance Then
                    minDistance = dist
                    minCol = i
                    minRow = j
                End If

            End If

        Next


        If rackObject(minCol).rackAlign = 0 Then
            editSupAlign.SelectedIndex = 0
            editSupFlowDir.Items().Clear()
            editSupFlowDir.Items().Add("+Z")
            editSupFlowDir.Items().Add("-Z")
            Dim tempx, tempy As Double
            If rackObject(minCol).flowDir = 0 Then
                editSupFlowDir.SelectedIndex = 1
                tempx = rackObject(minCol).rackGraphicobject.X
                tempy = rackObject(minCol).rackGraphicobject.Y - 1 * convertGraphLength

            End If
            If rackObject(minCol).flowDir = 1 Then
                editSupFlowDir.SelectedIndex = 0
                tempx = rackObject(minCol).rackGraphicobject.X
                tempy = rackObject(minCol).rackGraphicobject.Y + rackObject(minCol).rackGraphicobject.Height - 2.25 * convertGraphLength

            End If
            tempx = snapToGrid((tempx - Origin_x) / convertGraphLength, 0) * convertGraphLength + Origin_x - sdx
            tempy = snapToGrid((tempy - Origin_y) / convertGraphLength, 2) * convertGraphLength + Origin_y - sdz
            Call recentsupcoolupdate(tempx, tempy)
            Call editSupCoolUpdate()
        Else
            editSupAlign.SelectedIndex = 1
            editSupFlowDir.Items().Clear()
            editSupFlowDir.Items().Add("+X")
            editSupFlowDir.Items().Add("-X")
            Dim tempx, tempy As Double
            If rackObject(minCol).flowDir = 0 Then
                editSupFlowDir.SelectedIndex = 1
                tempy = rackObject(minCol).rackGraphicobject.Y
                tempx = rackObject(minCol).rackGraphicobject.X - 1 * convertGraphLength


            End If
            If rackObject(minCol).flowDir = 1 Then
                editSupFlowDir.SelectedIndex = 0

                tempy = rackObject(minCol).rackGraphicobject.Y
                tempx = rackObject(minCol).rackGraphicobject.X + rackObject(minCol).rackGraphicobject.Width - 2.25 * convertGraphLength

            End If
            tempx = snapToGrid((tempx - Origin_x) / convertGraphLength, 0) * convertGraphLength + Origin_x - sdx
            tempy = snapToGrid((tempy - Origin_y) / convertGraphLength, 2) * convertGraphLength + Origin_y - sdz
            Call recentsupcoolupdate(tempx, tempy)
            Call editSupCoolUpdate()
        End If


    End Function
    ''' <summary>
    ''' Snaps the edited cooler onto the nearest other flagged XDV cooler for stacking. The cooler
    ''' at SupCool_id is skipped so it cannot pick itself, and distances go to each candidate's
    ''' drawn rectangle centre. Nothing assigns the result, so callers get Integer 0.
    ''' </summary>
    Public Function findtheDistancexdv(ByVal x As Double, ByVal z As Double) As Integer
        ' showing x = , z=  from the mouse move position
        'find the shortest distance point to the existing rack...along the front align
        ' check on the other end of the side
        'update the value


        Dim i, j As Integer
        Dim p1x, p1z, l, w As Double
        Dim minDistance As Double = 100000000
        Dim minCol As Integer = -1
        Dim minRow As Object = -1
        Dim isStacked As Boolean
        For i = 0 To SupCool_count - 1
            If i <> SupCool_id Then
                If SupCoolobject(i).flag = True Then
                    If SupCoolobject(i).make = SupCoolList.XDV Then
                        isStacked = True
                        p1x = SupCoolobject(i).SupCoolGraphicobject.X
                        p1z = SupCoolobject(i).SupCoolGraphicobject.Y
                        l = SupCoolobject(i).SupCoolGraphicobject.Width
                        w = SupCoolobject(i).SupCoolGraphicobject.Height


                        If SupCoolobject(i).align = 0 Then
                            p1x = SupCoolobject(i).SupCoolGraphicobject.X + (l / 2)
                            p1z = SupCoolobject(i).SupCoolGraphicobject.Y + (w / 2)
                        Else
                            p1x = SupCoolobject(i).SupCoolGraphicobject.X + (l / 2)
                            p1z = SupCoolobject(i).SupCoolGraphicobject.Y + (w / 2)
                        End If

                        For j = 0 To SupCoolobject(i).num - 1
                            Dim dist As Double = Math.Sqrt((p1x - x) * (p1x - x) + (p1z - z) * (p1z - z))
                            ' minRow moves off -1 only when some candidate is found, and the
                            ' branch below depends on that.
                            If dist < minDistance Then
                                minDistance = dist
                                minCol = i
                                minRow = j
                            End If

                        Next
                    End If
                End If
            End If
        Next
        Dim totHt As Double
        ' When no other XDV is found, only editSupCoolUpdate runs and the cooler is not moved.
        If minRow = -1 Then
            Call editSupCoolUpdate()
        Else
            ' The height check uses the base cooler's sy (minCol), not the edited cooler's, plus
            ' 1.16 twice. If the edited cooler is not an XDV, totHt stays 0 and the refusal is
            ' skipped.
            Dim RoomHt = returnToFeet(objRoom.RoomHeight, objRoom.RoomHUnit)
            If SupCoolobject(SupCool_id).make = SupCoolList.XDV Then
                totHt = returntofeetindex(SupCoolobject(minCol).XDV.sy, SupCoolobject(minCol).XDV.syunit) + 1.16 + 1.16
            End If
            If totHt > RoomHt Then
                MsgBox("Stacked XDV will go out of the Room, please change the Room height first.", MsgBoxStyle.Information, "CoolSim")
                Call editSupCoolUpdate()
            Else

                Dim tempx, tempy As Double
                ' Alignment follows the base cooler. Its flowdir maps directly onto the list: 0
                ' selects index 0 (+) and moves the position one unit forward from the base's
                ' drawn corner, while 1 selects index 1 (-) and moves it one unit back.
                If SupCoolobject(minCol).align = 0 Then
                    editSupAlign.SelectedIndex = 0
                    editSupFlowDir.Items().Clear()
                    editSupFlowDir.Items().Add("+Z")
                    editSupFlowDir.Items().Add("-Z")
                    If SupCoolobject(minCol).flowdir = 0 Then
                        editSupFlowDir.SelectedIndex = 0

                        tempx = SupCoolobject(minCol).SupCoolGraphicobject.X
                        tempy = SupCoolobject(minCol).SupCoolGraphicobject.Y + 1 * convertGraphLength

                    End If
                    If SupCoolobject(minCol).flowdir = 1 Then
                        editSupFlowDir.SelectedIndex = 1

                        tempx = SupCoolobject(minCol).SupCoolGraphicobject.X
                        tempy = SupCoolobject(minCol).SupCoolGraphicobject.Y - 1 * convertGraphLength

                    End If
                Else
                    editSupAlign.SelectedIndex = 1
                    editSupFlowDir.Items().Clear()
                    editSupFlowDir.Items().Add("+X")
                    editSupFlowDir.Items().Add("-X")

                    If SupCoolobject(minCol).flowdir = 0 Then
                        editSupFlowDir.SelectedIndex = 0
                        tempy = SupCoolobject(minCol).SupCoolGraphicobject.Y
                        tempx = SupCoolobject(minCol).SupCoolGraphicobject.X + 1 * convertGraphLength
                    End If
                    If SupCoolobject(minCol).flowdir = 1 Then
                        editSupFlowDir.SelectedIndex = 1
                        tempy = SupCoolobject(minCol).SupCoolGraphicobject.Y
                        tempx = SupCoolobject(minCol).SupCoolGraphicobject.X - 1 * convertGraphLength
                    End If

                End If
                ' The start height shown is the base's sy plus 1.16 feet, in the edited cooler's unit.
                editXDVStartY.Text = returnUsingUnit(returntofeetindex(SupCoolobject(minCol).XDV.sy, SupCoolobject(minCol).XDV.syunit) + 1.16, SupCoolobject(SupCool_id).XDV.syunit)
                tempx = snapToGrid((tempx - Origin_x) / convertGraphLength, 0) * convertGraphLength + Origin_x - sdx
                tempy = snapToGrid((tempy - Origin_y) / convertGraphLength, 2) * convertGraphLength + Origin_y - sdz
                Call recentsupcoolupdate(tempx, tempy)
                Call editSupCoolUpdate()
            End If
        End If
    End Function
    ''' <summary>
    ''' Returns True as soon as any staged value in SupCoolSpeciModule differs from the edited
    ''' cooler's pcurve, checking in the order shown. Doubles count as different only beyond
    ''' 0.00001, so 2.000005 against 2.0 still matches. Reaching the end means the two curves agree.
    ''' </summary>
    Public Function checkPerformDiffForSupCool() As Boolean
        'datanum
        If SupCoolSpeciModule.supdatanum <> SupCoolobject(SupCool_id).pcurve.num Then
            Return True
        End If
        'method
        If SupCoolSpeciModule.supmethod <> SupCoolobject(SupCool_id).pcurve.method Then
            Return True
        End If
        'flowrate
        If Math.Abs(SupCoolSpeciModule.supflowRate - SupCoolobject(SupCool_id).pcurve.flowRate) > 0.00001 Then
            Return True
        End If
        'flowrate unit
        If SupCoolSpeciModule.supflowRateUnit <> SupCoolobject(SupCool_id).pcurve.flowRateUnit Then
            Return True
        End If
        'tstat
        If Math.Abs(SupCoolSpeciModule.suptstat - SupCoolobject(SupCool_id).pcurve.tstat) > 0.00001 Then
            Return True
        End If
        'tstatu
        If SupCoolSpeciModule.suptstatu <> SupCoolobject(SupCool_id).pcurve.tstatu Then
            Return True
        End If
        'retu
        If SupCoolSpeciModule.supretu <> SupCoolobject(SupCool_id).pcurve.retu Then
            Return True
        End If
        'tempu
        If SupCoolSpeciModule.suptempu <> SupCoolobject(SupCool_id).pcurve.tempu Then
            Return True
        End If
        'dropu
        If SupCoolSpeciModule.supdropu <> SupCoolobject(SupCool_id).pcurve.dropu Then
            Return True
        End If
        'heatu
        If SupCoolSpeciModule.supheatu <> SupCoolobject(SupCool_id).pcurve.heatu Then
            Return True
        End If
        'pts
        Dim i As Integer
        ' Reaching this loop means supdatanum already equals pcurve.num, so both data arrays are
        ' walked over the same count. A supdatanum of 0 skips the loop and returns False.
        For i = 0 To SupCoolSpeciModule.supdatanum - 1
            If Math.Abs(SupCoolSpeciModule.supdata1(i) - SupCoolobject(SupCool_id).pcurve.data1(i)) > 0.00001 Then
                Return True
            End If
            If Math.Abs(SupCoolSpeciModule.supdata2(i) - SupCoolobject(SupCool_id).pcurve.data2(i)) > 0.00001 Then
                Return True
            End If
        Next
        Return False
    End Function
    ''' <summary>
    ''' Returns the airflow, rounded to a whole number, needed to carry heat_load watts at a delta_T
    ''' °F rise. Watts become BTU/h through 3.4123, and the result divides by 60 for minutes, by
    ''' density in lb/ft³ and by 0.24 for air's specific heat. Example: 1000 W, delta_T 20 and 1.2
    ''' kg/m³ give rho 0.075, and 3412.3 / 21.6 ≈ 158.
    ''' </summary>
    Public Function computetheCFM(ByVal delta_T As Double, ByVal heat_load As Double) As Double
        'heat load - watt
        'delta_t unit-degF
        Dim tbtu As Double
        tbtu = heat_load * 3.4123
        Dim CFM As Double
        Dim rho As Double
        ' When density.method is True the entered density and its unit are used; otherwise density
        ' is derived from the entered height converted to km.
        If density.method = True Then
            rho = returnDenusingUnit(density.density, density.denunit)
        Else
            rho = returnTheDensity(returntoKm(density.height, density.hghunit))
        End If
        ' Dividing by 16.019 turns kg/m³ into lb/ft³. The rounding to three decimals happens
        ' before the division below, so it changes the result: 1.2 gives 0.075 rather than 0.0749.
        rho = Math.Round(rho / 16.019, 3)

        ' A delta_T of 0 makes the Double division give Infinity, or NaN when heat_load is also 0.
        ' Math.Round passes either through unchanged.
        CFM = tbtu / (60 * rho * 0.24 * delta_T)
        Return Math.Round(CFM, 0)

    End Function
    ''' <summary>
    ''' Inverse of computetheCFM: returns the temperature rise in °F, rounded to a whole degree, for
    ''' heat_load watts carried by CFM. Density is derived and rounded the same way. With 1000 W and
    ''' density 0.075, 158 CFM gives 3412.3 / 170.64 ≈ 20, and CFM 0 gives Infinity.
    ''' </summary>
    Public Function computethetemprise(ByVal CFM As Double, ByVal heat_load As Double) As Double
        'find the density from the altitude
        'heat load - watt
        'delta_t unit-degF
        Dim tbtu As Double
        tbtu = heat_load * 3.4123
        Dim rho As Double
        If density.method = True Then
            rho = returnDenusingUnit(density.density, density.denunit)
        Else
            rho = returnTheDensity(returntoKm(density.height, density.hghunit))
        End If
        rho = Math.Round(rho / 16.019, 3)
        Dim delta_t As Double = tbtu / (60 * rho * 0.24 * CFM)
        Return Math.Round(delta_t, 0)


    End Function
    ''' <summary>
    ''' Sums the floor area of all flagged loc 2 blocks by shape and stores the total in
    ''' column_area. A cub counts length times width, a cyl π r², and a poly its area from
    ''' findthePolygonArea. Example: a 2 by 3 cub and a cyl of radius 1 give 6 + 3.14159 ≈ 9.14. It
    ''' assigns no result, so it returns Nothing.
    ''' </summary>
    Public Function findColumnArea()
        Dim i As Integer
        Dim cArea As Double = 0
        For i = 0 To block_count - 1
            If blockObject(i).flag = True Then
                If blockObject(i).loc = 2 Then
                    'there is a column
                    If blockObject(i).type = [CType].cub Then
                        cArea = cArea + (returntofeetindex(blockObject(i).cub.length, blockObject(i).cub.lUnit)) * (returntofeetindex(blockObject(i).cub.width, blockObject(i).cub.wUnit))
                    End If
                    If blockObject(i).type = [CType].cyl Then
                        cArea = cArea + Math.PI * Math.Pow(returntofeetindex(blockObject(i).cyl.Rad, blockObject(i).cyl.rUnit), 2)
                    End If
                    If blockObject(i).type = [CType].poly Then
                        ' ta holds one PointF per drawn vertex. Each vertex is shifted by the
                        ' origin, divided by convertGraphLength and rounded to two decimals, and
                        ' both poly.type branches convert the same way before the area is taken.
                        Dim ta(blockObject(i).blockgraphicobject.pts.Length - 1) As PointF
                        Dim j As Integer
                        If blockObject(i).poly.type = 1 Then

                            For j = 0 To blockObject(i).blockgraphicobject.pts.Length - 1
                                ta(j).X = Math.Round((blockObject(i).blockgraphicobject.pts(j).X - Origin_x) / convertGraphLength, 2)
                                ta(j).Y = Math.Round((blockObject(i).blockgraphicobject.pts(j).Y - Origin_y) / convertGraphLength, 2)
                            Next
                            cArea = cArea + findthePolygonArea(ta)

                        Else
                            For j = 0 To blockObject(i).blockgraphicobject.pts.Length - 1
                                ta(j).X = Math.Round((blockObject(i).blockgraphicobject.pts(j).X - Origin_x) / convertGraphLength, 2)
                                ta(j).Y = Math.Round((blockObject(i).blockgraphicobject.pts(j).Y - Origin_y) / convertGraphLength, 2)
                            Next
                            cArea = cArea + findthePolygonArea(ta)

                        End If
                    End If
                End If
            End If
        Next

        ' column_area is overwritten, so repeated calls do not accumulate. With no column blocks
        ' it becomes 0.
        column_area = cArea

    End Function


End Class
