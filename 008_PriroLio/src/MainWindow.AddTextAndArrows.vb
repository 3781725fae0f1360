' Builds drawable objects for the main window: a bold monospace "PDU" text label and filled
' seven-point arrow polygons. Each function only constructs and returns its object, so the caller
' decides where it is drawn. Sizes come from the class-level convertGraphLength and line_width
' values.
Imports PriroLio.GraphicObjects

Partial Public Class MainWindow
    Inherits System.Windows.Forms.Form


    Public Function addText(ByVal x As Double, ByVal y As Double) As GraphicObjects.GraphicObject

        Dim gra As TextGraphic
        ' The font height is one graph unit converted to pixels by convertGraphLength.
        Dim font As New Font(FontFamily.GenericMonospace, 1 * convertGraphLength, FontStyle.Bold, GraphicsUnit.Pixel)
        ' The Double coordinates are converted to Integer for Point, so the label is anchored at
        ' whole pixels.
        gra = New GraphicObjects.TextGraphic(New System.Drawing.Point(x, y), "PDU", font, Color.GreenYellow)
        Return gra
    End Function

    Public Function addArrow(ByVal x As Double, ByVal y As Double, ByVal wid As Double, ByVal len As Double, ByVal rot As String) As GraphicObjects.GraphicObject

        ' The arrow starts at the box centre, and its unit is a tenth of the shorter side. For
        ' example, wid 40 and len 100 move x by 50 and y by 20, and the unit becomes 4.
        If wid > len Then
            x = x + 0.5 * len
            y = y + 0.5 * wid
            wid = 0.1 * len
        Else
            x = x + 0.5 * len
            y = y + 0.5 * wid
            wid = 0.1 * wid
        End If


        ' Seven points trace a right-pointing arrow: a shaft from 0.2 to 0.8 units, then a head
        ' from -0.5 to 1.5 units. The tip is at x + 3.5 units, so with a unit of 4 it lies 14 past
        ' the centre.
        Dim pts() As PointF = {New PointF(x, y + 0.2 * wid), New PointF(x + 1.5 * wid, y + 0.2 * wid), New PointF(x + 1.5 * wid, y - 0.5 * wid), New PointF(x + 3.5 * wid, y + 0.5 * wid), _
                               New PointF(x + 1.5 * wid, y + 1.5 * wid), New PointF(x + 1.5 * wid, y + 0.8 * wid), New PointF(x, y + 0.8 * wid)}
        Dim polygon As New PolygonGraphic(Pens.Blue, pts)
        polygon.Fill = True
        polygon.FillColor = Color.Yellow
        polygon.LineColor = Color.Yellow
        ' The outline is a fifth of the shared line width.
        polygon.LineWidth = line_width / 5

        Return polygon


    End Function
    Public Function addArrow1(ByVal x As Double, ByVal y As Double, ByVal wid As Double, ByVal clr As Color) As GraphicObjects.GraphicObject
        ' Unlike addArrow, x and y are the tail position itself with no centring. The shaft is
        ' thinner (0.4 to 0.6 units) and the tip is farther out, at 8 units.
        wid = 0.1 * wid
        Dim pts() As PointF = {New PointF(x, y + 0.4 * wid), New PointF(x + 6 * wid, y + 0.4 * wid), New PointF(x + 6 * wid, y - 0.8 * wid), New PointF(x + 8 * wid, y + 0.5 * wid), _
                               New PointF(x + 6 * wid, y + 1.8 * wid), New PointF(x + 6 * wid, y + 0.6 * wid), New PointF(x, y + 0.6 * wid)}
        Dim polygon As New PolygonGraphic(Pens.Blue, pts)
        polygon.Fill = True
        polygon.FillColor = Color.Green
        polygon.LineColor = Color.Green
        polygon.LineWidth = line_width / 5

        Return polygon
    End Function

    ''' <summary>
    ''' Draws the same shape as the four-argument overload and differs only in its green-yellow fill
    ''' and outline.
    ''' </summary>
    Public Function addArrow1(ByVal x As Double, ByVal y As Double, ByVal wid As Double, ByVal clr As Color, ByVal id As Integer) As GraphicObjects.GraphicObject
        wid = 0.1 * wid
        Dim pts() As PointF = {New PointF(x, y + 0.4 * wid), New PointF(x + 6 * wid, y + 0.4 * wid), New PointF(x + 6 * wid, y - 0.8 * wid), New PointF(x + 8 * wid, y + 0.5 * wid), _
                               New PointF(x + 6 * wid, y + 1.8 * wid), New PointF(x + 6 * wid, y + 0.6 * wid), New PointF(x, y + 0.6 * wid)}
        Dim polygon As New PolygonGraphic(Pens.Blue, pts)
        polygon.Fill = True
        polygon.FillColor = Color.GreenYellow
        polygon.LineColor = Color.GreenYellow
        polygon.LineWidth = line_width / 5

        Return polygon
    End Function
End Class
