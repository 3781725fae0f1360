' Keeps the positions and sizes of up to six return openings on a unit face valid as the user
' edits them. Pressing Enter in an offset box converts the typed value and the shared length and
' width to inches through returntoInch and builds the opening's rectangle. intersect_inlet then
' tests that rectangle against four bands around the unit and against every other return, and the
' edit is either stored or reverted. The unit combo handlers convert a stored value to the newly
' chosen unit and keep the parallel value and unit-index arrays in step. intersect_outlet does the
' same overlap test for the outlet arrays.
Imports System.Drawing.Drawing2D
Partial Public Class CracRSDimXZForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Enter handler for the X offset of return 6 (slot 5). It accepts the typed value only if it
    ''' parses as a non-negative number and the resulting rectangle passes intersect_inlet.
    ''' Otherwise the box and its unit combo go back to the stored value and unit. update_crack is
    ''' True only when a new offset was committed.
    ''' </summary>
    Private Sub inletoffx6_keydown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        ' Any key other than Enter leaves the text unvalidated and the stored arrays untouched.
        If e.KeyValue = Keys.Enter Then
            ' Snapshot of the committed value and its unit index, used to restore the box on
            ' either kind of rejection.
            Dim old_x As Double = inlet_offx(5)
            Dim old_xu As Integer = inlet_offxu(5)
            ' OrElse short-circuits, so CDbl never runs on non-numeric text. Zero is accepted and
            ' negative values are rejected.
            If Not IsNumeric(inletOffX6.Text) OrElse CDbl(inletOffX6.Text) < 0 Then
                MsgBox("Invalid Input")
                inletOffX6.Text = CStr(old_x)
                inletOffX6unit.SelectedIndex = old_xu
                update_crack = False
                Exit Sub
            End If

            Dim segPath As New Drawing2D.GraphicsPath()
            segPath.Reset()
            ' Rectangle in inches: left is the typed X, top is the stored Z of the same slot,
            ' width is the shared inlet_len and height the shared inlet_wid. For example, 2 in
            ' feet (index 0) gives a left edge of 24.
            segPath.AddRectangle(New RectangleF(Me.returntoInch(CDbl(inletOffX6.Text), inletOffX6unit.SelectedIndex), Me.returntoInch(inlet_offz(5), inlet_offzu(5)), Me.returntoInch(inlet_len, inlet_lunit), Me.returntoInch(inlet_wid, inlet_wunit)))
            Dim segReg As New Region(segPath)
            ' The Region is built from the path, so the path is released straight away and only
            ' the region is kept for the test.
            segPath.Dispose()
            ' Passing slot 5 makes intersect_inlet leave this return's own stored rectangle out,
            ' so its old position cannot block the move.
            If intersect_inlet(segReg, 5) = False Then
                ' The value and its unit index are stored together, because every later conversion
                ' reads them as a pair.
                inlet_offx(5) = CDbl(inletOffX6.Text)
                inlet_offxu(5) = inletOffX6unit.SelectedIndex
                update_crack = True
            Else
                MsgBox("Return intersects with other returns or is going out of CRAC.", MsgBoxStyle.Information, "CoolSim")
                inletOffX6.Text = CStr(old_x)
                ' If this actually changes the selection, the unit change handler runs and
                ' rewrites the text from the stored value and unit, which are still the old pair,
                ' so the revert stays consistent.
                inletOffX6unit.SelectedIndex = old_xu
                update_crack = False
            End If
            ' Disposed on both branches. The early exit above returns before any region exists.
            segReg.Dispose()
        Else
            Exit Sub
        End If

    End Sub
    ''' <summary>
    ''' Enter handler for the Z offset of return 1 (slot 0). It follows the same validate, build,
    ''' test and commit-or-revert steps, but here the typed value becomes the rectangle's top edge
    ''' and the stored X is kept.
    ''' </summary>
    Private Sub inletoffz1_keydown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        If e.KeyValue = Keys.Enter Then
            Dim old_z As Double = inlet_offz(0)
            Dim old_zu As Integer = inlet_offzu(0)
            If Not IsNumeric(inletOffZ1.Text) OrElse CDbl(inletOffZ1.Text) < 0 Then
                MsgBox("Invalid Input")
                inletOffZ1.Text = CStr(old_z)
                inletOffZ1unit.SelectedIndex = old_zu
                update_crack = False
                Exit Sub
            End If

            Dim segPath As New Drawing2D.GraphicsPath()

            ' For example, a stored X of 10 in (index 1) and a typed Z of 0.5 m (index 2) give a
            ' rectangle at (10, about 19.69) in inches.
            segPath.AddRectangle(New RectangleF(Me.returntoInch(inlet_offx(0), inlet_offxu(0)), Me.returntoInch(CDbl(inletOffZ1.Text), inletOffZ1unit.SelectedIndex), Me.returntoInch(inlet_len, inlet_lunit), Me.returntoInch(inlet_wid, inlet_wunit)))
            Dim segReg As New Region(segPath)
            segPath.Dispose()
            ' Slot 0 is excluded from the comparison set, so only the other returns and the
            ' surrounding bands are checked.
            If intersect_inlet(segReg, 0) = False Then
                inlet_offz(0) = CDbl(inletOffZ1.Text)
                inlet_offzu(0) = inletOffZ1unit.SelectedIndex
                update_crack = True
            Else
                MsgBox("Return intersects with other returns or is going out of CRAC.", MsgBoxStyle.Information, "CoolSim")
                inletOffZ1.Text = CStr(old_z)
                inletOffZ1unit.SelectedIndex = old_zu
                update_crack = False
            End If
            segReg.Dispose()
        Else
            Exit Sub
        End If

    End Sub
    ''' <summary>
    ''' Z offset of return 2 (slot 1): same steps as the other offset handlers, moving the rectangle
    ''' vertically with the stored X kept.
    ''' </summary>
    Private Sub inletoffz2_keydown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        If e.KeyValue = Keys.Enter Then
            Dim old_z As Double = inlet_offz(1)
            Dim old_zu As Integer = inlet_offzu(1)
            If Not IsNumeric(inletOffZ2.Text) OrElse CDbl(inletOffZ2.Text) < 0 Then
                MsgBox("Invalid Input")
                inletOffZ2.Text = CStr(old_z)
                inletOffZ2unit.SelectedIndex = old_zu
                update_crack = False
                Exit Sub
            End If

            Dim segPath As New Drawing2D.GraphicsPath()

            segPath.AddRectangle(New RectangleF(Me.returntoInch(inlet_offx(1), inlet_offxu(1)), Me.returntoInch(CDbl(inletOffZ2.Text), inletOffZ2unit.SelectedIndex), Me.returntoInch(inlet_len, inlet_lunit), Me.returntoInch(inlet_wid, inlet_wunit)))
            Dim segReg As New Region(segPath)
            segPath.Dispose()
            If intersect_inlet(segReg, 1) = False Then
                inlet_offz(1) = CDbl(inletOffZ2.Text)
                inlet_offzu(1) = inletOffZ2unit.SelectedIndex
                update_crack = True
            Else
                MsgBox("Return intersects with other returns or is going out of CRAC.", MsgBoxStyle.Information, "CoolSim")
                inletOffZ2.Text = CStr(old_z)
                inletOffZ2unit.SelectedIndex = old_zu
                update_crack = False
            End If
            segReg.Dispose()
        Else
            Exit Sub
        End If

    End Sub
    ''' <summary>
    ''' Z offset of return 3 (slot 2). The text box here is named inletOffz3, and its unit combo
    ''' inletOffz3unit.
    ''' </summary>
    Private Sub inletoffz3_keydown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        If e.KeyValue = Keys.Enter Then
            Dim old_z As Double = inlet_offz(2)
            Dim old_zu As Integer = inlet_offzu(2)
            If Not IsNumeric(inletOffz3.Text) OrElse CDbl(inletOffz3.Text) < 0 Then
                MsgBox("Invalid Input")
                inletOffz3.Text = CStr(old_z)
                inletOffz3unit.SelectedIndex = old_zu
                update_crack = False
                Exit Sub
            End If

            Dim segPath As New Drawing2D.GraphicsPath()

            segPath.AddRectangle(New RectangleF(Me.returntoInch(inlet_offx(2), inlet_offxu(2)), Me.returntoInch(CDbl(inletOffz3.Text), inletOffz3unit.SelectedIndex), Me.returntoInch(inlet_len, inlet_lunit), Me.returntoInch(inlet_wid, inlet_wunit)))
            Dim segReg As New Region(segPath)
            segPath.Dispose()
            If intersect_inlet(segReg, 2) = False Then
                inlet_offz(2) = CDbl(inletOffz3.Text)
                inlet_offzu(2) = inletOffz3unit.SelectedIndex
                update_crack = True
            Else
                MsgBox("Return intersects with other returns or is going out of CRAC.", MsgBoxStyle.Information, "CoolSim")
                inletOffz3.Text = CStr(old_z)
                inletOffz3unit.SelectedIndex = old_zu
                update_crack = False
            End If
            segReg.Dispose()
        Else
            Exit Sub
        End If

    End Sub
    ''' <summary>
    ''' Z offset of return 4 (slot 3): same commit-or-revert flow, tested with slot 3 excluded.
    ''' </summary>
    Private Sub inletoffz4_keydown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        If e.KeyValue = Keys.Enter Then
            Dim old_z As Double = inlet_offz(3)
            Dim old_zu As Integer = inlet_offzu(3)
            If Not IsNumeric(inletOffZ4.Text) OrElse CDbl(inletOffZ4.Text) < 0 Then
                MsgBox("Invalid Input")
                inletOffZ4.Text = CStr(old_z)
                inletOffZ4unit.SelectedIndex = old_zu
                update_crack = False
                Exit Sub
            End If
            Dim segPath As New Drawing2D.GraphicsPath()

            segPath.AddRectangle(New RectangleF(Me.returntoInch(inlet_offx(3), inlet_offxu(3)), Me.returntoInch(CDbl(inletOffZ4.Text), inletOffZ4unit.SelectedIndex), Me.returntoInch(inlet_len, inlet_lunit), Me.returntoInch(inlet_wid, inlet_wunit)))
            Dim segReg As New Region(segPath)
            segPath.Dispose()
            If intersect_inlet(segReg, 3) = False Then
                inlet_offz(3) = CDbl(inletOffZ4.Text)
                inlet_offzu(3) = inletOffZ4unit.SelectedIndex
                update_crack = True
            Else
                MsgBox("Return intersects with other returns or is going out of CRAC.", MsgBoxStyle.Information, "CoolSim")
                inletOffZ4.Text = CStr(old_z)
                inletOffZ4unit.SelectedIndex = old_zu
                update_crack = False
            End If
            segReg.Dispose()
        Else
            Exit Sub
        End If

    End Sub
    ''' <summary>
    ''' Z offset of return 5 (slot 4): same commit-or-revert flow, tested with slot 4 excluded.
    ''' </summary>
    Private Sub inletoffz5_keydown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        If e.KeyValue = Keys.Enter Then
            Dim old_z As Double = inlet_offz(4)
            Dim old_zu As Integer = inlet_offzu(4)
            If Not IsNumeric(inletOffZ5.Text) OrElse CDbl(inletOffZ5.Text) < 0 Then
                MsgBox("Invalid Input")
                inletOffZ5.Text = CStr(old_z)
                inletOffZ5unit.SelectedIndex = old_zu
                update_crack = False
                Exit Sub
            End If
            Dim segPath As New Drawing2D.GraphicsPath()

            segPath.AddRectangle(New RectangleF(Me.returntoInch(inlet_offx(4), inlet_offxu(4)), Me.returntoInch(CDbl(inletOffZ5.Text), inletOffZ5unit.SelectedIndex), Me.returntoInch(inlet_len, inlet_lunit), Me.returntoInch(inlet_wid, inlet_wunit)))
            Dim segReg As New Region(segPath)
            segPath.Dispose()
            If intersect_inlet(segReg, 4) = False Then
                inlet_offz(4) = CDbl(inletOffZ5.Text)
                inlet_offzu(4) = inletOffZ5unit.SelectedIndex
                update_crack = True
            Else
                MsgBox("Return intersects with other returns or is going out of CRAC.", MsgBoxStyle.Information, "CoolSim")
                inletOffZ5.Text = CStr(old_z)
                inletOffZ5unit.SelectedIndex = old_zu
                update_crack = False
            End If
            segReg.Dispose()
        Else
            Exit Sub
        End If

    End Sub
    ''' <summary>
    ''' Z offset of return 6 (slot 5). It shares slot 5 with the X handler, so each of the two tests
    ''' the other's stored value.
    ''' </summary>
    Private Sub inletoffz6_keydown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        If e.KeyValue = Keys.Enter Then
            Dim old_z As Double = inlet_offz(5)
            Dim old_zu As Integer = inlet_offzu(5)
            If Not IsNumeric(inletOffZ6.Text) OrElse CDbl(inletOffZ6.Text) < 0 Then
                MsgBox("Invalid Input")
                inletOffZ6.Text = CStr(old_z)
                inletOffZ6unit.SelectedIndex = old_zu
                update_crack = False
                Exit Sub
            End If
            Dim segPath As New Drawing2D.GraphicsPath()

            segPath.AddRectangle(New RectangleF(Me.returntoInch(inlet_offx(5), inlet_offxu(5)), Me.returntoInch(CDbl(inletOffZ6.Text), inletOffZ6unit.SelectedIndex), Me.returntoInch(inlet_len, inlet_lunit), Me.returntoInch(inlet_wid, inlet_wunit)))
            Dim segReg As New Region(segPath)
            segPath.Dispose()
            If intersect_inlet(segReg, 5) = False Then
                inlet_offz(5) = CDbl(inletOffZ6.Text)
                inlet_offzu(5) = inletOffZ6unit.SelectedIndex
                update_crack = True
            Else
                MsgBox("Return intersects with other returns or is going out of CRAC.", MsgBoxStyle.Information, "CoolSim")
                inletOffZ6.Text = CStr(old_z)
                inletOffZ6unit.SelectedIndex = old_zu
                update_crack = False
            End If
            segReg.Dispose()
        Else
            Exit Sub
        End If

    End Sub


    ''' <summary>
    ''' Returns True when reg1 is rejected: either out_of_unit reports it, or it overlaps one of
    ''' four bands bordering the rectangle (0, 0, crlen, crwid), or it overlaps any return other
    ''' than slot s. Returns False when every tested intersection is empty. A Graphics from the form
    ''' is needed only because the Region bounds and emptiness calls take one, and it is disposed on
    ''' every return path.
    ''' </summary>
    Public Function intersect_inlet(ByVal reg1 As Region, ByVal s As Integer) As Boolean
        Dim num As Integer = CracInletSpeciModule.inlet_num
        Dim totalreg As Integer = 4 + num
        ' VB sizes the array by upper bound, so it holds 5 + num slots. Slots 0 to 3 are the
        ' bands, 4 to 3 + num are returns, and the last slot is never filled or visited.
        Dim crac(totalreg) As Region
        Dim gr As Graphics
        Dim i As Integer
        Dim temppath As New Drawing2D.GraphicsPath()
        Dim segPath As RectangleF
        gr = Me.CreateGraphics()

        temppath.Reset()
        ' Four bands, each the size of the unit, placed above, right of, below and left of it. For
        ' example, with crlen 48 and crwid 24, band 0 spans x 0..48, y -24..0 and band 1 spans x
        ' 48..96, y 0..24.
        temppath.AddRectangle(New RectangleF(0, -crwid, crlen, crwid))
        crac(0) = New Region(temppath)
        temppath.Reset()
        temppath.AddRectangle(New RectangleF(crlen, 0, crlen, crwid))
        crac(1) = New Region(temppath)
        temppath.Reset()
        temppath.AddRectangle(New RectangleF(0, crwid, crlen, crwid))
        crac(2) = New Region(temppath)
        temppath.Reset()
        temppath.AddRectangle(New RectangleF(-crlen, 0, crlen, crwid))
        crac(3) = New Region(temppath)

        ' Return i goes to slot 4 + i and is built the same way as the candidate rectangle in the
        ' key handlers.
        Dim newstart As Integer = 4
        For i = 0 To num - 1
            If i <> s Then
                temppath.Reset()
                temppath.AddRectangle(New RectangleF(Me.returntoInch(inlet_offx(i), inlet_offxu(i)), Me.returntoInch(inlet_offz(i), inlet_offzu(i)), Me.returntoInch(inlet_len, inlet_lunit), Me.returntoInch(inlet_wid, inlet_wunit)))
                crac(newstart + i) = New Region(temppath)
                segPath = crac(newstart + i).GetBounds(gr)
            Else
                ' A Nothing slot is skipped by the overlap loop, which is how slot s is excluded.
                crac(newstart + i) = Nothing
            End If
        Next i
        ' This check runs before any overlap test, and a True from it ends the function at once.
        If out_of_unit(reg1, gr) Then
            gr.Dispose()
            Return True
        End If


        ' Crac.Length - 2 equals 3 + num, so the loop covers the four bands and all num return
        ' slots.
        For i = 0 To crac.Length - 2
            If crac(i) IsNot Nothing Then
                ' Intersect replaces each stored region with its overlap with reg1 and leaves reg1
                ' unchanged. The array is therefore usable only for this single test.
                crac(i).Intersect(reg1)

                ' The first non-empty overlap returns True at once. Empty overlaps keep the result
                ' False.
                If crac(i).IsEmpty(gr) = True Then
                    intersect_inlet = False
                Else
                    gr.Dispose()
                    Return True
                End If
            End If
        Next



        gr.Dispose()
        ' Reached only when no tested overlap was non-empty, giving False.
        Return intersect_inlet
    End Function
    ''' <summary>
    ''' Outlet counterpart of intersect_inlet, using outlet_num and the outlet_* offset, size and
    ''' unit arrays. The bands, the slot s exclusion and the early out_of_unit return work
    ''' identically.
    ''' </summary>
    Public Function intersect_outlet(ByVal reg1 As Region, ByVal s As Integer) As Boolean
        Dim num As Integer = CracInletSpeciModule.outlet_num
        Dim totalreg As Integer = 4 + num
        Dim crac(totalreg) As Region
        Dim gr As Graphics
        Dim i As Integer
        Dim temppath As New Drawing2D.GraphicsPath()
        gr = Me.CreateGraphics()

        temppath.Reset()
        temppath.AddRectangle(New RectangleF(0, -crwid, crlen, crwid))
        crac(0) = New Region(temppath)
        temppath.Reset()
        temppath.AddRectangle(New RectangleF(crlen, 0, crlen, crwid))
        crac(1) = New Region(temppath)
        temppath.Reset()
        temppath.AddRectangle(New RectangleF(0, crwid, crlen, crwid))
        crac(2) = New Region(temppath)
        temppath.Reset()
        temppath.AddRectangle(New RectangleF(-crlen, 0, crlen, crwid))
        crac(3) = New Region(temppath)

        Dim newstart As Integer = 4
        For i = 0 To num - 1
            If i <> s Then
                temppath.Reset()
                temppath.AddRectangle(New RectangleF(Me.returntoInch(outlet_offx(i), outlet_offxu(i)), Me.returntoInch(outlet_offz(i), outlet_offzu(i)), Me.returntoInch(outlet_len, outlet_lunit), Me.returntoInch(outlet_wid, outlet_wunit)))
                crac(newstart + i) = New Region(temppath)
            Else
                crac(newstart + i) = Nothing
            End If
        Next i
        If out_of_unit(reg1, gr) Then
            gr.Dispose()
            Return True
        End If


        For i = 0 To crac.Length - 2
            If crac(i) IsNot Nothing Then
                crac(i).Intersect(reg1)

                If crac(i).IsEmpty(gr) = True Then
                    intersect_outlet = False
                Else
                    gr.Dispose()
                    Return True
                End If
            End If
        Next

        gr.Dispose()
        Return intersect_outlet
    End Function
    ''' <summary>
    ''' Converts x from the unit at combo index id to inches. Index 0 is feet (5 gives 60), 1 is
    ''' inches, 2 is metres (1 gives about 39.37), 3 is centimetres and 4 is millimetres (25.4 gives
    ''' 1). Any other index matches no Case, so the function returns Double's default of 0.
    ''' </summary>
    Public Function returntoInch(ByVal x As Double, ByVal id As Integer) As Double

        Select Case id
            'ft -- index 0  in --1 m --2 cm --3 mm --4
            Case 0
                Return 12 * x
            Case 1
                Return x
            Case 2
                ' Dividing by 0.3048 gives feet and multiplying by 12 gives inches. The centimetre
                ' and millimetre cases use the same path with 30.48 and 304.8.
                Return (x / 0.3048) * 12
            Case 3
                Return (x / 30.48) * 12
            Case 4
                Return (x / 304.8) * 12

        End Select
    End Function

    ''' <summary>
    ''' Unit change for the shared return length. The stored length is converted from its old unit
    ''' index through returntofeetindex and returnUsingUnit into the new unit, and shown. It must be
    ''' read before inlet_lunit is overwritten, because that index is what the conversion starts
    ''' from.
    ''' </summary>
    Private Sub inletLenunit_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles inletLenunit.SelectedIndexChanged
        inletLen.Text = CStr(Me.returnUsingUnit(Me.returntofeetindex(inlet_len, inlet_lunit), inletLenunit.SelectedIndex))
        ' The stored value is re-parsed from the displayed text, so it matches exactly what the
        ' box shows.
        inlet_len = CDbl(inletLen.Text)
        inlet_lunit = inletLenunit.SelectedIndex
    End Sub

    ''' <summary>
    ''' Same conversion order for the shared return width and inlet_wunit.
    ''' </summary>
    Private Sub inletwidUnit_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles inletwidUnit.SelectedIndexChanged
        inletWid.Text = CStr(Me.returnUsingUnit(Me.returntofeetindex(inlet_wid, inlet_wunit), inletwidUnit.SelectedIndex))
        inlet_wid = CDbl(inletWid.Text)
        inlet_wunit = inletwidUnit.SelectedIndex

    End Sub

    ''' <summary>
    ''' Unit change for X offset 1. This only re-expresses the stored value in the new unit and runs
    ''' no overlap test, unlike the Enter handlers.
    ''' </summary>
    Private Sub inletoffx1Unit_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles inletOffX1unit.SelectedIndexChanged
        inletOffX1.Text = CStr(Me.returnUsingUnit(Me.returntofeetindex(inlet_offx(0), inlet_offxu(0)), inletOffX1unit.SelectedIndex))
        inlet_offx(0) = CDbl(inletOffX1.Text)
        inlet_offxu(0) = inletOffX1unit.SelectedIndex

    End Sub
    ''' <summary>
    ''' X offset 2, slot 1. The value is converted and shown, then stored value and unit index are
    ''' updated in that order.
    ''' </summary>
    Private Sub inletOffX2unit_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles inletOffX2unit.SelectedIndexChanged
        inletOffX2.Text = CStr(Me.returnUsingUnit(Me.returntofeetindex(inlet_offx(1), inlet_offxu(1)), inletOffX2unit.SelectedIndex))
        inlet_offx(1) = CDbl(inletOffX2.Text)
        inlet_offxu(1) = inletOffX2unit.SelectedIndex
    End Sub
    ''' <summary>
    ''' X offset 3, slot 2. Same conversion and update order.
    ''' </summary>
    Private Sub inletOffX3unit_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles inletOffX3unit.SelectedIndexChanged
        inletOffX3.Text = CStr(Me.returnUsingUnit(Me.returntofeetindex(inlet_offx(2), inlet_offxu(2)), inletOffX3unit.SelectedIndex))
        inlet_offx(2) = CDbl(inletOffX3.Text)
        inlet_offxu(2) = inletOffX3unit.SelectedIndex
    End Sub
    ''' <summary>
    ''' X offset 4, slot 3. Same conversion and update order.
    ''' </summary>
    Private Sub inletOffX4unit_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles inletOffX4unit.SelectedIndexChanged
        inletOffX4.Text = CStr(Me.returnUsingUnit(Me.returntofeetindex(inlet_offx(3), inlet_offxu(3)), inletOffX4unit.SelectedIndex))
        inlet_offx(3) = CDbl(inletOffX4.Text)
        inlet_offxu(3) = inletOffX4unit.SelectedIndex
    End Sub
    ''' <summary>
    ''' X offset 5, slot 4. Same conversion and update order.
    ''' </summary>
    Private Sub inletOffX5unit_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles inletOffX5unit.SelectedIndexChanged
        inletOffX5.Text = CStr(Me.returnUsingUnit(Me.returntofeetindex(inlet_offx(4), inlet_offxu(4)), inletOffX5unit.SelectedIndex))
        inlet_offx(4) = CDbl(inletOffX5.Text)
        inlet_offxu(4) = inletOffX5unit.SelectedIndex
    End Sub
    ''' <summary>
    ''' X offset 6, slot 5. This also runs when the Enter handler restores the old unit index after
    ''' a rejection.
    ''' </summary>
    Private Sub inletOffX6unit_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles inletOffX6unit.SelectedIndexChanged
        inletOffX6.Text = CStr(Me.returnUsingUnit(Me.returntofeetindex(inlet_offx(5), inlet_offxu(5)), inletOffX6unit.SelectedIndex))
        inlet_offx(5) = CDbl(inletOffX6.Text)
        inlet_offxu(5) = inletOffX6unit.SelectedIndex
    End Sub
    ''' <summary>
    ''' Z offset 1, slot 0. Same convert, display, then store pattern as the X handlers.
    ''' </summary>
    Private Sub inletoffz1Unit_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles inletOffZ1unit.SelectedIndexChanged
        inletOffZ1.Text = CStr(Me.returnUsingUnit(Me.returntofeetindex(inlet_offz(0), inlet_offzu(0)), inletOffZ1unit.SelectedIndex))
        inlet_offz(0) = CDbl(inletOffZ1.Text)
        inlet_offzu(0) = inletOffZ1unit.SelectedIndex
    End Sub
    ''' <summary>
    ''' Z offset 2, slot 1. Same pattern.
    ''' </summary>
    Private Sub inletoffz2unit_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles inletOffZ2unit.SelectedIndexChanged
        inletOffZ2.Text = CStr(Me.returnUsingUnit(Me.returntofeetindex(inlet_offz(1), inlet_offzu(1)), inletOffZ2unit.SelectedIndex))
        inlet_offz(1) = CDbl(inletOffZ2.Text)
        inlet_offzu(1) = inletOffZ2unit.SelectedIndex
    End Sub
    ''' <summary>
    ''' Z offset 3, slot 2. The combo is inletOffZ3unit and the box inletOffZ3.
    ''' </summary>
    Private Sub inletoffz3unit_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles inletOffZ3unit.SelectedIndexChanged
        inletOffZ3.Text = CStr(Me.returnUsingUnit(Me.returntofeetindex(inlet_offz(2), inlet_offzu(2)), inletOffZ3unit.SelectedIndex))
        inlet_offz(2) = CDbl(inletOffZ3.Text)
        inlet_offzu(2) = inletOffZ3unit.SelectedIndex
    End Sub
    ''' <summary>
    ''' Z offset 4, slot 3. Same pattern.
    ''' </summary>
    Private Sub inletoffz4unit_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles inletOffZ4unit.SelectedIndexChanged
        inletOffZ4.Text = CStr(Me.returnUsingUnit(Me.returntofeetindex(inlet_offz(3), inlet_offzu(3)), inletOffZ4unit.SelectedIndex))
        inlet_offz(3) = CDbl(inletOffZ4.Text)
        inlet_offzu(3) = inletOffZ4unit.SelectedIndex
    End Sub
    ''' <summary>
    ''' Z offset 5, slot 4. Same pattern.
    ''' </summary>
    Private Sub inletoffz5unit_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles inletOffZ5unit.SelectedIndexChanged
        inletOffZ5.Text = CStr(Me.returnUsingUnit(Me.returntofeetindex(inlet_offz(4), inlet_offzu(4)), inletOffZ5unit.SelectedIndex))
        inlet_offz(4) = CDbl(inletOffZ5.Text)
        inlet_offzu(4) = inletOffZ5unit.SelectedIndex
    End Sub
    ''' <summary>
    ''' Z offset 6, slot 5. Same pattern.
    ''' </summary>
    Private Sub inletoffz6unit_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles inletOffZ6unit.SelectedIndexChanged
        inletOffZ6.Text = CStr(Me.returnUsingUnit(Me.returntofeetindex(inlet_offz(5), inlet_offzu(5)), inletOffZ6unit.SelectedIndex))
        inlet_offz(5) = CDbl(inletOffZ6.Text)
        inlet_offzu(5) = inletOffZ6unit.SelectedIndex
    End Sub

    ''' <summary>
    ''' Outlet length unit change. It converts outlet_len from outlet_lunit into the new unit, then
    ''' stores the displayed value and the new index.
    ''' </summary>
    Private Sub outletLenunit_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles outletLenUnit.SelectedIndexChanged
        outletLen.Text = CStr(Me.returnUsingUnit(Me.returntofeetindex(outlet_len, outlet_lunit), outletLenUnit.SelectedIndex))
        outlet_len = CDbl(outletLen.Text)
        outlet_lunit = outletLenUnit.SelectedIndex
    End Sub

    ''' <summary>
    ''' Outlet width unit change, same order. Reading outlet_wunit before overwriting it is what
    ''' keeps the conversion correct.
    ''' </summary>
    Private Sub outletwidUnit_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles outletWidUnit.SelectedIndexChanged
        outletWid.Text = CStr(Me.returnUsingUnit(Me.returntofeetindex(outlet_wid, outlet_wunit), outletWidUnit.SelectedIndex))
        outlet_wid = CDbl(outletWid.Text)
        outlet_wunit = outletWidUnit.SelectedIndex
    End Sub

End Class
