' Keeps the block editor's stored shape values in step when the user picks a new unit or polygon
' kind, and edits the vertex list of an irregular polygon block. Each unit handler works on
' blockObject(Block_id) while DesignSurface1 has a BLOCK selected. It converts the stored number
' back to a base unit with returntofeetindex (returntoWatt for heat), then into the newly chosen
' unit, records the new unit index, and rewrites the matching text box. The polygon radio handlers
' read the shared ModeModule.dis_mode1 and dis_mode2 flags to decide whether to run regCheck or
' iregcheck at once, ask to save first, or drop back to the room editor. addVert and removeVert
' move poly.irreg.num and the count of irregList labels together by one, then reload the fields
' through irregList_SelectedIndexChanged.
#Region " Imports "
Imports Welvoro.RSFLib
Imports Welvoro.CoolSim
#End Region
Partial Public Class MainWindow
    Inherits System.Windows.Forms.Form


#Region " Variables "

    ''' <summary>
    ''' Each ComboBox pairs with a TextBox: its SelectedIndex is stored as the unit index of one
    ''' block value, and the box shows that value in that unit. WithEvents lets the Handles clauses
    ''' below attach to them.
    ''' </summary>
    Friend WithEvents editblockZDistUnit As System.Windows.Forms.ComboBox
    Friend WithEvents editblockXDistUnit As System.Windows.Forms.ComboBox
    Friend WithEvents editblockZDistInput As System.Windows.Forms.TextBox
    Friend WithEvents editblockXDistInput As System.Windows.Forms.TextBox
    Friend WithEvents regularPoly As System.Windows.Forms.RadioButton
    Friend WithEvents irregularPoly As System.Windows.Forms.RadioButton
    Friend WithEvents editblockstartX As System.Windows.Forms.TextBox
    Friend WithEvents editBlockstartY As System.Windows.Forms.TextBox
    Friend WithEvents editBlockstartZ As System.Windows.Forms.TextBox
    Friend WithEvents editblockReghgh As System.Windows.Forms.TextBox
    Friend WithEvents editBlockSXUnit As System.Windows.Forms.ComboBox
    Friend WithEvents editBlockSYUnit As System.Windows.Forms.ComboBox
    Friend WithEvents editBlockHgh As System.Windows.Forms.TextBox
    Friend WithEvents editBlockYcent As System.Windows.Forms.TextBox
    Friend WithEvents editBlockZcent As System.Windows.Forms.TextBox
    Friend WithEvents editBlockXcent As System.Windows.Forms.TextBox
    Friend WithEvents editBlockRad As System.Windows.Forms.TextBox
    Friend WithEvents editBlockHghCylUnit As System.Windows.Forms.ComboBox
    Friend WithEvents editBlockYcentUnit As System.Windows.Forms.ComboBox
    Friend WithEvents editBlockZcentUnit As System.Windows.Forms.ComboBox
    Friend WithEvents editBlockXcentUnit As System.Windows.Forms.ComboBox
    Friend WithEvents editBlockRadUnit As System.Windows.Forms.ComboBox

#End Region

#Region "EDITING COMP"
    ''' <summary>
    ''' Changing the unit keeps the physical height and re-expresses it in the new unit. Nothing
    ''' happens unless the current selection is a block.
    ''' </summary>
    Private Sub editblockHghUnit_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles editblockHghUnit.SelectedIndexChanged
        If Not DesignSurface1.SelectedObject Is Nothing Then
            If DesignSurface1.SelectedObject.Type = "BLOCK" Then
                ' Conversion must read cub.hUnit before the next line overwrites it. If the unit
                ' were stored first, the old number would be treated as already being in the new
                ' unit.
                blockObject(Block_id).cub.height = returnUsingUnit(returntofeetindex(blockObject(Block_id).cub.height, blockObject(Block_id).cub.hUnit), Me.editblockHghUnit.SelectedIndex)
                blockObject(Block_id).cub.hUnit = editblockHghUnit.SelectedIndex
                ' Rounding to 4 places affects only the text shown. The field keeps full
                ' precision, so 3.28083989 is shown as 3.2808.
                Me.editblockHghInput.Text = CStr(Math.Round(Me.blockObject(Block_id).cub.height, 4))
            End If
        End If

    End Sub
    ''' <summary>
    ''' Same convert-then-record order as the height handler, applied to cub.Xdist with cub.xUnit as
    ''' the old unit.
    ''' </summary>
    Private Sub editblockXDistUnit_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles editblockXDistUnit.SelectedIndexChanged
        If Not DesignSurface1.SelectedObject Is Nothing Then
            If DesignSurface1.SelectedObject.Type = "BLOCK" Then
                blockObject(Block_id).cub.Xdist = returnUsingUnit(returntofeetindex(blockObject(Block_id).cub.Xdist, blockObject(Block_id).cub.xUnit), Me.editblockXDistUnit.SelectedIndex)
                blockObject(Block_id).cub.xUnit = editblockXDistUnit.SelectedIndex
                Me.editblockXDistInput.Text = CStr(Math.Round(Me.blockObject(Block_id).cub.Xdist, 4))
            End If
        End If

    End Sub
    ''' <summary>
    ''' Converts cub.Ydist from cub.yunit to the chosen unit, in the same order as the other
    ''' distance handlers.
    ''' </summary>
    Private Sub editBlockYDistUnit_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles editBlockYDistUnit.SelectedIndexChanged
        If Not DesignSurface1.SelectedObject Is Nothing Then
            If DesignSurface1.SelectedObject.Type = "BLOCK" Then
                blockObject(Block_id).cub.Ydist = returnUsingUnit(returntofeetindex(blockObject(Block_id).cub.Ydist, blockObject(Block_id).cub.yunit), Me.editBlockYDistUnit.SelectedIndex)
                blockObject(Block_id).cub.yunit = editBlockYDistUnit.SelectedIndex
                Me.editBlockYDistInput.Text = CStr(Math.Round(Me.blockObject(Block_id).cub.Ydist, 4))

                ' Unlike the X and Z distance handlers, this one also calls editblockupdate after
                ' the conversion.
                editblockupdate()
            End If
        End If

    End Sub
    ''' <summary>
    ''' Converts cub.Zdist using cub.zUnit as the old unit. The stored unit is updated only after
    ''' the value is converted.
    ''' </summary>
    Private Sub editblockZDistUnit_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles editblockZDistUnit.SelectedIndexChanged
        If Not DesignSurface1.SelectedObject Is Nothing Then
            If DesignSurface1.SelectedObject.Type = "BLOCK" Then
                blockObject(Block_id).cub.Zdist = returnUsingUnit(returntofeetindex(blockObject(Block_id).cub.Zdist, blockObject(Block_id).cub.zUnit), Me.editblockZDistUnit.SelectedIndex)
                blockObject(Block_id).cub.zUnit = editblockZDistUnit.SelectedIndex
                Me.editblockZDistInput.Text = CStr(Math.Round(Me.blockObject(Block_id).cub.Zdist, 4))
            End If
        End If

    End Sub
    ''' <summary>
    ''' Cylinder radius counterpart. It has no Handles clause, so it runs only if attached with
    ''' AddHandler; the same holds for the other cylinder unit handlers below.
    ''' </summary>
    Private Sub editBlockRadUnit_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If Not DesignSurface1.SelectedObject Is Nothing Then
            If DesignSurface1.SelectedObject.Type = "BLOCK" Then
                blockObject(Block_id).cyl.Rad = returnUsingUnit(returntofeetindex(blockObject(Block_id).cyl.Rad, blockObject(Block_id).cyl.rUnit), Me.editBlockRadUnit.SelectedIndex)
                blockObject(Block_id).cyl.rUnit = editBlockRadUnit.SelectedIndex

                Me.editBlockRad.Text = CStr(Math.Round(Me.blockObject(Block_id).cyl.Rad, 4))
            End If
        End If

    End Sub

    ''' <summary>
    ''' Converts the cylinder height, which has its own hUnit separate from the cube's. The value is
    ''' shown in editBlockHgh.
    ''' </summary>
    Private Sub editBlockHghCylUnit_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If Not DesignSurface1.SelectedObject Is Nothing Then
            If DesignSurface1.SelectedObject.Type = "BLOCK" Then

                blockObject(Block_id).cyl.height = returnUsingUnit(returntofeetindex(blockObject(Block_id).cyl.height, blockObject(Block_id).cyl.hUnit), Me.editBlockHghCylUnit.SelectedIndex)
                blockObject(Block_id).cyl.hUnit = editBlockHghCylUnit.SelectedIndex

                Me.editBlockHgh.Text = CStr(Math.Round(Me.blockObject(Block_id).cyl.height, 4))
            End If
        End If

    End Sub

    ''' <summary>
    ''' Converts the cylinder centre X from cyl.xUnit to the chosen unit before recording that unit.
    ''' </summary>
    Private Sub editBlockXcentUnit_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If Not DesignSurface1.SelectedObject Is Nothing Then
            If DesignSurface1.SelectedObject.Type = "BLOCK" Then
                blockObject(Block_id).cyl.Xcent = returnUsingUnit(returntofeetindex(blockObject(Block_id).cyl.Xcent, blockObject(Block_id).cyl.xUnit), Me.editBlockXcentUnit.SelectedIndex)
                blockObject(Block_id).cyl.xUnit = editBlockXcentUnit.SelectedIndex

                Me.editBlockXcent.Text = CStr(Math.Round(Me.blockObject(Block_id).cyl.Xcent, 4))
            End If
        End If

    End Sub

    ''' <summary>
    ''' Same pattern for the cylinder centre Y with cyl.yUnit.
    ''' </summary>
    Private Sub editBlockYcentUnit_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If Not DesignSurface1.SelectedObject Is Nothing Then
            If DesignSurface1.SelectedObject.Type = "BLOCK" Then
                blockObject(Block_id).cyl.Ycent = returnUsingUnit(returntofeetindex(blockObject(Block_id).cyl.Ycent, blockObject(Block_id).cyl.yUnit), Me.editBlockYcentUnit.SelectedIndex)
                blockObject(Block_id).cyl.yUnit = editBlockYcentUnit.SelectedIndex

                Me.editBlockYcent.Text = CStr(Math.Round(Me.blockObject(Block_id).cyl.Ycent, 4))
            End If
        End If

    End Sub

    ''' <summary>
    ''' Same pattern for the cylinder centre Z with cyl.zunit.
    ''' </summary>
    Private Sub editBlockZcentUnit_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If Not DesignSurface1.SelectedObject Is Nothing Then
            If DesignSurface1.SelectedObject.Type = "BLOCK" Then
                blockObject(Block_id).cyl.zcent = returnUsingUnit(returntofeetindex(blockObject(Block_id).cyl.zcent, blockObject(Block_id).cyl.zunit), Me.editBlockZcentUnit.SelectedIndex)
                blockObject(Block_id).cyl.zunit = editBlockZcentUnit.SelectedIndex

                Me.editBlockZcent.Text = CStr(Math.Round(Me.blockObject(Block_id).cyl.zcent, 4))
            End If
        End If

    End Sub


    ''' <summary>
    ''' Heat generation goes through returntoWatt and returnCCapUsingUnit rather than the length
    ''' helpers. It is shown to 3 decimal places rather than 4.
    ''' </summary>
    Private Sub editBlockHeatGenUnit_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles editBlockHeatGenUnit.SelectedIndexChanged
        If Not DesignSurface1.SelectedObject Is Nothing Then
            If DesignSurface1.SelectedObject.Type = "BLOCK" Then
                blockObject(Block_id).heat = returnCCapUsingUnit(returntoWatt(blockObject(Block_id).heat, blockObject(Block_id).heatUnit), Me.editBlockHeatGenUnit.SelectedIndex)
                blockObject(Block_id).heatUnit = editBlockHeatGenUnit.SelectedIndex
                Me.editblockheatgenInput.Text = CStr(Math.Round(Me.blockObject(Block_id).heat, 3))
            End If
        End If

    End Sub

