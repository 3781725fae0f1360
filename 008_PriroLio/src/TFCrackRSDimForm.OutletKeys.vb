' Handles the Enter key in the outlet size and position boxes, checking each typed value before it
' is stored in the shared CracInletSpeciModule fields and arrays. Every handler first saves the
' stored value and its unit index, so that a rejection can put both the text box and its unit
' combo back to the stored pair. Length and width are converted to inches and checked against
' max_outlet_len and max_outlet_wid. X and Z offsets build a candidate rectangle in inches from
' the new value plus the other stored dimensions, then ask intersect_outlet whether it clashes.
' Offset handlers also set the form-level update_crack flag to report whether the last edit was
' accepted.
Imports System.Drawing.Drawing2D

Partial Public Class TFCrackRSDimForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Enter in the length box validates and stores the single shared outlet length. All six offset
    ''' handlers read this same outlet_len, so it applies to every outlet slot. Any other key passes
    ''' through with no effect.
    ''' </summary>
    Private Sub outletLen_keydown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        If e.KeyValue = Keys.Enter Then
            ' Snapshot of the stored value and its unit index, taken before anything changes. Both
            ' rejection paths below use it to undo the edit.
            Dim prev_otlet_len As Double = CracInletSpeciModule.outlet_len
            Dim prev_otlet_unit As Integer = CracInletSpeciModule.outlet_lunit

            ' OrElse matters here. The text is compared with 0 only after IsNumeric passes,
            ' because that comparison converts the string to a number and non-numeric text would
            ' fail the conversion. Zero is rejected along with negatives, so a length must be
            ' strictly positive.
            If Not IsNumeric(outletLen.Text) OrElse outletLen.Text <= 0 Then  'check for the negative value
                MsgBox("Invalid Input")
                ' Both the text and the unit combo are restored, so the displayed pair matches the
                ' stored pair even if the user changed the unit before pressing Enter.
                outletLen.Text = prev_otlet_len
                outletLenUnit.SelectedIndex = prev_otlet_unit
            Else
                Dim length As Double = CDbl(outletLen.Text)
                ' max_outlet_len is compared in inches, so the typed value is first converted
                ' using the unit currently selected in the combo.
                length = returntoInch(length, outletLenUnit.SelectedIndex)
                ' The limit is rounded to a whole inch and given a tiny tolerance, so a converted
                ' value that lands a hair above the rounded limit still passes. Example:
                ' max_outlet_len 47.6 rounds to 48, so 48 inches is accepted and 48.5 is refused.
                ' The default Math.Round rule sends midpoints to even, so 47.5 becomes 48 and 46.5
                ' becomes 46.
                If length > (Math.Round(max_outlet_len, 0) + 0.000001) Then
                    MsgBox("Supply intersects with other supplies or is going out of CRAC.", MsgBoxStyle.Information, "CoolSim")
                    outletLen.Text = prev_otlet_len
                    outletLenUnit.SelectedIndex = prev_otlet_unit
                Else
                    ' The value is stored in the unit the user typed, not in inches. outlet_len
                    ' and outlet_lunit form a pair that readers turn back into inches with
                    ' returntoInch. This handler leaves update_crack as it was.
                    CracInletSpeciModule.outlet_len = CDbl(outletLen.Text)
                    CracInletSpeciModule.outlet_lunit = outletLenUnit.SelectedIndex
                End If
            End If

        End If

    End Sub

    ''' <summary>
    ''' Same flow as the length handler, but for the shared outlet width, which the offset handlers
    ''' use as the rectangle's height along Z.
    ''' </summary>
    Private Sub outletwid_keydown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        If e.KeyValue = Keys.Enter Then
            Dim prev_otlet_wid As Double = CracInletSpeciModule.outlet_wid
            Dim prev_otlet_unit As Integer = CracInletSpeciModule.outlet_wunit

            ' Zero or negative width is refused. Non-numeric text short-circuits before the
            ' numeric comparison is attempted.
            If Not IsNumeric(outletWid.Text) OrElse outletWid.Text <= 0 Then  'check for the negative value
                MsgBox("Invalid Input")
                outletWid.Text = prev_otlet_wid
                outletWidUnit.SelectedIndex = prev_otlet_unit
            Else
                Dim wid As Double = CDbl(outletWid.Text)
                ' Converted to inches so it can be compared with max_outlet_wid in the same unit.
                wid = returntoInch(wid, outletWidUnit.SelectedIndex)
                ' Example: max_outlet_wid 11.2 rounds to 11, giving a limit of 11.000001, so 11
                ' inches passes while 11.1 inches is refused.
                If wid > (Math.Round(max_outlet_wid, 0) + 0.000001) Then
                    MsgBox("Supply intersects with other supplies or is going out of CRAC.", MsgBoxStyle.Information, "CoolSim")
                    outletWid.Text = prev_otlet_wid
                    outletWidUnit.SelectedIndex = prev_otlet_unit
                Else
                    ' Written together with its unit index. A value without its matching unit
                    ' would be converted wrongly by every later returntoInch call.
                    CracInletSpeciModule.outlet_wid = CDbl(outletWid.Text)
                    CracInletSpeciModule.outlet_wunit = outletWidUnit.SelectedIndex
                End If
            End If


        End If

    End Sub

    ''' <summary>
    ''' Enter in the first outlet's X offset box. The 1 to 6 suffix on handler and control names
    ''' maps to slots 0 to 5 of the offset arrays.
    ''' </summary>
    Private Sub outletoffx1_keydown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        If e.KeyValue = Keys.Enter Then
            Dim prev_offx As Double = CracInletSpeciModule.outlet_offx(0)
            Dim prev_offxunit As Integer = CracInletSpeciModule.outlet_offxu(0)
            ' This check uses a strict less-than, so 0 is a valid offset, whereas lengths and
            ' widths must be above 0.
            If Not IsNumeric(outletOffX1.Text) OrElse outletOffX1.Text < 0 Then  'check for the negative values
                MsgBox("Invalid Input")
                outletOffX1.Text = prev_offx
                outletOffX1unit.SelectedIndex = prev_offxunit
                ' update_crack records the outcome of the last offset edit: False on any
                ' rejection, True only when the value is committed.
                update_crack = False

            Else  'check for the crack intersections

                ' Candidate rectangle in inches: X comes from the typed offset, Y from the stored
                ' Z offset, width from the stored length and height from the stored width.
                ' Example: offsets 10 and 5 with length 24 and width 12 give a rectangle spanning
                ' X 10 to 34 and Y 5 to 17.
                Dim rec_path As New System.Drawing.Drawing2D.GraphicsPath
                rec_path.Reset()
                ' Each value goes through returntoInch with its own unit index, so the fields may
                ' use different units. CSng narrows each result to the Single that RectangleF
                ' needs.
                rec_path.AddRectangle(New RectangleF(CSng(returntoInch(CDbl(outletOffX1.Text), outletOffX1unit.SelectedIndex)), _
                                                     CSng(returntoInch(CracInletSpeciModule.outlet_offz(0), CracInletSpeciModule.outlet_offzu(0))), _
                                                     CSng(returntoInch(CracInletSpeciModule.outlet_len, CracInletSpeciModule.outlet_lunit)), _
                                                     CSng(returntoInch(CracInletSpeciModule.outlet_wid, CracInletSpeciModule.outlet_wunit))))

                ' The Region is built from the path's outline, so the path is released straight
                ' after.
                Dim in_region As New System.Drawing.Region(rec_path)
                rec_path.Dispose()
                ' intersect_outlet receives the candidate shape and slot index 0, the same slot
                ' this handler writes on success.
                If intersect_outlet(in_region, 0) = False Then   ' no grill intersection
                    ' The shared array slot is written only after the check passes, so a rejected
                    ' value never reaches CracInletSpeciModule.
                    CracInletSpeciModule.outlet_offx(0) = CDbl(outletOffX1.Text)
                    CracInletSpeciModule.outlet_offxu(0) = outletOffX1unit.SelectedIndex
                    update_crack = True
                Else
                    ' The same message is shown for both a clash and a position outside the
                    ' allowed area, since intersect_outlet returns a single Boolean.
                    MsgBox("Supply intersects with other supplies or is going out of CRAC.", MsgBoxStyle.Information, "CoolSim")
                    outletOffX1.Text = prev_offx
                    outletOffX1unit.SelectedIndex = prev_offxunit
                    update_crack = False

                End If
                ' Released on both branches, once intersect_outlet has finished with it.
                in_region.Dispose()

            End If

        End If
    End Sub

    ''' <summary>
    ''' Second outlet's X offset. Same steps as the first, but on slot 1 and the outletOffX2
    ''' controls.
    ''' </summary>
    Private Sub outletoffx2_keydown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        If e.KeyValue = Keys.Enter Then

            Dim prev_offx As Double = CracInletSpeciModule.outlet_offx(1)
            Dim prev_offxunit As Integer = CracInletSpeciModule.outlet_offxu(1)
            ' No comparison with the previous value is made, so pressing Enter on an unchanged box
            ' runs the full check again.
            If Not IsNumeric(outletOffX2.Text) OrElse outletOffX2.Text < 0 Then  'check for the negative values
                MsgBox("Invalid Input")
                outletOffX2.Text = prev_offx
                outletOffX2unit.SelectedIndex = prev_offxunit
                update_crack = False
            Else

                ' check for the crack intersections
                Dim rec_path As New System.Drawing.Drawing2D.GraphicsPath
                rec_path.Reset()
                ' Only X comes from the text box. Z, length and width are the stored values, so
                ' the test sees the outlet exactly as it would be after this one edit.
                rec_path.AddRectangle(New RectangleF(CSng(returntoInch(CDbl(outletOffX2.Text), outletOffX2unit.SelectedIndex)), _
                                                     CSng(returntoInch(CracInletSpeciModule.outlet_offz(1), CracInletSpeciModule.outlet_offzu(1))), _
                                                     CSng(returntoInch(CracInletSpeciModule.outlet_len, CracInletSpeciModule.outlet_lunit)), _
                                                     CSng(returntoInch(CracInletSpeciModule.outlet_wid, CracInletSpeciModule.outlet_wunit))))

                Dim in_region As New System.Drawing.Region(rec_path)
                rec_path.Dispose()

                ' Slot 1 is passed, tying the check to the outlet this handler edits.
                If intersect_outlet(in_region, 1) = False Then     ' no grill intersection
                    CracInletSpeciModule.outlet_offx(1) = CDbl(outletOffX2.Text)
                    CracInletSpeciModule.outlet_offxu(1) = outletOffX2unit.SelectedIndex
                    ' Value and unit are committed as a pair, and update_crack turns True for
                    ' whichever code reads it next.
                    update_crack = True
                Else
                    MsgBox("Supply intersects with other supplies or is going out of CRAC.", MsgBoxStyle.Information, "CoolSim")
                    outletOffX2.Text = prev_offx
                    outletOffX2unit.SelectedIndex = prev_offxunit
                    update_crack = False

                End If
                in_region.Dispose()

            End If

        End If

    End Sub
    ''' <summary>
    ''' Third outlet's X offset, working on slot 2 and the outletOffX3 controls.
    ''' </summary>
    Private Sub outletoffx3_keydown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        If e.KeyValue = Keys.Enter Then

            Dim prev_offx As Double = CracInletSpeciModule.outlet_offx(2)
            Dim prev_offxunit As Integer = CracInletSpeciModule.outlet_offxu(2)
            If Not IsNumeric(outletOffX3.Text) OrElse outletOffX3.Text < 0 Then  'check for the negative values
                MsgBox("Invalid Input")
                outletOffX3.Text = prev_offx
                outletOffX3unit.SelectedIndex = prev_offxunit
                update_crack = False
            Else

                ' check for the crack intersections
                Dim rec_path As New System.Drawing.Drawing2D.GraphicsPath
                rec_path.Reset()
                ' Example: a typed X of 30 inches, with stored Z 0, length 20 and width 8, gives a
                ' rectangle from (30, 0) to (50, 8) that is then tested.
                rec_path.AddRectangle(New RectangleF(CSng(returntoInch(CDbl(outletOffX3.Text), outletOffX3unit.SelectedIndex)), _
                                                     CSng(returntoInch(CracInletSpeciModule.outlet_offz(2), CracInletSpeciModule.outlet_offzu(2))), _
                                                     CSng(returntoInch(CracInletSpeciModule.outlet_len, CracInletSpeciModule.outlet_lunit)), _
                                                     CSng(returntoInch(CracInletSpeciModule.outlet_wid, CracInletSpeciModule.outlet_wunit))))

                Dim in_region As New System.Drawing.Region(rec_path)
                rec_path.Dispose()

                ' Slot 2 is passed, matching the array slot written below.
                If intersect_outlet(in_region, 2) = False Then       ' no grill intersection
                    CracInletSpeciModule.outlet_offx(2) = CDbl(outletOffX3.Text)
                    CracInletSpeciModule.outlet_offxu(2) = outletOffX3unit.SelectedIndex
                    update_crack = True
                Else
                    MsgBox("Supply intersects with other supplies or is going out of CRAC.", MsgBoxStyle.Information, "CoolSim")

                    ' The box and unit combo go back to the stored pair, leaving slot 2 unchanged.
                    outletOffX3.Text = prev_offx
                    outletOffX3unit.SelectedIndex = prev_offxunit
                    update_crack = False

                End If
                in_region.Dispose()

            End If

        End If
    End Sub
    ''' <summary>
    ''' Fourth outlet's X offset, working on slot 3 and the outletOffX4 controls.
    ''' </summary>
    Private Sub outletoffx4_keydown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        If e.KeyValue = Keys.Enter Then

            Dim prev_offx As Double = CracInletSpeciModule.outlet_offx(3)
            Dim prev_offxunit As Integer = CracInletSpeciModule.outlet_offxu(3)
            If Not IsNumeric(outletOffX4.Text) OrElse outletOffX4.Text < 0 Then  'check for the negative values
                MsgBox("Invalid Input")
                outletOffX4.Text = prev_offx
                outletOffX4unit.SelectedIndex = prev_offxunit
                update_crack = False
            Else

                ' check for the crack intersections
                Dim rec_path As New System.Drawing.Drawing2D.GraphicsPath
                rec_path.Reset()
                ' The rectangle is rebuilt on every Enter, so any change made to length, width or
                ' Z since the last check is always included.
                rec_path.AddRectangle(New RectangleF(CSng(returntoInch(CDbl(outletOffX4.Text), outletOffX4unit.SelectedIndex)), _
                                                     CSng(returntoInch(CracInletSpeciModule.outlet_offz(3), CracInletSpeciModule.outlet_offzu(3))), _
                                                     CSng(returntoInch(CracInletSpeciModule.outlet_len, CracInletSpeciModule.outlet_lunit)), _
                                                     CSng(returntoInch(CracInletSpeciModule.outlet_wid, CracInletSpeciModule.outlet_wunit))))

                Dim in_region As New System.Drawing.Region(rec_path)
                rec_path.Dispose()

                ' Slot 3 is passed to the intersection test.
                If intersect_outlet(in_region, 3) = False Then      ' no grill intersection
                    CracInletSpeciModule.outlet_offx(3) = CDbl(outletOffX4.Text)
                    CracInletSpeciModule.outlet_offxu(3) = outletOffX4unit.SelectedIndex
                    update_crack = True
                Else
                    MsgBox("Supply intersects with other supplies or is going out of CRAC.", MsgBoxStyle.Information, "CoolSim")
                    outletOffX4.Text = prev_offx
                    outletOffX4unit.SelectedIndex = prev_offxunit
                    update_crack = False

                End If
                ' The region is freed whichever branch ran.
                in_region.Dispose()

            End If

        End If
    End Sub
    ''' <summary>
    ''' Fifth outlet's X offset, working on slot 4 and the outletOffX5 controls.
    ''' </summary>
    Private Sub outletoffx5_keydown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        If e.KeyValue = Keys.Enter Then

            Dim prev_offx As Double = CracInletSpeciModule.outlet_offx(4)
            Dim prev_offxunit As Integer = CracInletSpeciModule.outlet_offxu(4)
            If Not IsNumeric(outletOffX5.Text) OrElse outletOffX5.Text < 0 Then  'check for the negative values
                MsgBox("Invalid Input")
                outletOffX5.Text = prev_offx
                outletOffX5unit.SelectedIndex = prev_offxunit
                update_crack = False
            Else

                ' check for the crack intersections
                Dim rec_path As New System.Drawing.Drawing2D.GraphicsPath
                rec_path.Reset()
                ' The typed X is converted with the unit chosen in outletOffX5unit, while the
                ' stored Z uses its own stored unit index.
                rec_path.AddRectangle(New RectangleF(CSng(returntoInch(CDbl(outletOffX5.Text), outletOffX5unit.SelectedIndex)), _
                                                     CSng(returntoInch(CracInletSpeciModule.outlet_offz(4), CracInletSpeciModule.outlet_offzu(4))), _
                                                     CSng(returntoInch(CracInletSpeciModule.outlet_len, CracInletSpeciModule.outlet_lunit)), _
                                                     CSng(returntoInch(CracInletSpeciModule.outlet_wid, CracInletSpeciModule.outlet_wunit))))

                Dim in_region As New System.Drawing.Region(rec_path)
                rec_path.Dispose()

                ' Slot 4 is passed to the intersection test.
                If intersect_outlet(in_region, 4) = False Then      ' no grill intersection
                    CracInletSpeciModule.outlet_offx(4) = CDbl(outletOffX5.Text)
                    CracInletSpeciModule.outlet_offxu(4) = outletOffX5unit.SelectedIndex
                    update_crack = True
                Else
                    MsgBox("Supply intersects with other supplies or is going out of CRAC.", MsgBoxStyle.Information, "CoolSim")
                    ' The edit is rolled back, so slot 4 keeps its earlier value and unit.
                    outletOffX5.Text = prev_offx
                    outletOffX5unit.SelectedIndex = prev_offxunit
                    update_crack = False

                End If
                in_region.Dispose()

            End If


        End If
    End Sub
    ''' <summary>
    ''' Sixth outlet's X offset, on slot 5. That is the highest index any handler here touches, so
    ''' the offset and unit arrays must hold at least six entries.
    ''' </summary>
    Private Sub outletoffx6_keydown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        If e.KeyValue = Keys.Enter Then

            Dim prev_offx As Double = CracInletSpeciModule.outlet_offx(5)
            Dim prev_offxunit As Integer = CracInletSpeciModule.outlet_offxu(5)
            If Not IsNumeric(outletOffX6.Text) OrElse outletOffX6.Text < 0 Then  'check for the negative values
                MsgBox("Invalid Input")
                outletOffX6.Text = prev_offx
                outletOffX6unit.SelectedIndex = prev_offxunit
                update_crack = False
            Else

                ' check for the crack intersections
                Dim rec_path As New System.Drawing.Drawing2D.GraphicsPath
                rec_path.Reset()
                ' As before, only X is new and the other three dimensions are read from the
                ' module.
                rec_path.AddRectangle(New RectangleF(CSng(returntoInch(CDbl(outletOffX6.Text), outletOffX6unit.SelectedIndex)), _
                                                     CSng(returntoInch(CracInletSpeciModule.outlet_offz(5), CracInletSpeciModule.outlet_offzu(5))), _
                                                     CSng(returntoInch(CracInletSpeciModule.outlet_len, CracInletSpeciModule.outlet_lunit)), _
                                                     CSng(returntoInch(CracInletSpeciModule.outlet_wid, CracInletSpeciModule.outlet_wunit))))

                Dim in_region As New System.Drawing.Region(rec_path)
                rec_path.Dispose()

                ' Slot 5 is passed to the intersection test.
                If intersect_outlet(in_region, 5) = False Then      ' no grill intersection
                    CracInletSpeciModule.outlet_offx(5) = CDbl(outletOffX6.Text)
                    CracInletSpeciModule.outlet_offxu(5) = outletOffX6unit.SelectedIndex
                    update_crack = True
                Else
                    MsgBox("Supply intersects with other supplies or is going out of CRAC.", MsgBoxStyle.Information, "CoolSim")
                    outletOffX6.Text = prev_offx
                    outletOffX6unit.SelectedIndex = prev_offxunit
                    update_crack = False

                End If
                ' The region is freed after the decision has been made.
                in_region.Dispose()

            End If

        End If
    End Sub

    ''' <summary>
    ''' Enter in the first outlet's Z offset box. This mirrors the X handler for slot 0, but here
    ''' the typed value becomes the rectangle's Y coordinate and X comes from the stored offset.
    ''' </summary>
    Private Sub outletoffz1_keydown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        If e.KeyValue = Keys.Enter Then
            Dim prev_offz As Double = CracInletSpeciModule.outlet_offz(0)
            Dim prev_offzunit As Integer = CracInletSpeciModule.outlet_offzu(0)
            ' Zero is allowed and negatives are refused. OrElse keeps non-numeric text away from
            ' the numeric comparison.
            If Not IsNumeric(outletOffZ1.Text) OrElse outletOffZ1.Text < 0 Then  'check for the negative values
                MsgBox("Invalid Input")
                outletOffZ1.Text = prev_offz
                outletOffZ1unit.SelectedIndex = prev_offzunit
                update_crack = False
            Else

                ' check for the crack intersections

                Dim rec_path As New System.Drawing.Drawing2D.GraphicsPath
                ' Example: stored X 12 inches, typed Z 3 inches, length 24 and width 12 give a
                ' rectangle from (12, 3) to (36, 15).
                rec_path.AddRectangle(New RectangleF(CSng(returntoInch(CracInletSpeciModule.outlet_offx(0), CracInletSpeciModule.outlet_offxu(0))), _
                                                     CSng(returntoInch(CDbl(outletOffZ1.Text), outletOffZ1unit.SelectedIndex)), _
                                                     CSng(returntoInch(CracInletSpeciModule.outlet_len, CracInletSpeciModule.outlet_lunit)), _
                                                     CSng(returntoInch(CracInletSpeciModule.outlet_wid, CracInletSpeciModule.outlet_wunit))))

                Dim in_region As New System.Drawing.Region(rec_path)
                rec_path.Dispose()

                ' Slot 0 is checked again, just as the X handler does, so moving an outlet along
                ' either axis goes through the same test.
                If intersect_outlet(in_region, 0) = False Then       ' no grill intersection
                    ' Z value and unit are committed as a pair only after the check passes.
                    CracInletSpeciModule.outlet_offz(0) = CDbl(outletOffZ1.Text)
                    CracInletSpeciModule.outlet_offzu(0) = outletOffZ1unit.SelectedIndex
                    update_crack = True
                Else
                    MsgBox("Supply intersects with other supplies or is going out of CRAC.", MsgBoxStyle.Information, "CoolSim")
                    ' The box and its unit combo return to the stored Z pair.
                    outletOffZ1.Text = prev_offz

                    outletOffZ1unit.SelectedIndex = prev_offzunit
                    update_crack = False

                End If
                ' The region is released once the decision has been made.
                in_region.Dispose()
            End If

        End If
    End Sub
    ''' <summary>
    ''' Second outlet's Z offset, working on slot 1 and the outletOffZ2 controls.
    ''' </summary>
    Private Sub outletoffz2_keydown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        If e.KeyValue = Keys.Enter Then
            Dim prev_offz As Double = CracInletSpeciModule.outlet_offz(1)
            Dim prev_offzunit As Integer = CracInletSpeciModule.outlet_offzu(1)
            If Not IsNumeric(outletOffZ2.Text) OrElse outletOffZ2.Text < 0 Then  'check for the negative values
                MsgBox("Invalid Input")
                outletOffZ2.Text = prev_offz
                outletOffZ2unit.SelectedIndex = prev_offzunit
                update_crack = False
            Else

                ' check for the crack intersections
                Dim rec_path As New System.Drawing.Drawing2D.GraphicsPath
                ' Stored X for slot 1 plus the typed Z, with the shared length and width, form the
                ' candidate rectangle.
                rec_path.AddRectangle(New RectangleF(CSng(returntoInch(CracInletSpeciModule.outlet_offx(1), CracInletSpeciModule.outlet_offxu(1))), _
                                                     CSng(returntoInch(CDbl(outletOffZ2.Text), outletOffZ2unit.SelectedIndex)), _
                                                     CSng(returntoInch(CracInletSpeciModule.outlet_len, CracInletSpeciModule.outlet_lunit)), _
                                                     CSng(returntoInch(CracInletSpeciModule.outlet_wid, CracInletSpeciModule.outlet_wunit))))

                Dim in_region As New System.Drawing.Region(rec_path)
                rec_path.Dispose()

                ' Slot 1 is passed, the same index written on success.
                If intersect_outlet(in_region, 1) = False Then      ' no grill intersection
                    CracInletSpeciModule.outlet_offz(1) = CDbl(outletOffZ2.Text)
                    CracInletSpeciModule.outlet_offzu(1) = outletOffZ2unit.SelectedIndex
                    update_crack = True
                Else
                    MsgBox("Supply intersects with other supplies or is going out of CRAC.", MsgBoxStyle.Information, "CoolSim")
                    outletOffZ2.Text = prev_offz
                    outletOffZ2unit.SelectedIndex = prev_offzunit
                    update_crack = False

                End If
                ' The region is freed on both branches.
                in_region.Dispose()
            End If


        End If
    End Sub
    ''' <summary>
    ''' Third outlet's Z offset, working on slot 2 and the outletOffZ3 controls.
    ''' </summary>
    Private Sub outletoffz3_keydown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        If e.KeyValue = Keys.Enter Then
            Dim prev_offz As Double = CracInletSpeciModule.outlet_offz(2)
            Dim prev_offzunit As Integer = CracInletSpeciModule.outlet_offzu(2)
            If Not IsNumeric(outletOffZ3.Text) OrElse outletOffZ3.Text < 0 Then  'check for the negative values
                MsgBox("Invalid Input")
                outletOffZ3.Text = prev_offz
                outletOffZ3unit.SelectedIndex = prev_offzunit
                update_crack = False
            Else

                ' check for the crack intersections
                Dim rec_path As New System.Drawing.Drawing2D.GraphicsPath
                ' The typed Z is converted with the unit picked in outletOffZ3unit. The other
                ' fields use their stored unit indexes.
                rec_path.AddRectangle(New RectangleF(CSng(returntoInch(CracInletSpeciModule.outlet_offx(2), CracInletSpeciModule.outlet_offxu(2))), _
                                                     CSng(returntoInch(CDbl(outletOffZ3.Text), outletOffZ3unit.SelectedIndex)), _
                                                     CSng(returntoInch(CracInletSpeciModule.outlet_len, CracInletSpeciModule.outlet_lunit)), _
                                                     CSng(returntoInch(CracInletSpeciModule.outlet_wid, CracInletSpeciModule.outlet_wunit))))

                Dim in_region As New System.Drawing.Region(rec_path)
                rec_path.Dispose()

                ' Slot 2 is passed to the intersection test.
                If intersect_outlet(in_region, 2) = False Then       ' no grill intersection
                    CracInletSpeciModule.outlet_offz(2) = CDbl(outletOffZ3.Text)
                    CracInletSpeciModule.outlet_offzu(2) = outletOffZ3unit.SelectedIndex
                    update_crack = True
                Else
                    MsgBox("Supply intersects with other supplies or is going out of CRAC.", MsgBoxStyle.Information, "CoolSim")
                    ' On a clash, slot 2 keeps its earlier Z and unit.
                    outletOffZ3.Text = prev_offz
                    outletOffZ3unit.SelectedIndex = prev_offzunit
                    update_crack = False

                End If
                in_region.Dispose()
            End If

        End If
    End Sub
    ''' <summary>
    ''' Fourth outlet's Z offset, working on slot 3 and the outletOffZ4 controls.
    ''' </summary>
    Private Sub outletoffz4_keydown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        If e.KeyValue = Keys.Enter Then
            Dim prev_offz As Double = CracInletSpeciModule.outlet_offz(3)
            Dim prev_offzunit As Integer = CracInletSpeciModule.outlet_offzu(3)
            If Not IsNumeric(outletOffZ4.Text) OrElse outletOffZ4.Text < 0 Then  'check for the negative values
                MsgBox("Invalid Input")
                outletOffZ4.Text = prev_offz
                outletOffZ4unit.SelectedIndex = prev_offzunit
                update_crack = False
            Else

                ' check for the crack intersections
                Dim rec_path As New System.Drawing.Drawing2D.GraphicsPath
                ' The rectangle is built from current stored X, length and width, so an earlier
                ' edit to any of them is reflected here.
                rec_path.AddRectangle(New RectangleF(CSng(returntoInch(CracInletSpeciModule.outlet_offx(3), CracInletSpeciModule.outlet_offxu(3))), _
                                                     CSng(returntoInch(CDbl(outletOffZ4.Text), outletOffZ4unit.SelectedIndex)), _
                                                     CSng(returntoInch(CracInletSpeciModule.outlet_len, CracInletSpeciModule.outlet_lunit)), _
                                                     CSng(returntoInch(CracInletSpeciModule.outlet_wid, CracInletSpeciModule.outlet_wunit))))

                Dim in_region As New System.Drawing.Region(rec_path)
                rec_path.Dispose()

                ' Slot 3 is passed to the intersection test.
                If intersect_outlet(in_region, 3) = False Then     ' no grill intersection
                    CracInletSpeciModule.outlet_offz(3) = CDbl(outletOffZ4.Text)
                    CracInletSpeciModule.outlet_offzu(3) = outletOffZ4unit.SelectedIndex
                    update_crack = True
                Else
                    MsgBox("Supply intersects with other supplies or is going out of CRAC.", MsgBoxStyle.Information, "CoolSim")
                    outletOffZ4.Text = prev_offz
                    outletOffZ4unit.SelectedIndex = prev_offzunit
                    update_crack = False

                End If
                ' The region is freed after the branch.
                in_region.Dispose()
            End If

        End If
    End Sub
    ''' <summary>
    ''' Fifth outlet's Z offset, working on slot 4 and the outletOffZ5 controls.
    ''' </summary>
    Private Sub outletoffz5_keydown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        If e.KeyValue = Keys.Enter Then
            Dim prev_offz As Double = CracInletSpeciModule.outlet_offz(4)
            Dim prev_offzunit As Integer = CracInletSpeciModule.outlet_offzu(4)
            If Not IsNumeric(outletOffZ5.Text) OrElse outletOffZ5.Text < 0 Then  'check for the negative values
                MsgBox("Invalid Input")
                outletOffZ5.Text = prev_offz
                outletOffZ5unit.SelectedIndex = prev_offzunit
                update_crack = False
            Else

                ' check for the crack intersections
                Dim rec_path As New System.Drawing.Drawing2D.GraphicsPath
                ' Only Z is taken from the text box. The remaining three values come from the
                ' module arrays and fields.
                rec_path.AddRectangle(New RectangleF(CSng(returntoInch(CracInletSpeciModule.outlet_offx(4), CracInletSpeciModule.outlet_offxu(4))), _
                                                     CSng(returntoInch(CDbl(outletOffZ5.Text), outletOffZ5unit.SelectedIndex)), _
                                                     CSng(returntoInch(CracInletSpeciModule.outlet_len, CracInletSpeciModule.outlet_lunit)), _
                                                     CSng(returntoInch(CracInletSpeciModule.outlet_wid, CracInletSpeciModule.outlet_wunit))))

                Dim in_region As New System.Drawing.Region(rec_path)
                rec_path.Dispose()

                ' Slot 4 is passed to the intersection test.
                If intersect_outlet(in_region, 4) = False Then      ' no grill intersection
                    CracInletSpeciModule.outlet_offz(4) = CDbl(outletOffZ5.Text)
                    CracInletSpeciModule.outlet_offzu(4) = outletOffZ5unit.SelectedIndex
                    update_crack = True
                Else
                    MsgBox("Supply intersects with other supplies or is going out of CRAC.", MsgBoxStyle.Information, "CoolSim")
                    ' The edit is undone, leaving slot 4 as it was.
                    outletOffZ5.Text = prev_offz
                    outletOffZ5unit.SelectedIndex = prev_offzunit
                    update_crack = False

                End If
                in_region.Dispose()
            End If

        End If
    End Sub
    ''' <summary>
    ''' Sixth outlet's Z offset, on slot 5, the last slot used by these handlers.
    ''' </summary>
    Private Sub outletoffz6_keydown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        If e.KeyValue = Keys.Enter Then
            Dim prev_offz As Double = CracInletSpeciModule.outlet_offz(5)
            Dim prev_offzunit As Integer = CracInletSpeciModule.outlet_offzu(5)
            If Not IsNumeric(outletOffZ6.Text) OrElse outletOffZ6.Text < 0 Then  'check for the negative values
                MsgBox("Invalid Input")
                outletOffZ6.Text = prev_offz
                outletOffZ6unit.SelectedIndex = prev_offzunit
                update_crack = False
            Else

                ' check for the crack intersections
                Dim rec_path As New System.Drawing.Drawing2D.GraphicsPath
                ' The candidate rectangle combines stored X for slot 5 with the typed Z and the
                ' shared length and width.
                rec_path.AddRectangle(New RectangleF(CSng(returntoInch(CracInletSpeciModule.outlet_offx(5), CracInletSpeciModule.outlet_offxu(5))), _
                                                     CSng(returntoInch(CDbl(outletOffZ6.Text), outletOffZ6unit.SelectedIndex)), _
                                                     CSng(returntoInch(CracInletSpeciModule.outlet_len, CracInletSpeciModule.outlet_lunit)), _
                                                     CSng(returntoInch(CracInletSpeciModule.outlet_wid, CracInletSpeciModule.outlet_wunit))))

                Dim in_region As New System.Drawing.Region(rec_path)
                rec_path.Dispose()

                ' Slot 5 is passed to the intersection test.
                If intersect_outlet(in_region, 5) = False Then       ' no grill intersection
                    CracInletSpeciModule.outlet_offz(5) = CDbl(outletOffZ6.Text)
                    CracInletSpeciModule.outlet_offzu(5) = outletOffZ6unit.SelectedIndex
                    update_crack = True
                Else
                    MsgBox("Supply intersects with other supplies or is going out of CRAC.", MsgBoxStyle.Information, "CoolSim")
                    ' The stored Z pair for slot 5 is shown again, and update_crack is cleared
                    ' below.
                    outletOffZ6.Text = prev_offz
                    outletOffZ6unit.SelectedIndex = prev_offzunit
                    update_crack = False
                End If
                ' The region is released once the outcome is known.
                in_region.Dispose()
            End If

        End If
    End Sub


End Class
