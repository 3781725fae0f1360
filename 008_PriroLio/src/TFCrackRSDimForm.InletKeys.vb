' Checks and saves edits to the size and position of six return openings, acting only when Enter
' is pressed in the matching text box. Each handler first saves the current value and unit. It
' then refuses text that is not a number or is out of range, and converts the new value to inches
' with returntoInch. Length and width are checked against a maximum. Offsets are turned into a
' rectangle and passed to an intersection routine. When a value is accepted, the box text and unit
' index go into the shared inlet_* fields; when it is refused, both controls are put back from the
' saved copy, and update_crack records which of the two happened.
Imports Welvoro.CoolSim
Partial Public Class TFCrackRSDimForm
    Inherits System.Windows.Forms.Form

#Region "CrackRS Form Update"
    ''' <summary>
    ''' Any key other than Enter is ignored, so text is never checked while it is still being typed.
    ''' Length is checked only against max_inlet_len; no rectangle or intersection test is run for
    ''' it.
    ''' </summary>
    Private Sub inletLen_keydown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        If e.KeyValue = Keys.Enter Then
            ' The value and unit are saved before any check, so every refusal can restore both the
            ' text and a unit selection the user may also have changed.
            Dim old_len = inlet_len
            Dim old_unit = inlet_lunit
            ' Text that is not a number is refused before Visual Basic converts it to Double for
            ' this comparison. Zero is refused along with negatives, so a zero-size opening is never
            ' stored.
            If Not IsNumeric(inletLen.Text) OrElse inletLen.Text <= 0 Then
                MsgBox("Invalid Input")
                inletLen.Text = old_len
                inletLenunit.SelectedIndex = old_unit
                update_crack = False
            Else
                Dim nlen = 0.0
                ' The value is converted to inches using the unit combo's index before it is
                ' compared with max_inlet_len, so a value typed in any offered unit is judged the
                ' same way.
                nlen = returntoInch(inletLen.Text, inletLenunit.SelectedIndex)
                ' The small tolerance lets a length that equals the maximum pass despite rounding
                ' in the conversion. For example, with a maximum of 24, a converted 24.0000005 is
                ' accepted because it is below 24.000001, while 24.01 is refused.
                If nlen > ((max_inlet_len) + 0.000001) Then
                    MsgBox("Return intersects with other returns or is going out of CRAC.", MsgBoxStyle.Information, "CoolSim")
                    inletLen.Text = old_len
                    inletLenunit.SelectedIndex = old_unit
                    update_crack = False
                Else
                    ' The raw text and the unit index are stored rather than the inch value. Every
                    ' later use converts this pair again, as the offset handlers below do with
                    ' returntoInch(inlet_len, inlet_lunit).
                    inlet_len = inletLen.Text
                    inlet_lunit = inletLenunit.SelectedIndex
                    update_crack = True
                End If


            End If
        End If
    End Sub

    ''' <summary>
    ''' Follows the length handler for the other side of the opening, capped by max_inlet_wid. The
    ''' stored width becomes the rectangle height in every offset check below, so changing it
    ''' changes what those checks test.
    ''' </summary>
    Private Sub inletwid_keydown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        If e.KeyValue = Keys.Enter Then
            Dim old_wid = inlet_wid
            Dim old_unit = inlet_wunit
            ' As for length, zero, negatives and non-numeric text are refused.
            If Not IsNumeric(inletWid.Text) OrElse inletWid.Text <= 0 Then
                MsgBox("Invalid Input")
                inletWid.Text = old_wid
                inletwidUnit.SelectedIndex = old_unit
                update_crack = False
            Else
                Dim nwid = 0.0
                nwid = returntoInch(inletWid.Text, inletwidUnit.SelectedIndex)
                ' The same 0.000001 tolerance as for length, so a width exactly at max_inlet_wid
                ' survives rounding in returntoInch.
                If nwid > ((max_inlet_wid) + 0.000001) Then
                    MsgBox("Return intersects with other returns or is going out of CRAC.", MsgBoxStyle.Information, "CoolSim")
                    inletWid.Text = old_wid
                    inletwidUnit.SelectedIndex = old_unit
                    update_crack = False
                Else
                    ' Text and unit index are written as a pair; saving only one would make later
                    ' returntoInch calls pair a number with the wrong unit.
                    inlet_wid = inletWid.Text
                    inlet_wunit = inletwidUnit.SelectedIndex
                    update_crack = True
                End If

            End If
        End If

    End Sub

    ''' <summary>
    ''' The first return's X offset. Only negatives are refused, so zero is accepted, and no upper
    ''' limit is checked here; whether the opening still fits is left to the intersection test.
    ''' </summary>
    Private Sub inletoffx1_keydown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        If e.KeyValue = Keys.Enter Then
            Dim i = 0
            Dim old_x = inlet_offx(i)
            Dim old_xu = inlet_offxu(i)
            If Not IsNumeric(inletOffX1.Text) OrElse inletOffX1.Text < 0 Then
                MsgBox("Invalid Input")
                inletOffX1.Text = old_x
                inletOffX1unit.SelectedIndex = old_xu
                update_crack = False
            Else
                ' The candidate opening is built as a rectangle: the new X offset in inches, this
                ' slot's stored Z offset, and the stored length and width as its size.
                Dim tempgraph As System.Drawing.Drawing2D.GraphicsPath
                tempgraph = New System.Drawing.Drawing2D.GraphicsPath
                tempgraph.Reset()
                Dim tempregion As System.Drawing.Region
                ' The rectangle is added only when TFFlowDir is "+Z" or "-Z". For any other
                ' direction the path stays empty, and the region built from it is what gets
                ' tested.
                If TFFlowDir = "+Z" Or TFFlowDir = "-Z" Then
                    tempgraph.AddRectangle(New RectangleF(returntoInch(inletOffX1.Text, inletOffX1unit.SelectedIndex), returntoInch(inlet_offz(0), inlet_offzu(0)), returntoInch(inlet_len, inlet_lunit), returntoInch(inlet_wid, inlet_wunit)))
                End If
                ' The region is made from the path before the path is disposed, so the check below
                ' works on the region alone.
                tempregion = New System.Drawing.Region(tempgraph)
                tempgraph.Dispose()
                ' This slot calls intersect_inletXY, while the other X and Z handlers call
                ' intersect_inlet; in each case the slot number of the return being edited is
                ' passed. False means no collision, so the edit is kept.
                If intersect_inletXY(tempregion, 0) = False Then
                    inlet_offx(i) = inletOffX1.Text
                    inlet_offxu(i) = inletOffX1unit.SelectedIndex
                    update_crack = True
                Else
                    MsgBox("Return intersects with other returns or is going out of CRAC.", MsgBoxStyle.Information, "CoolSim")
                    inletOffX1.Text = old_x
                    inletOffX1unit.SelectedIndex = old_xu
                    update_crack = False
                End If
                ' The region is disposed after both outcomes, because neither branch needs it once
                ' the test has answered.
                tempregion.Dispose()
            End If
        End If
    End Sub

    ''' <summary>
    ''' The second return's X offset, with index 1 used for the saved values, the rectangle's Z
    ''' offset and the intersection call alike; these must stay in step when copying this handler.
    ''' </summary>
    Private Sub inletoffx2_keydown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        If e.KeyValue = Keys.Enter Then
            Dim i = 1
            Dim old_x = inlet_offx(i)
            Dim old_xu = inlet_offxu(i)
            If Not IsNumeric(inletOffX2.Text) OrElse inletOffX2.Text < 0 Then
                MsgBox("Invalid Input")
                inletOffX2.Text = old_x
                inletOffX2unit.SelectedIndex = old_xu
                update_crack = False
            Else
                Dim tempgraph As System.Drawing.Drawing2D.GraphicsPath
                tempgraph = New System.Drawing.Drawing2D.GraphicsPath

                ' For example, with all values already in inches, an X offset of 10, Z offset 5,
                ' length 24 and width 12 give a rectangle spanning 10 to 34 on the first axis and
                ' 5 to 17 on the second.
                tempgraph.AddRectangle(New RectangleF(returntoInch(inletOffX2.Text, inletOffX2unit.SelectedIndex), returntoInch(inlet_offz(1), inlet_offzu(1)), returntoInch(inlet_len, inlet_lunit), returntoInch(inlet_wid, inlet_wunit)))
                Dim tempregion As System.Drawing.Region
                tempregion = New System.Drawing.Region(tempgraph)
                tempgraph.Dispose()
                ' Only a clear result saves the new X offset; a collision restores the box and
                ' unit from the saved copy.
                If intersect_inlet(tempregion, 1) = False Then
                    inlet_offx(i) = inletOffX2.Text
                    inlet_offxu(i) = inletOffX2unit.SelectedIndex
                    update_crack = True
                Else
                    MsgBox("Return intersects with other returns or is going out of CRAC.", MsgBoxStyle.Information, "CoolSim")
                    inletOffX2.Text = old_x
                    inletOffX2unit.SelectedIndex = old_xu
                    update_crack = False
                End If
                tempregion.Dispose()
            End If
        End If
    End Sub

    ''' <summary>
    ''' The third return (index 2). The flow is the same as for slot 1: refuse negatives, build a
    ''' rectangle at the candidate X and the stored Z, then test for intersections.
    ''' </summary>
    Private Sub inletoffx3_keydown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        If e.KeyValue = Keys.Enter Then
            Dim i = 2
            Dim old_x = inlet_offx(i)
            Dim old_xu = inlet_offxu(i)
            If Not IsNumeric(inletOffX3.Text) OrElse inletOffX3.Text < 0 Then
                MsgBox("Invalid Input")
                inletOffX3.Text = old_x
                inletOffX3unit.SelectedIndex = old_xu
                update_crack = False
            Else
                Dim tempgraph As System.Drawing.Drawing2D.GraphicsPath
                tempgraph = New System.Drawing.Drawing2D.GraphicsPath
                tempgraph.Reset()
                ' Only the X coordinate comes from the text box; Z, length and width are read from
                ' the stored fields, so an unconfirmed edit in another box is not part of the
                ' test.
                tempgraph.AddRectangle(New RectangleF(returntoInch(inletOffX3.Text, inletOffX3unit.SelectedIndex), returntoInch(inlet_offz(2), inlet_offzu(2)), returntoInch(inlet_len, inlet_lunit), returntoInch(inlet_wid, inlet_wunit)))
                Dim tempregion As System.Drawing.Region
                tempregion = New System.Drawing.Region(tempgraph)
                tempgraph.Dispose()
                ' Slot 2 is passed so the intersection routine knows which return is being moved.
                If intersect_inlet(tempregion, 2) = False Then
                    inlet_offx(i) = inletOffX3.Text
                    inlet_offxu(i) = inletOffX3unit.SelectedIndex
                    update_crack = True
                Else
                    MsgBox("Return intersects with other returns or is going out of CRAC.", MsgBoxStyle.Information, "CoolSim")
                    inletOffX3.Text = old_x
                    inletOffX3unit.SelectedIndex = old_xu
                    update_crack = False
                End If
                tempregion.Dispose()
            End If
        End If
    End Sub

    ''' <summary>
    ''' The fourth return (index 3), checked the same way as the other X offsets.
    ''' </summary>
    Private Sub inletoffx4_keydown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        If e.KeyValue = Keys.Enter Then
            Dim i = 3
            Dim old_x = inlet_offx(i)
            Dim old_xu = inlet_offxu(i)
            If Not IsNumeric(inletOffX4.Text) OrElse inletOffX4.Text < 0 Then
                MsgBox("Invalid Input")
                inletOffX4.Text = old_x
                inletOffX4unit.SelectedIndex = old_xu
                update_crack = False
            Else
                Dim tempgraph As System.Drawing.Drawing2D.GraphicsPath
                tempgraph = New System.Drawing.Drawing2D.GraphicsPath
                tempgraph.Reset()
                ' The stored length and width are converted again here, so a unit change confirmed
                ' earlier in the length or width box is reflected.
                tempgraph.AddRectangle(New RectangleF(returntoInch(inletOffX4.Text, inletOffX4unit.SelectedIndex), returntoInch(inlet_offz(3), inlet_offzu(3)), returntoInch(inlet_len, inlet_lunit), returntoInch(inlet_wid, inlet_wunit)))

                Dim tempregion As System.Drawing.Region
                tempregion = New System.Drawing.Region(tempgraph)
                tempgraph.Dispose()
                ' On a collision nothing is written, so inlet_offx(3) keeps the position that last
                ' passed the check.
                If intersect_inlet(tempregion, 3) = False Then
                    inlet_offx(i) = inletOffX4.Text
                    inlet_offxu(i) = inletOffX4unit.SelectedIndex
                    update_crack = True
                Else
                    MsgBox("Return intersects with other returns or is going out of CRAC.", MsgBoxStyle.Information, "CoolSim")
                    inletOffX4.Text = old_x
                    inletOffX4unit.SelectedIndex = old_xu
                    update_crack = False
                End If
                tempregion.Dispose()
            End If
        End If
    End Sub

    ''' <summary>
    ''' The fifth return (index 4); a negative X is refused before any geometry is built.
    ''' </summary>
    Private Sub inletoffx5_keydown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        If e.KeyValue = Keys.Enter Then
            Dim i = 4
            Dim old_x = inlet_offx(i)
            Dim old_xu = inlet_offxu(i)
            If Not IsNumeric(inletOffX5.Text) OrElse inletOffX5.Text < 0 Then
                MsgBox("Invalid Input")
                inletOffX5.Text = old_x
                inletOffX5unit.SelectedIndex = old_xu
                update_crack = False
            Else
                Dim tempgraph As System.Drawing.Drawing2D.GraphicsPath
                tempgraph = New System.Drawing.Drawing2D.GraphicsPath
                tempgraph.Reset()
                tempgraph.AddRectangle(New RectangleF(returntoInch(inletOffX5.Text, inletOffX5unit.SelectedIndex), returntoInch(inlet_offz(4), inlet_offzu(4)), returntoInch(inlet_len, inlet_lunit), returntoInch(inlet_wid, inlet_wunit)))
                Dim tempregion As System.Drawing.Region
                tempregion = New System.Drawing.Region(tempgraph)
                tempgraph.Dispose()
                ' The result decides between saving the new X offset with update_crack True, or
                ' restoring the old one with it False.
                If intersect_inlet(tempregion, 4) = False Then
                    inlet_offx(i) = inletOffX5.Text
                    inlet_offxu(i) = inletOffX5unit.SelectedIndex
                    update_crack = True
                Else
                    MsgBox("Return intersects with other returns or is going out of CRAC.", MsgBoxStyle.Information, "CoolSim")
                    inletOffX5.Text = old_x
                    inletOffX5unit.SelectedIndex = old_xu
                    update_crack = False
                End If
                tempregion.Dispose()
            End If
        End If
    End Sub

    ''' <summary>
    ''' The sixth and last X slot (index 5), handled the same way as slots 1 to 4.
    ''' </summary>
    Private Sub inletoffx6_keydown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        If e.KeyValue = Keys.Enter Then
            Dim i = 5
            Dim old_x = inlet_offx(i)
            Dim old_xu = inlet_offxu(i)
            If Not IsNumeric(inletOffX6.Text) OrElse inletOffX6.Text < 0 Then
                MsgBox("Invalid Input")
                inletOffX6.Text = old_x
                inletOffX6unit.SelectedIndex = old_xu
                update_crack = False
            Else
                Dim tempgraph As System.Drawing.Drawing2D.GraphicsPath
                tempgraph = New System.Drawing.Drawing2D.GraphicsPath
                tempgraph.Reset()
                ' The same rectangle layout as the other X handlers, tied to slot 5's stored Z
                ' offset and unit.
                tempgraph.AddRectangle(New RectangleF(returntoInch(inletOffX6.Text, inletOffX6unit.SelectedIndex), returntoInch(inlet_offz(5), inlet_offzu(5)), returntoInch(inlet_len, inlet_lunit), returntoInch(inlet_wid, inlet_wunit)))
                Dim tempregion As System.Drawing.Region
                tempregion = New System.Drawing.Region(tempgraph)
                tempgraph.Dispose()
                If intersect_inlet(tempregion, 5) = False Then
                    inlet_offx(i) = inletOffX6.Text
                    inlet_offxu(i) = inletOffX6unit.SelectedIndex
                    update_crack = True
                Else
                    MsgBox("Return intersects with other returns or is going out of CRAC.", MsgBoxStyle.Information, "CoolSim")
                    inletOffX6.Text = old_x
                    inletOffX6unit.SelectedIndex = old_xu
                    update_crack = False
                End If
                ' Disposed whichever branch ran, so each Enter press releases the region it
                ' created.
                tempregion.Dispose()
            End If
        End If
    End Sub

    ''' <summary>
    ''' The first return's Z offset. Here the roles swap: the stored X offset of the same slot is
    ''' kept and the typed Z becomes the rectangle's second coordinate.
    ''' </summary>
    Private Sub inletoffz1_keydown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        If e.KeyValue = Keys.Enter Then
            Dim i = 0
            Dim old_z = inlet_offz(i)
            Dim old_zu = inlet_offzu(i)
            If Not IsNumeric(inletOffZ1.Text) OrElse inletOffZ1.Text < 0 Then
                MsgBox("Invalid Input")
                inletOffZ1.Text = old_z
                inletOffZ1unit.SelectedIndex = old_zu
                update_crack = False
            Else
                Dim tempgraph As System.Drawing.Drawing2D.GraphicsPath
                tempgraph = New System.Drawing.Drawing2D.GraphicsPath
                ' For example, a stored X of 10, a new Z of 8, length 24 and width 12 (all in
                ' inches) test the rectangle spanning 10 to 34 and 8 to 20.
                tempgraph.AddRectangle(New RectangleF(returntoInch(inlet_offx(0), inlet_offxu(0)), returntoInch(inletOffZ1.Text, inletOffZ1unit.SelectedIndex), returntoInch(inlet_len, inlet_lunit), returntoInch(inlet_wid, inlet_wunit)))
                Dim tempregion As System.Drawing.Region
                tempregion = New System.Drawing.Region(tempgraph)
                tempgraph.Dispose()
                ' Slot 0 here uses intersect_inlet, unlike the X handler for the same slot, and no
                ' flow-direction condition applies to the rectangle.
                If intersect_inlet(tempregion, 0) = False Then
                    inlet_offz(i) = inletOffZ1.Text
                    inlet_offzu(i) = inletOffZ1unit.SelectedIndex
                    update_crack = True
                Else
                    MsgBox("Return intersects with other returns or is going out of CRAC.", MsgBoxStyle.Information, "CoolSim")
                    inletOffZ1.Text = old_z
                    inletOffZ1unit.SelectedIndex = old_zu
                    update_crack = False
                End If
                tempregion.Dispose()
            End If
        End If
    End Sub

    ''' <summary>
    ''' The second return's Z offset (index 1); zero is allowed, and only negatives or non-numeric
    ''' text are refused.
    ''' </summary>
    Private Sub inletoffz2_keydown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        If e.KeyValue = Keys.Enter Then
            Dim i = 1
            Dim old_z = inlet_offz(i)
            Dim old_zu = inlet_offzu(i)
            If Not IsNumeric(inletOffZ2.Text) OrElse inletOffZ2.Text < 0 Then
                MsgBox("Invalid Input")
                inletOffZ2.Text = old_z
                inletOffZ2unit.SelectedIndex = old_zu
                update_crack = False
            Else
                Dim tempgraph As System.Drawing.Drawing2D.GraphicsPath
                tempgraph = New System.Drawing.Drawing2D.GraphicsPath
                tempgraph.AddRectangle(New RectangleF(returntoInch(inlet_offx(1), inlet_offxu(1)), returntoInch(inletOffZ2.Text, inletOffZ2unit.SelectedIndex), returntoInch(inlet_len, inlet_lunit), returntoInch(inlet_wid, inlet_wunit)))

                Dim tempregion As System.Drawing.Region
                tempregion = New System.Drawing.Region(tempgraph)
                tempgraph.Dispose()
                ' Only a passing test updates both inlet_offz(1) and its unit together.
                If intersect_inlet(tempregion, 1) = False Then

                    inlet_offz(i) = inletOffZ2.Text
                    inlet_offzu(i) = inletOffZ2unit.SelectedIndex
                    update_crack = True
                Else
                    MsgBox("Return intersects with other returns or is going out of CRAC.", MsgBoxStyle.Information, "CoolSim")
                    inletOffZ2.Text = old_z
                    inletOffZ2unit.SelectedIndex = old_zu
                    update_crack = False
                End If
                tempregion.Dispose()
            End If
        End If
    End Sub

    ''' <summary>
    ''' The third return's Z offset (index 2), paired with inlet_offx(2) to build the candidate
    ''' rectangle.
    ''' </summary>
    Private Sub inletoffz3_keydown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        If e.KeyValue = Keys.Enter Then
            Dim i = 2
            Dim old_z = inlet_offz(i)
            Dim old_zu = inlet_offzu(i)
            If Not IsNumeric(inletOffZ3.Text) OrElse inletOffZ3.Text < 0 Then
                MsgBox("Invalid Input")
                inletOffZ3.Text = old_z
                inletOffZ3unit.SelectedIndex = old_zu
                update_crack = False
            Else
                Dim tempgraph As System.Drawing.Drawing2D.GraphicsPath
                tempgraph = New System.Drawing.Drawing2D.GraphicsPath
                tempgraph.AddRectangle(New RectangleF(returntoInch(inlet_offx(2), inlet_offxu(2)), returntoInch(inletOffZ3.Text, inletOffZ3unit.SelectedIndex), returntoInch(inlet_len, inlet_lunit), returntoInch(inlet_wid, inlet_wunit)))

                Dim tempregion As System.Drawing.Region
                tempregion = New System.Drawing.Region(tempgraph)
                tempgraph.Dispose()
                ' A collision leaves inlet_offz(2) unchanged and puts the box and unit back to the
                ' saved pair.
                If intersect_inlet(tempregion, 2) = False Then
                    inlet_offz(i) = inletOffZ3.Text
                    inlet_offzu(i) = inletOffZ3unit.SelectedIndex
                    update_crack = True
                Else
                    MsgBox("Return intersects with other returns or is going out of CRAC.", MsgBoxStyle.Information, "CoolSim")
                    inletOffZ3.Text = old_z
                    inletOffZ3unit.SelectedIndex = old_zu
                    update_crack = False
                End If
                tempregion.Dispose()
            End If
        End If
    End Sub

    ''' <summary>
    ''' The fourth return's Z offset (index 3); the rectangle uses the stored X, length and width,
    ''' each converted from its own saved unit.
    ''' </summary>
    Private Sub inletoffz4_keydown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        If e.KeyValue = Keys.Enter Then
            Dim i = 3
            Dim old_z = inlet_offz(i)
            Dim old_zu = inlet_offzu(i)
            If Not IsNumeric(inletOffZ4.Text) OrElse inletOffZ4.Text < 0 Then
                MsgBox("Invalid Input")
                inletOffZ4.Text = old_z
                inletOffZ4unit.SelectedIndex = old_zu
                update_crack = False
            Else
                Dim tempgraph As System.Drawing.Drawing2D.GraphicsPath
                tempgraph = New System.Drawing.Drawing2D.GraphicsPath
                tempgraph.AddRectangle(New RectangleF(returntoInch(inlet_offx(3), inlet_offxu(3)), returntoInch(inletOffZ4.Text, inletOffZ4unit.SelectedIndex), returntoInch(inlet_len, inlet_lunit), returntoInch(inlet_wid, inlet_wunit)))

                Dim tempregion As System.Drawing.Region
                tempregion = New System.Drawing.Region(tempgraph)
                tempgraph.Dispose()
                ' The collision test for slot 3 decides whether the new Z is saved.
                If intersect_inlet(tempregion, 3) = False Then
                    inlet_offz(i) = inletOffZ4.Text
                    inlet_offzu(i) = inletOffZ4unit.SelectedIndex
                    update_crack = True
                Else
                    MsgBox("Return intersects with other returns or is going out of CRAC.", MsgBoxStyle.Information, "CoolSim")
                    inletOffZ4.Text = old_z
                    inletOffZ4unit.SelectedIndex = old_zu
                    update_crack = False
                End If
                tempregion.Dispose()
            End If
        End If
    End Sub

    ''' <summary>
    ''' The fifth return's Z offset (index 4), handled in the same order: save old values, validate,
    ''' build the rectangle, test, then save or restore.
    ''' </summary>
    Private Sub inletoffz5_keydown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        If e.KeyValue = Keys.Enter Then
            Dim i = 4
            Dim old_z = inlet_offz(i)
            Dim old_zu = inlet_offzu(i)
            If Not IsNumeric(inletOffZ5.Text) OrElse inletOffZ5.Text < 0 Then
                MsgBox("Invalid Input")
                inletOffZ5.Text = old_z
                inletOffZ5unit.SelectedIndex = old_zu
                update_crack = False
            Else
                Dim tempgraph As System.Drawing.Drawing2D.GraphicsPath
                tempgraph = New System.Drawing.Drawing2D.GraphicsPath

                tempgraph.AddRectangle(New RectangleF(returntoInch(inlet_offx(4), inlet_offxu(4)), returntoInch(inletOffZ5.Text, inletOffZ5unit.SelectedIndex), returntoInch(inlet_len, inlet_lunit), returntoInch(inlet_wid, inlet_wunit)))

                Dim tempregion As System.Drawing.Region
                tempregion = New System.Drawing.Region(tempgraph)
                tempgraph.Dispose()
                ' The slot index passed here must match the index used for the saved values and
                ' inlet_offx, or the wrong return would be tested.
                If intersect_inlet(tempregion, 4) = False Then
                    inlet_offz(i) = inletOffZ5.Text
                    inlet_offzu(i) = inletOffZ5unit.SelectedIndex
                    update_crack = True
                Else
                    MsgBox("Return intersects with other returns or is going out of CRAC.", MsgBoxStyle.Information, "CoolSim")
                    inletOffZ5.Text = old_z
                    inletOffZ5unit.SelectedIndex = old_zu
                    update_crack = False
                End If
                tempregion.Dispose()
            End If
        End If
    End Sub

    ''' <summary>
    ''' The sixth return's Z offset (index 5), the last of the twelve offset handlers.
    ''' </summary>
    Private Sub inletoffz6_keydown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        If e.KeyValue = Keys.Enter Then
            Dim i = 5
            Dim old_z = inlet_offz(i)
            Dim old_zu = inlet_offzu(i)
            If Not IsNumeric(inletOffZ6.Text) OrElse inletOffZ6.Text < 0 Then
                MsgBox("Invalid Input")
                inletOffZ6.Text = old_z
                inletOffZ6unit.SelectedIndex = old_zu
                update_crack = False
            Else
                Dim tempgraph As System.Drawing.Drawing2D.GraphicsPath
                tempgraph = New System.Drawing.Drawing2D.GraphicsPath
                tempgraph.AddRectangle(New RectangleF(returntoInch(inlet_offx(5), inlet_offxu(5)), returntoInch(inletOffZ6.Text, inletOffZ6unit.SelectedIndex), returntoInch(inlet_len, inlet_lunit), returntoInch(inlet_wid, inlet_wunit)))
                Dim tempregion As System.Drawing.Region
                tempregion = New System.Drawing.Region(tempgraph)
                tempgraph.Dispose()
                ' A clear result saves the Z offset and unit and sets update_crack True; a
                ' collision restores the box and sets it False.
                If intersect_inlet(tempregion, 5) = False Then
                    inlet_offz(i) = inletOffZ6.Text
                    inlet_offzu(i) = inletOffZ6unit.SelectedIndex
                    update_crack = True
                Else
                    MsgBox("Return intersects with other returns or is going out of CRAC.", MsgBoxStyle.Information, "CoolSim")
                    inletOffZ6.Text = old_z
                    inletOffZ6unit.SelectedIndex = old_zu
                    update_crack = False
                End If
                ' The region is released after the decision, as in every other offset handler.
                tempregion.Dispose()
            End If
        End If
    End Sub
#End Region

End Class
