' Copies a selected rack row or tile row N times by a fixed offset on the design surface, storing
' each copy in the next free slot of rackObject or tileobject. Each pass looks up the source by
' name, adds dx and dz to the source position, and snaps the result to the grid. It then converts
' the position to graph coordinates, builds the copy's graphics and copies the source's per-unit
' data. A Region built from the new graphic then goes through intersect, and the rack copy also
' gets a room-height check. A rejected copy is removed from the surface but keeps its slot, with
' flag set to False, and ends the loop. Both methods share the counters, the Pat path, the name
' text boxes and editPanel with the rest of MainWindow.
Option Strict Off
Option Explicit On

Imports PriroLio.Commonfunction
Imports System.Drawing.Color
Imports System.Drawing
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Drawing.Drawing2D
Imports Microsoft.VisualBasic
Imports PriroLio.GraphicObjects
Imports System.Windows.Forms.Form
Imports System.Math


Partial Public Class MainWindow
    Inherits System.Windows.Forms.Form


#Region "Copy rack object"

    ''' <summary>
    ''' selectObj picks the source rack by Name, and dx and dz are converted through
    ''' returntofeetindex with unit index 0. N is the number of copy attempts. Each attempt uses the
    ''' slot at rack_count and then advances it, whether the copy is kept or rolled back.
    ''' </summary>
    Public Sub copyTheRack(ByVal selectObj As PriroLio.GraphicObjects.GraphicObject, ByVal dx As Double, ByVal dz As Double, ByVal N As Integer)
        Dim i, j As Integer
        Dim x1 As Double
        Dim y1 As Double
        Dim l As Double
        Dim w As Double
        Dim hct As Integer
        Dim lTemp, wTemp As Double
        ' RackNo records the matched source index for the rack-builder step at the end of each
        ' pass. It stays 0 when no active rack matches.
        Dim RackNo As Integer

        ' Clearing the selection first means nothing stays selected if no name matches. In that
        ' case Rack_id keeps its earlier value, and copying proceeds from that rack.
        Me.DesignSurface1.SelectedObject = Nothing
        ' Only racks with flag True are searched, so slots left inactive by a rejected copy below
        ' can never be chosen as the source.
        For i = 0 To rack_count - 1
            If rackObject(i).flag = True Then
                If selectObj.Name = rackObject(i).name Then
                    Me.DesignSurface1.SelectedObject = rackObject(i).rackGraphicobject
                    ' editrackUpdate runs with the source selected. The height check later reads
                    ' editRackHgh and editRackhunit from the edit panel rather than from
                    ' rackObject.
                    editrackUpdate()
                    Rack_id = i
                    RackNo = i
                    Exit For
                End If
            End If
        Next

        lTemp = returntofeetindex(rackObject(Rack_id).length, rackObject(Rack_id).lunit)
        wTemp = returntofeetindex(rackObject(Rack_id).width, rackObject(Rack_id).wunit)
        hct = rackObject(Rack_id).num

        If rackObject(Rack_id).rackAlign = 0 Then
            lTemp = hct * lTemp
        Else
            wTemp = hct * wTemp
        End If

        Select Case rackObject(Rack_id).xunit
            Case 0
                lTemp = 1 * lTemp
            Case 1
                lTemp = 12 * lTemp
            Case 2
                lTemp = 12 * lTemp
            Case 3
                lTemp = 12 * lTemp
        End Select
        Select Case rackObject(Rack_id).zunit
            Case 0
                wTemp = 1 * wTemp
            Case 1
                wTemp = 12 * wTemp
            Case 2
                wTemp = 30.48 * wTemp
            Case 3
                wTemp = 304.8 * wTemp
        End Select

        x1 = returntofeetindex(rackObject(Rack_id).xPos, rackObject(Rack_id).xunit) * convertGraphLength + Origin_x
        y1 = returntofeetindex(rackObject(Rack_id).zPos, rackObject(Rack_id).zunit) * convertGraphLength + Origin_y
        ' l and w are the footprint of one rack in graph units: the feet-index size times
        ' convertGraphLength. They are passed unchanged to createRackObject on every pass.
        l = returntofeetindex(rackObject(Rack_id).length, rackObject(Rack_id).lunit) * convertGraphLength
        w = returntofeetindex(rackObject(Rack_id).width, rackObject(Rack_id).wunit) * convertGraphLength
        ' The position is recomputed from the source on every pass, not from the previous copy, so
        ' each pass applies the same offset. Example: a source x of 10 with dx giving 4 yields 14
        ' before snapping on every pass.
        For j = 0 To N - 1
            x1 = returntofeetindex(rackObject(Rack_id).xPos, rackObject(Rack_id).xunit)
            y1 = returntofeetindex(rackObject(Rack_id).zPos, rackObject(Rack_id).zunit)
            x1 = x1 + returntofeetindex(dx, 0)
            y1 = y1 + returntofeetindex(dz, 0)
            ' The unsnapped value is stored here and rescaled into the copy's xunit and zunit
            ' further down, once those units have been copied.
            rackObject(rack_count).xPos = x1
            rackObject(rack_count).zPos = y1
            ' Graph coordinate = snapped value × convertGraphLength + Origin − sdx. Example:
            ' snapped 14, convertGraphLength 20, Origin_x 50 and sdx 0 give 330.
            x1 = snapToGrid(x1, 0) * convertGraphLength + Origin_x - sdx
            y1 = snapToGrid(y1, 2) * convertGraphLength + Origin_y - sdz

            ' If the proposed name in rackname equals any existing rack name, active or not, it is
            ' replaced with "RackRow_" plus rack_count+1. The scan is a single pass, so a
            ' replacement name is only compared with the racks after k.
            For k As Integer = 0 To rack_count - 1
                If rackname.Text = rackObject(k).name Then
                    rackname.Text = "RackRow_" & (rack_count + 1).ToString
                End If
            Next
            rackObject(rack_count).name = rackname.Text

            ' The graphic arrays get upper bound num from the source and are emptied, so
            ' createRackObject starts this slot with no leftover duct or cable graphics.
            ReDim rackObject(rack_count).ductGraphicObject(rackObject(Rack_id).num)
            ReDim rackObject(rack_count).cableGraphicObject(rackObject(Rack_id).num)
            For i = 0 To rackObject(rack_count).num - 1
                rackObject(rack_count).ductGraphicObject(i) = Nothing
                rackObject(rack_count).cableGraphicObject(i) = Nothing
            Next
            ' collect hands the source's first num cable entries to createRackObject.
            Dim collect As New ArrayList
            Dim m As Integer
            collect.Clear()
            For m = 0 To rackObject(Rack_id).num - 1
                collect.Add(rackObject(Rack_id).cable.cable(m))
            Next
            ' createRackObject builds the graphics for slot rack_count. The overlap test and the
            ' rollback below read rackGraphicobject, lineObject, ductGraphicObject,
            ' cableGraphicObject, dirObject and textObject from this slot.
            createRackObject(x1, y1, l, w, rackObject(Rack_id).num, rackObject(Rack_id).color, rackObject(rack_count).name, rack_count, rackObject(Rack_id).rackAlign, rackObject(Rack_id).type, rackObject(Rack_id).flowDir, rackObject(Rack_id).VED, collect)

            ' The copy is marked active at once. The rejection branch turns it back to False.
            rackObject(rack_count).flag = True

            'Selectable cable
            rackObject(rack_count).cable.num = rackObject(Rack_id).cable.num
            rackObject(rack_count).cable.indCable = rackObject(Rack_id).cable.indCable
            rackObject(rack_count).cable.lcu = rackObject(Rack_id).cable.lcu
            rackObject(rack_count).cable.wcu = rackObject(Rack_id).cable.wcu
            ' New arrays with upper bound cable.num are allocated and filled element by element,
            ' so the copy does not share the source's array objects.
            ReDim rackObject(rack_count).cable.cable(rackObject(rack_count).cable.num)
            ReDim rackObject(rack_count).cable.perflow(rackObject(rack_count).cable.num)
            ReDim rackObject(rack_count).cable.lofcab(rackObject(rack_count).cable.num)
            ReDim rackObject(rack_count).cable.wofcab(rackObject(rack_count).cable.num)
            For m = 0 To rackObject(rack_count).cable.num - 1
                rackObject(rack_count).cable.cable(m) = rackObject(Rack_id).cable.cable(m)
                rackObject(rack_count).cable.perflow(m) = rackObject(Rack_id).cable.perflow(m)
                rackObject(rack_count).cable.lofcab(m) = rackObject(Rack_id).cable.lofcab(m)
                rackObject(rack_count).cable.wofcab(m) = rackObject(Rack_id).cable.wofcab(m)
            Next

            rackObject(rack_count).visibility = rackObject(Rack_id).visibility
            rackObject(rack_count).rackAlign = rackObject(Rack_id).rackAlign
            rackObject(rack_count).num = rackObject(Rack_id).num
            rackObject(rack_count).make = rackObject(Rack_id).make
            rackObject(rack_count).model = rackObject(Rack_id).model
            rackObject(rack_count).VED = rackObject(Rack_id).VED
            rackObject(rack_count).VEDLength = rackObject(Rack_id).VEDLength
            rackObject(rack_count).VEDLengthunit = rackObject(Rack_id).VEDLengthunit
            rackObject(rack_count).hid = rackObject(Rack_id).hid
            rackObject(rack_count).hidU = rackObject(Rack_id).hidU
            rackObject(rack_count).wid = rackObject(Rack_id).wid
            rackObject(rack_count).widU = rackObject(Rack_id).widU
            rackObject(rack_count).lid = rackObject(Rack_id).lid
            rackObject(rack_count).lidU = rackObject(Rack_id).lidU
            rackObject(rack_count).xunit = rackObject(Rack_id).xunit
            rackObject(rack_count).zunit = rackObject(Rack_id).zunit
            rackObject(rack_count).lunit = rackObject(Rack_id).lunit
            rackObject(rack_count).wunit = rackObject(Rack_id).wunit
            rackObject(rack_count).hunit = rackObject(Rack_id).hunit
            rackObject(rack_count).type = rackObject(Rack_id).type
            rackObject(rack_count).length = rackObject(Rack_id).length
            rackObject(rack_count).width = rackObject(Rack_id).width
            rackObject(rack_count).height = rackObject(Rack_id).height
            rackObject(rack_count).flowDir = rackObject(Rack_id).flowDir

            rackObject(rack_count).inds = rackObject(Rack_id).inds
            ' The per-unit flow, heat-load and temperature arrays are sized from the source's num
            ' and copied slot by slot. thermalCond is a single value, assigned inside the loop and
            ' again after it.
            ReDim rackObject(rack_count).flowRate(rackObject(Rack_id).num)
            ReDim rackObject(rack_count).flowRateUnit(rackObject(Rack_id).num)
            ReDim rackObject(rack_count).heatload(rackObject(Rack_id).num)
            ReDim rackObject(rack_count).heatloadunit(rackObject(Rack_id).num)
            ReDim rackObject(rack_count).tempRise(rackObject(Rack_id).num)
            ReDim rackObject(rack_count).tempRiseunit(rackObject(Rack_id).num)
            ReDim rackObject(rack_count).expectrise(rackObject(Rack_id).num)
            ReDim rackObject(rack_count).expectriseunit(rackObject(Rack_id).num)
            For i = 0 To rackObject(rack_count).num - 1
                rackObject(rack_count).flowRate(i) = rackObject(Rack_id).flowRate(i)
                rackObject(rack_count).flowRateUnit(i) = rackObject(Rack_id).flowRateUnit(i)
                rackObject(rack_count).thermalCond = rackObject(Rack_id).thermalCond
                rackObject(rack_count).heatload(i) = rackObject(Rack_id).heatload(i)
                rackObject(rack_count).heatloadunit(i) = rackObject(Rack_id).heatloadunit(i)
                rackObject(rack_count).tempRise(i) = rackObject(Rack_id).tempRise(i)
                rackObject(rack_count).tempRiseunit(i) = rackObject(Rack_id).tempRiseunit(i)
                rackObject(rack_count).expectrise(i) = rackObject(Rack_id).expectrise(i)
                rackObject(rack_count).expectriseunit(i) = rackObject(Rack_id).expectriseunit(i)
            Next
            rackObject(rack_count).flowunit = rackObject(Rack_id).flowunit
            rackObject(rack_count).thermalCond = rackObject(Rack_id).thermalCond
            rackObject(rack_count).color = rackObject(Rack_id).color

            ' xPos and zPos still hold the feet-index value and are multiplied per unit index: 0 →
            ' 1, 1 → 12, 2 → 0.3048, 3 → 30.48, 4 → 304.8. Any other index leaves the value as is.
            ' Example: zunit 3 with 2.5 gives 76.2.
            Select Case rackObject(rack_count).xunit
                Case 0
                    rackObject(rack_count).xPos = 1 * rackObject(rack_count).xPos
                Case 1
                    rackObject(rack_count).xPos = 12 * rackObject(rack_count).xPos
                Case 2
                    rackObject(rack_count).xPos = 0.3048 * rackObject(rack_count).xPos
                Case 3
                    rackObject(rack_count).xPos = 30.48 * rackObject(rack_count).xPos
                Case 4
                    rackObject(rack_count).xPos = 304.8 * rackObject(rack_count).xPos
            End Select
            Select Case rackObject(rack_count).zunit
                Case 0
                    rackObject(rack_count).zPos = 1 * rackObject(rack_count).zPos
                Case 1
                    rackObject(rack_count).zPos = 12 * rackObject(rack_count).zPos
                Case 2
                    rackObject(rack_count).zPos = 0.3048 * rackObject(rack_count).zPos
                Case 3
                    rackObject(rack_count).zPos = 30.48 * rackObject(rack_count).zPos
                Case 4
                    rackObject(rack_count).zPos = 304.8 * rackObject(rack_count).zPos
            End Select

            Dim temp1 As Double
            Dim temp As Double
            Dim a1 As Double
            Dim b1 As Double
            ' The test rectangle takes the size of the graphic createRackObject built and places
            ' it at the snapped x1, y1. CInt rounds each value to whole pixels before the Region
            ' is made.
            temp1 = rackObject(rack_count).rackGraphicobject.Width
            temp = rackObject(rack_count).rackGraphicobject.Height
            Dim graphic As New PriroLio.GraphicObjects.RectangleGraphic(x1, y1, temp1, temp)
            graphic.LineWidth = Me.line_width / 5
            graphic.LineColor = Color.Black
            Dim newGraphicobject As PriroLio.GraphicObjects.GraphicObject = graphic
            ' Pat is a shared path field. Reset drops earlier figures so the region covers only
            ' this rectangle.
            Pat.Reset()
            Pat.AddRectangle(New Rectangle(CInt(newGraphicobject.X), CInt(newGraphicobject.Y), CInt(newGraphicobject.Width), CInt(newGraphicobject.Height)))
            Dim reg As Region = New Region(Pat)
            a1 = 0
            ' b1 is the rack height taken from the edit panel, converted with its selected unit
            ' index. a1 is always zero here.
            b1 = returntofeetindex(editRackHgh.Text, editRackhunit.SelectedIndex) + a1
            Dim c As Double = returnToFeet(objRoom.RoomHeight, objRoom.RoomHUnit)
            ' The copy is rejected if intersect reports a clash for slot rack_count, passed as its
            ' fifth argument with copy_intersect. It is also rejected if the rack is taller than
            ' the room by more than 0.01%. Example: room 10, rack 12 gives 1 − 0.833 = 0.167,
            ' which rejects, while equal heights give 0 and pass. If b1 is 0 and c is positive,
            ' c/b1 is infinite, so the height part does not reject.
            If (intersect(reg, -1, -1, -1, rack_count, -1, -1, -1, -1, copy_intersect) = True) Or ((1 - (c / b1)) > 0.0001) Then
                reg.Dispose()
                MsgBox("Newly created object is going out of Room", MsgBoxStyle.Information)
                ' Rollback removes what createRackObject placed: num−1 line objects, the per-unit
                ' duct and cable graphics, the rack body, the direction object and the text object
                ' when one exists.
                For i = 0 To rackObject(rack_count).num - 2
                    Me.DesignSurface1.DeleteObject(rackObject(rack_count).lineObject(i))
                Next
                For i = 0 To rackObject(rack_count).num - 1
                    If rackObject(rack_count).ductGraphicObject IsNot Nothing Then
                        Me.DesignSurface1.DeleteObject(rackObject(rack_count).ductGraphicObject(i))
                    End If
                Next
                For i = 0 To rackObject(rack_count).num - 1
                    If rackObject(rack_count).cableGraphicObject IsNot Nothing Then
                        Me.DesignSurface1.DeleteObject(rackObject(rack_count).cableGraphicObject(i))
                    End If
                Next
                Me.DesignSurface1.DeleteObject(rackObject(rack_count).rackGraphicobject)
                Me.DesignSurface1.DeleteObject(rackObject(rack_count).dirObject)
                If rackObject(rack_count).textObject IsNot Nothing Then
                    DesignSurface1.DeleteObject(rackObject(rack_count).textObject)
                End If
                ' The slot stays used. Flag False keeps it out of searches such as the one at the
                ' top, and rack_count still advances so later copies take fresh slots.
                rackObject(rack_count).flag = False
                rack_count = rack_count + 1
                rackname.Text = "RackRow_" & rack_count.ToString
                Me.DesignSurface1.SelectedObject = Nothing
                editPanel.Visible = False
                ' Exit For abandons the remaining copies and skips the rack-builder step for this
                ' pass.
                Exit For
            Else
                reg.Dispose()
                ' On success the counter moves past the new rack and rackname proposes the next
                ' default name. The copy becomes selected, and editrackUpdate loads its values, so
                ' the next pass's height check reads this copy's panel values.
                rack_count = rack_count + 1
                rackname.Text = "RackRow_" & rack_count.ToString
                Me.DesignSurface1.SelectedObject = rackObject(rack_count - 1).rackGraphicobject
                editrackUpdate()
            End If

            ' After each accepted copy whose source (RackNo) has RackBuilderFlag 1,
            ' CopyRackBuilder receives the source name and the selection moves to the room
            ' graphic. An exception is shown in a message box and the loop continues.
            Try
                If rackObject(RackNo).RackBuilderFlag = 1 Then
                    CopyRackBuilder(rackObject(RackNo).name)
                    DesignSurface1.SelectedObject = roomGraphicobject
                End If
            Catch ex As Exception
                MsgBox(ex.Message)
            End Try
        Next
    End Sub

#End Region 'Copy rack object

#Region "Copy Tile Object"

    ''' <summary>
    ''' Copies a tile row the same way as copyTheRack, using tileobject, tile_count, tileName and
    ''' "TileRow_" names. It has no room-height check and no rack-builder step.
    ''' </summary>
    Public Sub copyTheTile(ByVal selectObj As PriroLio.GraphicObjects.GraphicObject, ByVal dx As Double, ByVal dz As Double, ByVal N As Integer)
        Dim i, j As Integer
        Dim x1, y1, w, h As Double
        Dim hct As Integer


        ' The selection is not cleared first. If no active tile matches, Tile_id keeps its
        ' previous value and the current selection is unchanged.
        For i = 0 To tile_count - 1
            If tileobject(i).flag = True Then
                If selectObj.Name = tileobject(i).name Then
                    Me.DesignSurface1.SelectedObject = tileobject(i).tileGraphicobject
                    editTileUpdate()
                    Tile_id = i
                    Exit For
                End If
            End If
        Next
        w = 2
        h = 2
        hct = tileobject(Tile_id).num
        If tileobject(Tile_id).align = 0 Then
            w = hct * w
        Else
            h = hct * h
        End If

        Select Case tileobject(Tile_id).xunit
            Case 0
                w = 1 * w
            Case 1
                w = 12 * w
            Case 2
                w = 12 * w
            Case 3
                w = 12 * w
        End Select
        Select Case tileobject(Tile_id).zunit
            Case 0
                h = 1 * h
            Case 1
                h = 12 * h
            Case 2
                h = 30.48 * h
            Case 3
                h = 304.8 * h
        End Select

        x1 = returntofeetindex(tileobject(Tile_id).xdist, tileobject(Tile_id).xunit)
        y1 = returntofeetindex(tileobject(Tile_id).zdist, tileobject(Tile_id).zunit)

        ' w and h become the size of one tile, TILE_SIZE in graph units. createTileObject receives
        ' them together with num and align.
        w = TILE_SIZE * convertGraphLength
        h = TILE_SIZE * convertGraphLength

        ' As with racks, every pass starts from the source's xdist and zdist, so each copy gets
        ' the same dx and dz offset.
        For j = 0 To N - 1
            x1 = returntofeetindex(tileobject(Tile_id).xdist, tileobject(Tile_id).xunit)
            y1 = returntofeetindex(tileobject(Tile_id).zdist, tileobject(Tile_id).zunit)
            x1 = x1 + returntofeetindex(dx, 0)
            y1 = y1 + returntofeetindex(dz, 0)
            tileobject(tile_count).xdist = x1
            tileobject(tile_count).zdist = y1
            x1 = snapToGrid(x1, 0) * convertGraphLength + Origin_x - sdx
            y1 = snapToGrid(y1, 2) * convertGraphLength + Origin_y - sdz


            For k As Integer = 0 To tile_count - 1
                If tileName.Text = tileobject(k).name Then
                    tileName.Text = "TileRow_" & (tile_count + 1).ToString
                End If
            Next
            tileobject(tile_count).name = tileName.Text

            ' Visibility is copied before createTileObject runs, whereas the rack copy assigns it
            ' afterwards.
            tileobject(tile_count).visibility = tileobject(Tile_id).visibility
            createTileObject(x1, y1, w, h, tileobject(tile_count).name, tileobject(Tile_id).color, tileobject(Tile_id).align, tile_count, tileobject(Tile_id).num)
            tileobject(tile_count).flag = True

            tileobject(tile_count).align = tileobject(Tile_id).align
            tileobject(tile_count).num = tileobject(Tile_id).num
            tileobject(tile_count).inds = tileobject(Tile_id).inds
            ' The per-tile arrays get upper bound num from the source and are filled element by
            ' element, so the copy holds its own array objects.
            ReDim tileobject(tile_count).perOpenArea(tileobject(Tile_id).num)
            ReDim tileobject(tile_count).perOpenAreaUnit(tileobject(Tile_id).num)
            ReDim tileobject(tile_count).tileMake(tileobject(Tile_id).num)
            ReDim tileobject(tile_count).tileModel(tileobject(Tile_id).num)
            ReDim tileobject(tile_count).AdaptiveTileFlag(tileobject(Tile_id).num)
            ReDim tileobject(tile_count).RackName(tileobject(Tile_id).num)
            ReDim tileobject(tile_count).SensorHeight(tileobject(Tile_id).num)
            ReDim tileobject(tile_count).SensorHghUnit(tileobject(Tile_id).num)

            For i = 0 To tileobject(tile_count).num - 1
                tileobject(tile_count).perOpenArea(i) = tileobject(Tile_id).perOpenArea(i)
                tileobject(tile_count).perOpenAreaUnit(i) = tileobject(Tile_id).perOpenAreaUnit(i)
                tileobject(tile_count).tileMake(i) = tileobject(Tile_id).tileMake(i)
                tileobject(tile_count).tileModel(i) = tileobject(Tile_id).tileModel(i)
                tileobject(tile_count).AdaptiveTileFlag(i) = tileobject(Tile_id).AdaptiveTileFlag(i)
                tileobject(tile_count).RackName(i) = tileobject(Tile_id).RackName(i)
                tileobject(tile_count).SensorHeight(i) = tileobject(Tile_id).SensorHeight(i)
                tileobject(tile_count).SensorHghUnit(i) = tileobject(Tile_id).SensorHghUnit(i)
            Next
            tileobject(tile_count).xunit = tileobject(Tile_id).xunit
            tileobject(tile_count).zunit = tileobject(Tile_id).zunit

            tileobject(tile_count).color = tileobject(Tile_id).color
            ' The same factor table as for racks rescales xdist and zdist from the feet-index
            ' value into the copy's own units.
            Select Case tileobject(tile_count).xunit
                Case 0
                    tileobject(tile_count).xdist = 1 * tileobject(tile_count).xdist
                Case 1
                    tileobject(tile_count).xdist = 12 * tileobject(tile_count).xdist
                Case 2
                    tileobject(tile_count).xdist = 0.3048 * tileobject(tile_count).xdist
                Case 3
                    tileobject(tile_count).xdist = 30.48 * tileobject(tile_count).xdist
                Case 4
                    tileobject(tile_count).xdist = 304.8 * tileobject(tile_count).xdist
            End Select
            Select Case tileobject(tile_count).zunit
                Case 0
                    tileobject(tile_count).zdist = 1 * tileobject(tile_count).zdist
                Case 1
                    tileobject(tile_count).zdist = 12 * tileobject(tile_count).zdist
                Case 2
                    tileobject(tile_count).zdist = 0.3048 * tileobject(tile_count).zdist
                Case 3
                    tileobject(tile_count).zdist = 30.48 * tileobject(tile_count).zdist
                Case 4
                    tileobject(tile_count).zdist = 304.8 * tileobject(tile_count).zdist
            End Select

            Dim temp1 As Double
            Dim temp As Double
            temp1 = tileobject(tile_count).tileGraphicobject.Width
            temp = tileobject(tile_count).tileGraphicobject.Height
            ' The test rectangle uses the size of the tile graphic createTileObject built, placed
            ' at the snapped position.
            Dim graphic As New PriroLio.GraphicObjects.RectangleGraphic(x1, y1, temp1, temp)
            graphic.LineWidth = Me.line_width / 5
            graphic.LineColor = Color.Black
            Dim reg As System.Drawing.Region
            Dim newGraphicobject As PriroLio.GraphicObjects.GraphicObject = graphic

            Pat.Reset()
            Pat.AddRectangle(New Rectangle(CInt(newGraphicobject.X), CInt(newGraphicobject.Y), CInt(newGraphicobject.Width), CInt(newGraphicobject.Height)))
            reg = New Region(Pat)
            ' Only intersect decides here, with tile_count passed as its sixth argument.
            If intersect(reg, -1, -1, -1, -1, tile_count, -1, -1, -1, copy_intersect) = True Then
                reg.Dispose()
                MsgBox("Newly created object is either out of Room or intersecting with other objects", MsgBoxStyle.Information)
                ' Rollback deletes the lineobject2 entries, the tile graphic and the lineobject
                ' entries, each array except its last element.
                For i = 0 To tileobject(tile_count).lineobject2.Length - 2
                    Me.DesignSurface1.DeleteObject(tileobject(tile_count).lineobject2(i))
                Next
                Me.DesignSurface1.DeleteObject(tileobject(tile_count).tileGraphicobject)
                For i = 0 To tileobject(Tile_id).lineobject.Length - 2
                    Me.DesignSurface1.DeleteObject(tileobject(tile_count).lineobject(i))
                Next
                ' The rejected slot stays with flag False, and tile_count still advances. The loop
                ' then stops, leaving no selection and the edit panel hidden.
                tileobject(tile_count).flag = False
                tile_count = tile_count + 1
                tileName.Text = "TileRow_" & tile_count.ToString
                Me.DesignSurface1.SelectedObject = Nothing
                editPanel.Visible = False
                Exit For
            Else
                reg.Dispose()
                ' On success the counter advances and the new tile is selected, so editTileUpdate
                ' shows its values.
                tile_count = tile_count + 1
                tileName.Text = "TileRow_" & tile_count.ToString
                Me.DesignSurface1.SelectedObject = tileobject(tile_count - 1).tileGraphicobject
                editTileUpdate()
            End If
        Next
    End Sub
#End Region 'Copy Tile Object
End Class
