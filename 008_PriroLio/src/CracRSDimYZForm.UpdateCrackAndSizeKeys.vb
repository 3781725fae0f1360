' Validates and commits the size and placement fields of a CRAC unit's return (inlet) and supply
' (outlet) openings, one field at a time. Each field handler acts only on an Enter key. It checks
' the text, then either stores the value and its unit index in the shared CracInletSpeciModule
' state and sets update_crack True, or puts back the previous value and unit and sets update_crack
' False. updateInletCrack and updateOutletCrack replay these handlers with a synthetic Enter key
' in a fixed order: length, width, then each opening's X and Z offsets, stopping at the first
' rejection. update_crack is the only way a handler reports its result, so callers read it
' straight after each call.
Imports Welvoro.CoolSim.CoolSim

Partial Public Class CracRSDimYZForm
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Returns True only when every inlet field passes, up to the configured opening count. The
    ''' first handler that leaves update_crack False ends the chain, and the remaining handlers are
    ''' not run. Fields accepted before the failing one stay stored in CracInletSpeciModule, because
    ''' nothing in this method puts them back.
    ''' </summary>
    Public Function updateInletCrack() As Boolean
        ' Starts False, so any path that never reaches an rtn = True assignment returns False.
        ' That includes a count outside 1 to 6.
        Dim rtn As Boolean
        ' Number of inlet openings whose offsets get checked. Only 1 through 6 have a Case. With 0
        ' or a larger count, length and width are still validated and committed, but no offsets
        ' are checked and the result is False.
        Dim cnt As Integer = CracInletSpeciModule.inlet_num

        ' Placeholder sender; none of the handlers shown in this class reads its sender argument.
        Dim sender As New Object
        ' The synthetic Enter key makes each handler take its validate-and-commit branch. The
        ' handlers ignore every other key, which would leave update_crack holding whatever the
        ' previous call set.
        Dim e1 As New System.Windows.Forms.KeyEventArgs(System.Windows.Forms.Keys.Enter)

        ' Length goes first and width second. Each call overwrites update_crack, so the flag is
        ' tested right after every call, before the next handler can change it.
        inletLen_keydown(sender, e1)
        If update_crack Then
            inletwid_keydown(sender, e1)
            If update_crack Then
                ' Case n runs the X handler and then the Z handler for openings 1 through n, in
                ' that order, so a rejection on opening 1 means openings 2 and later are never
                ' checked. For example, cnt = 2 runs x1, z1, x2, z2 and sets rtn only after z2
                ' passes.
                Select Case cnt
                    Case 1
                        ' For each opening, X is checked before Z.
                        inletoffx1_keydown(sender, e1)
                        If update_crack Then
                            inletoffz1_keydown(sender, e1)
                            If update_crack Then
                                ' Reached only after length, width and both offsets of the single
                                ' opening have passed.
                                rtn = True
                            End If
                        End If

                    ' Two openings: the same chain as case 1, followed by opening 2's X and Z
                    ' pair.
                    Case 2
                        inletoffx1_keydown(sender, e1)
                        If update_crack Then
                            inletoffz1_keydown(sender, e1)
                            If update_crack Then
                                inletoffx2_keydown(sender, e1)
                                If update_crack Then
                                    inletoffz2_keydown(sender, e1)
                                    If update_crack Then
                                        rtn = True
                                    End If
                                End If
                            End If
                        End If

                    ' Three openings: six offset handlers run after the two size handlers.
                    Case 3
                        inletoffx1_keydown(sender, e1)
                        If update_crack Then
                            inletoffz1_keydown(sender, e1)
                            If update_crack Then
                                inletoffx2_keydown(sender, e1)
                                If update_crack Then
                                    inletoffz2_keydown(sender, e1)
                                    If update_crack Then
                                        inletoffx3_keydown(sender, e1)
                                        If update_crack Then
                                            inletoffz3_keydown(sender, e1)
                                            If update_crack Then
                                                rtn = True
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        End If

                    ' Four openings: eight offset handlers, with each pair depending on every
                    ' earlier pair passing.
                    Case 4
                        inletoffx1_keydown(sender, e1)
                        If update_crack Then
                            inletoffz1_keydown(sender, e1)
                            If update_crack Then
                                inletoffx2_keydown(sender, e1)
                                If update_crack Then
                                    inletoffz2_keydown(sender, e1)
                                    If update_crack Then
                                        inletoffx3_keydown(sender, e1)
                                        If update_crack Then
                                            inletoffz3_keydown(sender, e1)
                                            If update_crack Then
                                                inletoffx4_keydown(sender, e1)
                                                If update_crack Then
                                                    inletoffz4_keydown(sender, e1)
                                                    If update_crack Then
                                                        rtn = True
                                                    End If
                                                End If
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        End If

                    ' Five openings: ten offset handlers after the size checks.
                    Case 5
                        inletoffx1_keydown(sender, e1)
                        If update_crack Then
                            inletoffz1_keydown(sender, e1)
                            If update_crack Then
                                inletoffx2_keydown(sender, e1)
                                If update_crack Then
                                    inletoffz2_keydown(sender, e1)
                                    If update_crack Then
                                        inletoffx3_keydown(sender, e1)
                                        If update_crack Then
                                            inletoffz3_keydown(sender, e1)
                                            If update_crack Then
                                                inletoffx4_keydown(sender, e1)
                                                If update_crack Then
                                                    inletoffz4_keydown(sender, e1)
                                                    If update_crack Then
                                                        inletoffx5_keydown(sender, e1)
                                                        If update_crack Then
                                                            inletoffz5_keydown(sender, e1)
                                                            If update_crack Then
                                                                rtn = True
                                                            End If
                                                        End If
                                                    End If
                                                End If
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        End If

                    ' Six openings is the largest count with a Case: twelve offset handlers run
                    ' after the two size handlers.
                    Case 6
                        inletoffx1_keydown(sender, e1)
                        If update_crack Then
                            inletoffz1_keydown(sender, e1)
                            If update_crack Then
                                inletoffx2_keydown(sender, e1)
                                If update_crack Then
                                    inletoffz2_keydown(sender, e1)
                                    If update_crack Then
                                        inletoffx3_keydown(sender, e1)
                                        If update_crack Then
                                            inletoffz3_keydown(sender, e1)
                                            If update_crack Then
                                                inletoffx4_keydown(sender, e1)
                                                If update_crack Then
                                                    inletoffz4_keydown(sender, e1)
                                                    If update_crack Then
                                                        inletoffx5_keydown(sender, e1)
                                                        If update_crack Then
                                                            inletoffz5_keydown(sender, e1)
                                                            If update_crack Then
                                                                inletoffx6_keydown(sender, e1)
                                                                If update_crack Then
                                                                    inletoffz6_keydown(sender, e1)
                                                                    If update_crack Then
                                                                        rtn = True
                                                                    End If
                                                                End If
                                                            End If
                                                        End If
                                                    End If
                                                End If
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        End If
                End Select
            End If
        End If
        ' True only if the deepest handler of the matching case reported success.
        Return rtn
    End Function

    ''' <summary>
    ''' Same chain as updateInletCrack, driven by outlet_num and the outlet handlers. Rejection
    ''' messages from these handlers name supplies instead of returns, and the method also returns
    ''' False for a count outside 1 to 6.
    ''' </summary>
    Public Function updateOutletCrack() As Boolean
        Dim rtn As Boolean
        ' Outlet opening count. Counts 1 through 6 select a Case; any other value skips every
        ' offset check and leaves the result False.
        Dim cnt As Integer = CracInletSpeciModule.outlet_num

        Dim sender As New Object
        Dim e1 As New System.Windows.Forms.KeyEventArgs(System.Windows.Forms.Keys.Enter)

        ' Outlet length and width are committed first because the outletoffx handlers build their
        ' test rectangle from the stored outlet_len and outlet_wid. The intersection check
        ' therefore sees the size just entered, not the previous one.
        outletLen_keydown(sender, e1)
        If update_crack Then
            outletwid_keydown(sender, e1)
            If update_crack Then
                ' Each outletoffx handler places its rectangle using the Z offset currently stored
                ' for that opening. So X is tested against the stored Z before that opening's Z
                ' handler runs.
                Select Case cnt
                    Case 1
                        outletoffx1_keydown(sender, e1)
                        If update_crack Then
                            outletoffz1_keydown(sender, e1)
                            If update_crack Then
                                ' Reached only when length, width and opening 1's X and Z all
                                ' passed.
                                rtn = True
                            End If
                        End If

                    ' Two supply openings: opening 1's pair followed by opening 2's pair.
                    Case 2
                        outletoffx1_keydown(sender, e1)
                        If update_crack Then
                            outletoffz1_keydown(sender, e1)
                            If update_crack Then
                                outletoffx2_keydown(sender, e1)
                                If update_crack Then
                                    outletoffz2_keydown(sender, e1)
                                    If update_crack Then
                                        rtn = True
                                    End If
                                End If
                            End If
                        End If

                    ' Three supply openings: six offset handlers.
                    Case 3
                        outletoffx1_keydown(sender, e1)
                        If update_crack Then
                            outletoffz1_keydown(sender, e1)
                            If update_crack Then
                                outletoffx2_keydown(sender, e1)
                                If update_crack Then
                                    outletoffz2_keydown(sender, e1)
                                    If update_crack Then
                                        outletoffx3_keydown(sender, e1)
                                        If update_crack Then
                                            outletoffz3_keydown(sender, e1)
                                            If update_crack Then
                                                rtn = True
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        End If

                    ' Four supply openings, which covers all four outletoffx handlers defined in
                    ' this class.
                    Case 4
                        outletoffx1_keydown(sender, e1)
                        If update_crack Then
                            outletoffz1_keydown(sender, e1)
                            If update_crack Then
                                outletoffx2_keydown(sender, e1)
                                If update_crack Then
                                    outletoffz2_keydown(sender, e1)
                                    If update_crack Then
                                        outletoffx3_keydown(sender, e1)
                                        If update_crack Then
                                            outletoffz3_keydown(sender, e1)
                                            If update_crack Then
                                                outletoffx4_keydown(sender, e1)
                                                If update_crack Then
                                                    outletoffz4_keydown(sender, e1)
                                                    If update_crack Then
                                                        rtn = True
                                                    End If
                                                End If
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        End If

                    ' Five supply openings: ten offset handlers after the size checks.
                    Case 5
                        outletoffx1_keydown(sender, e1)
                        If update_crack Then
                            outletoffz1_keydown(sender, e1)
                            If update_crack Then
                                outletoffx2_keydown(sender, e1)
                                If update_crack Then
                                    outletoffz2_keydown(sender, e1)
                                    If update_crack Then
                                        outletoffx3_keydown(sender, e1)
                                        If update_crack Then
                                            outletoffz3_keydown(sender, e1)
                                            If update_crack Then
                                                outletoffx4_keydown(sender, e1)
                                                If update_crack Then
                                                    outletoffz4_keydown(sender, e1)
                                                    If update_crack Then
                                                        outletoffx5_keydown(sender, e1)
                                                        If update_crack Then
                                                            outletoffz5_keydown(sender, e1)
                                                            If update_crack Then
                                                                rtn = True
                                                            End If
                                                        End If
                                                    End If
                                                End If
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        End If

                    ' Six supply openings, the largest count handled; twelve offset handlers run.
                    Case 6
                        outletoffx1_keydown(sender, e1)
                        If update_crack Then
                            outletoffz1_keydown(sender, e1)
                            If update_crack Then
                                outletoffx2_keydown(sender, e1)
                                If update_crack Then
                                    outletoffz2_keydown(sender, e1)
                                    If update_crack Then
                                        outletoffx3_keydown(sender, e1)
                                        If update_crack Then
                                            outletoffz3_keydown(sender, e1)
                                            If update_crack Then
                                                outletoffx4_keydown(sender, e1)
                                                If update_crack Then
                                                    outletoffz4_keydown(sender, e1)
                                                    If update_crack Then
                                                        outletoffx5_keydown(sender, e1)
                                                        If update_crack Then
                                                            outletoffz5_keydown(sender, e1)
                                                            If update_crack Then
                                                                outletoffx6_keydown(sender, e1)
                                                                If update_crack Then
                                                                    outletoffz6_keydown(sender, e1)
                                                                    If update_crack Then
                                                                        rtn = True
                                                                    End If
                                                                End If
                                                            End If
                                                        End If
                                                    End If
                                                End If
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        End If
                End Select
            End If
        End If
        ' True only when the last Z handler of the matching case succeeded.
        Return rtn
    End Function

    ''' <summary>
    ''' Closes the dialog without touching CracInletSpeciModule. Values committed by earlier Enter
    ''' presses or by the update methods remain stored.
    ''' </summary>
    Private Sub cancelBttn_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cancelBttn.Click
        ' On a form shown with ShowDialog, setting DialogResult hides the form and returns Cancel
        ' to the caller.
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
    End Sub
    ''' <summary>
    ''' Validates the inlet length box. The text must be a number above zero, and after conversion
    ''' to inches with the unit chosen in inletLenunit it must not exceed max_inlet_len plus a
    ''' 0.000001 tolerance.
    ''' </summary>
    Private Sub inletLen_keydown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)

        ' Any other key does nothing, including leaving update_crack unchanged.
        If e.KeyValue = Windows.Forms.Keys.Enter Then
            ' Saved before validation so a rejected entry can restore the last accepted value and
            ' its unit.
            Dim old_len As Double = CracInletSpeciModule.inlet_len
            Dim old_unit As Integer = CracInletSpeciModule.inlet_lunit

            ' OrElse short-circuits, so CDbl runs only on text that IsNumeric accepts, and
            ' non-numeric text never reaches a conversion that could throw. Zero is rejected along
            ' with negative numbers.
            If Not IsNumeric(inletLen.Text) OrElse CDbl(inletLen.Text) <= 0 Then
                MsgBox("Invalid Input")
                ' Puts back the stored Double through implicit conversion to String, together with
                ' its unit index, so the box and its unit stay consistent.
                inletLen.Text = old_len
                inletLenunit.SelectedIndex = old_unit
                ' Tells updateInletCrack that this field failed, which stops its chain.
                update_crack = False
            Else
                ' Implicit String-to-Double conversion of text already known to be numeric; at
                ' this point the value is still in the user's unit.
                Dim sizeInInches As Double = inletLen.Text
                ' Converts using the unit at the combo box's selected index. The value stored
                ' below stays in that unit, and it is converted to inches again wherever inches
                ' are needed.
                sizeInInches = returntoInch(sizeInInches, inletLenunit.SelectedIndex)
                ' The small tolerance absorbs rounding from the unit conversion. For example, with
                ' max_inlet_len at 24, a converted 24.0000005 passes while 24.00001 is rejected.
                If sizeInInches > (max_inlet_len + 0.000001) Then
                    ' The size limit is reported with the same message as an overlap.
                    MsgBox("Return intersects with other returns or is going out of CRAC.", MsgBoxStyle.Information, "CoolSim")
                    inletLen.Text = old_len
                    inletLenunit.SelectedIndex = old_unit
                    update_crack = False
                Else
                    ' Stores the number as typed together with its unit index, not the inch value
                    ' computed above.
                    CracInletSpeciModule.inlet_len = inletLen.Text
                    CracInletSpeciModule.inlet_lunit = inletLenunit.SelectedIndex
                    ' Success lets updateInletCrack move on to the width.
                    update_crack = True
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same rules as inletLen_keydown applied to the inlet width, with max_inlet_wid as the upper
    ''' bound.
    ''' </summary>
    Private Sub inletwid_keydown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)

        If e.KeyValue = Windows.Forms.Keys.Enter Then
            Dim old_wid As Double = CracInletSpeciModule.inlet_wid
            Dim old_unit As Integer = CracInletSpeciModule.inlet_wunit

            ' Blank, non-numeric, zero and negative widths are all rejected here before any
            ' conversion.
            If Not IsNumeric(inletWid.Text) OrElse CDbl(inletWid.Text) <= 0 Then
                MsgBox("Invalid Input")
                inletWid.Text = old_wid
                inletwidUnit.SelectedIndex = old_unit
                update_crack = False
            Else
                Dim sizeInInches As Double = inletWid.Text
                sizeInInches = returntoInch(sizeInInches, inletwidUnit.SelectedIndex)
                ' Example: with max_inlet_wid at 12, 12 inches passes, and so does a converted
                ' value within 0.000001 above it.
                If sizeInInches > (max_inlet_wid + 0.000001) Then
                    MsgBox("Return intersects with other returns or is going out of CRAC.", MsgBoxStyle.Information, "CoolSim")
                    inletWid.Text = old_wid
                    inletwidUnit.SelectedIndex = old_unit
                    update_crack = False
                Else
                    ' The width is stored in the chosen unit with its index, as the length is.
                    CracInletSpeciModule.inlet_wid = inletWid.Text
                    CracInletSpeciModule.inlet_wunit = inletwidUnit.SelectedIndex
                    update_crack = True
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same checks as inletLen_keydown for the outlet length against max_outlet_len. An oversize
    ''' value gets the supply wording.
    ''' </summary>
    Private Sub outletLen_keydown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)

        If e.KeyValue = Windows.Forms.Keys.Enter Then
            Dim old_len As Double = CracInletSpeciModule.outlet_len
            Dim old_unit As Integer = CracInletSpeciModule.outlet_lunit

            ' Zero or negative length is rejected, because an opening needs a positive size.
            If Not IsNumeric(outletLen.Text) OrElse CDbl(outletLen.Text) <= 0 Then
                MsgBox("Invalid Input")
                outletLen.Text = old_len
                outletLenUnit.SelectedIndex = old_unit
                update_crack = False
            Else
                Dim sizeInInches As Double = outletLen.Text
                sizeInInches = returntoInch(sizeInInches, outletLenUnit.SelectedIndex)
                ' Compared in inches, whichever unit the user picked.
                If sizeInInches > (max_outlet_len + 0.000001) Then
                    MsgBox("Supply intersects with other supplies or is going out of CRAC.", MsgBoxStyle.Information, "CoolSim")
                    outletLen.Text = old_len
                    outletLenUnit.SelectedIndex = old_unit
                    update_crack = False
                Else
                    ' outletoffx1 through outletoffx4 read this stored length, in its unit, as the
                    ' rectangle width.
                    CracInletSpeciModule.outlet_len = outletLen.Text
                    CracInletSpeciModule.outlet_lunit = outletLenUnit.SelectedIndex
                    update_crack = True
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same checks as inletLen_keydown for the outlet width against max_outlet_wid.
    ''' </summary>
    Private Sub outletwid_keydown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)

        If e.KeyValue = Windows.Forms.Keys.Enter Then
            Dim old_wid As Double = CracInletSpeciModule.outlet_wid
            Dim old_unit As Integer = CracInletSpeciModule.outlet_wunit

            ' Zero or negative width is rejected here, before any conversion.
            If Not IsNumeric(outletWid.Text) OrElse CDbl(outletWid.Text) <= 0 Then
                MsgBox("Invalid Input")
                outletWid.Text = old_wid
                outletWidUnit.SelectedIndex = old_unit
                update_crack = False
            Else
                Dim sizeInInches As Double = outletWid.Text
                sizeInInches = returntoInch(sizeInInches, outletWidUnit.SelectedIndex)
                ' The same 0.000001 tolerance as the other size checks absorbs conversion
                ' rounding.
                If sizeInInches > (max_outlet_wid + 0.000001) Then
                    MsgBox("Supply intersects with other supplies or is going out of CRAC.", MsgBoxStyle.Information, "CoolSim")
                    outletWid.Text = old_wid
                    outletWidUnit.SelectedIndex = old_unit
                    update_crack = False
                Else
                    ' The outletoffx handlers read this stored width, in its unit, as the
                    ' rectangle height.
                    CracInletSpeciModule.outlet_wid = outletWid.Text
                    CracInletSpeciModule.outlet_wunit = outletWidUnit.SelectedIndex
                    update_crack = True
                End If
            End If
        End If
    End Sub


    ''' <summary>
    ''' Validates the X offset of supply opening 1. It places the opening's rectangle at the new X
    ''' and rejects it when intersect_outlet reports a clash for slot 0. Unlike length and width,
    ''' zero is accepted; only negative or non-numeric text fails the first check.
    ''' </summary>
    Private Sub outletoffx1_keydown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)

        ' Other keys fall through to the empty Else and change neither the box nor update_crack.
        If e.KeyValue = Windows.Forms.Keys.Enter Then

            ' Slot 0 of the zero-based offset and unit arrays belongs to opening 1.
            Dim old_xoff As Double = CracInletSpeciModule.outlet_offx(0)
            Dim old_unit As Integer = CracInletSpeciModule.outlet_offxu(0)

            ' An offset of 0 passes this check and goes on to the geometric test.
            If Not IsNumeric(outletOffX1.Text) OrElse CDbl(outletOffX1.Text) < 0 Then
                MsgBox("Invalid Input")
                outletOffX1.Text = old_xoff
                outletOffX1unit.SelectedIndex = old_unit
                update_crack = False
            Else

                ' The path holds one rectangle in inches. Its left edge is the new X, its top is
                ' the stored Z offset, its width is the outlet length and its height is the outlet
                ' width, so length runs along X and width along Z.
                Dim path As New Drawing2D.GraphicsPath
                path.Reset()
                ' Each part goes through returntoInch with its own unit index and then CSng,
                ' because RectangleF takes Single. Example: outlet_len 10 in, outlet_wid 4 in,
                ' stored Z 2 in and typed X 3 in give RectangleF(3, 2, 10, 4), covering X 3 to 13
                ' and Z 2 to 6.
                path.AddRectangle(New RectangleF(CSng(returntoInch(CDbl(outletOffX1.Text), outletOffX1unit.SelectedIndex)), CSng(returntoInch(CracInletSpeciModule.outlet_offz(0), CracInletSpeciModule.outlet_offzu(0))), CSng(returntoInch(CracInletSpeciModule.outlet_len, CracInletSpeciModule.outlet_lunit)), CSng(returntoInch(CracInletSpeciModule.outlet_wid, CracInletSpeciModule.outlet_wunit))))

                ' Once the Region is built from the path, only the region is used for the check,
                ' so the path is released here.
                Dim reg1 As New Region(path)
                path.Dispose()
                ' The slot index is passed along with the region, and a True result means the new
                ' position is rejected.
                If intersect_outlet(reg1, 0) = False Then
                    ' The typed X and its unit reach slot 0 only on success; the stored Z offset
                    ' is left as it was.
                    CracInletSpeciModule.outlet_offx(0) = outletOffX1.Text
                    CracInletSpeciModule.outlet_offxu(0) = outletOffX1unit.SelectedIndex
                    update_crack = True
                Else
                    ' On rejection the previous X and its unit are restored, and update_crack
                    ' False stops the caller's chain.
                    MsgBox("Supply intersects with other supplies or is going out of CRAC.", MsgBoxStyle.Information, "CoolSim")
                    outletOffX1.Text = old_xoff
                    outletOffX1unit.SelectedIndex = old_unit
                    update_crack = False
                End If
                ' Reached on both the accept and reject paths, so the region is released either
                ' way.
                reg1.Dispose()

            End If
        Else

        End If
    End Sub

    ''' <summary>
    ''' Same check as outletoffx1_keydown for opening 2, using slot 1 of the offset arrays,
    ''' outlet_offz(1) for the rectangle's top, and index 1 for intersect_outlet.
    ''' </summary>
    Private Sub outletoffx2_keydown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)

        If e.KeyValue = Windows.Forms.Keys.Enter Then

            ' Slot 1 holds opening 2's X offset and unit; they are kept for restoring on
            ' rejection.
            Dim old_xoff As Double = CracInletSpeciModule.outlet_offx(1)
            Dim old_unit As Integer = CracInletSpeciModule.outlet_offxu(1)

            If Not IsNumeric(outletOffX2.Text) OrElse CDbl(outletOffX2.Text) < 0 Then
                MsgBox("Invalid Input")
                outletOffX2.Text = old_xoff
                outletOffX2unit.SelectedIndex = old_unit
                update_crack = False
            Else

                Dim path As New Drawing2D.GraphicsPath
                path.Reset()
                ' Example: with length 10 in, width 4 in and stored Z 20 in, a typed X of 5 in
                ' tests the area X 5 to 15, Z 20 to 24.
                path.AddRectangle(New RectangleF(CSng(returntoInch(CDbl(outletOffX2.Text), outletOffX2unit.SelectedIndex)), CSng(returntoInch(CracInletSpeciModule.outlet_offz(1), CracInletSpeciModule.outlet_offzu(1))), CSng(returntoInch(CracInletSpeciModule.outlet_len, CracInletSpeciModule.outlet_lunit)), CSng(returntoInch(CracInletSpeciModule.outlet_wid, CracInletSpeciModule.outlet_wunit))))

                Dim reg1 As New Region(path)
                path.Dispose()
                ' Index 1 identifies this opening to intersect_outlet.
                If intersect_outlet(reg1, 1) = False Then
                    CracInletSpeciModule.outlet_offx(1) = outletOffX2.Text
                    CracInletSpeciModule.outlet_offxu(1) = outletOffX2unit.SelectedIndex
                    update_crack = True
                Else
                    MsgBox("Supply intersects with other supplies or is going out of CRAC.", MsgBoxStyle.Information, "CoolSim")
                    outletOffX2.Text = old_xoff
                    outletOffX2unit.SelectedIndex = old_unit
                    update_crack = False
                End If
                ' Released whether the position was accepted or rejected.
                reg1.Dispose()

            End If
        Else

        End If
    End Sub

    ''' <summary>
    ''' Same check as outletoffx1_keydown for opening 3, using slot 2 of the arrays and index 2 for
    ''' intersect_outlet.
    ''' </summary>
    Private Sub outletoffx3_keydown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)

        If e.KeyValue = Windows.Forms.Keys.Enter Then

            ' Slot 2 holds opening 3's X offset and unit.
            Dim old_xoff As Double = CracInletSpeciModule.outlet_offx(2)
            Dim old_unit As Integer = CracInletSpeciModule.outlet_offxu(2)

            If Not IsNumeric(outletOffX3.Text) OrElse CDbl(outletOffX3.Text) < 0 Then
                MsgBox("Invalid Input")
                outletOffX3.Text = old_xoff
                outletOffX3unit.SelectedIndex = old_unit
                update_crack = False
            Else

                Dim path As New Drawing2D.GraphicsPath
                path.Reset()
                ' The rectangle pairs the typed X with opening 3's stored Z and the shared outlet
                ' length and width.
                path.AddRectangle(New RectangleF(CSng(returntoInch(CDbl(outletOffX3.Text), outletOffX3unit.SelectedIndex)), CSng(returntoInch(CracInletSpeciModule.outlet_offz(2), CracInletSpeciModule.outlet_offzu(2))), CSng(returntoInch(CracInletSpeciModule.outlet_len, CracInletSpeciModule.outlet_lunit)), CSng(returntoInch(CracInletSpeciModule.outlet_wid, CracInletSpeciModule.outlet_wunit))))

                Dim reg1 As New Region(path)
                path.Dispose()
                ' A True result from intersect_outlet restores the old X and fails the field.
                If intersect_outlet(reg1, 2) = False Then
                    CracInletSpeciModule.outlet_offx(2) = outletOffX3.Text
                    CracInletSpeciModule.outlet_offxu(2) = outletOffX3unit.SelectedIndex
                    update_crack = True
                Else
                    MsgBox("Supply intersects with other supplies or is going out of CRAC.", MsgBoxStyle.Information, "CoolSim")
                    outletOffX3.Text = old_xoff
                    outletOffX3unit.SelectedIndex = old_unit
                    update_crack = False
                End If
                reg1.Dispose()

            End If
        Else

        End If
    End Sub

    ''' <summary>
    ''' Same check as outletoffx1_keydown for opening 4, using slot 3 of the arrays and index 3 for
    ''' intersect_outlet.
    ''' </summary>
    Private Sub outletoffx4_keydown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)

        If e.KeyValue = Windows.Forms.Keys.Enter Then

            ' Slot 3 holds opening 4's X offset and unit.
            Dim old_xoff As Double = CracInletSpeciModule.outlet_offx(3)
            Dim old_unit As Integer = CracInletSpeciModule.outlet_offxu(3)

            ' Negative or non-numeric text fails here; zero goes on to the geometric test.
            If Not IsNumeric(outletOffX4.Text) OrElse CDbl(outletOffX4.Text) < 0 Then
                MsgBox("Invalid Input")
                outletOffX4.Text = old_xoff
                outletOffX4unit.SelectedIndex = old_unit
                update_crack = False
            Else

                Dim path As New Drawing2D.GraphicsPath
                path.Reset()
                path.AddRectangle(New RectangleF(CSng(returntoInch(CDbl(outletOffX4.Text), outletOffX4unit.SelectedIndex)), CSng(returntoInch(CracInletSpeciModule.outlet_offz(3), CracInletSpeciModule.outlet_offzu(3))), CSng(returntoInch(CracInletSpeciModule.outlet_len, CracInletSpeciModule.outlet_lunit)), CSng(returntoInch(CracInletSpeciModule.outlet_wid, CracInletSpeciModule.outlet_wunit))))

                Dim reg1 As New Region(path)
                path.Dispose()
                ' Index 3 identifies this opening to intersect_outlet; on success slot 3 takes the
                ' typed X and its unit.
                If intersect_outlet(reg1, 3) = False Then
                    CracInletSpeciModule.outlet_offx(3) = outletOffX4.Text
                    CracInletSpeciModule.outlet_offxu(3) = outletOffX4unit.SelectedIndex
                    update_crack = True
                Else
                    MsgBox("Supply intersects with other supplies or is going out of CRAC.", MsgBoxStyle.Information, "CoolSim")
                    outletOffX4.Text = old_xoff
                    outletOffX4unit.SelectedIndex = old_unit
                    update_crack = False
                End If
                reg1.Dispose()

            End If
        Else

        End If
    End Sub
End Class
