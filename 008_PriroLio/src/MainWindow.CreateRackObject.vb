' Builds one row of racks on the design surface from a row origin, a single-rack size, a rack
' count, an alignment, a flow direction and several flags. The method draws one filled rectangle
' for the whole row, then divider lines between racks, optional duct rectangles and per-rack cable
' squares, and finally a red direction arrow and a short rack-type label. Each graphic is added to
' DesignSurface1.drawingObjects and also recorded in rackObject(count), so that entry must already
' exist. Rack slots are stepped along X when rackalign is 0 and along Y otherwise.
Imports Welvoro.RsfLib
Imports Welvoro.Comm

Partial Public Class MainWindow
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

#End Region

    ''' <summary>
    ''' Parameters x, y are the row's top-left corner and len, wid the size of a single rack; num is
    ''' the number of racks and count indexes rackObject. rackalign 0 lays racks out horizontally,
    ''' any other value vertically. flowdir 0 and non-zero pick opposite arrow and marker sides.
    ''' racktype chooses the duct and label variant, and isDuct switches ducts on. cable holds one
    ''' Boolean per rack, read from index 0 to num-1, so it needs at least num entries.
    ''' </summary>
    Sub createRackObject(ByVal x As Double, ByVal y As Double, _
       ByVal len As Double, ByVal wid As Double, _
       ByVal num As Integer, ByVal clr As Color, _
      ByVal name As String, ByVal count As Integer, _
      ByVal rackalign As Integer, ByVal racktype As Integer, _
         ByVal flowdir As Integer, ByVal isDuct As Boolean, ByVal cable As ArrayList)

        ' oldLen and oldWid keep the single-rack size, because len and wid are later widened to
        ' cover the whole row; every per-rack offset below must use these saved values.
        Dim oldLen As Double
        Dim oldWid As Double
        ' xCoord and yCoord are the moving cursor for the duct loop.
        Dim xCoord As Double
        Dim yCoord As Double
        ' stratXcoord and stratYcoord are a separate cursor for the cable loop, so it can restart
        ' at the row origin after the duct loop has moved xCoord and yCoord.
        Dim stratXcoord As Double
        Dim stratYcoord As Double
        ' formerX and formerY keep the row origin for placing the label and the arrow after the x
        ' and y cursor has moved past the last rack.
        Dim formerX As Double
        Dim formerY As Double
        Dim cableLen As Double
        ' dirObject gets a value in every branch of the alignment and flow-direction block near
        ' the end, so the later property writes on it always have an object.
        Dim dirObject As GraphicObjects.GraphicObject
        Dim textObject As GraphicObjects.TextGraphic
        Dim rackTextObject As GraphicObjects.GraphicObject

        oldLen = len
        oldWid = wid
        xCoord = x
        yCoord = y

        stratXcoord = x
        stratYcoord = y
        cableLen = len

        ' Gives the row num divider slots, while the divider loop fills only indices 0 to num-2,
        ' one per gap between neighbouring racks. The duct and cable arrays of rackObject(count)
        ' are not resized here, so they must already hold at least num entries.
        ReDim rackObject(count).lineObject(num - 1)
        ' The Contains check adds the "ROW OF RACK" type entry to the editor list only once,
        ' however many rows are created.
        If (Not editobjTypeInput.Items.Contains("ROW OF RACK")) Then
            editobjTypeInput.Items.Add("ROW OF RACK")
        End If
        formerX = x
        formerY = y
        ' Widens the outer rectangle to the whole row. Example: len 20, wid 40, num 3 and
        ' rackalign 0 give a 60 by 40 rectangle; with rackalign 1 it would be 20 by 120.
        If rackalign = 0 Then
            len = num * len
        Else
            wid = num * wid
        End If

        ' gObject is a form-level field that is reused for every divider line below, so the rack
        ' rectangle is stored in rackObject(count).rackGraphicobject before it is overwritten.
        gObject = New GraphicObjects.RectangleGraphic(x, y, len, wid)
        CType(gObject, GraphicObjects.ShapeGraphic).LineColor = Color.Blue
        CType(gObject, GraphicObjects.ShapeGraphic).LineWidth = line_width / 5
        CType(gObject, GraphicObjects.ShapeGraphic).Fill = True
        CType(gObject, GraphicObjects.ShapeGraphic).FillColor = clr
        ' Only this rectangle is tagged "RACK"; every extra part of the row is tagged "GRID" and
        ' linked back to the row through Count.
        Me.gObject.Type = "RACK"
        Me.gObject.Name = name
        Me.gObject.Count = count
        Me.DesignSurface1.drawingObjects.Add(Me.gObject)
        DesignSurface1.Invalidate()
        ' This stored rectangle is also the object selected on the surface at the end of the
        ' method.
        rackObject(count).rackGraphicobject = gObject
        ' Moves the cursor to the far edge of the first rack, which is where the first divider
        ' goes.
        If rackalign = 0 Then
            x = x + oldLen
        Else
            y = y + oldWid
        End If
        Dim i As Integer
        ' Runs num-1 times, so a row with a single rack gets no dividers. Example: x 100, y 50,
        ' len 20, wid 40, num 3 and rackalign 0 give vertical lines at x 120 and x 140, each from
        ' y 50 to y 90.
        For i = 0 To num - 2 Step 1
            If rackalign = 0 Then

                ' A horizontal row needs vertical dividers of single-rack height, and a vertical
                ' row needs horizontal dividers of single-rack length.
                gObject = New GraphicObjects.LineGraphic(x, y, x, y + oldWid, line_width / 5, Color.Blue)
            Else
                gObject = New GraphicObjects.LineGraphic(x, y, x + oldLen, y, line_width / 5, Color.Blue)
            End If
            CType(gObject, GraphicObjects.ShapeGraphic).LineColor = Color.Blue
            CType(gObject, GraphicObjects.ShapeGraphic).LineWidth = line_width / 5

            Me.gObject.Type = "GRID"
            Me.gObject.Name = "rackline"
            Me.gObject.Count = count
            ' num records the gap index, which matches the slot used in lineObject.
            Me.gObject.num = i
            Me.DesignSurface1.drawingObjects.Add(Me.gObject)
            DesignSurface1.Invalidate()

            If rackalign = 0 Then
                x = x + oldLen
            Else
                y = y + oldWid
            End If
            ' The cursor has already moved on, but gObject still refers to the line just drawn, so
            ' it is stored in the slot for this gap.
            rackObject(count).lineObject(i) = gObject
        Next

        '''''duct'''''
        Dim DuctGraphicObject As GraphicObjects.GraphicObject
        Dim j As Integer
        ' Every duct slot is first set to Nothing, so rows without ducts, or with a racktype other
        ' than 1, still have defined entries for all num racks.
        For j = 0 To num - 1 Step 1
            rackObject(count).ductGraphicObject(j) = Nothing
            If isDuct = True Then
                ' Ducts are drawn only for racktype 1. Because isDuct and racktype stay the same
                ' for the whole loop, either every rack gets a duct or none does, and xCoord or
                ' yCoord then step in line with the racks.
                If racktype = 1 Then
                    Dim vedrect As GraphicObjects.RectangleGraphic
                    If rackalign = 0 Then
                        If flowdir = 0 Then
                            ' The duct is 60% of the rack on both axes and is centred across the
                            ' row. It is pushed toward one side along the depth by flowdir: offset
                            ' 0.3 for flowdir 0 and 0.1 otherwise. Example: rack at (100, 50),
                            ' size 20 by 40, flowdir 0 gives a 12 by 24 box at (104, 62).
                            vedrect = New GraphicObjects.RectangleGraphic(xCoord + 0.2 * oldLen, yCoord + 0.3 * oldWid, 0.6 * oldLen, 0.6 * oldWid)
                        Else
                            vedrect = New GraphicObjects.RectangleGraphic(xCoord + 0.2 * oldLen, yCoord + 0.1 * oldWid, 0.6 * oldLen, 0.6 * oldWid)
                        End If
                    Else
                        If flowdir = 0 Then
                            ' In a vertical row the same 60% box is centred along Y, and flowdir
                            ' moves it along X instead.
                            vedrect = New GraphicObjects.RectangleGraphic(xCoord + 0.3 * oldLen, yCoord + 0.2 * oldWid, 0.6 * oldLen, 0.6 * oldWid)
                        Else
                            vedrect = New GraphicObjects.RectangleGraphic(xCoord + 0.1 * oldLen, yCoord + 0.2 * oldWid, 0.6 * oldLen, 0.6 * oldWid)
                        End If
                    End If

                    ' Fill is off, so only the blue outline shows, although a fill colour is still
                    ' set.
                    vedrect.Fill = False
                    vedrect.FillColor = Color.SkyBlue
                    vedrect.LineColor = Color.Blue
                    vedrect.LineWidth = line_width / 5

                    DuctGraphicObject = vedrect
                    DuctGraphicObject.Type = "GRID"
                    DuctGraphicObject.Count = count
                    DuctGraphicObject.Name = "VED"
                    ' num stores the rack index, which matches the ductGraphicObject slot.
                    DuctGraphicObject.num = j
                    DesignSurface1.drawingObjects.Add(DuctGraphicObject)
                    rackObject(count).ductGraphicObject(j) = DuctGraphicObject
                    DesignSurface1.Invalidate()
                    If rackalign = 0 Then
                        xCoord = xCoord + oldLen
                    Else
                        yCoord = yCoord + oldWid
                    End If

                End If
            End If
        Next

        Dim diffVal As Double
        Dim cableGraphicObject As GraphicObjects.GraphicObject
        ' The cable square's side is half of convertGraphLength, so its drawn size follows that
        ' scale factor and not the rack size.
        diffVal = 0.5 * convertGraphLength
        ' The cable loop reuses j and restarts from the saved origin, because xCoord and yCoord
        ' were moved by the duct loop.
        For j = 0 To num - 1 Step 1
            rackObject(count).cableGraphicObject(j) = Nothing
            ' cable(j) is an ArrayList element compared with True, so each entry has to convert to
            ' Boolean.
            If cable(j) = True Then
                Dim cablerect As GraphicObjects.RectangleGraphic
                If rackalign = 0 Then
                    If flowdir = 0 Then
                        ' In a horizontal row the square is centred across the rack's length and
                        ' sits near one long edge: the bottom for flowdir 0, the top otherwise.
                        ' Example: origin (100, 50), rack 20 by 40 and diffVal 5 with flowdir 0
                        ' give (107.5, 84); with another flowdir, (107.5, 51).
                        cablerect = New GraphicObjects.RectangleGraphic(stratXcoord + 0.5 * (cableLen - diffVal), stratYcoord + oldWid - 1.2 * diffVal, diffVal, diffVal)
                    Else
                        cablerect = New GraphicObjects.RectangleGraphic(stratXcoord + 0.5 * (cableLen - diffVal), stratYcoord + 0.2 * diffVal, diffVal, diffVal)
                    End If
                Else
                    If flowdir = 0 Then
                        ' In a vertical row the square is centred on the rack's width and placed
                        ' near the right edge for flowdir 0, the left edge otherwise, with a gap
                        ' of 0.2 of its side.
                        cablerect = New GraphicObjects.RectangleGraphic(stratXcoord + cableLen - 1.2 * diffVal, stratYcoord + 0.5 * (oldWid - diffVal), diffVal, diffVal)

                    Else
                        cablerect = New GraphicObjects.RectangleGraphic(stratXcoord + 0.2 * diffVal, stratYcoord + 0.5 * (oldWid - diffVal), diffVal, diffVal)

                    End If

                End If
                cablerect.Fill = True
                cablerect.FillColor = Color.Brown
                cablerect.LineColor = Color.Brown
                cablerect.LineWidth = line_width / 5
                cableGraphicObject = cablerect
                cableGraphicObject.Type = "GRID"
                cableGraphicObject.Count = count
                cableGraphicObject.Name = "CABLERACK"
                ' num stores the rack index so the square can be matched to its rack through
                ' cableGraphicObject.
                cableGraphicObject.num = j
                DesignSurface1.drawingObjects.Add(cableGraphicObject)
                rackObject(count).cableGraphicObject(j) = cableGraphicObject
                DesignSurface1.Invalidate()
            End If
            ' The cursor moves on whether or not this rack has a cable, so each square stays in
            ' line with its own rack.
            If rackalign = 0 Then

                stratXcoord = stratXcoord + cableLen

            Else
                stratYcoord = stratYcoord + oldWid
            End If
        Next

        '''''''text'''''''
        Dim textx As Double
        Dim texty As Double
        ' The label starts from the saved row origin, since x and y now point past the last rack.
        textx = formerX
        texty = formerY
        If rackalign = 0 Then
            ' len here is the full row length, so the label anchor is the row's midpoint along X.
            textx = textx + len / 2
            ' racktype 3 gets its "B-T" label here; the other rack types get their labels in the
            ' direction block below, which does not change rackTextObject for racktype 3.
            If racktype = 3 Then
                ' Font size is half of the rack's smaller side, so the label fits inside a single
                ' rack. Example: rack 20 by 40 in a 60 by 40 row at (100, 50) gives a 10-pixel
                ' font and an anchor at (119, 60).
                If oldLen < oldWid Then
                    Dim TextFont As New Font(System.Drawing.FontFamily.GenericMonospace, oldLen / 2, FontStyle.Bold, GraphicsUnit.Pixel)
                    textx = textx - oldLen / 2 - 1
                    texty = texty + wid / 4
                    textObject = New GraphicObjects.TextGraphic(New Point(textx, texty), "B-T", TextFont, Color.Brown)
                    rackTextObject = textObject
                Else
                    Dim TextFont As New Font(System.Drawing.FontFamily.GenericMonospace, oldWid / 2, FontStyle.Bold, GraphicsUnit.Pixel)
                    textx = textx - oldWid / 2 - 1
                    texty = texty + wid / 4
                    textObject = New GraphicObjects.TextGraphic(New Point(textx, texty), "B-T", TextFont, Color.Brown)
                    rackTextObject = textObject
                End If
            End If
        Else
            ' In a vertical row the label is rotated 90 degrees, and the anchor is shifted right
            ' and up by half the font size to make up for the rotation.
            textx = textx + len / 3
            texty = texty + wid / 2
            If racktype = 3 Then


                If oldLen < oldWid Then
                    Dim TextFont As New Font(System.Drawing.FontFamily.GenericMonospace, oldLen / 2, FontStyle.Bold, GraphicsUnit.Pixel)
                    textx = textx + oldLen / 2 - 2
                    texty = texty - oldLen / 2 - 2
                    textObject = New GraphicObjects.TextGraphic(New Point(textx, texty), "B-T", TextFont, Color.Brown)
                    rackTextObject = textObject
                    rackTextObject.Rotation = 90
                Else
                    Dim TextFont As New Font(System.Drawing.FontFamily.GenericMonospace, oldWid / 2, FontStyle.Bold, GraphicsUnit.Pixel)
                    textx = textx + oldWid / 2 - 2
                    texty = texty - oldWid / 2
                    textObject = New GraphicObjects.TextGraphic(New Point(textx, texty), "B-T", TextFont, Color.Brown)
                    rackTextObject = textObject
                    rackTextObject.Rotation = 90
                End If

            End If
        End If
        ''''''direction ''''''''
        If (rackalign = 0) Then

            ' The horizontal row with flowdir 0 anchors the arrow at the middle of the top edge,
            ' with the full row width passed as its size, and rotates it by 90.
            If (flowdir = 0) Then
                formerX = formerX + len / 2
                formerY = formerY + 0
                dirObject = addArrow1(formerX, formerY, wid, Color.Red)

                Dim rackDirSign As Integer = 1
                dirObject.Rotation = 90 * rackDirSign

                ' For racktype 0 only a local "F-R" text is built; rackTextObject is set to
                ' Nothing, so this row ends up with no stored or drawn label.
                If racktype = 0 Then
                    Dim TextFont As New Font(System.Drawing.FontFamily.GenericMonospace, oldLen / 3, FontStyle.Bold, GraphicsUnit.Pixel)
                    formerX = formerX - (oldLen / 3)
                    formerY = formerY + (wid / 2)
                    textObject = New GraphicObjects.TextGraphic(New Point(formerX, formerY), "F-R", TextFont, Color.Black)
                    rackTextObject = Nothing
                End If

                ''''left top'''''

                If racktype = 1 Then

                    ' Two-part labels such as "F-T" use half of the smaller rack side as font
                    ' size, and the anchor is moved left by that size plus one so the text sits
                    ' near the row's centre.
                    If oldLen < oldWid Then
                        Dim TextFont As New Font(System.Drawing.FontFamily.GenericMonospace, oldLen / 2, FontStyle.Bold, GraphicsUnit.Pixel)
                        formerX = formerX - oldLen / 2 - 1
                        formerY = formerY + 0
                        textObject = New GraphicObjects.TextGraphic(New Point(formerX, formerY), "F-T", TextFont, Color.Brown)
                        rackTextObject = textObject
                    Else
                        Dim TextFont As New Font(System.Drawing.FontFamily.GenericMonospace, oldWid / 2, FontStyle.Bold, GraphicsUnit.Pixel)
                        formerX = formerX - oldWid / 2 - 1
                        formerY = formerY + 0
                        textObject = New GraphicObjects.TextGraphic(New Point(formerX, formerY), "F-T", TextFont, Color.Brown)
                        rackTextObject = textObject
                    End If
                End If
                '''''and front to back 1'''''
                If racktype = 2 Then
                    ' Three-part labels use the smaller side divided by 3.2, so the longer text
                    ' fits in about the same space as a two-part label. The anchor shift is still
                    ' half the smaller side.
                    If oldLen < oldWid Then
                        Dim TextFont As New Font(System.Drawing.FontFamily.GenericMonospace, oldLen / 3.2, FontStyle.Bold, GraphicsUnit.Pixel)
                        formerX = formerX - oldLen / 2 - 1
                        formerY = formerY + 0
                        textObject = New GraphicObjects.TextGraphic(New Point(formerX, formerY), "F-R-T", TextFont, Color.Brown)
                        rackTextObject = textObject
                    Else
                        Dim TextFont As New Font(System.Drawing.FontFamily.GenericMonospace, oldWid / 3.2, FontStyle.Bold, GraphicsUnit.Pixel)
                        formerX = formerX - oldWid / 2 - 1
                        formerY = formerY + 0
                        textObject = New GraphicObjects.TextGraphic(New Point(formerX, formerY), "F-R-T", TextFont, Color.Brown)
                        rackTextObject = textObject
                    End If
                End If

                ''''branch to front 1'''
                If racktype = 4 Then
                    If oldLen < oldWid Then
                        Dim TextFont As New Font(System.Drawing.FontFamily.GenericMonospace, oldLen / 3.2, FontStyle.Bold, GraphicsUnit.Pixel)
                        formerX = formerX - oldLen / 2 - 1
                        formerY = formerY + 0
                        textObject = New GraphicObjects.TextGraphic(New Point(formerX, formerY), "B-R-T", TextFont, Color.Brown)
                        rackTextObject = textObject
                    Else
                        Dim TextFont As New Font(System.Drawing.FontFamily.GenericMonospace, oldWid / 3.2, FontStyle.Bold, GraphicsUnit.Pixel)
                        formerX = formerX - oldWid / 2 - 1
                        formerY = formerY + 0
                        textObject = New GraphicObjects.TextGraphic(New Point(formerX, formerY), "B-R-T", TextFont, Color.Brown)
                        rackTextObject = textObject
                    End If
                End If
            Else
                ' With the other flow direction the arrow is anchored at 90% of the row width down
                ' the centre line, near the bottom edge, and rotated by -90, which mirrors the
                ' flowdir 0 case.
                formerX = formerX + len / 2
                formerY = formerY + wid - 0.1 * wid
                dirObject = addArrow1(formerX, formerY, wid, Color.Red)
                Dim rackDirSign As Integer = 1
                dirObject.Rotation = -90 * rackDirSign
                If racktype = 0 Then
                    Dim TextFont As New Font(System.Drawing.FontFamily.GenericMonospace, oldLen / 3, FontStyle.Bold, GraphicsUnit.Pixel)
                    formerX = formerX - oldLen / 3
                    ' Labels in this branch move up from the bottom anchor by a fraction of the
                    ' rack size, so they land inside the row and not below it.
                    formerY = formerY - oldWid / 2
                    textObject = New GraphicObjects.TextGraphic(New Point(formerX, formerY), "F-R", TextFont, Color.Brown)
                    rackTextObject = Nothing
                End If

                ''''left top'''''

                If racktype = 1 Then

                    ' The comparison is the other way round from the sibling branches, but it
                    ' picks the same smaller side; when the sides are equal both give the same
                    ' size.
                    If oldLen > oldWid Then
                        Dim textFont As New Font(System.Drawing.FontFamily.GenericMonospace, oldWid / 2, FontStyle.Bold, GraphicsUnit.Pixel)
                        formerX = formerX - oldWid / 2 - 1
                        formerY = formerY - oldWid / 2
                        textObject = New GraphicObjects.TextGraphic(New Point(formerX, formerY), "F-T", textFont, Color.Brown)
                        rackTextObject = textObject
                    Else
                        Dim TextFont As New Font(System.Drawing.FontFamily.GenericMonospace, oldLen / 2, FontStyle.Bold, GraphicsUnit.Pixel)
                        formerX = formerX - oldLen / 2 - 1
                        formerY = formerY - oldLen / 2
                        textObject = New GraphicObjects.TextGraphic(New Point(formerX, formerY), "F-T", TextFont, Color.Brown)
                        rackTextObject = textObject
                    End If
                End If

                '''''and front to back 1'''''
                If racktype = 2 Then
                    If oldLen < oldWid Then
                        Dim TextFont As New Font(System.Drawing.FontFamily.GenericMonospace, oldLen / 3.2, FontStyle.Bold, GraphicsUnit.Pixel)
                        formerX = formerX - oldLen / 2 - 1
                        formerY = formerY - oldLen / 3
                        textObject = New GraphicObjects.TextGraphic(New Point(formerX, formerY), "F-R-T", TextFont, Color.Brown)
                        rackTextObject = textObject
                    Else
                        Dim TextFont As New Font(System.Drawing.FontFamily.GenericMonospace, oldWid / 3.2, FontStyle.Bold, GraphicsUnit.Pixel)
                        formerX = formerX - oldWid / 2 - 1
                        formerY = formerY - oldWid / 3
                        textObject = New GraphicObjects.TextGraphic(New Point(formerX, formerY), "F-R-T", TextFont, Color.Brown)
                        rackTextObject = textObject
                    End If
                End If

                ''''branch to front 1'''
                If racktype = 4 Then
                    If oldLen < oldWid Then
                        Dim TextFont As New Font(System.Drawing.FontFamily.GenericMonospace, oldLen / 3.2, FontStyle.Bold, GraphicsUnit.Pixel)
                        formerX = formerX - oldLen / 2 - 1
                        formerY = formerY - oldLen / 3
                        textObject = New GraphicObjects.TextGraphic(New Point(formerX, formerY), "B-R-T", TextFont, Color.Brown)
                        rackTextObject = textObject
                    Else
                        Dim TextFont As New Font(System.Drawing.FontFamily.GenericMonospace, oldWid / 3.2, FontStyle.Bold, GraphicsUnit.Pixel)
                        formerX = formerX - oldWid / 2 - 1
                        formerY = formerY - oldWid / 3
                        textObject = New GraphicObjects.TextGraphic(New Point(formerX, formerY), "B-R-T", TextFont, Color.Brown)
                        rackTextObject = textObject
                    End If
                End If
            End If
        Else
            ' A vertical row with flowdir 0 anchors the arrow on the left edge, slightly above
            ' mid-height, and passes the rack length as its size. Its rotation is left unset.
            If (flowdir = 0) Then
                formerX = formerX + 0
                formerY = formerY + wid / 2 - 0.04 * len
                dirObject = addArrow1(formerX, formerY, len, Color.Red)
                ' As in the horizontal branch, racktype 0 builds an "F-R" text but clears
                ' rackTextObject, so no label is kept.
                If racktype = 0 Then
                    Dim TextFont As New Font(System.Drawing.FontFamily.GenericMonospace, oldWid / 3, FontStyle.Bold, GraphicsUnit.Pixel)
                    formerX = formerX + oldLen / 2
                    formerY = formerY - oldWid / 2
                    textObject = New GraphicObjects.TextGraphic(New Point(formerX, formerY), "F-R", TextFont, Color.Black)
                    rackTextObject = Nothing

                End If
                ''''left bottom'''
                If racktype = 1 Then

                    ' Labels in this branch are rotated 90 degrees, so they are shifted right and
                    ' up by about half the font size to stay inside the rack.
                    If oldLen < oldWid Then
                        Dim TextFont As New Font(System.Drawing.FontFamily.GenericMonospace, oldLen / 2, FontStyle.Bold, GraphicsUnit.Pixel)
                        formerX = formerX + oldLen / 2 - 2
                        formerY = formerY - oldLen / 2 - 2
                        textObject = New GraphicObjects.TextGraphic(New Point(formerX, formerY), "F-T", TextFont, Color.Brown)
                        rackTextObject = textObject
                        rackTextObject.Rotation = 90
                    Else
                        Dim TextFont As New Font(System.Drawing.FontFamily.GenericMonospace, oldWid / 2, FontStyle.Bold, GraphicsUnit.Pixel)
                        formerX = formerX + oldWid / 2 - 2
                        formerY = formerY - oldWid / 2
                        textObject = New GraphicObjects.TextGraphic(New Point(formerX, formerY), "F-T", TextFont, Color.Brown)
                        rackTextObject = textObject
                        rackTextObject.Rotation = 90
                    End If

                End If

                ''''left bottom 1'''
                If racktype = 2 Then
                    If oldLen < oldWid Then
                        Dim TextFont As New Font(System.Drawing.FontFamily.GenericMonospace, oldLen / 3.2, FontStyle.Bold, GraphicsUnit.Pixel)
                        ' Three-part labels move right by the smaller side divided by 2.5 and not
                        ' by 2, matching their smaller 3.2 font divisor.
                        formerX = formerX + oldLen / 2.5 - 2
                        formerY = formerY - oldLen / 2
                        textObject = New GraphicObjects.TextGraphic(New Point(formerX, formerY), "F-R-T", TextFont, Color.Brown)
                        rackTextObject = textObject
                        rackTextObject.Rotation = 90
                    Else
                        Dim TextFont As New Font(System.Drawing.FontFamily.GenericMonospace, oldWid / 3.2, FontStyle.Bold, GraphicsUnit.Pixel)
                        formerX = formerX + oldWid / 2.5 - 2
                        formerY = formerY - oldWid / 2
                        textObject = New GraphicObjects.TextGraphic(New Point(formerX, formerY), "F-R-T", TextFont, Color.Brown)
                        rackTextObject = textObject
                        rackTextObject.Rotation = 90
                    End If
                End If

                ''''branch text left-top'''''

                If racktype = 4 Then
                    If oldLen < oldWid Then
                        Dim TextFont As New Font(System.Drawing.FontFamily.GenericMonospace, oldLen / 3.2, FontStyle.Bold, GraphicsUnit.Pixel)
                        formerX = formerX + oldLen / 2.5 - 2
                        formerY = formerY - oldLen / 2
                        textObject = New GraphicObjects.TextGraphic(New Point(formerX, formerY), "B-R-T", TextFont, Color.Brown)
                        rackTextObject = textObject
                        rackTextObject.Rotation = 90
                    Else
                        Dim TextFont As New Font(System.Drawing.FontFamily.GenericMonospace, oldWid / 3.2, FontStyle.Bold, GraphicsUnit.Pixel)
                        formerX = formerX + oldWid / 2.5 - 2
                        formerY = formerY - oldWid / 2
                        textObject = New GraphicObjects.TextGraphic(New Point(formerX, formerY), "B-R-T", TextFont, Color.Brown)
                        rackTextObject = textObject
                        rackTextObject.Rotation = 90
                    End If
                End If
            Else
                ' The opposite flow direction anchors the arrow at the middle of the right edge
                ' and rotates it 180, so it points back along the row.
                formerX = formerX + len
                formerY = formerY + wid / 2
                dirObject = addArrow1(formerX, formerY, len, Color.Red)
                Dim rackDirSign As Integer = 1
                dirObject.Rotation = 180 * rackDirSign
                If racktype = 0 Then
                    Dim TextFont As New Font(System.Drawing.FontFamily.GenericMonospace, oldWid / 3, FontStyle.Bold, GraphicsUnit.Pixel)
                    formerX = formerX - oldLen
                    formerY = formerY + oldWid / 2
                    textObject = New GraphicObjects.TextGraphic(New Point(formerX, formerY), "F-R", TextFont, Color.Black)
                    rackTextObject = Nothing

                End If
                ''''right top'''
                If racktype = 1 Then
                    If oldLen < oldWid Then
                        Dim TextFont As New Font(System.Drawing.FontFamily.GenericMonospace, oldLen / 2, FontStyle.Bold, GraphicsUnit.Pixel)
                        ' These labels are rotated 270, so the anchor moves left and down, where
                        ' the vertical branch with flowdir 0 moves right and up.
                        formerX = formerX - oldLen / 2
                        formerY = formerY + oldLen / 2
                        textObject = New GraphicObjects.TextGraphic(New Point(formerX, formerY), "F-T", TextFont, Color.Brown)
                        rackTextObject = textObject
                        rackTextObject.Rotation = 270

                    Else
                        Dim TextFont As New Font(System.Drawing.FontFamily.GenericMonospace, oldWid / 2, FontStyle.Bold, GraphicsUnit.Pixel)
                        formerX = formerX - oldWid / 2
                        formerY = formerY + oldWid / 2
                        textObject = New GraphicObjects.TextGraphic(New Point(formerX, formerY), "F-T", TextFont, Color.Brown)
                        rackTextObject = textObject
                        rackTextObject.Rotation = 270
                    End If
                End If

                ''''right top'''''

                If racktype = 2 Then
                    If oldLen < oldWid Then
                        Dim TextFont As New Font(System.Drawing.FontFamily.GenericMonospace, oldLen / 3.2, FontStyle.Bold, GraphicsUnit.Pixel)
                        formerX = formerX - oldLen / 3
                        formerY = formerY + oldLen / 2
                        textObject = New GraphicObjects.TextGraphic(New Point(formerX, formerY), "F-R-T", TextFont, Color.Brown)
                        rackTextObject = textObject
                        rackTextObject.Rotation = 270


                    Else
                        Dim TextFont As New Font(System.Drawing.FontFamily.GenericMonospace, oldWid / 3.2, FontStyle.Bold, GraphicsUnit.Pixel)
                        formerX = formerX - oldWid / 3
                        formerY = formerY + oldWid / 2
                        textObject = New GraphicObjects.TextGraphic(New Point(formerX, formerY), "F-R-T", TextFont, Color.Brown)
                        rackTextObject = textObject
                        rackTextObject.Rotation = 270
                    End If
                End If

                ''''right bottom'''''

                If racktype = 4 Then
                    If oldLen < oldWid Then
                        Dim TextFont As New Font(System.Drawing.FontFamily.GenericMonospace, oldLen / 3.2, FontStyle.Bold, GraphicsUnit.Pixel)
                        formerX = formerX - oldLen / 3
                        formerY = formerY + oldLen / 2
                        textObject = New GraphicObjects.TextGraphic(New Point(formerX, formerY), "B-R-T", TextFont, Color.Brown)
                        rackTextObject = textObject
                        rackTextObject.Rotation = 270



                    Else
                        Dim TextFont As New Font(System.Drawing.FontFamily.GenericMonospace, oldWid / 3.2, FontStyle.Bold, GraphicsUnit.Pixel)
                        formerX = formerX - oldWid / 3
                        formerY = formerY + oldWid / 2
                        textObject = New GraphicObjects.TextGraphic(New Point(formerX, formerY), "B-R-T", TextFont, Color.Brown)
                        rackTextObject = textObject
                        rackTextObject.Rotation = 270
                    End If
                End If

            End If
        End If
        ' Shared tags go on last, after every branch has settled which arrow and label objects
        ' exist. Count links both back to this row.
        dirObject.Type = "GRID"
        ' rackTextObject is Nothing for racktype 0, so the label properties are set only when a
        ' label exists.
        If (rackTextObject IsNot Nothing) Then
            rackTextObject.Type = "GRID"
            rackTextObject.Count = count
            rackTextObject.Name = "racktext"
        End If
        rackObject(count).textObject = rackTextObject
        dirObject.Count = count
        dirObject.Name = "rackdir"

        ' For racktype 3 the arrow is built but neither stored nor drawn, so that row type shows
        ' only its "B-T" label.
        If racktype = 3 Then
            rackObject(count).dirObject = Nothing
        Else
            rackObject(count).dirObject = dirObject
            DesignSurface1.drawingObjects.Add(dirObject)
        End If

        ' The label is added to the drawing list after the arrow, so it appears after the arrow in
        ' drawingObjects.
        If (rackTextObject IsNot Nothing) Then
            DesignSurface1.drawingObjects.Add(rackTextObject)
            DesignSurface1.Invalidate()
        End If
        DesignSurface1.Invalidate()
        ' Selecting the outer rack rectangle leaves the new row selected, not one of its parts.
        DesignSurface1.SelectedObject = rackObject(count).rackGraphicobject
    End Sub
End Class
