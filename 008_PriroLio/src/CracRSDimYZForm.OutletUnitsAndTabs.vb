' Converts the outlet offset fields between units, picks which diagram picture is visible when a
' tab is clicked, and turns the inlet and outlet inputs on or off together. Each unit handler
' reads the slot's stored value and its previous unit index from the paired arrays
' outlet_offx/outlet_offxu or outlet_offz/outlet_offzu. It converts that value to feet with
' returntofeetindex, then into the newly selected unit with returnUsingUnit, and writes the result
' to the text box. It then saves the new text and unit index back into the same array slots. Those
' arrays are the state that carries each value's unit from one change to the next.
Partial Public Class CracRSDimYZForm
    Inherits System.Windows.Forms.Form

    Private Sub outletoffx1Unit_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles outletOffX1unit.SelectedIndexChanged

        ' The old unit comes from outlet_offxu, not from the combo box, so the value is read
        ' before it is overwritten. Example: stored 6 with unit 0 and the user picks index 1,
        ' giving 6 / 1 = 6 feet, then 6 * 12 = 72 in the box. Picking index 2 next gives 72 / 12 =
        ' 6 feet, then 6 * 0.3048 = 1.8288.
        Me.outletOffX1.Text = returnUsingUnit(returntofeetindex(outlet_offx(0), outlet_offxu(0)), outletOffX1unit.SelectedIndex)
        ' Text and unit index are saved only after the conversion, so the next change sees a
        ' matching value/unit pair. Saving the index first would make the next conversion treat
        ' the old value as already being in the new unit.
        outlet_offx(0) = Me.outletOffX1.Text
        outlet_offxu(0) = outletOffX1unit.SelectedIndex

    End Sub

    ''' <summary>
    ''' Same pattern as the first X handler; box N uses array slot N - 1, so this one uses slot 1.
    ''' </summary>
    Private Sub outletOffX2unit_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles outletOffX2unit.SelectedIndexChanged
        outletOffX2.Text = returnUsingUnit(returntofeetindex(outlet_offx(1), outlet_offxu(1)), outletOffX2unit.SelectedIndex)
        outlet_offx(1) = Me.outletOffX2.Text
        outlet_offxu(1) = outletOffX2unit.SelectedIndex
    End Sub

    Private Sub outletOffX3unit_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles outletOffX3unit.SelectedIndexChanged
        outletOffX3.Text = returnUsingUnit(returntofeetindex(outlet_offx(2), outlet_offxu(2)), outletOffX3unit.SelectedIndex)
        outlet_offx(2) = Me.outletOffX3.Text
        outlet_offxu(2) = outletOffX3unit.SelectedIndex
    End Sub

    Private Sub outletOffX4unit_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles outletOffX4unit.SelectedIndexChanged
        outletOffX4.Text = returnUsingUnit(returntofeetindex(outlet_offx(3), outlet_offxu(3)), outletOffX4unit.SelectedIndex)
        outlet_offx(3) = Me.outletOffX4.Text
        outlet_offxu(3) = outletOffX4unit.SelectedIndex
    End Sub

    Private Sub outletOffX5unit_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles outletOffX5unit.SelectedIndexChanged
        outletOffX5.Text = returnUsingUnit(returntofeetindex(outlet_offx(4), outlet_offxu(4)), outletOffX5unit.SelectedIndex)
        outlet_offx(4) = Me.outletOffX5.Text
        outlet_offxu(4) = outletOffX5unit.SelectedIndex
    End Sub

    Private Sub outletOffX6unit_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles outletOffX6unit.SelectedIndexChanged
        outletOffX6.Text = returnUsingUnit(returntofeetindex(outlet_offx(5), outlet_offxu(5)), outletOffX6unit.SelectedIndex)
        outlet_offx(5) = Me.outletOffX6.Text
        outlet_offxu(5) = outletOffX6unit.SelectedIndex
    End Sub

    ''' <summary>
    ''' Z offsets follow the X pattern but use the outlet_offz and outlet_offzu arrays, again with
    ''' box N mapped to slot N - 1.
    ''' </summary>
    Private Sub outletoffz1Unit_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles outletOffZ1unit.SelectedIndexChanged
        outletOffZ1.Text = returnUsingUnit(returntofeetindex(outlet_offz(0), outlet_offzu(0)), outletOffZ1unit.SelectedIndex)
        outlet_offz(0) = Me.outletOffZ1.Text
        outlet_offzu(0) = outletOffZ1unit.SelectedIndex
    End Sub

    Private Sub outletoffz2unit_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles outletOffZ2unit.SelectedIndexChanged
        outletOffZ2.Text = returnUsingUnit(returntofeetindex(outlet_offz(1), outlet_offzu(1)), outletOffZ2unit.SelectedIndex)
        outlet_offz(1) = Me.outletOffZ2.Text
        outlet_offzu(1) = outletOffZ2unit.SelectedIndex
    End Sub

    Private Sub outletoffz3unit_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles outletOffZ3unit.SelectedIndexChanged
        outletOffZ3.Text = returnUsingUnit(returntofeetindex(outlet_offz(2), outlet_offzu(2)), outletOffZ3unit.SelectedIndex)
        outlet_offz(2) = Me.outletOffZ3.Text
        outlet_offzu(2) = outletOffZ3unit.SelectedIndex
    End Sub

    Private Sub outletoffz4unit_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles outletOffZ4unit.SelectedIndexChanged
        outletOffZ4.Text = returnUsingUnit(returntofeetindex(outlet_offz(3), outlet_offzu(3)), outletOffZ4unit.SelectedIndex)
        outlet_offz(3) = Me.outletOffZ4.Text
        outlet_offzu(3) = outletOffZ4unit.SelectedIndex
    End Sub

    Private Sub outletoffz5unit_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles outletOffZ5unit.SelectedIndexChanged
        outletOffZ5.Text = returnUsingUnit(returntofeetindex(outlet_offz(4), outlet_offzu(4)), outletOffZ5unit.SelectedIndex)
        outlet_offz(4) = Me.outletOffZ5.Text
        outlet_offzu(4) = outletOffZ5unit.SelectedIndex
    End Sub

    Private Sub outletoffz6unit_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles outletOffZ6unit.SelectedIndexChanged
        outletOffZ6.Text = returnUsingUnit(returntofeetindex(outlet_offz(5), outlet_offzu(5)), outletOffZ6unit.SelectedIndex)
        outlet_offz(5) = Me.outletOffZ6.Text
        outlet_offzu(5) = outletOffZ6unit.SelectedIndex
    End Sub

    ''' <summary>
    ''' Only tab 0 (inlets, using inlet_num) and tab 1 (outlets, using outlet_num) change the
    ''' pictures; any other tab index leaves visibility as it was. Each branch shows exactly one of
    ''' the six picture boxes and hides the other five.
    ''' </summary>
    Private Sub TabControl1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TabControl1.Click

        Select Case TabControl1.SelectedIndex
            Case Is = 0
                ' Both arms of the crlen > crwid test, and both the > 2 and > 1 tests, set the
                ' same visibility, so the outcome depends only on whether inlet_num exceeds 1.
                ' Example: inlet_num 3 or 2 shows PictureBox2; 1, 0 or a negative count shows
                ' PictureBox1.
                If crlen > crwid Then
                    If inlet_num > 2 Then
                        PictureBox1.Visible = False
                        PictureBox2.Visible = True
                        PictureBox3.Visible = False
                        PictureBox4.Visible = False
                        PictureBox5.Visible = False
                        PictureBox6.Visible = False
                    Else
                        If inlet_num > 1 Then
                            PictureBox1.Visible = False
                            PictureBox2.Visible = True
                            PictureBox3.Visible = False
                            PictureBox4.Visible = False
                            PictureBox5.Visible = False
                            PictureBox6.Visible = False

                        Else
                            PictureBox1.Visible = True
                            PictureBox2.Visible = False
                            PictureBox3.Visible = False
                            PictureBox4.Visible = False
                            PictureBox5.Visible = False
                            PictureBox6.Visible = False
                        End If
                    End If

                Else
                    If inlet_num > 2 Then

                        PictureBox1.Visible = False
                        PictureBox2.Visible = True
                        PictureBox3.Visible = False
                        PictureBox4.Visible = False
                        PictureBox5.Visible = False
                        PictureBox6.Visible = False

                    Else
                        If inlet_num > 1 Then
                            PictureBox1.Visible = False
                            PictureBox2.Visible = True
                            PictureBox3.Visible = False
                            PictureBox4.Visible = False
                            PictureBox5.Visible = False
                            PictureBox6.Visible = False


                        Else
                            PictureBox1.Visible = True
                            PictureBox2.Visible = False
                            PictureBox3.Visible = False
                            PictureBox4.Visible = False
                            PictureBox5.Visible = False
                            PictureBox6.Visible = False
                        End If
                    End If
                End If
            ' Mirrors the inlet case using outlet_num. Example: outlet_num 4 shows PictureBox2,
            ' and outlet_num 1 shows PictureBox1.
            Case Is = 1
                If crlen > crwid Then
                    If outlet_num > 2 Then
                        PictureBox1.Visible = False
                        PictureBox2.Visible = True
                        PictureBox3.Visible = False
                        PictureBox4.Visible = False
                        PictureBox5.Visible = False
                        PictureBox6.Visible = False
                    Else
                        If outlet_num > 1 Then
                            PictureBox1.Visible = False
                            PictureBox2.Visible = True
                            PictureBox3.Visible = False
                            PictureBox4.Visible = False
                            PictureBox5.Visible = False
                            PictureBox6.Visible = False
                        Else
                            PictureBox1.Visible = True
                            PictureBox2.Visible = False
                            PictureBox3.Visible = False
                            PictureBox4.Visible = False
                            PictureBox5.Visible = False
                            PictureBox6.Visible = False
                        End If
                    End If
                Else
                    If outlet_num > 2 Then

                        PictureBox1.Visible = False
                        PictureBox2.Visible = True
                        PictureBox3.Visible = False
                        PictureBox4.Visible = False
                        PictureBox5.Visible = False
                        PictureBox6.Visible = False
                    Else
                        If outlet_num > 1 Then
                            PictureBox1.Visible = False
                            PictureBox2.Visible = True
                            PictureBox3.Visible = False
                            PictureBox4.Visible = False
                            PictureBox5.Visible = False
                            PictureBox6.Visible = False
                        Else
                            PictureBox1.Visible = True
                            PictureBox2.Visible = False
                            PictureBox3.Visible = False
                            PictureBox4.Visible = False
                            PictureBox5.Visible = False
                            PictureBox6.Visible = False
                        End If
                    End If
                End If
        End Select


    End Sub

    ''' <summary>
    ''' Sets Enabled on 31 controls to the same value. These are the count, length, width and six X
    ''' and six Z offset boxes for inlets, the same fifteen for outlets, and the apply button. The
    ''' unit combo boxes are not in this list, so their handlers above can still run while the
    ''' inputs are disabled.
    ''' </summary>
    Public Sub enableInputsforCRAC(ByVal state As Boolean)

        inletNum.Enabled = state
        inletLen.Enabled = state
        inletWid.Enabled = state
        inletOffX1.Enabled = state
        inletOffX2.Enabled = state
        inletOffX3.Enabled = state
        inletOffX4.Enabled = state
        inletOffX5.Enabled = state
        inletOffX6.Enabled = state
        inletOffZ1.Enabled = state
        inletOffZ2.Enabled = state
        inletOffZ3.Enabled = state
        inletOffZ4.Enabled = state
        inletOffZ5.Enabled = state
        inletOffZ6.Enabled = state
        outletNum.Enabled = state
        outletLen.Enabled = state
        outletWid.Enabled = state
        outletOffX1.Enabled = state
        outletOffX2.Enabled = state
        outletOffX3.Enabled = state
        outletOffX4.Enabled = state
        outletOffX5.Enabled = state
        outletOffX6.Enabled = state
        outletOffZ1.Enabled = state
        outletOffZ2.Enabled = state
        outletOffZ3.Enabled = state
        outletOffZ4.Enabled = state
        outletOffZ5.Enabled = state
        outletOffZ6.Enabled = state
        aaplyBttn.Enabled = state


    End Sub
    ''' <summary>
    ''' Converts a value in feet into the unit chosen by combo index. Index 0 keeps feet, 1
    ''' multiplies by 12 for inches, 2 by 0.3048 for metres, 3 by 30.48 for centimetres and 4 by
    ''' 304.8 for millimetres. The result is rounded to 4 decimals. Any other index, including -1
    ''' when nothing is selected, returns the input unchanged apart from that rounding. Example: 2.5
    ''' ft at index 4 gives 762.
    ''' </summary>
    Public Function returnUsingUnit(ByVal val As Double, ByVal id As Integer) As Double
        Select Case id
            Case 0
                val = 1 * val
                val = Math.Round(val, 4)
            ' For inches the value is first rounded to 2 decimals, so the final 4-decimal rounding
            ' changes nothing. Example: 1.23456 ft gives 14.81472, which becomes 14.81.
            Case 1
                val = 12 * val
                val = Math.Round(val, 2)
            Case 2
                val = 0.3048 * val
            Case 3
                val = 30.48 * val
            Case 4
                val = 304.8 * val
        End Select
        Return Math.Round(val, 4)
    End Function
    ''' <summary>
    ''' Inverse of returnUsingUnit: divides by the same factors to bring a value back to feet,
    ''' without rounding. Example: 1.8288 at index 2 gives 1.8288 / 0.3048 = 6. An unlisted index
    ''' returns 0 rather than the input, unlike returnUsingUnit.
    ''' </summary>
    Public Function returntofeetindex(ByVal val As Double, ByVal id As Integer) As Double
        Select Case id
            Case 0
                Return val
            Case 1
                Return val / 12
            Case 2
                Return val / 0.3048
            Case 3
                Return val / 30.48
            Case 4
                Return val / 304.8
        End Select
        ' Reached only for indices outside 0 to 4, such as a stored -1. The unit handlers would
        ' then write 0 into the text box whatever the previous value was.
        Return 0
    End Function

    Private Sub inletOffX1_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles inletOffX1.TextChanged

    End Sub

    Private Sub inletLen_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles inletLen.TextChanged

    End Sub
End Class
