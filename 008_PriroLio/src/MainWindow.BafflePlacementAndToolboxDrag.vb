' Drives the main form's create and edit panels. It keeps rack airflow choices perpendicular to
' the chosen rack alignment and turns baffle coordinate inputs on or off by baffle location and
' plane. It also fills default baffle coordinates and starts toolbox drag-and-drop for new
' objects. The edit-side baffle handlers read the BaffleVO at Baffle_id in arlBaffleObject, work
' in feet through returntofeetindex/returnToFeet, and write results back in the field's unit. They
' finish by calling updateBttn_Click so the object selected on DesignSurface1 is refreshed. Shared
' form state includes the mode flags, dis_mode1/dis_mode2, BaffleDragFlag, m_baffleLock and the
' per-type counters used as drag indexes.
Imports System
Imports System.Drawing
Imports System.Windows.Forms
Imports Welvoro.CoolSim


Imports PriroLio.GraphicObjects
Imports System.Runtime.Serialization.Formatters.Soap
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Windows.Forms.VisualStyles.VisualStyleElement


Imports System.IO.StringReader
Imports System.Data.OleDb
Imports System.Math
Imports Docking


#Region "mainwindow.vb"
Partial Public Class MainWindow
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Switches the form into create mode: createModeflag on, editModeflag off, create panel and
    ''' save-as-default button shown, edit panel hidden. The room tab control is shown only when the
    ''' form-level flag is True.
    ''' </summary>
    Private Sub createBttn_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)

        createModeflag = True

        editModeflag = False

        createPanel.Visible = True
        objTypesCreate.Visible = True
        ' Picks the first object type by text, so objTypesCreate must hold at least one item or
        ' Items(0) throws.
        objTypesCreate.Text = objTypesCreate.Items(0)
        editPanel.Visible = False

        createobjBttn.Visible = True

        bttnSaveasDef.Visible = True

        If flag = True Then
            roomTabcontrol.Visible = True
        End If

    End Sub


    ''' <summary>
    ''' Switches to editing with the room as the starting target: both mode flags end False, only
    ''' the edit panel and its room tab stay visible, and every other object tab control plus the
    ''' run panel is hidden.
    ''' </summary>
    Private Sub editBttn_CheckedChanged_2(ByVal sender As System.Object, ByVal e As System.EventArgs)

        createModeflag = False
        editModeflag = False

        createPanel.Visible = False
        editPanel.Visible = True

        editRoomTabControl.Visible = True
        ' Selecting "ROOM" by value only works if that exact string is one of the combo's items;
        ' otherwise the selection is left unchanged.
        editobjTypeInput.SelectedItem = "ROOM"
        ' Label70 is emptied and its border removed so no stale message from a previous edit
        ' shows.
        Label70.Text = ""
        Label70.BorderStyle = BorderStyle.None
        editCrackTabControl.Visible = False
        editRackTabControl.Visible = False
        editTileTabControl.Visible = False
        editblockTabControl.Visible = False
        editbaffleTabControl.Visible = False
        createPanel.Visible = False
        runPanel.Visible = False
    End Sub

    ''' <summary>
    ''' Rebuilds the edit-side airflow list from the alignment: index 0 (along X) offers only +Z/-Z,
    ''' any other index offers only +X/-X, so airflow is always across the rack's run. Selecting
    ''' index 0 of the new list gives the field a valid value immediately.
    ''' </summary>
    Private Sub editRackAlign_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles editRackAlign.SelectedIndexChanged
        editRackAirflow.Items.Clear()


        If editRackAlign.SelectedIndex = 0 Then
            'align for X
            editRackAirflow.Items.Add("+Z")
            editRackAirflow.Items.Add("-Z")

            editRackAirflow.SelectedIndex = 0

            ' When an object is selected, any preview racks left on the design surface are deleted
            ' and their fields set to Nothing, so a later change cannot delete them a second time.
            ' Both alignment branches do the same removal.
            If Not DesignSurface1.SelectedObject Is Nothing Then
                If Not dummyrack1 Is Nothing Then
                    DesignSurface1.DeleteObject(dummyrack1)
                    dummyrack1 = Nothing
                End If
                If Not dummyrack2 Is Nothing Then
                    DesignSurface1.DeleteObject(dummyrack2)
                    dummyrack2 = Nothing
                End If

            End If


        Else
            'if else then align along z


            editRackAirflow.Items.Add("+X")
            editRackAirflow.Items.Add("-X")
            editRackAirflow.SelectedIndex = 0

            If Not DesignSurface1.SelectedObject Is Nothing Then
                'remove exixting if objects are normal.


                If Not dummyrack1 Is Nothing Then
                    DesignSurface1.DeleteObject(dummyrack1)
                    dummyrack1 = Nothing
                End If
                If Not dummyrack2 Is Nothing Then
                    DesignSurface1.DeleteObject(dummyrack2)
                    dummyrack2 = Nothing
                End If

            End If

        End If
    End Sub

    ''' <summary>
    ''' Create-side counterpart of editRackAlign_SelectedIndexChanged: same ±Z for index 0 and ±X
    ''' otherwise, but it touches no design-surface objects. It has no Handles clause, so it runs
    ''' only where it is attached to an event.
    ''' </summary>
    Private Sub rackAlignInput_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)

        RackAirflow.Items.Clear()

        If RackAlignInput.SelectedIndex = 0 Then
            'align for X
            RackAirflow.Items.Add("+Z")
            RackAirflow.Items.Add("-Z")

            RackAirflow.SelectedIndex = 0

        Else
            'if else then align along z
            RackAirflow.Items.Add("+X")
            RackAirflow.Items.Add("-X")
            RackAirflow.SelectedIndex = 0

        End If
    End Sub

    ''' <summary>
    ''' Sets the create-side baffle's vertical range from its location. Index 1 pins the baffle to
    ''' the plenum band: start Y is minus the plenum thickness and end Y is 0, both locked; for a
    ''' thickness of 2 this gives Y from -2 to 0. Every other index, including none selected (-1),
    ''' resets Y to 0..6 in the first unit and unlocks it.
    ''' </summary>
    Private Sub baffleLocation_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles baffleLocation.SelectedIndexChanged
        Select Case baffleLocation.SelectedIndex

            Case 1
                '0 = wall
                '0,1,2, Y
                'baffle to ceiling
                bafflestartY.Text = -CDbl(roomplenThick.Text)

                bafflestartYUnit.SelectedText = roomptUnit.SelectedText

                baffleEndY.Text = 0
                baffleEndYUnit.SelectedText = roomptUnit.SelectedText

                bafflestartY.Enabled = False
                baffleEndY.Enabled = False
                bafflestartYUnit.Enabled = False
                baffleEndYUnit.Enabled = False


                ' Plane index 0 (X-Y) lets the baffle run along X, so end X is editable and end Z
                ' locked; any other plane runs along Z, so end Z is editable and end X locked.
                ' Start X and start Z stay editable in both.
                If bafflePlane.SelectedIndex = 0 Then
                    'X-y

                    bafflestartX.Enabled = True
                    bafflestartXUnit.Enabled = True
                    baffleEndX.Enabled = True
                    baffleEndXUnit.Enabled = True
                    bafflestartZ.Enabled = True
                    bafflestartZUnit.Enabled = True
                    baffleEndZ.Enabled = False
                    baffleEndZUnit.Enabled = False
                Else
                    'z-y

                    bafflestartX.Enabled = True
                    bafflestartXUnit.Enabled = True
                    baffleEndX.Enabled = False
                    baffleEndXUnit.Enabled = False
                    bafflestartZ.Enabled = True
                    bafflestartZUnit.Enabled = True
                    baffleEndZ.Enabled = True
                    baffleEndZUnit.Enabled = True
                End If

            ' The plane-dependent enabling below is the same as in the plenum case; only the Y
            ' handling differs.
            Case Else
                'baffle to wall
                bafflestartY.Text = 0
                bafflestartYUnit.SelectedIndex = 0
                baffleEndY.Text = 6
                baffleEndYUnit.SelectedIndex = 0

                bafflestartY.Enabled = True
                baffleEndY.Enabled = True
                bafflestartYUnit.Enabled = True
                baffleEndYUnit.Enabled = True


                If bafflePlane.SelectedIndex = 0 Then
                    'X-y

                    bafflestartX.Enabled = True
                    bafflestartXUnit.Enabled = True
                    baffleEndX.Enabled = True
                    baffleEndXUnit.Enabled = True
                    bafflestartZ.Enabled = True
                    bafflestartZUnit.Enabled = True
                    baffleEndZ.Enabled = False
                    baffleEndZUnit.Enabled = False
                Else
                    'z-y

                    bafflestartX.Enabled = True
                    bafflestartXUnit.Enabled = True
                    baffleEndX.Enabled = False
                    baffleEndXUnit.Enabled = False
                    bafflestartZ.Enabled = True
                    bafflestartZUnit.Enabled = True
                    baffleEndZ.Enabled = True
                    baffleEndZUnit.Enabled = True
                End If
        End Select
    End Sub


    ''' <summary>
    ''' Toggles only the end coordinates: X-Y (0) keeps end Z locked so the baffle lies at one Z,
    ''' Z-Y (1) keeps end X locked. Any other index leaves the controls as they are.
    ''' </summary>
    Private Sub bafflePlane_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bafflePlane.SelectedIndexChanged


        Select Case bafflePlane.SelectedIndex


            Case 0
                'X-Y view

                baffleEndZ.Enabled = False
                baffleEndZUnit.Enabled = False
                baffleEndX.Enabled = True
                baffleEndXUnit.Enabled = True


            Case 1
                'Z-Y view

                baffleEndZ.Enabled = True
                baffleEndZUnit.Enabled = True
                baffleEndX.Enabled = False
                baffleEndXUnit.Enabled = False

        End Select
    End Sub


    ''' <summary>
    ''' Applies a location change to the baffle being edited. It sets which coordinate fields are
    ''' editable, fills default Y and span values, and picks a color per location. If an object is
    ''' selected, it validates the result with checkForPartition and pushes it to the model.
    ''' </summary>
    Private Sub editbaffleLocation_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles editbaffleLocation.SelectedIndexChanged
        Select Case editbaffleLocation.SelectedIndex

            ' Wall location: end-axis enabling follows the plane, Y becomes editable and its
            ' values and units are copied from the create-side Y fields, so those must hold
            ' numbers for CDbl.
            Case 0
                'for wall baffle

                If editbafflePlane.SelectedIndex = 0 Then
                    'X-Y view


                    editbaffleEndZ.Enabled = False
                    editbaffleEndZUnit.Enabled = False
                    editbaffleEndX.Enabled = True
                    editbaffleEndXUnit.Enabled = True

                End If
                If editbafflePlane.SelectedIndex = 1 Then

                    'Z-Y view


                    editbaffleEndZ.Enabled = True
                    editbaffleEndZUnit.Enabled = True
                    editbaffleEndX.Enabled = False
                    editbaffleEndXUnit.Enabled = False

                End If

                editbafflestartY.Enabled = True
                editbafflestartYUnit.Enabled = True

                editbaffleEndY.Enabled = True
                editbaffleEndYUnit.Enabled = True

                editbafflestartY.Text = CDbl(bafflestartY.Text)
                editbafflestartYUnit.SelectedIndex = bafflestartYUnit.SelectedIndex

                editbaffleEndY.Text = CDbl(baffleEndY.Text)
                editbaffleEndYUnit.SelectedIndex = baffleEndYUnit.SelectedIndex


                editBaffleColor.BackColor = Color.FromArgb(255, 128, 128, 0)

                ' Plane 2 is the horizontal X-Z baffle, which has no height of its own, so end Y
                ' stays locked there.
                If editbafflePlane.SelectedIndex = 2 Then
                    editbaffleEndY.Enabled = False
                    editbaffleEndYUnit.Enabled = False
                End If

            ' Ceiling location: Y runs from minus the room's plenum height up to 0 in the plenum
            ' unit, e.g. a plenum height of 2 gives -2..0. Y is locked on the vertical planes;
            ' only the X-Z plane leaves the start Y editable.
            Case 1
                ' for Ceiling baffle
                If editbafflePlane.SelectedIndex = 0 Then

                    editbaffleEndZ.Enabled = False
                    editbaffleEndZUnit.Enabled = False
                    editbaffleEndX.Enabled = True
                    editbaffleEndXUnit.Enabled = True
                End If
                If editbafflePlane.SelectedIndex = 1 Then


                    editbaffleEndZ.Enabled = True
                    editbaffleEndZUnit.Enabled = True
                    editbaffleEndX.Enabled = False
                    editbaffleEndXUnit.Enabled = False
                End If
                If editbafflePlane.SelectedIndex = 2 Then

                Else
                    editbafflestartY.Enabled = False
                    editbafflestartYUnit.Enabled = False

                    editbaffleEndY.Enabled = False
                    editbaffleEndYUnit.Enabled = False
                End If

                editbafflestartY.Text = -objRoom.PlenumHeight
                editbafflestartYUnit.SelectedItem = objRoom.RoomPUnit
                editbaffleEndY.Text = 0
                editbaffleEndYUnit.SelectedItem = objRoom.RoomPUnit

                If editbafflePlane.SelectedIndex = 2 Then
                    editbaffleEndY.Enabled = False
                    editbaffleEndYUnit.Enabled = False
                End If

                editBaffleColor.BackColor = Color.Chocolate

            ' Custom location: the vertical plane spans the whole room along its axis, using
            ' RoomLength for X-Y and RoomWidth for Z-Y, written through returnUsingUnit in the
            ' ldUnit unit index.
            Case 2
                'custom location
                editbafflestartY.Enabled = True
                editbafflestartYUnit.Enabled = True

                editbaffleEndY.Enabled = True
                editbaffleEndYUnit.Enabled = True

                If editbafflePlane.SelectedIndex = 0 Then
                    ' for X-Y
                    editbafflestartXUnit.SelectedIndex = ldUnit

                    editbaffleEndXUnit.SelectedIndex = ldUnit

                    editbafflestartX.Text = 0
                    editbaffleEndX.Text = returnUsingUnit(objRoom.RoomLength, ldUnit)


                ElseIf editbafflePlane.SelectedIndex = 1 Then
                    'for Z-Y
                    editbafflestartZUnit.SelectedIndex = ldUnit

                    editbaffleEndZUnit.SelectedIndex = ldUnit
                    editbafflestartZ.Text = 0
                    editbaffleEndZ.Text = returnUsingUnit(objRoom.RoomWidth, ldUnit)
                End If


                ' For the vertical planes, end Y becomes the full room height. It is first turned
                ' into feet from RoomHUnit, then passed through returnUsingUnit with ldUnit, and
                ' start Y is reset to 0.
                If editbafflePlane.SelectedIndex = 2 Then
                    ' for Y-x
                Else
                    editbaffleEndY.Text = returnToFeet(objRoom.RoomHeight, objRoom.RoomHUnit)
                    editbaffleEndY.Text = returnUsingUnit(CDbl(editbaffleEndY.Text), ldUnit)

                    editbaffleEndYUnit.SelectedItem = objRoom.RoomHUnit
                    editBaffleColor.BackColor = Color.Gray

                    editbafflestartY.Text = 0
                    editbafflestartYUnit.SelectedItem = objRoom.RoomHUnit
                End If

                ' The horizontal X-Z baffle covers the whole floor, 0 to RoomLength in X and 0 to
                ' RoomWidth in Z, with end Y locked.
                If editbafflePlane.SelectedIndex = 2 Then
                    'for Y-x
                    editbafflestartX.Text = 0
                    editbaffleEndX.Text = returnUsingUnit(objRoom.RoomLength, ldUnit)
                    editbafflestartZ.Text = 0
                    editbaffleEndZ.Text = returnUsingUnit(objRoom.RoomWidth, ldUnit)
                    editBaffleColor.BackColor = Color.Gray

                    editbaffleEndY.Enabled = False
                    editbaffleEndYUnit.Enabled = False
                End If
        End Select

        ' With no object selected, only the input fields change; otherwise the new location is
        ' checked and applied to the model.
        If Not DesignSurface1.SelectedObject Is Nothing Then

            Dim L As Double, W As Double, H As Double, P As Double

            ' Room length, width, height and plenum are brought to feet from their own units so
            ' they can be compared on one scale.
            L = returnToFeet(objRoom.RoomLength, objRoom.RoomLUnit)
            W = returnToFeet(objRoom.RoomWidth, objRoom.RoomWUnit)
            H = returnToFeet(objRoom.RoomHeight, objRoom.RoomHUnit)
            P = returnToFeet(objRoom.PlenumHeight, objRoom.RoomPUnit)

            Dim starSx As Double, starSy As Double, starSz As Double
            Dim starEX As Double, starEY As Double, starEZ As Double
            Dim lenth As Double, baffleHeight As Double, baffleWidth As Double
            Dim bafflevalue As BaffleVO = New BaffleVO
            ' Baffle_id must index an existing entry in arlBaffleObject; the stored entry supplies
            ' the flag and the location to fall back to.
            bafflevalue = arlBaffleObject(Baffle_id)

            If bafflevalue.flag = True Then

                ' Each edit field is converted to feet with its own unit index, so mixed units
                ' compare correctly. For example, start X 2 ft and end X 120 in (10 ft) give lenth
                ' 8; Z gives baffleHeight and Y gives baffleWidth.
                starSx = returntofeetindex(CDbl(editbafflestartX.Text), editbafflestartXUnit.SelectedIndex)
                starSy = returntofeetindex(CDbl(editbafflestartY.Text), editbafflestartYUnit.SelectedIndex)
                starSz = returntofeetindex(CDbl(editbafflestartZ.Text), editbafflestartZUnit.SelectedIndex)

                starEX = returntofeetindex(CDbl(editbaffleEndX.Text), editbaffleEndXUnit.SelectedIndex)
                starEY = returntofeetindex(CDbl(editbaffleEndY.Text), editbaffleEndYUnit.SelectedIndex)
                starEZ = returntofeetindex(CDbl(editbaffleEndZ.Text), editbaffleEndZUnit.SelectedIndex)


                lenth = starEX - starSx
                baffleHeight = starEZ - starSz
                baffleWidth = starEY - starSy


            End If

            ' If checkForPartition rejects the new placement, the combo is set back to the stored
            ' location and resetbaffle restores the fields. The handler then stops before anything
            ' is written. Setting SelectedIndex to a different value raises this handler again.
            If checkForPartition() = False Then
                editbaffleLocation.SelectedIndex = bafflevalue.loc
                resetbaffle()
                Exit Sub
            End If
            ' The edited fields are committed through the update button's handler, and
            ' callTheUpdate follows it.
            updateBttn_Click(sender, e)

            callTheUpdate()

        End If

    End Sub


    ''' <summary>
    ''' Applies a plane change to the baffle being edited. It enables the right end fields for the
    ''' plane and location and repairs zero-size extents left by the previous plane. It then snaps
    ''' the baffle and commits through updateBttn_Click.
    ''' </summary>
    Private Sub editbafflePlane_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles editbafflePlane.SelectedIndexChanged
        ' Stays a default BaffleVO unless BaffleDragFlag is 0 and the list is non-empty. The plane
        ' check after snapping then sees the default object's plane.
        Dim newbaffle As BaffleVO = New BaffleVO

        Select Case editbafflePlane.SelectedIndex


            Case 0
                'X-Y view


                editbaffleEndZ.Enabled = False
                editbaffleEndZUnit.Enabled = False
                editbaffleEndX.Enabled = True
                editbaffleEndXUnit.Enabled = True

                If editbaffleLocation.SelectedIndex = 0 Then
                    ' baffle is to wall

                    editbafflestartY.Enabled = True
                    editbafflestartYUnit.Enabled = True

                    editbaffleEndY.Enabled = True
                    editbaffleEndYUnit.Enabled = True


                End If
                If editbaffleLocation.SelectedIndex = 1 Then

                    editbafflestartY.Enabled = False
                    editbafflestartYUnit.Enabled = False

                    editbaffleEndY.Enabled = False
                    editbaffleEndYUnit.Enabled = False

                End If

                ' For a custom location, start Y stays editable but end Y is locked on the
                ' vertical planes.
                If editbaffleLocation.SelectedIndex = 2 Then

                    editbafflestartY.Enabled = True
                    editbafflestartYUnit.Enabled = True

                    editbaffleEndY.Enabled = False
                    editbaffleEndYUnit.Enabled = False

                End If

                ' Only outside a baffle drag is the stored baffle consulted. A baffle that was
                ' horizontal (plane 2) has its end Z collapsed onto start Z, so it becomes a flat
                ' X-Y wall.
                If BaffleDragFlag = 0 Then
                    If arlBaffleObject.Count >= 1 Then
                        newbaffle = arlBaffleObject(Baffle_id)
                        If newbaffle.plane = 2 Then
                            editbaffleEndZ.Text = CDbl(editbafflestartZ.Text)
                        End If

                        ' Equal start and end Y means zero height, as a horizontal baffle has.
                        ' Start Y is reset to 0 and end Y is rebuilt from the feet difference,
                        ' scaled by the end unit: 1 ft = 12 in = 0.3048 m = 30.48 cm = 304.8 mm.
                        If CDbl(editbaffleEndY.Text) = CDbl(editbafflestartY.Text) Then
                            editbafflestartY.Text = 0
                            Dim ht As Double = 0
                            ht = returntofeetindex(CDbl(editbaffleEndY.Text), editbaffleEndYUnit.SelectedIndex) - returntofeetindex(CDbl(editbafflestartY.Text), editbafflestartYUnit.SelectedIndex)
                            Select Case editbaffleEndYUnit.SelectedIndex
                                Case 0
                                    ht = 1 * ht
                                Case 1
                                    ht = 12 * ht
                                Case 2
                                    ht = 0.3048 * ht
                                Case 3
                                    ht = 30.48 * ht
                                Case 4
                                    ht = 304.8 * ht
                            End Select
                            ' Worked case: end Y "0" gives ht 0, so 6 is written, read in whatever
                            ' unit end Y shows. End Y 3 in index 0 gives ht 3 and leaves it
                            ' unchanged.
                            If ht = 0 Then
                                ht = 6
                            End If

                            editbaffleEndY.Text = ht
                        End If


                    End If
                End If


            Case 1
                'Z-Y view


                editbaffleEndZ.Enabled = True
                editbaffleEndZUnit.Enabled = True
                editbaffleEndX.Enabled = False
                editbaffleEndXUnit.Enabled = False

                If editbaffleLocation.SelectedIndex = 0 Then

                    editbafflestartY.Enabled = True
                    editbafflestartYUnit.Enabled = True

                    editbaffleEndY.Enabled = True
                    editbaffleEndYUnit.Enabled = True


                End If
                If editbaffleLocation.SelectedIndex = 1 Then

                    editbafflestartY.Enabled = False
                    editbafflestartYUnit.Enabled = False

                    editbaffleEndY.Enabled = False
                    editbaffleEndYUnit.Enabled = False

                End If

                If editbaffleLocation.SelectedIndex = 2 Then

                    editbafflestartY.Enabled = True
                    editbafflestartYUnit.Enabled = True

                    editbaffleEndY.Enabled = False
                    editbaffleEndYUnit.Enabled = False

                End If


                ' Mirror of the X-Y repair: a previously horizontal baffle has its end X collapsed
                ' onto start X, and a zero height is rebuilt the same way.
                If BaffleDragFlag = 0 Then
                    If arlBaffleObject.Count >= 1 Then
                        newbaffle = arlBaffleObject(Baffle_id)
                        If newbaffle.plane = 2 Then
                            editbaffleEndX.Text = CDbl(editbafflestartX.Text)
                        End If
                        If CDbl(editbaffleEndY.Text) = CDbl(editbafflestartY.Text) Then
                            editbafflestartY.Text = 0
                            Dim ht As Double = 0
                            ht = returntofeetindex(CDbl(editbaffleEndY.Text), editbaffleEndYUnit.SelectedIndex) - returntofeetindex(CDbl(editbafflestartY.Text), editbafflestartYUnit.SelectedIndex)
                            Select Case editbaffleEndYUnit.SelectedIndex
                                Case 0
                                    ht = 1 * ht
                                Case 1
                                    ht = 12 * ht
                                Case 2
                                    ht = 0.3048 * ht
                                Case 3
                                    ht = 30.48 * ht
                                Case 4
                                    ht = 304.8 * ht
                            End Select
                            If ht = 0 Then
                                ht = 6
                            End If

                            editbaffleEndY.Text = ht
                        End If

                    End If
                End If

            ' Horizontal X-Z plane. Off the ceiling, start Y is set from returnUsingUnit(6, start
            ' unit); on the ceiling, both Y values become 0. Both end X and end Z open up and end
            ' Y is locked, because the baffle has one height.
            Case 2
                ' x-z view
                If editbaffleLocation.SelectedIndex <> 1 Then
                    editbafflestartY.Text = returnUsingUnit(6, editbafflestartYUnit.SelectedIndex)

                Else

                    editbaffleEndY.Text = 0
                    editbafflestartY.Text = 0
                End If

                editbaffleEndZ.Enabled = True
                editbaffleEndZUnit.Enabled = True
                editbaffleEndX.Enabled = True
                editbaffleEndXUnit.Enabled = True


                editbafflestartY.Enabled = True
                editbafflestartYUnit.Enabled = True

                editbaffleEndY.Enabled = False
                editbaffleEndYUnit.Enabled = False


        End Select


        ' Snapping runs first, so the zero-extent checks below see the snapped coordinates.
        If Not DesignSurface1.SelectedObject Is Nothing Then

            snapTheBaffle()

            ' The branch is chosen by the plane's item text rather than its index. Vertical planes
            ' are repaired here only when the baffle checked above was not horizontal.
            If editbafflePlane.SelectedItem <> "X-Z" Then
                If Not newbaffle.plane = 2 Then

                    ' A collapsed Z gets the X span added, converted into the end Z unit. For
                    ' example, X 0..10 ft with Z 4..4 ft makes end Z 14.
                    If CDbl(editbaffleEndZ.Text) = CDbl(editbafflestartZ.Text) Then

                        Dim to_Z As Double = 0

                        to_Z = returntofeetindex(CDbl(editbaffleEndX.Text), editbaffleEndXUnit.SelectedIndex) - returntofeetindex(CDbl(editbafflestartX.Text), editbafflestartXUnit.SelectedIndex)

                        Select Case editbaffleEndZUnit.SelectedIndex
                            Case 0
                                to_Z = 1 * to_Z
                            Case 1
                                to_Z = 12 * to_Z
                            Case 2
                                to_Z = 0.3048 * to_Z
                            Case 3
                                to_Z = 30.48 * to_Z
                            Case 4
                                to_Z = 304.8 * to_Z
                        End Select


                        editbaffleEndZ.Text = CDbl(editbaffleEndZ.Text) + to_Z

                    End If

                    ' A collapsed X gets the Z span added the same way, so the baffle never ends
                    ' with both horizontal extents zero.
                    If CDbl(editbaffleEndX.Text) = CDbl(editbafflestartX.Text) Then
                        Dim X As Double = 0

                        X = returntofeetindex(CDbl(editbaffleEndZ.Text), editbaffleEndZUnit.SelectedIndex) - returntofeetindex(CDbl(editbafflestartZ.Text), editbafflestartZUnit.SelectedIndex)

                        Select Case editbaffleEndXUnit.SelectedIndex
                            Case 0
                                X = 1 * X
                            Case 1
                                X = 12 * X
                            Case 2
                                X = 0.3048 * X
                            Case 3
                                X = 30.48 * X
                            Case 4
                                X = 304.8 * X
                        End Select

                        editbaffleEndX.Text = CDbl(editbaffleEndX.Text) + X
                    End If

                End If
            Else

                ' On the X-Z plane a collapsed X or Z is widened by the Y span in the end Y unit's
                ' scale. For example, Y 0..6 ft with X 3..3 ft gives end X 9.
                If CDbl(editbaffleEndX.Text) = CDbl(editbafflestartX.Text) Then
                    Dim X As Double = 0
                    X = returntofeetindex(CDbl(editbaffleEndY.Text), editbaffleEndYUnit.SelectedIndex) - returntofeetindex(CDbl(editbafflestartY.Text), editbafflestartYUnit.SelectedIndex)

                    Select Case editbaffleEndYUnit.SelectedIndex
                        Case 0
                            X = 1 * X
                        Case 1
                            X = 12 * X
                        Case 2
                            X = 0.3048 * X
                        Case 3
                            X = 30.48 * X
                        Case 4
                            X = 304.8 * X
                    End Select
                    ' A zero height would leave the axis collapsed, so returnUsingUnit(6, start Y
                    ' unit) is used as the width instead.
                    If X = 0 Then


                        X = returnUsingUnit(6, editbafflestartYUnit.SelectedIndex)

                    End If
                    editbaffleEndX.Text = CDbl(editbaffleEndX.Text) + X
                End If

                If CDbl(editbaffleEndZ.Text) = CDbl(editbafflestartZ.Text) Then
                    Dim X As Double = 0
                    X = returntofeetindex(CDbl(editbaffleEndY.Text), editbaffleEndYUnit.SelectedIndex) - returntofeetindex(CDbl(editbafflestartY.Text), editbafflestartYUnit.SelectedIndex)

                    Select Case editbaffleEndYUnit.SelectedIndex
                        Case 0
                            X = 1 * X
                        Case 1
                            X = 12 * X
                        Case 2
                            X = 0.3048 * X
                        Case 3
                            X = 30.48 * X
                        Case 4
                            X = 304.8 * X
                    End Select

                    If X = 0 Then


                        X = returnUsingUnit(6, editbafflestartYUnit.SelectedIndex)

                    End If
                    editbaffleEndZ.Text = CDbl(editbaffleEndZ.Text) + X
                End If


            End If
        End If

        ' Runs on every plane change, whether or not an object is selected.
        updateBttn_Click(sender, e)

    End Sub

    ''' <summary>
    ''' Index 0 shows the cuboid block inputs and index 1 the cylinder inputs; any other index
    ''' leaves both panels as they were.
    ''' </summary>
    Private Sub blockType_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles blockType.SelectedIndexChanged
        Select Case blockType.SelectedIndex
            Case 0
                blockCylPanel.Visible = False
                blockCubPanel.Visible = True

            Case 1
                blockCylPanel.Visible = True
                blockCubPanel.Visible = False

        End Select
    End Sub

    ''' <summary>
    ''' Changes the selected block's type, guarded by the save state in dis_mode1/dis_mode2. With
    ''' both at 0 the scratch copy is saved and the type updated at once. With dis_mode1 0 and
    ''' dis_mode2 non-zero the user is asked to save the modified model first.
    ''' </summary>
    Private Sub editBlockType_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles editBlockType.SelectedIndexChanged
        If Not DesignSurface1.SelectedObject Is Nothing Then
            If dis_mode1 = 0 Then
                If dis_mode2 = 0 Then
                    SaveTheScratch()
                    updatingBlockType()
                    Exit Sub
                Else
                    Dim i As Integer
                    ' Cancel takes the Else branch.
                    i = MsgBox("The model is modified, do you want to save the new model?", MsgBoxStyle.OkCancel, "CoolSim")

                    ' OK path: the type is applied and the modes become 2/1. The selection and
                    ' stored sim name/location are then cleared before Save As runs.
                    If i = MsgBoxResult.Ok Then
                        SaveTheScratch()
                        updatingBlockType()
                        dis_mode2 = 2
                        dis_mode1 = 1

                        Dim oldName As String = fname
                        Me.DesignSurface1.SelectedObject = Nothing
                        SimUserModule.SimName = ""
                        SimUserModule.SimLoc = ""

                        saveAsMenu_Click(sender, e)

                        ' After Save As, the room is reselected and only its edit tab is shown.
                        ' The edit panel is hidden.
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

                        Dim newName As String = fname
                        ' A changed fname means Save As produced a new file, so both modes drop
                        ' back to 0 and the stored sim name and location are cleared again.
                        If (oldName <> newName) Then
                            dis_mode2 = 0
                            dis_mode1 = 0

                            SimUserModule.SimName = ""
                            SimUserModule.SimLoc = ""

                        End If
                    Else

                        ' Cancel returns to the room view without changing the block type and sets
                        ' dis_mode2 to 1.
                        DesignSurface1.SelectedObject = roomGraphicobject
                        editCrackTabControl.Visible = False
                        editblockTabControl.Visible = False
                        editbaffleTabControl.Visible = False
                        editTileTabControl.Visible = False
                        editRackTabControl.Visible = False
                        editCableTabcontrol.Visible = False

                        editRoomTabControl.Visible = True

                        editroomupdate()

                        dis_mode2 = 1
                        Exit Sub
                    End If


                End If
            End If
            ' Reached when dis_mode1 was already 1, or after the OK path left it at 1 because the
            ' name did not change. In that second case the scratch save and type update run a
            ' second time.
            If dis_mode1 = 1 Then
                SaveTheScratch()
                updatingBlockType()
            End If
        End If


    End Sub

#End Region


    ''' <summary>
    ''' DoDragDrop returns only when the drag ends, so the room edit view below opens afterwards. It
    ''' opens whether or not the room was dropped, since the drag result is not checked.
    ''' </summary>
    Private Sub createRoom_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles createRoom.MouseDown
        Me.createRoom.DoDragDrop(objRoom, System.Windows.Forms.DragDropEffects.Copy)
        editPanel.Visible = True


        editRoomTabControl.Visible = True
        editobjTypeInput.SelectedIndex = 0
        editsubobjInput.SelectedIndex = 0
        DesignSurface1.SelectedObject = roomGraphicobject
        editroomupdate()

    End Sub

    ''' <summary>
    ''' Drags the CRAC entry at crack_count, so the counter must index an existing slot of
    ''' crackObject. The other toolbox handlers below follow the same pattern with their own array
    ''' and counter.
    ''' </summary>
    Private Sub createCrac_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles createCrac.MouseDown
        Me.createCrac.DoDragDrop(crackObject(crack_count), System.Windows.Forms.DragDropEffects.Copy)

    End Sub


    Private Sub createBlock_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles createBlock.MouseDown
        Me.createBlock.DoDragDrop(blockObject(block_count), System.Windows.Forms.DragDropEffects.Copy)
    End Sub

    Private Sub createrack_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles createRack.MouseDown
        Me.createRack.DoDragDrop(rackObject(rack_count), System.Windows.Forms.DragDropEffects.Copy)
    End Sub

    Private Sub createtiles_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles createTiles.MouseDown
        Me.createTiles.DoDragDrop(tileobject(tile_count), System.Windows.Forms.DragDropEffects.Copy)
    End Sub
    ''' <summary>
    ''' A new BaffleVO is appended to arlBaffleObject before the drag, so the list holds it even if
    ''' the drop is cancelled. m_baffleLock is True only for the duration of the drag.
    ''' </summary>
    Private Sub createBaffle_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles createBaffle.MouseDown
        m_baffleLock = True
        Dim mo As New BaffleVO
        arlBaffleObject.Add(mo)
        Me.createBaffle.DoDragDrop(mo, System.Windows.Forms.DragDropEffects.Copy)
        m_baffleLock = False
    End Sub
    ''' <summary>
    ''' Cable, grille and supplemental cooling drags each hand over the element at their current
    ''' count, like the CRAC, block, rack and tile handlers above.
    ''' </summary>
    Private Sub createCable_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles createCable.MouseDown
        Me.createCable.DoDragDrop(cableObject(cable_count), System.Windows.Forms.DragDropEffects.Copy)
    End Sub

    Private Sub createGril_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles createGril.MouseDown
        Me.createGril.DoDragDrop(grilobject(gril_count), System.Windows.Forms.DragDropEffects.Copy)
    End Sub

    Private Sub createSup_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles createSup.MouseDown
        Me.createSup.DoDragDrop(SupCoolobject(SupCool_count), System.Windows.Forms.DragDropEffects.Copy)
    End Sub


End Class
