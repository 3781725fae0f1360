' Checks offset edits for the rectangular outlets and inlets on the CRAC form when the user
' presses Enter in one of the offset text boxes. Each handler reads the typed number and the unit
' chosen beside it, and rejects text that is not numeric or is negative. It then builds a
' rectangle from the new offset, the stored offset on the other axis and the shared length and
' width. That rectangle goes as a Region to intersect_outlet or intersect_inlet along with the
' slot index. Only when that call returns False are the value and its unit written to the offset
' arrays and update_crack set True; otherwise both controls are put back to the stored values and
' update_crack is set False.
Imports Welvoro.RSFLib.ProductX
Imports Welvoro.RSFLib
Imports Welvoro.RSFLib.Mx
Partial Public Class CracRSDimYZForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Handles the X offset of outlet slot 4. Only Enter does anything, because the Else branch is
    ''' empty, so ordinary typing is never validated or stored until Enter is pressed.
    ''' </summary>
    Private Sub outletoffx5_keydown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles outletOffX5.KeyDown

        If (e.KeyValue = Keys.Enter) Then
            ' The stored offset and unit are read before anything else, so either rejection branch
            ' can put both controls back. oldValue is a Double, and assigning it to Text relies on
            ' an implicit conversion to a string.
            Dim oldValue As Double = outlet_offx(4)
            Dim un As Integer = outlet_offxu(4)
            ' Text that is not a number is rejected here, and so are values below zero; zero
            ' passes.
            If (Not IsNumeric(outletOffX5.Text)) OrElse (CDbl(outletOffX5.Text) < 0) Then
                ' Empty text ends up here too, since IsNumeric is False for it. OrElse stops CDbl
                ' from running on text it could not convert, so the negative test only ever sees
                ' numeric text.
                MsgBox("Invalid Input")
                outletOffX5.Text = oldValue
                ' The unit list is restored along with the number, because the user may have
                ' changed both; restoring only the text would pair the old number with a new unit.
                outletOffX5unit.SelectedIndex = un
                ' update_crack only reflects the latest Enter handled here: False after any
                ' rejected edit, True after an accepted one.
                update_crack = False
            Else
                Dim gpath1 As System.Drawing.Drawing2D.GraphicsPath
                gpath1 = New System.Drawing.Drawing2D.GraphicsPath
                gpath1.Reset()
                ' The rectangle's X is the typed offset, its Y is the stored Z offset of the same
                ' slot, its width is outlet_len and its height is outlet_wid, so the length runs
                ' along X and the width along Z. Each number goes through returntoInch with its
                ' own unit index. For example, typed 12, stored z 6, length 20 and width 8 (before
                ' conversion) give a rectangle spanning 12 to 32 on X and 6 to 14 on Z.
                gpath1.AddRectangle(New RectangleF(returntoInch(CDbl(outletOffX5.Text), outletOffX5unit.SelectedIndex), returntoInch(outlet_offz(4), outlet_offzu(4)), returntoInch(outlet_len, outlet_lunit), returntoInch(outlet_wid, outlet_wunit)))
                Dim region As Region = New Region(gpath1)
                ' The path is released as soon as the Region exists; only the Region is used from
                ' here on.
                gpath1.Dispose()
                ' The candidate has not been stored yet, so outlet_offx(4) still holds the
                ' previous value while the test runs. The index tells intersect_outlet which slot
                ' the candidate rectangle belongs to.
                If (intersect_outlet(region, 4) = False) Then
                    ' The value and its unit are committed together, so the array pair never mixes
                    ' a new number with an old unit. The text is converted again with CDbl, giving
                    ' the same value that was tested.
                    outlet_offx(4) = CDbl(outletOffX5.Text)
                    outlet_offxu(4) = outletOffX5unit.SelectedIndex
                    update_crack = True
                Else
                    ' Rejection restores the same two controls as the invalid-input branch. The
                    ' message calls outlets supplies.
                    MsgBox("Supply intersects with other supplies or is going out of CRAC.", MsgBoxStyle.Information, "CoolSim")
                    outletOffX5.Text = oldValue
                    outletOffX5unit.SelectedIndex = un
                    update_crack = False
                End If
                ' The Region is disposed after the test in both the accepted and rejected cases.
                region.Dispose()
            End If
        Else

        End If

    End Sub

    ''' <summary>
    ''' Same flow as the slot 4 handler, for the X offset of outlet index 5.
    ''' </summary>
    Private Sub outletoffx6_keydown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles outletOffX6.KeyDown

        If (e.KeyValue = Keys.Enter) Then
            Dim oldValue As Double = outlet_offx(5)
            Dim un As Integer = outlet_offxu(5)
            If (Not IsNumeric(outletOffX6.Text)) OrElse (CDbl(outletOffX6.Text) < 0) Then
                MsgBox("Invalid Input")
                outletOffX6.Text = oldValue
                outletOffX6unit.SelectedIndex = un
                update_crack = False
            Else
                Dim gpath1 As System.Drawing.Drawing2D.GraphicsPath
                gpath1 = New System.Drawing.Drawing2D.GraphicsPath
                gpath1.Reset()
                ' The Z coordinate comes from outlet_offz(5), not from the outletOffZ6 box. An
                ' edit typed there without pressing Enter has no effect on this test.
                gpath1.AddRectangle(New RectangleF(returntoInch(CDbl(outletOffX6.Text), outletOffX6unit.SelectedIndex), returntoInch(outlet_offz(5), outlet_offzu(5)), returntoInch(outlet_len, outlet_lunit), returntoInch(outlet_wid, outlet_wunit)))
                Dim region As Region = New Region(gpath1)
                gpath1.Dispose()
                If (intersect_outlet(region, 5) = False) Then
                    ' Stored only after intersect_outlet returned False for index 5.
                    outlet_offx(5) = CDbl(outletOffX6.Text)
                    outlet_offxu(5) = outletOffX6unit.SelectedIndex
                    update_crack = True
                Else
                    MsgBox("Supply intersects with other supplies or is going out of CRAC.", MsgBoxStyle.Information, "CoolSim")
                    outletOffX6.Text = oldValue
                    outletOffX6unit.SelectedIndex = un
                    update_crack = False
                End If
                region.Dispose()
            End If
        Else

        End If

    End Sub

    ''' <summary>
    ''' Z offset of outlet slot 0. This mirrors the X handlers with the axes swapped: the typed
    ''' value becomes the rectangle's Y, and X comes from the stored array.
    ''' </summary>
    Private Sub outletoffz1_keydown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles outletOffZ1.KeyDown

        If (e.KeyValue = Keys.Enter) Then
            Dim oldValue As Double = outlet_offz(0)
            Dim un As Integer = outlet_offzu(0)
            ' IsNumeric and CDbl both follow the current culture, so the decimal separator
            ' accepted here is the culture's. A value of exactly 0 passes, while -0.5 is rejected
            ' before any geometry is built.
            If (Not IsNumeric(outletOffZ1.Text)) OrElse (CDbl(outletOffZ1.Text) < 0) Then
                MsgBox("Invalid Input")
                outletOffZ1.Text = oldValue
                outletOffZ1unit.SelectedIndex = un
                update_crack = False
            Else
                Dim gpath1 As System.Drawing.Drawing2D.GraphicsPath = New System.Drawing.Drawing2D.GraphicsPath
                ' Example with values before conversion: stored x 4, typed z 10, length 20 and
                ' width 8 give a rectangle spanning 4 to 24 on X and 10 to 18 on Z, which is then
                ' tested against the other slots.
                gpath1.AddRectangle(New RectangleF(returntoInch(outlet_offx(0), outlet_offxu(0)), returntoInch(CDbl(outletOffZ1.Text), outletOffZ1unit.SelectedIndex), returntoInch(outlet_len, outlet_lunit), returntoInch(outlet_wid, outlet_wunit)))
                Dim region As Region = New Region(gpath1)
                gpath1.Dispose()
                If (intersect_outlet(region, 0) = False) Then
                    ' Written only after the test succeeds. A rejected edit therefore leaves
                    ' outlet_offz(0) and outlet_offzu(0) exactly as they were.
                    outlet_offz(0) = CDbl(outletOffZ1.Text)
                    outlet_offzu(0) = outletOffZ1unit.SelectedIndex
                    update_crack = True
                Else
                    MsgBox("Supply intersects with other supplies or is going out of CRAC.", MsgBoxStyle.Information, "CoolSim")
                    outletOffZ1.Text = oldValue
                    outletOffZ1unit.SelectedIndex = un
                    update_crack = False
                End If
                region.Dispose()
            End If
        Else

        End If

    End Sub

    ''' <summary>
    ''' Z offset of outlet slot 1, with the same validate, test and then commit order as slot 0.
    ''' </summary>
    Private Sub outletoffz2_keydown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles outletOffZ2.KeyDown

        If (e.KeyValue = Keys.Enter) Then
            Dim oldValue As Double = outlet_offz(1)
            Dim un As Integer = outlet_offzu(1)
            If (Not IsNumeric(outletOffZ2.Text)) OrElse (CDbl(outletOffZ2.Text) < 0) Then
                MsgBox("Invalid Input")
                outletOffZ2.Text = oldValue
                outletOffZ2unit.SelectedIndex = un
                update_crack = False
            Else
                Dim gpath1 As System.Drawing.Drawing2D.GraphicsPath = New System.Drawing.Drawing2D.GraphicsPath
                ' X is read from outlet_offx(1) with its own unit, so mixed units between the X
                ' and Z selectors are passed to returntoInch separately.
                gpath1.AddRectangle(New RectangleF(returntoInch(outlet_offx(1), outlet_offxu(1)), returntoInch(CDbl(outletOffZ2.Text), outletOffZ2unit.SelectedIndex), returntoInch(outlet_len, outlet_lunit), returntoInch(outlet_wid, outlet_wunit)))
                Dim region As Region = New Region(gpath1)
                gpath1.Dispose()
                ' The candidate is tested while outlet_offz(1) still holds the old value.
                If (intersect_outlet(region, 1) = False) Then
                    outlet_offz(1) = CDbl(outletOffZ2.Text)
                    outlet_offzu(1) = outletOffZ2unit.SelectedIndex
                    update_crack = True
                Else
                    MsgBox("Supply intersects with other supplies or is going out of CRAC.", MsgBoxStyle.Information, "CoolSim")
                    outletOffZ2.Text = oldValue
                    outletOffZ2unit.SelectedIndex = un
                    update_crack = False
                End If
                region.Dispose()
            End If
        Else

        End If

    End Sub

    ''' <summary>
    ''' Z offset of outlet slot 2. The sequence is the same: Enter, validate the text, build the
    ''' rectangle, test it, then commit or restore.
    ''' </summary>
    Private Sub outletoffz3_keydown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles outletOffZ3.KeyDown

        If (e.KeyValue = Keys.Enter) Then
            Dim oldValue As Double = outlet_offz(2)
            Dim un As Integer = outlet_offzu(2)
            ' Validation happens before any Region is created, so bad text never reaches
            ' intersect_outlet.
            If (Not IsNumeric(outletOffZ3.Text)) OrElse (CDbl(outletOffZ3.Text) < 0) Then
                MsgBox("Invalid Input")
                outletOffZ3.Text = oldValue
                outletOffZ3unit.SelectedIndex = un
                update_crack = False
            Else
                Dim gpath1 As System.Drawing.Drawing2D.GraphicsPath = New System.Drawing.Drawing2D.GraphicsPath
                gpath1.AddRectangle(New RectangleF(returntoInch(outlet_offx(2), outlet_offxu(2)), returntoInch(CDbl(outletOffZ3.Text), outletOffZ3unit.SelectedIndex), returntoInch(outlet_len, outlet_lunit), returntoInch(outlet_wid, outlet_wunit)))
                Dim region As Region = New Region(gpath1)
                gpath1.Dispose()
                ' Slot index 2 is passed along with the candidate region.
                If (intersect_outlet(region, 2) = False) Then
                    outlet_offz(2) = CDbl(outletOffZ3.Text)
                    outlet_offzu(2) = outletOffZ3unit.SelectedIndex
                    update_crack = True
                Else
                    MsgBox("Supply intersects with other supplies or is going out of CRAC.", MsgBoxStyle.Information, "CoolSim")
                    outletOffZ3.Text = oldValue
                    outletOffZ3unit.SelectedIndex = un
                    update_crack = False
                End If
                region.Dispose()
            End If
        Else

        End If

    End Sub

    ''' <summary>
    ''' Z offset of outlet slot 3. It uses the shared outlet_len and outlet_wid, so every slot's
    ''' rectangle has the same size and only its position changes.
    ''' </summary>
    Private Sub outletoffz4_keydown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles outletOffZ4.KeyDown

        If (e.KeyValue = Keys.Enter) Then
            Dim oldValue As Double = outlet_offz(3)
            Dim un As Integer = outlet_offzu(3)
            If (Not IsNumeric(outletOffZ4.Text)) OrElse (CDbl(outletOffZ4.Text) < 0) Then
                MsgBox("Invalid Input")
                outletOffZ4.Text = oldValue
                outletOffZ4unit.SelectedIndex = un
                update_crack = False
            Else
                Dim gpath1 As System.Drawing.Drawing2D.GraphicsPath = New System.Drawing.Drawing2D.GraphicsPath
                gpath1.AddRectangle(New RectangleF(returntoInch(outlet_offx(3), outlet_offxu(3)), returntoInch(CDbl(outletOffZ4.Text), outletOffZ4unit.SelectedIndex), returntoInch(outlet_len, outlet_lunit), returntoInch(outlet_wid, outlet_wunit)))
                Dim region As Region = New Region(gpath1)
                gpath1.Dispose()
                ' On False, the new Z offset and unit for slot 3 are committed; otherwise the
                ' controls are restored.
                If (intersect_outlet(region, 3) = False) Then
                    outlet_offz(3) = CDbl(outletOffZ4.Text)
                    outlet_offzu(3) = outletOffZ4unit.SelectedIndex
                    update_crack = True
                Else
                    MsgBox("Supply intersects with other supplies or is going out of CRAC.", MsgBoxStyle.Information, "CoolSim")
                    outletOffZ4.Text = oldValue
                    outletOffZ4unit.SelectedIndex = un
                    update_crack = False
                End If
                region.Dispose()
            End If
        Else

        End If

    End Sub

    ''' <summary>
    ''' Z offset of outlet slot 4, paired with the X handler for the same slot at the top. Each
    ''' handler reads the other axis only from the stored arrays.
    ''' </summary>
    Private Sub outletoffz5_keydown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles outletOffZ5.KeyDown

        If (e.KeyValue = Keys.Enter) Then
            Dim oldValue As Double = outlet_offz(4)
            Dim un As Integer = outlet_offzu(4)
            If (Not IsNumeric(outletOffZ5.Text)) OrElse (CDbl(outletOffZ5.Text) < 0) Then
                MsgBox("Invalid Input")
                outletOffZ5.Text = oldValue
                outletOffZ5unit.SelectedIndex = un
                update_crack = False
            Else
                Dim gpath1 As System.Drawing.Drawing2D.GraphicsPath = New System.Drawing.Drawing2D.GraphicsPath
                gpath1.AddRectangle(New RectangleF(returntoInch(outlet_offx(4), outlet_offxu(4)), returntoInch(CDbl(outletOffZ5.Text), outletOffZ5unit.SelectedIndex), returntoInch(outlet_len, outlet_lunit), returntoInch(outlet_wid, outlet_wunit)))
                Dim region As Region = New Region(gpath1)
                gpath1.Dispose()
                ' Index 4 matches the arrays read for oldValue and un above. The index, the arrays
                ' and the controls must all refer to the same slot.
                If (intersect_outlet(region, 4) = False) Then
                    outlet_offz(4) = CDbl(outletOffZ5.Text)
                    outlet_offzu(4) = outletOffZ5unit.SelectedIndex
                    update_crack = True
                Else
                    MsgBox("Supply intersects with other supplies or is going out of CRAC.", MsgBoxStyle.Information, "CoolSim")
                    outletOffZ5.Text = oldValue
                    outletOffZ5unit.SelectedIndex = un
                    update_crack = False
                End If
                region.Dispose()
            End If
        Else

        End If

    End Sub

    ''' <summary>
    ''' Z offset of outlet index 5, the partner of the outletOffX6 handler.
    ''' </summary>
    Private Sub outletoffz6_keydown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles outletOffZ6.KeyDown

        If (e.KeyValue = Keys.Enter) Then
            Dim oldValue As Double = outlet_offz(5)
            Dim un As Integer = outlet_offzu(5)
            If (Not IsNumeric(outletOffZ6.Text)) OrElse (CDbl(outletOffZ6.Text) < 0) Then
                MsgBox("Invalid Input")
                outletOffZ6.Text = oldValue
                outletOffZ6unit.SelectedIndex = un
                update_crack = False
            Else
                Dim gpath1 As System.Drawing.Drawing2D.GraphicsPath = New System.Drawing.Drawing2D.GraphicsPath
                gpath1.AddRectangle(New RectangleF(returntoInch(outlet_offx(5), outlet_offxu(5)), returntoInch(CDbl(outletOffZ6.Text), outletOffZ6unit.SelectedIndex), returntoInch(outlet_len, outlet_lunit), returntoInch(outlet_wid, outlet_wunit)))
                Dim region As Region = New Region(gpath1)
                gpath1.Dispose()
                ' The test runs against the stored X for slot 5 and the newly typed Z.
                If (intersect_outlet(region, 5) = False) Then
                    outlet_offz(5) = CDbl(outletOffZ6.Text)
                    outlet_offzu(5) = outletOffZ6unit.SelectedIndex
                    update_crack = True
                Else
                    MsgBox("Supply intersects with other supplies or is going out of CRAC.", MsgBoxStyle.Information, "CoolSim")
                    outletOffZ6.Text = oldValue
                    outletOffZ6unit.SelectedIndex = un
                    update_crack = False
                End If
                region.Dispose()
            End If
        Else

        End If

    End Sub
    ''' <summary>
    ''' X offset of inlet slot 0. Inlets use their own arrays (inlet_offx, inlet_offz, inlet_len,
    ''' inlet_wid) and are passed only to intersect_inlet, never to intersect_outlet.
    ''' </summary>
    Private Sub inletoffx1_keydown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles inletOffX1.KeyDown

        If (e.KeyValue = Keys.Enter) Then
            Dim oldValue As Double = inlet_offx(0)
            ' The old inlet offset and unit are saved for restoring if the edit fails.
            Dim un As Integer = inlet_offxu(0)

            If (Not IsNumeric(inletOffX1.Text)) OrElse (CDbl(inletOffX1.Text) < 0) Then
                MsgBox("Invalid Input")
                inletOffX1.Text = oldValue
                inletOffX1unit.SelectedIndex = un
                update_crack = False
            Else
                Dim gpath1 As System.Drawing.Drawing2D.GraphicsPath
                gpath1 = New System.Drawing.Drawing2D.GraphicsPath
                gpath1.Reset()
                ' Same layout as the outlet rectangles: X is the typed offset, Y is the stored
                ' inlet Z offset, width is inlet_len and height is inlet_wid, each converted with
                ' its own unit index.
                gpath1.AddRectangle(New RectangleF(returntoInch(CDbl(inletOffX1.Text), inletOffX1unit.SelectedIndex), returntoInch(inlet_offz(0), inlet_offzu(0)), returntoInch(inlet_len, inlet_lunit), returntoInch(inlet_wid, inlet_wunit)))
                Dim region As Region = New Region(gpath1)
                gpath1.Dispose()
                ' intersect_inlet receives slot 0; nothing is written to the inlet arrays until it
                ' returns False.
                If (intersect_inlet(region, 0) = False) Then
                    inlet_offx(0) = CDbl(inletOffX1.Text)
                    inlet_offxu(0) = inletOffX1unit.SelectedIndex
                    update_crack = True
                Else
                    ' The message calls inlets returns. The text box and unit list revert to the
                    ' saved values.
                    MsgBox("Return intersects with other returns or is going out of CRAC.", MsgBoxStyle.Information, "CoolSim")
                    inletOffX1.Text = oldValue
                    inletOffX1unit.SelectedIndex = un
                    update_crack = False
                End If
                region.Dispose()
            End If
        Else

        End If

    End Sub

    ''' <summary>
    ''' X offset of inlet slot 1. It follows the same validate, test and commit order as slot 0.
    ''' </summary>
    Private Sub inletoffx2_keydown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles inletOffX2.KeyDown

        If (e.KeyValue = Keys.Enter) Then
            Dim oldValue As Double = inlet_offx(1)
            Dim un As Integer = inlet_offxu(1)

            If (Not IsNumeric(inletOffX2.Text)) OrElse (CDbl(inletOffX2.Text) < 0) Then
                MsgBox("Invalid Input")
                inletOffX2.Text = oldValue
                inletOffX2unit.SelectedIndex = un
                update_crack = False
            Else
                Dim gpath1 As System.Drawing.Drawing2D.GraphicsPath
                gpath1 = New System.Drawing.Drawing2D.GraphicsPath
                ' Z comes from the stored inlet_offz(1), not from any text box.
                gpath1.AddRectangle(New RectangleF(returntoInch(CDbl(inletOffX2.Text), inletOffX2unit.SelectedIndex), returntoInch(inlet_offz(1), inlet_offzu(1)), returntoInch(inlet_len, inlet_lunit), returntoInch(inlet_wid, inlet_wunit)))
                Dim region As Region = New Region(gpath1)
                gpath1.Dispose()
                If (intersect_inlet(region, 1) = False) Then
                    ' Value and unit are committed as a pair, and update_crack becomes True.
                    inlet_offx(1) = CDbl(inletOffX2.Text)
                    inlet_offxu(1) = inletOffX2unit.SelectedIndex
                    update_crack = True
                Else
                    MsgBox("Return intersects with other returns or is going out of CRAC.", MsgBoxStyle.Information, "CoolSim")
                    inletOffX2.Text = oldValue
                    inletOffX2unit.SelectedIndex = un
                    update_crack = False
                End If
                region.Dispose()
            End If
        Else

        End If

    End Sub

    ''' <summary>
    ''' X offset of inlet slot 2.
    ''' </summary>
    Private Sub inletoffx3_keydown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles inletOffX3.KeyDown

        If (e.KeyValue = Keys.Enter) Then
            Dim oldValue As Double = inlet_offx(2)
            Dim un As Integer = inlet_offxu(2)

            If (Not IsNumeric(inletOffX3.Text)) OrElse (CDbl(inletOffX3.Text) < 0) Then
                MsgBox("Invalid Input")
                inletOffX3.Text = oldValue
                inletOffX3unit.SelectedIndex = un
                update_crack = False
            Else
                Dim gpath1 As System.Drawing.Drawing2D.GraphicsPath
                gpath1 = New System.Drawing.Drawing2D.GraphicsPath
                gpath1.Reset()
                gpath1.AddRectangle(New RectangleF(returntoInch(CDbl(inletOffX3.Text), inletOffX3unit.SelectedIndex), returntoInch(inlet_offz(2), inlet_offzu(2)), returntoInch(inlet_len, inlet_lunit), returntoInch(inlet_wid, inlet_wunit)))
                Dim region As Region = New Region(gpath1)
                gpath1.Dispose()
                ' Index 2 must match the slot read into oldValue and un above, or a rejection
                ' would restore the wrong values.
                If (intersect_inlet(region, 2) = False) Then
                    inlet_offx(2) = CDbl(inletOffX3.Text)
                    inlet_offxu(2) = inletOffX3unit.SelectedIndex
                    update_crack = True
                Else
                    MsgBox("Return intersects with other returns or is going out of CRAC.", MsgBoxStyle.Information, "CoolSim")
                    inletOffX3.Text = oldValue
                    inletOffX3unit.SelectedIndex = un
                    update_crack = False
                End If
                region.Dispose()
            End If
        Else

        End If

    End Sub

    ''' <summary>
    ''' X offset of inlet slot 3.
    ''' </summary>
    Private Sub inletoffx4_keydown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles inletOffX4.KeyDown

        If (e.KeyValue = Keys.Enter) Then
            Dim oldValue As Double = inlet_offx(3)
            Dim un As Integer = inlet_offxu(3)

            If (Not IsNumeric(inletOffX4.Text)) OrElse (CDbl(inletOffX4.Text) < 0) Then
                MsgBox("Invalid Input")
                inletOffX4.Text = oldValue
                inletOffX4unit.SelectedIndex = un
                update_crack = False
            Else
                Dim gpath1 As System.Drawing.Drawing2D.GraphicsPath
                gpath1 = New System.Drawing.Drawing2D.GraphicsPath
                gpath1.Reset()
                ' A typed 0 places the rectangle's left edge at the origin of the X axis before
                ' conversion. Zero is accepted by the validation above.
                gpath1.AddRectangle(New RectangleF(returntoInch(CDbl(inletOffX4.Text), inletOffX4unit.SelectedIndex), returntoInch(inlet_offz(3), inlet_offzu(3)), returntoInch(inlet_len, inlet_lunit), returntoInch(inlet_wid, inlet_wunit)))
                Dim region As Region = New Region(gpath1)
                gpath1.Dispose()
                ' Until intersect_inlet returns False, inlet_offx(3) keeps its previous value.
                If (intersect_inlet(region, 3) = False) Then
                    inlet_offx(3) = CDbl(inletOffX4.Text)
                    inlet_offxu(3) = inletOffX4unit.SelectedIndex
                    update_crack = True
                Else
                    MsgBox("Return intersects with other returns or is going out of CRAC.", MsgBoxStyle.Information, "CoolSim")
                    inletOffX4.Text = oldValue
                    inletOffX4unit.SelectedIndex = un
                    update_crack = False
                End If
                region.Dispose()
            End If
        Else

        End If

    End Sub

    ''' <summary>
    ''' X offset of inlet slot 4, the highest inlet index handled here.
    ''' </summary>
    Private Sub inletoffx5_keydown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles inletOffX5.KeyDown

        If (e.KeyValue = Keys.Enter) Then
            Dim oldValue As Double = inlet_offx(4)
            Dim un As Integer = inlet_offxu(4)

            If (Not IsNumeric(inletOffX5.Text)) OrElse (CDbl(inletOffX5.Text) < 0) Then
                MsgBox("Invalid Input")
                inletOffX5.Text = oldValue
                inletOffX5unit.SelectedIndex = un
                update_crack = False
            Else
                Dim gpath1 As System.Drawing.Drawing2D.GraphicsPath
                gpath1 = New System.Drawing.Drawing2D.GraphicsPath
                gpath1.Reset()
                ' The rectangle size comes from inlet_len and inlet_wid, shared by every inlet
                ' slot, so only the position differs between slots.
                gpath1.AddRectangle(New RectangleF(returntoInch(CDbl(inletOffX5.Text), inletOffX5unit.SelectedIndex), returntoInch(inlet_offz(4), inlet_offzu(4)), returntoInch(inlet_len, inlet_lunit), returntoInch(inlet_wid, inlet_wunit)))
                Dim region As Region = New Region(gpath1)
                gpath1.Dispose()
                If (intersect_inlet(region, 4) = False) Then
                    inlet_offx(4) = CDbl(inletOffX5.Text)
                    ' The unit index is stored next to the value so later conversions use the unit
                    ' chosen at commit time.
                    inlet_offxu(4) = inletOffX5unit.SelectedIndex
                    update_crack = True
                Else
                    MsgBox("Return intersects with other returns or is going out of CRAC.", MsgBoxStyle.Information, "CoolSim")
                    inletOffX5.Text = oldValue
                    inletOffX5unit.SelectedIndex = un
                    update_crack = False
                End If
                ' The Region is disposed after both outcomes, as in every other handler here.
                region.Dispose()
            End If
        Else

        End If

    End Sub

End Class
