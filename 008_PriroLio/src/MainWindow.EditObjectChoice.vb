' Loads the edit panel for whichever model object the user picks in the sub-object list. The
' object-type list gives the category and the sub-object list gives the name, and the handler
' scans that category's array for an entry with that name. On a match it stores the entry's index
' in the shared id field (Tile_id, Gril_id, Rack_id and so on), which stays set after the handler
' returns. It then copies the stored values and unit indices into the edit controls, shows the
' panels that fit the object's kind, and makes the object's graphic the selection on
' DesignSurface1. The vertex marker held in dummyblock is removed on entry and drawn again only
' when an irregular general block is chosen.
Imports System.Math
Imports System.Drawing.Graphics
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging
Imports Infragistics.Win.UltraWinGrid
Imports Infragistics.Win.UltraWinExplorerBar

Imports System.IO.FileStream
Imports System.Runtime.Serialization.Formatters.Soap
Imports System.Runtime.Serialization.Formatters.Binary


Imports Welvoro.CoolSim.CalculationEngine
Imports Welvoro.CoolSim.GraphicRendering.Plotting
Imports Welvoro.CoolSim
Imports Welvoro.Wrapper.Database
Imports Welvoro.Wrapper.Database.MSAccess
Imports Welvoro.CoolSim.UserInterface  'to activate ribbon related dialogs e.g. SortRackDialog, etc. 
Imports Welvoro.CoolSim.GraphicRendering  'to activate draw2dualgrid in the tool box 
Imports Welvoro.CoolSim.GraphicRendering.Interfaces
Imports Welvoro.Units
Imports Welvoro.Units.Interfaces
Imports Math = System.Math
Imports System.Linq
Imports System.Xml.Linq
Imports PriroLio.GraphicRendering


