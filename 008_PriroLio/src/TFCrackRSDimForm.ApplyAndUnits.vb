' Keeps numeric text boxes and their unit lists in step with the backing arrays and fields, and
' commits all inlet and outlet dimension inputs when the apply button is pressed. Each unit
' handler takes the same three steps. It passes the stored number and its stored unit index to
' returntofeetindex, then passes that result and the newly selected index to returnUsingUnit.
' Last, it parses the resulting text back into storage and records the new index. Apply calls
' updateInletCrack and then updateOutletCrack; each fires the form's own Enter-key handlers field
' by field and reads the shared update_crack flag after every call. The dialog result becomes OK
' only when both passes succeed.
Option Strict Off
Option Explicit On


Partial Public Class TFCrackRSDimForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs when the unit list beside the second inlet X offset changes. Box 2 is backed by slot 1
    ''' of inlet_offx and inlet_offxu, and in every handler of this file box N pairs with slot N-1.
    ''' </summary>
    Private Sub inletOffX2unit_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles inletOffX2unit.SelectedIndexChanged

        ' The conversion reads the old unit index still held in inlet_offxu(1). If that index were
        ' overwritten before this line, both conversions would use the new unit and the number
        ' would not change when the user switches units.
        inletOffX2.Text = returnUsingUnit(returntofeetindex(inlet_offx(1), inlet_offxu(1)), inletOffX2unit.SelectedIndex)
        ' Parsing the text just written back into the array keeps the stored number identical to
        ' what the box shows, so the next unit change starts from the displayed value. CDbl raises
        ' InvalidCastException if that text is not numeric.
        inlet_offx(1) = CDbl(inletOffX2.Text)
        ' Recording the new index last makes it the "from" unit for the next change, so the order
        ' convert, store, record must be kept.
        inlet_offxu(1) = inletOffX2unit.SelectedIndex

    End Sub

    ''' <summary>
    ''' The same conversion for the second inlet Z offset, slot 1 of inlet_offz and inlet_offzu. The
    ''' old index is again read before the last line overwrites it.
    ''' </summary>
    Private Sub inletOffZ2unit_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles inletOffZ2unit.SelectedIndexChanged
        inletOffZ2.Text = returnUsingUnit(returntofeetindex(inlet_offz(1), inlet_offzu(1)), inletOffZ2unit.SelectedIndex)
        inlet_offz(1) = CDbl(inletOffZ2.Text)
        inlet_offzu(1) = inletOffZ2unit.SelectedIndex
    End Sub

    ''' <summary>
    ''' Third inlet X offset, slot 2. Switching this list from index a to index b converts
    ''' inlet_offx(2) out of a into b, writes it to inletOffX3 and leaves inlet_offxu(2) equal to b.
    ''' </summary>
    Private Sub inletOffX3unit_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles inletOffX3unit.SelectedIndexChanged
        inletOffX3.Text = returnUsingUnit(returntofeetindex(inlet_offx(2), inlet_offxu(2)), inletOffX3unit.SelectedIndex)
        inlet_offx(2) = CDbl(inletOffX3.Text)
        inlet_offxu(2) = inletOffX3unit.SelectedIndex
    End Sub

    ''' <summary>
    ''' Third inlet Z offset, slot 2 of inlet_offz and inlet_offzu, using the same
    ''' read-old-index-first order.
    ''' </summary>
    Private Sub inletOffZ3unit_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles inletOffZ3unit.SelectedIndexChanged
        inletOffZ3.Text = returnUsingUnit(returntofeetindex(inlet_offz(2), inlet_offzu(2)), inletOffZ3unit.SelectedIndex)
        inlet_offz(2) = CDbl(inletOffZ3.Text)
        inlet_offzu(2) = inletOffZ3unit.SelectedIndex
    End Sub

    ''' <summary>
    ''' Fourth inlet X offset, slot 3. Both arrays must have at least four elements for this handler
    ''' to run without an index error.
    ''' </summary>
    Private Sub inletOffX4unit_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles inletOffX4unit.SelectedIndexChanged
        inletOffX4.Text = returnUsingUnit(returntofeetindex(inlet_offx(3), inlet_offxu(3)), inletOffX4unit.SelectedIndex)
        inlet_offx(3) = CDbl(inletOffX4.Text)
        inlet_offxu(3) = inletOffX4unit.SelectedIndex
    End Sub

    ''' <summary>
    ''' Fourth inlet Z offset, slot 3 of inlet_offz and inlet_offzu.
    ''' </summary>
    Private Sub inletOffZ4unit_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles inletOffZ4unit.SelectedIndexChanged
        inletOffZ4.Text = returnUsingUnit(returntofeetindex(inlet_offz(3), inlet_offzu(3)), inletOffZ4unit.SelectedIndex)
        inlet_offz(3) = CDbl(inletOffZ4.Text)
        inlet_offzu(3) = inletOffZ4unit.SelectedIndex
    End Sub

    ''' <summary>
    ''' Fifth inlet X offset, slot 4 of inlet_offx and inlet_offxu.
    ''' </summary>
    Private Sub inletOffX5unit_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles inletOffX5unit.SelectedIndexChanged
        inletOffX5.Text = returnUsingUnit(returntofeetindex(inlet_offx(4), inlet_offxu(4)), inletOffX5unit.SelectedIndex)
        inlet_offx(4) = CDbl(inletOffX5.Text)
        inlet_offxu(4) = inletOffX5unit.SelectedIndex
    End Sub

    ''' <summary>
    ''' Fifth inlet Z offset, slot 4 of inlet_offz and inlet_offzu.
    ''' </summary>
    Private Sub inletOffZ5unit_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles inletOffZ5unit.SelectedIndexChanged
        inletOffZ5.Text = returnUsingUnit(returntofeetindex(inlet_offz(4), inlet_offzu(4)), inletOffZ5unit.SelectedIndex)
        inlet_offz(4) = CDbl(inletOffZ5.Text)
        inlet_offzu(4) = inletOffZ5unit.SelectedIndex
    End Sub

    ''' <summary>
    ''' Sixth inlet X offset, slot 5. This is the highest slot these handlers touch, so inlet_offx
    ''' and inlet_offxu need indices 0 to 5.
    ''' </summary>
    Private Sub inletOffX6unit_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles inletOffX6unit.SelectedIndexChanged
        inletOffX6.Text = returnUsingUnit(returntofeetindex(inlet_offx(5), inlet_offxu(5)), inletOffX6unit.SelectedIndex)
        inlet_offx(5) = CDbl(inletOffX6.Text)
        inlet_offxu(5) = inletOffX6unit.SelectedIndex
    End Sub

    ''' <summary>
    ''' Sixth inlet Z offset, slot 5. Like the other offset handlers, it leaves the box unrounded,
    ''' unlike the outlet length and width handlers.
    ''' </summary>
    Private Sub inletOffZ6unit_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles inletOffZ6unit.SelectedIndexChanged
        inletOffZ6.Text = returnUsingUnit(returntofeetindex(inlet_offz(5), inlet_offzu(5)), inletOffZ6unit.SelectedIndex)
        inlet_offz(5) = CDbl(inletOffZ6.Text)
        inlet_offzu(5) = inletOffZ6unit.SelectedIndex
    End Sub

    ''' <summary>
    ''' Commits the inlet values first and the outlet values second. Because the calls are nested,
    ''' the outlet pass never runs when the inlet pass returns False.
    ''' </summary>
    Private Sub aaplyBttn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles aaplyBttn.Click
        If updateInletCrack() Then
            If updateOutletCrack() Then
                ' Setting DialogResult on a form shown with ShowDialog closes it and hands OK to
                ' the caller. On any failure the form stays open and DialogResult is left
                ' untouched.
                Me.DialogResult = Windows.Forms.DialogResult.OK
            End If
        End If
    End Sub
    ''' <summary>
    ''' Fires the Enter-key handlers for outlet length, width and the first outlet_num X/Z offset
    ''' pairs, stopping at the first call after which update_crack is not True. Returns True only
    ''' when every call in the chain passes.
    ''' </summary>
    Public Function updateOutletCrack() As Boolean
        ' Read once at the start, so the number of pairs processed is fixed for this pass.
        Dim outletCount = outlet_num
        ' A new empty object is passed as the sender to every handler call below.
        Dim sd = New Object
        ' One KeyEventArgs carrying Keys.Enter is shared by all calls, so each handler is invoked
        ' as if Enter had been pressed in its box.
        Dim enterKey = New KeyEventArgs(Keys.Enter)
        outletLen_keydown(sd, enterKey)
        ' update_crack is shared form state that is only read here. The chain depends on each
        ' handler setting it to reflect its own outcome, because a True left over from an earlier
        ' call would let the chain go on.
        If update_crack = True Then
            outletwid_keydown(sd, enterKey)
            If update_crack = True Then
                ' Each Case k runs pairs 1 through k in order, X before Z. With outlet_num = 3 and
                ' every handler passing, eight calls run: length, width, x1, z1, x2, z2, x3, z3.
                Select Case outletCount
                    Case 1
                        outletoffx1_keydown(sd, enterKey)
                        If update_crack = True Then
                            outletoffz1_keydown(sd, enterKey)
                            If update_crack = True Then
                                ' Leaving any nested If without reaching a Return ends the
                                ' function with False, the Boolean default, so every failure path
                                ' reports False without an explicit statement.
                                Return True
                            End If
                        End If
                    ' Two pairs mean up to six calls. A failure at x1 skips z1, x2 and z2
                    ' entirely.
                    Case 2
                        outletoffx1_keydown(sd, enterKey)
                        If update_crack = True Then
                            outletoffz1_keydown(sd, enterKey)
                            If update_crack = True Then
                                outletoffx2_keydown(sd, enterKey)
                                If update_crack = True Then
                                    outletoffz2_keydown(sd, enterKey)
                                    If update_crack = True Then
                                        Return True
                                    End If
                                End If
                            End If
                        End If

                    ' Pair 3 is reached only after pairs 1 and 2 pass, so a rejection at x2 means
                    ' x3 and z3 are never called.
                    Case 3
                        outletoffx1_keydown(sd, enterKey)
                        If update_crack = True Then
                            outletoffz1_keydown(sd, enterKey)
                            If update_crack = True Then
                                outletoffx2_keydown(sd, enterKey)
                                If update_crack = True Then
                                    outletoffz2_keydown(sd, enterKey)
                                    If update_crack = True Then
                                        outletoffx3_keydown(sd, enterKey)
                                        If update_crack = True Then
                                            outletoffz3_keydown(sd, enterKey)
                                            If update_crack = True Then
                                                Return True
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    ' Four pairs mean up to ten calls. Each later call is reached only through
                    ' every earlier passing check.
                    Case 4
                        outletoffx1_keydown(sd, enterKey)
                        If update_crack = True Then
                            outletoffz1_keydown(sd, enterKey)
                            If update_crack = True Then
                                outletoffx2_keydown(sd, enterKey)
                                If update_crack = True Then
                                    outletoffz2_keydown(sd, enterKey)
                                    If update_crack = True Then
                                        outletoffx3_keydown(sd, enterKey)
                                        If update_crack = True Then
                                            outletoffz3_keydown(sd, enterKey)
                                            If update_crack = True Then
                                                outletoffx4_keydown(sd, enterKey)
                                                If update_crack = True Then
                                                    outletoffz4_keydown(sd, enterKey)
                                                    If update_crack = True Then
                                                        Return True
                                                    End If
                                                End If
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    ' Five pairs mean up to twelve calls, ending with z5.
                    Case 5
                        outletoffx1_keydown(sd, enterKey)
                        If update_crack = True Then
                            outletoffz1_keydown(sd, enterKey)
                            If update_crack = True Then
                                outletoffx2_keydown(sd, enterKey)
                                If update_crack = True Then
                                    outletoffz2_keydown(sd, enterKey)
                                    If update_crack = True Then
                                        outletoffx3_keydown(sd, enterKey)
                                        If update_crack = True Then
                                            outletoffz3_keydown(sd, enterKey)
                                            If update_crack = True Then
                                                outletoffx4_keydown(sd, enterKey)
                                                If update_crack = True Then
                                                    outletoffz4_keydown(sd, enterKey)
                                                    If update_crack = True Then
                                                        outletoffx5_keydown(sd, enterKey)
                                                        If update_crack = True Then
                                                            outletoffz5_keydown(sd, enterKey)
                                                            If update_crack = True Then
                                                                Return True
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
                    ' Six is the highest count handled. An outlet_num of 0, 7 or any other value
                    ' matches no Case, so no offset handler runs and the function returns False
                    ' even when length and width passed.
                    Case 6
                        outletoffx1_keydown(sd, enterKey)
                        If update_crack = True Then
                            outletoffz1_keydown(sd, enterKey)
                            If update_crack = True Then
                                outletoffx2_keydown(sd, enterKey)
                                If update_crack = True Then
                                    outletoffz2_keydown(sd, enterKey)
                                    If update_crack = True Then
                                        outletoffx3_keydown(sd, enterKey)
                                        If update_crack = True Then
                                            outletoffz3_keydown(sd, enterKey)
                                            If update_crack = True Then
                                                outletoffx4_keydown(sd, enterKey)
                                                If update_crack = True Then
                                                    outletoffz4_keydown(sd, enterKey)
                                                    If update_crack = True Then
                                                        outletoffx5_keydown(sd, enterKey)
                                                        If update_crack = True Then
                                                            outletoffz5_keydown(sd, enterKey)
                                                            If update_crack = True Then
                                                                outletoffx6_keydown(sd, enterKey)
                                                                If update_crack = True Then
                                                                    outletoffz6_keydown(sd, enterKey)
                                                                    If update_crack = True Then
                                                                        Return True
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
    End Function


    ''' <summary>
    ''' Inlet counterpart of updateOutletCrack, with the same order and stopping rule, driven by
    ''' inlet_num and the inlet handlers. It returns False when inlet_num is outside 1 to 6 or when
    ''' update_crack is not True after any call.
    ''' </summary>
    Public Function updateInletCrack() As Boolean
        Dim inlnet = inlet_num
        Dim sd = New Object
        Dim enterKey = New KeyEventArgs(Keys.Enter)
        ' Length and width are committed before any offset. A rejected length means width and
        ' every offset handler are skipped.
        inletLen_keydown(sd, enterKey)
        If update_crack = True Then
            inletwid_keydown(sd, enterKey)
            If update_crack = True Then
                ' inlet_num selects how many pairs run. For example, inlet_num = 1 gives four
                ' calls: length, width, x1, z1.
                Select Case inlnet
                    Case 1
                        inletoffx1_keydown(sd, enterKey)
                        If update_crack = True Then
                            inletoffz1_keydown(sd, enterKey)
                            If update_crack = True Then
                                Return True
                            End If
                        End If
                    ' Two pairs add x2 and z2 after pair 1. Both are skipped if x1 or z1 fails.
                    Case 2
                        inletoffx1_keydown(sd, enterKey)
                        If update_crack = True Then
                            inletoffz1_keydown(sd, enterKey)
                            If update_crack = True Then
                                inletoffx2_keydown(sd, enterKey)
                                If update_crack = True Then
                                    inletoffz2_keydown(sd, enterKey)
                                    If update_crack = True Then
                                        Return True
                                    End If
                                End If
                            End If
                        End If

                    ' Three pairs mean up to eight calls in the fixed X-then-Z order.
                    Case 3
                        inletoffx1_keydown(sd, enterKey)
                        If update_crack = True Then
                            inletoffz1_keydown(sd, enterKey)
                            If update_crack = True Then
                                inletoffx2_keydown(sd, enterKey)
                                If update_crack = True Then
                                    inletoffz2_keydown(sd, enterKey)
                                    If update_crack = True Then
                                        inletoffx3_keydown(sd, enterKey)
                                        If update_crack = True Then
                                            inletoffz3_keydown(sd, enterKey)
                                            If update_crack = True Then
                                                Return True
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    ' Four pairs mean up to ten calls. The nesting depth grows by two per pair.
                    Case 4
                        inletoffx1_keydown(sd, enterKey)
                        If update_crack = True Then
                            inletoffz1_keydown(sd, enterKey)
                            If update_crack = True Then
                                inletoffx2_keydown(sd, enterKey)
                                If update_crack = True Then
                                    inletoffz2_keydown(sd, enterKey)
                                    If update_crack = True Then
                                        inletoffx3_keydown(sd, enterKey)
                                        If update_crack = True Then
                                            inletoffz3_keydown(sd, enterKey)
                                            If update_crack = True Then
                                                inletoffx4_keydown(sd, enterKey)
                                                If update_crack = True Then
                                                    inletoffz4_keydown(sd, enterKey)
                                                    If update_crack = True Then
                                                        Return True
                                                    End If
                                                End If
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    ' Five pairs mean up to twelve calls, ending with z5.
                    Case 5
                        inletoffx1_keydown(sd, enterKey)
                        If update_crack = True Then
                            inletoffz1_keydown(sd, enterKey)
                            If update_crack = True Then
                                inletoffx2_keydown(sd, enterKey)
                                If update_crack = True Then
                                    inletoffz2_keydown(sd, enterKey)
                                    If update_crack = True Then
                                        inletoffx3_keydown(sd, enterKey)
                                        If update_crack = True Then
                                            inletoffz3_keydown(sd, enterKey)
                                            If update_crack = True Then
                                                inletoffx4_keydown(sd, enterKey)
                                                If update_crack = True Then
                                                    inletoffz4_keydown(sd, enterKey)
                                                    If update_crack = True Then
                                                        inletoffx5_keydown(sd, enterKey)
                                                        If update_crack = True Then
                                                            inletoffz5_keydown(sd, enterKey)
                                                            If update_crack = True Then
                                                                Return True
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
                    ' Six pairs, the full chain, mean up to fourteen calls. Any other inlet_num
                    ' falls through the Select and returns False.
                    Case 6
                        inletoffx1_keydown(sd, enterKey)
                        If update_crack = True Then
                            inletoffz1_keydown(sd, enterKey)
                            If update_crack = True Then
                                inletoffx2_keydown(sd, enterKey)
                                If update_crack = True Then
                                    inletoffz2_keydown(sd, enterKey)
                                    If update_crack = True Then
                                        inletoffx3_keydown(sd, enterKey)
                                        If update_crack = True Then
                                            inletoffz3_keydown(sd, enterKey)
                                            If update_crack = True Then
                                                inletoffx4_keydown(sd, enterKey)
                                                If update_crack = True Then
                                                    inletoffz4_keydown(sd, enterKey)
                                                    If update_crack = True Then
                                                        inletoffx5_keydown(sd, enterKey)
                                                        If update_crack = True Then
                                                            inletoffz5_keydown(sd, enterKey)
                                                            If update_crack = True Then
                                                                inletoffx6_keydown(sd, enterKey)
                                                                If update_crack = True Then
                                                                    inletoffz6_keydown(sd, enterKey)
                                                                    If update_crack = True Then
                                                                        Return True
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
    End Function

    ''' <summary>
    ''' Converts outlet_len out of its stored index outlet_lunit into the newly chosen index, stores
    ''' the parsed result, records the index, and then rounds only the displayed text.
    ''' </summary>
    Private Sub outletLenunit_SelectedIndexChanged(sender As Object, e As EventArgs) Handles outletLenUnit.SelectedIndexChanged
        ' outlet_lunit still holds the previous unit at this point. It must not be updated before
        ' this conversion.
        outletLen.Text = returnUsingUnit(returntofeetindex(outlet_len, outlet_lunit), outletLenUnit.SelectedIndex)
        outlet_len = CDbl(outletLen.Text)
        outlet_lunit = outletLenUnit.SelectedIndex

        ' Only the box is rounded; outlet_len keeps full precision. For example, 12.345 shows as
        ' 12.3 while outlet_len stays 12.345. Math.Round rounds half to even by default, so 2.25
        ' shows as 2.2. Option Strict Off lets the Double be assigned to Text.
        outletLen.Text = Math.Round(outlet_len, 1)
    End Sub

    ''' <summary>
    ''' Width counterpart of the length handler, using outlet_wid and outlet_wunit in the same
    ''' convert, store, record, round order.
    ''' </summary>
    Private Sub outletwidUnit_SelectedIndexChanged(sender As Object, e As EventArgs) Handles outletWidUnit.SelectedIndexChanged
        outletWid.Text = returnUsingUnit(returntofeetindex(outlet_wid, outlet_wunit), outletWidUnit.SelectedIndex)
        outlet_wid = CDbl(outletWid.Text)
        outlet_wunit = outletWidUnit.SelectedIndex

        ' outlet_wid keeps the unrounded value, so repeated unit switches convert from full
        ' precision and rounding in the box never accumulates.
        outletWid.Text = Math.Round(outlet_wid, 1)
    End Sub
    ''' <summary>
    ''' Outlet offset handlers mirror the inlet ones, with box 1 backed by slot 0 of outlet_offx and
    ''' outlet_offxu. Their boxes are not rounded after conversion.
    ''' </summary>
    Private Sub outletoffx1Unit_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles outletOffX1unit.SelectedIndexChanged

        ' The old index outlet_offxu(0) is read here, before the new index is recorded two lines
        ' below.
        outletOffX1.Text = returnUsingUnit(returntofeetindex(outlet_offx(0), outlet_offxu(0)), outletOffX1unit.SelectedIndex)
        outlet_offx(0) = CDbl(outletOffX1.Text)
        outlet_offxu(0) = outletOffX1unit.SelectedIndex
    End Sub
    ''' <summary>
    ''' Second outlet X offset, slot 1, with the same convert, store, record order.
    ''' </summary>
    Private Sub outletOffX2unit_SelectedIndexChanged(sender As Object, e As EventArgs) Handles outletOffX2unit.SelectedIndexChanged
        outletOffX2.Text = returnUsingUnit(returntofeetindex(outlet_offx(1), outlet_offxu(1)), outletOffX2unit.SelectedIndex)
        outlet_offx(1) = CDbl(outletOffX2.Text)
        outlet_offxu(1) = outletOffX2unit.SelectedIndex
    End Sub
    ''' <summary>
    ''' Third outlet X offset, slot 2 of outlet_offx and outlet_offxu.
    ''' </summary>
    Private Sub outletOffX3unit_SelectedIndexChanged(sender As Object, e As EventArgs) Handles outletOffX3unit.SelectedIndexChanged
        outletOffX3.Text = returnUsingUnit(returntofeetindex(outlet_offx(2), outlet_offxu(2)), outletOffX3unit.SelectedIndex)
        outlet_offx(2) = CDbl(outletOffX3.Text)
        outlet_offxu(2) = outletOffX3unit.SelectedIndex
    End Sub

    ''' <summary>
    ''' Fourth outlet X offset, slot 3 of outlet_offx and outlet_offxu.
    ''' </summary>
    Private Sub outletOffX4unit_SelectedIndexChanged(sender As Object, e As EventArgs) Handles outletOffX4unit.SelectedIndexChanged
        outletOffX4.Text = returnUsingUnit(returntofeetindex(outlet_offx(3), outlet_offxu(3)), outletOffX4unit.SelectedIndex)
        outlet_offx(3) = CDbl(outletOffX4.Text)
        outlet_offxu(3) = outletOffX4unit.SelectedIndex
    End Sub

    ''' <summary>
    ''' Fifth outlet X offset, slot 4 of outlet_offx and outlet_offxu.
    ''' </summary>
    Private Sub outletOffX5unit_SelectedIndexChanged(sender As Object, e As EventArgs) Handles outletOffX5unit.SelectedIndexChanged
        outletOffX5.Text = returnUsingUnit(returntofeetindex(outlet_offx(4), outlet_offxu(4)), outletOffX5unit.SelectedIndex)
        outlet_offx(4) = CDbl(outletOffX5.Text)
        outlet_offxu(4) = outletOffX5unit.SelectedIndex
    End Sub

    ''' <summary>
    ''' Sixth outlet X offset, slot 5, the highest slot used, so these arrays need indices 0 to 5.
    ''' </summary>
    Private Sub outletOffX6unit_SelectedIndexChanged(sender As Object, e As EventArgs) Handles outletOffX6unit.SelectedIndexChanged
        outletOffX6.Text = returnUsingUnit(returntofeetindex(outlet_offx(5), outlet_offxu(5)), outletOffX6unit.SelectedIndex)
        outlet_offx(5) = CDbl(outletOffX6.Text)
        outlet_offxu(5) = outletOffX6unit.SelectedIndex
    End Sub

    ''' <summary>
    ''' First outlet Z offset, slot 0 of outlet_offz and outlet_offzu. The old index is read before
    ''' being replaced.
    ''' </summary>
    Private Sub outletoffz1Unit_SelectedIndexChanged(sender As Object, e As EventArgs) Handles outletOffZ1unit.SelectedIndexChanged
        outletOffZ1.Text = returnUsingUnit(returntofeetindex(outlet_offz(0), outlet_offzu(0)), outletOffZ1unit.SelectedIndex)
        outlet_offz(0) = CDbl(outletOffZ1.Text)
        outlet_offzu(0) = outletOffZ1unit.SelectedIndex
    End Sub

    ''' <summary>
    ''' Second outlet Z offset, slot 1 of outlet_offz and outlet_offzu.
    ''' </summary>
    Private Sub outletoffz2unit_SelectedIndexChanged(sender As Object, e As EventArgs) Handles outletOffZ2unit.SelectedIndexChanged
        outletOffZ2.Text = returnUsingUnit(returntofeetindex(outlet_offz(1), outlet_offzu(1)), outletOffZ2unit.SelectedIndex)
        outlet_offz(1) = CDbl(outletOffZ2.Text)
        outlet_offzu(1) = outletOffZ2unit.SelectedIndex
    End Sub

    ''' <summary>
    ''' Third outlet Z offset, slot 2 of outlet_offz and outlet_offzu.
    ''' </summary>
    Private Sub outletoffz3unit_SelectedIndexChanged(sender As Object, e As EventArgs) Handles outletOffZ3unit.SelectedIndexChanged
        outletOffZ3.Text = returnUsingUnit(returntofeetindex(outlet_offz(2), outlet_offzu(2)), outletOffZ3unit.SelectedIndex)
        outlet_offz(2) = CDbl(outletOffZ3.Text)
        outlet_offzu(2) = outletOffZ3unit.SelectedIndex
    End Sub

    ''' <summary>
    ''' Fourth outlet Z offset, slot 3 of outlet_offz and outlet_offzu.
    ''' </summary>
    Private Sub outletoffz4unit_SelectedIndexChanged(sender As Object, e As EventArgs) Handles outletOffZ4unit.SelectedIndexChanged
        outletOffZ4.Text = returnUsingUnit(returntofeetindex(outlet_offz(3), outlet_offzu(3)), outletOffZ4unit.SelectedIndex)
        outlet_offz(3) = CDbl(outletOffZ4.Text)
        outlet_offzu(3) = outletOffZ4unit.SelectedIndex
    End Sub

    ''' <summary>
    ''' Fifth outlet Z offset, slot 4 of outlet_offz and outlet_offzu.
    ''' </summary>
    Private Sub outletoffz5unit_SelectedIndexChanged(sender As Object, e As EventArgs) Handles outletOffZ5unit.SelectedIndexChanged
        outletOffZ5.Text = returnUsingUnit(returntofeetindex(outlet_offz(4), outlet_offzu(4)), outletOffZ5unit.SelectedIndex)
        outlet_offz(4) = CDbl(outletOffZ5.Text)
        outlet_offzu(4) = outletOffZ5unit.SelectedIndex
    End Sub

    ''' <summary>
    ''' Sixth outlet Z offset, slot 5. Parsing the text back keeps outlet_offz(5) equal to what the
    ''' box shows.
    ''' </summary>
    Private Sub outletoffz6unit_SelectedIndexChanged(sender As Object, e As EventArgs) Handles outletOffZ6unit.SelectedIndexChanged
        outletOffZ6.Text = returnUsingUnit(returntofeetindex(outlet_offz(5), outlet_offzu(5)), outletOffZ6unit.SelectedIndex)
        outlet_offz(5) = CDbl(outletOffZ6.Text)
        outlet_offzu(5) = outletOffZ6unit.SelectedIndex
    End Sub

    ''' <summary>
    ''' Handles clicks on tabRSDimForTFCrac. The body is empty, so a click runs no code from this
    ''' class.
    ''' </summary>
    Private Sub TabControl1_Click(sender As Object, e As EventArgs) Handles tabRSDimForTFCrac.Click

    End Sub
End Class
