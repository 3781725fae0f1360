' Validates offsets typed into the per-opening offset boxes and writes them into the shared arrays
' of CracInletSpeciModule only when the opening would still fit. Each KeyDown handler waits for
' Enter and saves the stored offset and unit index for its slot. It refuses non-numeric or
' negative text. Otherwise it builds a rectangle from the typed value on its own axis, the stored
' value on the other axis and the shared length and width, and asks intersect_outlet or
' intersect_inlet whether it collides. On success the arrays take the text and unit and
' update_crack becomes True; on any refusal the box and unit selector are restored from the saved
' pair and update_crack becomes False. Box N always maps to array slot N minus 1.
Partial Public Class CracRSDimXYForm
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Handles the fifth outlet's X offset, slot 4 of outlet_offx and outlet_offxu. It has no
    ''' Handles clause, so it runs only after it is attached to the text box's KeyDown event with
    ''' AddHandler.
    ''' </summary>
    Private Sub outletoffx5_keydown(sender As Object, e As System.Windows.Forms.KeyEventArgs)
        ' The check runs only when the user commits the value, not on
        ' each keystroke.
        If e.KeyValue = Keys.Enter Then
            ' The stored offset and unit are read before any check. Both refusal branches then
            ' restore the same committed pair, including the unit selector, which the user may
            ' have changed along with the text.
            Dim off_x5 As Double = CracInletSpeciModule.outlet_offx(4)
            Dim off_x5u As Integer = CracInletSpeciModule.outlet_offxu(4)
            ' CDbl parses with the current culture and raises an exception on empty or non-numeric
            ' text. IsNumeric screens such text first, so it is refused like a negative value and
            ' never reaches the stored arrays.
            If Not IsNumeric(Me.outletOffX5.Text()) OrElse CDbl(Me.outletOffX5.Text()) < 0 Then
                ' Text such as "abc" or "-2" lands here. "0" passes and goes on to the overlap
                ' test, so a zero offset is allowed as long as the rectangle fits.
                MsgBox("Invalid Input")
                outletOffX5.Text() = CStr(off_x5)
                outletOffX5unit.SelectedIndex() = off_x5u
                ' A refused entry leaves the arrays untouched and sets update_crack to False, so
                ' the flag reflects only the latest Enter press, not earlier successful ones.
                update_crack = False
            Else

                ' The candidate rectangle is built as a path and turned into a Region because
                ' intersect_outlet takes a Region rather than raw coordinates.
                Dim candidatePath As New System.Drawing.Drawing2D.GraphicsPath
                candidatePath.Reset()
                ' X comes from the typed text with the selected unit, Y from the stored Z offset
                ' of the same slot, width from outlet_len and height from outlet_wid. Each value
                ' goes through returntoInch with its unit index and is narrowed to Single. For
                ' example, typing 3 with unit index k while outlet_offz(4) holds 2 gives a
                ' rectangle at (returntoInch(3, k), returntoInch(2, outlet_offzu(4))) with the
                ' shared outlet size.
                candidatePath.AddRectangle(New RectangleF(CSng(returntoInch(CDbl(outletOffX5.Text), outletOffX5unit.SelectedIndex)), CSng(returntoInch(outlet_offz(4), outlet_offzu(4))), CSng(returntoInch(outlet_len, outlet_lunit)), CSng(returntoInch(outlet_wid, outlet_wunit))))
                Dim candidateRegion As Region = New Region(candidatePath)
                ' The path is disposed once the Region has been built from it; nothing below reads
                ' the path again.
                candidatePath.Dispose()
                ' Slot index 4 goes along with the region, and it is the same index whose arrays
                ' are written on success.
                Dim candidateHit As Boolean = intersect_outlet(candidateRegion, 4)
                ' The region is disposed as soon as the call returns, so intersect_outlet must be
                ' finished with it by then and must keep no reference to it.
                candidateRegion.Dispose()
                If candidateHit = False Then
                    ' CDbl parses the same text again. The text has not changed since the check,
                    ' so the committed value equals the one that was tested.
                    CracInletSpeciModule.outlet_offx(4) = CDbl(Me.outletOffX5.Text())
                    ' The unit index is stored beside the value, so later conversions of this
                    ' offset use the unit it was typed in.
                    CracInletSpeciModule.outlet_offxu(4) = outletOffX5unit.SelectedIndex()
                    update_crack = True

                Else
                    ' Outlets are called supplies in the message. The text and unit selector are
                    ' then set back to the saved values, so the box shows what the arrays still
                    ' hold.
                    MsgBox("Supply intersects with other supplies or is going out of CRAC.", MsgBoxStyle.Information, "CoolSim")
                    outletOffX5.Text() = CStr(off_x5)
                    ' Assigning SelectedIndex throws if the stored index lies outside the
                    ' selector's item range, so outlet_offxu entries must stay valid indices for
                    ' this combo box.
                    outletOffX5unit.SelectedIndex() = off_x5u
                    update_crack = False

                End If
            End If
        Else

        End If
    End Sub
    ''' <summary>
    ''' Follows the same flow for the sixth outlet's X offset, slot 5 of the outlet X arrays.
    ''' </summary>
    Private Sub outletoffx6_keydown(sender As Object, e As System.Windows.Forms.KeyEventArgs)
        If e.KeyValue = Keys.Enter Then
            Dim off_x6 As Double = CracInletSpeciModule.outlet_offx(5)
            Dim off_x6u As Integer = CracInletSpeciModule.outlet_offxu(5)
            If Not IsNumeric(Me.outletOffX6.Text()) OrElse CDbl(Me.outletOffX6.Text()) < 0 Then
                MsgBox("Invalid Input")
                outletOffX6.Text() = CStr(off_x6)
                outletOffX6unit.SelectedIndex() = off_x6u
                update_crack = False
            Else

                Dim candidatePath As New System.Drawing.Drawing2D.GraphicsPath
                candidatePath.Reset()
                ' Only the X term reflects the user's edit. Y is read from the committed
                ' outlet_offz(5), so text typed into outletOffZ6 without pressing Enter is not
                ' part of this test.
                candidatePath.AddRectangle(New RectangleF(CSng(returntoInch(CDbl(outletOffX6.Text), outletOffX6unit.SelectedIndex)), CSng(returntoInch(outlet_offz(5), outlet_offzu(5))), CSng(returntoInch(outlet_len, outlet_lunit)), CSng(returntoInch(outlet_wid, outlet_wunit))))
                Dim candidateRegion As Region = New Region(candidatePath)
                candidatePath.Dispose()
                ' Slot 5 is passed here and written below. A mismatch between the two would test
                ' one outlet and store another.
                Dim candidateHit As Boolean = intersect_outlet(candidateRegion, 5)
                candidateRegion.Dispose()
                If candidateHit = False Then
                    ' The arrays change only on this branch, after the overlap test has cleared
                    ' the candidate.
                    CracInletSpeciModule.outlet_offx(5) = CDbl(Me.outletOffX6.Text())
                    CracInletSpeciModule.outlet_offxu(5) = outletOffX6unit.SelectedIndex()
                    ' update_crack becomes True only when a new offset has been stored.
                    update_crack = True

                Else
                    MsgBox("Supply intersects with other supplies or is going out of CRAC.", MsgBoxStyle.Information, "CoolSim")
                    outletOffX6.Text() = CStr(off_x6)
                    outletOffX6unit.SelectedIndex() = off_x6u
                    update_crack = False

                End If
            End If
        Else

        End If
    End Sub
    ''' <summary>
    ''' Handles the first outlet's Z offset, slot 0. In the Z handlers the roles swap: the typed
    ''' value becomes the rectangle's Y, and the stored X offset of the same slot supplies its X.
    ''' </summary>
    Private Sub outletoffz1_keydown(sender As Object, e As System.Windows.Forms.KeyEventArgs)
        If e.KeyValue = Keys.Enter Then
            Dim off_z1 As Double = CracInletSpeciModule.outlet_offz(0)
            Dim off_z1u As Integer = CracInletSpeciModule.outlet_offzu(0)
            If Not IsNumeric(Me.outletOffZ1.Text()) OrElse CDbl(Me.outletOffZ1.Text()) < 0 Then
                MsgBox("Invalid Input")
                outletOffZ1.Text() = CStr(off_z1)
                outletOffZ1unit.SelectedIndex() = off_z1u
                update_crack = False
            Else

                Dim candidatePath As New System.Drawing.Drawing2D.GraphicsPath
                ' For example, with outlet_offx(0) holding 4 in unit index u and the user typing
                ' 1.5 in unit index k, the rectangle starts at (returntoInch(4, u),
                ' returntoInch(1.5, k)). It spans returntoInch(outlet_len, outlet_lunit) by
                ' returntoInch(outlet_wid, outlet_wunit).
                candidatePath.AddRectangle(New RectangleF(CSng(returntoInch(CracInletSpeciModule.outlet_offx(0), CracInletSpeciModule.outlet_offxu(0))), CSng(returntoInch(CDbl(outletOffZ1.Text), outletOffZ1unit.SelectedIndex)), CSng(returntoInch(outlet_len, outlet_lunit)), CSng(returntoInch(outlet_wid, outlet_wunit))))
                Dim candidateRegion As Region = New Region(candidatePath)
                candidatePath.Dispose()
                ' Slot 0 matches the index of outlet_offz and outlet_offzu written on success.
                Dim candidateHit As Boolean = intersect_outlet(candidateRegion, 0)
                candidateRegion.Dispose()
                If candidateHit = False Then
                    ' The value stored is the one CDbl yields under the current culture, which is
                    ' the same parse that passed validation.
                    CracInletSpeciModule.outlet_offz(0) = CDbl(Me.outletOffZ1.Text())
                    CracInletSpeciModule.outlet_offzu(0) = outletOffZ1unit.SelectedIndex()
                    update_crack = True


                Else
                    ' Rolling back the unit selector as well as the text keeps the displayed pair
                    ' consistent with outlet_offz(0) and outlet_offzu(0).
                    MsgBox("Supply intersects with other supplies or is going out of CRAC.", MsgBoxStyle.Information, "CoolSim")
                    outletOffZ1.Text() = CStr(off_z1)
                    outletOffZ1unit.SelectedIndex() = off_z1u
                    update_crack = False
                End If
            End If
        Else
        End If
    End Sub
    ''' <summary>
    ''' Handles the second outlet's Z offset, slot 1 of the outlet Z arrays.
    ''' </summary>
    Private Sub outletoffz2_keydown(sender As Object, e As System.Windows.Forms.KeyEventArgs)
        If e.KeyValue = Keys.Enter Then
            Dim off_z2 As Double = CracInletSpeciModule.outlet_offz(1)
            Dim off_z2u As Integer = CracInletSpeciModule.outlet_offzu(1)

            ' "-0.5" passes IsNumeric, but CDbl gives a value below zero, so the second operand
            ' refuses it.
            If Not IsNumeric(Me.outletOffZ2.Text()) OrElse CDbl(Me.outletOffZ2.Text()) < 0 Then
                MsgBox("Invalid Input")
                outletOffZ2.Text() = CStr(off_z2)
                outletOffZ2unit.SelectedIndex() = off_z2u
                update_crack = False

            Else
                Dim candidatePath As New System.Drawing.Drawing2D.GraphicsPath
                ' RectangleF takes Single values, so the overlap test works at Single precision
                ' while outlet_offz(1) keeps the full Double parsed from the text.
                candidatePath.AddRectangle(New RectangleF(CSng(returntoInch(CracInletSpeciModule.outlet_offx(1), CracInletSpeciModule.outlet_offxu(1))), CSng(returntoInch(CDbl(outletOffZ2.Text), outletOffZ2unit.SelectedIndex)), CSng(returntoInch(outlet_len, outlet_lunit)), CSng(returntoInch(outlet_wid, outlet_wunit))))
                Dim candidateRegion As Region = New Region(candidatePath)
                candidatePath.Dispose()
                ' The answer is kept in a local so the region can be disposed before the branch
                ' runs.
                Dim candidateHit As Boolean = intersect_outlet(candidateRegion, 1)
                candidateRegion.Dispose()
                If candidateHit = False Then
                    ' This commit is reached only when intersect_outlet returned False for slot 1.
                    CracInletSpeciModule.outlet_offz(1) = CDbl(Me.outletOffZ2.Text())
                    CracInletSpeciModule.outlet_offzu(1) = outletOffZ2unit.SelectedIndex()
                    update_crack = True

                Else

                    ' The saved off_z2 and off_z2u put the box back to the last committed state,
                    ' whatever the user typed or selected.
                    MsgBox("Supply intersects with other supplies or is going out of CRAC.", MsgBoxStyle.Information, "CoolSim")
                    outletOffZ2.Text() = CStr(off_z2)
                    outletOffZ2unit.SelectedIndex() = off_z2u
                    update_crack = False
                End If
            End If
        Else
        End If
    End Sub
    ''' <summary>
    ''' Handles the third outlet's Z offset, slot 2 of the outlet Z arrays.
    ''' </summary>
    Private Sub outletoffz3_keydown(sender As Object, e As System.Windows.Forms.KeyEventArgs)
        If e.KeyValue = Keys.Enter Then
            Dim off_z3 As Double = CracInletSpeciModule.outlet_offz(2)
            Dim off_z3u As Integer = CracInletSpeciModule.outlet_offzu(2)

            ' Text is read three times in this handler (check, rectangle, commit), and all three
            ' reads see the same unchanged box content.
            If Not IsNumeric(Me.outletOffZ3.Text()) OrElse CDbl(Me.outletOffZ3.Text()) < 0 Then
                MsgBox("Invalid Input")
                outletOffZ3.Text() = CStr(off_z3)
                outletOffZ3unit.SelectedIndex() = off_z3u
                update_crack = False
            Else

                Dim candidatePath As New System.Drawing.Drawing2D.GraphicsPath
                ' Every outlet candidate in these handlers uses the same outlet_len and
                ' outlet_wid, so the six outlet rectangles differ only in their offsets.
                candidatePath.AddRectangle(New RectangleF(CSng(returntoInch(CracInletSpeciModule.outlet_offx(2), CracInletSpeciModule.outlet_offxu(2))), CSng(returntoInch(CDbl(outletOffZ3.Text), outletOffZ3unit.SelectedIndex)), CSng(returntoInch(outlet_len, outlet_lunit)), CSng(returntoInch(outlet_wid, outlet_wunit))))
                Dim candidateRegion As Region = New Region(candidatePath)
                candidatePath.Dispose()
                ' Slot 2 is passed here and written below.
                Dim candidateHit As Boolean = intersect_outlet(candidateRegion, 2)
                candidateRegion.Dispose()
                ' The arrays and update_crack change together, only after a clear overlap result.
                If candidateHit = False Then
                    CracInletSpeciModule.outlet_offz(2) = CDbl(Me.outletOffZ3.Text())
                    CracInletSpeciModule.outlet_offzu(2) = outletOffZ3unit.SelectedIndex()
                    update_crack = True

                Else
                    ' After the message, the text and unit selector both return to the values
                    ' saved at the top of the handler.
                    MsgBox("Supply intersects with other supplies or is going out of CRAC.", MsgBoxStyle.Information, "CoolSim")
                    outletOffZ3.Text() = CStr(off_z3)
                    outletOffZ3unit.SelectedIndex() = off_z3u
                    update_crack = False

                End If
            End If
        Else

        End If

    End Sub
    ''' <summary>
    ''' Handles the fourth outlet's Z offset, slot 3 of the outlet Z arrays.
    ''' </summary>
    Private Sub outletoffz4_keydown(sender As Object, e As System.Windows.Forms.KeyEventArgs)
        If e.KeyValue = Keys.Enter Then
            Dim off_z4 As Double = CracInletSpeciModule.outlet_offz(3)
            Dim off_z4u As Integer = CracInletSpeciModule.outlet_offzu(3)

            If Not IsNumeric(Me.outletOffZ4.Text()) OrElse CDbl(Me.outletOffZ4.Text()) < 0 Then
                MsgBox("Invalid Input")
                outletOffZ4.Text() = CStr(off_z4)
                outletOffZ4unit.SelectedIndex() = off_z4u
                update_crack = False
            Else

                Dim candidatePath As New System.Drawing.Drawing2D.GraphicsPath
                ' X comes from the committed outlet_offx(3) and outlet_offxu(3), and Y from the
                ' typed Z text and its unit selector.
                candidatePath.AddRectangle(New RectangleF(CSng(returntoInch(CracInletSpeciModule.outlet_offx(3), CracInletSpeciModule.outlet_offxu(3))), CSng(returntoInch(CDbl(outletOffZ4.Text), outletOffZ4unit.SelectedIndex)), CSng(returntoInch(outlet_len, outlet_lunit)), CSng(returntoInch(outlet_wid, outlet_wunit))))
                Dim candidateRegion As Region = New Region(candidatePath)
                candidatePath.Dispose()
                ' Slot 3 is the same index written on success.
                Dim candidateHit As Boolean = intersect_outlet(candidateRegion, 3)
                candidateRegion.Dispose()
                If candidateHit = False Then


                    ' The commit runs only after the region has been disposed. If the overlap call
                    ' throws, this line is never reached and the arrays keep their old values.
                    CracInletSpeciModule.outlet_offz(3) = CDbl(Me.outletOffZ4.Text())
                    CracInletSpeciModule.outlet_offzu(3) = outletOffZ4unit.SelectedIndex()
                    update_crack = True


                Else
                    ' Restores the saved pair and sets update_crack to False, matching the
                    ' invalid-input branch.
                    MsgBox("Supply intersects with other supplies or is going out of CRAC.", MsgBoxStyle.Information, "CoolSim")
                    outletOffZ4.Text() = CStr(off_z4)
                    outletOffZ4unit.SelectedIndex() = off_z4u
                    update_crack = False
                End If
            End If
        Else

        End If
    End Sub
    ''' <summary>
    ''' Handles the fifth outlet's Z offset, slot 4. It shares slot 4 with outletoffx5_keydown, and
    ''' each handler reads the other's stored axis, so committing X first means this Z test uses the
    ''' new X.
    ''' </summary>
    Private Sub outletoffz5_keydown(sender As Object, e As System.Windows.Forms.KeyEventArgs)
        If e.KeyValue = Keys.Enter Then
            Dim off_z5 As Double = CracInletSpeciModule.outlet_offz(4)
            Dim off_z5u As Integer = CracInletSpeciModule.outlet_offzu(4)

            If Not IsNumeric(Me.outletOffZ5.Text()) OrElse CDbl(Me.outletOffZ5.Text()) < 0 Then
                MsgBox("Invalid Input")
                outletOffZ5.Text() = CStr(off_z5)
                outletOffZ5unit.SelectedIndex() = off_z5u
                update_crack = False

            Else

                Dim candidatePath As New System.Drawing.Drawing2D.GraphicsPath
                ' If outlet_offx(4) was just committed through the X handler, this rectangle
                ' already reflects it.
                candidatePath.AddRectangle(New RectangleF(CSng(returntoInch(CracInletSpeciModule.outlet_offx(4), CracInletSpeciModule.outlet_offxu(4))), CSng(returntoInch(CDbl(outletOffZ5.Text), outletOffZ5unit.SelectedIndex)), CSng(returntoInch(outlet_len, outlet_lunit)), CSng(returntoInch(outlet_wid, outlet_wunit))))
                Dim candidateRegion As Region = New Region(candidatePath)
                candidatePath.Dispose()
                ' Slot 4 is passed here and written below.
                Dim candidateHit As Boolean = intersect_outlet(candidateRegion, 4)
                candidateRegion.Dispose()
                If candidateHit = False Then
                    ' outlet_offz(4) and outlet_offzu(4) are written only when the fifth outlet's
                    ' rectangle cleared the test.
                    CracInletSpeciModule.outlet_offz(4) = CDbl(Me.outletOffZ5.Text())
                    CracInletSpeciModule.outlet_offzu(4) = outletOffZ5unit.SelectedIndex()
                    update_crack = True

                Else

                    ' The refusal message is the same one the X handlers show, whichever axis
                    ' caused the overlap.
                    MsgBox("Supply intersects with other supplies or is going out of CRAC.", MsgBoxStyle.Information, "CoolSim")
                    outletOffZ5.Text() = CStr(off_z5)
                    outletOffZ5unit.SelectedIndex() = off_z5u
                    update_crack = False
                End If
            End If
        Else
        End If
    End Sub
    ''' <summary>
    ''' Handles the sixth outlet's Z offset, slot 5 of the outlet Z arrays.
    ''' </summary>
    Private Sub outletoffz6_keydown(sender As Object, e As System.Windows.Forms.KeyEventArgs)
        If e.KeyValue = Keys.Enter Then
            Dim off_z6 As Double = CracInletSpeciModule.outlet_offz(5)
            Dim off_z6u As Integer = CracInletSpeciModule.outlet_offzu(5)

            If Not IsNumeric(Me.outletOffZ6.Text()) OrElse CDbl(Me.outletOffZ6.Text()) < 0 Then
                MsgBox("Invalid Input")
                outletOffZ6.Text() = CStr(off_z6)
                outletOffZ6unit.SelectedIndex() = off_z6u
                update_crack = False

            Else

                Dim candidatePath As New System.Drawing.Drawing2D.GraphicsPath
                ' Y comes from the typed text; X, width and height come from stored values for
                ' slot 5 and the shared outlet size.
                candidatePath.AddRectangle(New RectangleF(CSng(returntoInch(CracInletSpeciModule.outlet_offx(5), CracInletSpeciModule.outlet_offxu(5))), CSng(returntoInch(CDbl(outletOffZ6.Text), outletOffZ6unit.SelectedIndex)), CSng(returntoInch(outlet_len, outlet_lunit)), CSng(returntoInch(outlet_wid, outlet_wunit))))
                Dim candidateRegion As Region = New Region(candidatePath)
                candidatePath.Dispose()
                ' Slot 5 is passed here and written below.
                Dim candidateHit As Boolean = intersect_outlet(candidateRegion, 5)
                candidateRegion.Dispose()
                If candidateHit = False Then
                    ' The value is stored only after the overlap test passes.
                    CracInletSpeciModule.outlet_offz(5) = CDbl(Me.outletOffZ6.Text())
                    CracInletSpeciModule.outlet_offzu(5) = outletOffZ6unit.SelectedIndex()
                    update_crack = True

                Else
                    ' Text and unit are rolled back to off_z6 and off_z6u.
                    MsgBox("Supply intersects with other supplies or is going out of CRAC.", MsgBoxStyle.Information, "CoolSim")
                    outletOffZ6.Text() = CStr(off_z6)
                    outletOffZ6unit.SelectedIndex() = off_z6u
                    update_crack = False
                End If
            End If
        Else
        End If
    End Sub
    ''' <summary>
    ''' Handles the first inlet's X offset, slot 0 of inlet_offx and inlet_offxu. The flow matches
    ''' the outlet handlers but uses the inlet arrays, inlet_len, inlet_wid and intersect_inlet.
    ''' </summary>
    Private Sub inletoffx1_keydown(sender As Object, e As System.Windows.Forms.KeyEventArgs)
        If e.KeyValue = Keys.Enter Then
            Dim off_x1 As Double = CracInletSpeciModule.inlet_offx(0)
            Dim off_x1u As Integer = CracInletSpeciModule.inlet_offxu(0)
            ' Non-numeric or negative text is refused before any geometry is built.
            If Not IsNumeric(Me.inletOffX1.Text()) OrElse CDbl(Me.inletOffX1.Text()) < 0 Then
                MsgBox("Invalid Input")
                inletOffX1.Text() = CStr(off_x1)
                inletOffX1unit.SelectedIndex() = off_x1u
                update_crack = False
            Else

                Dim candidatePath As New System.Drawing.Drawing2D.GraphicsPath
                candidatePath.Reset()
                ' Y comes from the stored inlet_offz(0), so the X edit is tested together with the
                ' inlet's committed Z position.
                candidatePath.AddRectangle(New RectangleF(CSng(returntoInch(CDbl(inletOffX1.Text), inletOffX1unit.SelectedIndex)), CSng(returntoInch(CracInletSpeciModule.inlet_offz(0), CracInletSpeciModule.inlet_offzu(0))), CSng(returntoInch(inlet_len, inlet_lunit)), CSng(returntoInch(inlet_wid, inlet_wunit))))
                Dim candidateRegion As Region = New Region(candidatePath)
                candidatePath.Dispose()
                ' The check goes through intersect_inlet with slot 0, the same slot written on
                ' success.
                Dim candidateHit As Boolean = intersect_inlet(candidateRegion, 0)
                candidateRegion.Dispose()
                If candidateHit = False Then
                    ' The typed value and its unit are stored together, so the pair stays
                    ' consistent.
                    CracInletSpeciModule.inlet_offx(0) = CDbl(Me.inletOffX1.Text())
                    CracInletSpeciModule.inlet_offxu(0) = inletOffX1unit.SelectedIndex()
                    update_crack = True
                Else
                    ' Inlets are called returns in the message. The rollback that follows mirrors
                    ' the outlet handlers.
                    MsgBox("Return intersects with other returns or is going out of CRAC.", MsgBoxStyle.Information, "CoolSim")
                    inletOffX1.Text() = CStr(off_x1)
                    inletOffX1unit.SelectedIndex() = off_x1u
                    update_crack = False

                End If
            End If
        Else
        End If
    End Sub
    ''' <summary>
    ''' Handles the second inlet's X offset, slot 1 of the inlet X arrays.
    ''' </summary>
    Private Sub inletoffx2_keydown(sender As Object, e As System.Windows.Forms.KeyEventArgs)
        If e.KeyValue = Keys.Enter Then
            Dim off_x2 As Double = CracInletSpeciModule.inlet_offx(1)
            Dim off_x2u As Integer = CracInletSpeciModule.inlet_offxu(1)
            If Not IsNumeric(Me.inletOffX2.Text()) OrElse CDbl(Me.inletOffX2.Text()) < 0 Then
                MsgBox("Invalid Input")
                inletOffX2.Text() = CStr(off_x2)
                inletOffX2unit.SelectedIndex() = off_x2u
                update_crack = False
            Else

                Dim candidatePath As New System.Drawing.Drawing2D.GraphicsPath
                ' Builds the inlet rectangle from the typed X, the stored inlet_offz(1) and the
                ' shared inlet size.
                candidatePath.AddRectangle(New RectangleF(CSng(returntoInch(CDbl(inletOffX2.Text), inletOffX2unit.SelectedIndex)), CSng(returntoInch(CracInletSpeciModule.inlet_offz(1), CracInletSpeciModule.inlet_offzu(1))), CSng(returntoInch(inlet_len, inlet_lunit)), CSng(returntoInch(inlet_wid, inlet_wunit))))
                Dim candidateRegion As Region = New Region(candidatePath)
                candidatePath.Dispose()
                ' Slot 1 is passed here and written below.
                Dim candidateHit As Boolean = intersect_inlet(candidateRegion, 1)
                candidateRegion.Dispose()
                If candidateHit = False Then
                    ' This commit is reached only when intersect_inlet returned False.
                    CracInletSpeciModule.inlet_offx(1) = CDbl(Me.inletOffX2.Text())
                    CracInletSpeciModule.inlet_offxu(1) = inletOffX2unit.SelectedIndex()
                    update_crack = True

                Else

                    ' The saved off_x2 and off_x2u restore the box after an overlap.
                    MsgBox("Return intersects with other returns or is going out of CRAC.", MsgBoxStyle.Information, "CoolSim")
                    inletOffX2.Text() = CStr(off_x2)
                    inletOffX2unit.SelectedIndex() = off_x2u
                    update_crack = False
                End If
            End If
        Else
        End If
    End Sub
    ''' <summary>
    ''' Handles the third inlet's X offset, slot 2 of the inlet X arrays.
    ''' </summary>
    Private Sub inletoffx3_keydown(sender As Object, e As System.Windows.Forms.KeyEventArgs)
        If e.KeyValue = Keys.Enter Then
            Dim off_x3 As Double = CracInletSpeciModule.inlet_offx(2)
            Dim off_x3u As Integer = CracInletSpeciModule.inlet_offxu(2)
            If Not IsNumeric(Me.inletOffX3.Text()) OrElse CDbl(Me.inletOffX3.Text()) < 0 Then
                MsgBox("Invalid Input")
                inletOffX3.Text() = CStr(off_x3)
                inletOffX3unit.SelectedIndex() = off_x3u
                update_crack = False
            Else

                Dim candidatePath As New System.Drawing.Drawing2D.GraphicsPath
                candidatePath.Reset()
                ' Every inlet candidate here uses inlet_len and inlet_wid, so inlet rectangles
                ' differ only in their offsets.
                candidatePath.AddRectangle(New RectangleF(CSng(returntoInch(CDbl(inletOffX3.Text), inletOffX3unit.SelectedIndex)), CSng(returntoInch(CracInletSpeciModule.inlet_offz(2), CracInletSpeciModule.inlet_offzu(2))), CSng(returntoInch(inlet_len, inlet_lunit)), CSng(returntoInch(inlet_wid, inlet_wunit))))
                Dim candidateRegion As Region = New Region(candidatePath)
                candidatePath.Dispose()
                ' Slot 2 is passed here and written below.
                Dim candidateHit As Boolean = intersect_inlet(candidateRegion, 2)
                candidateRegion.Dispose()
                If candidateHit = False Then
                    ' The arrays change only on this branch.
                    CracInletSpeciModule.inlet_offx(2) = CDbl(Me.inletOffX3.Text())
                    CracInletSpeciModule.inlet_offxu(2) = inletOffX3unit.SelectedIndex()
                    update_crack = True
                Else

                    ' Rolls back the text and unit and sets update_crack to False.
                    MsgBox("Return intersects with other returns or is going out of CRAC.", MsgBoxStyle.Information, "CoolSim")
                    inletOffX3.Text() = CStr(off_x3)
                    inletOffX3unit.SelectedIndex() = off_x3u
                    update_crack = False
                End If
            End If
        Else
        End If
    End Sub
    ''' <summary>
    ''' Handles the fourth inlet's X offset, slot 3 of the inlet X arrays.
    ''' </summary>
    Private Sub inletoffx4_keydown(sender As Object, e As System.Windows.Forms.KeyEventArgs)
        If e.KeyValue = Keys.Enter Then
            Dim off_x4 As Double = CracInletSpeciModule.inlet_offx(3)
            Dim off_x4u As Integer = CracInletSpeciModule.inlet_offxu(3)
            If Not IsNumeric(Me.inletOffX4.Text()) OrElse CDbl(Me.inletOffX4.Text()) < 0 Then
                MsgBox("Invalid Input")
                inletOffX4.Text() = CStr(off_x4)
                inletOffX4unit.SelectedIndex() = off_x4u
                update_crack = False
            Else

                Dim candidatePath As New System.Drawing.Drawing2D.GraphicsPath
                candidatePath.Reset()
                ' X comes from the typed text and Y from the committed inlet_offz(3) and
                ' inlet_offzu(3).
                candidatePath.AddRectangle(New RectangleF(CSng(returntoInch(CDbl(inletOffX4.Text), inletOffX4unit.SelectedIndex)), CSng(returntoInch(CracInletSpeciModule.inlet_offz(3), CracInletSpeciModule.inlet_offzu(3))), CSng(returntoInch(inlet_len, inlet_lunit)), CSng(returntoInch(inlet_wid, inlet_wunit))))
                Dim candidateRegion As Region = New Region(candidatePath)
                candidatePath.Dispose()
                ' Slot 3 is passed here and written below.
                Dim candidateHit As Boolean = intersect_inlet(candidateRegion, 3)
                candidateRegion.Dispose()
                If candidateHit = False Then
                    ' The value is stored only after a clear overlap result.
                    CracInletSpeciModule.inlet_offx(3) = CDbl(Me.inletOffX4.Text())
                    CracInletSpeciModule.inlet_offxu(3) = inletOffX4unit.SelectedIndex()
                    update_crack = True
                Else

                    ' The saved pair is restored after the message.
                    MsgBox("Return intersects with other returns or is going out of CRAC.", MsgBoxStyle.Information, "CoolSim")
                    inletOffX4.Text() = CStr(off_x4)
                    inletOffX4unit.SelectedIndex() = off_x4u
                    update_crack = False
                End If
            End If
        Else
        End If
    End Sub
    ''' <summary>
    ''' Handles the fifth inlet's X offset, slot 4 of the inlet X arrays.
    ''' </summary>
    Private Sub inletoffx5_keydown(sender As Object, e As System.Windows.Forms.KeyEventArgs)
        If e.KeyValue = Keys.Enter Then
            Dim off_x5 As Double = CracInletSpeciModule.inlet_offx(4)
            Dim off_x5u As Integer = CracInletSpeciModule.inlet_offxu(4)
            ' An empty box fails IsNumeric and is refused like any other invalid text.
            If Not IsNumeric(Me.inletOffX5.Text()) OrElse CDbl(Me.inletOffX5.Text()) < 0 Then
                MsgBox("Invalid Input")
                inletOffX5.Text() = CStr(off_x5)
                inletOffX5unit.SelectedIndex() = off_x5u
                update_crack = False
            Else

                Dim candidatePath As New System.Drawing.Drawing2D.GraphicsPath
                candidatePath.Reset()
                ' Y comes from the stored inlet_offz(4) with its unit, and size from inlet_len and
                ' inlet_wid.
                candidatePath.AddRectangle(New RectangleF(CSng(returntoInch(CDbl(inletOffX5.Text), inletOffX5unit.SelectedIndex)), CSng(returntoInch(CracInletSpeciModule.inlet_offz(4), CracInletSpeciModule.inlet_offzu(4))), CSng(returntoInch(inlet_len, inlet_lunit)), CSng(returntoInch(inlet_wid, inlet_wunit))))
                Dim candidateRegion As Region = New Region(candidatePath)
                candidatePath.Dispose()
                ' Slot 4 is passed here and written below.
                Dim candidateHit As Boolean = intersect_inlet(candidateRegion, 4)
                candidateRegion.Dispose()
                If candidateHit = False Then
                    ' inlet_offx(4) and inlet_offxu(4) change only when the candidate cleared
                    ' intersect_inlet.
                    CracInletSpeciModule.inlet_offx(4) = CDbl(Me.inletOffX5.Text())
                    CracInletSpeciModule.inlet_offxu(4) = inletOffX5unit.SelectedIndex()
                    update_crack = True
                Else
                    ' Rolls back to off_x5 and off_x5u so the box matches the stored inlet arrays.
                    MsgBox("Return intersects with other returns or is going out of CRAC.", MsgBoxStyle.Information, "CoolSim")
                    inletOffX5.Text() = CStr(off_x5)
                    inletOffX5unit.SelectedIndex() = off_x5u
                    update_crack = False

                End If
            End If
        Else

        End If
    End Sub
End Class
