' Moves data between the rack, cable, tile and grill records and the edit controls on the main
' window, and redraws the changed item on the design surface. editrackUpdate copies the selected
' rack's stored values into the rack edit controls. The three recent...update methods work the
' other way: each takes a drawing-surface point, writes the edit controls back into the record
' chosen by Cable_id, Tile_id or Gril_id, deletes that item's old graphics and calls the matching
' create method to redraw it. Positions are turned from drawing coordinates into feet with
' Origin_x, Origin_y and convertGraphLength, then scaled into the unit picked in the unit combo
' box.
Imports System.Drawing.Drawing2D
Imports System.Drawing.Printing
Imports System.Drawing.Text
Imports System.Drawing.Imaging
Imports System.IO.Ports
Imports System.Data.OleDb


Partial Public Class MainWindow
    Inherits System.Windows.Forms.Form

#Region "Property"

#End Region

    ''' <summary>
    ''' Its BackColor is read by recenttileupdate as the tile's stored colour, so the label works as
    ''' a colour swatch rather than as text.
    ''' </summary>
    Friend WithEvents editTileColor As System.Windows.Forms.Label

#Region "Rack Alteration"

    Public Sub editrackUpdate()
        'to update the all rack input info into the table 
        editsubobjInput.Items.Clear()
        ' This list is cleared and refilled together with the rack selector, so adaptive tiles can
        ' only be tied to racks that are flagged and visible.
        cmbRacksForAdaptive.Items.Clear()
        Dim I As Integer
        For I = 0 To rack_count - 1
            ' A rack is listed only when both flag and visibility are set; hidden or unused slots
            ' up to rack_count are skipped.
            If rackObject(I).flag Then
                If rackObject(I).visibility Then
                    editsubobjInput.Items.Add(rackObject(I).name)
                    cmbRacksForAdaptive.Items.Add(rackObject(I).name)
                End If
            End If
        Next
        ' The Count of the current selection is used as the rack index F and stored in Rack_id, so
        ' every read below depends on that value being a valid rackObject index.
        Dim F As Integer = Me.DesignSurface1.SelectedObject.Count
        Dim obj As PriroLio.GraphicObjects.GraphicObject
        Rack_id = F
        obj = Me.DesignSurface1.SelectedObject
        ' The selection is set to Nothing while the controls are filled and put back at the end of
        ' the method from obj.
        Me.DesignSurface1.SelectedObject = Nothing
        editRackName.Text = rackObject(F).name
        editdummyRackName.Text = rackObject(F).name
        editRackMake.SelectedIndex = rackObject(F).make
        ' Make index 0 gets the two fixed model names and the chat panel, and any other make gets
        ' a single model and the default panel.
        If editRackMake.SelectedIndex = 0 Then
            editRackModel.Items.Clear()
            editRackModel.Items.Add("TeraFrame")
            editRackModel.Items.Add("Enhanced SteelFrame")
            editRackModel.SelectedIndex = rackObject(F).model
            editRackDefPanel.Visible = False
            editRackChatPanel.Visible = True
            ' The three unit indexes are set before setChatRack runs, and the height, width and
            ' depth indexes only after it, so the size selections apply to whatever lists that
            ' call leaves in place.
            editRackChatHeightUnit.SelectedIndex = rackObject(Rack_id).hidU
            editRackChatWidthUnit.SelectedIndex = rackObject(Rack_id).lidU
            editRackChatDepthUnit.SelectedIndex = rackObject(Rack_id).widU
            setChatRack()
            editRackChatHeight.SelectedIndex = rackObject(Rack_id).hid
            editRackChatWidth.SelectedIndex = rackObject(Rack_id).lid
            editRackChatDepth.SelectedIndex = rackObject(Rack_id).wid

        Else
            editRackModel.Items.Clear()
            editRackModel.Items.Add("New")
            editRackModel.SelectedIndex = rackObject(F).model
            editRackDefPanel.Visible = True
            editRackChatPanel.Visible = False

        End If

        editRackVED.Checked = rackObject(F).VED
        editRackVEDLength.Text = rackObject(F).VEDLength
        editRackVEDLengthUnit.SelectedIndex = rackObject(F).VEDLengthunit

        If editRackMake.SelectedIndex = 0 Then
            If editRackVED.Checked Then
                editRacktype.Visible = True
                editRackTypeChat.Visible = False
            Else
                editRacktype.Visible = False
                editRackTypeChat.Visible = True
                ' The chat type list has two entries that stand for stored types 0 and 2. Type 0
                ' selects entry 0 and type 2 selects entry 1, and any other stored type leaves the
                ' selection as it was.
                Select Case rackObject(F).type
                    Case 0
                        editRackTypeChat.SelectedIndex = 0
                    Case 2
                        editRackTypeChat.SelectedIndex = 1
                End Select
            End If
        Else
            editRacktype.Visible = True
            editRackTypeChat.Visible = False
        End If
        editracknum.Text = rackObject(F).num
        editRackAlign.SelectedIndex = rackObject(F).rackAlign
        ' With alignment index 0 the X axis is labelled as width and Z as depth, and any other
        ' alignment swaps these words on the first pair of labels. The second pair keeps width and
        ' depth in place and swaps the axis letters instead.
        If editRackAlign.SelectedIndex = 0 Then
            Label156.Text = "Width (X)"
            Label161.Text = "Depth (Z)"
            Label325.Text = "Width (X)"
            Label324.Text = "Depth (Z)"
        Else
            Label156.Text = "Depth (X)"
            Label161.Text = "Width (Z)"
            Label325.Text = "Width (Z)"
            Label324.Text = "Depth (X)"
        End If
        editRacktype.SelectedIndex = rackObject(F).type
        editRacklunit.SelectedIndex = rackObject(F).lunit
        editRackwunit.SelectedIndex = rackObject(F).wunit
        editRackhunit.SelectedIndex = rackObject(F).hunit
        editRackXDistUnit.SelectedIndex = rackObject(F).xunit
        editRackZDistUnit.SelectedIndex = rackObject(F).zunit
        editRackLen.Text = Math.Round(rackObject(F).length, 4)
        editRackWid.Text = Math.Round(rackObject(F).width, 4)
        editRackHgh.Text = Math.Round(rackObject(F).height, 4)
        editRackXDistInput.Text = Math.Round(rackObject(F).xPos, 4)
        editRackZDistInput.Text = Math.Round(rackObject(F).zPos, 4)
        editRackAirflow.SelectedIndex = rackObject(F).flowDir
        editindividualRack.Checked = rackObject(F).inds
        editRackThermalCond.SelectedIndex = rackObject(F).thermalCond

        editRackNumber.Items.Clear()
        Dim J As Integer
        ' The rack number list holds 1 to num. Index 0 is selected right after, so num has to be
        ' at least 1 here.
        For J = 1 To rackObject(F).num
            editRackNumber.Items.Add(J)
        Next
        editRackNumber.SelectedIndex = 0

        If editindividualRack.Checked Then
            Label168.Enabled = True
            editRackNumber.Enabled = True
            ' Since the index was just set to 0, k is 0 here, and the first rack's flow and
            ' thermal values fill the form.
            Dim k As Integer = editRackNumber.SelectedIndex  'k=rack no stored in combo box
            editRackAirFlowInput.Text = Math.Round(rackObject(F).flowRate(k), 3)
            editRackAirFlowUnit.SelectedIndex = rackObject(F).flowRateUnit(k)
            ' Thermal condition 0 shows heat load and expected rise, and condition 1 shows
            ' temperature rise. Other values leave these fields untouched.
            If editRackThermalCond.SelectedIndex = 0 Then
                editRackHeatLoadInput.Text = Math.Round(rackObject(F).heatload(k), 3)
                editRackHeatLoadUnit.SelectedIndex = rackObject(F).heatloadunit(k)
                editRackExpectRise.Text = Math.Round(rackObject(F).expectrise(k), 3)
                editRackExpectRiseUnit.SelectedIndex = rackObject(F).expectriseunit(k)
            End If
            If editRackThermalCond.SelectedIndex = 1 Then
                editRackTempRiseInput.Text = Math.Round(rackObject(F).tempRise(k), 3)
                editRackTempRiseUnit.SelectedIndex = rackObject(F).tempRiseunit(k)
            End If
        Else
            Label168.Enabled = False
            editRackNumber.Enabled = False
            editRackAirFlowInput.Text = Math.Round(rackObject(F).flowRate(0), 3)
            editRackAirFlowUnit.SelectedIndex = rackObject(F).flowRateUnit(0)
            If editRackThermalCond.SelectedIndex = 0 Then
                editRackHeatLoadInput.Text = Math.Round(rackObject(F).heatload(0), 3)
                editRackHeatLoadUnit.SelectedIndex = rackObject(F).heatloadunit(0)
                editRackExpectRise.Text = Math.Round(rackObject(F).expectrise(0), 3)
                editRackExpectRiseUnit.SelectedIndex = rackObject(F).expectriseunit(0)
            End If
            If editRackThermalCond.SelectedIndex = 1 Then
                editRackTempRiseInput.Text = Math.Round(rackObject(F).tempRise(0), 3)
                editRackTempRiseUnit.SelectedIndex = rackObject(F).tempRiseunit(0)
            End If
        End If
        editRackColor.BackColor = rackObject(F).color
        editsubobjInput.SelectedItem = rackObject(F).name
        editRackXDistInput.Text = Math.Round(CDbl(editRackXDistInput.Text), 4)
        editRackZDistInput.Text = Math.Round(CDbl(editRackZDistInput.Text), 4)
        editRackLen.Text = Math.Round(CDbl(editRackLen.Text), 4)
        editRackWid.Text = Math.Round(CDbl(editRackWid.Text), 4)
        editRackHgh.Text = Math.Round(CDbl(editRackHgh.Text), 4)
        ' The VED length box can be edited only when VED is on and celReturn is off. The length
        ' unit box stays enabled in every branch, and the rack type box is locked whenever VED is
        ' on.
        If editRackVED.Checked Then
            If Not celReturn.Checked Then
                editRackVEDLength.Enabled = True
                editRackVEDLengthUnit.Enabled = True
            Else
                editRackVEDLength.Enabled = False
                editRackVEDLengthUnit.Enabled = True
            End If
            editRackVEDLength.Text = rackObject(F).VEDLength
            editRackVEDLengthUnit.SelectedIndex = rackObject(F).VEDLengthunit
            editRacktype.Enabled = False
        Else
            editRackVEDLength.Enabled = False
            editRackVEDLengthUnit.Enabled = True
            editRacktype.Enabled = True
        End If
        Me.DesignSurface1.SelectedObject = obj
    End Sub


    ''' <summary>
    ''' Cable_id must already point at the cable being edited. org_x and org_y are its new centre in
    ''' drawing coordinates.
    ''' </summary>
    Public Sub recentCableupdate(ByVal org_x As Double, ByVal org_y As Double)
        'to update the all cable input info into the table 
        cableObject(Cable_id).name = editCableName.Text
        ' The drawing offset from the origin is divided by convertGraphLength to get feet. For
        ' example, with an offset of 200 and convertGraphLength of 20, the result is 10 ft.
        cableObject(Cable_id).x = (org_x - Origin_x) / convertGraphLength
        cableObject(Cable_id).z = (org_y - Origin_y) / convertGraphLength
        cableObject(Cable_id).xunit = editCableXUnit.SelectedIndex
        cableObject(Cable_id).zunit = editCableZUnit.SelectedIndex
        ' len, wid and open are taken straight from the text boxes, so whatever the fields' types
        ' do with non-numeric text applies here.
        cableObject(Cable_id).len = editCableLen.Text
        cableObject(Cable_id).wid = editCableWid.Text
        cableObject(Cable_id).lenunit = editCableLenunit.SelectedIndex
        cableObject(Cable_id).widunit = editCableWidunit.SelectedIndex
        cableObject(Cable_id).open = editCableOpen.Text
        cableObject(Cable_id).openunit = editCableOpenunit.SelectedIndex
        cableObject(Cable_id).clr = editCableColor.BackColor
        cableObject(Cable_id).flag = True

        ' The factors turn feet into the chosen unit: 0 feet, 1 inches (x12), 2 metres (x0.3048),
        ' 3 centimetres (x30.48), 4 millimetres (x304.8). The 10 ft above becomes 3.048 with index
        ' 2. Any other index keeps the value in feet.
        Select Case editCableXUnit.SelectedIndex
            Case 0
                cableObject(Cable_id).x = 1.0 * cableObject(Cable_id).x
            Case 1
                cableObject(Cable_id).x = 12.0 * cableObject(Cable_id).x
            Case 2
                cableObject(Cable_id).x = 0.3048 * cableObject(Cable_id).x
            Case 3
                cableObject(Cable_id).x = 30.48 * cableObject(Cable_id).x
            Case 4
                cableObject(Cable_id).x = 304.8 * cableObject(Cable_id).x
        End Select

        Select Case editCableZUnit.SelectedIndex
            Case 0
                cableObject(Cable_id).z = 1.0 * cableObject(Cable_id).z
            Case 1
                cableObject(Cable_id).z = 12.0 * cableObject(Cable_id).z
            Case 2
                cableObject(Cable_id).z = 0.3048 * cableObject(Cable_id).z
            Case 3
                cableObject(Cable_id).z = 30.48 * cableObject(Cable_id).z
            Case 4
                cableObject(Cable_id).z = 304.8 * cableObject(Cable_id).z
        End Select

        Dim I As Integer
        Dim centre_x, centre_y, tempLen, tempWid As Double
        centre_x = org_x
        centre_y = org_y
        ' Sizes go the other way: returntofeetindex turns the stored length and unit into feet,
        ' and multiplying by convertGraphLength gives drawing units for the redraw.
        tempLen = returntofeetindex(cableObject(Cable_id).len, cableObject(Cable_id).lenunit) * convertGraphLength
        tempWid = returntofeetindex(cableObject(Cable_id).wid, cableObject(Cable_id).widunit) * convertGraphLength
        ' The old graphic is deleted before createCableObject builds a new one from the updated
        ' record, so the surface holds one graphic per cable.
        Me.DesignSurface1.DeleteObject(cableObject(Cable_id).cablegraphicobject)
        createCableObject(centre_x, centre_y, tempLen, tempWid, cableObject(Cable_id).clr, cableObject(Cable_id).name, Cable_id)
    End Sub

    Public Sub recenttileupdate(ByVal org_x As Double, ByVal org_y As Double)
        'to update the all tile input info into the table 
        tileobject(Tile_id).name = editTileName.Text
        tileobject(Tile_id).align = editTileAlign.SelectedIndex
        ' The text is parsed as Double and then CInt rounds it, with halves going to the even
        ' number. So "3.5" gives 4 and "2.5" gives 2.
        tileobject(Tile_id).num = CInt(CDbl(editTileNum.Text))
        ' Same screen-to-feet conversion as for cables, followed by the same unit scaling in the
        ' two Select Case blocks below.
        tileobject(Tile_id).xdist = (org_x - Origin_x) / convertGraphLength
        tileobject(Tile_id).zdist = (org_y - Origin_y) / convertGraphLength
        tileobject(Tile_id).xunit = editTileXDistUnit.SelectedIndex
        tileobject(Tile_id).zunit = editTileZDistUnit.SelectedIndex
        tileobject(Tile_id).color = editTileColor.BackColor
        tileobject(Tile_id).flag = True
        Select Case editTileXDistUnit.SelectedIndex
            Case 0
                tileobject(Tile_id).xdist = 1.0 * tileobject(Tile_id).xdist
            Case 1
                tileobject(Tile_id).xdist = 12.0 * tileobject(Tile_id).xdist
            Case 2
                tileobject(Tile_id).xdist = 0.3048 * tileobject(Tile_id).xdist
            Case 3
                tileobject(Tile_id).xdist = 30.48 * tileobject(Tile_id).xdist
            Case 4
                tileobject(Tile_id).xdist = 304.8 * tileobject(Tile_id).xdist
        End Select

        Select Case editTileZDistUnit.SelectedIndex
            Case 0
                tileobject(Tile_id).zdist = 1.0 * tileobject(Tile_id).zdist
            Case 1
                tileobject(Tile_id).zdist = 12.0 * tileobject(Tile_id).zdist
            Case 2
                tileobject(Tile_id).zdist = 0.3048 * tileobject(Tile_id).zdist
            Case 3
                tileobject(Tile_id).zdist = 30.48 * tileobject(Tile_id).zdist
            Case 4
                tileobject(Tile_id).zdist = 304.8 * tileobject(Tile_id).zdist
        End Select


        Dim J As Integer
        Dim centre_x, centre_y, tempLen, tempWid As Double
        ' In individual mode only the slot chosen in editTileNumber is written. In the other mode
        ' every value goes to slot 0.
        If editindividualtile.Checked Then
            J = editTileNumber.SelectedIndex
            tileobject(Tile_id).inds = True
            tileobject(Tile_id).perOpenArea(J) = editTileopenAreaInput.Text
            tileobject(Tile_id).perOpenAreaUnit(J) = editTileOpenAreaUnit.SelectedIndex
            tileobject(Tile_id).tileMake(J) = editTileMake.SelectedItem
            tileobject(Tile_id).tileModel(J) = editTileModel.SelectedItem
            ' For an adaptive tile with a chosen rack, the open area is overwritten with 56.0,
            ' replacing the value just read from the text box. Without a chosen rack, the flag is
            ' cleared and the open area is set to 25.0.
            If chkAdaptiveTile.Checked Then 'Adaptive
                If Not cmbRacksForAdaptive.SelectedIndex = -1 Then
                    tileobject(Tile_id).AdaptiveTileFlag(J) = 1
                    tileobject(Tile_id).RackName(J) = cmbRacksForAdaptive.SelectedItem.ToString()
                    tileobject(Tile_id).SensorHeight(J) = CDbl(txtSensorHgh.Text)
                    tileobject(Tile_id).SensorHghUnit(J) = cmbSensorHghUnit.SelectedIndex
                    tileobject(Tile_id).perOpenArea(J) = 56.0
                Else
                    tileobject(Tile_id).AdaptiveTileFlag(J) = 0
                    tileobject(Tile_id).perOpenArea(J) = 25.0
                End If
            Else
                ' A non-adaptive tile keeps the open area typed in the text box and only clears
                ' its adaptive flag.
                tileobject(Tile_id).AdaptiveTileFlag(J) = 0
            End If
        Else
            tileobject(Tile_id).inds = False
            tileobject(Tile_id).perOpenArea(0) = editTileopenAreaInput.Text
            tileobject(Tile_id).perOpenAreaUnit(0) = editTileOpenAreaUnit.SelectedIndex
            tileobject(Tile_id).tileMake(0) = editTileMake.SelectedItem
            tileobject(Tile_id).tileModel(0) = editTileModel.SelectedItem
            ' J is never assigned in this branch, so it still has its default of 0, and these
            ' lines reset slot 0's adaptive data.
            tileobject(Tile_id).AdaptiveTileFlag(J) = 0
            tileobject(Tile_id).RackName(J) = ""
            tileobject(Tile_id).SensorHeight(J) = 0.0
            tileobject(Tile_id).SensorHghUnit(J) = 0
        End If
        centre_x = org_x
        centre_y = org_y
        ' Tiles are always drawn as a square of TILE_SIZE feet scaled to drawing units, whatever
        ' was entered elsewhere.
        tempLen = TILE_SIZE * convertGraphLength
        tempWid = TILE_SIZE * convertGraphLength
        Dim K As Integer
        ' The tile's line objects and body graphic are removed from the surface, and then
        ' createTileObject redraws the tile with the stored name, colour, alignment and count.
        For K = 0 To (tileobject(Tile_id).lineobject2.Length) - 2
            Me.DesignSurface1.DeleteObject(tileobject(Tile_id).lineobject2(K))
        Next
        Me.DesignSurface1.DeleteObject(tileobject(Tile_id).tileGraphicobject)
        For K = 0 To (tileobject(Tile_id).lineobject.Length) - 2
            Me.DesignSurface1.DeleteObject(tileobject(Tile_id).lineobject(K))
        Next
        createTileObject(centre_x, centre_y, tempLen, tempWid, tileobject(Tile_id).name, tileobject(Tile_id).color, tileobject(Tile_id).align, Tile_id, tileobject(Tile_id).num)
    End Sub

    ''' <summary>
    ''' Follows the same pattern as the cable update, but for the grill selected by Gril_id, and it
    ''' also stores a single open-area value for the whole grill.
    ''' </summary>
    Public Sub recentgrilupdate(ByVal org_x As Double, ByVal org_y As Double)
        'to update the all grill input info into the table 
        grilobject(Gril_id).name = editgrilName.Text
        grilobject(Gril_id).xdist = (org_x - Origin_x) / convertGraphLength
        grilobject(Gril_id).zdist = (org_y - Origin_y) / convertGraphLength
        grilobject(Gril_id).xunit = editGrilStartXunit.SelectedIndex
        grilobject(Gril_id).zunit = editGrilStartZunit.SelectedIndex
        grilobject(Gril_id).len = editGrilLen.Text
        grilobject(Gril_id).wid = editGrilWid.Text
        grilobject(Gril_id).lunit = editGrillunit.SelectedIndex
        grilobject(Gril_id).wunit = editGrilwunit.SelectedIndex
        grilobject(Gril_id).color = editGrilColor.BackColor
        grilobject(Gril_id).perOpenArea = editgrilperopenArea.Text 'update the grill tile open area
        grilobject(Gril_id).flag = True

        ' Unit indexes 0 to 4 scale the feet value into feet, inches, metres, centimetres or
        ' millimetres, as for cables and tiles.
        Select Case editGrilStartXunit.SelectedIndex
            Case 0
                grilobject(Gril_id).xdist = 1.0 * grilobject(Gril_id).xdist
            Case 1
                grilobject(Gril_id).xdist = 12.0 * grilobject(Gril_id).xdist
            Case 2
                grilobject(Gril_id).xdist = 0.3048 * grilobject(Gril_id).xdist
            Case 3
                grilobject(Gril_id).xdist = 30.48 * grilobject(Gril_id).xdist
            Case 4
                grilobject(Gril_id).xdist = 304.8 * grilobject(Gril_id).xdist
        End Select

        Select Case editGrilStartZunit.SelectedIndex
            Case 0
                grilobject(Gril_id).zdist = 1.0 * grilobject(Gril_id).zdist
            Case 1
                grilobject(Gril_id).zdist = 12.0 * grilobject(Gril_id).zdist
            Case 2
                grilobject(Gril_id).zdist = 0.3048 * grilobject(Gril_id).zdist
            Case 3
                grilobject(Gril_id).zdist = 30.48 * grilobject(Gril_id).zdist
            Case 4
                grilobject(Gril_id).zdist = 304.8 * grilobject(Gril_id).zdist
        End Select

        Dim I As Integer
        Dim J As Integer
        Dim centre_x, centre_y, tempLen, tempWid As Double
        centre_x = org_x
        centre_y = org_y
        ' Grill length and width come from the stored values and units. These are turned into feet
        ' by returntofeetindex and then into drawing units.
        tempLen = returntofeetindex(grilobject(Gril_id).len, grilobject(Gril_id).lunit) * convertGraphLength
        tempWid = returntofeetindex(grilobject(Gril_id).wid, grilobject(Gril_id).wunit) * convertGraphLength

        ' Every element of both line arrays is deleted, followed by the grill body. Then
        ' createGrilObject redraws the grill using the alignment and count already stored in the
        ' record, which this method does not change.
        For J = 0 To (grilobject(Gril_id).lineobject2.Length) - 1
            Me.DesignSurface1.DeleteObject(grilobject(Gril_id).lineobject2(J))
        Next
        For J = 0 To (grilobject(Gril_id).lineobject1.Length) - 1
            Me.DesignSurface1.DeleteObject(grilobject(Gril_id).lineobject1(J))
        Next
        Me.DesignSurface1.DeleteObject(grilobject(Gril_id).grilGraphicobject)
        createGrilObject(centre_x, centre_y, tempLen, tempWid, grilobject(Gril_id).name, grilobject(Gril_id).color, grilobject(Gril_id).align, Gril_id, grilobject(Gril_id).num)


    End Sub


#End Region

End Class
