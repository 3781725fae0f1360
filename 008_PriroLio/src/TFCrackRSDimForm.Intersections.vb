' Checks whether a candidate rectangle, passed in as a Region, overlaps anything it may not
' overlap on the form's drawing planes, and converts entered lengths to inches. Each intersect_
' function first builds four strips that border a central box on its top, right, bottom and left
' sides. It then builds one rectangle per inlet or outlet, except the one at index s, with every
' offset and size passed through returntoInch. Each region is intersected in turn with the
' candidate, and the first non-empty result returns True; if none overlaps, the result is False.
' The functions differ only in which box dimensions and which inlet or outlet arrays they read,
' and each passes its Graphics, path and region array to release_regions before returning.
Partial Public Class TFCrackRSDimForm
    Inherits Form


    ''' <summary>
    ''' The box here spans crHgh across and crwid down from the origin. For example, with crHgh = 10
    ''' and crwid = 4, a candidate covering x 8..12 and y 1..3 touches reg(1), which covers x
    ''' 10..20, so the result is True. Areas diagonal to the box's corners belong to no strip, so a
    ''' candidate that lies only there is not reported.
    ''' </summary>
    Public Function intersect_inlet(ByVal reg1 As Region, ByVal s As Integer) As Boolean

        ' The inlet count is read once, and it fixes both the array size and the loop bound below.
        Dim n_reg As Integer = inlet_num ' CracInletSpeciModule.inlet_num

        ' The array holds 5 + n_reg slots: indices 0-3 are the border strips and 4..3+n_reg are
        ' the inlets. The last slot is never filled, which is why the test loop stops at Length -
        ' 2.
        Dim reg(4 + n_reg) As Region
        Dim gra As Graphics
        Dim path As New Drawing2D.GraphicsPath
        Dim bl As Boolean = False
        Dim bounds As RectangleF
        ' A Graphics from the form is needed because Region.IsEmpty and GetBounds both take one as
        ' their drawing context.
        gra = Me.CreateGraphics
        ' One path is reused for every shape, and it is Reset before each AddRectangle so that
        ' each Region is built from exactly one rectangle.
        path.Reset()


        ' This is the strip directly above the box: as wide as the box, crwid tall, and ending at
        ' y = 0.
        path.AddRectangle(New RectangleF(0, -crwid, crHgh, crwid))

        reg(0) = New Region(path)

        path.Reset()

        path.AddRectangle(New RectangleF(crHgh, 0, crHgh, crwid))
        reg(1) = New Region(path)
        path.Reset()

        path.AddRectangle(New RectangleF(0, crwid, crHgh, crwid))

        reg(2) = New Region(path)
        path.Reset()


        path.AddRectangle(New RectangleF(-crHgh, 0, crHgh, crwid))

        reg(3) = New Region(path)


        ' k offsets the inlet entries past the four strips, so inlet i lands at reg(4 + i).
        Dim k As Integer = 4


        For i = 0 To n_reg - 1

            ' Skipping index s keeps the inlet being placed from colliding with its own stored
            ' rectangle. When s is outside 0..n_reg-1, every inlet is included.
            If (i <> s) Then
                path.Reset()


                ' inlet_offx and inlet_offz give each inlet's corner, while all inlets share one
                ' length and width. Each value is converted to inches using its own unit code.
                path.AddRectangle(New RectangleF( _
                returntoInch(inlet_offx(i), inlet_offxu(i)), _
                returntoInch(inlet_offz(i), inlet_offzu(i)), _
                returntoInch(inlet_len, inlet_lunit), _
                returntoInch(inlet_wid, inlet_wunit)))

                reg(k + i) = New Region(path)
                bounds = reg(k + i).GetBounds(gra)

            Else
                ' Nothing marks the skipped slot so that the test loop below passes over it.
                reg(k + i) = Nothing
            End If

        Next


        ' Intersect changes reg(i) in place and leaves reg1 unchanged, so the same candidate is
        ' compared against every region. The first overlap ends the search.
        For i = 0 To reg.Length - 2
            If reg(i) IsNot Nothing Then
                reg(i).Intersect(reg1)
                ' A non-empty result means reg1 shares some area with this strip or inlet
                ' rectangle.
                If reg(i).IsEmpty(gra) = False Then

                    ' release_regions receives the Graphics, path and array on both exit paths.
                    release_regions(gra, path, reg)
                    Return True

                Else
                    ' bl is only ever set to False, so reaching the end of the loop means nothing
                    ' overlapped.
                    bl = False
                End If

            End If

        Next

        release_regions(gra, path, reg)
        Return bl


    End Function



    ''' <summary>
    ''' This is the same test with the box spanning crlen across and crHgh down. The inlet
    ''' rectangles still come from the offx and offz offsets.
    ''' </summary>
    Public Function intersect_inlet11(ByVal reg1 As Region, ByVal s As Integer) As Boolean

        Dim n_reg As Integer = inlet_num ' CracInletSpeciModule.inlet_num

        Dim reg(4 + n_reg) As Region
        Dim gra As Graphics
        Dim path As New Drawing2D.GraphicsPath
        Dim bl As Boolean = False
        Dim bounds As RectangleF
        gra = Me.CreateGraphics
        path.Reset()


        ' The top strip is crlen wide and crHgh tall, ending at y = 0. reg(1) to reg(3) repeat it
        ' to the right, below and to the left.
        path.AddRectangle(New RectangleF(0, -crHgh, crlen, crHgh))

        reg(0) = New Region(path)

        path.Reset()

        path.AddRectangle(New RectangleF(crlen, 0, crlen, crHgh))
        reg(1) = New Region(path)
        path.Reset()

        path.AddRectangle(New RectangleF(0, crHgh, crlen, crHgh))

        reg(2) = New Region(path)
        path.Reset()


        path.AddRectangle(New RectangleF(-crlen, 0, crlen, crHgh))

        reg(3) = New Region(path)


        Dim k As Integer = 4


        ' With inlet_num = 0, the loop does nothing and only the four border strips are tested.
        For i = 0 To n_reg - 1

            If (i <> s) Then
                path.Reset()


                path.AddRectangle(New RectangleF( _
                returntoInch(inlet_offx(i), inlet_offxu(i)), _
            returntoInch(inlet_offz(i), inlet_offzu(i)), _
            returntoInch(inlet_len, inlet_lunit), _
            returntoInch(inlet_wid, inlet_wunit)))

                reg(k + i) = New Region(path)
                bounds = reg(k + i).GetBounds(gra)

            Else
                reg(k + i) = Nothing
            End If

        Next


        For i = 0 To reg.Length - 2
            If reg(i) IsNot Nothing Then
                reg(i).Intersect(reg1)
                If reg(i).IsEmpty(gra) = False Then

                    release_regions(gra, path, reg)
                    Return True

                Else
                    bl = False
                End If

            End If

        Next

        release_regions(gra, path, reg)
        Return bl

    End Function

    ''' <summary>
    ''' This is the same test with a box of crlen by crwid, which is the same geometry as
    ''' intersect_inletXY.
    ''' </summary>
    Public Function intersect_inletZY(ByVal reg1 As Region, ByVal s As Integer) As Boolean

        Dim n_reg As Integer = inlet_num ' CracInletSpeciModule.inlet_num

        Dim reg(4 + n_reg) As Region
        Dim gra As Graphics
        Dim path As New Drawing2D.GraphicsPath
        Dim bl As Boolean = False
        Dim bounds As RectangleF
        gra = Me.CreateGraphics
        path.Reset()


        path.AddRectangle(New RectangleF(0, -crwid, crlen, crwid))

        reg(0) = New Region(path)

        path.Reset()

        path.AddRectangle(New RectangleF(crlen, 0, crlen, crwid))
        reg(1) = New Region(path)
        path.Reset()

        path.AddRectangle(New RectangleF(0, crwid, crlen, crwid))

        reg(2) = New Region(path)
        path.Reset()


        path.AddRectangle(New RectangleF(-crlen, 0, crlen, crwid))

        reg(3) = New Region(path)


        Dim k As Integer = 4


        For i = 0 To n_reg - 1

            If (i <> s) Then
                path.Reset()


                path.AddRectangle(New RectangleF( _
               returntoInch(inlet_offx(i), inlet_offxu(i)), _
            returntoInch(inlet_offz(i), inlet_offzu(i)), _
            returntoInch(inlet_len, inlet_lunit), _
            returntoInch(inlet_wid, inlet_wunit)))

                reg(k + i) = New Region(path)
                bounds = reg(k + i).GetBounds(gra)

            Else
                reg(k + i) = Nothing
            End If

        Next


        For i = 0 To reg.Length - 2
            If reg(i) IsNot Nothing Then
                reg(i).Intersect(reg1)
                If reg(i).IsEmpty(gra) = False Then

                    release_regions(gra, path, reg)
                    Return True

                Else
                    bl = False
                End If

            End If

        Next

        release_regions(gra, path, reg)
        Return bl

    End Function

    ''' <summary>
    ''' This matches intersect_inletZY: a box of crlen by crwid, with inlet rectangles from the same
    ''' offx and offz arrays.
    ''' </summary>
    Public Function intersect_inletXY(ByVal reg1 As Region, ByVal s As Integer) As Boolean

        Dim n_reg As Integer = inlet_num ' CracInletSpeciModule.inlet_num

        Dim reg(4 + n_reg) As Region
        Dim gra As Graphics
        Dim path As New Drawing2D.GraphicsPath
        Dim bl As Boolean = False
        Dim bounds As RectangleF
        gra = Me.CreateGraphics
        path.Reset()


        path.AddRectangle(New RectangleF(0, -crwid, crlen, crwid))

        reg(0) = New Region(path)

        path.Reset()

        path.AddRectangle(New RectangleF(crlen, 0, crlen, crwid))
        reg(1) = New Region(path)
        path.Reset()

        path.AddRectangle(New RectangleF(0, crwid, crlen, crwid))

        reg(2) = New Region(path)
        path.Reset()


        path.AddRectangle(New RectangleF(-crlen, 0, crlen, crwid))

        reg(3) = New Region(path)


        Dim k As Integer = 4


        For i = 0 To n_reg - 1

            If (i <> s) Then
                path.Reset()


                path.AddRectangle(New RectangleF( _
                returntoInch(inlet_offx(i), inlet_offxu(i)), _
               returntoInch(inlet_offz(i), inlet_offzu(i)), _
               returntoInch(inlet_len, inlet_lunit), _
               returntoInch(inlet_wid, inlet_wunit)))

                reg(k + i) = New Region(path)
                bounds = reg(k + i).GetBounds(gra)

            Else
                reg(k + i) = Nothing
            End If

        Next


        For i = 0 To reg.Length - 2
            If reg(i) IsNot Nothing Then
                reg(i).Intersect(reg1)
                If reg(i).IsEmpty(gra) = False Then

                    release_regions(gra, path, reg)
                    Return True

                Else
                    bl = False
                End If

            End If

        Next

        release_regions(gra, path, reg)
        Return bl

    End Function

    ''' <summary>
    ''' This is the outlet version: a box of crlen by crwid, with rectangles taken from the outlet
    ''' arrays. Those arrays hold per-outlet offsets and one shared length and width, and s names
    ''' the outlet being placed.
    ''' </summary>
    Public Function intersect_outletXZ(ByVal reg1 As Region, ByVal s As Integer) As Boolean

        Dim n_reg As Integer = outlet_num 'outlet_num

        Dim reg(4 + n_reg) As Region
        Dim gra As Graphics
        Dim path As New Drawing2D.GraphicsPath
        Dim bl As Boolean = False
        Dim bounds As RectangleF
        gra = Me.CreateGraphics
        path.Reset()


        path.AddRectangle(New RectangleF(0, -crwid, crlen, crwid))

        reg(0) = New Region(path)

        path.Reset()

        path.AddRectangle(New RectangleF(crlen, 0, crlen, crwid))
        reg(1) = New Region(path)
        path.Reset()

        path.AddRectangle(New RectangleF(0, crwid, crlen, crwid))

        reg(2) = New Region(path)
        path.Reset()


        path.AddRectangle(New RectangleF(-crlen, 0, crlen, crwid))

        reg(3) = New Region(path)


        Dim k As Integer = 4


        ' Outlet i lands at reg(4 + i), and the outlet at index s is left as Nothing so it is not
        ' tested against itself.
        For i = 0 To n_reg - 1

            If (i <> s) Then
                path.Reset()


                path.AddRectangle(New RectangleF( _
                returntoInch(outlet_offx(i), outlet_offxu(i)), _
                returntoInch(outlet_offz(i), outlet_offzu(i)), _
                returntoInch(outlet_len, outlet_lunit), _
                returntoInch(outlet_wid, outlet_wunit)))

                reg(k + i) = New Region(path)


            Else
                reg(k + i) = Nothing
            End If

        Next


        For i = 0 To reg.Length - 2
            If reg(i) IsNot Nothing Then
                reg(i).Intersect(reg1)
                If reg(i).IsEmpty(gra) = False Then

                    release_regions(gra, path, reg)
                    Return True

                Else
                    bl = False
                End If

            End If

        Next

        release_regions(gra, path, reg)
        Return bl

    End Function

    ''' <summary>
    ''' The geometry and outlet arrays here are the same as in intersect_outletXZ and
    ''' intersect_outlet.
    ''' </summary>
    Public Function intersect_outlet_Orignal(ByVal reg1 As Region, ByVal s As Integer) As Boolean

        Dim n_reg As Integer = outlet_num ' CracInletSpeciModule.outlet_num

        Dim reg(4 + n_reg) As Region
        Dim gra As Graphics
        Dim path As New Drawing2D.GraphicsPath
        Dim bl As Boolean = False
        Dim bounds As RectangleF
        gra = Me.CreateGraphics
        path.Reset()


        path.AddRectangle(New RectangleF(0, -crwid, crlen, crwid))

        reg(0) = New Region(path)

        path.Reset()

        path.AddRectangle(New RectangleF(crlen, 0, crlen, crwid))
        reg(1) = New Region(path)
        path.Reset()

        path.AddRectangle(New RectangleF(0, crwid, crlen, crwid))

        reg(2) = New Region(path)
        path.Reset()


        path.AddRectangle(New RectangleF(-crlen, 0, crlen, crwid))

        reg(3) = New Region(path)


        Dim k As Integer = 4


        For i = 0 To n_reg - 1

            If (i <> s) Then
                path.Reset()


                path.AddRectangle(New RectangleF( _
             returntoInch(outlet_offx(i), outlet_offxu(i)), _
             returntoInch(outlet_offz(i), outlet_offzu(i)), _
             returntoInch(outlet_len, outlet_lunit), _
             returntoInch(outlet_wid, outlet_wunit)))

                reg(k + i) = New Region(path)


            Else
                reg(k + i) = Nothing
            End If

        Next


        For i = 0 To reg.Length - 2
            If reg(i) IsNot Nothing Then
                reg(i).Intersect(reg1)
                If reg(i).IsEmpty(gra) = False Then

                    release_regions(gra, path, reg)
                    Return True

                Else
                    bl = False
                End If

            End If

        Next

        release_regions(gra, path, reg)
        Return bl

    End Function

    ''' <summary>
    ''' This builds the same crlen by crwid box and outlet rectangles as intersect_outletXZ.
    ''' </summary>
    Public Function intersect_outlet(ByVal reg1 As Region, ByVal s As Integer) As Boolean

        Dim n_reg As Integer = outlet_num ' CracInletSpeciModule.outlet_num

        Dim reg(4 + n_reg) As Region
        Dim gra As Graphics
        Dim path As New Drawing2D.GraphicsPath
        Dim bl As Boolean = False
        Dim bounds As RectangleF
        gra = Me.CreateGraphics
        path.Reset()


        path.AddRectangle(New RectangleF(0, -crwid, crlen, crwid))

        reg(0) = New Region(path)

        path.Reset()

        path.AddRectangle(New RectangleF(crlen, 0, crlen, crwid))
        reg(1) = New Region(path)
        path.Reset()

        path.AddRectangle(New RectangleF(0, crwid, crlen, crwid))

        reg(2) = New Region(path)
        path.Reset()


        path.AddRectangle(New RectangleF(-crlen, 0, crlen, crwid))

        reg(3) = New Region(path)


        Dim k As Integer = 4


        For i = 0 To n_reg - 1

            If (i <> s) Then
                path.Reset()


                path.AddRectangle(New RectangleF( _
            returntoInch(outlet_offx(i), outlet_offxu(i)), _
            returntoInch(outlet_offz(i), outlet_offzu(i)), _
            returntoInch(outlet_len, outlet_lunit), _
            returntoInch(outlet_wid, outlet_wunit)))

                reg(k + i) = New Region(path)


            Else
                reg(k + i) = Nothing
            End If

        Next


        For i = 0 To reg.Length - 2
            If reg(i) IsNot Nothing Then
                reg(i).Intersect(reg1)
                If reg(i).IsEmpty(gra) = False Then

                    release_regions(gra, path, reg)
                    Return True

                Else
                    bl = False
                End If

            End If

        Next

        release_regions(gra, path, reg)
        Return bl

    End Function


    ''' <summary>
    ''' Converts a length x to inches by unit code id: 0 is feet (times 12), 1 is inches
    ''' (unchanged), and 2, 3 and 4 are metres, centimetres and millimetres, each divided by the
    ''' length of one foot in that unit and then multiplied by 12. Any other code returns 0, because
    ''' y keeps its default value.
    ''' </summary>
    Public Function returntoInch(ByVal x As Double, ByVal id As Integer) As Double

        Dim y As Double

        Select Case id
            Case 0

                y = 12 * x
            Case 1

                y = x
            Case 2

                ' For example, 1 m gives 1 / 0.3048 = 3.2808 ft, and times 12 that is 39.37 in.
                y = x / 0.3048 * 12
            Case 3
                ' For example, 50 cm gives 50 / 30.48 = 1.6404 ft, and times 12 that is 19.685 in.
                y = x / 30.48 * 12
            Case 4
                ' For example, 25.4 mm gives 25.4 / 304.8 = 0.08333 ft, and times 12 that is 1 in.
                y = (x) / 304.8 * 12


        End Select

        Return y

    End Function

    Private Sub cancelBttn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cancelBttn.Click
        ' On a form shown with ShowDialog, setting DialogResult closes it and returns Cancel to
        ' the caller.
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel


    End Sub

    Private Sub PictureBoxXY_TF_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PictureBoxXY_TF.Click

    End Sub

End Class