#End Region


    ''' <summary>
    ''' Switches the selected block to a regular polygon, subject to the dis_mode flags. When
    ''' changes are pending, it can save or abandon the model and return to the room editor instead.
    ''' </summary>
    Private Sub regularPoly_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles regularPoly.CheckedChanged
        If Not DesignSurface1.SelectedObject Is Nothing Then
            ' CheckedChanged fires for both the button losing and the button gaining the check.
            ' Only the newly checked button acts.
            If Me.regularPoly.Checked = True Then
                If Not DesignSurface1.SelectedObject Is Nothing Then
                    If ModeModule.dis_mode1 = 0 Then

                        ' With both flags at zero, the scratch copy is saved and the shape switch
                        ' runs at once, with no prompt.
                        If ModeModule.dis_mode2 = 0 Then
                            SaveTheScratch()
                            regCheck()
                            Exit Sub
                        Else

                            Dim mesgboxresult As Integer
                            Dim matchID As String
                            ' Only OK takes the save branch and any
                            ' other answer takes the Else.
                            mesgboxresult = MsgBox("The model is modified, do you want to save the new model?", MsgBoxStyle.OkCancel, "CoolSim")
                            ' OK path: the switch is applied first, then the flags are set before
                            ' the save-as dialog runs.
                            If mesgboxresult = MsgBoxResult.Ok Then
                                SaveTheScratch()
                                regCheck()
                                ModeModule.dis_mode2 = 2
                                ModeModule.dis_mode1 = 1
                                ' fname is remembered so the code can tell, after saveAsMenu_Click
                                ' returns, whether the save-as changed it.
                                matchID = fname
                                ' Selection and SimName/SimLoc are cleared before saveAsMenu_Click
                                ' is called.
                                DesignSurface1.SelectedObject = Nothing

                                SimName = "" : SimLoc = ""
                                saveAsMenu_Click(sender, e)
                                ' After the save, the editor returns to the room object. The room
                                ' tab is the only edit tab left visible, and the edit panel is
                                ' hidden.
                                DesignSurface1.SelectedObject = roomGraphicobject
                                editCrackTabControl.Visible = False
                                editblockTabControl.Visible = False
                                editbaffleTabControl.Visible = False
                                editTileTabControl.Visible = False
                                editRackTabControl.Visible = False
                                editCableTabcontrol.Visible = False
                                editRoomTabControl.Visible = True
                                editroomupdate()
                                editPanel.Visible = False

                                ' If fname is unchanged, the flags stay at 2 and 1. Otherwise both
                                ' flags return to 0 and SimName/SimLoc are cleared again.
                                If matchID = fname Then
                                Else
                                    ModeModule.dis_mode2 = 0
                                    ModeModule.dis_mode1 = 0
                                    SimName = ""
                                    SimLoc = ""

                                End If

                            Else

                                ' Cancel path: selects the room object and shows only the room
                                ' tab, then sets dis_mode2 to 1. It deletes any dummyblock and
                                ' exits without calling regCheck.
                                DesignSurface1.SelectedObject = roomGraphicobject
                                editCrackTabControl.Visible = False
                                editblockTabControl.Visible = False
                                editbaffleTabControl.Visible = False
                                editTileTabControl.Visible = False
                                editRackTabControl.Visible = False
                                editCableTabcontrol.Visible = False
                                editRoomTabControl.Visible = True
                                editroomupdate()
                                ModeModule.dis_mode2 = 1
                                If Not dummyblock Is Nothing Then
                                    DesignSurface1.DeleteObject(dummyblock)
                                    dummyblock = Nothing
                                End If
                                Exit Sub
                            End If
                        End If


                    End If

                    ' Reached when dis_mode1 was already 1 on entry, or when the OK path left it
                    ' at 1 because fname was unchanged. In that second case SaveTheScratch and
                    ' regCheck run a second time.
                    If ModeModule.dis_mode1 = 1 Then
                        SaveTheScratch()
                        regCheck()
                    End If
                End If
            End If

        End If

    End Sub

    ''' <summary>
    ''' Irregular polygon counterpart of regularPoly_CheckedChanged with the same flag logic. It
    ''' calls iregcheck and never calls SaveTheScratch.
    ''' </summary>
    Private Sub irregularPoly_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles irregularPoly.CheckedChanged
        If Not DesignSurface1.SelectedObject Is Nothing Then
            If Me.irregularPoly.Checked = True Then
                If Not DesignSurface1.SelectedObject Is Nothing Then


                    If ModeModule.dis_mode1 = 0 Then
                        If ModeModule.dis_mode2 = 0 Then
                            iregcheck()
                            Exit Sub
                        Else
                            Dim mesgboxresult As Integer
                            Dim matchID As String
                            mesgboxresult = MsgBox("The model is modified, do you want to save the new model?", MsgBoxStyle.OkCancel, "CoolSim")
                            If mesgboxresult = MsgBoxResult.Ok Then
                                iregcheck()
                                ModeModule.dis_mode2 = 2
                                ModeModule.dis_mode1 = 1
                                matchID = fname

                                DesignSurface1.SelectedObject = Nothing
                                SimName = "" : SimLoc = ""
                                saveAsMenu_Click(sender, e)

                                DesignSurface1.SelectedObject = roomGraphicobject
                                editCrackTabControl.Visible = False
                                editblockTabControl.Visible = False
                                editbaffleTabControl.Visible = False
                                editTileTabControl.Visible = False
                                editRackTabControl.Visible = False
                                editCableTabcontrol.Visible = False
                                editRoomTabControl.Visible = True
                                editroomupdate()
                                editPanel.Visible = False

                                If matchID = fname Then

                                Else
                                    ModeModule.dis_mode2 = 0
                                    ModeModule.dis_mode1 = 0
                                    SimName = ""
                                    SimLoc = ""

                                End If

                            Else
                                DesignSurface1.SelectedObject = roomGraphicobject
                                editCrackTabControl.Visible = False
                                editblockTabControl.Visible = False
                                editbaffleTabControl.Visible = False
                                editTileTabControl.Visible = False
                                editRackTabControl.Visible = False
                                editCableTabcontrol.Visible = False
                                editRoomTabControl.Visible = True
                                editroomupdate()
                                ModeModule.dis_mode2 = 1
                                If Not dummyblock Is Nothing Then
                                    DesignSurface1.DeleteObject(dummyblock)
                                    dummyblock = Nothing
                                End If
                                Exit Sub
                            End If
                        End If


                    End If
                    If ModeModule.dis_mode1 = 1 Then
                        iregcheck()
                    End If
                End If
            End If

        End If

    End Sub


    ''' <summary>
    ''' Inserts a new vertex right after the selected one, placed at the midpoint of the edge that
    ''' starts at the selected vertex. The list and the selection are then refreshed.
    ''' </summary>
    Private Sub addVert_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles addVert.Click

        ' The vertex count comes from the list labels, so poly.irreg.vert must hold at least that
        ' many entries for the copy loop below.
        Dim vertCount As Integer = irregList.Items.Count


        Dim i As Integer
        Dim vert As String

        '' below variables are declared to temporary store old some parameter values
        Dim ixo, j2 As Integer
        Dim xo(), yo(), zo() As Double
        Dim xou(), you(), zou() As Integer
        Dim xb, yb As Double
        ' More than 24 labels means 25 vertices already exist, which is the cap.
        If vertCount > 24 Then
            MsgBox("Maximum Number of vertices can not exceed 25", MsgBoxStyle.Information, "CoolSim")
            Exit Sub
        End If


        ''temporarily store the old irregularvertices values


        i = irregList.SelectedIndex
        ' With nothing selected, there is no anchor vertex and nothing is inserted.
        If i < 0 Then Exit Sub
        ixo = 0


        ' The temporary arrays hold a full copy of every current vertex and its three unit
        ' indexes.
        ReDim xo(vertCount - 1)
        ReDim yo(vertCount - 1)
        ReDim zo(vertCount - 1)
        ReDim xou(vertCount - 1)
        ReDim you(vertCount - 1)
        ReDim zou(vertCount - 1)


        For j2 = 0 To vertCount - 1
            xo(j2) = Me.blockObject(Block_id).poly.irreg.vert(j2).x
            yo(j2) = Me.blockObject(Block_id).poly.irreg.vert(j2).y
            zo(j2) = Me.blockObject(Block_id).poly.irreg.vert(j2).z
            xou(j2) = Me.blockObject(Block_id).poly.irreg.vert(j2).xunit
            you(j2) = Me.blockObject(Block_id).poly.irreg.vert(j2).yunit
            zou(j2) = Me.blockObject(Block_id).poly.irreg.vert(j2).zunit
        Next j2


        vertCount += 1
        ' ReDim without Preserve clears the vertex array, which is why the copy above is taken
        ' first.
        ReDim Me.blockObject(Block_id).poly.irreg.vert(vertCount - 1)


        ' Copies the saved vertices back and skips slot i+1, shifting later vertices up by one.
        ' With A,B,C,D and i=1 the result is A,B,(empty),C,D.
        For j2 = 0 To vertCount - 1
            If Not j2 = i + 1 Then
                Me.blockObject(Block_id).poly.irreg.vert(j2).x = xo(ixo)
                Me.blockObject(Block_id).poly.irreg.vert(j2).y = yo(ixo)
                Me.blockObject(Block_id).poly.irreg.vert(j2).z = zo(ixo)
                Me.blockObject(Block_id).poly.irreg.vert(j2).xunit = xou(ixo)
                Me.blockObject(Block_id).poly.irreg.vert(j2).yunit = you(ixo)
                Me.blockObject(Block_id).poly.irreg.vert(j2).zunit = zou(ixo)
                ixo = ixo + 1
            End If

        Next j2
        ' irregList.Items.Count still holds the old count. So i+1 equal to it means the last
        ' vertex is selected, and the new point goes on the closing edge back to vertex 0.
        If Not (i + 1 = irregList.Items.Count) Then
            ' The midpoint is taken per coordinate: a vertex i at (0,0,0) and a following vertex
            ' at (4,2,0) give (2,1,0).
            Me.blockObject(Block_id).poly.irreg.vert(i + 1).x = 0.5 * (Me.blockObject(Block_id).poly.irreg.vert(i).x + Me.blockObject(Block_id).poly.irreg.vert(i + 2).x)
            Me.blockObject(Block_id).poly.irreg.vert(i + 1).y = 0.5 * (Me.blockObject(Block_id).poly.irreg.vert(i).y + Me.blockObject(Block_id).poly.irreg.vert(i + 2).y)
            Me.blockObject(Block_id).poly.irreg.vert(i + 1).z = 0.5 * (Me.blockObject(Block_id).poly.irreg.vert(i).z + Me.blockObject(Block_id).poly.irreg.vert(i + 2).z)
            ' The new vertex takes the unit indexes of vertex i, not of its other neighbour.
            Me.blockObject(Block_id).poly.irreg.vert(i + 1).xunit = Me.blockObject(Block_id).poly.irreg.vert(i).xunit
            Me.blockObject(Block_id).poly.irreg.vert(i + 1).yunit = Me.blockObject(Block_id).poly.irreg.vert(i).yunit
            Me.blockObject(Block_id).poly.irreg.vert(i + 1).zunit = Me.blockObject(Block_id).poly.irreg.vert(i).zunit
            blockObject(Block_id).poly.irreg.num = vertCount


        Else
            ' Closing-edge case: averages the last vertex with vertex 0. With 3 vertices and i=2,
            ' the new vertex 3 sits between vertices 2 and 0.
            Me.blockObject(Block_id).poly.irreg.vert(i + 1).x = 0.5 * (Me.blockObject(Block_id).poly.irreg.vert(i).x + Me.blockObject(Block_id).poly.irreg.vert(0).x)
            Me.blockObject(Block_id).poly.irreg.vert(i + 1).y = 0.5 * (Me.blockObject(Block_id).poly.irreg.vert(i).y + Me.blockObject(Block_id).poly.irreg.vert(0).y)
            Me.blockObject(Block_id).poly.irreg.vert(i + 1).z = 0.5 * (Me.blockObject(Block_id).poly.irreg.vert(i).z + Me.blockObject(Block_id).poly.irreg.vert(0).z)
            Me.blockObject(Block_id).poly.irreg.vert(i + 1).xunit = Me.blockObject(Block_id).poly.irreg.vert(i).xunit
            Me.blockObject(Block_id).poly.irreg.vert(i + 1).yunit = Me.blockObject(Block_id).poly.irreg.vert(i).yunit
            Me.blockObject(Block_id).poly.irreg.vert(i + 1).zunit = Me.blockObject(Block_id).poly.irreg.vert(i).zunit
            blockObject(Block_id).poly.irreg.num = vertCount
        End If
        ' Labels are numbered by position, so the new label is appended at the end; with 4
        ' vertices it reads "Vertex-5". The new vertex's data itself sits at i+1.
        vert = "Vertex-" & vertCount.ToString

        irregList.Items.Add(vert)

        ' xb and yb are never assigned here, so recentBlockupdate receives 0 and 0.
        recentBlockupdate(xb, yb)
        ' Selects the inserted vertex and calls the list handler directly so the coordinate and
        ' unit fields load its values.
        irregList.SelectedIndex = i + 1
        irregList_SelectedIndexChanged(sender, e)


    End Sub

    ''' <summary>
    ''' Removes the selected vertex by compacting the others down over it, then applies the change
    ''' through updateBttn_Click.
    ''' </summary>
    Private Sub removeVert_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles removeVert.Click


        Dim vertCount As Integer = irregList.Items.Count
        Dim x As Integer

        Dim ixo, j2 As Integer
        Dim xo(), yo(), zo() As Double
        Dim xou(), you(), zou() As Integer
        If Not DesignSurface1.SelectedObject Is Nothing Then
            ' A block needs more than 3 vertices for one to be removed, so at least 3 always
            ' remain.
            If vertCount > 3 Then

                ixo = 0
                ' If nothing is selected, j2 is -1 and no vertex is skipped. Only num-1 entries
                ' are written back, so the last vertex is dropped instead.
                j2 = irregList.SelectedIndex

                ' ReDim n gives n+1 elements, so these arrays have one spare slot beyond the
                ' vertex count.
                ReDim xo(vertCount)
                ReDim yo(vertCount)
                ReDim zo(vertCount)
                ReDim xou(vertCount)
                ReDim you(vertCount)
                ReDim zou(vertCount)


                ' The loop runs to poly.irreg.num rather than the label count, so the two must
                ' agree.
                For x = 0 To blockObject(Block_id).poly.irreg.num - 1
                    If Not x = j2 Then
                        xo(ixo) = Me.blockObject(Block_id).poly.irreg.vert(x).x
                        yo(ixo) = Me.blockObject(Block_id).poly.irreg.vert(x).y
                        zo(ixo) = Me.blockObject(Block_id).poly.irreg.vert(x).z
                        xou(ixo) = Me.blockObject(Block_id).poly.irreg.vert(x).xunit
                        you(ixo) = Me.blockObject(Block_id).poly.irreg.vert(x).yunit
                        zou(ixo) = Me.blockObject(Block_id).poly.irreg.vert(x).zunit
                        ixo = ixo + 1
                    End If

                Next x


                ' Selection moves to 0 before the last label is removed, so it never points at a
                ' removed item. Labels are positional, so dropping the last one leaves 1..n-1.
                irregList.SelectedIndex = 0
                irregList.Items.RemoveAt(irregList.Items.Count - 1)

                ' The vert array keeps its length; only the first num entries are rewritten.
                ' Removing C from A,B,C,D,E gives A,B,D,E, and slot 4 keeps E.
                Me.blockObject(Block_id).poly.irreg.num -= 1
                For x = 0 To blockObject(Block_id).poly.irreg.num - 1
                    Me.blockObject(Block_id).poly.irreg.vert(x).x = xo(x)
                    Me.blockObject(Block_id).poly.irreg.vert(x).y = yo(x)
                    Me.blockObject(Block_id).poly.irreg.vert(x).z = zo(x)
                    Me.blockObject(Block_id).poly.irreg.vert(x).xunit = xou(x)
                    Me.blockObject(Block_id).poly.irreg.vert(x).yunit = you(x)
                    Me.blockObject(Block_id).poly.irreg.vert(x).zunit = zou(x)
                Next x
                irregList.SelectedIndex = 0
                ' Reloads the fields for vertex 0, since the previously selected index may no
                ' longer exist.
                irregList_SelectedIndexChanged(sender, e)


                updateBttn_Click(sender, e)

            Else
                MsgBox("Less than three vertices is not allowed", MsgBoxStyle.Information)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Regular polygon start X: converted from reg.sXUnit before the new unit index is stored.
    ''' </summary>
    Private Sub editBlockSXUnit_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles editBlockSXUnit.SelectedIndexChanged
        If Not DesignSurface1.SelectedObject Is Nothing Then
            If DesignSurface1.SelectedObject.Type = "BLOCK" Then
                blockObject(Block_id).poly.reg.startX = returnUsingUnit(returntofeetindex(blockObject(Block_id).poly.reg.startX, blockObject(Block_id).poly.reg.sXUnit), Me.editBlockSXUnit.SelectedIndex)
                blockObject(Block_id).poly.reg.sXUnit = editBlockSXUnit.SelectedIndex

                Me.editblockstartX.Text = CStr(Math.Round(Me.blockObject(Block_id).poly.reg.startX, 4))

            End If
        End If

    End Sub
    ''' <summary>
    ''' Same pattern for the regular polygon start Y with reg.sYUnit.
    ''' </summary>
    Private Sub editBlockSyUnit_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles editBlockSYUnit.SelectedIndexChanged
        If Not DesignSurface1.SelectedObject Is Nothing Then
            If DesignSurface1.SelectedObject.Type = "BLOCK" Then
                blockObject(Block_id).poly.reg.StartY = returnUsingUnit(returntofeetindex(blockObject(Block_id).poly.reg.StartY, blockObject(Block_id).poly.reg.sYUnit), Me.editBlockSYUnit.SelectedIndex)
                blockObject(Block_id).poly.reg.sYUnit = editBlockSYUnit.SelectedIndex

                Me.editBlockstartY.Text = CStr(Math.Round(Me.blockObject(Block_id).poly.reg.StartY, 4))

            End If
        End If

    End Sub
    ''' <summary>
    ''' Same pattern for the regular polygon start Z with reg.sZUnit.
    ''' </summary>
    Private Sub editBlockSzUnit_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles editBlockSZUnit.SelectedIndexChanged
        If Not DesignSurface1.SelectedObject Is Nothing Then
            If DesignSurface1.SelectedObject.Type = "BLOCK" Then
                blockObject(Block_id).poly.reg.startz = returnUsingUnit(returntofeetindex(blockObject(Block_id).poly.reg.startz, blockObject(Block_id).poly.reg.sZUnit), Me.editBlockSZUnit.SelectedIndex)
                blockObject(Block_id).poly.reg.sZUnit = editBlockSZUnit.SelectedIndex

                Me.editBlockstartZ.Text = CStr(Math.Round(Me.blockObject(Block_id).poly.reg.startz, 4))

            End If
        End If

    End Sub
    ''' <summary>
    ''' Converts the regular polygon length using reg.lUnit as the old unit.
    ''' </summary>
    Private Sub editBlockreglenUnit_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles editblockreglenunit.SelectedIndexChanged
        If Not DesignSurface1.SelectedObject Is Nothing Then
            If DesignSurface1.SelectedObject.Type = "BLOCK" Then
                blockObject(Block_id).poly.reg.length = returnUsingUnit(returntofeetindex(blockObject(Block_id).poly.reg.length, blockObject(Block_id).poly.reg.lUnit), Me.editblockreglenunit.SelectedIndex)
                blockObject(Block_id).poly.reg.lUnit = editblockreglenunit.SelectedIndex

                Me.editblockreglen.Text = CStr(Math.Round(Me.blockObject(Block_id).poly.reg.length, 4))

            End If
        End If

    End Sub
    ''' <summary>
    ''' Converts the regular polygon height using reg.hUnit; the value is shown in editblockReghgh.
    ''' </summary>
    Private Sub editBlockhghregUnit_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles editBlockHghregUnit.SelectedIndexChanged
        If Not DesignSurface1.SelectedObject Is Nothing Then
            If DesignSurface1.SelectedObject.Type = "BLOCK" Then
                blockObject(Block_id).poly.reg.height = returnUsingUnit(returntofeetindex(blockObject(Block_id).poly.reg.height, blockObject(Block_id).poly.reg.hUnit), Me.editBlockHghregUnit.SelectedIndex)
                blockObject(Block_id).poly.reg.hUnit = editBlockHghregUnit.SelectedIndex

                Me.editblockReghgh.Text = CStr(Math.Round(Me.blockObject(Block_id).poly.reg.height, 4))

            End If
        End If

    End Sub
    ''' <summary>
    ''' The irregular polygon height has a single unit, poly.irreg.hunit, separate from the
    ''' per-vertex units.
    ''' </summary>
    Private Sub editBlockirreghghUnit_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles editBlockIrregHghUnit.SelectedIndexChanged
        If Not DesignSurface1.SelectedObject Is Nothing Then
            If DesignSurface1.SelectedObject.Type = "BLOCK" Then
                blockObject(Block_id).poly.irreg.height = returnUsingUnit(returntofeetindex(blockObject(Block_id).poly.irreg.height, blockObject(Block_id).poly.irreg.hunit), Me.editBlockIrregHghUnit.SelectedIndex)
                blockObject(Block_id).poly.irreg.hunit = editBlockIrregHghUnit.SelectedIndex

                Me.editBlockIrregHgh.Text = CStr(Math.Round(Me.blockObject(Block_id).poly.irreg.height, 4))

            End If
        End If

    End Sub
    ''' <summary>
    ''' Units are kept per vertex, so only the vertex selected in irregList is converted and the
    ''' others keep their own units.
    ''' </summary>
    Private Sub editBlockirregxUnit_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles editBlockIrregXUnit.SelectedIndexChanged
        If Not DesignSurface1.SelectedObject Is Nothing Then
            If DesignSurface1.SelectedObject.Type = "BLOCK" Then
                Dim i2 As Integer
                ' The index is used without a range check, so a vertex must be selected in
                ' irregList when this fires.
                i2 = irregList.SelectedIndex

                blockObject(Block_id).poly.irreg.vert(i2).x = returnUsingUnit(returntofeetindex(blockObject(Block_id).poly.irreg.vert(i2).x, blockObject(Block_id).poly.irreg.vert(i2).xunit), Me.editBlockIrregXUnit.SelectedIndex)
                blockObject(Block_id).poly.irreg.vert(i2).xunit = editBlockIrregXUnit.SelectedIndex

                Me.editBlockIrregX.Text = CStr(Math.Round(Me.blockObject(Block_id).poly.irreg.vert(i2).x, 4))


            End If
        End If

    End Sub

    ''' <summary>
    ''' Converts the y coordinate of the selected vertex from its own yunit. Other vertices are not
    ''' touched.
    ''' </summary>
    Private Sub editBlockirregyUnit_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles editBlockIrregYUnit.SelectedIndexChanged
        If Not DesignSurface1.SelectedObject Is Nothing Then
            If DesignSurface1.SelectedObject.Type = "BLOCK" Then
                Dim i2 As Integer
                i2 = irregList.SelectedIndex

                blockObject(Block_id).poly.irreg.vert(i2).y = returnUsingUnit(returntofeetindex(blockObject(Block_id).poly.irreg.vert(i2).y, blockObject(Block_id).poly.irreg.vert(i2).yunit), Me.editBlockIrregYUnit.SelectedIndex)
                blockObject(Block_id).poly.irreg.vert(i2).yunit = editBlockIrregYUnit.SelectedIndex

                Me.editBlockIrregY.Text = CStr(Math.Round(Me.blockObject(Block_id).poly.irreg.vert(i2).y, 4))

            End If
        End If

    End Sub

    ''' <summary>
    ''' Converts the z coordinate of the selected vertex from its own zunit. A list selection is
    ''' required here too.
    ''' </summary>
    Private Sub editBlockirregzUnit_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles editBlockIrregZUnit.SelectedIndexChanged
        If Not DesignSurface1.SelectedObject Is Nothing Then
            If DesignSurface1.SelectedObject.Type = "BLOCK" Then
                Dim i2 As Integer
                i2 = irregList.SelectedIndex

                blockObject(Block_id).poly.irreg.vert(i2).z = returnUsingUnit(returntofeetindex(blockObject(Block_id).poly.irreg.vert(i2).z, blockObject(Block_id).poly.irreg.vert(i2).zunit), Me.editBlockIrregZUnit.SelectedIndex)
                blockObject(Block_id).poly.irreg.vert(i2).zunit = editBlockIrregZUnit.SelectedIndex

                Me.editBlockIrregZ.Text = CStr(Math.Round(Me.blockObject(Block_id).poly.irreg.vert(i2).z, 4))

            End If
        End If

    End Sub

End Class