Partial Public Class MainWindow
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs on every change of the sub-object selection, including changes made from code. It
    ''' returns nothing: all results land in edit controls, in the shared id fields and in
    ''' DesignSurface1's selection.
    ''' </summary>
    Private Sub editsubobjInput_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles editsubobjInput.SelectedIndexChanged


        ' Both names come from SelectedItem through implicit conversion to String. With no
        ' selection they are Nothing, which no Case label matches, and which compares equal to an
        ' empty name in the loops below.
        Dim fromName, toName As String

        fromName = editobjTypeInput.SelectedItem
        toName = editsubobjInput.SelectedItem

        ' Removes the marker left by an earlier irregular-block selection before anything else
        ' loads. If DeleteObject throws, the empty Catch discards the error, dummyblock keeps its
        ' reference and loading goes on.
        Try
            If Not dummyblock Is Nothing Then
                DesignSurface1.DeleteObject(dummyblock)
                dummyblock = Nothing
            End If
        Catch ex As Exception

        End Try

        ' The category string must match one of the Case labels exactly, case included.
        ' "Supplemental Cooling" differs in case from the others, and an unmatched category only
        ' reaches the rack-type check after End Select.
        Select Case fromName
            Case "ROOM"
                ' A room needs no field loading here; its graphic is simply made the current
                ' selection.
                DesignSurface1.SelectedObject = roomGraphicobject

            Case "VENT TILES"

                ' The loop has no Exit For, so with two tiles of the same name the later one
                ' rewrites the controls and Tile_id, and the last match wins.
                For ind = 0 To tile_count - 1
                    If tileobject(ind).name = toName Then
                        Tile_id = ind

                        ' The tile-number list is rebuilt as 1..num. Because index 0 is selected
                        ' further down, num must be at least 1, or setting SelectedIndex throws.
                        editTileNumber.Items.Clear()
                        For j = 1 To tileobject(Tile_id).num
                            editTileNumber.Items.Add(j)
                        Next


                        Dim x = tileobject(Tile_id).tileGraphicobject.X
                        Dim y = tileobject(Tile_id).tileGraphicobject.Y
                        Dim wi = tileobject(Tile_id).tileGraphicobject.Width
                        Dim hi = tileobject(Tile_id).tileGraphicobject.Height
                        Dim n = tileobject(Tile_id).num

                        ' The selection is cleared before the fields are filled and set to the
                        ' tile's graphic only at the end, so no object is selected on the surface
                        ' while the controls change.
                        DesignSurface1.SelectedObject = Nothing
                        Dim rect = New PriroLio.GraphicObjects.RectangleGraphic(x, y, wi, hi)
                        rect.LineWidth = line_width / 5
                        rect.LineColor = Color.Black
                        editTileName.Text = tileobject(ind).name
                        editTileAlign.SelectedIndex = tileobject(ind).align
                        editTileNum.Text = tileobject(ind).num

                        editTileXDistUnit.SelectedIndex = tileobject(ind).xunit
                        editTileZDistUnit.SelectedIndex = tileobject(ind).zunit
                        ' Distances are rounded to four decimal places for display, so 3.14159265
                        ' shows as 3.1416. The Double is turned into text by implicit conversion.
                        editTileXDistInput.Text = (Math.Round(tileobject(ind).xdist, 4))
                        editTileZDistInput.Text = (Math.Round(tileobject(ind).zdist, 4))
                        editTileColor.BackColor = tileobject(ind).color

                        ' The inds flag decides whether per-tile values are shown. When it is
                        ' clear, the tile-number picker and its label are disabled, and the
                        ' open-area fields keep whatever they held before.
                        editindividualtile.Checked = tileobject(ind).inds
                        editTileNumber.SelectedIndex = 0
                        If editindividualtile.Checked = True Then
                            Label133.Enabled = True
                            editTileNumber.Enabled = True

                            Dim j As Integer
                            ' j is 0 here, because index 0 was just selected. The per-tile arrays
                            ' are zero-based while the list shows 1-based numbers, so list entry 1
                            ' reads array element 0.
                            j = editTileNumber.SelectedIndex
                            editTileopenAreaInput.Text = (tileobject(ind).perOpenArea(j))
                            editTileOpenAreaUnit.SelectedIndex = tileobject(ind).perOpenAreaUnit(j)

                        Else
                            Label133.Enabled = False
                            editTileNumber.Enabled = False
                        End If

                        DesignSurface1.SelectedObject = tileobject(ind).tileGraphicobject
                    End If

                Next

            Case "GRILL"

                ' Grills follow the same last-match rule as tiles, because this loop also runs to
                ' the end without Exit For.
                For ind = 0 To gril_count - 1
                    If grilobject(ind).name = toName Then
                        Gril_id = ind

                        Dim x = grilobject(Gril_id).grilGraphicobject.X
                        Dim y = grilobject(Gril_id).grilGraphicobject.Y
                        Dim wi = grilobject(Gril_id).grilGraphicobject.Width
                        Dim hi = grilobject(Gril_id).grilGraphicobject.Height
                        Dim n = grilobject(Gril_id).num

                        DesignSurface1.SelectedObject = Nothing
                        Dim rect = New PriroLio.GraphicObjects.RectangleGraphic(x, y, wi, hi)
                        rect.LineWidth = line_width / 5
                        rect.LineColor = Color.Black

                        editgrilName.Text = grilobject(ind).name

                        editGrilStartXunit.SelectedIndex = grilobject(ind).xunit
                        editGrilStartZunit.SelectedIndex = grilobject(ind).zunit

                        ' Start position and size are rounded to four places, for example 2.50004
                        ' shows as 2.5. The percent open area is shown exactly as stored.
                        editGrilStartX.Text = (Math.Round(grilobject(ind).xdist, 4))
                        editGrilStartZ.Text = (Math.Round(grilobject(ind).zdist, 4))

                        editGrilLen.Text = (Math.Round(grilobject(ind).len, 4))
                        editGrilWid.Text = (Math.Round(grilobject(ind).wid, 4))

                        editGrilColor.BackColor = grilobject(ind).color

                        editgrilperopenArea.Text = grilobject(ind).perOpenArea

                        DesignSurface1.SelectedObject = grilobject(ind).grilGraphicobject
                    End If
                Next

            Case "CABLE CUTOUT"

                ' Cable cutouts are matched the same way. Their dimensions and positions are
                ' written unrounded, so a stored 1.333333 shows in full.
                For ind = 0 To cable_count - 1
                    If cableObject(ind).name = toName Then
                        Cable_id = ind
                        DesignSurface1.SelectedObject = Nothing

                        ' Load data related to cable object in edit windows
                        editCableName.Text = cableObject(ind).name
                        editCableLenunit.SelectedIndex = cableObject(ind).lenunit
                        editCableWidunit.SelectedIndex = cableObject(ind).widunit
                        editCableXUnit.SelectedIndex = cableObject(ind).xunit
                        editCableZUnit.SelectedIndex = cableObject(ind).zunit

                        editCableLen.Text = cableObject(ind).len
                        editCableWid.Text = cableObject(ind).wid
                        editCableXDist.Text = cableObject(ind).x
                        editCableZDist.Text = cableObject(ind).z

                        editCableOpenunit.SelectedIndex = cableObject(ind).openunit
                        editCableOpen.Text = cableObject(ind).open

                        editCableColor.BackColor = cableObject(ind).clr

                        DesignSurface1.SelectedObject = cableObject(Cable_id).cablegraphicobject
                    End If
                Next


            Case "ROW OF RACK"

                ' Rack rows use the same last-match scan, and Rack_id keeps the index of the last
                ' matching row.
                For ind = 0 To rack_count - 1
                    If rackObject(ind).name = toName Then
                        Rack_id = ind

                        Dim x = rackObject(Rack_id).rackGraphicobject.X
                        Dim y = rackObject(Rack_id).rackGraphicobject.Y
                        Dim wi = rackObject(Rack_id).rackGraphicobject.Width
                        Dim hi = rackObject(Rack_id).rackGraphicobject.Height

                        DesignSurface1.SelectedObject = Nothing
                        Dim rect = New PriroLio.GraphicObjects.RectangleGraphic(x, y, wi, hi)
                        rect.LineWidth = line_width / 5
                        rect.LineColor = Color.Black

                        ' Name, count, dimensions and positions go in unrounded, each with its own
                        ' unit index, so every field can be shown in a different unit.
                        editRackName.Text = rackObject(ind).name
                        editracknum.Text = rackObject(ind).num
                        editRacklunit.SelectedIndex = rackObject(ind).lunit
                        editRackwunit.SelectedIndex = rackObject(ind).wunit
                        editRackhunit.SelectedIndex = rackObject(ind).hunit
                        editRackXDistUnit.SelectedIndex = rackObject(ind).xunit
                        editRackZDistUnit.SelectedIndex = rackObject(ind).zunit
                        editRackLen.Text = rackObject(ind).length
                        editRackWid.Text = rackObject(ind).width
                        editRackHgh.Text = rackObject(ind).height
                        editRackXDistInput.Text = rackObject(ind).xPos
                        editRackZDistInput.Text = rackObject(ind).zPos

                        editRackAirflow.SelectedIndex = rackObject(ind).flowDir

                        ' editRackNumber is not refilled here. Selecting index 0 therefore needs
                        ' that list to hold at least one entry already.
                        editindividualRack.Checked = rackObject(ind).inds
                        editRackNumber.SelectedIndex = 0
                        If editindividualRack.Checked = True Then
                            Label168.Enabled = True
                            editRackNumber.Enabled = True

                            Dim j As Integer
                            j = editRackNumber.SelectedIndex
                            editRackAirFlowInput.Text = rackObject(ind).flowRate(j)
                            editRackAirFlowUnit.SelectedIndex = rackObject(ind).flowRateUnit(j)
                            ' thermalCond selects which thermal inputs are loaded: 0 loads heat
                            ' load and expected rise, 1 loads temperature rise, and any other
                            ' value loads neither. Element j of each per-rack array is used, which
                            ' is 0 after the selection above.
                            editRackThermalCond.SelectedIndex = rackObject(ind).thermalCond
                            If editRackThermalCond.SelectedIndex = 0 Then
                                editRackHeatLoadInput.Text = rackObject(ind).heatload(j)
                                editRackHeatLoadUnit.SelectedIndex = rackObject(ind).heatloadunit(j)
                                editRackExpectRise.Text = rackObject(ind).expectrise(j)
                                editRackExpectRiseUnit.SelectedIndex = rackObject(ind).expectriseunit(j)
                            End If
                            If editRackThermalCond.SelectedIndex = 1 Then
                                editRackTempRiseInput.Text = rackObject(ind).tempRise(j)
                                editRackTempRiseUnit.SelectedIndex = rackObject(ind).tempRiseunit(j)
                            End If
                        Else
                            Label168.Enabled = False
                            editRackNumber.Enabled = False

                            ' Without individual racks, element 0 of each per-rack array stands
                            ' for the whole row. Values are rounded to three places, so 12.34567
                            ' shows as 12.346.
                            editRackAirFlowInput.Text = (Math.Round(rackObject(ind).flowRate(0), 3))
                            editRackAirFlowUnit.SelectedIndex = rackObject(ind).flowRateUnit(0)
                            editRackThermalCond.SelectedIndex = rackObject(ind).thermalCond
                            If editRackThermalCond.SelectedIndex = 0 Then

                                editRackHeatLoadInput.Text = (Math.Round(rackObject(ind).heatload(0), 3))
                                editRackHeatLoadUnit.SelectedIndex = rackObject(ind).heatloadunit(0)
                                editRackExpectRise.Text = (Math.Round(rackObject(ind).expectrise(0), 3))
                                editRackExpectRiseUnit.SelectedIndex = rackObject(ind).expectriseunit(0)

                            End If
                            If editRackThermalCond.SelectedIndex = 1 Then
                                editRackTempRiseInput.Text = (Math.Round(rackObject(ind).tempRise(0), 3))
                                editRackTempRiseUnit.SelectedIndex = rackObject(ind).tempRiseunit(0)
                            End If
                        End If


                        ' Colour, alignment and rack type are loaded for both the individual and
                        ' the row case.
                        editRackColor.BackColor = rackObject(ind).color
                        editRackAlign.SelectedIndex = rackObject(ind).rackAlign
                        editRacktype.SelectedIndex = rackObject(ind).type

                        ' The rack's graphic becomes the selection only after all its fields are
                        ' filled.
                        DesignSurface1.SelectedObject = rackObject(Rack_id).rackGraphicobject
                    End If
                    ' Applies the rack-builder lock while FileOpenFlag is 0. A nonzero
                    ' RackBuilderFlag on rackObject(Rack_id) ticks chkRackBuilder and disables the
                    ' type, height, count and alignment inputs and two group boxes, and a zero
                    ' flag enables them all. Any exception in here is discarded.
                    Try
                        If FileOpenFlag = 0 Then
                            If rackObject(Rack_id).RackBuilderFlag = 0 Then
                                chkRackBuilder.Checked = False
                                editRacktype.Enabled = True
                                GroupBox11.Enabled = True
                                cableUnderRack.Enabled = True
                                GroupBox31.Enabled = True
                                editRackHgh.Enabled = True
                                editracknum.Enabled = True
                                editRackAlign.Enabled = True
                                editRacktype.Enabled = True
                                editRackHgh.Enabled = True
                                editracknum.Enabled = True
                                editRackAlign.Enabled = True

                            Else
                                chkRackBuilder.Checked = True


                                editRacktype.Enabled = False
                                GroupBox11.Enabled = False
                                cableUnderRack.Enabled = False
                                GroupBox31.Enabled = False
                                editRackHgh.Enabled = False
                                editracknum.Enabled = False
                                editRackAlign.Enabled = False
                                editRacktype.Enabled = False
                                editRackHgh.Enabled = False
                                editracknum.Enabled = False
                                editRackAlign.Enabled = False
                            End If
                        End If
                    Catch ex As Exception

                    End Try
                Next

            Case "Supplemental Cooling"

                ' Supplemental coolers are matched by name with no Exit For, so a duplicate name
                ' resolves to the last entry.
                For ind = 0 To SupCool_count - 1
                    If SupCoolobject(ind).name = toName Then
                        SupCool_id = ind

                        Dim x = SupCoolobject(SupCool_id).SupCoolGraphicobject.X
                        Dim y = SupCoolobject(SupCool_id).SupCoolGraphicobject.Y
                        Dim wi = SupCoolobject(SupCool_id).SupCoolGraphicobject.Width
                        Dim hi = SupCoolobject(SupCool_id).SupCoolGraphicobject.Height

                        DesignSurface1.SelectedObject = Nothing
                        Dim rect = New PriroLio.GraphicObjects.RectangleGraphic(x, y, wi, hi)
                        rect.LineWidth = line_width / 5
                        rect.LineColor = Color.Black

                        editSupName.Text = SupCoolobject(ind).name
                        ' The name is copied into both name boxes, so editDummySupName mirrors
                        ' editSupName right after loading.
                        editDummySupName.Text = SupCoolobject(ind).name
                        editSupNum.Text = SupCoolobject(ind).num
                        editSupAlign.SelectedIndex = SupCoolobject(ind).align

                        ' The make index drives the model list: make 0 offers XDV8 and XDV10, make
                        ' 1 offers XDO16 and XDO20, and any other make leaves the list empty and
                        ' disabled.
                        editSupMake.SelectedIndex = SupCoolobject(ind).make

                        If editSupMake.SelectedIndex = 0 Then
                            editSupModel.Enabled = True
                            ' Items.Clear resets the selection, so the stored model index is
                            ' applied only after both items are added. A model index other than 0
                            ' or 1 would throw.
                            editSupModel.Items.Clear()
                            editSupModel.Items.Add("XDV8")
                            editSupModel.Items.Add("XDV10")
                            editSupModel.SelectedIndex = SupCoolobject(ind).model
                        ElseIf editSupMake.SelectedIndex = 1 Then
                            editSupModel.Enabled = True
                            editSupModel.Items.Clear()
                            editSupModel.Items.Add("XDO16")
                            editSupModel.Items.Add("XDO20")
                            editSupModel.SelectedIndex = SupCoolobject(ind).model
                        Else
                            editSupModel.Items.Clear()
                            editSupModel.Enabled = False
                        End If

                        If editSupAlign.SelectedIndex = 0 Then 'Crac units installed on long side, flow direction can be value z/-z
                            editSupFlowDir.Items.Clear()
                            editSupFlowDir.Items.Add("+z")
                            editSupFlowDir.Items.Add("-z")
                            ' flowdir is an index into the two-entry list just built, so 0 selects
                            ' the positive direction and 1 the negative one, whichever axis the
                            ' alignment chose.
                            editSupFlowDir.SelectedIndex = SupCoolobject(ind).flowdir
                        Else    ' for short side align, flow direction can be x/-x
                            editSupFlowDir.Items.Clear()
                            editSupFlowDir.Items.Add("+x")
                            editSupFlowDir.Items.Add("-x")
                            editSupFlowDir.SelectedIndex = SupCoolobject(ind).flowdir
                        End If

                        editSupinds.Checked = SupCoolobject(ind).inds

                        editSupCoolSpec.SelectedIndex = SupCoolobject(ind).coolSpec
                        ' The unit-number list is rebuilt as 1..num before index 0 is selected, so
                        ' num must be at least 1.
                        editSupindNum.Items.Clear()
                        For i = 1 To SupCoolobject(ind).num
                            editSupindNum.Items.Add(i)
                        Next
                        editSupindNum.SelectedIndex = 0
                        If editSupinds.Checked = True Then
                            editSupindNum.Enabled = True
                            Dim j As Integer
                            j = editSupindNum.SelectedIndex


                            ' In the individual branch the flow rate is rounded to five places,
                            ' for example 1.2345678 shows as 1.23457. The other spec values are
                            ' rounded to three places.
                            editSupFlowRate.Text = (Math.Round(SupCoolobject(ind).flowRate(j), 5))
                            editSupFlowRateUnit.SelectedIndex = SupCoolobject(ind).flowRateUnit(j)
                            ' SupCool_id equals ind here, so fan and frequency read the same
                            ' cooler as the surrounding lines.
                            editsupcoolFanNum.SelectedIndex = SupCoolobject(SupCool_id).fan(j)
                            editsupCoolFreq.SelectedIndex = SupCoolobject(SupCool_id).freq(j)
                            editsupcoolOn.Checked = SupCoolobject(ind).status(j)

                            ' The three spec panels overlap, and BringToFront shows the one for
                            ' the spec: 0 cooling capacity, 1 temperature drop, 3 supply
                            ' temperature.
                            If editSupCoolSpec.SelectedIndex = 3 Then
                                editSupSupTempPanel.BringToFront()
                                editSupSupTemp.Text = (Math.Round(SupCoolobject(ind).supTemp(j), 3))
                                editSupSupTempUnit.SelectedIndex = SupCoolobject(ind).supTempUnit(j)
                            End If


                            If editSupCoolSpec.SelectedIndex = 0 Then
                                editSupCoolCapPanel.BringToFront()
                                editSupCoolCap.Text = (Math.Round(SupCoolobject(ind).coolCap(j), 3))
                                editSupCoolCapUnit.SelectedIndex = SupCoolobject(ind).coolCapUnit(j)

                            End If
                            If editSupCoolSpec.SelectedIndex = 1 Then
                                editSupTempDropPanel.BringToFront()
                                editSupTempDrop.Text = (Math.Round(SupCoolobject(ind).tempDrop(j), 3))
                                editSupTempDropUnit.SelectedIndex = SupCoolobject(ind).tempDropUnit(j)
                            End If

                        Else
                            editSupindNum.Enabled = False

                            ' Without individual units, element 0 of every per-unit array
                            ' represents the whole group, and the flow rate is rounded to three
                            ' places.
                            editSupFlowRate.Text = (Math.Round(SupCoolobject(ind).flowRate(0), 3))
                            editSupFlowRateUnit.SelectedIndex = SupCoolobject(ind).flowRateUnit(0)
                            editsupcoolFanNum.SelectedIndex = SupCoolobject(SupCool_id).fan(0)
                            editsupCoolFreq.SelectedIndex = SupCoolobject(SupCool_id).freq(0)
                            editsupcoolOn.Checked = SupCoolobject(ind).status(0)

                            ' The same spec-to-panel choice as in the individual branch. A spec
                            ' index of 2 brings no panel forward and loads no spec value.
                            If editSupCoolSpec.SelectedIndex = 3 Then
                                editSupSupTempPanel.BringToFront()
                                editSupSupTemp.Text = (Math.Round(SupCoolobject(ind).supTemp(0), 3))
                                editSupSupTempUnit.SelectedIndex = SupCoolobject(ind).supTempUnit(0)
                            End If

                            If editSupCoolSpec.SelectedIndex = 0 Then
                                editSupCoolCapPanel.BringToFront()
                                editSupCoolCap.Text = (Math.Round(SupCoolobject(ind).coolCap(0), 3))
                                editSupCoolCapUnit.SelectedIndex = SupCoolobject(ind).coolCapUnit(0)
                            End If

                            If editSupCoolSpec.SelectedIndex = 1 Then
                                editSupTempDropPanel.BringToFront()
                                editSupTempDrop.Text = (Math.Round(SupCoolobject(ind).tempDrop(0), 3))
                                editSupTempDropUnit.SelectedIndex = SupCoolobject(ind).tempDropUnit(0)
                            End If

                        End If

                        editSupColor.BackColor = SupCoolobject(ind).color

                        ' A second test on the make selects the geometry panel: make 0 uses the
                        ' XDV start point, make 1 the XDO start point, and any other make the
                        ' diffuser's start point and box size.
                        If editSupMake.SelectedIndex = 0 Then
                            editSupXDVPanel.BringToFront()
                            editXDVRackNum.Items.Clear()
                            ' The XDV rack picker is refilled with the names of racks whose flag
                            ' is True, in array order.
                            For i = 0 To rack_count - 1
                                If rackObject(i).flag = True Then
                                    editXDVRackNum.Items.Add(rackObject(i).name)
                                End If
                            Next

                            editXDVStacked.Checked = SupCoolobject(ind).XDV.stacked
                            editXDVStartX.Text = (Math.Round(SupCoolobject(ind).XDV.sx, 4))
                            editXDVStartZ.Text = (Math.Round(SupCoolobject(ind).XDV.sz, 4))
                            ' The Y start is shown unrounded, while the X and Z starts are rounded
                            ' to four places.
                            editXDVStartY.Text = (SupCoolobject(ind).XDV.sy)

                            editXDVStartXunit.SelectedIndex = SupCoolobject(ind).XDV.sxunit
                            editXDVStartZunit.SelectedIndex = SupCoolobject(ind).XDV.szunit
                            editXDVStartYunit.SelectedIndex = SupCoolobject(ind).XDV.syunit

                            ' Fan count and frequency are both editable for make 0. Make 1 allows
                            ' frequency only, and the diffuser case allows neither.
                            editsupcoolFanNum.Enabled = True
                            editsupCoolFreq.Enabled = True
                        ElseIf editSupMake.SelectedIndex = 1 Then

                            editSupXDOPanel.BringToFront()

                            editXDOStartX.Text = (Math.Round(SupCoolobject(ind).XDO.sx, 4))
                            editXDOStartZ.Text = (Math.Round(SupCoolobject(ind).XDO.sz, 4))
                            editXDOStartY.Text = (SupCoolobject(ind).XDO.sy)

                            editXDOStartXunit.SelectedIndex = SupCoolobject(ind).XDO.sxunit
                            editXDOStartZunit.SelectedIndex = SupCoolobject(ind).XDO.szunit
                            editXDOStartYunit.SelectedIndex = SupCoolobject(ind).XDO.syunit

                            editsupcoolFanNum.Enabled = False
                            editsupCoolFreq.Enabled = True
                        Else
                            editSupDiffPanel.BringToFront()

                            editDiffStartX.Text = (Math.Round(SupCoolobject(ind).Diff.sx, 4))
                            editDiffStartZ.Text = (Math.Round(SupCoolobject(ind).Diff.sz, 4))
                            editDiffStartY.Text = (SupCoolobject(ind).Diff.sy)

                            editDiffStartXunit.SelectedIndex = SupCoolobject(ind).Diff.sxunit
                            editDiffStartZunit.SelectedIndex = SupCoolobject(ind).Diff.szunit
                            editDiffStartYunit.SelectedIndex = SupCoolobject(ind).Diff.syunit

                            editDiffLen.Text = SupCoolobject(ind).Diff.len
                            editDiffWid.Text = SupCoolobject(ind).Diff.wid
                            editDiffHgh.Text = SupCoolobject(ind).Diff.hgh

                            editDiffLenunit.SelectedIndex = SupCoolobject(ind).Diff.lenunit
                            editDiffWidunit.SelectedIndex = SupCoolobject(ind).Diff.widunit
                            editDiffHghunit.SelectedIndex = SupCoolobject(ind).Diff.hghunit


                            editsupcoolFanNum.Enabled = False
                            editsupCoolFreq.Enabled = False
                        End If
                        ' Thermostat value and unit are loaded for every make, after the
                        ' make-specific panel.
                        editSupThermoStat.Text = SupCoolobject(ind).thermoStat
                        editSupThermoStatUnit.SelectedIndex = SupCoolobject(ind).thermoStatUnit
                        ' Writes the matched name back as the selected sub-object, which is the
                        ' item that is already selected.
                        editsubobjInput.SelectedItem = SupCoolobject(ind).name
                        DesignSurface1.SelectedObject = SupCoolobject(SupCool_id).SupCoolGraphicobject
                    End If
                Next

            Case "BAFFLE"
                ' Baffles live in arlBaffleObject and are counted from it. Exit For stops at the
                ' first match, so a duplicate name resolves to the earliest baffle.
                For ind = 0 To arlBaffleObject.Count - 1
                    If arlBaffleObject(ind).name = toName Then
                        DesignSurface1.SelectedObject = Nothing
                        Baffle_id = ind
                        editbaffleName.Text = arlBaffleObject(ind).name
                        editbaffleLocation.SelectedIndex = arlBaffleObject(ind).loc
                        editbafflePlane.SelectedIndex = arlBaffleObject(ind).plane
                        editbafflestartXUnit.SelectedIndex = arlBaffleObject(ind).SxUnit
                        editbaffleEndXUnit.SelectedIndex = arlBaffleObject(ind).ExUnit
                        editbafflestartYUnit.SelectedIndex = arlBaffleObject(ind).SyUnit
                        editbaffleEndYUnit.SelectedIndex = arlBaffleObject(ind).EyUnit
                        editbafflestartZUnit.SelectedIndex = arlBaffleObject(ind).SzUnit
                        editbaffleEndZUnit.SelectedIndex = arlBaffleObject(ind).EzUnit
                        editbafflestartX.Text = arlBaffleObject(ind).Sx
                        editbaffleEndX.Text = arlBaffleObject(ind).Ex
                        editbafflestartY.Text = arlBaffleObject(ind).Sy
                        editbaffleEndY.Text = arlBaffleObject(ind).Ey
                        editbafflestartZ.Text = arlBaffleObject(ind).Sz
                        editbaffleEndZ.Text = arlBaffleObject(ind).Ez
                        editbaffleAllowFlowInput.Checked = arlBaffleObject(ind).allowFlow
                        editBafflePerOpenAreaInput.Text = arlBaffleObject(ind).percentOpenArea
                        editBafflePerOpenAreaUnit.SelectedIndex = arlBaffleObject(ind).POAUnit
                        editBaffleFill.Checked = arlBaffleObject(ind).Fill
                        editBaffleColor.BackColor = arlBaffleObject(ind).color
                        editBaffleVisible.Checked = arlBaffleObject(ind).Visible

                        ' For each location 0 or 1, plane 0 pins the end Z to the start Z and
                        ' plane 1 pins the end X to the start X, so the baffle shows zero
                        ' thickness on that axis. For example, Sz = 4 gives End Z 4 in the start
                        ' unit.
                        If arlBaffleObject(ind).loc = 0 And arlBaffleObject(ind).plane = 0 Then
                            editbaffleEndZ.Text = arlBaffleObject(ind).Sz
                            editbaffleEndZUnit.SelectedIndex = editbafflestartZUnit.SelectedIndex
                        End If

                        If arlBaffleObject(ind).loc = 0 And arlBaffleObject(ind).plane = 1 Then
                            ' CDbl parses the text just written. Text that is not a number throws
                            ' InvalidCastException, which leaves this handler with the fields half
                            ' loaded.
                            editbaffleEndX.Text = CDbl(editbafflestartX.Text)
                            editbaffleEndXUnit.SelectedIndex = editbafflestartXUnit.SelectedIndex
                        End If

                        If arlBaffleObject(ind).loc = 1 And arlBaffleObject(ind).plane = 0 Then
                            editbaffleEndZ.Text = CDbl(editbafflestartZ.Text)
                            editbaffleEndZUnit.SelectedIndex = editbafflestartZUnit.SelectedIndex
                        End If

                        If arlBaffleObject(ind).loc = 1 And arlBaffleObject(ind).plane = 1 Then
                            editbaffleEndX.Text = CDbl(editbafflestartX.Text)
                            editbaffleEndXUnit.SelectedIndex = editbafflestartXUnit.SelectedIndex
                        End If

                        ' The baffle's rectangle is selected before the coordinates are rounded,
                        ' so the selection does not wait on the parsing below.
                        DesignSurface1.SelectedObject = arlBaffleObject(ind).bafflerecObject

                        ' Each coordinate is parsed back from its text box and rounded to four
                        ' places, so a stored 7.123456 shows as 7.1235. A field holding
                        ' non-numeric text throws here.
                        editbafflestartX.Text = Math.Round(CDbl(editbafflestartX.Text), 4)
                        editbafflestartY.Text = Math.Round(CDbl(editbafflestartY.Text), 4)
                        editbafflestartZ.Text = Math.Round(CDbl(editbafflestartZ.Text), 4)
                        editbaffleEndX.Text = Math.Round(CDbl(editbaffleEndX.Text), 4)
                        editbaffleEndY.Text = Math.Round(CDbl(editbaffleEndY.Text), 4)
                        editbaffleEndZ.Text = Math.Round(CDbl(editbaffleEndZ.Text), 4)


                        Exit For
                    End If
                Next

            Case "BLOCK"

                ' Only a kept block: a deleted one keeps its slot with an empty name, which an
                ' empty selection (the deleted name just removed from the list) would match.
                For ind = 0 To block_count - 1
                    If blockObject(ind).flag AndAlso blockObject(ind).name = toName Then
                        DesignSurface1.SelectedObject = Nothing
                        Block_id = ind

                        ' Both the stored location and the newer location index are loaded into
                        ' their own pickers.
                        editBlockLocation.SelectedIndex = blockObject(ind).loc

                        editblocklocnew.SelectedIndex = blockObject(ind).new_loc
                        ' Prev_loc is set to the location index as just loaded, so it matches the
                        ' current picker value.
                        blockObject(ind).Prev_loc = editblocklocnew.SelectedIndex

                        ' Maps the location index to the second location list. Indices 0, 1 and 7
                        ' map to themselves, 2 maps to 6, and 3 to 6 shift down by one, so 4
                        ' selects 3. An index outside 0..7 leaves editblocklocnew2 unchanged.
                        Select Case editblocklocnew.SelectedIndex
                            Case 0
                                editblocklocnew2.SelectedIndex = 0
                            Case 1
                                editblocklocnew2.SelectedIndex = 1
                            Case 2
                                editblocklocnew2.SelectedIndex = 6
                            Case 3
                                editblocklocnew2.SelectedIndex = 2
                            Case 4
                                editblocklocnew2.SelectedIndex = 3
                            Case 5
                                editblocklocnew2.SelectedIndex = 4
                            Case 6
                                editblocklocnew2.SelectedIndex = 5
                            Case 7
                                editblocklocnew2.SelectedIndex = 7
                        End Select


                        editBlockName.Text = blockObject(ind).name

                        ' A cuboid shows only the cuboid panel, with units loaded first and values
                        ' after. Length, width, height and Y are rounded to four places, while X
                        ' and Z are shown as stored.
                        If blockObject(ind).type = [CType].cub Then ' cuboid configuration data
                            editblockCubPanel.Visible = True
                            editBlockCylPanel.Visible = False
                            polyPanel.Visible = False
                            editblockLenUnit.SelectedIndex = blockObject(ind).cub.lUnit
                            editblockWidUnit.SelectedIndex = blockObject(ind).cub.wUnit
                            editblockHghUnit.SelectedIndex = blockObject(ind).cub.hUnit
                            editblockXDistUnit.SelectedIndex = blockObject(ind).cub.xUnit
                            editBlockYDistUnit.SelectedIndex = blockObject(ind).cub.yunit
                            editblockZDistUnit.SelectedIndex = blockObject(ind).cub.zUnit

                            editblockLenInput.Text = Math.Round(blockObject(ind).cub.length, 4)
                            editblockWidInput.Text = Math.Round(blockObject(ind).cub.width, 4)
                            editblockHghInput.Text = Math.Round(blockObject(ind).cub.height, 4)
                            editblockXDistInput.Text = blockObject(ind).cub.Xdist
                            editBlockYDistInput.Text = Math.Round(blockObject(ind).cub.Ydist, 4)
                            ' For location 1 the second Y field shows the plenum height plus the
                            ' block's Y, both converted with the feet helpers and shown in the Y
                            ' unit. For example, plenum 2 and Y 3 give 5 before returnUsingUnit
                            ' converts it.
                            If blockObject(ind).loc = 1 Then
                                Dim roomheightFeet As Double
                                Dim blockyFeet As Double

                                roomheightFeet = returnToFeet(objRoom.PlenumHeight, objRoom.RoomPUnit)
                                blockyFeet = returntofeetindex((blockObject(ind).cub.Ydist), blockObject(ind).cub.yunit)

                                blockyFeet = roomheightFeet + blockyFeet

                                editBlockYDistInputNew.Text = returnUsingUnit(blockyFeet, editBlockYDistUnit.SelectedIndex)



                            ElseIf blockObject(ind).loc = 2 Then
                                ' For location 2 the second Y field shows zero, converted into the
                                ' selected Y unit.
                                editBlockYDistInputNew.Text = returnUsingUnit(0, editBlockYDistUnit.SelectedIndex)
                            Else
                                ' For any other location the second Y field repeats the rounded Y
                                ' value parsed back from its text box.
                                editBlockYDistInputNew.Text = CDbl(editBlockYDistInput.Text)
                            End If

                            ' Heat generation and flow rate are editable and loaded only for
                            ' location 3. Any other location disables them and shows 0.
                            If blockObject(ind).loc = 3 Then
                                editblockheatgenInput.Enabled = True
                                editBlockHeatGenUnit.Enabled = True
                                editblockflowRate.Enabled = True
                                editblockflowRateUnit.Enabled = True

                                editBlockHeatGenUnit.SelectedIndex = blockObject(ind).heatUnit
                                editblockheatgenInput.Text = blockObject(ind).heat

                                editblockflowRateUnit.SelectedIndex = blockObject(ind).flowUnit
                                editblockflowRate.Text = blockObject(ind).flow
                            Else
                                editblockheatgenInput.Enabled = False
                                editBlockHeatGenUnit.Enabled = False
                                editblockflowRate.Enabled = False
                                editblockflowRateUnit.Enabled = False
                                editblockflowRate.Text = 0
                                editblockheatgenInput.Text = 0
                            End If

                            editblockZDistInput.Text = blockObject(ind).cub.Zdist
                            ' Block-type index 0 stands for cuboid here, 1 for the vertical
                            ' cylinder and 2 for the general block.
                            editBlockType.SelectedIndex = 0


                        ElseIf blockObject(ind).type = [CType].cyl Then 'Cylinder configuration data

                            editblockCubPanel.Visible = False
                            editBlockCylPanel.Visible = True
                            polyPanel.Visible = False
                            ' A vertical cylinder fills the shared radius, height and centre
                            ' fields. Radius, height and Y centre are rounded to four places, and
                            ' X and Z centres are shown as stored.
                            If blockObject(ind).cyl.vert = True Then    ' vertical cylinder
                                editVertCyl.Checked = True ' this will trigger vert check box ChekckVert_checkchanged event
                                editBlockRadUnit.SelectedIndex = blockObject(ind).cyl.rUnit
                                editblockHghUnit.SelectedIndex = blockObject(ind).cyl.hUnit
                                editBlockXcentUnit.SelectedIndex = blockObject(ind).cyl.xUnit
                                editBlockYcentUnit.SelectedIndex = blockObject(ind).cyl.yUnit
                                editBlockZcentUnit.SelectedIndex = blockObject(ind).cyl.zunit

                                editBlockRad.Text = (Math.Round(blockObject(ind).cyl.Rad, 4))
                                ' The second radius box shows twice the rounded radius, so a
                                ' radius of 0.75 shows 1.5.
                                editBlockRadNew.Text = 2 * CDbl(editBlockRad.Text)
                                editBlockHgh.Text = (Math.Round(blockObject(ind).cyl.height, 4))

                                editBlockXcent.Text = blockObject(ind).cyl.Xcent
                                editBlockYcent.Text = (Math.Round(blockObject(ind).cyl.Ycent, 4))
                                editBlockZcent.Text = blockObject(ind).cyl.zcent
                                editBlockType.SelectedIndex = 1
                                ' The Y-centre offset uses the same location rule as the cuboid:
                                ' plenum plus Y for location 1, zero for location 2, and a copy of
                                ' Y otherwise.
                                If blockObject(ind).loc = 1 Then
                                    Dim roomheightFeet As Double
                                    Dim blockyFeet As Double

                                    roomheightFeet = returnToFeet(objRoom.PlenumHeight, objRoom.RoomPUnit)
                                    blockyFeet = returntofeetindex(blockObject(ind).cyl.Ycent, blockObject(ind).cyl.yUnit)
                                    blockyFeet = roomheightFeet + blockyFeet
                                    editBlockYcentNew.Text = returnUsingUnit(blockyFeet, editBlockYcentUnit.SelectedIndex)
                                ElseIf blockObject(ind).loc = 2 Then
                                    editBlockYcentNew.Text = returnUsingUnit(0, editBlockYcentUnit.SelectedIndex)
                                Else
                                    editBlockYcentNew.Text = CDbl(editBlockYcent.Text)

                                End If


                                ' In the cylinder branch the heat and flow inputs depend on
                                ' new_loc being 3, not on loc.
                                If blockObject(ind).new_loc = 3 Then
                                    editBlockHeatGenUnit.SelectedIndex = blockObject(ind).heatUnit

                                    editblockheatgenInput.Text = blockObject(ind).heat

                                    editblockflowRateUnit.SelectedIndex = blockObject(ind).flowUnit
                                    editblockflowRate.Text = blockObject(ind).flow

                                    editblockflowRate.Enabled = True
                                    editblockheatgenInput.Enabled = True
                                    editblockflowRateUnit.Enabled = True
                                    editBlockHeatGenUnit.Enabled = True


                                Else
                                    ' Outside location 3 the units reset to pwUnit and frUnit,
                                    ' both values show 0, and all four controls are disabled.
                                    editBlockHeatGenUnit.SelectedIndex = pwUnit
                                    editblockheatgenInput.Text = 0
                                    editblockflowRateUnit.SelectedIndex = frUnit
                                    editblockflowRate.Text = 0


                                    editblockflowRate.Enabled = False
                                    editblockheatgenInput.Enabled = False
                                    editblockflowRateUnit.Enabled = False
                                    editBlockHeatGenUnit.Enabled = False

                                End If

                            Else ' horizontal cylinder

                                editHorzCyl.Checked = True ' this will trigger horz check box checkchanged event
                                ' A horizontal cylinder fills the panel for its plane, either xy
                                ' or yz. Any other plane value fills neither panel.
                                If blockObject(ind).cyl.plane = PLANEd.xy Then

                                    editcylxyplanerunit.SelectedIndex = blockObject(ind).cyl.rUnit
                                    editcylxyplanehunit.SelectedIndex = blockObject(ind).cyl.hUnit
                                    editcylxyplanexunit.SelectedIndex = blockObject(ind).cyl.xUnit
                                    editcylxyplaneyunit.SelectedIndex = blockObject(ind).cyl.yUnit
                                    editcylxyplanezunit.SelectedIndex = blockObject(ind).cyl.zunit

                                    editcylxyplanerinput.Text = (Math.Round(blockObject(ind).cyl.Rad, 4))
                                    editcylxyplanerinputNew.Text = 2 * CDbl(editcylxyplanerinput.Text)
                                    editcylxyplanehinput.Text = (Math.Round(blockObject(ind).cyl.height, 4))
                                    editcylxyplanexinput.Text = (Math.Round(blockObject(ind).cyl.Xcent, 4))
                                    editcylxyplaneyinput.Text = (Math.Round(blockObject(ind).cyl.Ycent, 4))
                                    editcylxyplanezinput.Text = (Math.Round(blockObject(ind).cyl.zcent, 4))

                                    If blockObject(ind).loc = 1 Then

                                        Dim roomheightFeet As Double
                                        Dim blockyFeet As Double

                                        roomheightFeet = returnToFeet(objRoom.PlenumHeight, objRoom.RoomPUnit)
                                        blockyFeet = returntofeetindex(blockObject(ind).cyl.Ycent, blockObject(ind).cyl.yUnit)
                                        ' For location 1 the radius is also subtracted, so plenum
                                        ' 2, Y centre 3 and radius 0.5 give 4.5. Block_id equals
                                        ' ind here.
                                        blockyFeet = roomheightFeet + blockyFeet - returntofeetindex(blockObject(Block_id).cyl.Rad, blockObject(Block_id).cyl.rUnit)
                                        editcylxyplaneyinputNew.Text = returnUsingUnit(blockyFeet, editcylxyplaneyunit.SelectedIndex)

                                    ElseIf blockObject(ind).loc = 2 Then
                                        editcylxyplaneyinputNew.Text = returnUsingUnit(0, editcylxyplaneyunit.SelectedIndex)
                                    Else
                                        editcylxyplaneyinputNew.Text = CDbl(editcylxyplaneyinput.Text)
                                    End If
                                End If

                                If blockObject(ind).cyl.plane = PLANEd.yz Then
                                    editcylyzplanerunit.SelectedIndex = blockObject(ind).cyl.rUnit
                                    editcylyzplanehunit.SelectedIndex = blockObject(ind).cyl.hUnit
                                    editcylyzplanexunit.SelectedIndex = blockObject(ind).cyl.xUnit
                                    editcylyzplaneyunit.SelectedIndex = blockObject(ind).cyl.yUnit
                                    editcylyzplanezunit.SelectedIndex = blockObject(ind).cyl.zunit

                                    editcylyzplanerinput.Text = (Math.Round(blockObject(ind).cyl.Rad, 4))
                                    ' The yz panel repeats the xy logic with its own controls: the
                                    ' second radius box shows the diameter, and values are rounded
                                    ' to four places.
                                    editcylyzplanerinputNew.Text = 2 * CDbl(editcylyzplanerinput.Text)
                                    editcylyzplanehinput.Text = (Math.Round(blockObject(ind).cyl.height, 4))
                                    editcylyzplanexinput.Text = (Math.Round(blockObject(ind).cyl.Xcent, 4))
                                    editcylyzplaneyinput.Text = (Math.Round(blockObject(ind).cyl.Ycent, 4))
                                    editcylyzplanezinput.Text = (Math.Round(blockObject(ind).cyl.zcent, 4))

                                    If blockObject(ind).loc = 1 Then

                                        Dim roomheightFeet As Double
                                        Dim blockyFeet As Double

                                        roomheightFeet = returnToFeet(objRoom.PlenumHeight, objRoom.RoomPUnit)
                                        blockyFeet = returntofeetindex(blockObject(ind).cyl.Ycent, blockObject(ind).cyl.yUnit)
                                        ' Same offset as the xy plane: plenum height plus Y centre
                                        ' minus radius, converted into the yz panel's Y unit.
                                        blockyFeet = roomheightFeet + blockyFeet - returntofeetindex(blockObject(Block_id).cyl.Rad, blockObject(Block_id).cyl.rUnit)
                                        editcylyzplaneyinputNew.Text = returnUsingUnit(blockyFeet, editcylyzplaneyunit.SelectedIndex)

                                    ElseIf blockObject(ind).loc = 2 Then
                                        editcylyzplaneyinputNew.Text = returnUsingUnit(0, editcylyzplaneyunit.SelectedIndex)

                                    Else
                                        editcylyzplaneyinputNew.Text = CDbl(editcylyzplaneyinput.Text)
                                    End If


                                End If


                            End If
                        ElseIf blockObject(ind).type = [CType].poly Then ' configuration data for General Block
                            editblockCubPanel.Visible = False
                            editBlockCylPanel.Visible = False
                            polyPanel.Visible = True

                            ' A general block of poly type 0 uses the regular-polygon panel: its
                            ' height, side length, start point and number of sides.
                            If blockObject(ind).poly.type = 0 Then
                                regularPoly.Checked = True
                                editBlockRegPanel.Visible = True
                                editblockirregPanel.Visible = False
                                editBlockHghregUnit.SelectedIndex = blockObject(ind).poly.reg.hUnit
                                editblockreglenunit.SelectedIndex = blockObject(ind).poly.reg.lUnit
                                editBlockSXUnit.SelectedIndex = blockObject(ind).poly.reg.sXUnit
                                editBlockSYUnit.SelectedIndex = blockObject(ind).poly.reg.sYUnit
                                editBlockSZUnit.SelectedIndex = blockObject(ind).poly.reg.sZUnit
                                editblockReghgh.Text = Math.Round(blockObject(ind).poly.reg.height, 4)
                                editblockreglen.Text = Math.Round(blockObject(ind).poly.reg.length, 4)
                                editblockstartX.Text = blockObject(ind).poly.reg.startX
                                editBlockstartY.Text = Math.Round(blockObject(ind).poly.reg.StartY, 4)
                                editBlockstartZ.Text = blockObject(ind).poly.reg.startz
                                editBlocknumSides.Text = blockObject(ind).poly.reg.num
                                ' The second start-Y field follows the same location rule as the
                                ' cuboid's Y.
                                If blockObject(ind).loc = 1 Then
                                    Dim roomheightFeet As Double
                                    Dim blockyFeet As Double

                                    roomheightFeet = returnToFeet(objRoom.PlenumHeight, objRoom.RoomPUnit)
                                    blockyFeet = returntofeetindex(blockObject(ind).poly.reg.StartY, blockObject(ind).poly.reg.sYUnit)
                                    blockyFeet = roomheightFeet + blockyFeet
                                    editBlockstartYNew.Text = returnUsingUnit(blockyFeet, editBlockSYUnit.SelectedIndex)

                                ElseIf blockObject(ind).loc = 2 Then
                                    editBlockstartYNew.Text = returnUsingUnit(0, editBlockSYUnit.SelectedIndex)
                                Else
                                    editBlockstartYNew.Text = CDbl(editBlockstartY.Text)

                                End If

                            End If


                            ' Poly type 1 uses the irregular panel. Block_id equals ind here, so
                            ' both names refer to the same block.
                            If blockObject(Block_id).poly.type = 1 Then
                                irregularPoly.Checked = True
                                editblockirregPanel.Visible = True
                                editBlockRegPanel.Visible = False
                                editBlockIrregHghUnit.SelectedIndex = blockObject(Block_id).poly.irreg.hunit
                                editBlockIrregHgh.Text = Math.Round(blockObject(Block_id).poly.irreg.height, 4)

                                ' The vertex list is rebuilt as Vertex-1..Vertex-n. Clearing
                                ' resets the selection to -1, so the check below selects the first
                                ' vertex, and it needs num of at least 1.
                                irregList.Items.Clear()

                                For i = 0 To blockObject(ind).poly.irreg.num - 1
                                    irregList.Items.Add("Vertex-" & (i + 1).ToString)
                                Next

                                If irregList.SelectedIndex < 0 Then
                                    irregList.SelectedIndex = 0
                                End If

                                ' j indexes the zero-based vertex array, so the list entry
                                ' Vertex-1 reads vert(0).
                                Dim j = irregList.SelectedIndex


                                editBlockIrregXUnit.SelectedIndex = blockObject(ind).poly.irreg.vert(j).xunit
                                editBlockIrregYUnit.SelectedIndex = blockObject(ind).poly.irreg.vert(j).yunit
                                editBlockIrregZUnit.SelectedIndex = blockObject(ind).poly.irreg.vert(j).zunit

                                editBlockIrregX.Text = Math.Round(blockObject(ind).poly.irreg.vert(j).x, 4)
                                editBlockIrregY.Text = Math.Round(blockObject(ind).poly.irreg.vert(j).y, 4)
                                editBlockIrregZ.Text = Math.Round(blockObject(ind).poly.irreg.vert(j).z, 4)

                                ' The second Y field for the selected vertex applies the same
                                ' location rule as the other shapes, using that vertex's Y and
                                ' unit.
                                If blockObject(ind).loc = 1 Then
                                    Dim roomheightFeet As Double
                                    Dim blockyFeet As Double

                                    roomheightFeet = returnToFeet(objRoom.PlenumHeight, objRoom.RoomPUnit)
                                    blockyFeet = returntofeetindex(blockObject(ind).poly.irreg.vert(j).y, blockObject(ind).poly.irreg.vert(j).yunit)

                                    blockyFeet = roomheightFeet + blockyFeet
                                    editBlockIrregYNew.Text = returnUsingUnit(blockyFeet, editBlockIrregYUnit.SelectedIndex)
                                ElseIf blockObject(ind).loc = 2 Then
                                    editBlockIrregYNew.Text = returnUsingUnit(0, editBlockIrregYUnit.SelectedIndex)
                                Else
                                    editBlockIrregYNew.Text = CDbl(editBlockIrregY.Text)

                                End If

                            End If
                            editBlockType.SelectedIndex = 2
                        End If

                        ' Heat value and unit are loaded again for every shape after the
                        ' type-specific branches. This replaces the 0 written for cuboids outside
                        ' location 3.
                        editblockheatgenInput.Text = blockObject(ind).heat
                        editBlockHeatGenUnit.SelectedIndex = blockObject(ind).heatUnit
                        editBlockColor.BackColor = blockObject(ind).color
                        editBlockVisible.Checked = blockObject(ind).visible
                        editBlockFill.Checked = blockObject(ind).fill

                        ' The block's graphic must be selected before the marker is drawn, because
                        ' the marker's position is read from SelectedObject.pts.
                        DesignSurface1.SelectedObject = blockObject(ind).blockgraphicobject

                        If blockObject(ind).type = [CType].poly Then
                            If blockObject(ind).poly.type = 1 Then

                                ' Any earlier marker is removed, so only one vertex marker is on
                                ' the surface at a time.
                                If Not dummyblock Is Nothing Then
                                    DesignSurface1.DeleteObject(dummyblock)
                                    dummyblock = Nothing
                                End If

                                ' A circle from drawCircle is placed at the selected vertex's X
                                ' and Y in the block graphic's point list, then added to the
                                ' drawing objects. Invalidate makes the surface repaint so the
                                ' marker shows.
                                dummyblock = drawCircle(DesignSurface1.SelectedObject.pts(irregList.SelectedIndex).X, DesignSurface1.SelectedObject.pts(irregList.SelectedIndex).Y)
                                DesignSurface1.drawingObjects.Add(dummyblock)
                                DesignSurface1.Invalidate()

                            End If
                        End If

                        ' Exit For keeps the first kept block with this name, so later blocks with
                        ' the same name are never loaded.
                        Exit For
                    End If
                Next


            Case "CRAC"
                ' CRAC units are scanned in order, and Exit For makes the earliest unit with the
                ' name the one loaded.
                For ind = 0 To crack_count - 1
                    If crackObject(ind).name = toName Then
                        Crac_id = ind

                        ' Data loading code
                        editCrackName.Text = crackObject(ind).name
                        editCrackXUnit.SelectedIndex = crackObject(ind).Xunit
                        editCrackYUnit.SelectedIndex = crackObject(ind).Yunit
                        editCracklenUnit.SelectedIndex = crackObject(ind).lenUnit
                        editCrackWidUnit.SelectedIndex = crackObject(ind).widUnit
                        editCrackHghUnit.SelectedIndex = crackObject(ind).hghUnit


                        ' Position X and Y are rounded to four places and shown in their stored
                        ' units.
                        editCrackXInput.Text = Math.Round(crackObject(ind).XPos, 4)
                        editCrackYInput.Text = Math.Round(crackObject(ind).YPos, 4)




                        editCrackLenInput.Text = Math.Round(crackObject(ind).Len / convertGraphLength, 4)
                        editCrackWidInput.Text = Math.Round(crackObject(ind).Wid / convertGraphLength, 4)
                        ' Length and width are stored in graphic scale. Dividing by
                        ' convertGraphLength gives a length that returnUsingUnit converts into the
                        ' selected unit, rounded to four places. For example, Len 120 with
                        ' convertGraphLength 10 gives 12 before conversion.
                        editCrackLenInput.Text = Math.Round(returnUsingUnit((crackObject(ind).Len / convertGraphLength), editCracklenUnit.SelectedIndex), 4)
                        editCrackWidInput.Text = Math.Round(returnUsingUnit((crackObject(ind).Wid / convertGraphLength), editCrackWidUnit.SelectedIndex), 4)


                        editCracklenUnit.SelectedIndex = crackObject(ind).lenUnit
                        editCrackWidUnit.SelectedIndex = crackObject(ind).widUnit
                        editCrackHghUnit.SelectedIndex = crackObject(ind).hghUnit
                        ' Height is shown as stored, rounded to four places, with no graphic-scale
                        ' division.
                        editCrackHghInput.Text = Math.Round(crackObject(ind).Hgh, 4)

                        ' The selection is cleared here and set to the CRAC's graphic once its
                        ' remaining fields are filled.
                        DesignSurface1.SelectedObject = Nothing

                        editCrackStatus.SelectedIndex = crackObject(ind).CrackStatus

                        editVaneCheck.Checked = crackObject(ind).turningVane

                        ' A turning vane shows the curve-flow picker and enables the vane height
                        ' inputs. Without a vane they are hidden or disabled.
                        If editVaneCheck.Checked = True Then
                            editvanecurveflowlabel.Visible = True
                            editVaneCurveFlow.Visible = True
                            txtVaneHgh.Enabled = True
                            cmbVaneHghUnit.Enabled = True

                            ' The offered directions depend on the footprint, with both sides
                            ' converted to a common unit. A longer length offers +z and -z, a
                            ' wider width offers +x and -x, and equal sides offer all four.
                            If returntofeetindex(editCrackLenInput.Text, editCracklenUnit.SelectedIndex) > returntofeetindex(editCrackWidInput.Text, editCrackWidUnit.SelectedIndex) Then
                                editVaneCurveFlow.Items.Clear()
                                editVaneCurveFlow.Items.Add("+z")
                                editVaneCurveFlow.Items.Add("-z")
                            End If
                            If returntofeetindex(editCrackLenInput.Text, editCracklenUnit.SelectedIndex) < returntofeetindex(editCrackWidInput.Text, editCrackWidUnit.SelectedIndex) Then
                                editVaneCurveFlow.Items.Clear()
                                editVaneCurveFlow.Items.Add("+x")
                                editVaneCurveFlow.Items.Add("-x")
                            End If
                            If returntofeetindex(editCrackLenInput.Text, editCracklenUnit.SelectedIndex) = returntofeetindex(editCrackWidInput.Text, editCrackWidUnit.SelectedIndex) Then
                                editVaneCurveFlow.Items.Clear()
                                editVaneCurveFlow.Items.Add("+x")
                                editVaneCurveFlow.Items.Add("-x")
                                editVaneCurveFlow.Items.Add("+z")
                                editVaneCurveFlow.Items.Add("-z")
                            End If

                            ' The stored direction is chosen by its text, so it has to match one
                            ' of the entries just listed.
                            editVaneCurveFlow.SelectedItem = crackObject(ind).FlowDirection

                        Else
                            editvanecurveflowlabel.Visible = False
                            editVaneCurveFlow.Visible = False
                            txtVaneHgh.Enabled = False
                            cmbVaneHghUnit.Enabled = False
                        End If

                        editCrackairflowInput.Text = crackObject(ind).airFlow
                        editCrackairflowUnit.SelectedIndex = crackObject(ind).airFlowUnit

                        editCrackCCspec.SelectedIndex = crackObject(ind).ccSpec

                        ' The spec index chooses the panel made visible: 0 heat rejection, 1
                        ' temperature drop, 2 the performance panel with no values loaded, and 3
                        ' supply temperature. Other values show nothing.
                        Select Case editCrackCCspec.SelectedIndex
                            Case 0
                                editCrackHeatRejecPanel.Visible = True
                                editCrackHeatRejecInput.Text = Math.Round(crackObject(ind).heatRejec, 3)
                                editCrackHeatRejecUnit.SelectedIndex = crackObject(ind).heatRejecUnit

                            Case 1
                                editCrackTempDropPanel.Visible = True
                                editCrackTempDropInput.Text = Math.Round(crackObject(ind).tempDrop, 3)
                                editCrackTempDropUnit.SelectedIndex = crackObject(ind).tempDropUnit

                            Case 2
                                editCracPerform.Visible = True

                            Case 3
                                editCrackSupTempPanel.Visible = True
                                editCrackSupTempInput.Text = Math.Round(crackObject(ind).supTemp, 3)
                                editCrackSupTempUnit.SelectedIndex = crackObject(ind).supTempUnit

                        End Select

                        editCrackColor.BackColor = crackObject(ind).color
                        editCrackFill.Checked = crackObject(ind).Fill
                        editCrackVisible.Checked = crackObject(ind).Visible

                        DesignSurface1.SelectedObject = crackObject(ind).crackGraphicObject

                        ' Ductflag 1 disables the geometry inputs. Otherwise a library type of
                        ' exactly "User Defined" enables them, and any other library type calls
                        ' enableInputsforCRAC(False).
                        If crackObject(Crac_id).Ductflag = 1 Then
                            DesableCracGeoForDuct()
                        Else
                            If crackObject(Crac_id).cracLibType = "User Defined" Then
                                EnableCracGeoForDuct()
                            Else
                                enableInputsforCRAC(False)
                            End If
                        End If

                        Exit For
                    End If

                Next


        End Select

        ' Runs after every category, not only racks. The rack-type picker is enabled or disabled
        ' from the rack at Rack_id, whichever index that field holds at this point.
        If rackObject(Rack_id).RackBuilderFlag = 1 Then
            editRacktype.Enabled = False
        Else
            editRacktype.Enabled = True
        End If


    End Sub

End Class
