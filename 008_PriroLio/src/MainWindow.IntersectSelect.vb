' Tests whether a region reaches into the space around the room on the design surface. Four bands
' are built from the room's position and size: tall ones above and below, and narrow ones to the
' right and left, each trimmed to the region's bounds. The region is intersected with each band in
' turn, and the first non-empty overlap returns True.
Imports System
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Linq
Imports System.Windows.Forms
Imports PriroLio.GraphicObjects

Partial Public Class MainWindow
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Set to False only when no band overlaps the region; a True result leaves its earlier value.
    ''' </summary>
    Private out_room As Boolean
    Public Function intersect_select(ByVal reg1 As Region) As Boolean ' intersect in room or not
        Dim grfx As Graphics, reg(4) As Region, i As Integer
        Dim gp As New Drawing2D.GraphicsPath, in_room As Boolean = False
        grfx = DesignSurface1.CreateGraphics
        gp.Reset()
        ' Each zone is cut to the bounds of reg1 before the regions meet, as in intersect, so the
        ' region stays small enough for the graphics library to combine.
        Dim box As RectangleF = reg1.GetBounds(grfx)
        ' Example: a room at X=10, Y=20 with size 2 by 3 gives a band from x -90 to 110 and y -130
        ' to 20, ending at the room's top edge.
        Dim x As Double = roomGraphicobject.X - 50 * roomGraphicobject.Width
        Dim y As Double = roomGraphicobject.Y - 50 * roomGraphicobject.Height
        Dim rr As RectangleGraphic = New RectangleGraphic(x, y, 100 * roomGraphicobject.Width, 50 * roomGraphicobject.Height)
        gp.AddRectangle(clipToBox(New Rectangle(CInt(x), CInt(y), CInt(100 * roomGraphicobject.Width), CInt(50 * roomGraphicobject.Height)), box))
        reg(0) = New Region(gp)

        x = roomGraphicobject.X + roomGraphicobject.Width
        y = roomGraphicobject.Y
        rr = New RectangleGraphic(x, y, 50 * roomGraphicobject.Width, 5 * roomGraphicobject.Height)
        ' The path is never reset, so each region holds every band added so far, and reg(3) covers
        ' all four.
        gp.AddRectangle(clipToBox(New Rectangle(CInt(x), CInt(y), CInt(50 * roomGraphicobject.Width), CInt(5 * roomGraphicobject.Height)), box))
        reg(1) = New Region(gp)

        x = roomGraphicobject.X - 50 * roomGraphicobject.Width
        y = roomGraphicobject.Y + roomGraphicobject.Height
        gp.AddRectangle(clipToBox(New Rectangle(CInt(x), CInt(y), CInt(100 * roomGraphicobject.Width), CInt(50 * roomGraphicobject.Height)), box))
        reg(2) = New Region(gp)
        x = roomGraphicobject.X - 50 * roomGraphicobject.Width
        y = roomGraphicobject.Y

        gp.AddRectangle(clipToBox(New Rectangle(CInt(x), CInt(y), CInt(50 * roomGraphicobject.Width), CInt(5 * roomGraphicobject.Height)), box))
        reg(3) = New Region(gp)
        Try
        ' reg has five slots but only 0 to 3 are filled, so the loop stops at Length - 2.
        ' Intersect changes reg(i), not reg1.
        For i = 0 To reg.Length - 2
            reg(i).Intersect(reg1)
            If reg(i).IsEmpty(grfx) Then
                in_room = False
            Else
                ' Returning here skips the out_room update, while the Finally block still runs.
                Return True
            End If
        Next
        out_room = in_room
        Return in_room
        Finally
            ' The graphics object, the path and the four regions are released on every exit.
            grfx.Dispose()
            gp.Dispose()
            For i = 0 To reg.Length - 2
                reg(i).Dispose()
            Next
        End Try
    End Function

End Class
