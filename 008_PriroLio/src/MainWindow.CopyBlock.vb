' Makes N offset copies of one block, which can be a box, a regular or irregular polygon, or a
' cylinder. Each copy is appended to the blockObject array and drawn on DesignSurface1. The source
' is found by name, selected, and loaded into the edit panel with editblockupdate, because later
' unit conversions read that panel's combo boxes. Each pass steps the plan position by dx and dz,
' creates the graphic with createBlockObject, copies the source's fields, then tests the copy for
' overlap and ceiling height. block_count, blockName.Text, the shared path pat and the surface
' selection advance after every attempt, and the first rejected copy ends the run.
Imports System.Drawing.Drawing2D
Imports System.Math
Imports System.Drawing.Printing
Imports RSFLib
Imports Welvoro.CoolSim
Imports Welvoro.Comm
Imports Welvoro.Comm.Graphics
Imports System.Runtime.Serialization.Formatters.Soap
Imports System.Runtime.Serialization.Formatters.Binary

Partial Public Class MainWindow
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' selectobj is matched by Name to choose the source block. dx and dz are multiplied by
    ''' convertGraphLength and added once per pass, so copies march further from the source each
    ''' time. dy is divided by convertGraphLength and rescaled to the source's elevation unit. It is
    ''' added to the source's own elevation, so every copy gets the same lift rather than a growing
    ''' one. N is the number of copies attempted; zero or less creates none, though the source still
    ''' ends up selected.
    ''' </summary>
    Public Sub copyTheBlock(ByVal selectobj As GraphicObjects.GraphicObject, ByVal dx As Double, ByVal dz As Double, ByVal dy As Double, ByVal N As Integer)
        Dim x As Integer
        Dim loopcount As Integer
        ' Only entries whose flag is set are compared, and the first name match becomes the
        ' source. Selecting its graphic and calling editblockupdate before any copying loads the
        ' edit-panel unit combos from this block, and the box and cylinder branches read those
        ' combos to convert stored values. If no name matches, Block_id keeps whatever value it
        ' already held, and that entry is copied instead.
        For x = 0 To block_count - 1
            If (blockObject(x).flag) Then
                If selectobj.Name = blockObject(x).name Then
                    Me.DesignSurface1.SelectedObject = blockObject(x).blockgraphicobject
                    editblockupdate()
                    Block_id = x
                    Exit For
                End If
            End If
        Next
        Dim gr_x As Double
        Dim gr_z As Double
        Dim gr_l As Double
        Dim gr_w As Double

        Dim dz_y1 As Double
        Dim dz_y2 As Double
        Dim dz_y3 As Double

        Dim gr_point As PointF()
        Dim sel_point As PointF()
        Dim sel_ind As Integer
        Dim sel_temp As Double
        Dim sel_count As Integer
        Dim short_length As Double
        Dim tempnum, sortval As Integer
        Dim temply As Double
        Dim tempby As Double

        ' Box branch. gr_x and gr_z start as the source's plan corner and gr_l, gr_w as its length
        ' and width. Each is scaled by convertGraphLength and passed through returnToFeet with the
        ' unit currently shown in the matching edit combo. For the corner, sdx or sdz divided by
        ' convertGraphLength is subtracted before snapToGrid, using 0 for x and 2 for z, the same
        ' pairing used when the copy's Xdist and Zdist are stored.
        If blockObject(Block_id).type = [CType].cub Then
                gr_x = blockObject(Block_id).cub.Xdist * convertGraphLength
                gr_z = blockObject(Block_id).cub.Zdist * convertGraphLength
                gr_l = blockObject(Block_id).cub.length * convertGraphLength
                gr_w = blockObject(Block_id).cub.width * convertGraphLength

                gr_x = snapToGrid(returnToFeet(gr_x, editblockXDistUnit.SelectedItem) - sdx / convertGraphLength, 0)
                gr_z = snapToGrid(returnToFeet(gr_z, editblockZDistUnit.SelectedItem) - sdz / convertGraphLength, 2)
                gr_l = returnToFeet(gr_l, editblockLenUnit.SelectedItem)
                gr_w = returnToFeet(gr_w, editblockWidUnit.SelectedItem)


                Dim bl, dist, dum_x As Double
                Dim dum_z As Integer
                Dim xind As Integer
                Dim joinflag As Boolean

                Dim lastblock_type, same_allignment_falg As Integer
                bl = Block_id
                ' dy is divided by convertGraphLength, then the Select multiplies it by the factor
                ' for the source's y unit index: 1, 12, 0.3048, 30.48 or 304.8. These are the
                ' numbers of feet, inches, metres, centimetres and millimetres in one foot. For
                ' example, with convertGraphLength 10, dy 20 and index 1, dy becomes 2 and then
                ' 24. An index outside 0 to 4 leaves the divided value as it is. The same ladder
                ' of factors recurs for other axes below.
                dy = dy / convertGraphLength
                Select Case blockObject(Block_id).cub.yunit
                    Case 0
                        dy = 1 * dy
                    Case 1
                        dy = 12 * dy
                    Case 2
                        dy = 0.3048 * dy
                    Case 3
                        dy = 30.48 * dy
                    Case 4
                        dy = 304.8 * dy
                End Select
                ' One copy per pass. gr_x and gr_z are never reset inside the loop, so pass k
                ' places its copy k steps of dx and dz (each times convertGraphLength) from the
                ' source. With dx 3 and convertGraphLength 10, the third copy is 90 surface units
                ' further along x.
                For loopcount = 0 To N - 1
                    dist = blockObject(Block_id).cub.length
                    dist = returnToFeet(dist, editblockLenUnit.SelectedItem)
                    gr_x = gr_x + dx * convertGraphLength
                    gr_z = gr_z + dz * convertGraphLength

                    ' The candidate name is Block_ plus block_count, the slot the copy will
                    ' occupy. If any entry from 0 to block_count - 1 already carries that name,
                    ' block_count + 1 is used instead. For example, with block_count 7 and an
                    ' existing Block_7, the copy is named Block_8 but still stored at index 7.
                    blockName.Text = "Block_" + block_count.ToString
                    For dum_z = 0 To block_count - 1
                        If blockName.Text = blockObject(dum_z).name Then
                            blockName.Text = "Block_" + (block_count + 1).ToString
                        End If
                    Next
                    Dim bln As Boolean
                    ' bln is True only when the source's loc is 1. It is handed to
                    ' createBlockObject as its last argument. The same loc value later switches
                    ' the height test from the room to the plenum.
                    If blockObject(Block_id).loc = 1 Then
                        bln = True
                    Else
                        bln = False
                    End If

                    ' Shape code 0 marks a box. Right after this call the new graphic is read from
                    ' gObject, and the current selection is treated as this copy when the test
                    ' region is built and when DeleteSelectedObject removes a rejected copy. The
                    ' call therefore has to leave both pointing at the new graphic.
                    createBlockObject(gr_x, gr_z, gr_l, gr_w, blockObject(Block_id).color, 0, blockName.Text, 0, blockObject(Block_id).poly.type, blockObject(Block_id).poly.pts, blockObject(Block_id).cyl.plane <> PLANEd.xy, blockObject(Block_id).cyl.plane, bln)


                    ' The copy goes into slot block_count, one past the last used index. Setting
                    ' flag makes it visible to flag-guarded name searches such as the one at the
                    ' top of this method. gObject.Count stores the slot index on the graphic
                    ' itself.
                    blockObject(block_count).flag = True

                    gObject.Count = block_count
                    blockObject(block_count).blockgraphicobject = gObject

                    blockObject(block_count).name = blockName.Text

                    blockObject(block_count).loc = blockObject(Block_id).loc 'building location
                    blockObject(block_count).new_loc = blockObject(Block_id).new_loc 'whether block is new or not

                    ' Only blocks whose new_loc is 3 get an extra text object. It is placed at the
                    ' graphic's X and Y, carries the same slot index in Count, and is added to
                    ' drawingObjects. Invalidate makes the surface repaint so the label shows. If
                    ' the copy is later rejected, the rejection path deletes this label along with
                    ' the graphic.
                    If blockObject(block_count).new_loc = 3 Then
                        blockObject(block_count).textobject = addText(blockObject(block_count).blockgraphicobject.X, blockObject(block_count).blockgraphicobject.Y)
                        blockObject(block_count).textobject.Count = block_count
                        blockObject(block_count).textobject.Type = "GRID"
                        blockObject(block_count).textobject.Name = "PDUB"
                        DesignSurface1.drawingObjects.Add(blockObject(block_count).textobject)
                        DesignSurface1.Invalidate()
                    End If

                    ' Visibility, type and the box's length, width and height are taken unchanged
                    ' from the source. Only the plan position and the elevation differ between
                    ' source and copy.
                    blockObject(block_count).visibility = blockObject(Block_id).visibility
                    blockObject(block_count).type = [CType].cub

                    blockObject(block_count).cub.length = blockObject(Block_id).cub.length
                    blockObject(block_count).cub.width = blockObject(Block_id).cub.width
                    blockObject(block_count).cub.height = blockObject(Block_id).cub.height


                    ' Xdist is rebuilt from the stepped surface position. sdx is removed, the
                    ' result is divided by convertGraphLength and snapped, and it is then rescaled
                    ' to the source's x unit. Example: gr_x 150, sdx 0 and convertGraphLength 10
                    ' give 15 feet; if snapToGrid leaves that value as it is, unit index 2 stores
                    ' 4.572.
                    xind = blockObject(Block_id).cub.xUnit
                    blockObject(block_count).cub.Xdist = snapToGrid((gr_x - sdx) / convertGraphLength, 0)
                    Select Case xind
                        Case 0
                            blockObject(block_count).cub.Xdist = 1 * blockObject(block_count).cub.Xdist
                        Case 1
                            blockObject(block_count).cub.Xdist = 12 * blockObject(block_count).cub.Xdist
                        Case 2
                            blockObject(block_count).cub.Xdist = 0.3048 * blockObject(block_count).cub.Xdist
                        Case 3
                            blockObject(block_count).cub.Xdist = 30.48 * blockObject(block_count).cub.Xdist
                        Case 4
                            blockObject(block_count).cub.Xdist = 304.8 * blockObject(block_count).cub.Xdist
                    End Select

                    ' dy is already in the y unit, so the elevation is simply the source's Ydist
                    ' plus dy. All copies therefore share one height rather than stacking upward.
                    blockObject(block_count).cub.Ydist = blockObject(Block_id).cub.Ydist + dy

                    ' Zdist follows the same path as Xdist, using gr_z, sdz, snap mode 2 and the
                    ' source's z unit.
                    blockObject(block_count).cub.Zdist = snapToGrid((gr_z - sdz) / convertGraphLength, 2)
                    Select Case blockObject(Block_id).cub.zUnit
                        Case 0
                            blockObject(block_count).cub.Zdist = 1 * blockObject(block_count).cub.Zdist
                        Case 1
                            blockObject(block_count).cub.Zdist = 12 * blockObject(block_count).cub.Zdist
                        Case 2
                            blockObject(block_count).cub.Zdist = 0.3048 * blockObject(block_count).cub.Zdist
                        Case 3
                            blockObject(block_count).cub.Zdist = 30.48 * blockObject(block_count).cub.Zdist
                        Case 4
                            blockObject(block_count).cub.Zdist = 304.8 * blockObject(block_count).cub.Zdist
                    End Select


                    ' The copy takes the source's unit indices, which is also what Xdist, Ydist
                    ' and Zdist were just scaled into. The stored numbers and their units must
                    ' agree for returntofeetindex to read them back correctly in the height test
                    ' below.
                    blockObject(block_count).cub.lUnit = blockObject(Block_id).cub.lUnit
                    blockObject(block_count).cub.wUnit = blockObject(Block_id).cub.wUnit
                    blockObject(block_count).cub.hUnit = blockObject(Block_id).cub.hUnit
                    blockObject(block_count).cub.xUnit = blockObject(Block_id).cub.xUnit
                    blockObject(block_count).cub.yunit = blockObject(Block_id).cub.yunit
                    blockObject(block_count).cub.zUnit = blockObject(Block_id).cub.zUnit


                    ' Heat, flow, their units and the display fields are copied as they are, so
                    ' each copy carries the same load as the source.
                    blockObject(block_count).heat = blockObject(Block_id).heat
                    blockObject(block_count).heatUnit = blockObject(Block_id).heatUnit
                    blockObject(block_count).flow = blockObject(Block_id).flow
                    blockObject(block_count).flowUnit = blockObject(Block_id).flowUnit
                    blockObject(block_count).color = blockObject(Block_id).color
                    blockObject(block_count).fill = blockObject(Block_id).fill
                    blockObject(block_count).visible = blockObject(Block_id).visible


                    ' yc is the copy's base elevation in feet, and htc is its top: height in feet
                    ' plus yc, rounded to 3 decimals. rc is the room height in feet. When
                    ' Retplenum is set, the return plenum height is added to it, raising the
                    ' ceiling used by the test.
                    Dim yc, rc, htc As Double
                    yc = returntofeetindex(blockObject(block_count).cub.Ydist, blockObject(block_count).cub.yunit)
                    htc = Round(returntofeetindex(blockObject(block_count).cub.height, blockObject(block_count).cub.hUnit) + yc, 3)
                    rc = returnToFeet(objRoom.RoomHeight, objRoom.RoomHUnit)
                    If objRoom.Retplenum = True Then
                        rc = rc + returntofeetindex(objRoom.RetPlenumhtinput, objRoom.RetPlenumhtunit)
                    End If
                    ' The test region is the bounding rectangle of the current selection, which at
                    ' this point is the copy just created. pat is a shared path, so it is reset
                    ' before each use; otherwise earlier outlines would be merged into the region.
                    Dim reg As Region
                    Dim g As GraphicObjects.GraphicObject
                    g = Me.DesignSurface1.SelectedObject
                    Me.pat.Reset()
                    Me.pat.AddRectangle(New Rectangle(g.X, g.Y, g.Width, g.Height))
                    reg = New Region(Me.pat)
                    ' For a block at loc 1 the limit becomes the plenum height, and yc is taken
                    ' back out of htc, so only the block's own height is compared. Example: plenum
                    ' 2 ft and a block 1.5 ft tall sitting at 9 ft gives htc 1.5 against rc 2,
                    ' which passes.
                    If blockObject(block_count).loc = 1 Then
                        rc = Round(returnToFeet(objRoom.PlenumHeight, objRoom.RoomPUnit), 3)
                        htc = htc - yc
                    End If
                    ' The copy is rejected if intersect reports an overlap, or if 1 - rc/htc
                    ' exceeds 0.0001, meaning the top rises above the limit by more than a
                    ' hundredth of a percent of htc. With rc 10, htc 10.002 gives about 0.0002 and
                    ' fails, while htc 10.001 gives about 0.0001 minus a little and passes. When
                    ' htc is 0 and rc is positive, the Double division yields infinity and the
                    ' height part does not fire.
                    If intersect(reg, -1, block_count, -1, -1, -1, -1, -1, -1, copy_intersect) = True Or _
                    1 - rc / htc > 0.0001 Then
                        ' On rejection, the copy's graphic and any label are removed from the
                        ' surface and its slot is flagged off. block_count still advances, so that
                        ' slot stays consumed and the next default name moves on. The edit panel
                        ' is hidden, and Exit For abandons the remaining passes; copies made on
                        ' earlier passes are kept.
                        MsgBox(" Newly created block is either out of Room or intersecting with other objects", MsgBoxStyle.Information)
                        Me.DesignSurface1.DeleteSelectedObject()
                        If blockObject(block_count).textobject IsNot Nothing Then
                            Me.DesignSurface1.DeleteObject(blockObject(block_count).textobject)
                        End If
                        Me.DesignSurface1.SelectedObject = Nothing
                        blockObject(block_count).flag = False
                        block_count = block_count + 1
                        Me.blockName.Text = "Block_" + block_count.ToString
                        Me.DesignSurface1.SelectedObject = Nothing
                        Me.editPanel.Visible = False
                        reg.Dispose()
                        Exit For
                    End If
                    ' The region is disposed on both paths because each pass allocates a new one.
                    reg.Dispose()

                    ' After a successful copy, the count moves past the new slot, blockName shows
                    ' the next default name, and the copy becomes the selection. editblockupdate
                    ' then reloads the edit panel from the copy. Because the copy shares the
                    ' source's units, the combos read on the next pass still match the source's
                    ' units.
                    block_count = block_count + 1
                    Me.blockName.Text = "Block_" + block_count.ToString
                    Me.DesignSurface1.SelectedObject = blockObject(block_count - 1).blockgraphicobject
                    editblockupdate()

                Next loopcount
            End If


            ' Polygon branch. poly.type 0 is the regular shape described by the reg fields; any
            ' other value takes the irregular path, which copies vertex lists point by point.
            If blockObject(Block_id).type = [CType].poly Then
                If blockObject(Block_id).poly.type = 0 Then
                    Dim npts As Integer
                    Dim reg_sortpts() As Double
                    Dim reg_obj As PointF()
                    Dim lastCopyPts() As PointF
                    ' gr_x, gr_z and gr_l are first taken from reg's start point and length and
                    ' converted with their stored unit indices. gr_w is set equal to gr_l. gr_x
                    ' and gr_z are then replaced by the selected outline's first point a few steps
                    ' further down.
                    gr_x = blockObject(Block_id).poly.reg.startX * convertGraphLength
                    gr_z = blockObject(Block_id).poly.reg.startz * convertGraphLength
                    gr_l = blockObject(Block_id).poly.reg.length * convertGraphLength
                    gr_w = blockObject(Block_id).poly.reg.length * convertGraphLength

                    gr_x = returntofeetindex(gr_x, blockObject(Block_id).poly.reg.sXUnit)
                    gr_z = returntofeetindex(gr_z, blockObject(Block_id).poly.reg.sZUnit)
                    gr_l = returntofeetindex(gr_l, blockObject(Block_id).poly.reg.lUnit)
                    gr_w = gr_l

                    ' npts comes from reg.num through CInt, and reg_obj and lastCopyPts are sized
                    ' to it. Every per-point loop below reads npts points from whichever outline
                    ' is in use, so that outline must hold at least that many.
                    npts = CInt(blockObject(Block_id).poly.reg.num)

                    ReDim reg_obj(npts - 1)
                    ReDim lastCopyPts(npts - 1)


                    Dim regtemp As Double = Me.DesignSurface1.SelectedObject.pts(0).X
                    Dim ptloop As Integer
                    Dim bl As Integer
                    bl = Block_id
                    ' The stepping start is the selected graphic's first point, measured from
                    ' Origin_x and Origin_y in surface units. This is the value that dx and dz are
                    ' added to on each pass.
                    gr_x = Me.DesignSurface1.SelectedObject.pts(0).X - Origin_x
                    gr_z = Me.DesignSurface1.SelectedObject.pts(0).Y - Origin_y


                    ' Same dy conversion as the box branch, using the start point's y unit index
                    ' sYUnit.
                    dy = dy / convertGraphLength
                    Select Case blockObject(Block_id).poly.reg.sYUnit
                        Case 0
                            dy = 1 * dy
                        Case 1
                            dy = 12 * dy
                        Case 2
                            dy = 0.3048 * dy
                        Case 3
                            dy = 30.48 * dy
                        Case 4
                            dy = 304.8 * dy
                    End Select

                    For loopcount = 0 To N - 1

                        ' reg_sortpts is re-dimensioned on every pass. It then receives the X
                        ' values of the chosen outline, and Array.Sort puts them in ascending
                        ' order.
                        ReDim reg_sortpts(0 To npts - 1)

                        ' When nothing is selected, the points saved on the previous pass
                        ' (lastCopyPts) are used. On the first pass lastCopyPts holds npts points, all
                        ' at (0, 0).
                        If Not Me.DesignSurface1.SelectedObject Is Nothing Then
                            reg_obj = Me.DesignSurface1.SelectedObject.pts
                        Else
                            reg_obj = lastCopyPts
                        End If
                        For ptloop = 0 To npts - 1
                            reg_sortpts(ptloop) = reg_obj(ptloop).X
                        Next
                        Array.Sort(reg_sortpts)

                        ' Stepping accumulates as in the box branch: pass k sits k times dx and
                        ' dz, scaled by convertGraphLength, from the selected outline's first
                        ' point.
                        gr_x = gr_x + dx * convertGraphLength
                        gr_z = gr_z + dz * convertGraphLength

                        ' The source's reg values and unit indices are read into locals once per
                        ' pass. They are written into the copy unchanged, except for the start
                        ' point, which comes from the stepped position.
                        Dim sblength As Double = blockObject(Block_id).poly.reg.length
                        Dim sblengthU As Integer = blockObject(Block_id).poly.reg.lUnit
                        Dim sbheight As Double = blockObject(Block_id).poly.reg.height
                        Dim sbheightU As Integer = blockObject(Block_id).poly.reg.hUnit
                        Dim sstartX As Double = blockObject(Block_id).poly.reg.startX
                        Dim sstartXU As Integer = blockObject(Block_id).poly.reg.sXUnit
                        Dim sstartY As Double = blockObject(Block_id).poly.reg.StartY
                        Dim sstartYU As Integer = blockObject(Block_id).poly.reg.sYUnit
                        Dim sstartz As Double = blockObject(Block_id).poly.reg.startz
                        Dim sstartZU As Integer = blockObject(Block_id).poly.reg.sZUnit

                        ' Same naming rule as the box branch. The name is stored in the slot
                        ' before createBlockObject, which takes it from there.
                        blockName.Text = "Block_" + block_count.ToString
                        For i = 0 To block_count - 1
                            If blockName.Text = blockObject(i).name Then
                                blockName.Text = "Block_" + (block_count + 1).ToString
                            End If
                        Next

                        blockObject(block_count).name = blockName.Text

                        Dim bln As Boolean
                        If blockObject(Block_id).loc = 1 Then
                            bln = True
                        Else
                            bln = False
                        End If

                        ' Shape code 2 marks a polygon. npts, the source's poly type and its
                        ' points are passed along with the stepped gr_x and gr_z. The graphic
                        ' produced is again read from gObject right afterwards.
                        createBlockObject(gr_x, gr_z, gr_l, gr_w, blockObject(Block_id).color, 2, blockObject(block_count).name _
                            , npts, blockObject(Block_id).poly.type, blockObject(Block_id).poly.pts, blockObject(Block_id).cyl.vert, blockObject(Block_id).cyl.plane, bln)

                        blockObject(block_count).flag = True

                        gObject.Count = block_count

                        blockObject(block_count).blockgraphicobject = gObject

                        blockObject(block_count).loc = blockObject(Block_id).loc 'building location
                        blockObject(block_count).new_loc = blockObject(Block_id).new_loc 'whether block is new or not
                        blockObject(block_count).visibility = blockObject(Block_id).visibility

                        ' The copy's reg records npts, the source's height and length, and a start
                        ' point equal to the stepped surface position divided by
                        ' convertGraphLength. StartY is the source's value plus dy, so all copies
                        ' share one lift.
                        blockObject(block_count).type = [CType].poly
                        blockObject(block_count).poly.reg.num = npts
                        blockObject(block_count).poly.reg.height = sbheight
                        blockObject(block_count).poly.reg.length = sblength
                        blockObject(block_count).poly.reg.startX = gr_x / convertGraphLength
                        blockObject(block_count).poly.reg.StartY = sstartY + dy
                        blockObject(block_count).poly.reg.startz = gr_z / convertGraphLength
                        blockObject(block_count).poly.reg.sXUnit = sstartXU
                        blockObject(block_count).poly.reg.sYUnit = sstartYU
                        blockObject(block_count).poly.reg.sZUnit = sstartZU
                        blockObject(block_count).poly.reg.hUnit = sbheightU
                        blockObject(block_count).poly.reg.lUnit = sblengthU


                        blockObject(block_count).heat = blockObject(Block_id).heat
                        blockObject(block_count).heatUnit = blockObject(Block_id).heatUnit
                        blockObject(block_count).flow = blockObject(Block_id).flow
                        blockObject(block_count).flowUnit = blockObject(Block_id).flowUnit
                        blockObject(block_count).color = blockObject(Block_id).color
                        blockObject(block_count).fill = blockObject(Block_id).fill
                        blockObject(block_count).visible = blockObject(Block_id).visible


                        ' The start point is finished in two steps. First sdx or sdz, divided by
                        ' convertGraphLength, is subtracted and the result snapped. Then
                        ' returnUsingUnit expresses it in sXUnit or sZUnit. Snapping therefore
                        ' happens on the feet value, before the unit change.
                        blockObject(block_count).poly.reg.startX = snapToGrid(blockObject(block_count).poly.reg.startX - sdx / convertGraphLength, 0)
                        blockObject(block_count).poly.reg.startz = snapToGrid(blockObject(block_count).poly.reg.startz - sdz / convertGraphLength, 2)
                        blockObject(block_count).poly.reg.startX = returnUsingUnit(blockObject(block_count).poly.reg.startX, blockObject(block_count).poly.reg.sXUnit)
                        blockObject(block_count).poly.reg.startz = returnUsingUnit(blockObject(block_count).poly.reg.startz, blockObject(block_count).poly.reg.sZUnit)

                        ' Same ceiling test as the box branch. StartY in its unit is the base, and
                        ' reg.height is added to give the top.
                        Dim yc, rc, htc As Double
                        yc = returntofeetindex(blockObject(block_count).poly.reg.StartY, blockObject(block_count).poly.reg.sYUnit)
                        htc = Round(returntofeetindex(blockObject(block_count).poly.reg.height, blockObject(block_count).poly.reg.hUnit) + yc, 3)
                        rc = returnToFeet(objRoom.RoomHeight, objRoom.RoomHUnit)
                        Dim reg As Region
                        ' lastCopyPts keeps this copy's outline, so the next pass still has points if
                        ' the selection is empty.
                        lastCopyPts = Me.DesignSurface1.SelectedObject.pts
                        ' The region is the selected polygon's own outline rather than a bounding
                        ' rectangle, so overlap is judged on the true shape.
                        Me.pat.Reset()
                        Me.pat.AddPolygon(Me.DesignSurface1.SelectedObject.pts)
                        reg = New Region(Me.pat)
                        If blockObject(block_count).loc = 1 Then
                            rc = Round(returnToFeet(objRoom.PlenumHeight, objRoom.RoomPUnit), 3)
                            htc = htc - yc
                        End If
                        ' Same rejection rule and cleanup as the box branch, with no label to
                        ' remove.
                        If intersect(reg, -1, block_count, -1, -1, -1, -1, -1, -1, copy_intersect) = True Or _
                        1 - rc / htc > 0.0001 Then
                            MsgBox(" Newly created block is either out of Room or intersecting with other objects", MsgBoxStyle.Information)
                            Me.DesignSurface1.DeleteSelectedObject()
                            Me.DesignSurface1.SelectedObject = Nothing
                            blockObject(block_count).flag = False
                            block_count = block_count + 1
                            Me.blockName.Text = "Block_" + block_count.ToString
                            Me.DesignSurface1.SelectedObject = Nothing
                            Me.editPanel.Visible = False
                            reg.Dispose()
                            Exit For
                        End If
                        reg.Dispose()

                        ' Success path as in the box branch: the count advances and the copy is
                        ' selected. That makes the next pass read its points from this copy.
                        block_count = block_count + 1
                        Me.blockName.Text = "Block_" + block_count.ToString
                        Me.DesignSurface1.SelectedObject = blockObject(block_count - 1).blockgraphicobject

                        editblockupdate()


                    Next loopcount
                Else 'irregular polygon
                    ' Irregular branch. Irreg_pts holds the outline being stepped from.
                    ' areaIrreg_pts keeps the last created copy's outline for passes where nothing
                    ' is selected; on the first pass it holds npts points at (0, 0).
                    Dim npts As Integer = blockObject(Block_id).poly.irreg.num
                    Dim Irreg_pts(npts - 1) As PointF
                    Dim areaIrreg_pts(npts - 1) As PointF
                    Dim i, j As Integer
                    Dim irregTemp As Double
                    Dim bl As Integer
                    bl = Block_id

                    ' gr_x and gr_z take the selected outline's first point in surface coordinates
                    ' and are not stepped inside the loop. Each copy's shift is carried by its own
                    ' points instead.
                    gr_x = Me.DesignSurface1.SelectedObject.pts(0).X
                    gr_z = Me.DesignSurface1.SelectedObject.pts(0).Y

                    ' dy is converted with the first vertex's y unit, but it is then added to
                    ' every vertex's y. Each of those vertices keeps its own yunit.
                    dy = dy / convertGraphLength
                    Select Case blockObject(Block_id).poly.irreg.vert(0).yunit
                        Case 0
                            dy = 1 * dy
                        Case 1
                            dy = 12 * dy
                        Case 2
                            dy = 0.3048 * dy
                        Case 3
                            dy = 30.48 * dy
                        Case 4
                            dy = 304.8 * dy
                    End Select

                    For loopcount = 0 To N - 1
                        Dim k As Integer
                        ' ptx_compare2 is a fresh array on each pass. It is filled with the
                        ' outline's X values and sorted in ascending order.
                        Dim ptx_compare2(npts - 1) As Double

                        If Not Me.DesignSurface1.SelectedObject Is Nothing Then
                            Irreg_pts = Me.DesignSurface1.SelectedObject.pts
                        Else
                            Irreg_pts = areaIrreg_pts
                        End If
                        For j = 0 To npts - 1
                            ptx_compare2(j) = Irreg_pts(j).X
                        Next
                        Array.Sort(ptx_compare2)

                        ' The copy's points are the current outline shifted by dx and dz times
                        ' convertGraphLength. After each success the outline is the previous copy,
                        ' so copies step from one another. With convertGraphLength 10 and dx 2,
                        ' each point moves 20 surface units per copy, and the third copy sits 60
                        ' units right of the source.
                        ReDim blockObject(block_count).poly.pts(npts - 1)
                        For k = 0 To npts - 1
                            blockObject(block_count).poly.pts(k).X = (Irreg_pts(k).X + dx * convertGraphLength)
                            blockObject(block_count).poly.pts(k).Y = (Irreg_pts(k).Y + dz * convertGraphLength)
                        Next

                        blockName.Text = "Block_" + block_count.ToString
                        For i = 0 To block_count - 1
                            If blockName.Text = blockObject(i).name Then
                                blockName.Text = "Block_" + (block_count + 1).ToString
                            End If
                        Next

                        blockObject(block_count).name = blockName.Text

                        Dim bln As Boolean
                        If blockObject(Block_id).loc = 1 Then
                            bln = True
                        Else
                            bln = False
                        End If


                        ' The copy's own shifted points and its cyl.plane are passed.
                        ' createBlockObject must build the graphic from those points, since gr_x
                        ' and gr_z stay fixed across passes.
                        createBlockObject(gr_x, gr_z, gr_l, gr_w, blockObject(Block_id).color, 2, blockObject(block_count).name, npts, blockObject(Block_id).poly.type, blockObject(block_count).poly.pts, blockObject(Block_id).cyl.vert, blockObject(block_count).cyl.plane, bln)

                        ' Each vertex is stored as its offset from Origin_x and Origin_y divided
                        ' by convertGraphLength, then put into the source vertex's x or z unit
                        ' with returnUsingUnit. For example, X 250 with Origin_x 50 and
                        ' convertGraphLength 10 gives 20 before the unit change. y is the source
                        ' vertex's y plus dy.
                        ReDim blockObject(block_count).poly.irreg.vert(npts - 1)
                        For k = 0 To npts - 1
                            blockObject(block_count).poly.irreg.vert(k).x = (blockObject(block_count).poly.pts(k).X - Origin_x) / convertGraphLength
                            blockObject(block_count).poly.irreg.vert(k).z = (blockObject(block_count).poly.pts(k).Y - Origin_y) / convertGraphLength
                            blockObject(block_count).poly.irreg.vert(k).xunit = blockObject(Block_id).poly.irreg.vert(k).xunit
                            blockObject(block_count).poly.irreg.vert(k).zunit = blockObject(Block_id).poly.irreg.vert(k).zunit
                            blockObject(block_count).poly.irreg.vert(k).y = blockObject(Block_id).poly.irreg.vert(k).y + dy
                            blockObject(block_count).poly.irreg.vert(k).yunit = blockObject(Block_id).poly.irreg.vert(k).yunit
                            blockObject(block_count).poly.irreg.vert(k).z = (blockObject(block_count).poly.pts(k).Y - Origin_y) / convertGraphLength
                            blockObject(block_count).poly.irreg.vert(k).x = returnUsingUnit(blockObject(block_count).poly.irreg.vert(k).x, blockObject(block_count).poly.irreg.vert(k).xunit)
                            blockObject(block_count).poly.irreg.vert(k).z = returnUsingUnit(blockObject(block_count).poly.irreg.vert(k).z, blockObject(block_count).poly.irreg.vert(k).zunit)
                        Next

                        ' Any dummyblock graphic still on the surface is deleted and the reference
                        ' cleared before the copy is registered.
                        If Not dummyblock Is Nothing Then
                            Me.DesignSurface1.DeleteObject(dummyblock)
                            dummyblock = Nothing
                        End If
                        blockObject(block_count).flag = True

                        gObject.Count = block_count
                        ' areaIrreg_pts takes the new graphic's points. If the selection is empty
                        ' on the next pass, stepping continues from this copy instead of the
                        ' zero-filled start.
                        areaIrreg_pts = gObject.pts

                        blockObject(block_count).blockgraphicobject = gObject

                        blockObject(block_count).loc = blockObject(Block_id).loc 'building location
                        blockObject(block_count).new_loc = blockObject(Block_id).new_loc 'whether block is new or not
                        blockObject(block_count).visibility = blockObject(Block_id).visibility


                        blockObject(block_count).type = [CType].poly

                        ' The copy's poly.type is set to 1, whatever the source held, so it is
                        ' treated as irregular. num and the height fields come from the source.
                        blockObject(block_count).poly.type = 1
                        blockObject(block_count).poly.irreg.num = npts

                        blockObject(block_count).poly.irreg.height = blockObject(Block_id).poly.irreg.height
                        blockObject(block_count).poly.irreg.hunit = blockObject(Block_id).poly.irreg.hunit


                        blockObject(block_count).heat = blockObject(Block_id).heat
                        blockObject(block_count).heatUnit = blockObject(Block_id).heatUnit
                        blockObject(block_count).flow = blockObject(Block_id).flow
                        blockObject(block_count).flowUnit = blockObject(Block_id).flowUnit
                        blockObject(block_count).color = blockObject(Block_id).color
                        blockObject(block_count).fill = blockObject(Block_id).fill
                        blockObject(block_count).visible = blockObject(Block_id).visible

                        ' Ceiling test as in the other branches. The first vertex's y serves as
                        ' the base, and irreg.height in hunit gives the extent.
                        Dim yc, rc, htc As Double
                        yc = returntofeetindex(blockObject(block_count).poly.irreg.vert(0).y, blockObject(block_count).poly.irreg.vert(0).yunit)
                        htc = Round(returntofeetindex(blockObject(block_count).poly.irreg.height, blockObject(block_count).poly.irreg.hunit) + yc, 3)
                        rc = returnToFeet(objRoom.RoomHeight, objRoom.RoomHUnit)
                        Dim reg As Region
                        Me.pat.Reset()
                        Me.pat.AddPolygon(Me.DesignSurface1.SelectedObject.pts)
                        reg = New Region(Me.pat)
                        If blockObject(block_count).loc = 1 Then
                            rc = Round(returnToFeet(objRoom.PlenumHeight, objRoom.RoomPUnit), 3)
                            htc = htc - yc
                        End If
                        ' Same rejection rule and cleanup as the regular polygon path, judged on
                        ' the selected outline.
                        If intersect(reg, -1, block_count, -1, -1, -1, -1, -1, -1, copy_intersect) = True Or _
                        1 - rc / htc > 0.0001 Then
                            MsgBox(" Newly created block is either out of Room or intersecting with other objects", MsgBoxStyle.Information)
                            Me.DesignSurface1.DeleteSelectedObject()
                            Me.DesignSurface1.SelectedObject = Nothing
                            blockObject(block_count).flag = False
                            block_count = block_count + 1
                            Me.blockName.Text = "Block_" + block_count.ToString
                            Me.DesignSurface1.SelectedObject = Nothing
                            Me.editPanel.Visible = False
                            reg.Dispose()
                            Exit For
                        End If
                        reg.Dispose()

                        ' On success the copy becomes the selection, so the next pass steps its
                        ' points from this copy.
                        block_count = block_count + 1
                        Me.blockName.Text = "Block_" + block_count.ToString
                        Me.DesignSurface1.SelectedObject = blockObject(block_count - 1).blockgraphicobject

                        editblockupdate()
                    Next loopcount
                End If
            End If

            ' Cylinder branch. When vert is True the cylinder is upright and its footprint is a
            ' circle. Otherwise plane chooses between the xy orientation and the remaining one. In
            ' every case gr_x and gr_z end up as the top-left corner of the footprint in surface
            ' units, and gr_l, gr_w as its extent.
            If blockObject(Block_id).type = [CType].cyl Then
                Dim gr_yup As Double
                If blockObject(Block_id).cyl.vert = True Then
                    ' The radius is converted to feet with the radius combo, rescaled by the
                    ' x-centre combo's index, and subtracted from Xcent. That gives the left edge
                    ' in Xcent's unit, which is then converted back to feet and surface units
                    ' below. Example: Xcent 10 ft, Rad 1 ft and convertGraphLength 10 give 9 and
                    ' then gr_x 90.
                    gr_x = blockObject(Block_id).cyl.Rad
                    gr_x = returnToFeet(gr_x, editBlockRadUnit.SelectedItem)
                    Dim unitloc As Integer
                    unitloc = editBlockXcentUnit.SelectedIndex
                    Dim bl As Integer
                    bl = Block_id
                    Select Case unitloc
                        Case 0
                            gr_x = 1 * gr_x
                        Case 1
                            gr_x = 12 * gr_x
                        Case 2
                            gr_x = 0.3048 * gr_x
                        Case 3
                            gr_x = 30.48 * gr_x
                        Case 4
                            gr_x = 304.8 * gr_x
                    End Select
                    gr_x = blockObject(Block_id).cyl.Xcent - gr_x

                    ' Same construction along z: zcent minus the radius, rescaled with the
                    ' z-centre combo's index, gives the top edge of the circle's bounding square.
                    gr_z = blockObject(Block_id).cyl.Rad
                    gr_z = returnToFeet(gr_z, editBlockRadUnit.SelectedItem)
                    unitloc = editBlockZcentUnit.SelectedIndex
                    Select Case unitloc
                        Case 0
                            gr_z = 1 * gr_z
                        Case 1
                            gr_z = 12 * gr_z
                        Case 2
                            gr_z = 0.3048 * gr_z
                        Case 3
                            gr_z = 30.48 * gr_z
                        Case 4
                            gr_z = 304.8 * gr_z
                    End Select
                    gr_z = blockObject(Block_id).cyl.zcent - gr_z

                    ' Length and width are both the diameter, so the bounding square is passed in
                    ' surface units after the radius combo's conversion.
                    gr_l = 2 * blockObject(Block_id).cyl.Rad
                    gr_w = 2 * blockObject(Block_id).cyl.Rad
                    gr_x = returnToFeet(gr_x, editBlockXcentUnit.SelectedItem) * convertGraphLength
                    gr_z = returnToFeet(gr_z, editBlockZcentUnit.SelectedItem) * convertGraphLength
                    gr_l = returnToFeet(gr_l, editBlockRadUnit.SelectedItem) * convertGraphLength
                    gr_w = returnToFeet(gr_w, editBlockRadUnit.SelectedItem) * convertGraphLength

                    Dim dist, dum_x As Double
                    Dim dum_z As Integer
                    Dim pt1, pt2 As Single
                    Dim joinflag As Boolean

                    Dim lastblock_type, same_allignment_falg As Integer
                    ' Same dy conversion, using the cylinder's yUnit.
                    dy = dy / convertGraphLength
                    Select Case blockObject(Block_id).cyl.yUnit
                        Case 0
                            dy = 1 * dy
                        Case 1
                            dy = 12 * dy
                        Case 2
                            dy = 0.3048 * dy
                        Case 3
                            dy = 30.48 * dy
                        Case 4
                            dy = 304.8 * dy
                    End Select
                    For loopcount = 0 To N - 1
                        Dim bln As Boolean
                        dist = blockObject(Block_id).cyl.Rad
                        dist = returnToFeet(dist, editBlockRadUnit.SelectedItem)
                        Dim unitloc1 As Integer
                        unitloc1 = editBlockXcentUnit.SelectedIndex
                        Select Case unitloc1
                            Case 0
                                dist = 1 * dist
                            Case 1
                                dist = 12 * dist
                            Case 2
                                dist = 0.3048 * dist
                            Case 3
                                dist = 30.48 * dist
                            Case 4
                                dist = 304.8 * dist
                        End Select

                        ' Only the corner is stepped. The centre is rebuilt from it for each copy
                        ' below.
                        gr_x = gr_x + dx * convertGraphLength
                        gr_z = gr_z + dz * convertGraphLength

                        blockName.Text = "Block_" + block_count.ToString
                        For dum_z = 0 To block_count - 1
                            If blockName.Text = blockObject(dum_z).name Then
                                blockName.Text = "Block_" + (block_count + 1).ToString
                            End If
                        Next
                        blockObject(block_count).name = blockName.Text

                        If blockObject(Block_id).loc = 1 Then
                            bln = True
                        Else
                            bln = False
                        End If
                        ' Shape code 1 marks a cylinder. The source's vert and plane flags are
                        ' passed so the graphic matches its orientation.
                        createBlockObject(gr_x, gr_z, gr_l, gr_w, blockObject(Block_id).color, 1, blockName.Text, 0, blockObject(Block_id).poly.type, blockObject(Block_id).poly.pts, blockObject(Block_id).cyl.vert, blockObject(Block_id).cyl.plane, bln)
                        blockObject(block_count).flag = True
                        gObject.Count = block_count
                        blockObject(block_count).blockgraphicobject = gObject
                        blockObject(block_count).name = blockName.Text

                        blockObject(block_count).loc = blockObject(Block_id).loc 'building location
                        blockObject(block_count).new_loc = blockObject(Block_id).new_loc 'whether block is new or not
                        blockObject(block_count).visibility = blockObject(Block_id).visibility

                        blockObject(block_count).type = [CType].cyl

                        blockObject(block_count).cyl.height = blockObject(Block_id).cyl.height
                        dist = blockObject(Block_id).cyl.Rad
                        dist = returnToFeet(dist, editBlockRadUnit.SelectedItem)
                        ' The centre is recovered as the stepped edge plus the radius. Continuing
                        ' the example with dx 3: gr_x becomes 120, and Xcent = (120 + 10) / 10 =
                        ' 13 feet, which is then scaled into the source's x unit. dist is the
                        ' radius in feet from the radius combo.
                        blockObject(block_count).cyl.Xcent = (gr_x + dist * convertGraphLength) / convertGraphLength
                        Select Case blockObject(Block_id).cyl.xUnit
                            Case 0
                                blockObject(block_count).cyl.Xcent = 1 * blockObject(block_count).cyl.Xcent
                            Case 1
                                blockObject(block_count).cyl.Xcent = 12 * blockObject(block_count).cyl.Xcent
                            Case 2
                                blockObject(block_count).cyl.Xcent = 0.3048 * blockObject(block_count).cyl.Xcent
                            Case 3
                                blockObject(block_count).cyl.Xcent = 30.48 * blockObject(block_count).cyl.Xcent
                            Case 4
                                blockObject(block_count).cyl.Xcent = 304.8 * blockObject(block_count).cyl.Xcent
                        End Select
                        ' Ycent is first the source's centre height, and dy is added once zcent
                        ' has been set, so every copy gets the same lift.
                        blockObject(block_count).cyl.Ycent = blockObject(Block_id).cyl.Ycent
                        dist = blockObject(Block_id).cyl.Rad
                        dist = returnToFeet(dist, editBlockRadUnit.SelectedItem)
                        blockObject(block_count).cyl.zcent = (gr_z + dist * convertGraphLength) / convertGraphLength
                        Select Case blockObject(Block_id).cyl.zunit
                            Case 0
                                blockObject(block_count).cyl.zcent = 1 * blockObject(block_count).cyl.zcent
                            Case 1
                                blockObject(block_count).cyl.zcent = 12 * blockObject(block_count).cyl.zcent
                            Case 2
                                blockObject(block_count).cyl.zcent = 0.3048 * blockObject(block_count).cyl.zcent
                            Case 3
                                blockObject(block_count).cyl.zcent = 30.48 * blockObject(block_count).cyl.zcent
                            Case 4
                                blockObject(block_count).cyl.zcent = 304.8 * blockObject(block_count).cyl.zcent
                        End Select
                        blockObject(block_count).cyl.Ycent = blockObject(block_count).cyl.Ycent + dy

                        ' Radius, height, unit indices and both orientation flags come from the
                        ' source. The centres just computed are stored in the source's units, so
                        ' these must match.
                        blockObject(block_count).cyl.Rad = blockObject(Block_id).cyl.Rad
                        blockObject(block_count).cyl.hUnit = blockObject(Block_id).cyl.hUnit
                        blockObject(block_count).cyl.xUnit = blockObject(Block_id).cyl.xUnit
                        blockObject(block_count).cyl.yUnit = blockObject(Block_id).cyl.yUnit
                        blockObject(block_count).cyl.zunit = blockObject(Block_id).cyl.zunit
                        blockObject(block_count).cyl.rUnit = blockObject(Block_id).cyl.rUnit
                        blockObject(block_count).cyl.vert = blockObject(Block_id).cyl.vert
                        blockObject(block_count).cyl.plane = blockObject(Block_id).cyl.plane


                        blockObject(block_count).heat = blockObject(Block_id).heat
                        blockObject(block_count).heatUnit = blockObject(Block_id).heatUnit
                        blockObject(block_count).flow = blockObject(Block_id).flow
                        blockObject(block_count).flowUnit = blockObject(Block_id).flowUnit
                        blockObject(block_count).color = blockObject(Block_id).color
                        blockObject(block_count).fill = blockObject(Block_id).fill
                        blockObject(block_count).visible = blockObject(Block_id).visible

                        Dim yc, rc, htc As Double
                        ' For an upright cylinder, Ycent is used as the base and the cylinder's
                        ' height as its extent in the ceiling test.
                        yc = returntofeetindex(blockObject(block_count).cyl.Ycent, blockObject(block_count).cyl.yUnit)
                        htc = Round(returntofeetindex(blockObject(block_count).cyl.height, blockObject(block_count).cyl.hUnit) + yc, 3)
                        rc = returnToFeet(objRoom.RoomHeight, objRoom.RoomHUnit)
                        Dim reg As Region
                        Dim g As GraphicObjects.GraphicObject
                        g = Me.DesignSurface1.SelectedObject
                        Me.pat.Reset()
                        ' The region is the ellipse inscribed in the selected graphic's bounds, so
                        ' overlap is judged on the circular footprint.
                        Me.pat.AddEllipse(New Rectangle(g.X, g.Y, g.Width, g.Height))
                        reg = New Region(Me.pat)

                        If blockObject(block_count).loc = 1 Then
                            rc = Round(returnToFeet(objRoom.PlenumHeight, objRoom.RoomPUnit), 3)
                            htc = htc - yc
                        End If
                        ' Same rejection rule and cleanup as the box branch.
                        If intersect(reg, -1, block_count, -1, -1, -1, -1, -1, -1, copy_intersect) = True Or _
                        1 - rc / htc > 0.0001 Then
                            MsgBox(" Newly created block is either out of Room or intersecting with other objects", MsgBoxStyle.Information)
                            Me.DesignSurface1.DeleteSelectedObject()
                            Me.DesignSurface1.SelectedObject = Nothing
                            blockObject(block_count).flag = False
                            block_count = block_count + 1
                            Me.blockName.Text = "Block_" + block_count.ToString
                            Me.DesignSurface1.SelectedObject = Nothing
                            Me.editPanel.Visible = False
                            reg.Dispose()
                            Exit For
                        End If
                        reg.Dispose()

                        block_count = block_count + 1
                        Me.blockName.Text = "Block_" + block_count.ToString
                        Me.DesignSurface1.SelectedObject = blockObject(block_count - 1).blockgraphicobject
                        editblockupdate()

                    Next loopcount

                Else


                    ' Cylinder lying in the xy plane. gr_x is Xcent minus the radius in Xcent's
                    ' unit, and gr_z is zcent itself. gr_l is the diameter and gr_w the cylinder's
                    ' height, so its plan footprint is a rectangle.
                    If blockObject(Block_id).cyl.plane = PLANEd.xy Then

                        gr_x = blockObject(Block_id).cyl.Rad
                        gr_x = returnToFeet(gr_x, editcylxyplanerunit.SelectedItem)
                        Dim unitloc As Integer
                        unitloc = editcylxyplanexunit.SelectedIndex
                        Dim bl As Integer
                        bl = Block_id
                        Select Case unitloc
                            Case 0
                                gr_x = 1 * gr_x
                            Case 1
                                gr_x = 12 * gr_x
                            Case 2
                                gr_x = 0.3048 * gr_x
                            Case 3
                                gr_x = 30.48 * gr_x
                            Case 4
                                gr_x = 304.8 * gr_x
                        End Select
                        gr_x = blockObject(Block_id).cyl.Xcent - gr_x

                        gr_z = blockObject(Block_id).cyl.Rad
                        gr_z = returnToFeet(gr_z, editcylxyplanerunit.SelectedItem)
                        gr_z = blockObject(Block_id).cyl.zcent

                        gr_l = 2 * blockObject(Block_id).cyl.Rad
                        gr_w = blockObject(Block_id).cyl.height
                        gr_x = returnToFeet(gr_x, editcylxyplanexunit.SelectedItem) * convertGraphLength
                        gr_z = returnToFeet(gr_z, editcylxyplanezunit.SelectedItem) * convertGraphLength
                        gr_l = returnToFeet(gr_l, editcylxyplanerunit.SelectedItem) * convertGraphLength
                        gr_w = returnToFeet(gr_w, editcylxyplanehunit.SelectedItem) * convertGraphLength


                        Dim dist, dum_x As Double
                        Dim dum_z As Integer
                        Dim pt1, pt2 As Single
                        Dim joinflag As Boolean

                        Dim lastblock_type, same_allignment_falg As Integer
                        dy = dy / convertGraphLength
                        Select Case blockObject(Block_id).cyl.yUnit
                            Case 0
                                dy = 1 * dy
                            Case 1
                                dy = 12 * dy
                            Case 2
                                dy = 0.3048 * dy
                            Case 3
                                dy = 30.48 * dy
                            Case 4
                                dy = 304.8 * dy
                        End Select
                        ' One copy per pass with cumulative stepping, as in the upright case.
                        For loopcount = 0 To N - 1
                            Dim bln As Boolean
                            dist = blockObject(Block_id).cyl.Rad
                            dist = returnToFeet(dist, editcylxyplanerunit.SelectedItem)
                            Dim unitloc1 As Integer
                            unitloc1 = editcylxyplanexunit.SelectedIndex
                            Select Case unitloc1
                                Case 0
                                    dist = 1 * dist
                                Case 1
                                    dist = 12 * dist
                                Case 2
                                    dist = 0.3048 * dist
                                Case 3
                                    dist = 30.48 * dist
                                Case 4
                                    dist = 304.8 * dist
                            End Select

                            gr_x = gr_x + dx * convertGraphLength
                            gr_z = gr_z + dz * convertGraphLength

                            blockName.Text = "Block_" + block_count.ToString
                            For dum_z = 0 To block_count - 1
                                If blockName.Text = blockObject(dum_z).name Then
                                    blockName.Text = "Block_" + (block_count + 1).ToString
                                End If
                            Next

                            blockObject(block_count).name = blockName.Text

                            If blockObject(Block_id).loc = 1 Then
                                bln = True
                            Else
                                bln = False
                            End If
                            createBlockObject(gr_x, gr_z, gr_l, gr_w, blockObject(Block_id).color, 1, blockName.Text, 0, blockObject(Block_id).poly.type, blockObject(Block_id).poly.pts, blockObject(Block_id).cyl.vert, blockObject(Block_id).cyl.plane, bln)
                            blockObject(block_count).flag = True
                            gObject.Count = block_count
                            blockObject(block_count).blockgraphicobject = gObject
                            blockObject(block_count).name = blockName.Text

                            blockObject(block_count).cyl.vert = blockObject(Block_id).cyl.vert
                            blockObject(block_count).cyl.plane = blockObject(Block_id).cyl.plane

                            blockObject(block_count).loc = blockObject(Block_id).loc 'building location
                            blockObject(block_count).new_loc = blockObject(Block_id).new_loc 'whether block is new or not
                            blockObject(block_count).visibility = blockObject(Block_id).visibility

                            blockObject(block_count).type = [CType].cyl

                            blockObject(block_count).cyl.height = blockObject(Block_id).cyl.height
                            dist = blockObject(Block_id).cyl.Rad
                            dist = returnToFeet(dist, editcylxyplanerunit.SelectedItem)
                            ' Xcent is rebuilt from the stepped left edge plus the radius. zcent
                            ' is gr_z divided by convertGraphLength directly, because gr_z already
                            ' tracks the centre line. Both are then scaled into the source's
                            ' units.
                            blockObject(block_count).cyl.Xcent = (gr_x + dist * convertGraphLength) / convertGraphLength
                            Select Case blockObject(Block_id).cyl.xUnit
                                Case 0
                                    blockObject(block_count).cyl.Xcent = 1 * blockObject(block_count).cyl.Xcent
                                Case 1
                                    blockObject(block_count).cyl.Xcent = 12 * blockObject(block_count).cyl.Xcent
                                Case 2
                                    blockObject(block_count).cyl.Xcent = 0.3048 * blockObject(block_count).cyl.Xcent
                                Case 3
                                    blockObject(block_count).cyl.Xcent = 30.48 * blockObject(block_count).cyl.Xcent
                                Case 4
                                    blockObject(block_count).cyl.Xcent = 304.8 * blockObject(block_count).cyl.Xcent
                            End Select
                            blockObject(block_count).cyl.Ycent = blockObject(Block_id).cyl.Ycent

                            blockObject(block_count).cyl.zcent = gr_z / convertGraphLength
                            Select Case blockObject(Block_id).cyl.zunit
                                Case 0
                                    blockObject(block_count).cyl.zcent = 1 * blockObject(block_count).cyl.zcent
                                Case 1
                                    blockObject(block_count).cyl.zcent = 12 * blockObject(block_count).cyl.zcent
                                Case 2
                                    blockObject(block_count).cyl.zcent = 0.3048 * blockObject(block_count).cyl.zcent
                                Case 3
                                    blockObject(block_count).cyl.zcent = 30.48 * blockObject(block_count).cyl.zcent
                                Case 4
                                    blockObject(block_count).cyl.zcent = 304.8 * blockObject(block_count).cyl.zcent
                            End Select
                            ' dy is added to the source's Ycent, giving the same lift for every
                            ' copy.
                            blockObject(block_count).cyl.Ycent = blockObject(block_count).cyl.Ycent + dy

                            blockObject(block_count).cyl.Rad = blockObject(Block_id).cyl.Rad
                            blockObject(block_count).cyl.hUnit = blockObject(Block_id).cyl.hUnit
                            blockObject(block_count).cyl.xUnit = blockObject(Block_id).cyl.xUnit
                            blockObject(block_count).cyl.yUnit = blockObject(Block_id).cyl.yUnit
                            blockObject(block_count).cyl.zunit = blockObject(Block_id).cyl.zunit
                            blockObject(block_count).cyl.rUnit = blockObject(Block_id).cyl.rUnit

                            blockObject(block_count).heat = blockObject(Block_id).heat
                            blockObject(block_count).heatUnit = blockObject(Block_id).heatUnit
                            blockObject(block_count).flow = blockObject(Block_id).flow
                            blockObject(block_count).flowUnit = blockObject(Block_id).flowUnit
                            blockObject(block_count).color = blockObject(Block_id).color
                            blockObject(block_count).fill = blockObject(Block_id).fill
                            blockObject(block_count).visible = blockObject(Block_id).visible

                            Dim yc, rc, htc As Double
                            ' Lying flat, the cylinder's vertical extent is its diameter. The base
                            ' is Ycent minus Rad, and the top is that base plus 2 * Rad. Example:
                            ' Ycent 5 ft and Rad 1 ft give yc 4 and htc 6; at loc 1, htc drops to
                            ' 2.
                            yc = returntofeetindex(blockObject(block_count).cyl.Ycent, blockObject(block_count).cyl.yUnit) - returntofeetindex(blockObject(block_count).cyl.Rad, blockObject(block_count).cyl.rUnit)
                            htc = Round(returntofeetindex(2 * blockObject(block_count).cyl.Rad, blockObject(block_count).cyl.rUnit) + yc, 3)
                            rc = returnToFeet(objRoom.RoomHeight, objRoom.RoomHUnit)
                            Dim reg As Region
                            Dim g As GraphicObjects.GraphicObject
                            g = Me.DesignSurface1.SelectedObject
                            Me.pat.Reset()
                            ' The region is the selected graphic's bounding rectangle, matching
                            ' the rectangular plan footprint.
                            Me.pat.AddRectangle(New Rectangle(g.X, g.Y, g.Width, g.Height))
                            reg = New Region(Me.pat)

                            If blockObject(block_count).loc = 1 Then
                                rc = Round(returnToFeet(objRoom.PlenumHeight, objRoom.RoomPUnit), 3)
                                htc = htc - yc
                            End If
                            ' Same rejection rule and cleanup as the other branches.
                            If intersect(reg, -1, block_count, -1, -1, -1, -1, -1, -1, copy_intersect) = True Or _
                            1 - rc / htc > 0.0001 Then
                                MsgBox(" Newly created block is either out of Room or intersecting with other objects", MsgBoxStyle.Information)
                                Me.DesignSurface1.DeleteSelectedObject()
                                Me.DesignSurface1.SelectedObject = Nothing
                                blockObject(block_count).flag = False
                                block_count = block_count + 1
                                Me.blockName.Text = "Block_" + block_count.ToString
                                Me.DesignSurface1.SelectedObject = Nothing
                                Me.editPanel.Visible = False
                                reg.Dispose()
                                Exit For
                            End If
                            reg.Dispose()
                            block_count = block_count + 1
                            Me.blockName.Text = "Block_" + block_count.ToString
                            Me.DesignSurface1.SelectedObject = blockObject(block_count - 1).blockgraphicobject
                            editblockupdate()

                        Next loopcount

                    Else

                        ' Remaining orientation. gr_x is Xcent itself, and gr_z is zcent minus the
                        ' radius, which is first rescaled with the z-centre combo's index so both
                        ' are in zcent's unit. gr_l is the cylinder's height and gr_w its
                        ' diameter.
                        Dim dist As Double
                        dist = blockObject(Block_id).cyl.Rad
                        dist = returnToFeet(dist, editcylyzplanerunit.SelectedItem)
                        Dim unitloc As Integer
                        unitloc = editcylyzplanezunit.SelectedIndex
                        Dim bl As Integer
                        bl = Block_id
                        Select Case unitloc
                            Case 0
                                dist = 1 * dist
                            Case 1
                                dist = 12 * dist
                            Case 2
                                dist = 0.3048 * dist
                            Case 3
                                dist = 30.48 * dist
                            Case 4
                                dist = 304.8 * dist
                        End Select
                        gr_x = blockObject(Block_id).cyl.Xcent

                        gr_z = blockObject(Block_id).cyl.zcent - dist


                        gr_l = blockObject(Block_id).cyl.height
                        gr_w = 2 * blockObject(Block_id).cyl.Rad
                        gr_x = returnToFeet(gr_x, editcylyzplanexunit.SelectedItem) * convertGraphLength
                        gr_z = returnToFeet(gr_z, editcylyzplanezunit.SelectedItem) * convertGraphLength
                        gr_l = returnToFeet(gr_l, editcylyzplanehunit.SelectedItem) * convertGraphLength
                        gr_w = returnToFeet(gr_w, editcylyzplanerunit.SelectedItem) * convertGraphLength


                        Dim dum_x As Double
                        Dim dum_z As Integer
                        Dim pt1, pt2 As Single
                        Dim joinflag As Boolean

                        Dim lastblock_type, same_allignment_falg As Integer
                        dy = dy / convertGraphLength
                        Select Case blockObject(Block_id).cyl.yUnit
                            Case 0
                                dy = 1 * dy
                            Case 1
                                dy = 12 * dy
                            Case 2
                                dy = 0.3048 * dy
                            Case 3
                                dy = 30.48 * dy
                            Case 4
                                dy = 304.8 * dy
                        End Select
                        ' One copy per pass with cumulative stepping along x and z.
                        For loopcount = 0 To N - 1
                            Dim bln As Boolean
                            dist = blockObject(Block_id).cyl.Rad
                            dist = returnToFeet(dist, editcylyzplanerunit.SelectedItem)
                            Dim unitloc1 As Integer
                            unitloc1 = editcylyzplanexunit.SelectedIndex
                            Select Case unitloc1
                                Case 0
                                    dist = 1 * dist
                                Case 1
                                    dist = 12 * dist
                                Case 2
                                    dist = 0.3048 * dist
                                Case 3
                                    dist = 30.48 * dist
                                Case 4
                                    dist = 304.8 * dist
                            End Select

                            gr_x = gr_x + dx * convertGraphLength
                            gr_z = gr_z + dz * convertGraphLength


                            blockName.Text = "Block_" + block_count.ToString
                            For dum_z = 0 To block_count - 1
                                If blockName.Text = blockObject(dum_z).name Then
                                    blockName.Text = "Block_" + (block_count + 1).ToString
                                End If
                            Next

                            blockObject(block_count).name = blockName.Text

                            If blockObject(Block_id).loc = 1 Then
                                bln = True
                            Else
                                bln = False
                            End If
                            createBlockObject(gr_x, gr_z, gr_l, gr_w, blockObject(Block_id).color, 1, blockName.Text, 0, blockObject(Block_id).poly.type, blockObject(Block_id).poly.pts, blockObject(Block_id).cyl.vert, blockObject(Block_id).cyl.plane, bln)
                            blockObject(block_count).flag = True
                            gObject.Count = block_count
                            blockObject(block_count).blockgraphicobject = gObject
                            blockObject(block_count).name = blockName.Text

                            blockObject(block_count).cyl.vert = blockObject(Block_id).cyl.vert
                            blockObject(block_count).cyl.plane = blockObject(Block_id).cyl.plane


                            blockObject(block_count).loc = blockObject(Block_id).loc 'building location
                            blockObject(block_count).new_loc = blockObject(Block_id).new_loc 'whether block is new or not
                            blockObject(block_count).visibility = blockObject(Block_id).visibility


                            blockObject(block_count).type = [CType].cyl

                            blockObject(block_count).cyl.height = blockObject(Block_id).cyl.height
                            dist = blockObject(Block_id).cyl.Rad
                            dist = returnToFeet(dist, editcylyzplanerunit.SelectedItem)
                            ' Xcent comes straight from gr_x, because gr_x tracks the centre line.
                            ' zcent is the stepped edge plus the radius in feet. Both are then
                            ' scaled into the source's units.
                            blockObject(block_count).cyl.Xcent = gr_x / convertGraphLength
                            Select Case blockObject(Block_id).cyl.xUnit
                                Case 0
                                    blockObject(block_count).cyl.Xcent = 1 * blockObject(block_count).cyl.Xcent
                                Case 1
                                    blockObject(block_count).cyl.Xcent = 12 * blockObject(block_count).cyl.Xcent
                                Case 2
                                    blockObject(block_count).cyl.Xcent = 0.3048 * blockObject(block_count).cyl.Xcent
                                Case 3
                                    blockObject(block_count).cyl.Xcent = 30.48 * blockObject(block_count).cyl.Xcent
                                Case 4
                                    blockObject(block_count).cyl.Xcent = 304.8 * blockObject(block_count).cyl.Xcent
                            End Select
                            blockObject(block_count).cyl.Ycent = blockObject(Block_id).cyl.Ycent
                            blockObject(block_count).cyl.zcent = (gr_z + dist * convertGraphLength) / convertGraphLength
                            Select Case blockObject(Block_id).cyl.zunit
                                Case 0
                                    blockObject(block_count).cyl.zcent = 1 * blockObject(block_count).cyl.zcent
                                Case 1
                                    blockObject(block_count).cyl.zcent = 12 * blockObject(block_count).cyl.zcent
                                Case 2
                                    blockObject(block_count).cyl.zcent = 0.3048 * blockObject(block_count).cyl.zcent
                                Case 3
                                    blockObject(block_count).cyl.zcent = 30.48 * blockObject(block_count).cyl.zcent
                                Case 4
                                    blockObject(block_count).cyl.zcent = 304.8 * blockObject(block_count).cyl.zcent
                            End Select
                            ' dy is added to the source's Ycent, as in the other orientations.
                            blockObject(block_count).cyl.Ycent = blockObject(block_count).cyl.Ycent + dy

                            blockObject(block_count).cyl.Rad = blockObject(Block_id).cyl.Rad
                            blockObject(block_count).cyl.hUnit = blockObject(Block_id).cyl.hUnit
                            blockObject(block_count).cyl.xUnit = blockObject(Block_id).cyl.xUnit
                            blockObject(block_count).cyl.yUnit = blockObject(Block_id).cyl.yUnit
                            blockObject(block_count).cyl.zunit = blockObject(Block_id).cyl.zunit
                            blockObject(block_count).cyl.rUnit = blockObject(Block_id).cyl.rUnit


                            blockObject(block_count).heat = blockObject(Block_id).heat
                            blockObject(block_count).heatUnit = blockObject(Block_id).heatUnit
                            blockObject(block_count).flow = blockObject(Block_id).flow
                            blockObject(block_count).flowUnit = blockObject(Block_id).flowUnit
                            blockObject(block_count).color = blockObject(Block_id).color
                            blockObject(block_count).fill = blockObject(Block_id).fill
                            blockObject(block_count).visible = blockObject(Block_id).visible

                            Dim yc, rc, htc As Double
                            ' The vertical extent is again the diameter: the base is Ycent minus
                            ' Rad and the top is base plus 2 * Rad, both in feet.
                            yc = returntofeetindex(blockObject(block_count).cyl.Ycent, blockObject(block_count).cyl.yUnit) - returntofeetindex(blockObject(block_count).cyl.Rad, blockObject(block_count).cyl.rUnit)
                            htc = Round(returntofeetindex(2 * blockObject(block_count).cyl.Rad, blockObject(block_count).cyl.rUnit) + yc, 3)
                            rc = returnToFeet(objRoom.RoomHeight, objRoom.RoomHUnit)
                            Dim reg As Region
                            Dim g As GraphicObjects.GraphicObject
                            g = Me.DesignSurface1.SelectedObject
                            Me.pat.Reset()
                            Me.pat.AddRectangle(New Rectangle(g.X, g.Y, g.Width, g.Height))
                            reg = New Region(Me.pat)


                            If blockObject(block_count).loc = 1 Then
                                rc = Round(returnToFeet(objRoom.PlenumHeight, objRoom.RoomPUnit), 3)
                                htc = htc - yc
                            End If
                            ' Same rejection rule and cleanup. On success the next lines select
                            ' this copy and reload the edit panel from it.
                            If intersect(reg, -1, block_count, -1, -1, -1, -1, -1, -1, copy_intersect) = True Or _
                        1 - rc / htc > 0.0001 Then
                                MsgBox(" Newly created block is either out of Room or intersecting with other objects", MsgBoxStyle.Information)
                                Me.DesignSurface1.DeleteSelectedObject()
                                Me.DesignSurface1.SelectedObject = Nothing
                                blockObject(block_count).flag = False
                                block_count = block_count + 1
                                Me.blockName.Text = "Block_" + block_count.ToString
                                Me.DesignSurface1.SelectedObject = Nothing
                                Me.editPanel.Visible = False
                                reg.Dispose()
                                Exit For
                            End If
                            reg.Dispose()
                            block_count = block_count + 1
                            Me.blockName.Text = "Block_" + block_count.ToString
                            Me.DesignSurface1.SelectedObject = blockObject(block_count - 1).blockgraphicobject
                            editblockupdate()

                        Next loopcount

                    End If

                End If

            End If
    End Sub

End Class
