' Builds one axis-aligned rectangle enclosing every selected graphic object and returns it as a
' dark red rectangle graphic, or Nothing when the selection is empty. Each selected object writes
' its own left, top, right and bottom into four parallel arrays at its selection index, and the
' combined box is then taken from the smallest left/top and largest right/bottom.
Imports System.Drawing.Text
Imports System.Xml.Serialization
Imports System.Runtime.Serialization.Formatters.Soap
Imports PriroLio.SharedClass
Imports GraphicObjects.Adapter

Partial Public Class MainWindow
    Inherits System.Windows.Forms.Form

    Public Function findtheBBox() As PriroLio.GraphicObjects.GraphicObject
        Dim bbox As PriroLio.GraphicObjects.GraphicObject = Nothing
        Dim i As Integer
        Dim x1(), x2(), y1(), y2() As Integer

        ' With no selection nothing is built and the function returns Nothing.
        If mselectedobject.Count > 0 Then
            ReDim x1(mselectedobject.Count - 1)
            ReDim x2(mselectedobject.Count - 1)
            ReDim y1(mselectedobject.Count - 1)
            ReDim y2(mselectedobject.Count - 1)

            Dim compoundRegion As New Region()

            For i = 0 To mselectedobject.Count - 1

                ' A polygon's extent comes from its points: the coordinates are converted to
                ' integers, sorted, and the first and last entries give its minimum and maximum.
                If mselectedobject(i).polygon = True Then
                    Dim item As PriroLio.GraphicObjects.GraphicObject = mselectedobject(i)
                    Dim pts() As PointF = item.pts
                    Dim tempX(pts.Length - 1), tempY(pts.Length - 1) As Integer
                    Dim t As Integer
                    For t = 0 To pts.Length - 1
                        tempX(t) = CType(pts(t).X, Integer)
                        tempY(t) = CType(pts(t).Y, Integer)
                    Next

                    Array.Sort(tempX)
                    Array.Sort(tempY)
                    x1(i) = tempX(0)
                    y1(i) = tempY(0)
                    x2(i) = tempX(tempX.Length - 1)
                    y2(i) = tempY(tempY.Length - 1)

                ElseIf mselectedobject(i).line = True Then

                    x1(i) = mselectedobject(i).X
                    y1(i) = mselectedobject(i).Y

                    ' A line with zero width or height is given 0.25 * convertGraphLength on that
                    ' axis, so a horizontal or vertical line still yields a box with some size.
                    If mselectedobject(i).Width = 0.0 Then
                        x2(i) = mselectedobject(i).X + (0.25 * convertGraphLength)
                    Else
                        x2(i) = mselectedobject(i).X + mselectedobject(i).Width
                    End If

                    If mselectedobject(i).Height = 0.0 Then
                        y2(i) = mselectedobject(i).Y + (0.25 * convertGraphLength)
                    Else
                        y2(i) = mselectedobject(i).Y + mselectedobject(i).Height
                    End If
                Else
                    x1(i) = mselectedobject(i).X
                    y1(i) = mselectedobject(i).Y
                    x2(i) = mselectedobject(i).X + mselectedobject(i).Width
                    y2(i) = mselectedobject(i).Y + mselectedobject(i).Height
                End If

            Next i
            compoundRegion.Dispose()

            ' Each array is sorted on its own because only the extremes matter. After the
            ' reversal, index 0 of x2 and y2 holds the maximum. For example, x1 {5,2} and x2
            ' {9,14} give a left of 2 and a width of 14 - 2 = 12.
            Array.Sort(x1)
            Array.Sort(y1)
            Array.Sort(x2)
            Array.Sort(y2)

            Array.Reverse(x2)
            Array.Reverse(y2)

            Dim bboxGraphic As GraphicObjects.RectangleGraphic = New GraphicObjects.RectangleGraphic(x1(0), y1(0), x2(0) - x1(0), y2(0) - y1(0))
            bboxGraphic.LineColor = Color.DarkRed
            bboxGraphic.Rotation = 360.0F
            ' The stroke width is divided by the zoom, so at zoom 2 a line_width of 2 becomes 1.
            bboxGraphic.LineWidth = line_width / Me.DesignSurface1.Zoom

            Dim boxInGroup As PriroLio.GraphicObjects.GraphicObject = bboxGraphic

            bbox = bboxGraphic

        Else
            bbox = Nothing
        End If

        Return bbox

    End Function
End Class
