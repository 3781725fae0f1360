' Keeps the outlet offset fields in step with their unit selectors, picks the layout picture that
' matches the active tab, and enables or disables the inlet and outlet inputs. Feet is the common
' base: each unit change converts the stored value to feet with returntofeetindex, then into the
' newly chosen unit with returnUsingUnit. The converted text and the new unit index are written
' back into the outlet_offx/outlet_offxu or outlet_offz/outlet_offzu slot for that field. Those
' stored values are the input to the next conversion. Unit index 0 is feet, 1 inches, 2 metres, 3
' centimetres and 4 millimetres.
Imports PriroLio.GraphicObjects
Imports System.Runtime.Serialization.Formatters.Soap
Partial Public Class CracRSDimXZForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Slot 0 of the X arrays belongs to outletOffX1. The stored value and its old unit are read
    ''' before either is overwritten. Reversing that order would convert the number with the new
    ''' unit as if it were the old one. For example, 2 stored in unit 0 becomes 2 feet, and
    ''' switching to unit 3 shows 60.96. The rounded text is what gets stored, so switching back and
    ''' forth can build up rounding drift.
    ''' </summary>
    Private Sub outletoffx1Unit_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles outletOffX1unit.SelectedIndexChanged
        outletOffX1.Text = returnUsingUnit(returntofeetindex(outlet_offx(0), outlet_offxu(0)), outletOffX1unit.SelectedIndex)
        ' The displayed, already rounded text goes back into the array, so the array always
        ' matches what the user sees.
        outlet_offx(0) = outletOffX1.Text
        outlet_offxu(0) = outletOffX1unit.SelectedIndex
    End Sub

    ''' <summary>
    ''' Same conversion as slot 0, for array index 1. Each of the six X handlers uses a fixed index
    ''' from 0 to 5, matching its field number minus one.
    ''' </summary>
    Private Sub outletOffX2unit_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles outletOffX2unit.SelectedIndexChanged
        outletOffX2.Text = returnUsingUnit(returntofeetindex(outlet_offx(1), outlet_offxu(1)), outletOffX2unit.SelectedIndex)
        outlet_offx(1) = outletOffX2.Text
        outlet_offxu(1) = outletOffX2unit.SelectedIndex
    End Sub

    Private Sub outletOffX3unit_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles outletOffX3unit.SelectedIndexChanged
        outletOffX3.Text = returnUsingUnit(returntofeetindex(outlet_offx(2), outlet_offxu(2)), outletOffX3unit.SelectedIndex)
        outlet_offx(2) = outletOffX3.Text
        outlet_offxu(2) = outletOffX3unit.SelectedIndex
    End Sub

    Private Sub outletOffX4unit_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles outletOffX4unit.SelectedIndexChanged
        outletOffX4.Text = returnUsingUnit(returntofeetindex(outlet_offx(3), outlet_offxu(3)), outletOffX4unit.SelectedIndex)
        outlet_offx(3) = outletOffX4.Text
        outlet_offxu(3) = outletOffX4unit.SelectedIndex
    End Sub

    Private Sub outletOffX5unit_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles outletOffX5unit.SelectedIndexChanged
        outletOffX5.Text = returnUsingUnit(returntofeetindex(outlet_offx(4), outlet_offxu(4)), outletOffX5unit.SelectedIndex)
        outlet_offx(4) = outletOffX5.Text
        outlet_offxu(4) = outletOffX5unit.SelectedIndex
    End Sub

    Private Sub outletOffX6unit_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles outletOffX6unit.SelectedIndexChanged
        outletOffX6.Text = returnUsingUnit(returntofeetindex(outlet_offx(5), outlet_offxu(5)), outletOffX6unit.SelectedIndex)
        outlet_offx(5) = outletOffX6.Text
        outlet_offxu(5) = outletOffX6unit.SelectedIndex
    End Sub



    ''' <summary>
    ''' Z offsets use their own arrays, outlet_offz and outlet_offzu, with the same
    ''' read-convert-store order as the X handlers. For example, 6 stored in unit 1 becomes 0.5
    ''' feet, and choosing unit 4 shows 152.4.
    ''' </summary>
    Private Sub outletoffz1Unit_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles outletOffZ1unit.SelectedIndexChanged
        outletOffZ1.Text = returnUsingUnit(returntofeetindex(outlet_offz(0), outlet_offzu(0)), outletOffZ1unit.SelectedIndex)
        outlet_offz(0) = outletOffZ1.Text
        outlet_offzu(0) = outletOffZ1unit.SelectedIndex
    End Sub

    Private Sub outletoffz2unit_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles outletOffZ2unit.SelectedIndexChanged
        outletOffZ2.Text = returnUsingUnit(returntofeetindex(outlet_offz(1), outlet_offzu(1)), outletOffZ2unit.SelectedIndex)
        outlet_offz(1) = outletOffZ2.Text
        outlet_offzu(1) = outletOffZ2unit.SelectedIndex
    End Sub

    Private Sub outletoffz3unit_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles outletOffZ3unit.SelectedIndexChanged
        outletOffZ3.Text = returnUsingUnit(returntofeetindex(outlet_offz(2), outlet_offzu(2)), outletOffZ3unit.SelectedIndex)
        outlet_offz(2) = outletOffZ3.Text
        outlet_offzu(2) = outletOffZ3unit.SelectedIndex
    End Sub

    Private Sub outletoffz4unit_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles outletOffZ4unit.SelectedIndexChanged
        outletOffZ4.Text = returnUsingUnit(returntofeetindex(outlet_offz(3), outlet_offzu(3)), outletOffZ4unit.SelectedIndex)
        outlet_offz(3) = outletOffZ4.Text
        outlet_offzu(3) = outletOffZ4unit.SelectedIndex
    End Sub

    Private Sub outletoffz5unit_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles outletOffZ5unit.SelectedIndexChanged
        outletOffZ5.Text = returnUsingUnit(returntofeetindex(outlet_offz(4), outlet_offzu(4)), outletOffZ5unit.SelectedIndex)
        outlet_offz(4) = outletOffZ5.Text
        outlet_offzu(4) = outletOffZ5unit.SelectedIndex
    End Sub

    Private Sub outletoffz6unit_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles outletOffZ6unit.SelectedIndexChanged
        outletOffZ6.Text = returnUsingUnit(returntofeetindex(outlet_offz(5), outlet_offzu(5)), outletOffZ6unit.SelectedIndex)
        outlet_offz(5) = outletOffZ6.Text
        outlet_offzu(5) = outletOffZ6unit.SelectedIndex
    End Sub

    ''' <summary>
    ''' Shows exactly one of six layout pictures when tab 0 or tab 1 is clicked, and leaves them
    ''' untouched for any other tab. The choice depends on whether crlen exceeds crwid and on the
    ''' opening count: more than 2, exactly 2, or fewer. A count of 0 or less falls into the last
    ''' branch, the same as 1.
    ''' </summary>
    Private Sub TabControl1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TabControl1.Click
        Select Case TabControl1.SelectedIndex
            Case 0
                ' When crlen > crwid the pictures are 6, 1 and 4 for counts above 2, equal to 2,
                ' and below 2. Otherwise they are 5, 2 and 3. So with crlen 10, crwid 4 and
                ' inlet_num 2, only PictureBox1 shows.
                If crlen > crwid Then
                    If (inlet_num > 2) Then
                        PictureBox1.Visible = False
                        PictureBox2.Visible = False
                        PictureBox3.Visible = False
                        PictureBox4.Visible = False
                        PictureBox5.Visible = False
                        PictureBox6.Visible = True
                    Else
                        If inlet_num > 1 Then
                            PictureBox1.Visible = True
                            PictureBox2.Visible = False
                            PictureBox3.Visible = False
                            PictureBox4.Visible = False
                            PictureBox5.Visible = False
                            PictureBox6.Visible = False
                        Else
                            PictureBox1.Visible = False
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
                        PictureBox2.Visible = False
                        PictureBox3.Visible = False
                        PictureBox4.Visible = False
                        PictureBox5.Visible = True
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
                            PictureBox1.Visible = False
                            PictureBox2.Visible = False
                            PictureBox3.Visible = True
                            PictureBox4.Visible = False
                            PictureBox5.Visible = False
                            PictureBox6.Visible = False

                        End If
                    End If
                End If


            ' Same mapping as tab 0, but driven by outlet_num instead of inlet_num.
            Case 1
                If crlen > crwid Then

                    If (outlet_num > 2) Then
                        PictureBox1.Visible = False
                        PictureBox2.Visible = False
                        PictureBox3.Visible = False
                        PictureBox4.Visible = False
                        PictureBox5.Visible = False
                        PictureBox6.Visible = True
                    Else
                        If outlet_num > 1 Then
                            PictureBox1.Visible = True
                            PictureBox2.Visible = False
                            PictureBox3.Visible = False
                            PictureBox4.Visible = False
                            PictureBox5.Visible = False
                            PictureBox6.Visible = False
                        Else
                            PictureBox1.Visible = False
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
                        PictureBox2.Visible = False
                        PictureBox3.Visible = False
                        PictureBox4.Visible = False
                        PictureBox5.Visible = True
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
                            PictureBox1.Visible = False
                            PictureBox2.Visible = False
                            PictureBox3.Visible = True
                            PictureBox4.Visible = False
                            PictureBox5.Visible = False
                            PictureBox6.Visible = False

                        End If
                    End If
                End If

        End Select
    End Sub

    ''' <summary>
    ''' Toggles the inlet and outlet count, size and offset text inputs plus the apply button
    ''' together. The outlet unit selectors are not in this list, so they stay usable when state is
    ''' False.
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
    ''' Converts a value in feet to the unit selected by id. Unlike most units here, inches are
    ''' rounded to 2 decimals before the final rounding. Any other id returns the value unchanged
    ''' apart from rounding to 4 decimals.
    ''' </summary>
    Public Function returnUsingUnit(ByVal val As Double, ByVal id As Integer) As Double

        Select Case id
            Case 0
                val = 1.0 * val
                val = Math.Round(val, 4)
            Case 1
                ' 12 inches per foot, so 2.5 feet gives 30.
                val = 12.0 * val
                val = Math.Round(val, 2)
            Case 2
                ' Standard factors follow: 0.3048 metres, 30.48 centimetres and 304.8 millimetres
                ' per foot. These cases rely only on the 4-decimal rounding at the end.
                val = 0.3048 * val
            Case 3
                val = 30.48 * val
            Case 4
                val = 304.8 * val
        End Select

        ' Every case ends here. For example, 1 foot in metres is 0.3048, and 0.123456 feet in feet
        ' is 0.1235.
        Return Math.Round(val, 4)
    End Function

    ''' <summary>
    ''' Inverse of returnUsingUnit: divides by the same factors to bring a value in unit id back to
    ''' feet. No rounding is applied, so the result can carry more decimals than the caller
    ''' displays.
    ''' </summary>
    Public Function returntofeetindex(ByVal val As Double, ByVal id As Integer) As Double
        ' If id matches no case, returnVal is never assigned and the function returns 0.
        Dim returnVal As Double
        Select Case id
            Case 0
                returnVal = val
            Case 1
                returnVal = val / 12.0
            Case 2
                ' For example, 1 metre becomes about 3.28084 feet.
                returnVal = val / 0.3048
            Case 3
                returnVal = val / 30.48
            Case 4
                returnVal = val / 304.8
        End Select
        Return returnVal
    End Function

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
    End Sub

    Private Sub inletLen_KeyDown_1(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles inletLen.KeyDown
    End Sub
End Class
