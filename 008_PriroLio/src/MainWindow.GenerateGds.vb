' Rebuilds the design-surface graphics for every flagged cable, baffle, grille, tile, block, rack,
' supplemental-cooling unit and CRAC held in the form's arrays, then saves the model and reloads
' it from the chosen .gds file. Each drawing loop converts stored positions and sizes through
' returntofeetindex, scales them by convertGraphLength and mostly offsets them by
' Origin_x/Origin_y. It then calls the matching create* routine followed by the matching
' edit*Update routine. The shared counters (cable_count, rack_count and the rest) act as the
' current index while a loop runs, and afterwards they hold the number of objects drawn. After a
' save dialog, the form is cleared as for a new model, the saved .gds is loaded back through
' DesignSurface1.LoadFromFile, and ducts are regenerated.
Imports System.IO
Imports System.Drawing.Printing
Imports System.ComponentModel
Imports System.Math
Imports System.Drawing.Drawing2D
Imports PriroLio.PriroLio
Imports System.Drawing.Imaging
Imports PriroLio.GraphicsObjects
Imports PriroLio.GraphicObjects
Imports System.Runtime.Serialization.Formatters.Soap
Imports System.Runtime.Serialization.Formatters.Binary

Partial Public Class MainWindow
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs as one long sequence: draw all objects, save, reset the form, then reload. The reload
    ''' step depends on the save and reset having finished first.
    ''' </summary>
    Private Sub GenerateGDS()
        ' Every loop below reads the object arrays and their counters, so ReadDTCFile has to run
        ' before any of them.
        ReadDTCFile()
        ' sender and e are never assigned, so the event handlers called later (saveMenu_Click,
        ' Form1_Load, updateBttn_Click, newMenu_Click) receive Nothing for both arguments.
        Dim sender As Object
        Dim e As System.EventArgs
        Dim i As Integer = 0
        Dim xst, zst, yex, brth As Double
        Dim c As Integer = 0
        Dim bafx, bafy, bafex, bafey As Double
        ' The count is copied first because cable_count is overwritten inside the loop while the
        ' loop bound must stay fixed.
        Dim count As Integer = cable_count
        For i = 0 To (count - 1)
            If cableObject(i).flag = True Then
                ' Inside this loop cable_count sits one past the current index. The later loops
                ' set their counter to the index itself.
                cable_count = i + 1
                ' The cable position is scaled as stored, without a returntofeetindex call. For
                ' example, x = 3 with convertGraphLength 20 and Origin_x 50 gives 3*20+50 = 110.
                xst = cableObject(i).x * convertGraphLength + Origin_x
                zst = cableObject(i).z * convertGraphLength + Origin_y
                ' Length and width go through returntofeetindex with their own unit index before
                ' scaling. They get no origin offset because they are extents, not positions.
                brth = returntofeetindex(cableObject(i).len, cableObject(i).lenunit) * convertGraphLength
                yex = returntofeetindex(cableObject(i).wid, cableObject(i).widunit) * convertGraphLength
                createCableObject(xst, zst, brth, yex, cableObject(i).clr, cableObject(i).name, i)
                DesignSurface1.SelectedObject = cableObject(i).cablegraphicobject
                editcableUpdate()
                c = c + 1
            End If
        Next i
        ' Each counter becomes the number of flagged entries actually drawn. For example, five
        ' entries flagged at indexes 0, 2 and 4 leave cable_count = 3.
        cable_count = c
        c = 0
        count = baffle_count
        ' Baffles live in the ArrayList arlBaffleObject. Their start/end x and z are converted
        ' with unit index 0 and mapped to surface coordinates.
        For i = 0 To (count - 1)
            Dim bafftemp As New BaffleVO
            bafftemp = arlBaffleObject(i)
            If bafftemp.flag = True Then
                bafx = arlBaffleObject(i).Sx
                bafex = arlBaffleObject(i).Ex
                bafey = arlBaffleObject(i).Sz
                bafy = arlBaffleObject(i).Ez
                ' All four baffle coordinates use unit index 0 here, whatever SxUnit, ExUnit and
                ' the other unit fields hold.
                bafx = returntofeetindex(bafx, 0)
                bafex = returntofeetindex(bafex, 0)
                bafey = returntofeetindex(bafey, 0)
                bafy = returntofeetindex(bafy, 0)
                bafx = bafx * convertGraphLength + Origin_x
                bafex = bafex * convertGraphLength + Origin_x
                bafey = bafey * convertGraphLength + Origin_y
                bafy = bafy * convertGraphLength + Origin_y
                ' baffle_count is set to the current index so that the gObject and sobject
                ' numbering and the record written back all point at entry i.
                baffle_count = i
                ' The arguments go in the order start x, start z, end x, end z. bafey carries Sz
                ' and bafy carries Ez.
                createBaffleObject(bafx, bafey, bafex, bafy, arlBaffleObject(i).color, arlBaffleObject(i).name)
                ' createBaffleObject leaves its new graphic and rectangle in the shared gObject
                ' and sobject. They are tagged with the index and stored on the record before the
                ' next create call replaces them.
                gObject.Count = baffle_count
                arlBaffleObject(baffle_count).baffleGraphicObject = gObject
                sobject.Count = baffle_count
                arlBaffleObject(baffle_count).bafflerecObject = sobject
                arlBaffleObject(baffle_count).flag = True
                ' The stored coordinates are rewritten through returnUsingUnit only after the
                ' drawing values were taken from them. Reversing the order would feed the
                ' rewritten values into the drawing math.
                arlBaffleObject(baffle_count).Sx = returnUsingUnit(arlBaffleObject(baffle_count).Sx, arlBaffleObject(baffle_count).SxUnit)
                arlBaffleObject(baffle_count).Ex = returnUsingUnit(arlBaffleObject(baffle_count).Ex, arlBaffleObject(baffle_count).ExUnit)
                arlBaffleObject(baffle_count).Sz = returnUsingUnit(arlBaffleObject(baffle_count).Sz, arlBaffleObject(baffle_count).SzUnit)
                arlBaffleObject(baffle_count).Ez = returnUsingUnit(arlBaffleObject(baffle_count).Ez, arlBaffleObject(baffle_count).EzUnit)
                DesignSurface1.SelectedObject = arlBaffleObject(baffle_count).bafflerecObject
                editBaffleupdate()
            End If
        Next
        ' Unlike the other kinds, baffle_count ends as the full list length, counting entries
        ' whose flag is False.
        baffle_count = arlBaffleObject.Count
        c = 0
        count = gril_count
        Dim arc_flag As Integer
        For i = 0 To count - 1
            If grilobject(i).flag = True Then
                gril_count = i
                ' The grille's num field is passed to createGrilObject as arc_flag.
                arc_flag = grilobject(gril_count).num
                xst = returntofeetindex(grilobject(gril_count).xdist, 0) * convertGraphLength + Origin_x
                zst = returntofeetindex(grilobject(gril_count).zdist, 0) * convertGraphLength + Origin_y
                ' The position is captured for drawing before xdist/zdist are rewritten with
                ' returnUsingUnit. The same read-then-rewrite order is used for tiles, blocks and
                ' racks.
                grilobject(gril_count).xdist = returnUsingUnit(grilobject(gril_count).xdist, grilobject(gril_count).xunit)
                grilobject(gril_count).zdist = returnUsingUnit(grilobject(gril_count).zdist, grilobject(gril_count).zunit)
                ' The grille size uses its own length and width units, while its position uses
                ' unit index 0.
                brth = returntofeetindex(grilobject(gril_count).len, grilobject(gril_count).lunit) * convertGraphLength
                yex = returntofeetindex(grilobject(gril_count).wid, grilobject(gril_count).wunit) * convertGraphLength
                createGrilObject(xst, zst, brth, yex, grilobject(gril_count).name, grilobject(gril_count).color, grilobject(gril_count).align, gril_count, arc_flag)
                editGrilUpdate()
                c = c + 1
            End If
        Next
        gril_count = c
        c = 0
        count = tile_count
        Dim arcc_flag As Integer
        For i = 0 To count - 1
            If tileobject(i).flag = True Then
                tile_count = i
                arcc_flag = tileobject(tile_count).num
                xst = returntofeetindex(tileobject(tile_count).xdist, 0) * convertGraphLength + Origin_x
                zst = returntofeetindex(tileobject(tile_count).zdist, 0) * convertGraphLength + Origin_y
                tileobject(tile_count).xdist = returnUsingUnit(tileobject(tile_count).xdist, tileobject(tile_count).xunit)
                tileobject(tile_count).zdist = returnUsingUnit(tileobject(tile_count).zdist, tileobject(tile_count).zunit)
                ' Tiles ignore any stored size and always draw as a TILE_SIZE by TILE_SIZE square.
                brth = TILE_SIZE * convertGraphLength
                yex = TILE_SIZE * convertGraphLength
                createTileObject(xst, zst, brth, yex, tileobject(tile_count).name, tileobject(tile_count).color, tileobject(tile_count).align, tile_count, arcc_flag)
                editTileUpdate()
                c = c + 1
            End If
        Next
        tile_count = c
        c = 0
        count = block_count

        Dim blockheight As Double
        For i = 0 To count - 1
            ' Block geometry is first built in un-scaled units according to the block type (cub,
            ' cyl or poly). Scaling is applied once, after all type branches.
            If blockObject(i).flag = True Then
                block_count = i
                Dim t As Integer

                blockheight = returnToFeet(objRoom.RoomHeight, objRoom.RoomHUnit)
                ' For a cuboid, Xdist/Zdist are used as the corner. The length goes into yex and
                ' the width into brth.
                If blockObject(block_count).type = [CType].cub Then
                    xst = blockObject(block_count).cub.Xdist
                    zst = blockObject(block_count).cub.Zdist
                    yex = returntofeetindex(blockObject(block_count).cub.length, blockObject(block_count).cub.lUnit)
                    brth = returntofeetindex(blockObject(block_count).cub.width, blockObject(block_count).cub.wUnit)
                    blockObject(block_count).cub.Xdist = returnUsingUnit(blockObject(block_count).cub.Xdist, blockObject(block_count).cub.xUnit)
                    blockObject(block_count).cub.Zdist = returnUsingUnit(blockObject(block_count).cub.Zdist, blockObject(block_count).cub.zUnit)
                End If
                If blockObject(block_count).type = [CType].cyl Then
                    ' A vertical cylinder is drawn as its bounding square. For example, centre x
                    ' 10 and radius 2 give xst = 8 and a side of 4.
                    If blockObject(block_count).cyl.vert = True Then
                        xst = blockObject(block_count).cyl.Xcent - returntofeetindex(blockObject(block_count).cyl.Rad, blockObject(block_count).cyl.rUnit)
                        zst = blockObject(block_count).cyl.zcent - returntofeetindex(blockObject(block_count).cyl.Rad, blockObject(block_count).cyl.rUnit)
                        yex = 2 * returntofeetindex(blockObject(block_count).cyl.Rad, blockObject(block_count).cyl.rUnit)
                        brth = 2 * returntofeetindex(blockObject(block_count).cyl.Rad, blockObject(block_count).cyl.rUnit)
                        blockObject(block_count).cyl.Xcent = returnUsingUnit(blockObject(block_count).cyl.Xcent, blockObject(block_count).cyl.xUnit)
                        blockObject(block_count).cyl.zcent = returnUsingUnit(blockObject(block_count).cyl.zcent, blockObject(block_count).cyl.zunit)
                    Else
                        ' A cylinder lying in the yz plane starts at its centre x. Its z extent is
                        ' centre minus radius, spanning 2r, and its x-direction extent is the
                        ' height.
                        If blockObject(block_count).cyl.plane = PLANEd.yz Then
                            xst = blockObject(block_count).cyl.Xcent
                            zst = blockObject(block_count).cyl.zcent - returntofeetindex(blockObject(block_count).cyl.Rad, blockObject(block_count).cyl.rUnit)
                            yex = returntofeetindex(blockObject(block_count).cyl.height, blockObject(block_count).cyl.hUnit)
                            brth = 2 * returntofeetindex(blockObject(block_count).cyl.Rad, blockObject(block_count).cyl.rUnit)
                            blockObject(block_count).cyl.Xcent = returnUsingUnit(blockObject(block_count).cyl.Xcent, blockObject(block_count).cyl.xUnit)
                            blockObject(block_count).cyl.zcent = returnUsingUnit(blockObject(block_count).cyl.zcent, blockObject(block_count).cyl.zunit)
                        End If
                        ' A cylinder in the xy plane is the mirror case: x spans centre minus
                        ' radius for 2r, z starts at the centre, and brth is the height.
                        If blockObject(block_count).cyl.plane = PLANEd.xy Then
                            xst = blockObject(block_count).cyl.Xcent - returntofeetindex(blockObject(block_count).cyl.Rad, blockObject(block_count).cyl.rUnit)
                            zst = blockObject(block_count).cyl.zcent
                            yex = 2 * returntofeetindex(blockObject(block_count).cyl.Rad, blockObject(block_count).cyl.rUnit)
                            brth = returntofeetindex(blockObject(block_count).cyl.height, blockObject(block_count).cyl.hUnit)
                            blockObject(block_count).cyl.Xcent = returnUsingUnit(blockObject(block_count).cyl.Xcent, blockObject(block_count).cyl.xUnit)
                            blockObject(block_count).cyl.zcent = returnUsingUnit(blockObject(block_count).cyl.zcent, blockObject(block_count).cyl.zunit)
                        End If
                    End If
                End If
                If blockObject(block_count).type = [CType].poly Then
                    ' A regular polygon (type 0) uses its single length for both extents, giving a
                    ' square footprint from startX/startz.
                    If blockObject(block_count).poly.type = 0 Then
                        xst = blockObject(block_count).poly.reg.startX
                        zst = blockObject(block_count).poly.reg.startz
                        yex = returntofeetindex(blockObject(block_count).poly.reg.length, blockObject(block_count).poly.reg.lUnit)
                        brth = returntofeetindex(blockObject(block_count).poly.reg.length, blockObject(block_count).poly.reg.lUnit)
                        blockObject(block_count).poly.reg.startX = returnUsingUnit(blockObject(block_count).poly.reg.startX, blockObject(block_count).poly.reg.sXUnit)
                        blockObject(block_count).poly.reg.startz = returnUsingUnit(blockObject(block_count).poly.reg.startz, blockObject(block_count).poly.reg.sZUnit)

                    End If
                    ' An irregular polygon (type 1) rebuilds poly.pts from its vertex list.
                    ' createirregList is refilled with one "Vertex-n" item per vertex, and its
                    ' count sizes pts.
                    If blockObject(block_count).poly.type = 1 Then

                        blockObject(block_count).poly.irreg.num = blockObject(block_count).poly.irreg.vert.Count
                        Dim v As Integer = blockObject(block_count).poly.irreg.vert.Count
                        createirregList.Items.Clear()
                        Dim ft As Integer
                        For ft = 0 To v - 1
                            createirregList.Items.Add("Vertex-" & (ft + 1))
                        Next
                        Dim difix, difiy As Double
                        ' The offset moves vertex 0 onto the block's stored x/y. For example,
                        ' block.x = 200 with vertex 0 mapping to 150 gives difix = 50. This relies
                        ' on at least one vertex being present because vert(0) is read.
                        difix = blockObject(block_count).x - (returntofeetindex(blockObject(block_count).poly.irreg.vert(0).x, blockObject(block_count).poly.irreg.vert(0).xunit) * convertGraphLength + Origin_x)
                        difiy = blockObject(block_count).y - (returntofeetindex(blockObject(block_count).poly.irreg.vert(0).z, blockObject(block_count).poly.irreg.vert(0).zunit) * convertGraphLength + Origin_y)

                        blockObject(block_count).poly.type = 1
                        ReDim blockObject(block_count).poly.pts(createirregList.Items.Count - 1)

                        For t = 0 To createirregList.Items.Count - 1
                            ' Every vertex is mapped to surface coordinates and shifted by the
                            ' same offset, so the shape keeps its form. With difix = 50, a vertex
                            ' mapping to 170 lands at 220.
                            blockObject(block_count).poly.pts(t).X = returntofeetindex(blockObject(block_count).poly.irreg.vert(t).x, blockObject(block_count).poly.irreg.vert(t).xunit) * convertGraphLength + Origin_x + difix
                            blockObject(block_count).poly.pts(t).Y = returntofeetindex(blockObject(block_count).poly.irreg.vert(t).z, blockObject(block_count).poly.irreg.vert(t).zunit) * convertGraphLength + Origin_y + difiy


                        Next
                    End If
                End If
                ' Block values are scaled by convertGraphLength here with no Origin_x/Origin_y
                ' added in this method. The polygon points above already include both.
                xst = xst * convertGraphLength
                zst = zst * convertGraphLength
                yex = yex * convertGraphLength
                brth = brth * convertGraphLength
                Dim temppp As Boolean
                ' loc = 1 becomes True for createBlockObject's last argument; any other value
                ' becomes False.
                If blockObject(block_count).loc = 1 Then
                    temppp = True
                Else : temppp = False
                End If
                ' textobject is cleared before createBlockObject runs, and gObject is read right
                ' after that call.
                blockObject(block_count).textobject = Nothing
                createBlockObject(xst, zst, yex, brth, blockObject(block_count).color, blockObject(block_count).type, blockObject(block_count).name, blockObject(block_count).poly.reg.num, blockObject(block_count).poly.type, blockObject(block_count).poly.pts, blockObject(block_count).cyl.vert, blockObject(block_count).cyl.plane, temppp)
                ' The graphic object is numbered by block_count, which was set from i, the index of
                ' the block being drawn.
                blockObject(block_count).blockgraphicobject = gObject
                blockObject(block_count).blockgraphicobject.Count = block_count
                editblockupdate()
                c = c + 1
            End If
        Next
        block_count = c
        c = 0
        count = rack_count
        Dim temparrrr As ArrayList
        For i = 0 To count - 1
            ' Each rack's cable entries (cable.num of them) are copied into a fresh ArrayList
            ' handed to createRackObject.
            If rackObject(i).flag = True Then
                rack_count = i
                ' A new list per rack keeps the racks from sharing one cable list.
                temparrrr = New ArrayList
                temparrrr.Clear()
                Dim y As Integer
                For y = 0 To rackObject(rack_count).cable.num - 1

                    temparrrr.Add(rackObject(rack_count).cable.cable(y))

                Next
                xst = returntofeetindex(rackObject(rack_count).xPos, 0) * convertGraphLength + Origin_x
                zst = returntofeetindex(rackObject(rack_count).zPos, 0) * convertGraphLength + Origin_y
                ' Rack positions are snapped after the origin offset. The third argument is 0 for
                ' the x axis and 1 for the z axis.
                xst = snapToGrid_New(xst, 0, 0)
                zst = snapToGrid_New(zst, 0, 1)
                yex = returntofeetindex(rackObject(rack_count).length, rackObject(rack_count).lunit) * convertGraphLength
                brth = returntofeetindex(rackObject(rack_count).width, rackObject(rack_count).wunit) * convertGraphLength
                rackObject(rack_count).xPos = returnUsingUnit(rackObject(rack_count).xPos, rackObject(rack_count).xunit)
                rackObject(rack_count).zPos = returnUsingUnit(rackObject(rack_count).zPos, rackObject(rack_count).zunit)


                ' The rack_count value passed here is the array index of the rack being drawn.
                createRackObject(xst, zst, yex, brth, rackObject(rack_count).num, rackObject(rack_count).color, rackObject(rack_count).name, rack_count, rackObject(rack_count).rackAlign, rackObject(rack_count).type, rackObject(rack_count).flowDir, rackObject(rack_count).VED, temparrrr)
                editrackUpdate()
                c = c + 1
            End If
        Next
        rack_count = c
        c = 0
        count = SupCool_count
        Dim s As Integer
        For s = 0 To count - 1
            If SupCoolobject(s).flag = True Then
                SupCool_count = s
                ' XDV units of model 0 or 1 have a fixed 2 by 3.25 footprint. align 0 puts 2 along
                ' yex, and any other align swaps the two.
                If SupCoolobject(SupCool_count).make = SupCoolList.XDV Then
                    If SupCoolobject(SupCool_count).model = 0 Or SupCoolobject(SupCool_count).model = 1 Then
                        xst = returntofeetindex(SupCoolobject(SupCool_count).XDV.sx, 0) * convertGraphLength + Origin_x
                        zst = returntofeetindex(SupCoolobject(SupCool_count).XDV.sz, 0) * convertGraphLength + Origin_y
                        If SupCoolobject(SupCool_count).align = 0 Then
                            yex = returntofeetindex(2, 0) * convertGraphLength
                            brth = returntofeetindex(3.25, 0) * convertGraphLength
                        Else
                            yex = returntofeetindex(3.25, 0) * convertGraphLength
                            brth = returntofeetindex(2, 0) * convertGraphLength
                        End If

                    End If
                End If

                ' XDO units of model 0 or 1 use a fixed 2 by 6 footprint, swapped by align the
                ' same way.
                If SupCoolobject(SupCool_count).make = SupCoolList.XDO Then
                    If SupCoolobject(SupCool_count).model = 0 Or SupCoolobject(SupCool_count).model = 1 Then
                        xst = returntofeetindex(SupCoolobject(SupCool_count).XDO.sx, 0) * convertGraphLength + Origin_x
                        zst = returntofeetindex(SupCoolobject(SupCool_count).XDO.sz, 0) * convertGraphLength + Origin_y
                        If SupCoolobject(SupCool_count).align = 0 Then
                            yex = returntofeetindex(2, 0) * convertGraphLength
                            brth = returntofeetindex(6, 0) * convertGraphLength
                        Else
                            yex = returntofeetindex(6, 0) * convertGraphLength
                            brth = returntofeetindex(2, 0) * convertGraphLength
                        End If
                    End If
                End If

                ' make = 2 takes its position and size from the Diff record, with the size in its
                ' own length and width units.
                If SupCoolobject(SupCool_count).make = 2 Then
                    xst = returntofeetindex(SupCoolobject(SupCool_count).Diff.sx, 0) * convertGraphLength + Origin_x
                    zst = returntofeetindex(SupCoolobject(SupCool_count).Diff.sz, 0) * convertGraphLength + Origin_y
                    yex = returntofeetindex(SupCoolobject(SupCool_count).Diff.len, SupCoolobject(SupCool_count).Diff.lenunit) * convertGraphLength
                    brth = returntofeetindex(SupCoolobject(SupCool_count).Diff.wid, SupCoolobject(SupCool_count).Diff.widunit) * convertGraphLength
                End If

                ' The XDV.stacked flag is passed for every make, not only XDV.
                createSupCoolObject(xst, zst, yex, brth, SupCoolobject(SupCool_count).num, SupCoolobject(SupCool_count).color, SupCoolobject(SupCool_count).name, SupCool_count, SupCoolobject(SupCool_count).align, SupCoolobject(SupCool_count).flowdir, SupCoolobject(SupCool_count).make, SupCoolobject(SupCool_count).model, SupCoolobject(SupCool_count).status, SupCoolobject(SupCool_count).XDV.stacked, SupCoolobject(SupCool_count).fan, SupCoolobject(SupCool_count).inds, SupCoolobject(SupCool_count).coilstatus)
                editSupCoolUpdate()
                c = c + 1

            End If
        Next
        SupCool_count = c
        c = 0
        count = crack_count
        For i = 0 To count - 1
            If crackObject(i).flag = True Then
                crack_count = i
                ' CRAC positions are snapped in place on the record, with axis 0 for x and 1 for
                ' y.
                crackObject(crack_count).XPos = snapToGrid_New(crackObject(crack_count).XPos, 0, 0)
                crackObject(crack_count).YPos = snapToGrid_New(crackObject(crack_count).YPos, 0, 1)
                ' A direction arrow is built only for units with a turning vane. Otherwise both
                ' the arrow and the vane object are cleared.
                If crackObject(crack_count).turningVane = True Then
                    crackObject(crack_count).dirObject = addArrow(crackObject(crack_count).XPos, crackObject(crack_count).YPos, crackObject(crack_count).Wid, crackObject(crack_count).Len, crackObject(crack_count).FlowDirection)
                Else
                    crackObject(crack_count).dirObject = Nothing
                    crackObject(crack_count).turobject = Nothing
                End If
                Dim temp_crac_name As String
                ' With the raised-floor box checked, the label uses the unit's library type.
                ' Without it, the label is the fixed top-flow text and remove_ext is set.
                If raisedFloor.Checked = True Then
                    temp_crac_name = crackObject(crack_count).cracLibType
                Else
                    temp_crac_name = "Top  Flow"
                    crackObject(crack_count).remove_ext = True
                End If
                ' A text object is drawn only for FlowType 0 or 2.
                If crackObject(crack_count).FlowType = 0 Or crackObject(crack_count).FlowType = 2 Then
                    crackObject(crack_count).makeText = drawtext_crac(crackObject(crack_count).XPos, crackObject(crack_count).YPos, crackObject(crack_count).Len, crackObject(crack_count).Wid, Color.Black, 0, crackObject(crack_count).loc, crackObject(crack_count).cracLibType.Length, temp_crac_name)
                Else
                    crackObject(crack_count).makeText = Nothing
                End If
                ' The outline rectangle is drawn from Len/Wid before they are snapped on the next
                ' two lines, so it uses the unsnapped size.
                crackObject(crack_count).recObject = drawrec_crac(crackObject(crack_count).XPos, crackObject(crack_count).YPos, crackObject(crack_count).Len, crackObject(crack_count).Wid, Color.Black, 0, crackObject(crack_count).loc)
                ' Length and width are snapped in model units. Each is divided by
                ' convertGraphLength, snapped, then multiplied back.
                crackObject(crack_count).Len = snapToGrid_New((crackObject(crack_count).Len / convertGraphLength), 0, 0) * convertGraphLength
                crackObject(crack_count).Wid = snapToGrid_New((crackObject(crack_count).Wid / convertGraphLength), 0, 1) * convertGraphLength
                createCrackObject(crackObject(crack_count).XPos, crackObject(crack_count).YPos, crackObject(crack_count).Len, crackObject(crack_count).Wid, crackObject(crack_count).color, crackObject(crack_count).name, crackObject(crack_count).CrackStatus, crackObject(crack_count).statObject, crackObject(crack_count).turningVane, crackObject(crack_count).dirObject, crackObject(crack_count).FlowDirection, crackObject(crack_count).turobject, crack_count, crackObject(crack_count).recObject, crackObject(crack_count).makeText, crackObject(crack_count).coilstat, crackObject(crack_count).FlowType)

                ' The shared path Pat is reset and refilled so each CRAC's hit region covers only
                ' its own snapped rectangle.
                Pat.Reset()
                Pat.AddRectangle(New Rectangle(crackObject(crack_count).XPos, crackObject(crack_count).YPos, crackObject(crack_count).Len, crackObject(crack_count).Wid))
                crackObject(crack_count).reg = New Region(Pat)
                crackObject(crack_count).crackGraphicObject = gObject
                DesignSurface1.SelectedObject = crackObject(crack_count).crackGraphicObject

                editCrackUpdate()
                ' After editCrackUpdate, the flow-type combo boxes are set from FlowType: index 1
                ' for raised floor with FlowType 1, otherwise top flow (2) or side flow (1).
                If objRoom.RaisedFloor = True Then
                    If crackObject(crack_count).FlowType = 1 Then
                        CracFLowType.SelectedIndex = 1
                    End If
                Else
                    If crackObject(crack_count).FlowType = 2 Then
                        cmbNonRaiseCracFlowType.SelectedIndex = 1 '  Top Flow
                    Else
                        If crackObject(crack_count).FlowType = 1 Then
                            cmbNonRaiseCracFlowType.SelectedIndex = 0 'Side Flow
                        End If
                    End If
                End If
                updating_obj()
                c = c + 1
            End If
        Next
        crack_count = c
        Dim path As String
        ' Saving starts only after every object has been redrawn. The dialog is reset so no
        ' earlier filter or name carries over.
        SaveFileDialog1.Reset()
        SaveFileDialog1.Filter = "Model Files(*.gds)|*.gds"
        SaveFileDialog1.DefaultExt = "Models"


        Dim a_path As String = fname
        If SaveFileDialog1.ShowDialog = Windows.Forms.DialogResult.OK Then
            f3name = SaveFileDialog1.FileName
            ' path is the folder part of the chosen name, everything before the last backslash.
            path = f3name.Substring(0, f3name.LastIndexOf("\"))
            tName = f3name
            ' Four characters (the ".gds" extension) are cut off, the folder is removed and spaces
            ' become underscores. For example, "lab a.gds" gives tName "lab_a".
            tName = tName.Remove(tName.Length - 4, 4)
            Dim d = tName.LastIndexOf("\")
            tName = tName.Remove(0, d + 1)
            tName = tName.Replace(" ", "_")
            Me.Text = getAppName() & " " & getVersionString() & " " & getCompany() & "     " + tName
            ' The model-name stem builds the companion names: stem.jou in fname, stem.dtc in
            ' f2name and stem.gds in f3name.
            f2name = path + "\" & tName & "."
            fname = f2name & "jou"
            Dim gdsfilename As String
            Dim inputfile As String = fname
            Dim paraFile As String
            Dim cfFile As String
            paraFile = f2name
            f2name = f2name & "dtc"
            f3name = paraFile & "gds"
            cfFile = f3name
            gdsfilename = fname
            paraFile = System.IO.Directory.GetCurrentDirectory & "\test\bin\para.jou"

            ' a_path is the .jou name held before the dialog. Choosing a different file clears the
            ' simulation location and name and both display modes.
            If a_path <> inputfile Then

                SimUserModule.SimLoc = ""
                SimUserModule.SimName = ""
                dis_mode1 = 0
                dis_mode2 = 0
            End If
            ' The save handler is called only after fname, f2name and f3name point at the new
            ' location.
            Call saveMenu_Click(sender, e)
            Call RestoreDefaultToAdvPostProPara()
            editRacktype.Enabled = True
            GroupBox11.Enabled = True
            cableUnderRack.Enabled = True
            GroupBox31.Enabled = True
            ' From here the form is reset to the state of an empty model before the saved file is
            ' read back.
            ArrAllDuctInfo = New ArrayList
            ArrAllRackInfo = Nothing
            ArrAllParaSim = New ArrayList
            btnDuct.Enabled = True
            lblParaSim.Visible = False
            cmbParaSimForCV.Visible = False
            justflag = False
            editmcp = False
            create_intersect = False
            copy_intersect = False
            move_intersect = True
            fname = Nothing
            lname = Nothing
            pname = Nothing
            tName = Nothing
            pan = False
            supcoolOn = False
            DesignSurface1.Cursor = Cursors.Cross
            ' Each Array.Clear covers only the first count entries, using the counters as set by
            ' the drawing loops above.
            Array.Clear(crackObject, 0, crack_count)
            Array.Clear(rackObject, 0, rack_count)
            Array.Clear(blockObject, 0, block_count)
            Array.Clear(tileobject, 0, tile_count)
            Array.Clear(grilobject, 0, gril_count)
            arlBaffleObject.Clear()
            Array.Clear(cableObject, 0, cable_count)
            Array.Clear(SupCoolobject, 0, SupCool_count)
            crackName.Text = "CRAC_0"
            rackname.Text = "RackRow_0"
            tileName.Text = "TileRow_0"
            blockName.Text = "Block_0"
            baffleName.Text = "Baffle_0"
            createCableName.Text = "Cable_0"
            createSupName.Text = "Sup_Cool_0"
            initGril()
            room_count = 0
            crack_count = 0
            rack_count = 0
            tile_count = 0
            block_count = 0
            baffle_count = 0
            cable_count = 0
            gril_count = 0
            SupCool_count = 0
            testing = False
            flag = True
            If dummyblock Is Nothing = False Then
                DesignSurface1.DeleteObject(dummyblock)
                dummyblock = Nothing
            End If
            arlGridObject1.Clear()
            arlRowObject.Clear()
            arlColObject.Clear()
            gridObjectCount = 0
            rowObjectCount = 0
            gridObjectCount = 0
            ' DUCT objects are deleted one by one first, then DeleteAllObjects removes everything
            ' left on the surface.
            For k As Integer = 0 To DesignSurface1.drawingObjects.Count - 1
                gObject = DesignSurface1.drawingObjects(k)
                If Not gObject Is Nothing Then
                    If gObject.Type = "DUCT" Then
                        DesignSurface1.DeleteObject(gObject)
                    End If
                End If
            Next
            DesignSurface1.DeleteAllObjects()
            DesignSurface1.SelectedObject = Nothing
            editobjTypeInput.Items.Clear()
            cmbRacksForAdaptive.Items.Clear()
            editBlockRad.Text = 1

            ' Any open DuctInputForm and the Defaultfrm window are closed and disposed so none of
            ' them keeps the old model.
            Dim ducinputfrm As Form = New Form
            ducinputfrm = Application.OpenForms("DuctInputForm")
            If ducinputfrm IsNot Nothing Then
                ducinputfrm.Close()
                ducinputfrm.Dispose()
            End If
            If Not Defaultfrm Is Nothing Then
                Defaultfrm.Close()
                Defaultfrm.Dispose()
            End If
            ParaSimFlag = 0 ' active when we troing to add Para sim info,,,after read file it should be equal to 0
            ParaSimCount = 0
            ' Form1_Load is rerun to reinitialise the form, as at startup.
            Call Form1_Load(sender, e)
            Description = ""

            Dim namest As String = SaveFileDialog1.FileName
            run1 = False
            run2 = False
            f3name = namest
            tName = f3name
            tName = tName.Remove(tName.Length - 4, 4)
            d = tName.LastIndexOf("\")
            tName = tName.Remove(0, d + 1)
            Me.Text = getAppName() & " " & getVersionString() & " " & getCompany() & "     " + tName
            Dim blnFileOpen As Boolean
            Try

                Dim scratch As String = namest

                ' The last three characters are swapped for jou and dtc to find the companion
                ' files of the chosen .gds.
                scratch = scratch.Remove(scratch.Length - 3, 3)
                fname = scratch & "jou"
                scratch = scratch & "dtc"
                ' Loading stops with a message if the .dtc file is missing beside the .gds.
                If System.IO.File.Exists(scratch) = False Then
                    MsgBox("The .gds file has been read but there is difficulty in finding the .dtc file." & vbCrLf & "Please make sure that both .gds and .dtc file for this job are placed in the same directory.", vbCritical)
                    Exit Sub
                End If


                DesignSurface1.DeleteAllObjects()
                ' The surface is emptied again, then filled from the saved .gds file.
                DesignSurface1.LoadFromFile(namest)
                blnFileOpen = True
                FileOpenFlag = 1

                Call RestoreDefaultToAdvPostProPara()
                If blnFileOpen = False Then MsgBox("File failed to load.", vbCritical) : Exit Sub
                editPanel.Visible = True
                editobjTypeInput.SelectedItem = "ROOM"
                editroomupdate()
                ' The working directory becomes the .gds file's folder so later relative paths
                ' resolve there.
                System.IO.Directory.SetCurrentDirectory(System.IO.Directory.GetParent(namest).ToString)
                ' Both display modes are saved and set to 0 while the room is refreshed with
                ' FileOpenFlag = 1 and fopenBool = True. They are restored afterwards.
                Dim tempDisMode1, tempDisMode2 As Integer
                tempDisMode1 = dis_mode1
                tempDisMode2 = dis_mode2
                dis_mode1 = 0
                dis_mode2 = 0
                fopenBool = True
                roomUpdate()
                DesignSurface1.SelectedObject = roomGraphicobject
                Call updateBttn_Click(sender, e)
                FileOpenFlag = 0
                DesignSurface1.SelectedObject = Nothing
                fopenBool = False
                dis_mode1 = tempDisMode1
                dis_mode2 = tempDisMode2

                ' With a simulation name set, dis_mode2 becomes 1; otherwise both modes go back to
                ' 0.
                If Not SimName = "" Then
                    dis_mode2 = 1
                Else
                    dis_mode1 = 0
                    dis_mode2 = 0
                End If
                btnDuct.Enabled = True
                ' Ducts are regenerated after the room has been updated from the loaded file.
                GenrateDuctAll()


                MessageBox.Show("File Loaded Successfully", "Design Surface", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Information)
                If Not SimName = "" Then
                    dis_mode2 = 1
                Else
                    dis_mode1 = 0
                    dis_mode2 = 0
                End If
            Catch exc As Exception
                MessageBox.Show("File failed to load ", "Design Surface", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Information)
                Call newMenu_Click(sender, e)
            End Try
        End If
    End Sub
End Class
