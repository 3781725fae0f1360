' Keeps graphic objects inside the room outline, scrolls a design surface so it centres on a room
' point, and fills in per-object mesh cell counts for a chosen refinement level. placeInRoom and
' the two gotoTheRowCol overloads work on the drawing. The first moves a shape; the others set
' zoom and scroll position from the room size in objRoom and the shared fields Origin_x, Origin_y
' and convertGraphLength. setMeshParam is the entry point for meshing: it passes the same level to
' one setter per object collection. Each setter writes x_cnt, y_cnt and z_cnt only on entries
' whose flag is True. Only levels 0, 1 and 2 are handled; any other value leaves every count as it
' was.
Imports System
Imports Welvoro.CoolSim.Graphics
Imports Welvoro.CoolSim
Imports PriroLio.SimCADApp
Imports PriroLio.Graphics
Imports Welvoro.Comm.Graphics
Imports PriroLio.GraphicObjects
Imports System.CodeDom.Compiler
Imports Welvoro.Comm.Gui
Imports Welvoro.CoolSim.Model.Thermal
Imports System.Windows.Forms
Imports Welvoro.CoolSim.Model
Imports System.Runtime.Serialization.Formatters.Soap
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Data.OleDb
Imports System.Reflection.MemberInfo

Partial Public Class MainWindow
    Inherits System.Windows.Forms.Form

    '**********************************************************************
    Public Sub placeInRoom(ByVal rb As GraphicObjects.GraphicObject)
        ' Negative positions are pulled to 0 first, so the right and bottom checks below start
        ' from a non-negative corner. The lower bound used here is 0, not the room's own X or Y.
        If rb.X < 0 Then rb.X = 0
        If rb.Y < 0 Then rb.Y = 0
        Dim x As Double = rb.X
        Dim w As Double = rb.Width
        ' r and b are the room's right and bottom edges in the same units as rb, so an object fits
        ' when x + w is at most r and y + h is at most b.
        Dim r As Double = roomGraphicobject.Width + roomGraphicobject.X
        Dim y As Double = rb.Y
        Dim h As Double = rb.Height
        Dim b As Double = roomGraphicobject.Height + roomGraphicobject.Y
        ' An object past the right edge is slid left until its right side meets r. Example: room X
        ' 10 and Width 100 give r = 110; an object at X 90 with Width 30 ends at 120 and moves to
        ' X 80.
        If (x + w) > r Then
            x = r - w
            ' When the object is wider than r, the shift would go negative, so the object is
            ' pinned at 0 and its right side stays outside the room.
            If x < 0 Then x = 0
            rb.X = x
        End If
        ' Same rule vertically, against the bottom edge b.
        If (y + h) > b Then
            y = b - h
            If y < 0 Then y = 0
            rb.Y = y
        End If
        ' Only DesignSurface1 is repainted after the move.
        DesignSurface1.Invalidate()
    End Sub
    '**********************************************************************
    Public Sub gotoTheRowCol(ByVal sx As Double, ByVal sz As Double)
        ' Scrolls DesignSurface1 so that a viewing box sits in the middle of the visible area. The
        ' box is one fifth of the room length by one fifth of the room width and is centred on
        ' room point (sx, sz). x and z become that box's top-left corner in room units.
        Dim x, z, rl, rw, w, h As Double
        rl = objRoom.RoomLength
        rw = objRoom.RoomWidth
        w = 0.2 * rl
        h = 0.2 * rw
        x = sx - 0.5 * w
        z = sz - 0.5 * h
        ' base_l and base_w are stored on the form, so other code that reads them sees the room
        ' size used here.
        base_l = rl
        base_w = rw
        ' The zoom test uses the box's longer side. Since w is 0.2 * base_l, the test holds
        ' exactly when the zoom lies strictly between 0.2 and 4 for a positive room size, and the
        ' zoom is then set to 2; outside that range the zoom is kept. Example: base_l 50 gives w
        ' 10. Zoom 1 gives 50, inside 10..200, so the zoom becomes 2. Zoom 5 gives 250 and is left
        ' alone.
        If w >= h Then
            If DesignSurface1.Zoom * base_l > w And DesignSurface1.Zoom * base_l < 20 * w Then
                DesignSurface1.Zoom = 2
            End If
        Else
            ' Same rule on room width when the box is taller than it is wide; it reduces to the
            ' same 0.2 to 4 zoom range.
            If DesignSurface1.Zoom * base_w > h And DesignSurface1.Zoom * base_w < 20 * h Then
                DesignSurface1.Zoom = 2
            End If
        End If
        ' The scroll is reset to the origin first so that AutoScrollPosition reads 0 in the pixel
        ' formulas below. Those formulas then give absolute pixel offsets from the surface's
        ' top-left corner.
        DesignSurface1.AutoScrollPosition = New Point(0, 0)
        Dim p As System.Drawing.Point = New System.Drawing.Point
        ' Room units become pixels as Zoom * (convertGraphLength * x + Origin_x). The Double
        ' result is converted into the Integer fields of the Point.
        p.X = DesignSurface1.Zoom * convertGraphLength * (x + Origin_x / convertGraphLength) - DesignSurface1.AutoScrollPosition.X
        p.Y = DesignSurface1.Zoom * convertGraphLength * (z + Origin_y / convertGraphLength) - DesignSurface1.AutoScrollPosition.Y
        ' a0 and b0 turn the pixel point back into room units, rounded to two decimals. a1 and b1
        ' add the surface's visible width and height in room units, so a1 - a0 and b1 - b0 give
        ' the size of what fits on screen.
        Dim a0 As Double = Math.Round((p.X / (convertGraphLength * DesignSurface1.Zoom) - Origin_x / convertGraphLength), 2)
        Dim b0 As Double = Math.Round((p.Y / (convertGraphLength * DesignSurface1.Zoom) - Origin_y / convertGraphLength), 2)
        Dim a1 As Double = Math.Round((DesignSurface1.Width / (DesignSurface1.Zoom * convertGraphLength)), 2) + a0
        Dim b1 As Double = Math.Round((DesignSurface1.Height / (DesignSurface1.Zoom * convertGraphLength)), 2) + b0
        ' Moving the corner back by half the spare visible space centres the box. Example:
        ' convertGraphLength 10, origins 0, zoom 2 and an 800 by 600 surface show 40 by 30 room
        ' units. A 10 by 6 box at corner (20, 12), centred on (25, 15), moves to (5, 0). The view
        ' then spans 5..45 and 0..30 around the same centre.
        x -= (a1 - a0 - w) / 2
        z -= (b1 - b0 - h) / 2
        p.X = DesignSurface1.Zoom * convertGraphLength * (x + Origin_x / convertGraphLength) - DesignSurface1.AutoScrollPosition.X
        p.Y = DesignSurface1.Zoom * convertGraphLength * (z + Origin_y / convertGraphLength) - DesignSurface1.AutoScrollPosition.Y
        ' The new scroll offset is applied, and the same pixel offset goes to ShowTheNavigator
        ' before the repaint.
        DesignSurface1.AutoScrollPosition = p
        ShowTheNavigator(p.X, p.Y)
        DesignSurface1.Invalidate()
    End Sub

    '**********************************************************************
    Public Sub gotoTheRowCol(ByVal sx As Double, ByVal sz As Double, ByVal id As Integer)
        ' Same centring and zoom rule as the overload above, applied to DesignSurface2's zoom,
        ' size and scroll position. base_l and base_w are written here too.
        Dim x, z, rl, rw, w, h As Double
        rl = objRoom.RoomLength
        rw = objRoom.RoomWidth
        w = 0.2 * rl
        h = 0.2 * rw
        x = sx - 0.5 * w
        z = sz - 0.5 * h
        base_l = rl
        base_w = rw
        If w >= h Then
            If DesignSurface2.Zoom * base_l > w And DesignSurface2.Zoom * base_l < 20 * w Then
                DesignSurface2.Zoom = 2
            End If
        Else
            If DesignSurface2.Zoom * base_w > h And DesignSurface2.Zoom * base_w < 20 * h Then
                DesignSurface2.Zoom = 2
            End If
        End If
        ' Reset to the origin so the pixel formulas that follow read a zero scroll offset.
        DesignSurface2.AutoScrollPosition = New Point(0, 0)
        Dim p As System.Drawing.Point = New System.Drawing.Point
        p.X = DesignSurface2.Zoom * convertGraphLength * (x + Origin_x / convertGraphLength) - DesignSurface2.AutoScrollPosition.X
        p.Y = DesignSurface2.Zoom * convertGraphLength * (z + Origin_y / convertGraphLength) - DesignSurface2.AutoScrollPosition.Y
        Dim a0 As Double = Math.Round((p.X / (convertGraphLength * DesignSurface2.Zoom) - Origin_x / convertGraphLength), 2)
        Dim b0 As Double = Math.Round((p.Y / (convertGraphLength * DesignSurface2.Zoom) - Origin_y / convertGraphLength), 2)
        Dim a1 As Double = Math.Round((DesignSurface2.Width / (DesignSurface2.Zoom * convertGraphLength)), 2) + a0
        Dim b1 As Double = Math.Round((DesignSurface2.Height / (DesignSurface2.Zoom * convertGraphLength)), 2) + b0

        ' Centres the box within DesignSurface2's visible area, with the same arithmetic as the
        ' first overload.
        x -= (a1 - a0 - w) / 2
        z -= (b1 - b0 - h) / 2
        p.X = DesignSurface2.Zoom * convertGraphLength * (x + Origin_x / convertGraphLength) - DesignSurface2.AutoScrollPosition.X
        p.Y = DesignSurface2.Zoom * convertGraphLength * (z + Origin_y / convertGraphLength) - DesignSurface2.AutoScrollPosition.Y

        ' The navigator receives DesignSurface2's new pixel offset.
        DesignSurface2.AutoScrollPosition = p
        ShowTheNavigator(p.X, p.Y)
        DesignSurface2.Invalidate()
    End Sub

    '--------------------------------------------------------------------------------
    'V3.8 Changes Starts
    '--------------------------------------------------------------------------------


    '--------------------------------------------------------------------------------
    'V3.8 Changes Ends
    '--------------------------------------------------------------------------------
    '--------------------------------------------------------------------------------

    Public Sub setMeshParam(ByVal id As Integer)
        ' Every per-type setter receives the same level, in this order: SetMeshParamforCRAC, Rack,
        ' Tile, Gril, Cable, Baffle and Supcool.
        SetMeshParamforCRAC(id)
        SetMeshParamforRack(id)
        SetMeshParamforTile(id)
        SetMeshParamforGril(id)
        SetMeshParamforCable(id)
        SetMeshParamforBaffle(id)
        SetMeshParamforSupcool(id)
    End Sub

    ''' <summary>
    ''' Each flagged SupCoolobject gets fixed counts that do not depend on its size: 3, 4, 3 at
    ''' level 0, 4 in every direction at level 1, and 5 in every direction at level 2. When
    ''' SupCool_count is 0, nothing changes.
    ''' </summary>
    Public Sub SetMeshParamforSupcool(ByVal id As Integer)
        Select Case id
            Case 0
                For SupCool_cnt As Integer = 0 To SupCool_count - 1
                    If (SupCoolobject(SupCool_cnt).flag = True) Then
                        SupCoolobject(SupCool_cnt).x_cnt = 3
                        SupCoolobject(SupCool_cnt).y_cnt = 4
                        SupCoolobject(SupCool_cnt).z_cnt = 3
                    End If
                Next
            Case 1
                For SupCool_cnt As Integer = 0 To SupCool_count - 1
                    If (SupCoolobject(SupCool_cnt).flag = True) Then
                        SupCoolobject(SupCool_cnt).x_cnt = 4
                        SupCoolobject(SupCool_cnt).y_cnt = 4
                        SupCoolobject(SupCool_cnt).z_cnt = 4
                    End If
                Next
            Case 2
                For SupCool_cnt As Integer = 0 To SupCool_count - 1
                    If (SupCoolobject(SupCool_cnt).flag = True) Then
                        SupCoolobject(SupCool_cnt).x_cnt = 5
                        SupCoolobject(SupCool_cnt).y_cnt = 5
                        SupCoolobject(SupCool_cnt).z_cnt = 5
                    End If
                Next
        End Select

    End Sub
    ''' <summary>
    ''' Each flagged crackObject gets counts derived from its size. Each converted dimension is
    ''' multiplied by 1, 1.5 or 2 for levels 0, 1 and 2. x follows length, y follows height and z
    ''' follows width.
    ''' </summary>
    Public Sub SetMeshParamforCRAC(ByVal id As Integer)
        Select Case id
            Case 0
                ' Indexes 0 through crack_count - 1 are read, so crackObject must hold at least
                ' crack_count entries; a count of 0 leaves everything untouched.
                For cnt As Integer = 0 To crack_count - 1
                    If (crackObject(cnt).flag = True) Then
                        ' Len and Wid are first divided by convertGraphLength to leave drawing
                        ' units, then passed to returntofeetindex with Length.ft. Height goes
                        ' through with its own hghUnit. The other setters instead read stored
                        ' sizes directly with their own units.
                        Dim len As Double = returntofeetindex(crackObject(cnt).Len / convertGraphLength, Length.ft)
                        Dim wid As Double = returntofeetindex(crackObject(cnt).Wid / convertGraphLength, Length.ft)
                        Dim hgh As Double = returntofeetindex(crackObject(cnt).Hgh, crackObject(cnt).hghUnit)
                        crackObject(cnt).x_cnt = (len * 1)
                        crackObject(cnt).y_cnt = (hgh * 1)
                        crackObject(cnt).z_cnt = (wid * 1)
                    End If
                Next
            Case 1
                For cnt As Integer = 0 To crack_count - 1
                    If (crackObject(cnt).flag = True) Then
                        Dim len As Double = returntofeetindex(crackObject(cnt).Len / convertGraphLength, Length.ft)
                        Dim wid As Double = returntofeetindex(crackObject(cnt).Wid / convertGraphLength, Length.ft)
                        Dim hgh As Double = returntofeetindex(crackObject(cnt).Hgh, crackObject(cnt).hghUnit)
                        ' Example: converted length 6, height 7 and width 3 give x_cnt 9, y_cnt
                        ' 10.5 and z_cnt 4.5 at this level.
                        crackObject(cnt).x_cnt = (len * 1.5)
                        crackObject(cnt).y_cnt = (hgh * 1.5)
                        crackObject(cnt).z_cnt = (wid * 1.5)
                    End If
                Next
            Case 2
                For cnt As Integer = 0 To crack_count - 1
                    If (crackObject(cnt).flag = True) Then
                        Dim len As Double = returntofeetindex(crackObject(cnt).Len / convertGraphLength, Length.ft)
                        Dim wid As Double = returntofeetindex(crackObject(cnt).Wid / convertGraphLength, Length.ft)
                        Dim hgh As Double = returntofeetindex(crackObject(cnt).Hgh, crackObject(cnt).hghUnit)
                        crackObject(cnt).x_cnt = (len * 2)
                        crackObject(cnt).y_cnt = (hgh * 2)
                        crackObject(cnt).z_cnt = (wid * 2)
                    End If

                Next
        End Select
    End Sub

    ''' <summary>
    ''' Uses the same scaling as the CRAC setter. Here length, width and height are read directly
    ''' with their own units lunit, wunit and hunit, with no division by convertGraphLength. Counts
    ''' scale by 1, 1.5 or 2 for levels 0, 1 and 2; z follows width and y follows height.
    ''' </summary>
    Public Sub SetMeshParamforRack(ByVal id As Integer)
        Select Case id
            Case 0
                ' Indexes 0 through rack_count - 1 are read, so rackObject must hold at least that
                ' many entries.
                For cnt As Integer = 0 To rack_count - 1
                    If (rackObject(cnt).flag = True) Then
                        Dim x_len As Double = returntofeetindex(rackObject(cnt).length, rackObject(cnt).lunit)
                        Dim z_len As Double = returntofeetindex(rackObject(cnt).width, rackObject(cnt).wunit)
                        Dim y_len As Double = returntofeetindex(rackObject(cnt).height, rackObject(cnt).hunit)
                        rackObject(cnt).x_cnt = (x_len * 1)
                        rackObject(cnt).y_cnt = (y_len * 1)
                        rackObject(cnt).z_cnt = (z_len * 1)
                    End If
                Next
            Case 1
                For cnt As Integer = 0 To rack_count - 1
                    If (rackObject(cnt).flag = True) Then
                        Dim x_len As Double = returntofeetindex(rackObject(cnt).length, rackObject(cnt).lunit)
                        Dim z_len As Double = returntofeetindex(rackObject(cnt).width, rackObject(cnt).wunit)
                        Dim y_len As Double = returntofeetindex(rackObject(cnt).height, rackObject(cnt).hunit)
                        rackObject(cnt).x_cnt = (x_len * 1.5)
                        rackObject(cnt).y_cnt = (y_len * 1.5)
                        rackObject(cnt).z_cnt = (z_len * 1.5)
                    End If
                Next
            Case 2
                For cnt As Integer = 0 To rack_count - 1
                    If (rackObject(cnt).flag = True) Then
                        Dim x_len As Double = returntofeetindex(rackObject(cnt).length, rackObject(cnt).lunit)
                        Dim z_len As Double = returntofeetindex(rackObject(cnt).width, rackObject(cnt).wunit)
                        Dim y_len As Double = returntofeetindex(rackObject(cnt).height, rackObject(cnt).hunit)
                        ' Example: a rack that converts to length 2, width 4 and height 7 gets x
                        ' 4, z 8 and y 14 at level 2.
                        rackObject(cnt).x_cnt = (x_len * 2)
                        rackObject(cnt).y_cnt = (y_len * 2)
                        rackObject(cnt).z_cnt = (z_len * 2)
                    End If
                Next
        End Select
    End Sub

    ''' <summary>
    ''' Tiles are treated as a fixed 2 by 2 footprint whatever their stored size. Flagged tiles get
    ''' x_cnt and z_cnt of 2, 3 or 4 for levels 0, 1 and 2, and y_cnt is 2 at every level.
    ''' </summary>
    Public Sub SetMeshParamforTile(ByVal id As Integer)
        Select Case id
            Case 0
                For cnt As Integer = 0 To tile_count - 1
                    If (tileobject(cnt).flag = True) Then
                        Dim x_len As Double = 2
                        Dim z_len As Double = 2
                        Dim y_len As Double = 0.25
                        tileobject(cnt).x_cnt = (x_len * 1)
                        tileobject(cnt).y_cnt = (2)
                        tileobject(cnt).z_cnt = (z_len * 1)
                    End If
                Next
            Case 1
                For cnt As Integer = 0 To tile_count - 1
                    If (tileobject(cnt).flag = True) Then
                        Dim x_len As Double = 2
                        Dim z_len As Double = 2
                        Dim y_len As Double = 0.25
                        tileobject(cnt).x_cnt = (x_len * 1.5)
                        tileobject(cnt).y_cnt = 2
                        tileobject(cnt).z_cnt = (z_len * 1.5)
                    End If
                Next
            Case 2
                For cnt As Integer = 0 To tile_count - 1
                    If (tileobject(cnt).flag = True) Then
                        Dim x_len As Double = 2
                        Dim z_len As Double = 2
                        Dim y_len As Double = 0.25
                        tileobject(cnt).x_cnt = (x_len * 2)
                        tileobject(cnt).y_cnt = 2
                        tileobject(cnt).z_cnt = (z_len * 2)
                    End If
                Next
        End Select
    End Sub

    ''' <summary>
    ''' Baffle extents come from start and end coordinates. Each coordinate of the pairs Sx/Ex,
    ''' Sy/Ey and Sz/Ez is converted with its own unit before the absolute difference is taken, so a
    ''' baffle drawn from either end gets the same size. Scaling by 1, 1.5 or 2 then follows as in
    ''' the other setters.
    ''' </summary>
    Public Sub SetMeshParamforBaffle(ByVal id As Integer)
        Select Case id
            Case 0
                ' The bound is arlBaffleObject.Count, so an empty list changes nothing and no
                ' separate counter has to match the list.
                For cnt As Integer = 0 To arlBaffleObject.Count - 1
                    If (arlBaffleObject(cnt).flag = True) Then
                        Dim x_len As Double = Math.Abs(returntofeetindex(arlBaffleObject(cnt).Ex, arlBaffleObject(cnt).ExUnit) - returntofeetindex(arlBaffleObject(cnt).Sx, arlBaffleObject(cnt).SxUnit))
                        Dim z_len As Double = Math.Abs(returntofeetindex(arlBaffleObject(cnt).Ez, arlBaffleObject(cnt).EzUnit) - returntofeetindex(arlBaffleObject(cnt).Sz, arlBaffleObject(cnt).SzUnit))
                        Dim y_len As Double = Math.Abs(returntofeetindex(arlBaffleObject(cnt).Ey, arlBaffleObject(cnt).EyUnit) - returntofeetindex(arlBaffleObject(cnt).Sy, arlBaffleObject(cnt).SyUnit))
                        arlBaffleObject(cnt).x_cnt = (x_len * 1)
                        arlBaffleObject(cnt).y_cnt = (y_len * 1)
                        arlBaffleObject(cnt).z_cnt = (z_len * 1)
                    End If
                Next
            Case 1
                For cnt As Integer = 0 To arlBaffleObject.Count - 1
                    If (arlBaffleObject(cnt).flag = True) Then
                        Dim x_len As Double = Math.Abs(returntofeetindex(arlBaffleObject(cnt).Ex, arlBaffleObject(cnt).ExUnit) - returntofeetindex(arlBaffleObject(cnt).Sx, arlBaffleObject(cnt).SxUnit))
                        Dim z_len As Double = Math.Abs(returntofeetindex(arlBaffleObject(cnt).Ez, arlBaffleObject(cnt).EzUnit) - returntofeetindex(arlBaffleObject(cnt).Sz, arlBaffleObject(cnt).SzUnit))
                        Dim y_len As Double = Math.Abs(returntofeetindex(arlBaffleObject(cnt).Ey, arlBaffleObject(cnt).EyUnit) - returntofeetindex(arlBaffleObject(cnt).Sy, arlBaffleObject(cnt).SyUnit))
                        arlBaffleObject(cnt).x_cnt = (x_len * 1.5)
                        arlBaffleObject(cnt).y_cnt = (y_len * 1.5)
                        arlBaffleObject(cnt).z_cnt = (z_len * 1.5)

                    End If
                Next
            Case 2
                For cnt As Integer = 0 To arlBaffleObject.Count - 1
                    If (arlBaffleObject(cnt).flag = True) Then
                        Dim x_len As Double = Math.Abs(returntofeetindex(arlBaffleObject(cnt).Ex, arlBaffleObject(cnt).ExUnit) - returntofeetindex(arlBaffleObject(cnt).Sx, arlBaffleObject(cnt).SxUnit))
                        Dim z_len As Double = Math.Abs(returntofeetindex(arlBaffleObject(cnt).Ez, arlBaffleObject(cnt).EzUnit) - returntofeetindex(arlBaffleObject(cnt).Sz, arlBaffleObject(cnt).SzUnit))
                        Dim y_len As Double = Math.Abs(returntofeetindex(arlBaffleObject(cnt).Ey, arlBaffleObject(cnt).EyUnit) - returntofeetindex(arlBaffleObject(cnt).Sy, arlBaffleObject(cnt).SyUnit))
                        ' Example: Sx 8 and Ex 2 in the same unit give x_len 6, so x_cnt is 12 at
                        ' this level.
                        arlBaffleObject(cnt).x_cnt = (x_len * 2)
                        arlBaffleObject(cnt).y_cnt = (y_len * 2)
                        arlBaffleObject(cnt).z_cnt = (z_len * 2)
                    End If
                Next
        End Select
    End Sub

    ''' <summary>
    ''' Cables use len and wid, with lenunit and widunit, for x and z, scaled by 1, 1.5 or 2. y_cnt
    ''' stays 2 at every level, whatever the cable's thickness.
    ''' </summary>
    Public Sub SetMeshParamforCable(ByVal id As Integer)
        Select Case id
            Case 0
                ' Indexes 0 through cable_count - 1 are read, so cableObject must hold at least
                ' that many entries.
                For cnt As Integer = 0 To cable_count - 1
                    If (cableObject(cnt).flag = True) Then
                        Dim x_len As Double = returntofeetindex(cableObject(cnt).len, cableObject(cnt).lenunit)
                        Dim z_len As Double = returntofeetindex(cableObject(cnt).wid, cableObject(cnt).widunit)
                        Dim y_len As Double = 0.25
                        cableObject(cnt).x_cnt = (x_len * 1)
                        cableObject(cnt).y_cnt = (2)
                        cableObject(cnt).z_cnt = (z_len * 1)
                    End If
                Next
            Case 1
                For cnt As Integer = 0 To cable_count - 1
                    If (cableObject(cnt).flag = True) Then
                        Dim x_len As Double = returntofeetindex(cableObject(cnt).len, cableObject(cnt).lenunit)
                        Dim z_len As Double = returntofeetindex(cableObject(cnt).wid, cableObject(cnt).widunit)
                        Dim y_len As Double = 0.25
                        cableObject(cnt).x_cnt = (x_len * 1.5)
                        cableObject(cnt).y_cnt = (2)
                        cableObject(cnt).z_cnt = (z_len * 1.5)
                    End If
                Next
            Case 2
                For cnt As Integer = 0 To cable_count - 1
                    If (cableObject(cnt).flag = True) Then
                        Dim x_len As Double = returntofeetindex(cableObject(cnt).len, cableObject(cnt).lenunit)
                        Dim z_len As Double = returntofeetindex(cableObject(cnt).wid, cableObject(cnt).widunit)
                        Dim y_len As Double = 0.25
                        cableObject(cnt).x_cnt = (x_len * 2)
                        cableObject(cnt).y_cnt = (2)
                        cableObject(cnt).z_cnt = (z_len * 2)
                    End If
                Next
        End Select
    End Sub

    ''' <summary>
    ''' Each flagged grilobject takes its x and z counts from len and wid, with lunit and wunit,
    ''' scaled by 1, 1.5 or 2. Unlike tiles and cables, the vertical count rises from 2 at level 0
    ''' to 3 at levels 1 and 2.
    ''' </summary>
    Public Sub SetMeshParamforGril(ByVal id As Integer)
        Select Case id
            Case 0
                ' Indexes 0 through gril_count - 1 are read, so grilobject must hold at least that
                ' many entries; a count of 0 leaves everything untouched.
                For cnt As Integer = 0 To gril_count - 1
                    If (grilobject(cnt).flag = True) Then
                        Dim x_len As Double = returntofeetindex(grilobject(cnt).len, grilobject(cnt).lunit)
                        Dim z_len As Double = returntofeetindex(grilobject(cnt).wid, grilobject(cnt).wunit)
                        Dim y_len As Double = 0.25
                        grilobject(cnt).x_cnt = (x_len * 1)
                        grilobject(cnt).y_cnt = (2)
                        grilobject(cnt).z_cnt = (z_len * 1)
                    End If
                Next
            Case 1
                For cnt As Integer = 0 To gril_count - 1
                    If (grilobject(cnt).flag = True) Then
                        Dim x_len As Double = returntofeetindex(grilobject(cnt).len, grilobject(cnt).lunit)
                        Dim z_len As Double = returntofeetindex(grilobject(cnt).wid, grilobject(cnt).wunit)
                        Dim y_len As Double = 0.25
                        grilobject(cnt).x_cnt = (x_len * 1.5)
                        ' y_cnt becomes 3 at level 1 and stays 3 at level 2, while x and z keep
                        ' growing with the level.
                        grilobject(cnt).y_cnt = (3)
                        grilobject(cnt).z_cnt = (z_len * 1.5)
                    End If
                Next
            Case 2
                For cnt As Integer = 0 To gril_count - 1
                    If (grilobject(cnt).flag = True) Then
                        Dim x_len As Double = returntofeetindex(grilobject(cnt).len, grilobject(cnt).lunit)
                        Dim z_len As Double = returntofeetindex(grilobject(cnt).wid, grilobject(cnt).wunit)
                        Dim y_len As Double = 0.25
                        grilobject(cnt).x_cnt = (x_len * 2)
                        grilobject(cnt).y_cnt = (3)
                        grilobject(cnt).z_cnt = (z_len * 2)
                    End If
                Next
        End Select
    End Sub

End Class
