Imports System.Drawing.Drawing2D
Imports Welvoro.CoolSim

Partial Public Class CracRSDimYZForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Handles a change in the inlet count. It rewrites the shared inlet size, unit and offset data
    ''' in CracInletSpeciModule with an even default layout, then updates the diagram and the
    ''' per-inlet offset fields. Any sizes or offsets entered before are replaced.
    ''' </summary>
    Private Sub inletNum_valuechanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles inletNum.ValueChanged
        ' Does nothing while flag is False, so setting inletNum.Value then leaves the module data
        ' and the fields untouched.
        If flag Then
            ' Loop index over array slots 0 to inlet_num - 1, so slot inlet_ind holds inlet
            ' inlet_ind + 1.
            Dim inlet_ind As Integer
            ' Holds the new count for this call. It is copied into CracInletSpeciModule.inlet_num
            ' and sets the ReDim bounds and the Select Case that picks which offset rows are
            ' shown.
            Dim inlet_num As Integer
            Dim crx As Double
            Dim cry As Double
            ' crlen and crwid are compared once for the default sizes and again inside the offset
            ' loop. Both steps therefore use the same orientation, and the offsets advance along
            ' the same axis that the sizes were spread over.
            Dim crlen As Double
            Dim crwid As Double
            ' Local copies of the unit dimensions. Nothing in this handler writes crlen or crwid,
            ' so these stay equal to the module values that are read again further down.
            crx = CracInletSpeciModule.crx
            cry = CracInletSpeciModule.cry
            crlen = CracInletSpeciModule.crlen
            crwid = CracInletSpeciModule.crwid
            Dim item1 As New ListViewItem
            ' The count goes through the control's Text and an implicit conversion to Integer, so
            ' inlet_num is a whole number even though Value is Decimal.
            inletNum.Text = inletNum.Value
            ' With Value 3, Text becomes "3" and inlet_num becomes 3, so the stored count is the
            ' one the control now displays.
            inlet_num = inletNum.Text
            ' The module count is set before the sizes and limits are computed, because those
            ' formulas read CracInletSpeciModule.inlet_num rather than the local copy.
            CracInletSpeciModule.inlet_num = inlet_num
            ' ReDim without Preserve clears all four arrays. An upper bound of inlet_num gives
            ' inlet_num + 1 slots, but only slots 0 to inlet_num - 1 are filled below, with slot k
            ' - 1 holding inlet k.
            ReDim CracInletSpeciModule.inlet_offx(inlet_num)
            ' The unit arrays are sized in step with the offset arrays. Slot k of inlet_offxu and
            ' inlet_offzu holds the unit index for the offset in the same slot of inlet_offx and
            ' inlet_offz.
            ReDim CracInletSpeciModule.inlet_offxu(inlet_num)
            ReDim CracInletSpeciModule.inlet_offz(inlet_num)
            ReDim CracInletSpeciModule.inlet_offzu(inlet_num)
            ' Inlets are spread along the longer side, and a square unit takes the Else path,
            ' spreading them along the width. Along that side, n inlets share the length left
            ' after n + 1 gaps. Across it, each inlet keeps one gap on each edge. For example,
            ' with crlen 2.0, Delta_x 0.1 and 3 inlets, the length is (2.0 - 4 × 0.1) / 3 ≈ 0.533.
            If crlen > crwid Then
                ' With inlet_num 0, this Double division gives Infinity or NaN rather than
                ' throwing. Once n + 1 gaps exceed the side, the length comes out negative.
                CracInletSpeciModule.inlet_len = (crlen - (CracInletSpeciModule.inlet_num + 1) * Delta_x) / (CracInletSpeciModule.inlet_num)
                ' Across the long side, each inlet fills the width less one gap per edge, whatever
                ' the count. With crwid 0.6 and Delta_z 0.1 this is 0.4. For one inlet the along
                ' formula also gives crlen - 2 × Delta_x, so a lone inlet gets one gap on every
                ' edge.
                CracInletSpeciModule.inlet_wid = crwid - (2 * Delta_z)
            Else
                ' In this branch the roles swap: the length is fixed at crlen less two gaps, and
                ' the width is shared. For example, crlen 1.0, crwid 1.2 and both gaps 0.1 give a
                ' length of 0.8.
                CracInletSpeciModule.inlet_len = crlen - (2 * Delta_x)
                ' Continuing that example with 2 inlets, the width is (1.2 - 3 × 0.1) / 2 = 0.45.
                ' The zero-count and too-many-gaps results of the other branch apply here too. For
                ' example, crwid 0.3 with 3 inlets gives (0.3 - 0.4) / 3 ≈ -0.033.
                CracInletSpeciModule.inlet_wid = (crwid - (CracInletSpeciModule.inlet_num + 1) * Delta_z) / (CracInletSpeciModule.inlet_num)
            End If

            ' The sizes have just been recomputed, so their units are reset to index 1 together
            ' with them.
            CracInletSpeciModule.inlet_lunit = 1
            CracInletSpeciModule.inlet_wunit = 1

            ' Both orientations choose the same picture: PictureBox1 for one inlet and PictureBox2
            ' for two or more. PictureBox3 to PictureBox6 are always hidden here.
            If CracInletSpeciModule.crlen > CracInletSpeciModule.crwid Then
                ' Counts of 3 or more land here.
                If CracInletSpeciModule.inlet_num > 2 Then
                    PictureBox1.Visible = False
                    PictureBox2.Visible = True
                    PictureBox3.Visible = False
                    PictureBox4.Visible = False
                    PictureBox5.Visible = False
                    PictureBox6.Visible = False
                Else
                    ' Only a count of exactly 2 reaches this test as true. Its result matches the
                    ' branch above.
                    If CracInletSpeciModule.inlet_num > 1 Then
                        PictureBox1.Visible = False
                        PictureBox2.Visible = True
                        PictureBox3.Visible = False
                        PictureBox4.Visible = False
                        PictureBox5.Visible = False
                        PictureBox6.Visible = False
                    Else
                        ' A count of 1 lands here, and so does 0 or below, so those counts also
                        ' show PictureBox1.
                        PictureBox1.Visible = True
                        PictureBox2.Visible = False
                        PictureBox3.Visible = False
                        PictureBox4.Visible = False
                        PictureBox5.Visible = False
                        PictureBox6.Visible = False
                    End If
                End If
                ' The limits use the same formulas as the default sizes above, so the default size
                ' always equals the largest size that still keeps every gap.
                max_inlet_len = (CracInletSpeciModule.crlen - (CracInletSpeciModule.inlet_num + 1) * Delta_x) / (CracInletSpeciModule.inlet_num)
                max_inlet_wid = CracInletSpeciModule.crwid - (2 * Delta_z)
            Else
                ' Here the width is at least the length. The picture choice repeats the branch
                ' above, so only the limits differ by orientation.
                If CracInletSpeciModule.inlet_num > 2 Then
                    PictureBox1.Visible = False
                    PictureBox2.Visible = True
                    PictureBox3.Visible = False
                    PictureBox4.Visible = False
                    PictureBox5.Visible = False
                    PictureBox6.Visible = False
                Else
                    If CracInletSpeciModule.inlet_num > 1 Then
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
                ' The length limit is the fixed across-size, and the width limit is the shared
                ' along-size, matching the Else branch of the default sizes. With the earlier
                ' example of crlen 1.0, crwid 1.2, gaps 0.1 and 2 inlets, the limits are 0.8 and
                ' 0.45.
                max_inlet_len = CracInletSpeciModule.crlen - (2 * Delta_x)
                max_inlet_wid = (CracInletSpeciModule.crwid - (CracInletSpeciModule.inlet_num + 1) * Delta_z) / (CracInletSpeciModule.inlet_num)
            End If

            ' The Double goes to text by implicit conversion with the current culture and no
            ' rounding, so a size such as 1.6 / 3 shows all of its digits.
            inletLen.Text = CracInletSpeciModule.inlet_len
            ' Both size fields are overwritten, so a typed size is lost even if the count later
            ' returns to its old value.
            inletWid.Text = CracInletSpeciModule.inlet_wid
            ' Index 1 must exist in both unit combos. A shorter list makes SelectedIndex throw
            ' ArgumentOutOfRangeException.
            inletLenunit.SelectedIndex = CracInletSpeciModule.inlet_lunit
            inletwidUnit.SelectedIndex = CracInletSpeciModule.inlet_wunit

            ' Offsets start one gap in from the edge. Along the spread axis, each next inlet moves
            ' by one inlet size plus one gap, while the other axis stays at its single gap. With
            ' the numbers above, the x offsets are 0.1, 0.733 and 1.367, and the last inlet ends
            ' at 1.9, leaving the final 0.1 gap up to crlen.
            Dim tempx As Double = Delta_x
            ' Only one of tempx and tempz advances, chosen by orientation, so every offset on the
            ' other axis stays at its single gap.
            Dim tempz As Double = Delta_z
            ' With inlet_num 0 or below the loop does not run, and the arrays keep the zeros left
            ' by ReDim.
            For inlet_ind = 0 To CracInletSpeciModule.inlet_num - 1
                If crlen > crwid Then
                    ' Each offset is where an inlet starts, measured from the edge. It is written
                    ' before tempx advances, so inlet 1 starts at Delta_x.
                    CracInletSpeciModule.inlet_offx(inlet_ind) = tempx
                    CracInletSpeciModule.inlet_offz(inlet_ind) = tempz
                    ' Every offset unit is reset to index 1, matching the size units.
                    CracInletSpeciModule.inlet_offxu(inlet_ind) = 1
                    CracInletSpeciModule.inlet_offzu(inlet_ind) = 1
                    ' Adds this inlet's length and the gap after it. Since inlet_len is (crlen -
                    ' (n + 1) × Delta_x) / n, tempx equals crlen after n steps. For example, 0.1 +
                    ' 3 × (0.533 + 0.1) ≈ 2.0.
                    tempx = tempx + CracInletSpeciModule.inlet_len + Delta_x
                Else
                    ' This branch writes the offsets the same way but steps along z instead of x.
                    CracInletSpeciModule.inlet_offx(inlet_ind) = tempx
                    CracInletSpeciModule.inlet_offz(inlet_ind) = tempz
                    CracInletSpeciModule.inlet_offxu(inlet_ind) = 1
                    CracInletSpeciModule.inlet_offzu(inlet_ind) = 1
                    ' With the earlier example of 2 inlets 0.45 wide and Delta_z 0.1, the z
                    ' offsets are 0.1 and 0.65. The second inlet ends at 1.1, leaving the last 0.1
                    ' gap up to crwid 1.2, and every x offset stays 0.1.
                    tempz = tempz + CracInletSpeciModule.inlet_wid + Delta_z
                End If
            Next

            ' Scrolls Panel1 back to the top before rows are shown or hidden, so the first inlet's
            ' fields are in view.
            Panel1.AutoScrollPosition = New Point(0, 0)
            ' Each case shows the X and Z offset rows for inlets 1 to inlet_num and hides the
            ' rest, with row k reading array slot k - 1. A count outside 1 to 6 matches no case
            ' and leaves every field as it was, even though the arrays have already been rebuilt.
            Select Case inlet_num
                ' Only the first inlet's rows are shown. Rows 2 to 6 are hidden below without
                ' their Text or unit being touched, so they keep whatever they held before.
                Case 1
                    Label8.Visible = True
                    ' For each row, the label, the value field and the unit combo are shown or
                    ' hidden together.
                    inletOffX1.Visible = True
                    inletOffX1unit.Visible = True
                    ' The Double is turned into text by implicit conversion, so it is formatted
                    ' with the current culture.
                    inletOffX1.Text = CracInletSpeciModule.inlet_offx(0)
                    ' The unit index comes out as 1 here, because the loop has just reset every
                    ' offset unit. Index 1 must therefore exist in this combo, as it must in the
                    ' size unit combos.
                    inletOffX1unit.SelectedIndex = CracInletSpeciModule.inlet_offxu(0)
                    ' Label heads the Z row of inlet 1. The other rows pair Label8 to Label13 with
                    ' the X rows of inlets 1 to 6, and Label20 to Label24 with the Z rows of
                    ' inlets 2 to 6.
                    Label.Visible = True
                    inletOffZ1.Visible = True
                    inletOffZ1unit.Visible = True
                    inletOffZ1.Text = CracInletSpeciModule.inlet_offz(0)
                    ' The Z row is filled from inlet_offz and inlet_offzu in the same way the X
                    ' row reads inlet_offx and inlet_offxu.
                    inletOffZ1unit.SelectedIndex = CracInletSpeciModule.inlet_offzu(0)

                    ' From here down, every row above the count is hidden, X and Z alike.
                    Label9.Visible = False
                    inletOffX2.Visible = False
                    inletOffX2unit.Visible = False

                    Label20.Visible = False
                    inletOffZ2.Visible = False
                    inletOffZ2unit.Visible = False

                    Label10.Visible = False
                    inletOffX3.Visible = False
                    inletOffX3unit.Visible = False

                    Label21.Visible = False
                    inletOffZ3.Visible = False
                    inletOffZ3unit.Visible = False

                    Label11.Visible = False
                    inletOffX4.Visible = False
                    inletOffX4unit.Visible = False

                    Label22.Visible = False
                    inletOffZ4.Visible = False
                    inletOffZ4unit.Visible = False

                    Label12.Visible = False
                    inletOffX5.Visible = False
                    inletOffX5unit.Visible = False

                    Label23.Visible = False
                    inletOffZ5.Visible = False
                    inletOffZ5unit.Visible = False

                    Label13.Visible = False
                    inletOffX6.Visible = False
                    inletOffX6unit.Visible = False

                    Label24.Visible = False
                    inletOffZ6.Visible = False
                    inletOffZ6unit.Visible = False
                ' Each later case repeats the one before and shows one more row. A count of n
                ' therefore reads only array slots 0 to n - 1, all of which lie inside the bounds
                ' set by ReDim.
                Case 2
                    Label8.Visible = True
                    inletOffX1.Visible = True
                    inletOffX1unit.Visible = True
                    inletOffX1.Text = CracInletSpeciModule.inlet_offx(0)
                    inletOffX1unit.SelectedIndex = CracInletSpeciModule.inlet_offxu(0)
                    Label.Visible = True
                    inletOffZ1.Visible = True
                    inletOffZ1unit.Visible = True
                    inletOffZ1.Text = CracInletSpeciModule.inlet_offz(0)
                    inletOffZ1unit.SelectedIndex = CracInletSpeciModule.inlet_offzu(0)

                    Label9.Visible = True
                    inletOffX2.Visible = True
                    inletOffX2unit.Visible = True
                    ' Row 2 reads slot 1, following the rule that row k reads slot k - 1.
                    inletOffX2.Text = CracInletSpeciModule.inlet_offx(1)
                    inletOffX2unit.SelectedIndex = CracInletSpeciModule.inlet_offxu(1)

                    Label20.Visible = True
                    inletOffZ2.Visible = True
                    inletOffZ2unit.Visible = True
                    inletOffZ2.Text = CracInletSpeciModule.inlet_offz(1)
                    inletOffZ2unit.SelectedIndex = CracInletSpeciModule.inlet_offzu(1)

                    ' Rows 3 to 6 are hidden, leaving only the two rows that match the count.
                    Label10.Visible = False
                    inletOffX3.Visible = False
                    inletOffX3unit.Visible = False

                    Label21.Visible = False
                    inletOffZ3.Visible = False
                    inletOffZ3unit.Visible = False

                    Label11.Visible = False
                    inletOffX4.Visible = False
                    inletOffX4unit.Visible = False

                    Label22.Visible = False
                    inletOffZ4.Visible = False
                    inletOffZ4unit.Visible = False

                    Label12.Visible = False
                    inletOffX5.Visible = False
                    inletOffX5unit.Visible = False

                    Label23.Visible = False
                    inletOffZ5.Visible = False
                    inletOffZ5unit.Visible = False

                    Label13.Visible = False
                    inletOffX6.Visible = False
                    inletOffX6unit.Visible = False

                    Label24.Visible = False
                    inletOffZ6.Visible = False
                    inletOffZ6unit.Visible = False
                ' Three rows are shown, reading slots 0 to 2. In the three-inlet example along a
                ' 2.0 length, they show x offsets of about 0.1, 0.733 and 1.367.
                Case 3
                    Label8.Visible = True
                    inletOffX1.Visible = True
                    inletOffX1unit.Visible = True
                    inletOffX1.Text = CracInletSpeciModule.inlet_offx(0)
                    inletOffX1unit.SelectedIndex = CracInletSpeciModule.inlet_offxu(0)
                    Label.Visible = True
                    inletOffZ1.Visible = True
                    inletOffZ1unit.Visible = True
                    inletOffZ1.Text = CracInletSpeciModule.inlet_offz(0)
                    inletOffZ1unit.SelectedIndex = CracInletSpeciModule.inlet_offzu(0)

                    Label9.Visible = True
                    inletOffX2.Visible = True
                    inletOffX2unit.Visible = True
                    inletOffX2.Text = CracInletSpeciModule.inlet_offx(1)
                    inletOffX2unit.SelectedIndex = CracInletSpeciModule.inlet_offxu(1)

                    Label20.Visible = True
                    inletOffZ2.Visible = True
                    inletOffZ2unit.Visible = True
                    inletOffZ2.Text = CracInletSpeciModule.inlet_offz(1)
                    inletOffZ2unit.SelectedIndex = CracInletSpeciModule.inlet_offzu(1)

                    Label10.Visible = True
                    inletOffX3.Visible = True
                    inletOffX3unit.Visible = True
                    ' Row 3's X field reads slot 2, the third inlet's offset.
                    inletOffX3.Text = CracInletSpeciModule.inlet_offx(2)
                    inletOffX3unit.SelectedIndex = CracInletSpeciModule.inlet_offxu(2)

                    Label21.Visible = True
                    inletOffZ3.Visible = True
                    inletOffZ3unit.Visible = True
                    inletOffZ3.Text = CracInletSpeciModule.inlet_offz(2)
                    inletOffZ3unit.SelectedIndex = CracInletSpeciModule.inlet_offzu(2)

                    Label11.Visible = False
                    inletOffX4.Visible = False
                    inletOffX4unit.Visible = False

                    Label22.Visible = False
                    inletOffZ4.Visible = False
                    inletOffZ4unit.Visible = False

                    Label12.Visible = False
                    inletOffX5.Visible = False
                    inletOffX5unit.Visible = False

                    Label23.Visible = False
                    inletOffZ5.Visible = False
                    inletOffZ5unit.Visible = False

                    Label13.Visible = False
                    inletOffX6.Visible = False
                    inletOffX6unit.Visible = False

                    Label24.Visible = False
                    inletOffZ6.Visible = False
                    inletOffZ6unit.Visible = False
                ' Four rows are shown, reading slots 0 to 3. Rows 5 and 6 are hidden at the end of
                ' this case.
                Case 4
                    Label8.Visible = True
                    inletOffX1.Visible = True
                    inletOffX1unit.Visible = True
                    inletOffX1.Text = CracInletSpeciModule.inlet_offx(0)
                    inletOffX1unit.SelectedIndex = CracInletSpeciModule.inlet_offxu(0)
                    Label.Visible = True
                    inletOffZ1.Visible = True
                    inletOffZ1unit.Visible = True
                    inletOffZ1.Text = CracInletSpeciModule.inlet_offz(0)
                    inletOffZ1unit.SelectedIndex = CracInletSpeciModule.inlet_offzu(0)

                    Label9.Visible = True
                    inletOffX2.Visible = True
                    inletOffX2unit.Visible = True
                    inletOffX2.Text = CracInletSpeciModule.inlet_offx(1)
                    inletOffX2unit.SelectedIndex = CracInletSpeciModule.inlet_offxu(1)

                    Label20.Visible = True
                    inletOffZ2.Visible = True
                    inletOffZ2unit.Visible = True
                    inletOffZ2.Text = CracInletSpeciModule.inlet_offz(1)
                    inletOffZ2unit.SelectedIndex = CracInletSpeciModule.inlet_offzu(1)

                    Label10.Visible = True
                    inletOffX3.Visible = True
                    inletOffX3unit.Visible = True
                    inletOffX3.Text = CracInletSpeciModule.inlet_offx(2)
                    inletOffX3unit.SelectedIndex = CracInletSpeciModule.inlet_offxu(2)

                    Label21.Visible = True
                    inletOffZ3.Visible = True
                    inletOffZ3unit.Visible = True
                    inletOffZ3.Text = CracInletSpeciModule.inlet_offz(2)
                    inletOffZ3unit.SelectedIndex = CracInletSpeciModule.inlet_offzu(2)

                    Label11.Visible = True
                    inletOffX4.Visible = True
                    inletOffX4unit.Visible = True
                    ' Row 4 reads slot 3, the last slot filled for a count of 4.
                    inletOffX4.Text = CracInletSpeciModule.inlet_offx(3)
                    inletOffX4unit.SelectedIndex = CracInletSpeciModule.inlet_offxu(3)

                    Label22.Visible = True
                    inletOffZ4.Visible = True
                    inletOffZ4unit.Visible = True
                    inletOffZ4.Text = CracInletSpeciModule.inlet_offz(3)
                    inletOffZ4unit.SelectedIndex = CracInletSpeciModule.inlet_offzu(3)

                    Label12.Visible = False
                    inletOffX5.Visible = False
                    inletOffX5unit.Visible = False

                    Label23.Visible = False
                    inletOffZ5.Visible = False
                    inletOffZ5unit.Visible = False

                    Label13.Visible = False
                    inletOffX6.Visible = False
                    inletOffX6unit.Visible = False

                    Label24.Visible = False
                    inletOffZ6.Visible = False
                    inletOffZ6unit.Visible = False
                ' Five rows are shown, reading slots 0 to 4. Only row 6 is hidden.
                Case 5
                    Label8.Visible = True
                    inletOffX1.Visible = True
                    inletOffX1unit.Visible = True
                    inletOffX1.Text = CracInletSpeciModule.inlet_offx(0)
                    inletOffX1unit.SelectedIndex = CracInletSpeciModule.inlet_offxu(0)
                    Label.Visible = True
                    inletOffZ1.Visible = True
                    inletOffZ1unit.Visible = True
                    inletOffZ1.Text = CracInletSpeciModule.inlet_offz(0)
                    inletOffZ1unit.SelectedIndex = CracInletSpeciModule.inlet_offzu(0)

                    Label9.Visible = True
                    inletOffX2.Visible = True
                    inletOffX2unit.Visible = True
                    inletOffX2.Text = CracInletSpeciModule.inlet_offx(1)
                    inletOffX2unit.SelectedIndex = CracInletSpeciModule.inlet_offxu(1)

                    Label20.Visible = True
                    inletOffZ2.Visible = True
                    inletOffZ2unit.Visible = True
                    inletOffZ2.Text = CracInletSpeciModule.inlet_offz(1)
                    inletOffZ2unit.SelectedIndex = CracInletSpeciModule.inlet_offzu(1)

                    Label10.Visible = True
                    inletOffX3.Visible = True
                    inletOffX3unit.Visible = True
                    inletOffX3.Text = CracInletSpeciModule.inlet_offx(2)
                    inletOffX3unit.SelectedIndex = CracInletSpeciModule.inlet_offxu(2)

                    Label21.Visible = True
                    inletOffZ3.Visible = True
                    inletOffZ3unit.Visible = True
                    inletOffZ3.Text = CracInletSpeciModule.inlet_offz(2)
                    inletOffZ3unit.SelectedIndex = CracInletSpeciModule.inlet_offzu(2)

                    Label11.Visible = True
                    inletOffX4.Visible = True
                    inletOffX4unit.Visible = True
                    inletOffX4.Text = CracInletSpeciModule.inlet_offx(3)
                    inletOffX4unit.SelectedIndex = CracInletSpeciModule.inlet_offxu(3)

                    Label22.Visible = True
                    inletOffZ4.Visible = True
                    inletOffZ4unit.Visible = True
                    inletOffZ4.Text = CracInletSpeciModule.inlet_offz(3)
                    inletOffZ4unit.SelectedIndex = CracInletSpeciModule.inlet_offzu(3)

                    Label12.Visible = True
                    inletOffX5.Visible = True
                    inletOffX5unit.Visible = True
                    inletOffX5.Text = CracInletSpeciModule.inlet_offx(4)
                    inletOffX5unit.SelectedIndex = CracInletSpeciModule.inlet_offxu(4)

                    Label23.Visible = True
                    inletOffZ5.Visible = True
                    inletOffZ5unit.Visible = True
                    ' Row 5's Z field reads slot 4. In the lengthwise layout it holds Delta_z like
                    ' every other z offset, and in the widthwise layout it holds the fifth step
                    ' along z.
                    inletOffZ5.Text = CracInletSpeciModule.inlet_offz(4)
                    inletOffZ5unit.SelectedIndex = CracInletSpeciModule.inlet_offzu(4)

                    Label13.Visible = False
                    inletOffX6.Visible = False
                    inletOffX6unit.Visible = False

                    Label24.Visible = False
                    inletOffZ6.Visible = False
                    inletOffZ6unit.Visible = False
                ' The largest count that has rows. All twelve offset rows are shown and nothing is
                ' hidden, so the form offers X and Z rows for at most six inlets.
                Case 6
                    Label8.Visible = True
                    inletOffX1.Visible = True
                    inletOffX1unit.Visible = True
                    inletOffX1.Text = CracInletSpeciModule.inlet_offx(0)
                    inletOffX1unit.SelectedIndex = CracInletSpeciModule.inlet_offxu(0)
                    Label.Visible = True
                    inletOffZ1.Visible = True
                    inletOffZ1unit.Visible = True
                    inletOffZ1.Text = CracInletSpeciModule.inlet_offz(0)
                    inletOffZ1unit.SelectedIndex = CracInletSpeciModule.inlet_offzu(0)

                    Label9.Visible = True
                    inletOffX2.Visible = True
                    inletOffX2unit.Visible = True
                    inletOffX2.Text = CracInletSpeciModule.inlet_offx(1)
                    inletOffX2unit.SelectedIndex = CracInletSpeciModule.inlet_offxu(1)

                    Label20.Visible = True
                    inletOffZ2.Visible = True
                    inletOffZ2unit.Visible = True
                    inletOffZ2.Text = CracInletSpeciModule.inlet_offz(1)
                    inletOffZ2unit.SelectedIndex = CracInletSpeciModule.inlet_offzu(1)

                    Label10.Visible = True
                    inletOffX3.Visible = True
                    inletOffX3unit.Visible = True
                    inletOffX3.Text = CracInletSpeciModule.inlet_offx(2)
                    inletOffX3unit.SelectedIndex = CracInletSpeciModule.inlet_offxu(2)

                    Label21.Visible = True
                    inletOffZ3.Visible = True
                    inletOffZ3unit.Visible = True
                    inletOffZ3.Text = CracInletSpeciModule.inlet_offz(2)
                    inletOffZ3unit.SelectedIndex = CracInletSpeciModule.inlet_offzu(2)

                    Label11.Visible = True
                    inletOffX4.Visible = True
                    inletOffX4unit.Visible = True
                    inletOffX4.Text = CracInletSpeciModule.inlet_offx(3)
                    inletOffX4unit.SelectedIndex = CracInletSpeciModule.inlet_offxu(3)

                    Label22.Visible = True
                    inletOffZ4.Visible = True
                    inletOffZ4unit.Visible = True
                    inletOffZ4.Text = CracInletSpeciModule.inlet_offz(3)
                    inletOffZ4unit.SelectedIndex = CracInletSpeciModule.inlet_offzu(3)

                    Label12.Visible = True
                    inletOffX5.Visible = True
                    inletOffX5unit.Visible = True
                    inletOffX5.Text = CracInletSpeciModule.inlet_offx(4)
                    inletOffX5unit.SelectedIndex = CracInletSpeciModule.inlet_offxu(4)

                    Label23.Visible = True
                    inletOffZ5.Visible = True
                    inletOffZ5unit.Visible = True
                    inletOffZ5.Text = CracInletSpeciModule.inlet_offz(4)
                    inletOffZ5unit.SelectedIndex = CracInletSpeciModule.inlet_offzu(4)

                    Label13.Visible = True
                    inletOffX6.Visible = True
                    inletOffX6unit.Visible = True
                    ' Slot 5 is the last filled slot. With inlet_num 6 the array has seven slots,
                    ' and slot 6 stays at zero and has no row.
                    inletOffX6.Text = CracInletSpeciModule.inlet_offx(5)
                    inletOffX6unit.SelectedIndex = CracInletSpeciModule.inlet_offxu(5)

                    Label24.Visible = True
                    inletOffZ6.Visible = True
                    inletOffZ6unit.Visible = True
                    ' The last Z field is filled the same way as the others, with its unit set to
                    ' the reset index 1.
                    inletOffZ6.Text = CracInletSpeciModule.inlet_offz(5)
                    inletOffZ6unit.SelectedIndex = CracInletSpeciModule.inlet_offzu(5)
            End Select
        End If
    End Sub
End Class
