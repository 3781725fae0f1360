' Handles MainWindow events for editing block geometry (irregular-block height and cylinder radius
' and height in the XY and YZ planes), the tile layout dialog, the block location list, cable
' result plotting and ranges, the PDU flow rate, and name fields. Each Leave handler builds a
' synthetic Enter KeyEventArgs and calls its KeyDown handler, so tabbing away commits through the
' same path as pressing Enter. The handlers share state in blockObject(Block_id), objRoom,
' DesignSurface1.SelectedObject and the tilelayout_* fields, which carry values to and from the
' mfrs form. A radius handler stores cyl.Rad before it calls the matching height handler, because
' that handler adds cyl.Rad when it computes its value.
Imports Welvoro
Imports Welvoro.CoolSim
Imports Welvoro.RSFLib
Imports Welvoro.Comm
Imports Welvoro.Comm.Graphics
Imports Welvoro.Comm.Gui

Imports System
Imports System.Windows.Forms
Imports System.Drawing.Drawing2D
Imports System.Drawing.Printing
Imports System.Runtime.Serialization.Formatters.Soap
Imports System.Runtime.Serialization.Formatters
Imports System.Math
Imports PriroLio.GraphicObjects
Imports System.Drawing.Imaging


Partial Public Class MainWindow
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' On Enter, and only with an object selected, a block whose loc is 1 has its entered height
    ''' rewritten relative to the plenum top. Both heights go through the same conversion before the
    ''' subtraction. For example, with a plenum height of 2 and an entry of 1.5, editBlockIrregY
    ''' receives -0.5, shown in the unit chosen in editBlockIrregYUnit.
    ''' </summary>
    Private Sub editBlockIrregYNew_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles editBlockIrregYNew.KeyDown
        If e.KeyValue = Keys.Enter Then

            If DesignSurface1.SelectedObject Is Nothing Then
                Return

            Else

                ' 03-May-2017

                Dim heightFeet, heightFromPlenumTop, heightref As Double

                If blockObject(Block_id).loc = 1 Then
                    heightref = returnToFeet(objRoom.PlenumHeight, objRoom.RoomPUnit)
                    heightFeet = returntofeetindex(editBlockIrregYNew.Text, editBlockIrregYUnit.SelectedIndex)
                    heightFromPlenumTop = heightFeet - heightref
                    Me.editBlockIrregY.Text = returnUsingUnit(heightFromPlenumTop, editBlockIrregYUnit.SelectedIndex)

                End If
                ' Runs for every loc value once an object is selected. Blocks whose loc is not 1
                ' are applied with editBlockIrregY left unchanged.
                updateBttn_Click(sender, e)
            End If
        End If 'checks if enter key has been pressed

    End Sub
    ''' <summary>
    ''' Focus leaving the field commits the value exactly as Enter would, but only while an object
    ''' is selected.
    ''' </summary>
    Private Sub editBlockIrregYNew_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles editBlockIrregYNew.Leave

        If DesignSurface1.SelectedObject Is Nothing Then Exit Sub

        Dim enterKey As New KeyEventArgs(System.Windows.Forms.Keys.Enter)

        editBlockIrregYNew_KeyDown(sender, enterKey)


    End Sub

    ''' <summary>
    ''' The New box takes a diameter for a cylinder in the YZ plane. The handler returns at once
    ''' when outputIsThere() gives False, and also when nothing is selected.
    ''' </summary>
    Private Sub editcylyzplanerinputNew_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles editcylyzplanerinputNew.KeyDown
        If e.KeyValue = Keys.Enter Then

            If outputIsThere() Then
            Else
                Exit Sub
            End If

            If DesignSurface1.SelectedObject Is Nothing Then
                Return
            Else


                ' Half the entered diameter becomes the radius text. The string is converted
                ' implicitly, so text that is not numeric raises a cast error at this point.
                Me.editcylyzplanerinput.Text = 0.5 * (editcylyzplanerinputNew.Text)

                Dim heightFeet, heightref, rad As Double
                heightFeet = returntofeetindex(editcylyzplaneyinputNew.Text, editcylyzplaneyunit.SelectedIndex)

                rad = returntofeetindex(editcylyzplanerinput.Text, editcylyzplanerunit.SelectedIndex)

                heightref = returnToFeet(objRoom.PlenumHeight, objRoom.RoomPUnit)


                ' For loc 1 the diameter 2*rad is compared with the plenum height heightref. A
                ' diameter that fits and whose top would sit within 1/3 of heightref has its
                ' height box moved down so the cylinder top touches the plenum top. For example,
                ' heightref 2 and rad 0.9 give 1.8, which lies between 1.667 and 2, so the height
                ' becomes 0.2.
                If blockObject(Block_id).loc = 1 Then
                    If 2 * rad <= heightref And 2 * rad > (heightref - 1 / 3) Then

                        editcylyzplaneyinputNew.Text = returnUsingUnit(heightref - 2 * rad, editcylyzplaneyunit.SelectedIndex)

                        ' cyl.Rad must be stored before the height handler is called, because that
                        ' handler reads cyl.Rad to work out the centre height.
                        blockObject(Block_id).cyl.Rad = returnUsingUnit(rad, editcylyzplanerunit.SelectedIndex)


                        ' The height handler ends in updateBttn_Click itself. Exit Sub keeps the
                        ' update from running a second time.
                        editcylyzplaneyinputNew_KeyDown(sender, e)
                        Exit Sub
                    ElseIf 2 * rad <= heightref And 2 * rad < (heightref - 1 / 3) Then
                        blockObject(Block_id).cyl.Rad = returnUsingUnit(rad, editcylyzplanerunit.SelectedIndex)


                        editcylyzplaneyinputNew_KeyDown(sender, e)
                        Exit Sub
                    End If

                End If
                ' Reached for loc values other than 1, and for loc 1 when neither diameter branch
                ' matched.
                updateBttn_Click(sender, e)
            End If
        End If 'checks if enter key has been pressed

    End Sub

    ''' <summary>
    ''' Commits the diameter on focus loss through the Enter path. That path still returns early
    ''' when outputIsThere() is False.
    ''' </summary>
    Private Sub editcylyzplanerinputNew_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles editcylyzplanerinputNew.Leave

        If DesignSurface1.SelectedObject Is Nothing Then Exit Sub

        Dim enterKey As New KeyEventArgs(System.Windows.Forms.Keys.Enter)

        editcylyzplanerinputNew_KeyDown(sender, enterKey)

    End Sub
    ''' <summary>
    ''' Same diameter-to-radius logic as the YZ handler, using the XY plane controls. It snaps the
    ''' height to the plenum top when the diameter ends within 1/3 of heightref.
    ''' </summary>
    Private Sub editcylxyplanerinputNew_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles editcylxyplanerinputNew.KeyDown
        If e.KeyValue = Keys.Enter Then

            If outputIsThere() Then
            Else
                Exit Sub
            End If

            If DesignSurface1.SelectedObject Is Nothing Then
                Return
            Else


                ' The entered value is halved into the radius box. Every later step reads that
                ' radius box, not the diameter.
                Me.editcylxyplanerinput.Text = 0.5 * (editcylxyplanerinputNew.Text)

                Dim heightFeet, heightref, rad As Double
                heightFeet = returntofeetindex(editcylxyplaneyinputNew.Text, editcylxyplaneyunit.SelectedIndex)
                rad = returntofeetindex(editcylxyplanerinput.Text, editcylxyplanerunit.SelectedIndex)
                heightref = returnToFeet(objRoom.PlenumHeight, objRoom.RoomPUnit)

                If blockObject(Block_id).loc = 1 Then
                    ' Example: heightref 2 and a radius box of 0.95 give a diameter of 1.9. That
                    ' lies between 1.667 and 2, so the height box becomes 0.1.
                    If 2 * rad <= heightref And 2 * rad > (heightref - 1 / 3) Then

                        editcylxyplaneyinputNew.Text = returnUsingUnit(heightref - 2 * rad, editcylxyplaneyunit.SelectedIndex)

                        blockObject(Block_id).cyl.Rad = returnUsingUnit(rad, editcylxyplanerunit.SelectedIndex)


                        editcylxyplaneyinputNew_KeyDown(sender, e)
                        Exit Sub
                    ElseIf 2 * rad <= heightref And 2 * rad < (heightref - 1 / 3) Then
                        blockObject(Block_id).cyl.Rad = returnUsingUnit(rad, editcylxyplanerunit.SelectedIndex)


                        editcylxyplaneyinputNew_KeyDown(sender, e)
                        Exit Sub
                    End If

                End If
                updateBttn_Click(sender, e)
            End If
        End If 'checks if enter key has been pressed

    End Sub

    ''' <summary>
    ''' Focus loss on the XY diameter box goes through the same Enter logic.
    ''' </summary>
    Private Sub editcylxyplanerinputNew_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles editcylxyplanerinputNew.Leave

        If DesignSurface1.SelectedObject Is Nothing Then Exit Sub

        Dim enterKey As New KeyEventArgs(System.Windows.Forms.Keys.Enter)

        editcylxyplanerinputNew_KeyDown(sender, enterKey)

    End Sub
    ''' <summary>
    ''' The New box holds the cylinder's lower edge. For loc 1, cyl.Rad is added to give the centre,
    ''' and the centre is stored relative to the plenum top. For example, heightref 2, an entry of
    ''' 0.2 and a radius of 0.9 give 1.1 - 2 = -0.9.
    ''' </summary>
    Private Sub editcylxyplaneyinputNew_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles editcylxyplaneyinputNew.KeyDown
        If e.KeyValue = Keys.Enter Then
            If DesignSurface1.SelectedObject Is Nothing Then
                Return
            Else

                ' 03-May-2017

                Dim heightFeet, heightFromPlenumTop, heightref As Double

                If blockObject(Block_id).loc = 1 Then
                    heightref = returnToFeet(objRoom.PlenumHeight, objRoom.RoomPUnit)
                    heightFeet = returntofeetindex(editcylxyplaneyinputNew.Text, editcylxyplaneyunit.SelectedIndex)
                    ' The stored radius is converted with its own rUnit, not with the unit box of
                    ' the height field.
                    heightFeet = heightFeet + returntofeetindex(blockObject(Block_id).cyl.Rad, blockObject(Block_id).cyl.rUnit)
                    heightFromPlenumTop = heightFeet - heightref
                    Me.editcylxyplaneyinput.Text = returnUsingUnit(heightFromPlenumTop, editcylxyplaneyunit.SelectedIndex)

                End If

                updateBttn_Click(sender, e)
            End If
        End If 'checks if enter key has been pressed

    End Sub

    ''' <summary>
    ''' Leaving the XY height box commits it like Enter, so a radius handler that called it earlier
    ''' and a plain edit reach the same result.
    ''' </summary>
    Private Sub editcylxyplaneyinputNew_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles editcylxyplaneyinputNew.Leave


        If DesignSurface1.SelectedObject Is Nothing Then Exit Sub

        Dim enterKey As New KeyEventArgs(System.Windows.Forms.Keys.Enter)

        editcylxyplaneyinputNew_KeyDown(sender, enterKey)

    End Sub

    ''' <summary>
    ''' Same centre computation as the XY height handler, for the YZ plane controls. It depends on
    ''' cyl.Rad already holding the current radius.
    ''' </summary>
    Private Sub editcylyzplaneyinputNew_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles editcylyzplaneyinputNew.KeyDown
        If e.KeyValue = Keys.Enter Then
            If DesignSurface1.SelectedObject Is Nothing Then
                Return
            Else

                ' 03-May-2017

                Dim heightFeet, heightFromPlenumTop, heightref As Double

                If blockObject(Block_id).loc = 1 Then
                    heightref = returnToFeet(objRoom.PlenumHeight, objRoom.RoomPUnit)
                    heightFeet = returntofeetindex(editcylyzplaneyinputNew.Text, editcylyzplaneyunit.SelectedIndex)
                    heightFeet = heightFeet + returntofeetindex(blockObject(Block_id).cyl.Rad, blockObject(Block_id).cyl.rUnit)
                    heightFromPlenumTop = heightFeet - heightref
                    Me.editcylyzplaneyinput.Text = returnUsingUnit(heightFromPlenumTop, editcylyzplaneyunit.SelectedIndex)

                End If

                updateBttn_Click(sender, e)
            End If
        End If 'checks if enter key has been pressed

    End Sub

    ''' <summary>
    ''' Focus loss on the YZ height box commits through the Enter path.
    ''' </summary>
    Private Sub editcylyzplaneyinputNew_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles editcylyzplaneyinputNew.Leave

        If DesignSurface1.SelectedObject Is Nothing Then Exit Sub

        Dim enterKey As New KeyEventArgs(System.Windows.Forms.Keys.Enter)

        editcylyzplaneyinputNew_KeyDown(sender, enterKey)


    End Sub

    ''' <summary>
    ''' Shows the block guide as a modal dialog. An OK result triggers no further action.
    ''' </summary>
    Private Sub guideMeBlock_Click(ByVal sender As Object, ByVal e As EventArgs) Handles guideMeBlock.Click
        Dim gm As New GuideMeBlockForm
        Dim rslt As DialogResult = gm.ShowDialog
        If rslt = DialogResult.OK Then

        End If
    End Sub

    ''' <summary>
    ''' Copies the offset distances and units from this form into the shared tilelayout_* fields,
    ''' and sets snapcheck and the feet/mm flags. It then replaces mfrs with a new TileLayoutForm
    ''' and shows it without blocking. The fields are set before the form is created.
    ''' </summary>
    Private Sub tilelayoutbutton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles tilelayoutbutton.Click

        ' 03-May-2017

        If DesignSurface1.SelectedObject Is Nothing Then Exit Sub


        tilelayout_xoffsetunit = tileoffsetxunit.SelectedIndex
        tilelayout_xoffsetdist = tileoffsetx.Text
        tilelayout_zoffsetunit = tileoffsetzunit.SelectedIndex
        tilelayout_zoffsetdist = tileoffsetz.Text


        snapcheck = DO_TILE_SNAP
        ' A TILE_SIZE below 2 selects the mm flag; any other size selects feet. Exactly one of the
        ' two flags ends up True.
        If TILE_SIZE < 2 Then
            feetchecbox = False
            mmchecbox = True
        Else
            feetchecbox = True
            mmchecbox = False
        End If


        ' Close, Dispose and the new instance share one Try. An exception from Close or Dispose is
        ' swallowed, and it also skips creating the new form.
        Try

            mfrs.Close()
            mfrs.Dispose()
            mfrs = New TileLayoutForm
        Catch ex As Exception
        End Try

        mfrs.Show()

    End Sub

    Private Sub editcylyzplaneyinputNew_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles editcylyzplaneyinputNew.TextChanged

    End Sub

    ''' <summary>
    ''' Raised by mfrs. It copies the shared tilelayout_* values back into the offset controls, then
    ''' replays the unit and snap choices by calling the matching click handlers with a synthetic
    ''' Enter argument. The controls are written before those handlers run.
    ''' </summary>
    Private Sub mfrs_Keyhaspressed() Handles mfrs.Keyhaspressed

        '  03-May-2017

        If DesignSurface1.SelectedObject Is Nothing Then Exit Sub

        Dim enterKey As New KeyEventArgs(System.Windows.Forms.Keys.Enter)

        tileoffsetxunit.SelectedIndex = tilelayout_xoffsetunit
        tileoffsetx.Text = tilelayout_xoffsetdist
        tileoffsetzunit.SelectedIndex = tilelayout_zoffsetunit
        tileoffsetz.Text = tilelayout_zoffsetdist

        ' Exactly one of ftTile_Click or mmTile_Click runs, chosen by feetchecbox. The same
        ' either/or applies to the snap handlers below.
        If feetchecbox = True Then

            ftTile_Click(Nothing, enterKey)

        Else
            mmTile_Click(Nothing, enterKey)
        End If


        If snapcheck = True Then

            onTileSnap_Click(Nothing, enterKey)
        Else
            offTileSnap_Click(Nothing, enterKey)

        End If

        ' The room object is selected before updating_obj runs, so the update works on the room
        ' and not on whatever object was selected before.
        DesignSurface1.SelectedObject = roomGraphicobject

        updating_obj()


    End Sub



    ''' <summary>
    ''' Maps the index of the short location list to an editblocklocnew index: 0→0 (which also
    ''' resets editBlockType to 0), 1→1, 2→3, 3→4, 4→5, 5→6, 6→2 and 7→7. Any other index, such as
    ''' -1, changes nothing, but the handler below still runs.
    ''' </summary>
    Private Sub editblocklocnew2_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles editblocklocnew2.SelectedIndexChanged
        ' 03-May-2017

        If DesignSurface1.SelectedObject Is Nothing Then Exit Sub

        Dim locationIndex As Integer
        locationIndex = editblocklocnew2.SelectedIndex


        Dim savedSelection As GraphicObject

        savedSelection = DesignSurface1.SelectedObject

        ' The selection is cleared while the mapping runs and any dummyblock is deleted. A failure
        ' during that delete is ignored. The selection is restored before the explicit call below.
        DesignSurface1.SelectedObject = Nothing

        Try
            If Not dummyblock Is Nothing Then
                DesignSurface1.DeleteObject(dummyblock)
                dummyblock = Nothing
            End If
        Catch ex As Exception

        End Try


        Select Case locationIndex

            Case 0 ''pdu backside

                editblocklocnew.SelectedIndex = 0
                editBlockType.SelectedIndex = 0
            Case 1 ''pdu front side

                editblocklocnew.SelectedIndex = 1

            Case 2 ''rack bottom


                editblocklocnew.SelectedIndex = 3

            Case 3 ''rack front side

                editblocklocnew.SelectedIndex = 4

            Case 4 ''rack back side

                editblocklocnew.SelectedIndex = 5

            Case 5 ''side 3

                editblocklocnew.SelectedIndex = 6

            Case 6 ''for tile in floor
                editblocklocnew.SelectedIndex = 2

            Case 7 ''for cable 

                editblocklocnew.SelectedIndex = 7

        End Select

        DesignSurface1.SelectedObject = savedSelection
        ' A ComboBox raises no SelectedIndexChanged event when it is given the index it already
        ' has. The explicit call makes sure the location logic runs every time.
        Call Me.editblocklocnew_SelectedIndexChanged(sender, e)

    End Sub


    ''' <summary>
    ''' Needs a selected object before it shows the room guide dialog. The dialog result triggers no
    ''' action.
    ''' </summary>
    Private Sub roomguideme_Click(ByVal sender As Object, ByVal e As EventArgs) Handles roomguideme.Click
        If DesignSurface1.SelectedObject Is Nothing Then Exit Sub

        Dim gm As New GuideMeRoomForm
        Dim rslt As DialogResult = gm.ShowDialog
        If rslt = DialogResult.OK Then

        End If
    End Sub

    ''' <summary>
    ''' Clears the drawing with delRec, then calls roomUpdate_new with mode 9 and show1Cable set to
    ''' 1. After that it plots rack and cable data for each result set that is checked.
    ''' </summary>
    Private Sub cabledisplay_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cabledisplay.Click
        ''displays all the cables and racks and help cables as background wherever
        'required. also all the racks will be plotted

        '' 03-May-2017
        Dim i As Integer

        delRec()

        i = 9

        show1Cable = 1  '1 because we are only displaying


        Call roomUpdate_new(i, show1CRAC, show1Rack, show1Tile, show1Baffle, show1Block, show1Cable, Show1Grill, show1XDV, show1XDO, show1DIFF, show1Duct)


        ' The three checks are independent. If more than one is checked, each set is plotted in
        ' turn: global, then local, then clip.
        If Me.cableglob.Checked = True Then
            plotcc_rackglobdata()
            plotcableglobdata()
        End If
        If Me.cableloc.Checked = True Then
            plotcc_racklocdata()
            plotcablelocdata()
        End If
        If Me.cableclip.Checked = True Then
            plotcc_rackclipdata()
            plotcableclipdata()
        End If

        colorLabel()
        ' Both plot flags are cleared after every cable display.
        xdv_plot = False
        xdo_plot = False
    End Sub

    ''' <summary>
    ''' CheckedChanged fires both when cableglob is checked and when it is cleared, so the min and
    ''' max boxes are disabled in both cases. The local and clip handlers enable them again.
    ''' </summary>
    Private Sub cableGlob_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cableglob.CheckedChanged

        mincable.Enabled = False
        maxcable.Enabled = False

        '' 03-May-2017
        Dim j As Integer
        ' The sentinels 1e10 and -1e10 let the first flagged cable set both extremes. With no
        ' flagged cable they keep the sentinel values.
        Dim minflow As Double = 1.0E+10
        Dim maxflow As Double = -1.0E+10
        ' VB sizes the array cable_count + 1. The loop fills indexes 0 to cable_count - 1 and
        ' leaves unflagged entries at 0.
        Dim flr(cable_count) As Double
        For j = 0 To cable_count - 1
            If cableObject(j).flag = True Then
                flr(j) = returnFlowUsingUnit(returnFlowtoSi(cableObject(j).coolcfm, 0), frUnit)
                If flr(j) <= minflow Then
                    minflow = flr(j)
                End If

                If flr(j) >= maxflow Then
                    maxflow = flr(j)
                End If

            End If
        Next j

        ' Only entity index 0 fills the boxes. It shows mincfm_cable and maxcfm_cable, rounded to
        ' 2 decimals, after discableFlowunit(frUnit) runs. Any other index leaves the boxes
        ' unchanged.
        Select Case postentitycable.SelectedIndex

            Case 0

                Call discableFlowunit(frUnit)
                mincable.Text = System.Math.Round(mincfm_cable, 2)
                maxcable.Text = System.Math.Round(maxcfm_cable, 2)

        End Select

    End Sub

    ''' <summary>
    ''' Same range logic as the global handler, but the min and max boxes are enabled so their text
    ''' can be edited.
    ''' </summary>
    Private Sub cableLoc_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cableloc.CheckedChanged

        mincable.Enabled = True
        maxcable.Enabled = True


        '' 03-May-2017
        Dim j As Integer
        Dim minflow As Double = 1.0E+10
        Dim maxflow As Double = -1.0E+10
        Dim flr(cable_count) As Double
        For j = 0 To cable_count - 1
            If cableObject(j).flag = True Then
                flr(j) = returnFlowUsingUnit(returnFlowtoSi(cableObject(j).coolcfm, 0), frUnit)
                If flr(j) <= minflow Then
                    minflow = flr(j)
                End If

                If flr(j) >= maxflow Then
                    maxflow = flr(j)
                End If

            End If
        Next j

        Select Case postentitycable.SelectedIndex

            Case 0

                Call discableFlowunit(frUnit)
                mincable.Text = System.Math.Round(mincfm_cable, 2)
                maxcable.Text = System.Math.Round(maxcfm_cable, 2)

        End Select
    End Sub

    ''' <summary>
    ''' Behaves like the local handler: it enables the range boxes and refills them when entity
    ''' index 0 is selected.
    ''' </summary>
    Private Sub cableClip_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cableclip.CheckedChanged


        mincable.Enabled = True
        maxcable.Enabled = True


        '' 03-May-2017
        Dim j As Integer
        Dim minflow As Double = 1.0E+10
        Dim maxflow As Double = -1.0E+10
        Dim flr(cable_count) As Double
        For j = 0 To cable_count - 1
            If cableObject(j).flag = True Then
                flr(j) = returnFlowUsingUnit(returnFlowtoSi(cableObject(j).coolcfm, 0), frUnit)
                If flr(j) <= minflow Then
                    minflow = flr(j)
                End If

                If flr(j) >= maxflow Then
                    maxflow = flr(j)
                End If

            End If
        Next j

        Select Case postentitycable.SelectedIndex

            Case 0

                Call discableFlowunit(frUnit)
                mincable.Text = System.Math.Round(mincfm_cable, 2)
                maxcable.Text = System.Math.Round(maxcfm_cable, 2)

        End Select

    End Sub

    ''' <summary>
    ''' On Enter with an object selected, SaveTheScratch runs first, and then the new PDU flow is
    ''' checked. Empty text stores 0. Text at or below 0 is rejected. Otherwise the temperature rise
    ''' is computed from the new flow and the block heat. A rise of 85 or more is rejected. A
    ''' rejection restores the stored flow and leaves the block unchanged.
    ''' </summary>
    Private Sub editblockflowRate_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles editblockflowRate.KeyDown

        If e.KeyValue = Keys.Enter Then


            If Not DesignSurface1.SelectedObject Is Nothing Then
                Dim tempflow As Double
                tempflow = blockObject(Block_id).flow
                Dim tempflowUnit As Double
                tempflowUnit = blockObject(Block_id).flowUnit

                SaveTheScratch()
                ' AndAlso keeps empty text from being converted to a number in the comparison.
                ' Empty input goes straight to the zero-flow branch further down.
                If editblockflowRate.Text.Length <> 0 AndAlso editblockflowRate.Text <= 0 Then
                    MsgBox("Air flow rate through PDU should be more than zero", , "CoolSim")
                    editblockflowRate.Text = blockObject(Block_id).flow
                    Exit Sub
                ElseIf editblockflowRate.Text.Length <> 0 Then

                    ' The new flow is converted with the unit chosen in editblockflowRateUnit. The
                    ' unit chosen in editblockflowRateUnit is only saved after both checks pass.
                    Dim temprise As Double = computethetemprise(returntoCFM(editblockflowRate.Text, editblockflowRateUnit.SelectedIndex), returntoWatt(blockObject(Block_id).heat, blockObject(Block_id).heatUnit))
                    If temprise >= 85 Then
                        Dim message As String
                        Dim newLine As String = vbNewLine
                        message = "Temperature difference across PDU is more than 80 F"
                        message += newLine
                        message += newLine
                        message += "Please increase the flow rate or reduce the heat load in PDU"
                        MsgBox(message, , "CoolSim:Warning")
                        editblockflowRate.Text = blockObject(Block_id).flow
                        Exit Sub


                    End If




                End If


                ' Reached only after both checks pass or when the text is empty. Empty text stores
                ' flow 0, together with the unit currently selected.
                If editblockflowRate.Text.Length <> 0 Then
                    blockObject(Block_id).flow = editblockflowRate.Text
                    blockObject(Block_id).flowUnit = editblockflowRateUnit.SelectedIndex
                Else
                    blockObject(Block_id).flow = 0
                    blockObject(Block_id).flowUnit = editblockflowRateUnit.SelectedIndex
                End If

            End If

        End If ' Enter Key is checked for here

    End Sub


    Private Sub editblockflowRate_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles editblockflowRate.Leave

        If DesignSurface1.SelectedObject Is Nothing Then Exit Sub

        Dim enterKey As New KeyEventArgs(System.Windows.Forms.Keys.Enter)

        ' Commits only when the text is empty or differs from the stored flow rounded to 3 decimals. Tabbing
        ' through an unedited field therefore does not re-run the checks or show their messages.
        If editblockflowRate.Text.Length = 0 OrElse Not editblockflowRate.Text = Round(blockObject(Block_id).flow, 3) Then
            editblockflowRate_KeyDown(sender, enterKey)

        End If
    End Sub

    Private Sub editTileopenAreaInput_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles editTileopenAreaInput.TextChanged

    End Sub

    Private Sub Label217_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Label217.Click

    End Sub

    ''' <summary>
    ''' Drops typed ASCII punctuation in the ranges !–/, :–@, [–` and {–~, as well as space. "_"
    ''' sits inside [–`, so the second test lets it through again. Letters, digits and control keys
    ''' such as Backspace pass. Only typed keys are filtered; text pasted into the box raises no
    ''' KeyPress.
    ''' </summary>
    Private Sub editBlockName_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles editBlockName.KeyPress
        If (e.KeyChar >= "!" And e.KeyChar <= "/") Or (e.KeyChar >= ":" And e.KeyChar <= "@") Or (e.KeyChar >= "[" And e.KeyChar <= "`") Or (e.KeyChar >= "{" And e.KeyChar <= "~") Or (e.KeyChar = " ") Then
            e.Handled = True
        End If
        If e.KeyChar = "_" Then
            e.Handled = False
        End If
    End Sub
    ''' <summary>
    ''' Same character filter as the block name, applied to the rack-type name field.
    ''' </summary>
    Private Sub editCrackName_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles editCrackName.KeyPress
        If (e.KeyChar >= "!" And e.KeyChar <= "/") Or (e.KeyChar >= ":" And e.KeyChar <= "@") Or (e.KeyChar >= "[" And e.KeyChar <= "`") Or (e.KeyChar >= "{" And e.KeyChar <= "~") Or (e.KeyChar = " ") Then
            e.Handled = True
        End If
        If e.KeyChar = "_" Then
            e.Handled = False
        End If
    End Sub
    ''' <summary>
    ''' Same filter for baffle names: punctuation and space are blocked, and underscore is allowed.
    ''' </summary>
    Private Sub editbaffleName_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles editbaffleName.KeyPress
        If (e.KeyChar >= "!" And e.KeyChar <= "/") Or (e.KeyChar >= ":" And e.KeyChar <= "@") Or (e.KeyChar >= "[" And e.KeyChar <= "`") Or (e.KeyChar >= "{" And e.KeyChar <= "~") Or (e.KeyChar = " ") Then
            e.Handled = True
        End If
        If e.KeyChar = "_" Then
            e.Handled = False
        End If
    End Sub
    ''' <summary>
    ''' Same filter for cable names.
    ''' </summary>
    Private Sub editCableName_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles editCableName.KeyPress
        If (e.KeyChar >= "!" And e.KeyChar <= "/") Or (e.KeyChar >= ":" And e.KeyChar <= "@") Or (e.KeyChar >= "[" And e.KeyChar <= "`") Or (e.KeyChar >= "{" And e.KeyChar <= "~") Or (e.KeyChar = " ") Then
            e.Handled = True
        End If
        If e.KeyChar = "_" Then
            e.Handled = False
        End If
    End Sub

    ''' <summary>
    ''' Same filter for rack names. Letters, digits and "_" are accepted, and other printable ASCII
    ''' symbols are dropped.
    ''' </summary>
    Private Sub editRackName_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles editRackName.KeyPress
        If (e.KeyChar >= "!" And e.KeyChar <= "/") Or (e.KeyChar >= ":" And e.KeyChar <= "@") Or (e.KeyChar >= "[" And e.KeyChar <= "`") Or (e.KeyChar >= "{" And e.KeyChar <= "~") Or (e.KeyChar = " ") Then
            e.Handled = True
        End If
        If e.KeyChar = "_" Then
            e.Handled = False
        End If
    End Sub

End Class
