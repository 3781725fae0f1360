' Removes placed layout items from the design surface, draws the navigator's miniature room view,
' and selects an item by its type and name. Each deletethe routine works on the record at its
' index field (Baffle_id, Block_id, Gril_id and so on), which must already match the surface's
' current selection. It drops the name from editsubobjInput, clears the record's flag and name,
' deletes its graphic parts, clears the selection and hides the edit panels. It also removes the
' type entry from editobjTypeInput once no names remain. ShowTheNavigator shows nfrm and then
' paints it through PaintNavigator, and CloseTheNavigator replaces that form with a fresh one.
Imports Welvoro.CoolSim
Imports PriroLio.GraphicObjects
Imports PriroLio.Database
Imports System.Math
Imports Welvoro.RSFLib
Imports System.Data.SqlClient
Imports System.Collections.Generic
Imports Welvoro.Comm
Imports Welvoro.Comm.Gui
Imports Welvoro.Comm.Graphics
Imports Microsoft.VisualBasic.ApplicationServices
Imports System.Threading.Thread
Imports Scripting
Imports Welvoro.Comm.RSF
Imports System.Runtime.Serialization.Formatters
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Drawing.Drawing2D
Imports Welvoro.CoolSim.CoolSimEngine
Imports System.Linq

Partial Public Class MainWindow
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Deletes the baffle at Baffle_id in arlBaffleObject and does nothing when the surface has no
    ''' selection. The baffle's graphic is deleted by reference, and DeleteSelectedObject is also
    ''' called, so whatever is currently selected goes as well.
    ''' </summary>
    Sub deletetheBaffle()
        If Not DesignSurface1.SelectedObject Is Nothing Then
            ' The name is read from the selection, so this must run before SelectedObject is
            ' cleared further down.
            Me.editsubobjInput.Items.Remove(Me.DesignSurface1.SelectedObject.Name)
            Me.DesignSurface1.DeleteObject(arlBaffleObject.Item(Baffle_id).baffleGraphicObject)
            ' With flag False the record is skipped by the scans in selectObjectfromType; the
            ' entry itself stays in the list.
            arlBaffleObject.Item(Baffle_id).flag = False
            Me.DesignSurface1.DeleteSelectedObject()
            Me.DesignSurface1.SelectedObject = Nothing
            arlBaffleObject.Item(Baffle_id).name = ""
            ' The BAFFLE type entry is removed only when editsubobjInput is empty after this
            ' removal; while other names remain it stays.
            If editsubobjInput.Items.Count = 0 Then Me.editobjTypeInput.Items.Remove("BAFFLE")
            Me.editblockTabControl.Visible = False
            Me.editPanel.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' Deletes the block at Block_id. Its main graphic is not deleted by reference but through
    ''' DeleteSelectedObject, so the current selection must be the block itself.
    ''' </summary>
    Sub deletetheBlock()
        If Not DesignSurface1.SelectedObject Is Nothing Then
            Me.editsubobjInput.Items.Remove(Me.DesignSurface1.SelectedObject.Name)
            blockObject(Block_id).flag = False
            ' Acts on SelectedObject, so it has to come before the selection is cleared on the
            ' next line.
            Me.DesignSurface1.DeleteSelectedObject()
            Me.DesignSurface1.SelectedObject = Nothing
            ' The label is optional, and a block without one skips this step.
            If Not blockObject(Block_id).textobject Is Nothing Then
                Me.DesignSurface1.DeleteObject(blockObject(Block_id).textobject)
            End If
            If editsubobjInput.Items.Count = 0 Then Me.editobjTypeInput.Items.Remove("BLOCK")
            blockObject(Block_id).name = ""
            Me.editblockTabControl.Visible = False
            Me.editPanel.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' Deletes the grille at Gril_id together with its two sets of line graphics. The name removed
    ''' from the list comes from the record, not from the selection.
    ''' </summary>
    Sub deletetheGril()
        Dim i As Integer
        If Not DesignSurface1.SelectedObject Is Nothing Then
            Me.editsubobjInput.Items.Remove(grilobject(Gril_id).name)
            grilobject(Gril_id).flag = False
            Me.DesignSurface1.DeleteObject(grilobject(Gril_id).grilGraphicobject)
            ' Every element of lineobject2 and then lineobject1 is deleted, indices 0 to Length -
            ' 1. Both arrays must be non-Nothing, because Length is read on them.
            For i = 0 To grilobject(Gril_id).lineobject2.Length - 1
                Me.DesignSurface1.DeleteObject(grilobject(Gril_id).lineobject2(i))
            Next
            For i = 0 To grilobject(Gril_id).lineobject1.Length - 1
                Me.DesignSurface1.DeleteObject(grilobject(Gril_id).lineobject1(i))
            Next
            grilobject(Gril_id).name = ""
            Me.DesignSurface1.SelectedObject = Nothing
            Me.editGrilTabcontrol.Visible = False
            Me.editPanel.Visible = False
            If editsubobjInput.Items.Count = 0 Then Me.editobjTypeInput.Items.Remove("GRILL")
        End If
    End Sub

    ''' <summary>
    ''' Deletes the cable cutout at Cable_id; it has a single graphic, so no loops over parts are
    ''' needed.
    ''' </summary>
    Sub deletethecable()
        If Not DesignSurface1.SelectedObject Is Nothing Then
            Me.editsubobjInput.Items.Remove(cableObject(Cable_id).name)
            cableObject(Cable_id).flag = False
            Me.DesignSurface1.DeleteObject(cableObject(Cable_id).cablegraphicobject)
            cableObject(Cable_id).name = ""
            Me.DesignSurface1.SelectedObject = Nothing
            Me.editCableTabcontrol.Visible = False
            Me.editPanel.Visible = False
            If Me.editsubobjInput.Items.Count = 0 Then Me.editobjTypeInput.Items.Remove("CABLE CUTOUT")
        End If
    End Sub
    ''' <summary>
    ''' Deletes the vent tile at Tile_id along with its two line arrays.
    ''' </summary>
    Sub deletetheTile()
        Dim i As Integer

        If Not DesignSurface1.SelectedObject Is Nothing Then
            Me.editsubobjInput.Items.Remove(Me.tileobject(Tile_id).name)
            Me.tileobject(Tile_id).flag = False
            ' Both loops run to Length - 2. For an array of Length 5, only indices 0 to 3 are
            ' passed to DeleteObject.
            For i = 0 To tileobject(Tile_id).lineobject2.Length - 2
                Me.DesignSurface1.DeleteObject(Me.tileobject(Tile_id).lineobject2(i))
            Next
            Me.DesignSurface1.DeleteObject(Me.tileobject(Tile_id).tileGraphicobject)
            For i = 0 To tileobject(Tile_id).lineobject.Length - 2
                Me.DesignSurface1.DeleteObject(Me.tileobject(Tile_id).lineobject(i))
            Next
            Me.DesignSurface1.SelectedObject = Nothing
            Me.tileobject(Tile_id).name = ""
            Me.editTileTabControl.Visible = False
            Me.editPanel.Visible = False
            If editsubobjInput.Items.Count = 0 Then Me.editobjTypeInput.Items.Remove("VENT TILES")
        End If
    End Sub
    ''' <summary>
    ''' Deletes the supplemental cooling unit at SupCool_id and every surface object tied to it. The
    ''' field num drives the loops: num - 1 outline lines and num slots in each per-part array, so
    ''' each of those arrays must hold at least num elements.
    ''' </summary>
    Sub deletetheSupcool()
        Dim i, j, k As Integer
        If Not DesignSurface1.SelectedObject Is Nothing Then
            Me.editsubobjInput.Items.Remove(Me.SupCoolobject(SupCool_id).name)
            Me.SupCoolobject(SupCool_id).flag = False
            ' Lines use indices 0 to num - 2; with num = 4 that is three line objects.
            For i = 0 To SupCoolobject(SupCool_id).num - 2
                Me.DesignSurface1.DeleteObject(Me.SupCoolobject(SupCool_id).lineobject(i))
            Next
            Me.DesignSurface1.DeleteObject(Me.SupCoolobject(SupCool_id).SupCoolGraphicobject)
            If Not Me.SupCoolobject(SupCool_id).arrowobject Is Nothing Then
                Me.DesignSurface1.DeleteObject(Me.SupCoolobject(SupCool_id).arrowobject)
            End If
            ' XDV is dereferenced whatever the make is, so it must be non-Nothing; only its
            ' stackobject is optional.
            If Not Me.SupCoolobject(SupCool_id).XDV.stackobject Is Nothing Then
                Me.DesignSurface1.DeleteObject(Me.SupCoolobject(SupCool_id).XDV.stackobject)
            End If

            If Not Me.SupCoolobject(SupCool_id).lnobject Is Nothing Then
                Me.DesignSurface1.DeleteObject(Me.SupCoolobject(SupCool_id).lnobject)
            End If
            ' The six loops below each walk 0 to num - 1 and skip empty slots, so parts that were
            ' never drawn are ignored.
            For j = 0 To Me.SupCoolobject(SupCool_id).num - 1
                If Not Me.SupCoolobject(SupCool_id).statObject(j) Is Nothing Then
                    Me.DesignSurface1.DeleteObject(Me.SupCoolobject(SupCool_id).statObject(j))
                End If
            Next
            For j = 0 To Me.SupCoolobject(SupCool_id).num - 1
                If Not Me.SupCoolobject(SupCool_id).cross_statobject(j) Is Nothing Then
                    Me.DesignSurface1.DeleteObject(Me.SupCoolobject(SupCool_id).cross_statobject(j))
                End If
            Next
            For j = 0 To Me.SupCoolobject(SupCool_id).num - 1
                If Not Me.SupCoolobject(SupCool_id).cross_coilobject(j) Is Nothing Then
                    Me.DesignSurface1.DeleteObject(Me.SupCoolobject(SupCool_id).cross_coilobject(j))
                End If
            Next
            For j = 0 To Me.SupCoolobject(SupCool_id).num - 1
                If Not Me.SupCoolobject(SupCool_id).coilObject(j) Is Nothing Then
                    Me.DesignSurface1.DeleteObject(Me.SupCoolobject(SupCool_id).coilObject(j))
                End If
            Next
            For j = 0 To Me.SupCoolobject(SupCool_id).num - 1
                If Not Me.SupCoolobject(SupCool_id).fan1object(j) Is Nothing Then
                    Me.DesignSurface1.DeleteObject(Me.SupCoolobject(SupCool_id).fan1object(j))
                End If
            Next
            For j = 0 To Me.SupCoolobject(SupCool_id).num - 1
                If Not Me.SupCoolobject(SupCool_id).fan2object(j) Is Nothing Then
                    Me.DesignSurface1.DeleteObject(Me.SupCoolobject(SupCool_id).fan2object(j))
                End If
            Next
            For j = 0 To Me.SupCoolobject(SupCool_id).num - 1
                If Not Me.SupCoolobject(SupCool_id).fan3object(j) Is Nothing Then
                    Me.DesignSurface1.DeleteObject(Me.SupCoolobject(SupCool_id).fan3object(j))
                End If
            Next
            ' The extra XDO lines exist only for that make. Their array is walked in full, and
            ' empty slots are skipped.
            If SupCoolobject(SupCool_id).make = SupCoolList.XDO Then
                For k = 0 To Me.SupCoolobject(SupCool_id).XDO.lineobject.Length - 1
                    If Not Me.SupCoolobject(SupCool_id).XDO.lineobject(k) Is Nothing Then
                        Me.DesignSurface1.DeleteObject(Me.SupCoolobject(SupCool_id).XDO.lineobject(k))
                    End If
                Next
            End If
            Me.SupCoolobject(SupCool_id).name = ""
            Me.DesignSurface1.SelectedObject = Nothing
            Me.editSupCoolTabControl.Visible = False
            Me.editPanel.Visible = False
            If editsubobjInput.Items.Count = 0 Then Me.editobjTypeInput.Items.Remove("Supplemental Cooling")
        End If
    End Sub
    ''' <summary>
    ''' Deletes the rack row at Rack_id. It also removes the row's builder records when it has them,
    ''' and all of its line, duct, cable, direction and label graphics.
    ''' </summary>
    Sub deletetheRack()
        Dim i, l As Integer
        Dim MyTmpArr() = Nothing
        Dim Mybvo As RackBuilderVO
        If Not DesignSurface1.SelectedObject Is Nothing Then
            Me.editsubobjInput.Items.Remove(Me.rackObject(Rack_id).name)
            Me.rackObject(Rack_id).flag = False
            ' Only rows with RackBuilderFlag = 1 are looked up in ArrAllRackInfo. Each entry there
            ' is an array whose first element is a RackBuilderVO.
            If Me.rackObject(Rack_id).RackBuilderFlag = 1 Then
                ' Walks backwards so that RemoveAt does not shift indices still to be visited.
                ' With entries 0 to 3 and matches at 1 and 2, removing 2 and then 1 leaves 0 and 3
                ' intact. Every matching entry is removed, not just the first.
                For l = ArrAllRackInfo.Count - 1 To 0 Step -1
                    MyTmpArr = ArrAllRackInfo.Item(l)
                    Mybvo = New RackBuilderVO
                    Mybvo = MyTmpArr(0)
                    If Mybvo.RackUnitName = rackObject(Rack_id).name Then
                        ArrAllRackInfo.RemoveAt(l)
                    End If
                Next
            End If
            ' A row has num - 1 line objects here, indices 0 to num - 2.
            For i = 0 To Me.rackObject(Rack_id).num - 2
                Me.DesignSurface1.DeleteObject(Me.rackObject(Rack_id).lineObject(i))
            Next
            For i = 0 To Me.rackObject(Rack_id).num - 1
                ' The check is on the array itself; when the array exists, all num elements are
                ' passed to DeleteObject.
                If Not Me.rackObject(Rack_id).ductGraphicObject Is Nothing Then
                    Me.DesignSurface1.DeleteObject(Me.rackObject(Rack_id).ductGraphicObject(i))
                End If
            Next
            For i = 0 To Me.rackObject(Rack_id).num - 1
                If Not Me.rackObject(Rack_id).cableGraphicObject Is Nothing Then
                    Me.DesignSurface1.DeleteObject(Me.rackObject(Rack_id).cableGraphicObject(i))
                End If
            Next

            Me.DesignSurface1.DeleteObject(Me.rackObject(Rack_id).rackGraphicobject)
            ' dirObject is deleted without a Nothing check, so every rack row must carry one.
            Me.DesignSurface1.DeleteObject(Me.rackObject(Rack_id).dirObject)
            If Not rackObject(Rack_id).textObject Is Nothing Then
                Me.DesignSurface1.DeleteObject(Me.rackObject(Rack_id).textObject)
            End If
            Me.rackObject(Rack_id).name = ""
            Me.DesignSurface1.SelectedObject = Nothing
            Me.editRackTabControl.Visible = False
            Me.editPanel.Visible = False
            ' When the last name is gone, the adaptive-rack combo box is emptied as well.
            If Me.editsubobjInput.Items.Count = 0 Then
                Me.editobjTypeInput.Items.Remove("ROW OF RACK")
                Me.cmbRacksForAdaptive.Items.Clear()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Deletes the CRAC at Crac_id only when Ductflag is 0. A CRAC with any other Ductflag is kept,
    ''' a critical message box is shown instead, and no state changes.
    ''' </summary>
    Sub deletetheCRAC()
        If Not DesignSurface1.SelectedObject Is Nothing Then
            If Me.crackObject(Crac_id).Ductflag = 0 Then
                Me.editsubobjInput.Items.Remove(Me.DesignSurface1.SelectedObject.Name)
                Me.crackObject(Crac_id).flag = False
                ' Every part of a CRAC is optional and checked for Nothing before deletion.
                If Not Me.crackObject(Crac_id).statObject Is Nothing Then
                    Me.DesignSurface1.DeleteObject(Me.crackObject(Crac_id).statObject)
                End If
                If Not Me.crackObject(Crac_id).recObject Is Nothing Then
                    Me.DesignSurface1.DeleteObject(Me.crackObject(Crac_id).recObject)
                End If

                If Not Me.crackObject(Crac_id).arrow Is Nothing Then
                    Me.DesignSurface1.DeleteObject(Me.crackObject(Crac_id).arrow)
                End If
                If Not Me.crackObject(Crac_id).makeText Is Nothing Then
                    Me.DesignSurface1.DeleteObject(Me.crackObject(Crac_id).makeText)
                End If

                If Not Me.crackObject(Crac_id).dirObject Is Nothing Then
                    Me.DesignSurface1.DeleteObject(Me.crackObject(Crac_id).dirObject)
                End If
                If Not Me.crackObject(Crac_id).ln1 Is Nothing Then
                    Me.DesignSurface1.DeleteObject(Me.crackObject(Crac_id).ln1)
                End If
                If Not Me.crackObject(Crac_id).ln2 Is Nothing Then
                    Me.DesignSurface1.DeleteObject(Me.crackObject(Crac_id).ln2)
                End If
                ' These four parts are also reset to Nothing after deletion, so later Nothing
                ' checks on the record see them as gone.
                If Not Me.crackObject(Crac_id).text Is Nothing Then
                    Me.DesignSurface1.DeleteObject(Me.crackObject(Crac_id).text)
                    Me.crackObject(Crac_id).text = Nothing
                End If
                If Not Me.crackObject(Crac_id).cross_coil Is Nothing Then
                    Me.DesignSurface1.DeleteObject(Me.crackObject(Crac_id).cross_coil)
                    Me.crackObject(Crac_id).cross_coil = Nothing
                End If
                If Not Me.crackObject(Crac_id).coilstatObject Is Nothing Then
                    Me.DesignSurface1.DeleteObject(Me.crackObject(Crac_id).coilstatObject)
                    Me.crackObject(Crac_id).coilstatObject = Nothing
                End If
                If Not Me.crackObject(Crac_id).cross_fan Is Nothing Then
                    Me.DesignSurface1.DeleteObject(Me.crackObject(Crac_id).cross_fan)
                    Me.crackObject(Crac_id).cross_fan = Nothing
                End If
                ' The CRAC's main graphic is removed through the selection, not by reference, so
                ' this must come before SelectedObject is cleared.
                Me.DesignSurface1.DeleteSelectedObject()
                Me.crackObject(Crac_id).name = ""
                Me.DesignSurface1.SelectedObject = Nothing
                Me.editCrackTabControl.Visible = False
                Me.editPanel.Visible = False
                If Me.editsubobjInput.Items.Count = 0 Then Me.editobjTypeInput.Items.Remove("CRAC")
                Me.crackObject(Crac_id).FlowType = -1
            Else
                MsgBox("Cannot Delete the CRAC.It is associated with DUCT ", MsgBoxStyle.Critical, "CoolSim")
            End If
        End If

    End Sub

    ''' <summary>
    ''' Draws the room and the visible part of the design surface into a 276-pixel square on the
    ''' navigator. sx and sz are surface positions used as the left and top of the orange view
    ''' rectangle.
    ''' </summary>
    Public Sub PaintNavigator(ByVal e As System.Windows.Forms.Form, ByVal sx As Double, ByVal sz As Double)
        Try
            Dim gx As System.Drawing.Graphics
            ' The Graphics object from GetGraphicsObject is disposed at the end of the method.
            gx = Me.GetGraphicsObject
            gx.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
            Dim outER As New Pen(System.Drawing.Color.Green, 3.0!)
            Dim roomCol As New SolidBrush(objRoom.Roomcolor)
            Dim scale, Navroomlength, Navroomwidth, originx, originy As Double
            Dim offsetx, offsety As Double
            ' Room size is converted to graph units by convertGraphLength before it is fitted.
            Navroomlength = Me.objRoom.RoomLength * convertGraphLength
            Navroomwidth = Me.objRoom.RoomWidth * convertGraphLength
            ' The longer side is scaled to 276 pixels and the shorter one is centred. Example:
            ' length 200 and width 100 give scale 1.38, a drawn height of 138, originy = 1 + (276
            ' - 138) / 2 = 70 and offsety 69.
            If Navroomlength >= Navroomwidth Then

                scale = 276 / Navroomlength
                originx = 0 + 1
                originy = 0 + 1 + (276 - Navroomwidth * scale) / 2
                offsetx = 0
                offsety = (276 - Navroomwidth * scale) / 2

                'Draw room outline
                gx.FillRectangle(roomCol, New Rectangle(originx, originy, 276, Navroomwidth * scale))
                ' The 276 width equals Navroomlength * scale, because scale was chosen as 276 /
                ' Navroomlength.
                gx.DrawRectangle(outER, New Rectangle(originx, originy, 276, Navroomwidth * scale))
            Else
                ' Reached only when the width is strictly larger: the height is fixed at 276 and
                ' the room is centred horizontally.
                scale = 276 / Navroomwidth
                originx = 0 + 1 + (276 - Navroomlength * scale) / 2
                originy = 0 + 1
                'Draw room outline
                gx.FillRectangle(roomCol, New Rectangle(originx, originy, Navroomlength * scale, 276))
                gx.DrawRectangle(outER, New Rectangle(originx, originy, Navroomlength * scale, 276))
                offsety = 0
                ' The offsets leave out the 1-pixel border, since the view rectangle adds that 1
                ' separately below.
                offsetx = (276 - Navroomlength * scale) / 2

            End If
            Dim e1 As System.Drawing.Point
            e1 = New Drawing.Point
            e1.X = CInt(sx)
            e1.Y = CInt(sz)
            Dim cx, cy, cw, ch As Double

            ' plot_mode picks which surface's zoom and size define the visible area.
            If plot_mode = False Then
                ' Surface pixels become room units: divide by convertGraphLength and zoom,
                ' subtract the origin in room units, and round to two decimals. Example: X 500,
                ' convertGraphLength 10, zoom 2 and Origin_x 50 give 500 / 20 - 5 = 20.
                cx = Math.Round((e1.X / (Me.convertGraphLength * DesignSurface1.Zoom)) - (Me.Origin_x / Me.convertGraphLength), 2)
                cy = Math.Round((e1.Y / (Me.convertGraphLength * DesignSurface1.Zoom)) - (Me.Origin_y / Me.convertGraphLength), 2)
                cw = Math.Round(Me.DesignSurface1.Width / (DesignSurface1.Zoom * Me.convertGraphLength), 2)
                ch = Math.Round(Me.DesignSurface1.Height / (DesignSurface1.Zoom * Me.convertGraphLength), 2)
            Else
                cx = Math.Round((e1.X / (Me.convertGraphLength * DesignSurface2.Zoom)) - (Me.Origin_x / Me.convertGraphLength), 2)
                cy = Math.Round((e1.Y / (Me.convertGraphLength * DesignSurface2.Zoom)) - (Me.Origin_y / Me.convertGraphLength), 2)
                cw = Math.Round(Me.DesignSurface2.Width / (DesignSurface2.Zoom * Me.convertGraphLength), 2)
                ch = Math.Round(Me.DesignSurface2.Height / (DesignSurface2.Zoom * Me.convertGraphLength), 2)
            End If

            cw = cw
            ch = ch
            ' Converted back to graph units and then to navigator pixels with the room's scale, so
            ' both use one coordinate system. Continuing the example: 20 * 10 = 200, then 200 *
            ' 1.38 + 1 = 277.
            cx = cx * Me.convertGraphLength
            cy = cy * Me.convertGraphLength
            cw = cw * Me.convertGraphLength
            ch = ch * Me.convertGraphLength

            cx = 1 + (cx * scale)
            cy = 1 + (cy * scale)
            cw = cw * scale
            ch = ch * scale
            ' Clipping keeps the rectangle inside the room. A negative top shrinks the height by
            ' the overhang and pins cy to 0, so cy -5 with ch 50 becomes cy 0 with ch 45. The
            ' bottom and right edges are trimmed to the scaled room size, and the left edge is
            ' handled like the top.
            If cy < 0 Then
                ch = ch - Math.Abs(cy)
                cy = 0
            End If
            If (cy + ch) > (Navroomwidth * scale) Then
                ch = ch - ((cy + ch) - (Navroomwidth * scale))
            End If
            If (cx + cw) > (Navroomlength * scale) Then
                cw = cw - ((cx + cw) - (Navroomlength * scale))
            End If
            If cx < 0 Then
                cw = cw - Math.Abs(cx)
                cx = 0
            End If
            ' The centring offsets are added after clipping, so the clipping tests above work in
            ' unshifted coordinates.
            cx = cx + offsetx
            cy = cy + offsety
            outER.Color = Color.DarkOrange
            outER.Width = 3.0F

            ' The Double values are converted to Integer when the Rectangle is built.
            gx.DrawRectangle(outER, New Rectangle(cx, cy, cw, ch))
            outER.Dispose()
            roomCol.Dispose()
            gx.Dispose()
        Catch ex As Exception
            ' Any drawing failure is rethrown as an ApplicationException, with the original kept
            ' as the inner exception.
            Throw New ApplicationException("Error Drawing Graphics Surface", ex)
        End Try


    End Sub
    ''' <summary>
    ''' Shows, refreshes and raises nfrm before painting, so the form's own repaint from Refresh
    ''' happens first and the navigator drawing lands on top. x and z pass straight through to
    ''' PaintNavigator.
    ''' </summary>
    Public Sub ShowTheNavigator(ByVal x As Double, ByVal z As Double)
        ' Any exception here is discarded, including the wrapped one from PaintNavigator.
        Try
            nfrm.Show()
            nfrm.Refresh()
            nfrm.BringToFront()
            PaintNavigator(nfrm, x, z)
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' A closed and disposed form cannot be shown again, so a new CoolSimNavForm replaces it for
    ''' the next ShowTheNavigator call.
    ''' </summary>
    Public Sub CloseTheNavigator()
        nfrm.Close()

        nfrm.Dispose()
        nfrm = New CoolSimNavForm

        ' Places the new form flush with the bottom-right corner of the main window.
        nfrm.Location = New System.Drawing.Point(MyBase.Location.X + Me.Width - nfrm.Width, MyBase.Location.Y + Me.Height - nfrm.Height)
    End Sub

    ''' <summary>
    ''' Sets the surface selection to the graphic of a live record (flag True) whose name equals
    ''' temp_name, searching the collection chosen by temp_type. Each loop runs to its end, so if
    ''' two live records share a name the last one wins. No match, or an unknown type, leaves the
    ''' selection unchanged.
    ''' </summary>
    Sub selectObjectfromType(ByVal temp_gbj As GraphicObject, ByVal temp_type As String, ByVal temp_name As String)
        Select Case temp_type
            Case Is = "CRAC"
                Dim i As Integer
                ' The loops are bounded by the count fields rather than the array lengths, so only
                ' the first count slots are searched.
                For i = 0 To Me.crack_count - 1 Step 1
                    If Me.crackObject(i).flag = True Then
                        If Me.crackObject(i).name = temp_name Then
                            Me.DesignSurface1.SelectedObject = Me.crackObject(i).crackGraphicObject
                        End If
                    End If
                Next
            Case Is = "RACK"
                Dim i As Integer
                For i = 0 To Me.rack_count - 1 Step 1
                    If Me.rackObject(i).flag = True Then
                        If Me.rackObject(i).name = temp_name Then
                            Me.DesignSurface1.SelectedObject = Me.rackObject(i).rackGraphicobject
                        End If
                    End If
                Next
            Case Is = "TILE"
                Dim i As Integer
                For i = 0 To Me.tile_count - 1 Step 1
                    If Me.tileobject(i).flag = True Then
                        If Me.tileobject(i).name = temp_name Then
                            Me.DesignSurface1.SelectedObject = Me.tileobject(i).tileGraphicobject
                        End If
                    End If
                Next
            Case Is = "BLOCK"
                Dim i As Integer
                For i = 0 To Me.block_count - 1 Step 1
                    If Me.blockObject(i).flag = True Then
                        If Me.blockObject(i).name = temp_name Then
                            Me.DesignSurface1.SelectedObject = Me.blockObject(i).blockgraphicobject
                        End If
                    End If
                Next
            Case Is = "BAFFLE"
                Dim i As Integer
                ' Baffles are kept in a list, so its Count bounds the loop instead of a separate
                ' counter.
                For i = 0 To Me.arlBaffleObject.Count - 1 Step 1
                    If Me.arlBaffleObject.Item(i).flag Then
                        If Me.arlBaffleObject.Item(i).name = temp_name Then
                            Me.DesignSurface1.SelectedObject = Me.arlBaffleObject.Item(i).baffleGraphicObject
                        End If

                    End If
                Next
            Case Is = "CABLE"
                Dim i As Integer
                For i = 0 To Me.cable_count - 1 Step 1
                    If Me.cableObject(i).flag = True Then
                        If Me.cableObject(i).name = temp_name Then
                            Me.DesignSurface1.SelectedObject = Me.cableObject(i).cablegraphicobject
                        End If
                    End If
                Next
            Case Is = "GRILL"
                Dim i As Integer
                For i = 0 To Me.gril_count - 1 Step 1
                    If Me.grilobject(i).flag = True Then
                        If Me.grilobject(i).name = temp_name Then
                            Me.DesignSurface1.SelectedObject = Me.grilobject(i).grilGraphicobject
                        End If
                    End If
                Next
            ' Callers must pass the supplemental cooling type in this lowercase spelling to reach
            ' this branch.
            Case Is = "supcool"
                Dim i As Integer
                For i = 0 To Me.SupCool_count - 1 Step 1
                    If Me.SupCoolobject(i).flag = True Then
                        If Me.SupCoolobject(i).name = temp_name Then
                            Me.DesignSurface1.SelectedObject = Me.SupCoolobject(i).SupCoolGraphicobject
                        End If
                    End If
                Next

        End Select
    End Sub

End Class
