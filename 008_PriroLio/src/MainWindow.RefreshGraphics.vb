' Redraws the grid designer so that room objects are laid back onto the surface in order of how
' high they reach. refreshGraphics first walks each kind's object store in a fixed order. For
' every live entry it writes a top height into the graphic's endY and collects that height, the
' graphic's name and the graphic itself into three parallel arrays. It then packs the live
' graphics to the front, bubble-sorts them by height from low to high, and redraws each one on
' DesignSurface1. CRAC units are rebuilt here piece by piece, while the other kinds go through
' their own edit, snap and recent…update routines with the object selected.
Imports Welvoro.Comm.Gui
Imports PriroLio.GraphicObjects
Imports System.Math
Imports Microsoft.VisualBasic.FileIO
Imports Microsoft.Win32
Imports Welvoro.CoolSim
Imports Welvoro.Comm
Imports Welvoro.RSFLib
Imports System.Runtime.InteropServices
Imports System.Drawing.Printing
Partial Public Class MainWindow
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Gathers every live object, orders them by top height and redraws them lowest first. It reads
    ''' shared form state: the per-kind object arrays and their counts, arlBaffleObject, objRoom,
    ''' the scale convertGraphLength, the origin Origin_x/Origin_y and the offsets sdx/sdz. Every
    ''' gathering loop runs from 0 to its count minus one, so each count must not exceed the size of
    ''' its store.
    ''' </summary>
    Public Sub refreshGraphics()
        'Repaint GridDesigner
        Dim ICount As Integer
        Dim PrevICount As Integer
        Dim cnt As Integer
        ' The three arrays give one slot to every object of all eight kinds, laid end to end:
        ' CRAC, rack, tile, baffle, cable, block, grill, supcool. The upper bound is the total
        ' minus one, so the length equals the total. With 2 CRACs and 3 racks, racks take slots 2
        ' to 4 and tiles start at slot 5. With every count zero the bound is -1 and the arrays are
        ' empty.
        Dim value(crack_count + rack_count + tile_count + baffle_count + cable_count + block_count + gril_count + SupCool_count - 1) As Double
        Dim ObjectName(crack_count + rack_count + tile_count + baffle_count + cable_count + block_count + gril_count + SupCool_count - 1) As String
        ' A Nothing slot marks an object that is not redrawn. Only non-Nothing slots are counted
        ' and copied later, so value and ObjectName at such a slot are ignored.
        Dim graphicsobjects(crack_count + rack_count + tile_count + baffle_count + cable_count + block_count + gril_count + SupCool_count - 1) As GraphicObject
        Dim loop_count As Integer
        Dim total_object As Integer
        ' A1, A2 and A3 hold one element of each sorted array while two neighbours swap, keeping
        ' height, name and graphic together.
        Dim A1 As Double
        Dim A2 As String
        Dim A3 As GraphicObject
        Dim i As Integer
        Dim prev_i As Integer
        Dim object_count As Integer
        ' CrkCount starts as the first slot index of the kind being gathered. Inside the CRAC
        ' redraw it is reused with a different meaning.
        Dim ss, CrkCount As Integer


        ' Only entries whose flag is True are gathered. Each one's endY becomes its height Hgh
        ' converted with its unit through returntofeetindex, and that endY is also its sort key.
        ' An unflagged entry gets a Nothing slot and keeps value 0.
        For ICount = 0 To crack_count - 1
            If (crackObject(ICount).flag = True) Then
                crackObject(ICount).crackGraphicObject.endY = returntofeetindex(crackObject(ICount).Hgh, crackObject(ICount).hghUnit)
                value(ICount) = crackObject(ICount).crackGraphicObject.endY
                ObjectName(ICount) = crackObject(ICount).crackGraphicObject.Name
                graphicsobjects(ICount) = crackObject(ICount).crackGraphicObject
                cnt = cnt + 1
            Else
                graphicsobjects(ICount) = Nothing
            End If
        Next
        ' The first rack slot comes after all crack_count CRAC slots, flagged or not, so slot
        ' positions never depend on flags.
        CrkCount = crack_count
        For ICount = 0 To rack_count - 1
            If (rackObject(ICount).flag = True) Then
                rackObject(ICount).rackGraphicobject.endY = returntofeetindex(rackObject(ICount).height, rackObject(ICount).hunit)
                value(ICount + CrkCount) = rackObject(ICount).rackGraphicobject.endY
                ObjectName(ICount + CrkCount) = rackObject(ICount).rackGraphicobject.Name
                graphicsobjects(ICount + CrkCount) = rackObject(ICount).rackGraphicobject
                cnt = cnt + 1
            Else
                graphicsobjects(ICount + CrkCount) = Nothing
            End If
        Next
        ' Tiles follow the racks. Every live tile gets a fixed top of 0.125 rather than a stored
        ' height, so all tiles share one sort key.
        CrkCount = rack_count + crack_count
        For ICount = 0 To tile_count - 1
            If (tileobject(ICount).flag = True) Then
                tileobject(ICount).tileGraphicobject.endY = 0.125
                value(ICount + CrkCount) = tileobject(ICount).tileGraphicobject.endY
                ObjectName(ICount + CrkCount) = tileobject(ICount).tileGraphicobject.Name
                graphicsobjects(ICount + CrkCount) = tileobject(ICount).tileGraphicobject
                cnt = cnt + 1
            Else
                graphicsobjects(ICount + CrkCount) = Nothing
            End If
        Next
        CrkCount = rack_count + crack_count + tile_count
        ' The slots were reserved from baffle_count. arlBaffleObject may hold one more, the baffle
        ' a press on the palette adds before it is dropped, which is not yet one of them.
        For ICount = 0 To baffle_count - 1
            ' Baffles are read through arlBaffleObject.Item rather than an array. Their key is the
            ' converted Ey value with its unit EyUnit.
            If (arlBaffleObject.Item(ICount).flag) Then
                arlBaffleObject.Item(ICount).baffleGraphicObject.endY = returntofeetindex(arlBaffleObject.Item(ICount).Ey, arlBaffleObject.Item(ICount).EyUnit)
                value(ICount + CrkCount) = arlBaffleObject.Item(ICount).baffleGraphicObject.endY
                ObjectName(ICount + CrkCount) = arlBaffleObject.Item(ICount).baffleGraphicObject.Name
                graphicsobjects(ICount + CrkCount) = arlBaffleObject.Item(ICount).baffleGraphicObject
                cnt = cnt + 1
            Else
                graphicsobjects(ICount + CrkCount) = Nothing
            End If
        Next

        ' Cables follow the baffles with a top of 0. They therefore sort ahead of every object
        ' whose key is positive.
        CrkCount = rack_count + crack_count + tile_count + baffle_count
        For ICount = 0 To cable_count - 1
            If (cableObject(ICount).flag = True) Then
                cableObject(ICount).cablegraphicobject.endY = 0
                value(ICount + CrkCount) = cableObject(ICount).cablegraphicobject.endY
                ObjectName(ICount + CrkCount) = cableObject(ICount).cablegraphicobject.Name
                graphicsobjects(ICount + CrkCount) = cableObject(ICount).cablegraphicobject
                cnt = cnt + 1
            Else
                graphicsobjects(ICount + CrkCount) = Nothing
            End If
        Next

        ' Blocks follow the cables. A slot is filled only when the entry is flagged and has a
        ' graphic. A flagged entry without a graphic gets an explicit Nothing, while an unflagged
        ' one keeps the array's default Nothing.
        CrkCount = rack_count + crack_count + tile_count + baffle_count + cable_count
        For ICount = 0 To block_count - 1
            If (blockObject(ICount).flag = True) Then
                If Not (blockObject(ICount).blockgraphicobject Is Nothing) Then
                    ' A block's top is its vertical extent plus its base height, each converted
                    ' with its own unit. A cube of height 3 ft at Ydist 2 ft gets endY 5. A block
                    ' whose type matches none of the three checks keeps whatever endY it already
                    ' had.
                    If (blockObject(ICount).type = [CType].cub) Then
                        blockObject(ICount).blockgraphicobject.endY = returntofeetindex(blockObject(ICount).cub.height, _
                        blockObject(ICount).cub.hUnit) + returntofeetindex(blockObject(ICount).cub.Ydist, blockObject(ICount).cub.yunit)

                    End If
                    If (blockObject(ICount).type = [CType].cyl) Then
                        ' A standing cylinder rises its full height above Ycent. A lying one is
                        ' measured as radius plus Ycent, so radius 1 ft at Ycent 4 ft gives 5.
                        If (blockObject(ICount).cyl.vert = True) Then
                            blockObject(ICount).blockgraphicobject.endY = returntofeetindex(blockObject(ICount).cyl.height, _
                            blockObject(ICount).cyl.hUnit) + returntofeetindex(blockObject(ICount).cyl.Ycent, blockObject(ICount).cyl.yUnit)
                        Else
                            blockObject(ICount).blockgraphicobject.endY = returntofeetindex(blockObject(ICount).cyl.Rad, _
                            blockObject(ICount).cyl.rUnit) + returntofeetindex(blockObject(ICount).cyl.Ycent, blockObject(ICount).cyl.yUnit)
                        End If
                    End If
                    If (blockObject(ICount).type = [CType].poly) Then
                        ' Regular polygons add their height to StartY. Irregular ones add it to
                        ' the y of their first vertex, vert(0).
                        If (blockObject(ICount).poly.type = polyType.reg) Then
                            blockObject(ICount).blockgraphicobject.endY = returntofeetindex(blockObject(ICount).poly.reg.height, _
                            blockObject(ICount).poly.reg.hUnit) + _
                            returntofeetindex(blockObject(ICount).poly.reg.StartY, blockObject(ICount).poly.reg.sYUnit)
                        End If
                        If (blockObject(ICount).poly.type = polyType.irreg) Then
                            blockObject(ICount).blockgraphicobject.endY = returntofeetindex(blockObject(ICount).poly.irreg.height, blockObject(ICount).poly.irreg.hunit) + _
                            returntofeetindex(blockObject(ICount).poly.irreg.vert(0).y, blockObject(ICount).poly.irreg.vert(0).yunit)
                        End If

                    End If
                    ' Name and graphic are stored at the same slot as the key, so the sort can
                    ' move all three together.
                    value(ICount + CrkCount) = blockObject(ICount).blockgraphicobject.endY
                    ObjectName(ICount + CrkCount) = blockObject(ICount).blockgraphicobject.Name
                    graphicsobjects(ICount + CrkCount) = blockObject(ICount).blockgraphicobject
                    cnt = cnt + 1
                Else
                    graphicsobjects(ICount + CrkCount) = Nothing
                End If
            End If
        Next
        ' Grills follow the blocks.
        CrkCount = rack_count + crack_count + tile_count + baffle_count + cable_count + block_count


        For ICount = 0 To gril_count - 1
            If (grilobject(ICount).flag = True) Then
                ' Every live grill takes the room height from objRoom, converted with
                ' returnToFeet, as its top. Grills therefore sort after any object that reaches
                ' lower than the room height.
                grilobject(ICount).grilGraphicobject.endY = returnToFeet(objRoom.RoomHeight, objRoom.RoomHUnit)
                value(ICount + CrkCount) = grilobject(ICount).grilGraphicobject.endY
                ObjectName(ICount + CrkCount) = grilobject(ICount).grilGraphicobject.Name
                graphicsobjects(ICount + CrkCount) = grilobject(ICount).grilGraphicobject
                cnt = cnt + 1
            Else
                graphicsobjects(ICount + CrkCount) = Nothing
            End If
        Next
        ' Supcool units take the last slots of the layout.
        CrkCount = rack_count + crack_count + tile_count + baffle_count + cable_count + block_count + gril_count
        For ICount = 0 To SupCool_count - 1
            If (SupCoolobject(ICount).flag = True) Then

                ' The top depends on make. XDV adds 1.16 to its converted sy, and XDO adds 1.875
                ' to its own converted sy. Any other make adds the converted Diff height hgh to
                ' the converted Diff sy. An XDV at sy 8 ft gets endY 9.16.
                If (SupCoolobject(ICount).make = SupCoolList.XDV) Then
                    SupCoolobject(ICount).SupCoolGraphicobject.endY = (returntofeetindex(SupCoolobject(ICount).XDV.sy, SupCoolobject(ICount).XDV.syunit) + (1.16))
                Else
                    If (SupCoolobject(ICount).make = SupCoolList.XDO) Then
                        SupCoolobject(ICount).SupCoolGraphicobject.endY = (returntofeetindex(SupCoolobject(ICount).XDO.sy, SupCoolobject(ICount).XDO.syunit) + (1.875))

                    Else
                        SupCoolobject(ICount).SupCoolGraphicobject.endY = returntofeetindex(SupCoolobject(ICount).Diff.sy, SupCoolobject(ICount).Diff.syunit) + returntofeetindex(SupCoolobject(ICount).Diff.hgh, SupCoolobject(ICount).Diff.hghunit)
                    End If

                End If

                value(ICount + CrkCount) = SupCoolobject(ICount).SupCoolGraphicobject.endY
                ObjectName(ICount + CrkCount) = SupCoolobject(ICount).SupCoolGraphicobject.Name
                graphicsobjects(ICount + CrkCount) = SupCoolobject(ICount).SupCoolGraphicobject
                cnt = cnt + 1
            Else
                graphicsobjects(ICount + CrkCount) = Nothing
            End If
        Next

        'Sorting the object_count based on Height in ascending order...
        total_object = crack_count + rack_count + tile_count + baffle_count + cable_count + block_count + gril_count + SupCool_count - 1
        'updating object count if graphic object is nothing
        For i = 0 To total_object
            ' Counts the live slots. total_object is the last slot index, so the loop covers every
            ' slot, and with no objects it runs zero times.
            If graphicsobjects(i) IsNot Nothing Then
                object_count += 1
            End If
        Next
        ' The sorted arrays have upper bound object_count, one slot more than there are live
        ' objects. That last slot stays Nothing with value 0, takes part in the sort like any
        ' other slot, and is skipped when drawing.
        Dim sortedGraphicobjects(object_count) As GraphicObject
        Dim sortedvalues(object_count) As Double
        Dim sortedObjectName(object_count) As String
        ' sortCount is the next free front position. After the copy it equals object_count.
        Dim sortCount As Integer = 0
        'Updating the existing list with only not nothing graphic objects
        For i = 0 To total_object
            ' Copies live slots to the front in slot order, keeping height, name and graphic
            ' aligned by index.
            If Not graphicsobjects(i) Is Nothing Then
                sortedGraphicobjects(sortCount) = graphicsobjects(i)
                sortedObjectName(sortCount) = ObjectName(i)
                sortedvalues(sortCount) = value(i)
                sortCount = sortCount + 1
            End If
        Next

        ' Bubble sort by height from low to high, moving the name and graphic with each swap. Each
        ' pass carries the largest remaining value up to index ss. Take keys 7, 0.125, 3 plus the
        ' empty slot's 0. The first pass gives 0.125, 3, 0, 7, the next gives 0.125, 0, 3, 7, and
        ' the next gives 0, 0.125, 3, 7. Equal keys are never swapped, so they keep their gathered
        ' order.
        For ss = object_count To 0 Step -1
            loop_count = ss
            For i = 1 To loop_count
                If (sortedvalues(i - 1) > sortedvalues(i)) Then
                    A1 = sortedvalues(i - 1)
                    A2 = sortedObjectName(i - 1)
                    A3 = sortedGraphicobjects(i - 1)

                    sortedvalues(i - 1) = sortedvalues(i)
                    sortedObjectName(i - 1) = sortedObjectName(i)
                    sortedGraphicobjects(i - 1) = sortedGraphicobjects(i)

                    sortedvalues(i) = A1
                    sortedObjectName(i) = A2
                    sortedGraphicobjects(i) = A3
                End If
            Next
        Next

        ' Redraws in sorted order, lowest top first. Each redraw removes a graphic and appends it
        ' again, so after the loop drawingObjects lists the redrawn objects by ascending height.
        For ii = 0 To object_count
            ' The empty spare slot, wherever the sort placed it, is skipped here.
            If Not sortedGraphicobjects(ii) Is Nothing Then
                ' The graphic's Type string picks the branch, and its Name is matched against each
                ' entry's name. A Type with no Case is left as it is. Every flagged, visible entry
                ' of that kind sharing the name is redrawn.
                Select Case sortedGraphicobjects(ii).Type
                    Case "CRAC"
                        ' CRAC units are rebuilt directly. First every existing decoration is
                        ' removed. Then the body and the chosen decorations are appended again,
                        ' and finally the coil and fan marks are recreated from CrackStatus and
                        ' coilstat.
                        Dim graphicName As String = sortedGraphicobjects(ii).Name
                        'Deleting the figure first and then drawing it
                        For ICount = 0 To crack_count - 1
                            If (crackObject(ICount).flag = True) Then
                                If (crackObject(ICount).visiblility = True) Then
                                    If (crackObject(ICount).name = graphicName) Then
                                        ' The unit stays the surface's selected object while it is
                                        ' rebuilt, until the selection is cleared at the end of
                                        ' this branch.
                                        DesignSurface1.SelectedObject = crackObject(ICount).crackGraphicObject
                                        If Not crackObject(ICount).statObject Is Nothing Then
                                            ' Each decoration is deleted only when set, since any
                                            ' of them may be Nothing. statObject, cross_coil,
                                            ' cross_fan, coilstatObject and arrow are not added
                                            ' back in this step.
                                            DesignSurface1.DeleteObject(crackObject(ICount).statObject)
                                        End If

                                        If Not crackObject(ICount).dirObject Is Nothing Then
                                            DesignSurface1.DeleteObject(crackObject(ICount).dirObject)
                                        End If

                                        If Not crackObject(ICount).recObject Is Nothing Then
                                            DesignSurface1.DeleteObject(crackObject(ICount).recObject)
                                        End If

                                        If Not crackObject(ICount).cross_coil Is Nothing Then
                                            DesignSurface1.DeleteObject(crackObject(ICount).cross_coil)
                                        End If
                                        If Not crackObject(ICount).cross_fan Is Nothing Then
                                            DesignSurface1.DeleteObject(crackObject(ICount).cross_fan)
                                        End If
                                        If Not crackObject(ICount).coilstatObject Is Nothing Then
                                            DesignSurface1.DeleteObject(crackObject(ICount).coilstatObject)
                                        End If
                                        If Not crackObject(ICount).arrow Is Nothing Then
                                            DesignSurface1.DeleteObject(crackObject(ICount).arrow)
                                        End If
                                        If Not crackObject(ICount).makeText Is Nothing Then
                                            DesignSurface1.DeleteObject(crackObject(ICount).makeText)
                                        End If
                                        ' Deleting and re-adding the body moves it to the end of
                                        ' drawingObjects, after objects redrawn earlier in the
                                        ' sorted order. Its direction, record, text and arrow
                                        ' pieces are appended right after it.
                                        DesignSurface1.DeleteObject(crackObject(ICount).crackGraphicObject)
                                        DesignSurface1.drawingObjects.Add(crackObject(ICount).crackGraphicObject)
                                        If Not crackObject(ICount).dirObject Is Nothing Then
                                            DesignSurface1.drawingObjects.Add(crackObject(ICount).dirObject)
                                        End If
                                        ' FlowType picks the extra marks. A value of 0 adds
                                        ' recObject only, 1 adds arrow only, and any other value
                                        ' adds both.
                                        If (crackObject(ICount).FlowType <> 1) Then
                                            If Not crackObject(ICount).recObject Is Nothing Then
                                                DesignSurface1.drawingObjects.Add(crackObject(ICount).recObject)
                                            End If
                                        End If
                                        ' makeText is appended whenever it exists, whatever the
                                        ' flow type.
                                        If Not crackObject(ICount).makeText Is Nothing Then
                                            DesignSurface1.drawingObjects.Add(crackObject(ICount).makeText)
                                        End If
                                        If (crackObject(ICount).FlowType <> 0) Then
                                            If Not crackObject(ICount).arrow Is Nothing Then
                                                DesignSurface1.drawingObjects.Add(crackObject(ICount).arrow)
                                            End If
                                        End If
                                        ' From here CrkCount holds the body graphic's Count
                                        ' instead of a slot offset. The coil, fan, line and text
                                        ' fields below are written on crackObject(CrkCount), while
                                        ' geometry is still read from crackObject(ICount). The new
                                        ' marks carry this Count as well.
                                        CrkCount = (crackObject(ICount)).crackGraphicObject.Count
                                        ' ln1, ln2 and text are removed from the surface. text is
                                        ' cleared on the entry right away, while ln1 and ln2 are
                                        ' cleared only when CrackStatus is 0.
                                        If Not crackObject(ICount).ln1 Is Nothing Then
                                            DesignSurface1.DeleteObject(crackObject(ICount).ln1)
                                        End If
                                        If Not crackObject(ICount).ln2 Is Nothing Then
                                            DesignSurface1.DeleteObject(crackObject(ICount).ln2)
                                        End If
                                        If Not crackObject(ICount).text Is Nothing Then
                                            DesignSurface1.DeleteObject(crackObject(ICount).text)
                                            crackObject(ICount).text = Nothing
                                        End If
                                        ' There are three outcomes for the coil marks. CrackStatus
                                        ' 0 with coilstat True drops the coil references, which
                                        ' were already removed from the surface. CrackStatus 0
                                        ' with coilstat False draws a blue "C" and a diagonal
                                        ' line. Any other CrackStatus drops the coil references.
                                        If (crackObject(ICount).CrackStatus = 0) Then
                                            If (crackObject(ICount).coilstat = True) Then

                                                crackObject(CrkCount).coilstatObject = Nothing
                                                crackObject(CrkCount).cross_coil = Nothing
                                            Else
                                                Dim crkCoil_textX As Double
                                                Dim crkCoil_textY As Double
                                                Dim crkiCoil_Txt As GraphicObject
                                                Dim Crkwidth_Coil As Double
                                                Dim crkheight_Coil As Double
                                                Dim crkcoil_font As Font
                                                crkCoil_textX = crackObject(ICount).crackGraphicObject.X
                                                crkCoil_textY = crackObject(ICount).crackGraphicObject.Y
                                                Dim crkCoilTextGraphic As New TextGraphic
                                                Crkwidth_Coil = crackObject(ICount).crackGraphicObject.Width
                                                crkheight_Coil = crackObject(ICount).crackGraphicObject.Height
                                                ' The font is half the smaller side of the body, in
                                                ' pixels, so a 40-wide, 60-high body gets a 20-pixel
                                                ' font.
                                                If (Crkwidth_Coil < crkheight_Coil) Then
                                                    crkcoil_font = New Font(FontFamily.GenericMonospace, CSng(Crkwidth_Coil / 2), FontStyle.Bold, GraphicsUnit.Pixel)
                                                Else
                                                    crkcoil_font = New Font(FontFamily.GenericMonospace, CSng(crkheight_Coil / 2), FontStyle.Bold, GraphicsUnit.Pixel)
                                                End If
                                                ' The letter is moved in from the body's top-left
                                                ' corner, which CInt rounds first. A 40 by 60 body
                                                ' moves it 40/3, about 13.3, across and 30 minus 10,
                                                ' so 20, down. A 60 by 40 body moves it 24 across
                                                ' and 16 down.
                                                If (Crkwidth_Coil < crkheight_Coil) Then
                                                    crkCoilTextGraphic = New TextGraphic(CInt(crkCoil_textX), CInt(crkCoil_textY), "C", crkcoil_font, Color.Blue)
                                                    crkCoilTextGraphic.X = crkCoilTextGraphic.X + Crkwidth_Coil / 3
                                                    crkCoilTextGraphic.Y = crkCoilTextGraphic.Y + crkheight_Coil / 2 - Crkwidth_Coil / 4
                                                Else
                                                    crkCoilTextGraphic = New TextGraphic(CInt(crkCoil_textX), CInt(crkCoil_textY), "C", crkcoil_font, Color.Blue)
                                                    crkCoilTextGraphic.X = crkCoilTextGraphic.X + Crkwidth_Coil / 2.5
                                                    crkCoilTextGraphic.Y = crkCoilTextGraphic.Y + crkheight_Coil / 2.5
                                                End If
                                                crkiCoil_Txt = crkCoilTextGraphic
                                                ' Type "GRID" and Name "status_coil" tag the mark
                                                ' apart from the body, and Count ties it to the
                                                ' unit's Count.
                                                crkiCoil_Txt.Type = "GRID"
                                                crkiCoil_Txt.Name = "status_coil"
                                                crkiCoil_Txt.Count = CrkCount
                                                DesignSurface1.drawingObjects.Add(crkiCoil_Txt)
                                                DesignSurface1.Invalidate()
                                                ' The new mark is stored on the entry so the next
                                                ' refresh can find and delete it.
                                                crackObject(CrkCount).coilstatObject = crkiCoil_Txt
                                                Dim crkCrossCoil As GraphicObject
                                                ' The line runs from the body's top-left corner to
                                                ' its bottom-right corner. It is built red, then its
                                                ' colour is set to blue and its width to a fifth of
                                                ' line_width.
                                                Dim crkFan As New LineGraphic(crackObject(ICount).crackGraphicObject.X, crackObject(ICount).crackGraphicObject.Y, crackObject(ICount).crackGraphicObject.X + crackObject(ICount).crackGraphicObject.Width, crackObject(ICount).crackGraphicObject.Y + crackObject(ICount).crackGraphicObject.Height, line_width / 5, Color.Red)
                                                crkFan.LineColor = Color.Blue
                                                crkFan.LineWidth = line_width / 5
                                                crkCrossCoil = crkFan
                                                crkCrossCoil.Type = "GRID"
                                                crkCrossCoil.Name = "cross_coil"
                                                crkCrossCoil.Count = CrkCount
                                                DesignSurface1.drawingObjects.Add(crkCrossCoil)
                                                DesignSurface1.Invalidate()
                                                crackObject(CrkCount).cross_coil = crkCrossCoil
                                            End If
                                        Else
                                            crackObject(CrkCount).coilstatObject = Nothing
                                            crackObject(CrkCount).cross_coil = Nothing
                                        End If


                                        ' With CrackStatus 0 the fan marks are dropped: ln1, ln2,
                                        ' text and cross_fan are all cleared on
                                        ' crackObject(CrkCount).
                                        If (crackObject(ICount).CrackStatus = 0) Then
                                            crackObject(CrkCount).ln1 = Nothing
                                            crackObject(CrkCount).ln2 = Nothing
                                            Dim crkStatusText As New TextGraphic
                                            Dim crkStatText As GraphicObject
                                            Dim Crkwidth_sttext As Double
                                            Dim crkheigh_sttext As Double
                                            Dim crackstat_font As Font
                                            Crkwidth_sttext = crackObject(ICount).crackGraphicObject.Width
                                            crkheigh_sttext = crackObject(ICount).crackGraphicObject.Height
                                            If (Crkwidth_sttext < crkheigh_sttext) Then
                                                crackstat_font = New Font(FontFamily.GenericMonospace, CSng(Crkwidth_sttext / 3), FontStyle.Bold, GraphicsUnit.Pixel)
                                            Else
                                                crackstat_font = New Font(FontFamily.GenericMonospace, CSng(crkheigh_sttext / 3), FontStyle.Bold, GraphicsUnit.Pixel)
                                            End If

                                            crkStatusText = New TextGraphic(crackObject(ICount).crackGraphicObject.X + 5, crackObject(ICount).crackGraphicObject.Y + 5, "", crackstat_font, Color.Blue)
                                            crkStatText = crkStatusText
                                            crkStatText.Type = "GRID"
                                            crkStatText.Name = "status_crac"
                                            crkStatText.Count = CrkCount
                                            crackObject(CrkCount).text = Nothing
                                            crackObject(CrkCount).cross_fan = Nothing
                                            crackstat_font.Dispose()
                                        Else
                                            ' Any other CrackStatus draws a blue "F" and the
                                            ' diagonal cross_fan line. Both use the same font and
                                            ' placement rules as the "C" mark and are stored on
                                            ' crackObject(CrkCount) for the next refresh to
                                            ' remove.
                                            Dim struct_textX As Double
                                            Dim struct_textY As Double
                                            Dim Stat_Txt As GraphicObject
                                            Dim str_width As Double
                                            Dim str_height As Double
                                            Dim str_font As Font
                                            struct_textX = crackObject(ICount).crackGraphicObject.X
                                            struct_textY = crackObject(ICount).crackGraphicObject.Y
                                            Dim StatusTextGraphic As New TextGraphic
                                            str_width = crackObject(ICount).crackGraphicObject.Width
                                            str_height = crackObject(ICount).crackGraphicObject.Height
                                            If (str_width < str_height) Then
                                                str_font = New Font(FontFamily.GenericMonospace, CSng(str_width / 2), FontStyle.Bold, GraphicsUnit.Pixel)
                                            Else
                                                str_font = New Font(FontFamily.GenericMonospace, CSng(str_height / 2), FontStyle.Bold, GraphicsUnit.Pixel)
                                            End If
                                            If (str_width < str_height) Then
                                                StatusTextGraphic = New TextGraphic(CInt(struct_textX), CInt(struct_textY), "F", str_font, Color.Blue)
                                                StatusTextGraphic.X = StatusTextGraphic.X + str_width / 3
                                                StatusTextGraphic.Y = StatusTextGraphic.Y + str_height / 2 - str_width / 4
                                            Else
                                                StatusTextGraphic = New TextGraphic(CInt(struct_textX), CInt(struct_textY), "F", str_font, Color.Blue)
                                                StatusTextGraphic.X = StatusTextGraphic.X + str_width / 2.5
                                                StatusTextGraphic.Y = StatusTextGraphic.Y + str_height / 2.5
                                            End If
                                            Stat_Txt = StatusTextGraphic
                                            Stat_Txt.Type = "GRID"
                                            ' The "F" mark carries the Name "status_crac", the
                                            ' same Name given to the status text built in the
                                            ' CrackStatus 0 branch.
                                            Stat_Txt.Name = "status_crac"
                                            Stat_Txt.Count = CrkCount
                                            DesignSurface1.drawingObjects.Add(Stat_Txt)
                                            DesignSurface1.Invalidate()
                                            crackObject(CrkCount).text = Stat_Txt
                                            Dim crossFan As GraphicObject
                                            Dim crack_fan As New LineGraphic(crackObject(ICount).crackGraphicObject.X, crackObject(ICount).crackGraphicObject.Y, crackObject(ICount).crackGraphicObject.X + crackObject(ICount).crackGraphicObject.Width, crackObject(ICount).crackGraphicObject.Y + crackObject(ICount).crackGraphicObject.Height, line_width / 5, Color.Red)
                                            crack_fan.LineColor = Color.Blue
                                            crack_fan.LineWidth = line_width / 5
                                            crossFan = crack_fan
                                            crossFan.Type = "GRID"
                                            crossFan.Name = "cross_fan"
                                            crossFan.Count = CrkCount
                                            DesignSurface1.drawingObjects.Add(crossFan)
                                            DesignSurface1.Invalidate()
                                            crackObject(CrkCount).cross_fan = crossFan

                                        End If
                                        ' Clearing the selection leaves nothing selected once the
                                        ' unit is rebuilt.
                                        DesignSurface1.Invalidate()
                                        DesignSurface1.SelectedObject = Nothing
                                    End If
                                End If
                            End If
                        Next
                    Case "RACK"
                        Dim graphicName As String = sortedGraphicobjects(ii).Name
                        For ICount = 0 To rack_count - 1
                            If (rackObject(ICount).flag = True) Then
                                If (rackObject(ICount).visibility = True) Then
                                    If (rackObject(ICount).name = graphicName) Then
                                        ' The rack is made the selected object before
                                        ' editrackUpdate and snapTheRack run, and it is unselected
                                        ' after recentrackupdate.
                                        DesignSurface1.SelectedObject = rackObject(ICount).rackGraphicobject
                                        editrackUpdate()
                                        snapTheRack()
                                        Dim recent_x_Pos As Double
                                        Dim recent_z_Pos As Double
                                        ' The position comes from rackObject(Rack_id), not
                                        ' rackObject(ICount), and this method never sets Rack_id.
                                        ' A position maps to the surface as its converted value
                                        ' times convertGraphLength plus the origin: 4 ft at scale
                                        ' 20 with Origin_x 50 gives 130. z maps to the surface's
                                        ' vertical axis through Origin_y.
                                        recent_x_Pos = returntofeetindex(rackObject(Rack_id).xPos, rackObject(Rack_id).xunit) * convertGraphLength + Origin_x
                                        recent_z_Pos = returntofeetindex(rackObject(Rack_id).zPos, rackObject(Rack_id).zunit) * convertGraphLength + Origin_y
                                        recentrackupdate(recent_x_Pos, recent_z_Pos)
                                        DesignSurface1.Invalidate()
                                        DesignSurface1.SelectedObject = Nothing
                                    End If
                                End If
                            End If
                        Next
                    Case "supcool"
                        Dim graphicName As String = sortedGraphicobjects(ii).Name
                        For ICount = 0 To SupCool_count - 1
                            If (SupCoolobject(ICount).flag = True) Then
                                If (SupCoolobject(ICount).visibility = True) Then
                                    If (SupCoolobject(ICount).name = graphicName) Then
                                        ' The supcool unit is selected while editSupCoolUpdate and
                                        ' snapThesupcool run, then passed to recentsupcoolupdate.
                                        DesignSurface1.SelectedObject = SupCoolobject(ICount).SupCoolGraphicobject
                                        editSupCoolUpdate()
                                        snapThesupcool()
                                        Dim recent_SupCool_Pos_x As Double
                                        Dim recent_SupCool_Pos_z As Double
                                        ' The position fields follow the make, as the height did.
                                        ' XDV and XDO read their own sx and sz, and any other make
                                        ' reads Diff. Each value is converted and scaled like a
                                        ' rack position.
                                        If (SupCoolobject(ICount).make = SupCoolList.XDV) Then
                                            recent_SupCool_Pos_x = returntofeetindex(SupCoolobject(ICount).XDV.sx, SupCoolobject(ICount).XDV.sxunit) * convertGraphLength + Origin_x
                                            recent_SupCool_Pos_z = returntofeetindex(SupCoolobject(ICount).XDV.sz, SupCoolobject(ICount).XDV.szunit) * convertGraphLength + Origin_y
                                        Else
                                            If (SupCoolobject(ICount).make = SupCoolList.XDO) Then
                                                recent_SupCool_Pos_x = returntofeetindex(SupCoolobject(ICount).XDO.sx, SupCoolobject(ICount).XDO.sxunit) * convertGraphLength + Origin_x
                                                recent_SupCool_Pos_z = returntofeetindex(SupCoolobject(ICount).XDO.sz, SupCoolobject(ICount).XDO.szunit) * convertGraphLength + Origin_y

                                            Else

                                                recent_SupCool_Pos_x = returntofeetindex(SupCoolobject(ICount).Diff.sx, SupCoolobject(ICount).Diff.sxunit) * convertGraphLength + Origin_x
                                                recent_SupCool_Pos_z = returntofeetindex(SupCoolobject(ICount).Diff.sz, SupCoolobject(ICount).Diff.szunit) * convertGraphLength + Origin_y

                                            End If

                                        End If
                                        recentsupcoolupdate(recent_SupCool_Pos_x, recent_SupCool_Pos_z)
                                        DesignSurface1.Invalidate()
                                        DesignSurface1.SelectedObject = Nothing
                                    End If
                                End If
                            End If
                        Next
                    Case "TILE"
                        Dim graphicName As String = sortedGraphicobjects(ii).Name
                        For ICount = 0 To tile_count - 1
                            If (tileobject(ICount).flag = True) Then
                                If (tileobject(ICount).visibility = True) Then
                                    If (tileobject(ICount).name = graphicName) Then
                                        ' Tiles are refreshed like racks but without a snap step.
                                        ' Their position comes from tileobject(Tile_id), which
                                        ' this method does not set.
                                        DesignSurface1.SelectedObject = tileobject(ICount).tileGraphicobject
                                        editTileUpdate()
                                        Dim recent_tile_Pos_x As Double
                                        Dim recent_tile_Pos_z As Double
                                        recent_tile_Pos_x = returntofeetindex(tileobject(Tile_id).xdist, tileobject(Tile_id).xunit) * convertGraphLength + Origin_x
                                        recent_tile_Pos_z = returntofeetindex(tileobject(Tile_id).zdist, tileobject(Tile_id).zunit) * convertGraphLength + Origin_y
                                        recenttileupdate(recent_tile_Pos_x, recent_tile_Pos_z)
                                        DesignSurface1.Invalidate()
                                        DesignSurface1.SelectedObject = Nothing
                                    End If
                                End If
                            End If
                        Next
                    Case "GRILL"
                        Dim graphicName As String = sortedGraphicobjects(ii).Name
                        For ICount = 0 To gril_count - 1
                            If (grilobject(ICount).flag = True) Then
                                If (grilobject(ICount).visibility = True) Then
                                    If (grilobject(ICount).name = graphicName) Then
                                        ' Grills are edited, snapped and moved like racks, reading
                                        ' the position from grilobject(Gril_id), which this method
                                        ' does not set.
                                        DesignSurface1.SelectedObject = grilobject(ICount).grilGraphicobject
                                        editGrilUpdate()
                                        snapTheGril()
                                        Dim recent_gril_Pos_x As Double
                                        Dim recent_gril_Pos_z As Double
                                        recent_gril_Pos_x = returntofeetindex(grilobject(Gril_id).xdist, grilobject(Gril_id).xunit) * convertGraphLength + Origin_x
                                        recent_gril_Pos_z = returntofeetindex(grilobject(Gril_id).zdist, grilobject(Gril_id).zunit) * convertGraphLength + Origin_y
                                        recentgrilupdate(recent_gril_Pos_x, recent_gril_Pos_z)
                                        DesignSurface1.Invalidate()
                                        DesignSurface1.SelectedObject = Nothing
                                    End If
                                End If
                            End If
                        Next
                    Case "BAFFLE"
                        Dim graphicName As String = sortedGraphicobjects(ii).Name
                        ' This loop runs to arlBaffleObject.Count minus one, so it can also reach
                        ' a baffle beyond baffle_count that the gathering loop left out, if that
                        ' baffle is flagged, visible and shares the name.
                        For ICount = 0 To arlBaffleObject.Count - 1
                            If (arlBaffleObject(ICount).flag AndAlso arlBaffleObject(ICount).visibility) Then
                                If (arlBaffleObject(ICount).name = graphicName) Then
                                    DesignSurface1.SelectedObject = arlBaffleObject(ICount).baffleGraphicObject
                                    editBaffleupdate()
                                    ' A baffle gets the graphic's current surface X and Y straight
                                    ' from the selection, with no conversion or snapping in this
                                    ' method.
                                    recentBaffleUpdate(DesignSurface1.SelectedObject.X, DesignSurface1.SelectedObject.Y)
                                    DesignSurface1.Invalidate()
                                    DesignSurface1.SelectedObject = Nothing
                                End If
                            End If
                        Next
                    Case "CABLE"
                        Dim graphicName As String = sortedGraphicobjects(ii).Name
                        Dim index As Integer
                        For index = 0 To cable_count - 1
                            If (cableObject(index).flag = True) Then
                                If (cableObject(index).visibility = True) Then
                                    If (cableObject(index).name = graphicName) Then
                                        ' The cable is selected so editcableUpdate and the later
                                        ' reads of SelectedObject act on it.
                                        DesignSurface1.SelectedObject = cableObject(index).cablegraphicobject
                                        editcableUpdate()
                                        Dim recent_cable_Pos_x As Double
                                        Dim recent_cable_Pos_z As Double
                                        recent_cable_Pos_x = DesignSurface1.SelectedObject.X
                                        recent_cable_Pos_z = DesignSurface1.SelectedObject.Y
                                        recent_cable_Pos_x = (snapToGrid(((recent_cable_Pos_x - Origin_x) / convertGraphLength), 0)) * convertGraphLength + Origin_x - sdx
                                        recent_cable_Pos_z = (snapToGrid(((recent_cable_Pos_z - Origin_y) / convertGraphLength), 2)) * convertGraphLength + Origin_y - sdz
                                        ' The position passed on is rebuilt from the stored x and
                                        ' z. Each is converted, snapped with snapToGrid (second
                                        ' argument 0 for x, 2 for z), scaled, offset by the origin
                                        ' and shifted back by sdx or sdz.
                                        recent_cable_Pos_x = (snapToGrid(returntofeetindex(cableObject(index).x, cableObject(index).xunit), 0)) * convertGraphLength + Origin_x - sdx
                                        recent_cable_Pos_z = (snapToGrid(returntofeetindex(cableObject(index).z, cableObject(index).zunit), 2)) * convertGraphLength + Origin_y - sdz
                                        recentCableupdate(recent_cable_Pos_x, recent_cable_Pos_z)
                                        DesignSurface1.Invalidate()
                                        DesignSurface1.SelectedObject = Nothing
                                    End If
                                End If
                            End If

                        Next
                    Case "BLOCK"
                        Dim graphicName As String = sortedGraphicobjects(ii).Name
                        Dim index As Integer
                        For index = 0 To block_count - 1
                            If (blockObject(index).flag = True) Then
                                If (blockObject(index).visibility = True) Then
                                    If (blockObject(index).name = graphicName) Then
                                        ' The block is selected before editblockupdate runs, and
                                        ' every case below reads positions either from its entry
                                        ' or from this selection.
                                        DesignSurface1.SelectedObject = blockObject(index).blockgraphicobject
                                        editblockupdate()
                                        Dim recent_block_Pos_x As Double
                                        Dim recent_block_Pos_z As Double
                                        If (blockObject(index).type = [CType].cub) Then
                                            ' A cube's stored Xdist and Zdist are snapped and
                                            ' placed like a cable. Then they are turned back into
                                            ' a length, passed through returnUsingUnit with the
                                            ' unit index chosen in the edit form, and scaled onto
                                            ' the surface again.
                                            recent_block_Pos_x = (snapToGrid(returntofeetindex(blockObject(index).cub.Xdist, blockObject(index).cub.xUnit), 0)) * convertGraphLength + Origin_x - sdx
                                            recent_block_Pos_z = (snapToGrid(returntofeetindex(blockObject(index).cub.Zdist, blockObject(index).cub.zUnit), 2)) * convertGraphLength + Origin_y - sdz
                                            recent_block_Pos_x = returnUsingUnit((recent_block_Pos_x - Origin_x) / convertGraphLength, editblockXDistUnit.SelectedIndex) * convertGraphLength + Origin_x
                                            recent_block_Pos_z = returnUsingUnit((recent_block_Pos_z - Origin_y) / convertGraphLength, editblockZDistUnit.SelectedIndex) * convertGraphLength + Origin_y
                                        End If
                                        If (blockObject(index).type = [CType].cyl) Then
                                            If blockObject(index).cyl.vert = True Then
                                                ' A standing cylinder follows the cube steps, using
                                                ' its stored centre Xcent and zcent and the centre
                                                ' unit boxes.
                                                recent_block_Pos_x = (snapToGrid(returntofeetindex(blockObject(index).cyl.Xcent, blockObject(index).cyl.xUnit), 0)) * convertGraphLength + Origin_x - sdx
                                                recent_block_Pos_z = (snapToGrid(returntofeetindex(blockObject(index).cyl.zcent, blockObject(index).cyl.zunit), 2)) * convertGraphLength + Origin_y - sdz
                                                recent_block_Pos_x = returnUsingUnit((recent_block_Pos_x - Origin_x) / convertGraphLength, editBlockXcentUnit.SelectedIndex) * convertGraphLength + Origin_x
                                                recent_block_Pos_z = returnUsingUnit((recent_block_Pos_z - Origin_y) / convertGraphLength, editBlockZcentUnit.SelectedIndex) * convertGraphLength + Origin_y
                                            Else
                                                ' A lying cylinder takes its position from the
                                                ' graphic on the surface. In the xy plane it uses
                                                ' the middle of its width and its top edge; in the
                                                ' yz plane it uses its left edge and the middle of
                                                ' its height. Here sdx and sdz are subtracted before
                                                ' snapping rather than after.
                                                If blockObject(index).cyl.plane = PLANEd.xy Then

                                                    recent_block_Pos_x = (snapToGrid(((DesignSurface1.SelectedObject.X + (DesignSurface1.SelectedObject.Width / 2)) - Origin_x - sdx) / convertGraphLength, 0)) * convertGraphLength + Origin_x
                                                    recent_block_Pos_z = (snapToGrid(((DesignSurface1.SelectedObject.Y) - Origin_y - sdz) / convertGraphLength, 2)) * convertGraphLength + Origin_y
                                                    recent_block_Pos_x = returnUsingUnit((recent_block_Pos_x - Origin_x) / convertGraphLength, editcylxyplanexunit.SelectedIndex) * convertGraphLength + Origin_x
                                                    recent_block_Pos_z = returnUsingUnit((recent_block_Pos_z - Origin_y) / convertGraphLength, editcylxyplanezunit.SelectedIndex) * convertGraphLength + Origin_y
                                                End If
                                                If blockObject(index).cyl.plane = PLANEd.yz Then

                                                    recent_block_Pos_x = (snapToGrid(((DesignSurface1.SelectedObject.X - Origin_x - sdx) / convertGraphLength), 0)) * convertGraphLength + Origin_x
                                                    recent_block_Pos_z = (snapToGrid(((DesignSurface1.SelectedObject.Y + (DesignSurface1.SelectedObject.Height / 2)) - Origin_y - sdz) / convertGraphLength, 2)) * convertGraphLength + Origin_y
                                                    recent_block_Pos_x = returnUsingUnit((recent_block_Pos_x - Origin_x) / convertGraphLength, editcylyzplanexunit.SelectedIndex) * convertGraphLength + Origin_x
                                                    recent_block_Pos_z = returnUsingUnit((recent_block_Pos_z - Origin_y) / convertGraphLength, editcylyzplanezunit.SelectedIndex) * convertGraphLength + Origin_y
                                                End If
                                            End If
                                        End If
                                        If (blockObject(index).type = [CType].poly) Then

                                            If (blockObject(index).poly.type = 0) Then
                                                recent_block_Pos_x = editblockstartX.Text * convertGraphLength + Origin_x
                                                recent_block_Pos_z = editBlockstartZ.Text * convertGraphLength + Origin_y

                                                recent_block_Pos_x = DesignSurface1.SelectedObject.pts(0).X
                                                recent_block_Pos_z = DesignSurface1.SelectedObject.pts(0).Y
                                                ' Polygons take the first point of the selected
                                                ' graphic, pts(0). That point is snapped, shifted by
                                                ' sdx and sdz, and run through the unit boxes for
                                                ' the regular polygon's start point.
                                                recent_block_Pos_x = (snapToGrid(((DesignSurface1.SelectedObject.pts(0).X - Origin_x) / convertGraphLength), 0)) * convertGraphLength + Origin_x - sdx
                                                recent_block_Pos_z = (snapToGrid(((DesignSurface1.SelectedObject.pts(0).Y - Origin_y) / convertGraphLength), 2)) * convertGraphLength + Origin_y - sdz
                                                recent_block_Pos_x = returnUsingUnit((recent_block_Pos_x - Origin_x) / convertGraphLength, editBlockSXUnit.SelectedIndex) * convertGraphLength + Origin_x
                                                recent_block_Pos_z = returnUsingUnit((recent_block_Pos_z - Origin_y) / convertGraphLength, editBlockSZUnit.SelectedIndex) * convertGraphLength + Origin_y
                                            End If
                                            If (blockObject(index).poly.type = 1) Then

                                                recent_block_Pos_x = DesignSurface1.SelectedObject.pts(0).X
                                                recent_block_Pos_z = DesignSurface1.SelectedObject.pts(0).Y
                                                ' Type 1 polygons follow the same steps with the
                                                ' irregular polygon's unit boxes.
                                                recent_block_Pos_x = (snapToGrid(((DesignSurface1.SelectedObject.pts(0).X - Origin_x) / convertGraphLength), 0)) * convertGraphLength + Origin_x - sdx
                                                recent_block_Pos_z = (snapToGrid(((DesignSurface1.SelectedObject.pts(0).Y - Origin_y) / convertGraphLength), 2)) * convertGraphLength + Origin_y - sdz
                                                recent_block_Pos_x = returnUsingUnit((recent_block_Pos_x - Origin_x) / convertGraphLength, editBlockIrregXUnit.SelectedIndex) * convertGraphLength + Origin_x
                                                recent_block_Pos_z = returnUsingUnit((recent_block_Pos_z - Origin_y) / convertGraphLength, editBlockIrregZUnit.SelectedIndex) * convertGraphLength + Origin_y
                                            End If
                                        End If
                                        ' recentBlockupdate receives the final position.
                                        ' dummyblock, if set, is then removed from the surface and
                                        ' cleared, so it is gone after every block redraw.
                                        recentBlockupdate(recent_block_Pos_x, recent_block_Pos_z)
                                        If Not dummyblock Is Nothing Then
                                            DesignSurface1.DeleteObject(dummyblock)
                                            dummyblock = Nothing
                                        End If
                                        DesignSurface1.Invalidate()
                                        ' As in every branch, the selection is cleared so the next
                                        ' object in sorted order starts with nothing selected.
                                        DesignSurface1.SelectedObject = Nothing
                                    End If
                                End If
                            End If

                        Next

                End Select
            End If
        Next
    End Sub


End Class
