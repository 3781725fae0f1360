' Validates typed offsets for the inlet openings of a CRAC unit, which the messages call returns,
' and converts stored dimensions when a unit list changes. On Enter, each offset handler builds
' the candidate position as an inch-based rectangle through returntoInch. It asks intersect_inlet
' whether that rectangle overlaps the strips bordering the unit or any other inlet, and only then
' writes the value and unit index into the shared inlet_offx/inlet_offz arrays and sets
' update_crack. The unit-list handlers re-express a stored length, width or offset in the newly
' selected unit, so each stored value stays paired with the unit it is measured in.
' intersect_outlet runs the same test against the outlet arrays.
Imports System.Drawing.Drawing2D

Partial Public Class CracRSDimXYForm

    ''' <summary>
    ''' Acts only on Enter in the sixth inlet's X offset box; index 5 in every array is this inlet.
    ''' </summary>
    Private Sub inletoffx6_keydown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        If e.KeyValue = Keys.Enter Then

            ' The committed offset and unit are captured before anything changes, so a rejected
            ' placement can be put back exactly.
            Dim user_inp As Double
            Dim unit_init As Integer
            user_inp = inlet_offx(5)
            unit_init = inlet_offxu(5)

            ' OrElse keeps CDbl from running on non-numeric text. Negative values are rejected
            ' here, and the box and unit list are restored from the stored arrays without any
            ' geometry test.
            If Not IsNumeric(inletOffX6.Text) OrElse CDbl(inletOffX6.Text) < 0 Then
                MsgBox("Invalid Input")
                inletOffX6.Text = inlet_offx(5)
                inletOffX6unit.SelectedIndex = inlet_offxu(5)
                update_crack = False
            Else

                Dim tempreg As Region
                Dim newreg As New GraphicsPath

                newreg.Reset()

                ' Candidate footprint: x is the typed offset, y is this inlet's stored Z offset,
                ' width is the shared inlet length and height the shared inlet width, all in
                ' inches so they compare with the other inlets. Example: typing 2 with unit index
                ' 0 gives x = 24.
                newreg.AddRectangle(New RectangleF(returntoInch(CDbl(inletOffX6.Text), inletOffX6unit.SelectedIndex), returntoInch(inlet_offz(5), inlet_offzu(5)), returntoInch(inlet_len, inlet_lunit), returntoInch(inlet_wid, inlet_wunit)))

                tempreg = New Region(newreg)
                ' The Region keeps its own copy of the geometry, so the path can be released at
                ' once.
                newreg.Dispose()

                ' Passing 5 makes intersect_inlet leave out this inlet's own stored rectangle, so
                ' the old position of the same inlet cannot count as a collision.
                If intersect_inlet(tempreg, 5) = False Then
                    ' Only this branch changes the arrays and sets update_crack to True.
                    inlet_offx(5) = CDbl(inletOffX6.Text)
                    inlet_offxu(5) = inletOffX6unit.SelectedIndex
                    update_crack = True
                Else
                    MsgBox("Return intersects with other returns or is going out of CRAC.", MsgBoxStyle.Information, "CoolSim")
                    ' Restores what the box showed before typing. If the index really changes, the
                    ' unit list's SelectedIndexChanged handler runs and rewrites the text from the
                    ' stored value, which has not been changed.
                    inletOffX6.Text = user_inp
                    inletOffX6unit.SelectedIndex = unit_init
                    update_crack = False
                End If
                ' Disposed on both branches. intersect_inlet intersects its own regions with
                ' tempreg and does not alter tempreg itself.
                tempreg.Dispose()
            End If


        Else
            'Do nothing
        End If
    End Sub


    '----------- offz -------------
    Private Sub inletoffz1_keydown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        ' Same flow as the X handler, applied to the first inlet's Z offset; index 0 is this inlet
        ' in every array.
        If e.KeyValue = Keys.Enter Then

            Dim user_inp As Double
            Dim unit_init As Integer
            user_inp = inlet_offz(0)
            unit_init = inlet_offzu(0)

            ' Non-numeric or negative text never reaches the overlap test, and update_crack is
            ' cleared.
            If Not IsNumeric(inletOffZ1.Text) OrElse CDbl(inletOffZ1.Text) < 0 Then
                MsgBox("Invalid Input")
                inletOffZ1.Text = inlet_offz(0)
                inletOffZ1unit.SelectedIndex = inlet_offzu(0)
                update_crack = False
            Else

                Dim tempreg As Region
                Dim newreg As New GraphicsPath

                ' Here the typed value becomes the rectangle's y, and the stored X offset with its
                ' own unit supplies x.
                newreg.AddRectangle(New RectangleF(returntoInch(inlet_offx(0), inlet_offxu(0)), returntoInch(CDbl(inletOffZ1.Text), inletOffZ1unit.SelectedIndex), returntoInch(inlet_len, inlet_lunit), returntoInch(inlet_wid, inlet_wunit)))

                tempreg = New Region(newreg)
                newreg.Dispose()

                ' Index 0 keeps this inlet's current rectangle out of the comparison.
                If intersect_inlet(tempreg, 0) = False Then
                    inlet_offz(0) = CDbl(inletOffZ1.Text)
                    inlet_offzu(0) = inletOffZ1unit.SelectedIndex
                    update_crack = True
                Else
                    MsgBox("Return intersects with other returns or is going out of CRAC.", MsgBoxStyle.Information, "CoolSim")
                    ' user_inp and unit_init hold the values read before validation, so this
                    ' restores the last committed offset.
                    inletOffZ1.Text = user_inp
                    inletOffZ1unit.SelectedIndex = unit_init
                    update_crack = False
                End If
                tempreg.Dispose()
            End If

        Else
            'Do nothing
        End If

    End Sub


    ''' <summary>
    ''' Z offset of the second inlet, stored at index 1; the steps match inletoffz1_keydown.
    ''' </summary>
    Private Sub inletoffz2_keydown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        If e.KeyValue = Keys.Enter Then

            Dim user_inp As Double
            Dim unit_init As Integer
            user_inp = inlet_offz(1)
            unit_init = inlet_offzu(1)

            If Not IsNumeric(inletOffZ2.Text) OrElse CDbl(inletOffZ2.Text) < 0 Then
                MsgBox("Invalid Input")
                inletOffZ2.Text = inlet_offz(1)
                inletOffZ2unit.SelectedIndex = inlet_offzu(1)
                update_crack = False
            Else

                Dim tempreg As Region
                Dim newreg As New GraphicsPath

                ' Combines the stored X offset of inlet 1 with the typed Z value, converted
                ' through the unit currently selected in this box's list.
                newreg.AddRectangle(New RectangleF(returntoInch(inlet_offx(1), inlet_offxu(1)), returntoInch(CDbl(inletOffZ2.Text), inletOffZ2unit.SelectedIndex), returntoInch(inlet_len, inlet_lunit), returntoInch(inlet_wid, inlet_wunit)))

                tempreg = New Region(newreg)
                newreg.Dispose()

                ' A True result covers both an overlap with another inlet and a position crossing
                ' the unit edge; the message text does not say which.
                If intersect_inlet(tempreg, 1) = False Then
                    inlet_offz(1) = CDbl(inletOffZ2.Text)
                    inlet_offzu(1) = inletOffZ2unit.SelectedIndex
                    update_crack = True
                Else
                    MsgBox("Return intersects with other returns or is going out of CRAC.", MsgBoxStyle.Information, "CoolSim")
                    inletOffZ2.Text = user_inp
                    inletOffZ2unit.SelectedIndex = unit_init
                    update_crack = False
                End If
                tempreg.Dispose()
            End If
        Else
            'Do nothing
        End If

    End Sub


    ''' <summary>
    ''' Z offset of the third inlet, stored at index 2.
    ''' </summary>
    Private Sub inletoffz3_keydown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        If e.KeyValue = Keys.Enter Then


            Dim user_inp As Double
            Dim unit_init As Integer
            user_inp = inlet_offz(2)
            unit_init = inlet_offzu(2)

            If Not IsNumeric(inletOffZ3.Text) OrElse CDbl(inletOffZ3.Text) < 0 Then
                MsgBox("Invalid Input")
                inletOffZ3.Text = inlet_offz(2)
                inletOffZ3unit.SelectedIndex = inlet_offzu(2)
                update_crack = False
            Else

                Dim tempreg As Region
                Dim newreg As New GraphicsPath

                newreg.AddRectangle(New RectangleF(returntoInch(inlet_offx(2), inlet_offxu(2)), returntoInch(CDbl(inletOffZ3.Text), inletOffZ3unit.SelectedIndex), returntoInch(inlet_len, inlet_lunit), returntoInch(inlet_wid, inlet_wunit)))

                tempreg = New Region(newreg)
                newreg.Dispose()

                ' Only a free placement is written back. Otherwise inlet_offz(2) and
                ' inlet_offzu(2) keep their earlier values.
                If intersect_inlet(tempreg, 2) = False Then
                    inlet_offz(2) = CDbl(inletOffZ3.Text)
                    inlet_offzu(2) = inletOffZ3unit.SelectedIndex
                    update_crack = True
                Else
                    MsgBox("Return intersects with other returns or is going out of CRAC.", MsgBoxStyle.Information, "CoolSim")
                    inletOffZ3.Text = user_inp
                    inletOffZ3unit.SelectedIndex = unit_init
                    update_crack = False
                End If
                tempreg.Dispose()
            End If

        Else
            'Do nothing
        End If
    End Sub


    ''' <summary>
    ''' Z offset of the fourth inlet, stored at index 3.
    ''' </summary>
    Private Sub inletoffz4_keydown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        If e.KeyValue = Keys.Enter Then

            Dim user_inp As Double
            Dim unit_init As Integer
            user_inp = inlet_offz(3)
            unit_init = inlet_offzu(3)

            If Not IsNumeric(inletOffZ4.Text) OrElse CDbl(inletOffZ4.Text) < 0 Then
                MsgBox("Invalid Input")
                inletOffZ4.Text = inlet_offz(3)
                inletOffZ4unit.SelectedIndex = inlet_offzu(3)
                update_crack = False
            Else

                Dim tempreg As Region
                Dim newreg As New GraphicsPath

                ' The width and height come from the shared inlet_len and inlet_wid, so every
                ' inlet is the same size and only its offsets differ.
                newreg.AddRectangle(New RectangleF(returntoInch(inlet_offx(3), inlet_offxu(3)), returntoInch(CDbl(inletOffZ4.Text), inletOffZ4unit.SelectedIndex), returntoInch(inlet_len, inlet_lunit), returntoInch(inlet_wid, inlet_wunit)))

                tempreg = New Region(newreg)
                newreg.Dispose()

                If intersect_inlet(tempreg, 3) = False Then
                    inlet_offz(3) = CDbl(inletOffZ4.Text)
                    inlet_offzu(3) = inletOffZ4unit.SelectedIndex
                    update_crack = True
                Else
                    MsgBox("Return intersects with other returns or is going out of CRAC.", MsgBoxStyle.Information, "CoolSim")
                    inletOffZ4.Text = user_inp
                    inletOffZ4unit.SelectedIndex = unit_init
                    update_crack = False
                End If
                tempreg.Dispose()
            End If

        Else
            'Do nothing
        End If

    End Sub

    ''' <summary>
    ''' Z offset of the fifth inlet, stored at index 4.
    ''' </summary>
    Private Sub inletoffz5_keydown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        If e.KeyValue = Keys.Enter Then

            Dim user_inp As Double
            Dim unit_init As Integer
            user_inp = inlet_offz(4)
            unit_init = inlet_offzu(4)

            If Not IsNumeric(inletOffZ5.Text) OrElse CDbl(inletOffZ5.Text) < 0 Then
                MsgBox("Invalid Input")
                inletOffZ5.Text = inlet_offz(4)
                inletOffZ5unit.SelectedIndex = inlet_offzu(4)
                update_crack = False
            Else

                Dim tempreg As Region
                Dim newreg As New GraphicsPath

                newreg.AddRectangle(New RectangleF(returntoInch(inlet_offx(4), inlet_offxu(4)), returntoInch(CDbl(inletOffZ5.Text), inletOffZ5unit.SelectedIndex), returntoInch(inlet_len, inlet_lunit), returntoInch(inlet_wid, inlet_wunit)))

                tempreg = New Region(newreg)
                newreg.Dispose()

                If intersect_inlet(tempreg, 4) = False Then
                    inlet_offz(4) = CDbl(inletOffZ5.Text)
                    inlet_offzu(4) = inletOffZ5unit.SelectedIndex
                    update_crack = True
                Else
                    MsgBox("Return intersects with other returns or is going out of CRAC.", MsgBoxStyle.Information, "CoolSim")
                    inletOffZ5.Text = user_inp
                    inletOffZ5unit.SelectedIndex = unit_init
                    update_crack = False
                End If
                ' Released whether the value was committed or rejected.
                tempreg.Dispose()
            End If
        Else
            'Do nothing
        End If
    End Sub

    ''' <summary>
    ''' Z offset of the sixth inlet, stored at index 5.
    ''' </summary>
    Private Sub inletoffz6_keydown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        If e.KeyValue = Keys.Enter Then

            Dim user_inp As Double
            Dim unit_init As Integer
            user_inp = inlet_offz(5)
            unit_init = inlet_offzu(5)
            If Not IsNumeric(inletOffZ6.Text) OrElse CDbl(inletOffZ6.Text) < 0 Then
                MsgBox("Invalid Input")
                inletOffZ6.Text = inlet_offz(5)
                inletOffZ6unit.SelectedIndex = inlet_offzu(5)
                update_crack = False
            Else


                Dim tempreg As Region
                Dim newreg As New GraphicsPath

                newreg.AddRectangle(New RectangleF(returntoInch(inlet_offx(5), inlet_offxu(5)), returntoInch(CDbl(inletOffZ6.Text), inletOffZ6unit.SelectedIndex), returntoInch(inlet_len, inlet_lunit), returntoInch(inlet_wid, inlet_wunit)))

                tempreg = New Region(newreg)
                newreg.Dispose()

                ' Skips index 5, matching the X handler for this inlet.
                If intersect_inlet(tempreg, 5) = False Then
                    inlet_offz(5) = CDbl(inletOffZ6.Text)
                    inlet_offzu(5) = inletOffZ6unit.SelectedIndex
                    update_crack = True
                Else
                    MsgBox("Return intersects with other returns or is going out of CRAC.", MsgBoxStyle.Information, "CoolSim")
                    inletOffZ6.Text = user_inp
                    inletOffZ6unit.SelectedIndex = unit_init
                    update_crack = False
                End If
                tempreg.Dispose()
            End If
        Else
            'Do nothing
        End If

    End Sub


    ''' <summary>
    ''' Returns True when reg1 touches any area it may not occupy: the four strips bordering the
    ''' rectangle from (0,0) to (crlen, crwid), anything out_of_unit reports, or the rectangle of
    ''' any inlet other than index s. False means the placement is free. Example: with inlet_num = 3
    ''' and s = 1, inlets 0 and 2 are tested and slot 5 stays Nothing.
    ''' </summary>
    Public Function intersect_inlet(ByVal reg1 As Region, ByVal s As Integer) As Boolean
        Dim count As Integer = inlet_num
        ' VB sizes arrays by upper bound, so this holds 5 + count slots. Slots 0–3 are the border
        ' strips, slots 4 onward are inlets, and the last slot is never filled.
        Dim regs(4 + count) As Region
        Dim gr As Graphics
        Dim path As New GraphicsPath
        Dim hit As Boolean = False
        ' The Graphics object supplies the drawing context that GetBounds and IsEmpty take as an
        ' argument.
        gr = Me.CreateGraphics()
        Try

        path.Reset()
        ' Each strip is one unit length or width deep: above (negative y), to the right, below and
        ' to the left of the unit rectangle. Any overlap with them means the inlet crosses the
        ' unit edge.
        path.AddRectangle(New RectangleF(0, -crwid, crlen, crwid))
        regs(0) = New Region(path)
        path.Reset()
        path.AddRectangle(New RectangleF(crlen, 0, crlen, crwid))
        regs(1) = New Region(path)
        path.Reset()
        path.AddRectangle(New RectangleF(0, crwid, crlen, crwid))
        regs(2) = New Region(path)
        path.Reset()
        path.AddRectangle(New RectangleF(-crlen, 0, crlen, crwid))
        regs(3) = New Region(path)

        ' An out_of_unit hit returns before the inlet rectangles are built; the Finally block
        ' still disposes whatever has been created.
        If out_of_unit(reg1, gr) Then Return True

        Dim first As Integer = 4
        Dim i As Integer
        Dim bounds As RectangleF
        For i = 0 To count - 1
            ' The inlet being edited stays Nothing, and the test loop skips Nothing slots.
            If Not i = s Then
                path.Reset()
                ' Uses the same inch conversion as the calling handlers, so both rectangles share
                ' one coordinate space.
                path.AddRectangle(New RectangleF(returntoInch(inlet_offx(i), inlet_offxu(i)), returntoInch(inlet_offz(i), inlet_offzu(i)), returntoInch(inlet_len, inlet_lunit), returntoInch(inlet_wid, inlet_wunit)))
                regs(first + i) = New Region(path)
                bounds = regs(first + i).GetBounds(gr)
            Else
                regs(first + i) = Nothing
            End If
        Next

        ' The upper limit Length - 2 stops before the unused final slot while still covering every
        ' border slot and inlet slot.
        For i = 0 To regs.Length - 2
            If regs(i) IsNot Nothing Then
                ' Intersect replaces regs(i) with its overlap with reg1, which is why every region
                ' is built fresh on each call.
                regs(i).Intersect(reg1)
                If regs(i).IsEmpty(gr) Then
                    hit = False
                Else
                    ' The first non-empty overlap decides the result. hit is only ever assigned
                    ' False, so reaching the end means no collision.
                    Return True
                End If
            End If
        Next
        Return hit
        Finally
            ' Runs on every exit, including the early returns, and releases the Graphics, every
            ' created region and the path.
            gr.Dispose()
            For Each r As Region In regs
                If r IsNot Nothing Then r.Dispose()
            Next
            path.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Same test as intersect_inlet, run against the outlet offsets and the shared outlet length
    ''' and width; s names the outlet to leave out.
    ''' </summary>
    Public Function intersect_outlet(ByVal reg1 As Region, ByVal s As Integer) As Boolean
        Dim count As Integer = outlet_num
        ' Same layout as in intersect_inlet: border strips in slots 0–3 and outlets from slot 4.
        Dim regs(4 + count) As Region
        Dim gr As Graphics
        Dim path As New GraphicsPath
        Dim hit As Boolean = False
        gr = Me.CreateGraphics()
        Try

        path.Reset()
        path.AddRectangle(New RectangleF(0, -crwid, crlen, crwid))
        regs(0) = New Region(path)
        path.Reset()
        path.AddRectangle(New RectangleF(crlen, 0, crlen, crwid))
        regs(1) = New Region(path)
        path.Reset()
        path.AddRectangle(New RectangleF(0, crwid, crlen, crwid))
        regs(2) = New Region(path)
        path.Reset()
        path.AddRectangle(New RectangleF(-crlen, 0, crlen, crwid))
        regs(3) = New Region(path)

        If out_of_unit(reg1, gr) Then Return True

        Dim first As Integer = 4
        Dim i As Integer
        For i = 0 To count - 1
            If Not i = s Then
                path.Reset()
                path.AddRectangle(New RectangleF(returntoInch(outlet_offx(i), outlet_offxu(i)), returntoInch(outlet_offz(i), outlet_offzu(i)), returntoInch(outlet_len, outlet_lunit), returntoInch(outlet_wid, outlet_wunit)))
                regs(first + i) = New Region(path)
            Else
                regs(first + i) = Nothing
            End If
        Next

        ' Returns on the first non-empty overlap with a border strip or another outlet.
        For i = 0 To regs.Length - 2
            If regs(i) IsNot Nothing Then
                regs(i).Intersect(reg1)
                If regs(i).IsEmpty(gr) Then
                    hit = False
                Else
                    Return True
                End If
            End If
        Next
        Return hit
        Finally
            gr.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Converts a value in the unit at list index id to inches: 0 feet, 1 inches, 2 metres, 3
    ''' centimetres, 4 millimetres, using 0.3048 m per foot. Any other id leaves the return variable
    ''' at its default of 0. Example: 1 with id 2 gives 1 / 0.3048 * 12 ≈ 39.37, and 2 with id 0
    ''' gives 24.
    ''' </summary>
    Public Function returntoInch(ByVal x As Double, ByVal id As Integer) As Double
        Select Case id
            Case 0
                returntoInch = 12 * x
            Case 1
                returntoInch = x
            Case 2
                returntoInch = x / 0.3048 * 12
            Case 3
                returntoInch = x / 30.48 * 12
            Case 4
                returntoInch = x / 304.8 * 12
        End Select
    End Function


    ' ---------------------------------- Crack Inlet/Outlet Dimension: Translation ---------------------
    Private Sub inletLenunit_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles inletLenunit.SelectedIndexChanged
        ' Re-expresses the stored inlet length in the newly selected unit. The stored value and
        ' its old unit index go through returntofeetindex, and returnUsingUnit produces the text
        ' for the new index. The old unit must be read before inlet_lunit is overwritten two lines
        ' below.
        inletLen.Text = returnUsingUnit(returntofeetindex(inlet_len, inlet_lunit), inletLenunit.SelectedIndex)
        ' The stored value is read back from the displayed text, so it matches exactly what the
        ' box shows.
        inlet_len = CDbl(inletLen.Text) 'changes
        inlet_lunit = inletLenunit.SelectedIndex
    End Sub

    ''' <summary>
    ''' Same conversion for the shared inlet width, keeping inlet_wid and inlet_wunit paired.
    ''' </summary>
    Private Sub inletwidUnit_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles inletwidUnit.SelectedIndexChanged
        inletWid.Text = returnUsingUnit(returntofeetindex(inlet_wid, inlet_wunit), inletwidUnit.SelectedIndex)
        inlet_wid = CDbl(inletWid.Text) 'changes
        inlet_wunit = inletwidUnit.SelectedIndex
    End Sub

    ''' <summary>
    ''' No overlap check runs on a unit change; the offset is only re-expressed, and value and unit
    ''' index are stored together for later returntoInch calls.
    ''' </summary>
    Private Sub inletoffx1Unit_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles inletOffX1unit.SelectedIndexChanged
        inletOffX1.Text = returnUsingUnit(returntofeetindex(inlet_offx(0), inlet_offxu(0)), inletOffX1unit.SelectedIndex)
        inlet_offx(0) = CDbl(inletOffX1.Text) 'changes
        inlet_offxu(0) = inletOffX1unit.SelectedIndex
    End Sub

    ''' <summary>
    ''' Second inlet's X offset, index 1. The old unit in inlet_offxu(1) is used before it is
    ''' replaced.
    ''' </summary>
    Private Sub inletOffX2unit_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles inletOffX2unit.SelectedIndexChanged
        inletOffX2.Text = returnUsingUnit(returntofeetindex(inlet_offx(1), inlet_offxu(1)), inletOffX2unit.SelectedIndex)
        inlet_offx(1) = CDbl(inletOffX2.Text) 'changes
        inlet_offxu(1) = inletOffX2unit.SelectedIndex
    End Sub

    Private Sub inletOffX3unit_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles inletOffX3unit.SelectedIndexChanged
        inletOffX3.Text = returnUsingUnit(returntofeetindex(inlet_offx(2), inlet_offxu(2)), inletOffX3unit.SelectedIndex)
        inlet_offx(2) = CDbl(inletOffX3.Text) 'changes
        inlet_offxu(2) = inletOffX3unit.SelectedIndex
    End Sub

    Private Sub inletOffX4unit_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles inletOffX4unit.SelectedIndexChanged
        inletOffX4.Text = returnUsingUnit(returntofeetindex(inlet_offx(3), inlet_offxu(3)), inletOffX4unit.SelectedIndex)
        inlet_offx(3) = CDbl(inletOffX4.Text) 'changes
        inlet_offxu(3) = inletOffX4unit.SelectedIndex
    End Sub

    Private Sub inletOffX5unit_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles inletOffX5unit.SelectedIndexChanged
        inletOffX5.Text = returnUsingUnit(returntofeetindex(inlet_offx(4), inlet_offxu(4)), inletOffX5unit.SelectedIndex)
        inlet_offx(4) = CDbl(inletOffX5.Text) 'changes
        inlet_offxu(4) = inletOffX5unit.SelectedIndex
    End Sub

    ''' <summary>
    ''' When a keydown handler restores this list's index, this handler also runs and rewrites the
    ''' text from the stored value.
    ''' </summary>
    Private Sub inletOffX6unit_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles inletOffX6unit.SelectedIndexChanged
        inletOffX6.Text = returnUsingUnit(returntofeetindex(inlet_offx(5), inlet_offxu(5)), inletOffX6unit.SelectedIndex)
        inlet_offx(5) = CDbl(inletOffX6.Text) 'changes
        inlet_offxu(5) = inletOffX6unit.SelectedIndex
    End Sub

    ''' <summary>
    ''' Z offsets follow the same pattern as the X offsets, with inlet_offz and inlet_offzu at the
    ''' matching index.
    ''' </summary>
    Private Sub inletoffz1Unit_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles inletOffZ1unit.SelectedIndexChanged
        inletOffZ1.Text = returnUsingUnit(returntofeetindex(inlet_offz(0), inlet_offzu(0)), inletOffZ1unit.SelectedIndex)
        inlet_offz(0) = CDbl(inletOffZ1.Text) 'changes
        inlet_offzu(0) = inletOffZ1unit.SelectedIndex
    End Sub

    Private Sub inletoffz2unit_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles inletOffZ2unit.SelectedIndexChanged
        inletOffZ2.Text = returnUsingUnit(returntofeetindex(inlet_offz(1), inlet_offzu(1)), inletOffZ2unit.SelectedIndex)
        inlet_offz(1) = CDbl(inletOffZ2.Text) 'changes
        inlet_offzu(1) = inletOffZ2unit.SelectedIndex
    End Sub

    Private Sub inletoffz3unit_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles inletOffZ3unit.SelectedIndexChanged
        inletOffZ3.Text = returnUsingUnit(returntofeetindex(inlet_offz(2), inlet_offzu(2)), inletOffZ3unit.SelectedIndex)
        inlet_offz(2) = CDbl(inletOffZ3.Text) 'changes
        inlet_offzu(2) = inletOffZ3unit.SelectedIndex
    End Sub

    Private Sub inletoffz4unit_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles inletOffZ4unit.SelectedIndexChanged
        inletOffZ4.Text = returnUsingUnit(returntofeetindex(inlet_offz(3), inlet_offzu(3)), inletOffZ4unit.SelectedIndex)
        inlet_offz(3) = CDbl(inletOffZ4.Text) 'changes
        inlet_offzu(3) = inletOffZ4unit.SelectedIndex
    End Sub

    Private Sub inletoffz5unit_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles inletOffZ5unit.SelectedIndexChanged
        inletOffZ5.Text = returnUsingUnit(returntofeetindex(inlet_offz(4), inlet_offzu(4)), inletOffZ5unit.SelectedIndex)
        inlet_offz(4) = CDbl(inletOffZ5.Text) 'changes
        inlet_offzu(4) = inletOffZ5unit.SelectedIndex
    End Sub

    ''' <summary>
    ''' Sixth inlet's Z offset, index 5, which is the same slot inletoffz6_keydown commits to.
    ''' </summary>
    Private Sub inletoffz6unit_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles inletOffZ6unit.SelectedIndexChanged
        inletOffZ6.Text = returnUsingUnit(returntofeetindex(inlet_offz(5), inlet_offzu(5)), inletOffZ6unit.SelectedIndex)
        inlet_offz(5) = CDbl(inletOffZ6.Text) 'changes
        inlet_offzu(5) = inletOffZ6unit.SelectedIndex
    End Sub

    ''' <summary>
    ''' Outlet length uses the same conversion; intersect_outlet reads outlet_len with outlet_lunit,
    ''' so both must change together.
    ''' </summary>
    Private Sub outletLenunit_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles outletLenUnit.SelectedIndexChanged
        outletLen.Text = returnUsingUnit(returntofeetindex(outlet_len, outlet_lunit), outletLenUnit.SelectedIndex)
        outlet_len = CDbl(outletLen.Text) 'changes
        outlet_lunit = outletLenUnit.SelectedIndex
    End Sub

    ''' <summary>
    ''' Outlet width, stored with outlet_wunit for the inch conversion in intersect_outlet.
    ''' </summary>
    Private Sub outletwidUnit_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles outletWidUnit.SelectedIndexChanged
        outletWid.Text = returnUsingUnit(returntofeetindex(outlet_wid, outlet_wunit), outletWidUnit.SelectedIndex)
        outlet_wid = CDbl(outletWid.Text) 'changes
        outlet_wunit = outletWidUnit.SelectedIndex
    End Sub


End Class
