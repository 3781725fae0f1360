' Converts the outlet X and Z offset values between display units, switches the reference pictures
' when a tab is clicked, and turns the CRAC input controls on or off. Each offset slot keeps a
' value in outlet_offx or outlet_offz and the unit index it is written in at the same position in
' outlet_offxu or outlet_offzu. When a unit box changes, the stored value goes to feet through
' returntofeetindex and then to the new unit through returnUsingUnit. The result is shown and
' stored back with the new index, so each value and its unit index must stay in step.
Partial Public Class CracRSDimXYForm
    Inherits System.Windows.Forms.Form

    Private Sub outletoffx1Unit_SelectedIndexChanged(sender As Object, e As EventArgs) Handles outletOffX1unit.SelectedIndexChanged
        outletOffX1.Text = returnUsingUnit(returntofeetindex(outlet_offx(0), outlet_offxu(0)), outletOffX1unit.SelectedIndex)
        ' Storing the converted text means the next unit change converts from what is now on
        ' screen, not from the first entry.
        outlet_offx(0) = outletOffX1.Text
        ' The unit index is updated only after the value, so the pair now describes the same
        ' length in the new unit.
        outlet_offxu(0) = outletOffX1unit.SelectedIndex
    End Sub

    ''' <summary>
    ''' Same pattern for the second slot; each X handler works on array position one less than the
    ''' digit in its control name.
    ''' </summary>
    Private Sub outletOffX2unit_SelectedIndexChanged(sender As Object, e As EventArgs) Handles outletOffX2unit.SelectedIndexChanged
        outletOffX2.Text = returnUsingUnit(returntofeetindex(outlet_offx(1), outlet_offxu(1)), outletOffX2unit.SelectedIndex)
        outlet_offx(1) = outletOffX2.Text
        outlet_offxu(1) = outletOffX2unit.SelectedIndex
    End Sub
    Private Sub outletOffX3unit_SelectedIndexChanged(sender As Object, e As EventArgs) Handles outletOffX3unit.SelectedIndexChanged
        outletOffX3.Text = returnUsingUnit(returntofeetindex(outlet_offx(2), outlet_offxu(2)), outletOffX3unit.SelectedIndex)
        outlet_offx(2) = outletOffX3.Text
        outlet_offxu(2) = outletOffX3unit.SelectedIndex
    End Sub
    Private Sub outletOffX4unit_SelectedIndexChanged(sender As Object, e As EventArgs) Handles outletOffX4unit.SelectedIndexChanged
        outletOffX4.Text = returnUsingUnit(returntofeetindex(outlet_offx(3), outlet_offxu(3)), outletOffX4unit.SelectedIndex)
        outlet_offx(3) = outletOffX4.Text
        outlet_offxu(3) = outletOffX4unit.SelectedIndex
    End Sub
    Private Sub outletOffX5unit_SelectedIndexChanged(sender As Object, e As EventArgs) Handles outletOffX5unit.SelectedIndexChanged
        outletOffX5.Text = returnUsingUnit(returntofeetindex(outlet_offx(4), outlet_offxu(4)), outletOffX5unit.SelectedIndex)
        outlet_offx(4) = outletOffX5.Text
        outlet_offxu(4) = outletOffX5unit.SelectedIndex
    End Sub
    Private Sub outletOffX6unit_SelectedIndexChanged(sender As Object, e As EventArgs) Handles outletOffX6unit.SelectedIndexChanged
        outletOffX6.Text = returnUsingUnit(returntofeetindex(outlet_offx(5), outlet_offxu(5)), outletOffX6unit.SelectedIndex)
        outlet_offx(5) = outletOffX6.Text
        outlet_offxu(5) = outletOffX6unit.SelectedIndex
    End Sub

    ''' <summary>
    ''' The Z offsets follow the X pattern, using outlet_offz for values and outlet_offzu for unit
    ''' indexes, positions 0 to 5.
    ''' </summary>
    Private Sub outletoffz1Unit_SelectedIndexChanged(sender As Object, e As EventArgs) Handles outletOffZ1unit.SelectedIndexChanged
        outletOffZ1.Text = returnUsingUnit(returntofeetindex(outlet_offz(0), outlet_offzu(0)), outletOffZ1unit.SelectedIndex)
        outlet_offz(0) = outletOffZ1.Text
        outlet_offzu(0) = outletOffZ1unit.SelectedIndex
    End Sub

    Private Sub outletoffz2unit_SelectedIndexChanged(sender As Object, e As EventArgs) Handles outletOffZ2unit.SelectedIndexChanged
        outletOffZ2.Text = returnUsingUnit(returntofeetindex(outlet_offz(1), outlet_offzu(1)), outletOffZ2unit.SelectedIndex)
        outlet_offz(1) = outletOffZ2.Text
        outlet_offzu(1) = outletOffZ2unit.SelectedIndex
    End Sub
    Private Sub outletoffz3unit_SelectedIndexChanged(sender As Object, e As EventArgs) Handles outletOffZ3unit.SelectedIndexChanged
        outletOffZ3.Text = returnUsingUnit(returntofeetindex(outlet_offz(2), outlet_offzu(2)), outletOffZ3unit.SelectedIndex)
        outlet_offz(2) = outletOffZ3.Text
        outlet_offzu(2) = outletOffZ3unit.SelectedIndex
    End Sub
    Private Sub outletoffz4unit_SelectedIndexChanged(sender As Object, e As EventArgs) Handles outletOffZ4unit.SelectedIndexChanged
        outletOffZ4.Text = returnUsingUnit(returntofeetindex(outlet_offz(3), outlet_offzu(3)), outletOffZ4unit.SelectedIndex)
        outlet_offz(3) = outletOffZ4.Text
        outlet_offzu(3) = outletOffZ4unit.SelectedIndex
    End Sub
    Private Sub outletoffz5unit_SelectedIndexChanged(sender As Object, e As EventArgs) Handles outletOffZ5unit.SelectedIndexChanged
        outletOffZ5.Text = returnUsingUnit(returntofeetindex(outlet_offz(4), outlet_offzu(4)), outletOffZ5unit.SelectedIndex)
        outlet_offz(4) = outletOffZ5.Text
        outlet_offzu(4) = outletOffZ5unit.SelectedIndex
    End Sub
    Private Sub outletoffz6unit_SelectedIndexChanged(sender As Object, e As EventArgs) Handles outletOffZ6unit.SelectedIndexChanged
        outletOffZ6.Text = returnUsingUnit(returntofeetindex(outlet_offz(5), outlet_offzu(5)), outletOffZ6unit.SelectedIndex)
        outlet_offz(5) = outletOffZ6.Text
        outlet_offzu(5) = outletOffZ6unit.SelectedIndex
    End Sub
    ''' <summary>
    ''' Sets which picture boxes are visible for the clicked tab: tab 0 is decided by inlet_num and
    ''' tab 1 by outlet_num. Any other tab index leaves visibility as it was.
    ''' </summary>
    Private Sub TabControl1_Click(sender As Object, e As EventArgs) Handles TabControl1.Click
        Select Case TabControl1.SelectedIndex
            Case 0
                ' Both arms of the crlen and crwid comparison set the same boxes, so in practice
                ' the picture depends only on the count.
                If crlen > crwid Then
                    ' A count above 2 and a count of exactly 2 both show only PictureBox2. For
                    ' example, inlet_num = 3 hides boxes 1 and 3 to 6.
                    If (inlet_num > 2) Then

                        PictureBox1.Visible = False
                        PictureBox2.Visible = True
                        PictureBox3.Visible = False
                        PictureBox4.Visible = False
                        PictureBox5.Visible = False
                        PictureBox6.Visible = False
                    Else
                        If (inlet_num > 1) Then
                            PictureBox1.Visible = False
                            PictureBox2.Visible = True
                            PictureBox3.Visible = False
                            PictureBox4.Visible = False
                            PictureBox5.Visible = False
                            PictureBox6.Visible = False

                        Else
                            ' A count of 1 or less, including 0, shows PictureBox1 and PictureBox4
                            ' together and hides the rest.
                            PictureBox1.Visible = True
                            PictureBox2.Visible = False
                            PictureBox3.Visible = False
                            PictureBox4.Visible = True
                            PictureBox5.Visible = False
                            PictureBox6.Visible = False
                        End If

                    End If


                Else
                    If (inlet_num > 2) Then

                        PictureBox1.Visible = False
                        PictureBox2.Visible = True
                        PictureBox3.Visible = False
                        PictureBox4.Visible = False
                        PictureBox5.Visible = False
                        PictureBox6.Visible = False
                    Else
                        If (inlet_num > 1) Then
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
                            PictureBox4.Visible = True
                            PictureBox5.Visible = False
                            PictureBox6.Visible = False
                        End If
                    End If
                End If
            ' Mirrors tab 0 using outlet_num. For example, outlet_num = 1 shows PictureBox1 and
            ' PictureBox4, while outlet_num = 2 shows only PictureBox2.
            Case 1
                If crlen > crwid Then
                    If (outlet_num > 2) Then
                        PictureBox1.Visible = False
                        PictureBox2.Visible = True
                        PictureBox3.Visible = False
                        PictureBox4.Visible = False
                        PictureBox5.Visible = False
                        PictureBox6.Visible = False
                    Else
                        If (outlet_num > 1) Then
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
                            PictureBox4.Visible = True
                            PictureBox5.Visible = False
                            PictureBox6.Visible = False
                        End If
                    End If
                Else
                    If (outlet_num > 2) Then
                        PictureBox1.Visible = False
                        PictureBox2.Visible = True
                        PictureBox3.Visible = False
                        PictureBox4.Visible = False
                        PictureBox5.Visible = False
                        PictureBox6.Visible = False
                    Else
                        If (outlet_num > 1) Then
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
                            PictureBox4.Visible = True
                            PictureBox5.Visible = False
                            PictureBox6.Visible = False
                        End If
                    End If
                End If

        End Select
    End Sub

    ''' <summary>
    ''' Sets Enabled to state for the inlet and outlet count, length and width boxes, all six X and
    ''' six Z offset boxes on both sides, and the apply button. The unit selection boxes are not in
    ''' this list, so their Enabled setting is not changed here.
    ''' </summary>
    Public Sub enableInputsforCRAC(state As Boolean)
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
    ''' Takes a length in feet and returns it in the unit chosen by id: 0 feet, 1 inches, 2 metres,
    ''' 3 centimetres, 4 millimetres. Any other id leaves the value in feet, rounded to 4 places. It
    ''' expects its input from returntofeetindex.
    ''' </summary>
    Public Function returnUsingUnit(val As Double, id As Integer) As Double
        ''5 supported units for now
        'm,ft,inch,cm,mm

        Select Case id
            Case 0 'ft
                val = 1 * val
                val = Math.Round(val, 4)
            Case 1 'in
                ' Inches are first rounded to 2 places. For example, 0.123456 ft * 12 = 1.481472
                ' becomes 1.48, and the later 4-place rounding leaves that as it is.
                val = 12 * val
                val = Math.Round(val, 2)
            Case 2 ' m
                ' Metric results are not rounded in their own case and only get the 4-place
                ' rounding below. For example, 1 ft gives 0.3048 m, 30.48 cm or 304.8 mm exactly.
                val = 0.3048 * val
            Case 3 'cm
                val = 30.48 * val
            Case 4 'mm
                val = 304.8 * val

        End Select
        ' Every result is rounded to 4 places with Math.Round's default round-half-to-even rule.
        ' Repeated unit changes can therefore drift. For example, 0.123456 ft becomes 0.0376 m,
        ' and converting that back gives about 0.12336 ft.
        Return Math.Round(val, 4)
    End Function

    ''' <summary>
    ''' The inverse of returnUsingUnit: turns a value in unit id into feet by dividing by the same
    ''' factors, with no rounding. For example, 60.96 cm / 30.48 = 2 ft. An id outside 0 to 4
    ''' matches no case, so the function returns its default Double value of 0.
    ''' </summary>
    Public Function returntofeetindex(val As Double, id As Integer) As Double
        ''5 supported units for now
        'm,ft,inch,cm,mm

        Select Case id
            Case 0 'ft to ft
                returntofeetindex = val
            Case 1 'in to ft
                returntofeetindex = val / 12
            Case 2 ' m to ft
                returntofeetindex = val / 0.3048
            Case 3 'cm to ft
                returntofeetindex = val / 30.48
            Case 4 'mm to ft
                returntofeetindex = val / 304.8
        End Select
    End Function


    Private Sub inletOffX1_TextChanged(sender As Object, e As EventArgs) Handles inletOffX1.TextChanged

    End Sub

    Private Sub TextBox1_TextChanged(sender As Object, e As EventArgs)

    End Sub
End Class
