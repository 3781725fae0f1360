' Drives the inlet and outlet inputs of a form: one method turns the editable controls on or off
' together, and the inlet-count handler rebuilds the default inlet layout whenever the count
' changes. The handler reads shared dimensions (crHgh, crwid, crlen) and gaps (Delta_x, Delta_z).
' It writes shared results (inlet_num, inlet_len, inlet_wid, max_inlet_len, max_inlet_wid and the
' four offset arrays), then pushes those values into the text boxes and unit lists. It does
' nothing unless flag is True, so flag must already be True when the count changes for the layout
' to refresh. Option Strict is off because the code assigns Decimal and Double values straight to
' Text properties and relies on implicit conversion.
Option Strict Off
Imports System.Windows.Forms

Partial Public Class TFCrackRSDimForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Sets Enabled for the inlet and outlet count, size and six X/Z offset boxes in one call. The
    ''' unit lists beside them (inletLenunit, inletOffX1unit and so on) and every Visible setting
    ''' are left unchanged, so a disabled row keeps whatever units and visibility it had.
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
        ' The apply button follows the same state, so it cannot be clicked while the inputs are
        ' disabled.
        aaplyBttn.Enabled = state
    End Sub

    ''' <summary>
    ''' Recomputes the default inlet layout for the new count. It splits the available length or
    ''' width into equal inlets separated by Delta gaps, records each inlet's starting offset, and
    ''' shows one offset row per inlet for counts of one to six.
    ''' </summary>
    Private Sub inletNum_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles inletNum.ValueChanged
        ' Guard: when flag is not True the handler returns at once and leaves every shared value,
        ' array and control as it was.
        If flag = True Then
        Else
            Exit Sub
        End If

        Dim i As Integer
        Dim num As Integer
        Dim x, y, z, lngth, hgth, wd As Double
        Dim item1 As New ListViewItem

        ' lngth is taken from crHgh here, while the maximum sizes further down are computed from
        ' crlen, so the two parts can pick different axes.
        x = crx : y = cry : lngth = crHgh : wd = crwid
        ' Copies the control's Value into its Text and parses it back. CDbl followed by CInt turns
        ' the text into an integer, rounding a fraction to the nearest even integer at .5, so a
        ' value of 3 gives num = 3.
        inletNum.Text = inletNum.Value
        num = CInt(CDbl(inletNum.Text))
        inlet_num = num
        ' ReDim without Preserve discards earlier offsets and allocates num + 1 elements per array
        ' (indices 0 to num); only 0 to num - 1 are filled below. With a count of 0 the divisions
        ' below give Infinity or NaN instead of raising an error, and neither the loop nor any
        ' case runs.
        ReDim inlet_offx(num), inlet_offxu(num)
        ReDim inlet_offz(num), inlet_offzu(num)


        ' Inlets are laid side by side along the longer side: n inlets and n + 1 gaps share lngth,
        ' while the other side loses one gap at each edge. Example: lngth = 100, wd = 40, Delta_x
        ' = Delta_z = 5 and n = 3 give inlet_len = (100 - 20) / 3 ≈ 26.67 and inlet_wid = 40 - 10
        ' = 30.
        If lngth > wd Then
            inlet_len = (lngth - (inlet_num + 1) * Delta_x) / inlet_num
            inlet_wid = wd - 2 * Delta_z
        Else
            ' When wd is not shorter, the split runs across wd instead. With lngth = 40, wd = 100,
            ' the same gaps and n = 3, inlet_len = 30 and inlet_wid ≈ 26.67.
            inlet_len = lngth - 2 * Delta_x
            inlet_wid = (wd - (inlet_num + 1) * Delta_z) / inlet_num
        End If
        ' Both size units default to list index 1, the same index later given to every offset.
        inlet_lunit = 1 : inlet_wunit = 1
        ' The picture and the maximum sizes test crlen against crwid, not the lngth/wd pair used
        ' above. Both branches choose the same pictures: PictureBoxZY2 for two or more inlets,
        ' PictureBoxZY1 otherwise, and PictureBoxZY3 and PictureBoxZY4 always hidden.
        If crlen > crwid Then
            If inlet_num > 2 Then
                Me.PictureBoxZY1.Visible = False
                Me.PictureBoxZY2.Visible = True
                Me.PictureBoxZY3.Visible = False
                Me.PictureBoxZY4.Visible = False
            Else
                If inlet_num > 1 Then
                    Me.PictureBoxZY1.Visible = False
                    Me.PictureBoxZY2.Visible = True
                    Me.PictureBoxZY3.Visible = False
                    Me.PictureBoxZY4.Visible = False
                Else
                    Me.PictureBoxZY1.Visible = True
                    Me.PictureBoxZY2.Visible = False
                    Me.PictureBoxZY3.Visible = False
                    Me.PictureBoxZY4.Visible = False
                End If
            End If
            ' The upper length limit is three times one equal share of crlen. Example: crlen =
            ' 100, Delta_x = 5 and n = 3 give (100 - 20) / 3 ≈ 26.67, times 3 = 80.
            max_inlet_len = (crlen - (inlet_num + 1) * Delta_x) / inlet_num
            max_inlet_len *= 3
            max_inlet_wid = crwid - 2 * Delta_z
        Else
            If inlet_num > 2 Then
                Me.PictureBoxZY1.Visible = False
                Me.PictureBoxZY2.Visible = True
                Me.PictureBoxZY3.Visible = False
                Me.PictureBoxZY4.Visible = False
            Else
                If inlet_num > 1 Then
                    Me.PictureBoxZY1.Visible = False
                    Me.PictureBoxZY2.Visible = True
                    Me.PictureBoxZY3.Visible = False
                    Me.PictureBoxZY4.Visible = False
                Else
                    Me.PictureBoxZY1.Visible = True
                    Me.PictureBoxZY2.Visible = False
                    Me.PictureBoxZY3.Visible = False
                    Me.PictureBoxZY4.Visible = False
                End If
            End If
            ' When crlen is not longer, the whole length less two gaps is tripled (crlen = 40 and
            ' Delta_x = 5 give 90). The width limit then becomes one equal share of crwid.
            max_inlet_len = crlen - 2 * Delta_x
            max_inlet_len *= 3
            max_inlet_wid = (crwid - (inlet_num + 1) * Delta_z) / inlet_num
        End If
        ' Implicit Double-to-String conversion writes the unrounded value into the boxes, so a
        ' share such as 80 / 3 shows many decimals.
        inletLen.Text = inlet_len
        inletWid.Text = inlet_wid
        inletLenunit.SelectedIndex = inlet_lunit
        inletwidUnit.SelectedIndex = inlet_wunit
        ' Moves the placement cursor to one gap in from each edge before the first inlet is
        ' placed.
        x = Delta_x : y = Delta_z

        ' Each inlet starts one inlet length plus one gap after the previous one along x (or one
        ' width plus one gap along z), so the last inlet ends one gap short of the far edge. Every
        ' offset unit is set to index 1.
        For i = 0 To inlet_num - 1
            ' Uses the same lngth > wd test as the size split, so the stepping axis always matches
            ' the axis that was divided.
            If lngth > wd Then
                inlet_offx(i) = x : inlet_offz(i) = y
                inlet_offxu(i) = 1 : inlet_offzu(i) = 1
                ' With the first example above, the x offsets are 5, 36.67 and 68.33 and every z
                ' offset is 5. The third inlet ends at 68.33 + 26.67 = 95, leaving the final gap
                ' of 5 to reach 100.
                x = x + inlet_len + Delta_x
            Else
                inlet_offx(i) = x : inlet_offz(i) = y
                inlet_offxu(i) = 1 : inlet_offzu(i) = 1
                ' With the second example, the z offsets are 5, 36.67 and 68.33 and every x offset
                ' stays 5.
                y = y + inlet_wid + Delta_z
            End If
        Next
        ' Scrolls the panel back to its top-left corner so the first offset row is in view after
        ' rows are shown or hidden.
        Panel1.AutoScrollPosition = New System.Drawing.Point(0, 0)

        'asign default offsets to the inlets' offset
        Select Case num
            ' Each case shows the box and unit list for the first num inlets, fills them from the
            ' arrays just built, and hides the rest. A count outside 1 to 6 matches no case, so
            ' the rows stay as they were even though the arrays now hold num entries.
            Case 1
                Label8.Visible = True
                inletOffX1.Visible = True
                inletOffX1unit.Visible = True
                ' Text receives the Double offset through implicit conversion. SelectedIndex
                ' receives the stored unit index, which the loop above always set to 1.
                inletOffX1.Text = inlet_offx(0)
                inletOffX1unit.SelectedIndex = inlet_offxu(0)
                lbl1.Visible = True
                inletOffZ1.Visible = True
                inletOffZ1unit.Visible = True
                inletOffZ1.Text = inlet_offz(0)
                inletOffZ1unit.SelectedIndex = inlet_offzu(0)
                ' Rows two to six are hidden; hiding does not clear their Text, so values from a
                ' larger earlier count remain in the hidden boxes.
                Label9.Visible = False
                inletOffX2.Visible = False
                inletOffX2unit.Visible = False
                lbl2.Visible = False
                inletOffZ2.Visible = False
                inletOffZ2unit.Visible = False
                Label10.Visible = False
                inletOffX3.Visible = False
                inletOffX3unit.Visible = False
                lbl3.Visible = False
                inletOffZ3.Visible = False
                inletOffZ3unit.Visible = False
                Label11.Visible = False
                inletOffX4.Visible = False
                inletOffX4unit.Visible = False
                lbl4.Visible = False
                inletOffZ4.Visible = False
                inletOffZ4unit.Visible = False
                lbl5.Visible = False
                inletOffX5.Visible = False
                inletOffX5unit.Visible = False
                Label23.Visible = False
                inletOffZ5.Visible = False
                inletOffZ5unit.Visible = False
                Label13.Visible = False
                inletOffX6.Visible = False
                inletOffX6unit.Visible = False
                lbl6.Visible = False
                inletOffZ6.Visible = False
                inletOffZ6unit.Visible = False
            ' Rows one and two are filled from array indices 0 and 1, and rows three to six are
            ' hidden.
            Case 2
                Label8.Visible = True
                inletOffX1.Visible = True
                inletOffX1unit.Visible = True
                inletOffX1.Text = inlet_offx(0)
                inletOffX1unit.SelectedIndex = inlet_offxu(0)
                lbl2.Visible = True
                inletOffZ1.Visible = True
                inletOffZ1unit.Visible = True
                inletOffZ1.Text = inlet_offz(0)
                inletOffZ1unit.SelectedIndex = inlet_offzu(0)
                Label9.Visible = True
                inletOffX2.Visible = True
                inletOffX2unit.Visible = True
                inletOffX2.Text = inlet_offx(1)
                inletOffX2unit.SelectedIndex = inlet_offxu(1)
                lbl2.Visible = True
                inletOffZ2.Visible = True
                inletOffZ2unit.Visible = True
                inletOffZ2.Text = inlet_offz(1)
                inletOffZ2unit.SelectedIndex = inlet_offzu(1)
                Label10.Visible = False
                inletOffX3.Visible = False
                inletOffX3unit.Visible = False
                lbl3.Visible = False
                inletOffZ3.Visible = False
                inletOffZ3unit.Visible = False
                Label11.Visible = False
                inletOffX4.Visible = False
                inletOffX4unit.Visible = False
                lbl4.Visible = False
                inletOffZ4.Visible = False
                inletOffZ4unit.Visible = False
                lbl5.Visible = False
                inletOffX5.Visible = False
                inletOffX5unit.Visible = False
                Label23.Visible = False
                inletOffZ5.Visible = False
                inletOffZ5unit.Visible = False
                Label13.Visible = False
                inletOffX6.Visible = False
                inletOffX6unit.Visible = False
                lbl6.Visible = False
                inletOffZ6.Visible = False
                inletOffZ6unit.Visible = False
            ' Rows one to three are filled from indices 0 to 2, and rows four to six are hidden.
            Case 3
                Label8.Visible = True
                inletOffX1.Visible = True
                inletOffX1unit.Visible = True
                inletOffX1.Text = inlet_offx(0)
                inletOffX1unit.SelectedIndex = inlet_offxu(0)
                lbl3.Visible = True
                inletOffZ1.Visible = True
                inletOffZ1unit.Visible = True
                inletOffZ1.Text = inlet_offz(0)
                inletOffZ1unit.SelectedIndex = inlet_offzu(0)
                Label9.Visible = True
                inletOffX2.Visible = True
                inletOffX2unit.Visible = True
                inletOffX2.Text = inlet_offx(1)
                inletOffX2unit.SelectedIndex = inlet_offxu(1)
                lbl2.Visible = True
                inletOffZ2.Visible = True
                inletOffZ2unit.Visible = True
                inletOffZ2.Text = inlet_offz(1)
                inletOffZ2unit.SelectedIndex = inlet_offzu(1)
                Label10.Visible = True
                inletOffX3.Visible = True
                inletOffX3unit.Visible = True
                inletOffX3.Text = inlet_offx(2)
                inletOffX3unit.SelectedIndex = inlet_offxu(2)
                lbl3.Visible = True
                inletOffZ3.Visible = True
                inletOffZ3unit.Visible = True
                inletOffZ3.Text = inlet_offz(2)
                inletOffZ3unit.SelectedIndex = inlet_offzu(2)
                Label11.Visible = False
                inletOffX4.Visible = False
                inletOffX4unit.Visible = False
                lbl4.Visible = False
                inletOffZ4.Visible = False
                inletOffZ4unit.Visible = False
                lbl5.Visible = False
                inletOffX5.Visible = False
                inletOffX5unit.Visible = False
                Label23.Visible = False
                inletOffZ5.Visible = False
                inletOffZ5unit.Visible = False
                Label13.Visible = False
                inletOffX6.Visible = False
                inletOffX6unit.Visible = False
                lbl6.Visible = False
                inletOffZ6.Visible = False
                inletOffZ6unit.Visible = False
            ' Rows one to four are filled from indices 0 to 3, and rows five and six are hidden.
            Case 4
                Label8.Visible = True
                inletOffX1.Visible = True
                inletOffX1unit.Visible = True
                inletOffX1.Text = inlet_offx(0)
                inletOffX1unit.SelectedIndex = inlet_offxu(0)
                lbl4.Visible = True
                inletOffZ1.Visible = True
                inletOffZ1unit.Visible = True
                inletOffZ1.Text = inlet_offz(0)
                inletOffZ1unit.SelectedIndex = inlet_offzu(0)
                Label9.Visible = True
                inletOffX2.Visible = True
                inletOffX2unit.Visible = True
                inletOffX2.Text = inlet_offx(1)
                inletOffX2unit.SelectedIndex = inlet_offxu(1)
                lbl2.Visible = True
                inletOffZ2.Visible = True
                inletOffZ2unit.Visible = True
                inletOffZ2.Text = inlet_offz(1)
                inletOffZ2unit.SelectedIndex = inlet_offzu(1)
                Label10.Visible = True
                inletOffX3.Visible = True
                inletOffX3unit.Visible = True
                inletOffX3.Text = inlet_offx(2)
                inletOffX3unit.SelectedIndex = inlet_offxu(2)
                lbl3.Visible = True
                inletOffZ3.Visible = True
                inletOffZ3unit.Visible = True
                inletOffZ3.Text = inlet_offz(2)
                inletOffZ3unit.SelectedIndex = inlet_offzu(2)
                Label11.Visible = True
                inletOffX4.Visible = True
                inletOffX4unit.Visible = True
                inletOffX4.Text = inlet_offx(3)
                inletOffX4unit.SelectedIndex = inlet_offxu(3)
                lbl4.Visible = True
                inletOffZ4.Visible = True
                inletOffZ4unit.Visible = True
                inletOffZ4.Text = inlet_offz(3)
                inletOffZ4unit.SelectedIndex = inlet_offzu(3)
                lbl5.Visible = False
                inletOffX5.Visible = False
                inletOffX5unit.Visible = False
                Label23.Visible = False
                inletOffZ5.Visible = False
                inletOffZ5unit.Visible = False
                Label13.Visible = False
                inletOffX6.Visible = False
                inletOffX6unit.Visible = False
                lbl6.Visible = False
                inletOffZ6.Visible = False
                inletOffZ6unit.Visible = False
            ' Rows one to five are filled from indices 0 to 4, and only row six is hidden.
            Case 5
                Label8.Visible = True
                inletOffX1.Visible = True
                inletOffX1unit.Visible = True
                inletOffX1.Text = inlet_offx(0)
                inletOffX1unit.SelectedIndex = inlet_offxu(0)
                lbl5.Visible = True
                inletOffZ1.Visible = True
                inletOffZ1unit.Visible = True
                inletOffZ1.Text = inlet_offz(0)
                inletOffZ1unit.SelectedIndex = inlet_offzu(0)
                Label9.Visible = True
                inletOffX2.Visible = True
                inletOffX2unit.Visible = True
                inletOffX2.Text = inlet_offx(1)
                inletOffX2unit.SelectedIndex = inlet_offxu(1)
                lbl2.Visible = True
                inletOffZ2.Visible = True
                inletOffZ2unit.Visible = True
                inletOffZ2.Text = inlet_offz(1)
                inletOffZ2unit.SelectedIndex = inlet_offzu(1)
                Label10.Visible = True
                inletOffX3.Visible = True
                inletOffX3unit.Visible = True
                inletOffX3.Text = inlet_offx(2)
                inletOffX3unit.SelectedIndex = inlet_offxu(2)
                lbl3.Visible = True
                inletOffZ3.Visible = True
                inletOffZ3unit.Visible = True
                inletOffZ3.Text = inlet_offz(2)
                inletOffZ3unit.SelectedIndex = inlet_offzu(2)
                Label11.Visible = True
                inletOffX4.Visible = True
                inletOffX4unit.Visible = True
                inletOffX4.Text = inlet_offx(3)
                inletOffX4unit.SelectedIndex = inlet_offxu(3)
                lbl4.Visible = True
                inletOffZ4.Visible = True
                inletOffZ4unit.Visible = True
                inletOffZ4.Text = inlet_offz(3)
                inletOffZ4unit.SelectedIndex = inlet_offzu(3)
                lbl5.Visible = True
                inletOffX5.Visible = True
                inletOffX5unit.Visible = True
                inletOffX5.Text = inlet_offx(4)
                inletOffX5unit.SelectedIndex = inlet_offxu(4)
                Label23.Visible = True
                inletOffZ5.Visible = True
                inletOffZ5unit.Visible = True
                inletOffZ5.Text = inlet_offz(4)
                inletOffZ5unit.SelectedIndex = inlet_offzu(4)
                Label13.Visible = False
                inletOffX6.Visible = False
                inletOffX6unit.Visible = False
                lbl6.Visible = False
                inletOffZ6.Visible = False
                inletOffZ6unit.Visible = False

            ' With six inlets every row is shown and filled from indices 0 to 5, so this case
            ' hides nothing.
            Case 6
                Label8.Visible = True
                inletOffX1.Visible = True
                inletOffX1unit.Visible = True
                inletOffX1.Text = inlet_offx(0)
                inletOffX1unit.SelectedIndex = inlet_offxu(0)
                lbl6.Visible = True
                inletOffZ1.Visible = True
                inletOffZ1unit.Visible = True
                inletOffZ1.Text = inlet_offz(0)
                inletOffZ1unit.SelectedIndex = inlet_offzu(0)
                Label9.Visible = True
                inletOffX2.Visible = True
                inletOffX2unit.Visible = True
                inletOffX2.Text = inlet_offx(1)
                inletOffX2unit.SelectedIndex = inlet_offxu(1)
                lbl2.Visible = True
                inletOffZ2.Visible = True
                inletOffZ2unit.Visible = True
                inletOffZ2.Text = inlet_offz(1)
                inletOffZ2unit.SelectedIndex = inlet_offzu(1)
                Label10.Visible = True
                inletOffX3.Visible = True
                inletOffX3unit.Visible = True
                inletOffX3.Text = inlet_offx(2)
                inletOffX3unit.SelectedIndex = inlet_offxu(2)
                lbl3.Visible = True
                inletOffZ3.Visible = True
                inletOffZ3unit.Visible = True
                inletOffZ3.Text = inlet_offz(2)
                inletOffZ3unit.SelectedIndex = inlet_offzu(2)
                Label11.Visible = True
                inletOffX4.Visible = True
                inletOffX4unit.Visible = True
                inletOffX4.Text = inlet_offx(3)
                inletOffX4unit.SelectedIndex = inlet_offxu(3)
                lbl4.Visible = True
                inletOffZ4.Visible = True
                inletOffZ4unit.Visible = True
                inletOffZ4.Text = inlet_offz(3)
                inletOffZ4unit.SelectedIndex = inlet_offzu(3)
                lbl5.Visible = True
                inletOffX5.Visible = True
                inletOffX5unit.Visible = True
                inletOffX5.Text = inlet_offx(4)
                inletOffX5unit.SelectedIndex = inlet_offxu(4)
                Label23.Visible = True
                inletOffZ5.Visible = True
                inletOffZ5unit.Visible = True
                inletOffZ5.Text = inlet_offz(4)
                inletOffZ5unit.SelectedIndex = inlet_offzu(4)
                Label13.Visible = True
                inletOffX6.Visible = True
                inletOffX6unit.Visible = True
                inletOffX6.Text = inlet_offx(5)
                inletOffX6unit.SelectedIndex = inlet_offxu(5)
                lbl6.Visible = True
                inletOffZ6.Visible = True
                inletOffZ6unit.Visible = True
                inletOffZ6.Text = inlet_offz(5)
                inletOffZ6unit.SelectedIndex = inlet_offzu(5)
        End Select
    End Sub
End Class
