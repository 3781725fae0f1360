' Builds the shapes for cables, cracs and blocks on DesignSurface1 and records them in the form's
' shared state. Each method makes a graphic, sets its line and fill, stamps Name, Type and Count,
' adds it to drawingObjects and invalidates the surface so it repaints. Me.gObject is overwritten
' with each new main shape, and that shape becomes the surface's selected object. Cable and crac
' graphics are also kept in the cableObject and crackObject arrays, using the caller's count as
' the index. createCrackObject reads FlowType and Frontflowdir from crackObject(cnt), so that
' entry must be filled in before the call.
Option Strict Off
Option Explicit On
Imports Microsoft.VisualBasic.Compatibility
Imports System.Windows.Forms
Imports VB = Microsoft.VisualBasic
Imports Microsoft.Win32
Imports System
Imports System.Xml.Schema
Imports System.Xml.XPath
Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.Drawing.Drawing2D
Imports System.Drawing.Printing
Imports System.Resources
Imports System.Runtime

Imports Microsoft.VisualBasic.FileIO.FileSystem
Imports Welvoro.RsfModClass
Imports PriroLio.GraphicObjects
Imports PriroLio.GraphicObjects.GraphicObject
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Runtime.Serialization.Formatters.Soap
Partial Public Class MainWindow

    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Draws a filled rectangle with its corner at (x, y), len wide and wid high, with a green
    ''' outline one fifth of line_width. cableObject must already have an element at index count.
    ''' </summary>
    Public Sub createCableObject(ByVal x As Double, ByVal y As Double, ByVal len As Double, ByVal wid As Double, ByVal clr As Drawing.Color, ByVal Name As String, ByVal count As Integer)
        Dim rec As New RectangleGraphic(x, y, len, wid)
        rec.LineWidth = line_width / 5
        rec.LineColor = Color.Green
        rec.Fill = True
        rec.FillColor = clr
        ' The Contains check adds the CABLE CUTOUT entry to the editor type list only once,
        ' however many cables are created.
        If editobjTypeInput.Items.Contains("CABLE CUTOUT") = False Then
            editobjTypeInput.Items.Add("CABLE CUTOUT")
        End If
        Me.gObject = rec
        Me.gObject.Name = Name
        Me.gObject.Type = "CABLE"
        Me.gObject.Count = count
        Me.DesignSurface1.drawingObjects.Add(Me.gObject)
        Me.DesignSurface1.SelectedObject = Me.gObject
        DesignSurface1.Invalidate()
        ' The cable entry at count ends up pointing at the same graphic that was just added to the
        ' surface and selected.
        cableObject(count).cablegraphicobject = Me.gObject
    End Sub
    Public Sub DrawNewArc()

    End Sub
    ''' <summary>
    ''' Draws the crac rectangle and then its extras. status and coil choose between an "F" letter
    ''' with a diagonal line and a "C" letter with a diagonal line. recObj and maketext are tagged
    ''' and added, dirobject is rotated when vane is set, and a flow arrow is added when FlowType is
    ''' 1 or 2. Every extra is tagged GRID with cnt.
    ''' </summary>
    Public Sub createCrackObject(ByVal x As Double, ByVal y As Double, ByVal len As Double, ByVal wid As Double, ByVal clr As System.Drawing.Color, ByVal name As String, ByVal status As Integer, ByVal circ As GraphicObject, ByVal vane As Boolean, ByVal dirobject As GraphicObject, ByVal direction As String, ByVal tur As GraphicObject, ByVal cnt As Integer, ByVal recObj As GraphicObject, ByVal maketext As GraphicObject, ByVal coil As Boolean, ByVal byvalflowtype As Integer)

        ' The arrow is cleared first, so a FlowType other than 1 or 2 leaves no arrow from an
        ' earlier call in this entry.
        crackObject(cnt).arrow = Nothing
        ' cx and cy start at the rectangle's corner and are moved below to where the flow arrow is
        ' anchored.
        Dim cx As Object = x
        Dim cy As Object = y
        Dim rec As New RectangleGraphic(x, y, len, wid)
        rec.LineColor = Color.Gray
        rec.LineWidth = line_width / 5

        rec.Fill = True
        rec.FillColor = clr
        Me.gObject = rec
        Me.gObject.Name = name
        Me.gObject.Type = "CRAC"
        Me.gObject.Count = cnt
        Me.DesignSurface1.drawingObjects.Add(Me.gObject)
        Me.DesignSurface1.SelectedObject = Me.gObject
        DesignSurface1.Invalidate()
        ' A status of 0 clears the fan overlays. Any other status draws the "F" letter and its
        ' diagonal line.
        If status = 0 Then
            crackObject(cnt).ln1 = Nothing
            crackObject(cnt).ln2 = Nothing
            crackObject(cnt).cross_fan = Nothing
            crackObject(cnt).text = Nothing
        Else
            Dim txt As New TextGraphic

            Dim crb As Font
            ' The font size is half the shorter side, so the letter fits. For example, len 40 and
            ' wid 100 give a 20-pixel font.
            If len < wid Then
                crb = New System.Drawing.Font(
                              FontFamily.GenericMonospace,
                              CType(len / 2, Single),
                              FontStyle.Bold,
                                GraphicsUnit.Pixel)
            Else
                crb = New System.Drawing.Font(
                             FontFamily.GenericMonospace,
                             CType(wid / 2, Single),
                             FontStyle.Bold,
                               GraphicsUnit.Pixel)
            End If




            ' A tall box (len < wid) places the letter len/3 in and wid/2 - len/4 down. At x=0,
            ' y=0, len=40, wid=100 that is (13.3, 40). A wide box uses len/2.5 and wid/4, so
            ' len=100, wid=40 gives (40, 10).
            If (len < wid) Then

                txt = New TextGraphic(x, y, "F", crb, Color.Blue)
                txt.X = txt.X + len / 3
                txt.Y = txt.Y + wid / 2 - len / 4
            Else
                txt = New TextGraphic(x, y, "F", crb, Color.Blue)
                txt.X = txt.X + len / 2.5
                txt.Y = txt.Y + wid / 4
            End If
            ' The GRID type, the fixed name and cnt let this overlay be told apart from the main
            ' CRAC shape and matched to its crac.
            Dim statusObject = CType(txt, GraphicObject)
            statusObject.Type = "GRID"
            statusObject.Name = "status_crac"
            statusObject.Count = cnt
            Me.DesignSurface1.drawingObjects.Add(statusObject)
            DesignSurface1.Invalidate()
            Me.crackObject(cnt).text = statusObject

            ' The line runs from the top-left corner to the bottom-right corner. Its red
            ' constructor color is replaced by blue on the next line.
            Dim cross = New LineGraphic(x, y, x + len, y + wid, line_width / 5, Color.Red)
            cross.LineColor = Color.Blue
            cross.LineWidth = line_width / 5
            Dim cr_fan = CType(cross, GraphicObject)
            cr_fan.Type = "GRID"
            cr_fan.Name = "cross_fan"
            cr_fan.Count = cnt
            crackObject(cnt).cross_fan = cr_fan

            Me.DesignSurface1.drawingObjects.Add(cr_fan)
            DesignSurface1.Invalidate()
        End If


        '***********************************************************
        'text for coil status
        If status = 0 Then
            ' The "C" overlay is drawn only when status is 0 and coil is False. A True coil clears
            ' both coil references instead.
            If coil = True Then
                crackObject(cnt).coilstatObject = Nothing
                crackObject(cnt).cross_coil = Nothing
            Else

                Dim txt As New TextGraphic

                Dim crb As Font
                If len < wid Then
                    crb = New System.Drawing.Font(
                              FontFamily.GenericMonospace,
                              CType(len / 2, Single),
                              FontStyle.Bold,
                                GraphicsUnit.Pixel)
                Else
                    crb = New System.Drawing.Font(
                             FontFamily.GenericMonospace,
                             CType(wid / 2, Single),
                             FontStyle.Bold,
                               GraphicsUnit.Pixel)
                End If




                ' The "C" uses the same font size and position as the "F", so it lands on the same
                ' spot.
                If (len < wid) Then

                    txt = New TextGraphic(x, y, "C", crb, Color.Blue)
                    txt.X = txt.X + len / 3
                    txt.Y = txt.Y + wid / 2 - len / 4
                Else
                    txt = New TextGraphic(x, y, "C", crb, Color.Blue)
                    txt.X = txt.X + len / 2.5
                    txt.Y = txt.Y + wid / 4
                End If
                Dim statusObject = CType(txt, GraphicObject)
                statusObject.Type = "GRID"
                statusObject.Name = "status_coil"
                statusObject.Count = cnt
                Me.DesignSurface1.drawingObjects.Add(statusObject)
                DesignSurface1.Invalidate()
                crackObject(cnt).coilstatObject = statusObject

                Dim cross = New LineGraphic(x, y, x + len, y + wid, line_width / 5, Color.Red)
                cross.LineColor = Color.Blue
                cross.LineWidth = line_width / 5
                Dim cr_coil = CType(cross, GraphicObject)
                cr_coil.Type = "GRID"
                cr_coil.Name = "cross_coil"
                cr_coil.Count = cnt
                crackObject(cnt).cross_coil = cr_coil

                Me.DesignSurface1.drawingObjects.Add(cr_coil)
                DesignSurface1.Invalidate()
            End If
        Else
            ' A nonzero status has already drawn the "F" overlay in that spot, so the coil
            ' overlays are cleared. The two letters never appear together.
            crackObject(cnt).coilstatObject = Nothing
            crackObject(cnt).cross_coil = Nothing

        End If

        '**********************************************************


        If (Not maketext Is Nothing) Then
            ' maketext is optional. When it is given, it is tagged here and added to the surface
            ' only after rec1.
            maketext.Type = "GRID"
            maketext.Name = "cracmake"
            maketext.Count = cnt
        End If

        ' recObj is tagged without a Nothing check, so the caller must always pass it.
        Dim rec1 As GraphicObject
        rec1 = recObj
        rec1.Type = "GRID"
        rec1.Name = "crackrec"
        rec1.Count = cnt
        ' The FlowType checked here comes from crackObject(cnt). A value of 1 keeps rec1 off the
        ' surface and clears recObject. Any other value adds rec1.
        If (crackObject(cnt).FlowType <> 1) Then
            Me.DesignSurface1.drawingObjects.Add(rec1)
            DesignSurface1.Invalidate()
        Else
            crackObject(cnt).recObject = Nothing
        End If
        If (Not maketext Is Nothing) Then
            Me.DesignSurface1.drawingObjects.Add(maketext)
            DesignSurface1.Invalidate()
        End If

        ' With vane set, dirobject is turned to match direction and added to the surface. A
        ' direction that matches none of the four strings leaves its Rotation as it was, but it is
        ' still added.
        If vane = True Then

            Dim rotateObj As GraphicObject
            rotateObj = dirobject

            If (Not rotateObj Is Nothing) Then
                ' The direction strings here are lowercase ("+x", "-x", "+z", "-z") and map to 0,
                ' 180, 90 and 270 degrees.
                If (direction = "+x") Then
                    rotateObj.Rotation = 0
                End If
                If (direction = "-x") Then
                    rotateObj.Rotation = 180

                End If
                If (direction = "+z") Then
                    rotateObj.Rotation = 90

                End If
                If (direction = "-z") Then
                    rotateObj.Rotation = 270


                End If
                rotateObj.Type = "GRID"
                rotateObj.Name = "crackarrow"
                rotateObj.Count = cnt
                Me.DesignSurface1.drawingObjects.Add(rotateObj)
                DesignSurface1.Invalidate()
            End If

        End If

        '*******************************************





        '**********************************************************************
        'flow Direction


        If (crackObject(cnt).FlowType = 1) Then
            ' The arrow starts at the midpoint of the side the flow enters, and its length is half
            ' the rectangle's extent in that axis. For x=10, y=20, len=40, wid=30: +X gives (10,
            ' 35) with length 20, -X gives (50, 35), +Z gives (30, 20) with length 15, and -Z
            ' gives (30, 50). Frontflowdir must be one of these four uppercase values, because the
            ' arrow is used below without a Nothing check.
            Dim crackArrow As GraphicObjects.GraphicObject = Nothing
            If crackObject(cnt).Frontflowdir = "+X" Then
                cx = cx
                cy = cy + wid * 0.5
                crackArrow = addArrow1(cx, cy, 0.5 * len, Drawing.Color.Red, -1)
                crackArrow.Rotation = 0

            End If
            If crackObject(cnt).Frontflowdir = "-X" Then
                cx = cx + len
                cy = cy + wid * 0.5
                crackArrow = addArrow1(cx, cy, 0.5 * len, Drawing.Color.Red, -1)
                crackArrow.Rotation = 180
            End If
            If crackObject(cnt).Frontflowdir = "+Z" Then
                cx = cx + len * 0.5
                cy = cy
                crackArrow = addArrow1(cx, cy, 0.5 * wid, Drawing.Color.Red, -1)
                crackArrow.Rotation = 90
            End If
            If crackObject(cnt).Frontflowdir = "-Z" Then
                cx = cx + len * 0.5
                cy = cy + wid
                crackArrow = addArrow1(cx, cy, 0.5 * wid, Drawing.Color.Red, -1)
                crackArrow.Rotation = 270
            End If

            ' The arrow's Type and Name are set through the crackObject entry after it has been
            ' added to drawingObjects. Count is not set on the arrow.
            crackObject(cnt).arrow = crackArrow
            Me.DesignSurface1.drawingObjects.Add(crackArrow)
            crackObject(cnt).arrow.Type = "GRID"
            crackObject(cnt).arrow.Name = "crackdir"
            DesignSurface1.Invalidate()
        End If

        ' FlowType 2 builds the same arrow as FlowType 1. The difference is that the rectangle
        ' from recObj was added to the surface above.
        If (crackObject(cnt).FlowType = 2) Then
            Dim crackArrow As GraphicObjects.GraphicObject = Nothing



            If crackObject(cnt).Frontflowdir = "+X" Then
                cx = cx
                cy = cy + wid * 0.5
                crackArrow = addArrow1(cx, cy, 0.5 * len, Drawing.Color.Red, -1)
                crackArrow.Rotation = 0

            End If
            If crackObject(cnt).Frontflowdir = "-X" Then
                cx = cx + len
                cy = cy + wid * 0.5
                crackArrow = addArrow1(cx, cy, 0.5 * len, Drawing.Color.Red, -1)
                crackArrow.Rotation = 180
            End If
            If crackObject(cnt).Frontflowdir = "+Z" Then
                cx = cx + len * 0.5
                cy = cy
                crackArrow = addArrow1(cx, cy, 0.5 * wid, Drawing.Color.Red, -1)
                crackArrow.Rotation = 90
            End If
            If crackObject(cnt).Frontflowdir = "-Z" Then
                cx = cx + len * 0.5
                cy = cy + wid
                crackArrow = addArrow1(cx, cy, 0.5 * wid, Drawing.Color.Red, -1)
                crackArrow.Rotation = 270
            End If
            crackObject(cnt).arrow = crackArrow
            Me.DesignSurface1.drawingObjects.Add(crackArrow)
            crackObject(cnt).arrow.Type = "GRID"
            crackObject(cnt).arrow.Name = "crackdir"
            DesignSurface1.Invalidate()
        End If
        '**************************************************************

    End Sub
    ''' <summary>
    ''' Builds a block shape chosen by type: a rectangle for cub, an ellipse or rectangle for cyl,
    ''' and a polygon for poly. x and y are shifted by Origin_x and Origin_y, except for irregular
    ''' polygon points. inPlenum gives the shape a yellow outline and a Rotation of 360.
    ''' </summary>
    Public Sub createBlockObject(ByVal x As Double, ByVal y As Double, ByVal len As Double, ByVal wid As Double, ByVal clr As System.Drawing.Color, ByVal type As Integer, ByVal Name As String, ByVal num As Integer, ByVal rir As Integer, ByVal pts2() As PointF, ByVal vert As Boolean, ByVal plane As Integer, ByVal inPlenum As Boolean)

        'add block to editobjTypeInput if not present
        If editobjTypeInput.Items.Contains("BLOCK") = False Then
            editobjTypeInput.Items.Add("BLOCK")
        End If
        ' A cub block is a filled rectangle with a salmon outline.
        If type = [CType].cub Then
            Dim rec As New RectangleGraphic(x + Origin_x, y + Origin_y, len, wid)
            rec.LineWidth = line_width / 5
            rec.LineColor = Color.Salmon
            rec.Fill = True
            rec.FillColor = clr
            ' A Rotation of 360 is a full turn. Together with the yellow outline, it is how
            ' in-plenum blocks are set apart in every branch.
            If inPlenum = True Then
                rec.Rotation = 360
                rec.LineColor = Color.Yellow
            End If
            Dim rect As Rectangle = New Rectangle(0, 0, 100, 100)
            Me.gObject = rec
        End If
        If type = [CType].cyl Then

            ' A vertical cylinder is drawn as an ellipse sized len by wid. A horizontal one is
            ' drawn as a rectangle when plane is 0 or 1, and the two plane branches build the same
            ' rectangle.
            If vert = True Then
                Dim cir As New EllipseGraphic(x + Origin_x, y + Origin_y, len, wid)
                cir.LineWidth = line_width / 5
                cir.LineColor = Color.Salmon
                If inPlenum = True Then
                    cir.Rotation = 360
                    cir.LineColor = Color.Yellow
                End If
                cir.Fill = True
                cir.FillColor = clr
                Me.gObject = cir
            Else

                If plane = 0 Then

                    Dim rec As New RectangleGraphic(x + Origin_x, y + Origin_y, len, wid)
                    rec.LineWidth = line_width / 5
                    rec.LineColor = Color.Salmon
                    If inPlenum = True Then
                        rec.Rotation = 360
                        rec.LineColor = Color.Yellow
                    End If
                    rec.Fill = True
                    rec.FillColor = clr

                    Dim rect As Rectangle = New Rectangle(0, 0, 100, 100)
                    Me.gObject = rec

                End If
                If plane = 1 Then

                    Dim rec As New RectangleGraphic(x + Origin_x, y + Origin_y, len, wid)
                    rec.LineWidth = line_width / 5
                    rec.LineColor = Color.Salmon
                    If inPlenum = True Then
                        rec.Rotation = 360
                        rec.LineColor = Color.Yellow
                    End If
                    rec.Fill = True
                    rec.FillColor = clr

                    Dim rect As Rectangle = New Rectangle(0, 0, 100, 100)
                    Me.gObject = rec

                End If

            End If

        End If
        'reg poly or irreg
        If type = [CType].poly Then
            ' A regular polygon is traced side by side from the shifted corner. Each side has
            ' length len and turns 2π/num from the one before. With num=4, len=10 and a corner at
            ' (0,0), the points are (0,0), (10,0), (10,10) and (0,10), and the polygon closes the
            ' last side. num must be at least 1, because pts(0) is always set.
            If rir = 0 Then
                Dim pts(num - 1) As System.Drawing.PointF
                x = x + Origin_x
                y = y + Origin_y
                pts(0).X = x
                pts(0).Y = y
                For k As Integer = 1 To num - 1
                    Dim theta As Double = (k - 1) * 2 * Math.PI / num
                    pts(k).X = pts(k - 1).X + len * Math.Cos(theta)
                    pts(k).Y = pts(k - 1).Y + len * Math.Sin(theta)
                Next
                Dim poly As New PolygonGraphic(Pens.Salmon, pts)
                poly.Fill = True
                poly.FillColor = clr
                poly.LineColor = Color.Salmon
                poly.LineWidth = line_width / 5
                If inPlenum = True Then
                    poly.Rotation = 360
                    poly.LineColor = Color.Yellow
                End If
                Me.gObject = poly
                Me.gObject.polygon = True

            End If
            ' An irregular polygon uses pts2 exactly as given, with no Origin_x/Origin_y shift.
            ' Its pen is SaddleBrown, and its line color is then set to salmon.
            If rir = 1 Then
                Dim poly As New PolygonGraphic(Pens.SaddleBrown, pts2)
                poly.Fill = True
                poly.FillColor = clr
                poly.LineColor = Color.Salmon
                If inPlenum = True Then
                    poly.Rotation = 360
                    poly.LineColor = Color.Yellow
                End If
                Me.gObject = poly
                poly.LineWidth = line_width / 5
                Me.gObject.polygon = True
            End If
        End If

        ' All block shapes share these final steps: they are typed BLOCK, added and selected.
        ' Unlike cables and cracs, no Count is set.
        Me.gObject.Name = Name
        Me.gObject.Type = "BLOCK"
        Me.DesignSurface1.drawingObjects.Add(Me.gObject)
        Me.DesignSurface1.SelectedObject = Me.gObject

        DesignSurface1.Invalidate()

    End Sub
End Class
