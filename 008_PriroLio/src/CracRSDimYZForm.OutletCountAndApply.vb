Imports Welvoro.RSFLib

Partial Public Class CracRSDimYZForm
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Recomputes the whole outlet layout from the count box. The count goes to the module, the
    ''' four offset arrays are recreated and outlet sizes are worked out along the longer side of
    ''' the unit. Then one diagram is chosen, the size and unit boxes are refilled, default offsets
    ''' are laid out in one evenly spaced row, and one offset row is shown per outlet. Any offsets
    ''' or units typed for the earlier count are replaced by these defaults on every change.
    ''' </summary>
    Private Sub outletNum_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles outletNum.ValueChanged

        ' When flag is False, the handler changes neither module state nor any control, so count
        ' changes made then are ignored entirely.
        If Me.flag Then
            ' The orientation tests in the sizing step and in the offset loop read these local
            ' copies of crlen and crwid. The diagram branch and the max_ fields read the module
            ' fields directly instead.
            Dim crx As Double = CracInletSpeciModule.crx, cry As Double = CracInletSpeciModule.cry, crlen As Double = CracInletSpeciModule.crlen, crwid As Double = CracInletSpeciModule.crwid, inum As Integer
            Dim item As New ListViewItem
            With Me
                ' Convert.ToInt32 rounds a fractional Decimal to the nearest integer, with halves
                ' going to the even one.
                inum = Convert.ToInt32(.outletNum.Value)
                ' This is stored before the sizing formulas, which read outlet_num rather than
                ' inum.
                CracInletSpeciModule.outlet_num = inum
                ' ReDim without Preserve drops all earlier offsets, so positions entered for the
                ' previous count are lost. The upper bound is inum, which gives inum + 1 elements.
                ReDim CracInletSpeciModule.outlet_offx(inum)
                ' The three arrays resized here take the same upper bound as outlet_offx, so index
                ' k in all four arrays refers to outlet k + 1.
                ReDim CracInletSpeciModule.outlet_offxu(inum)
                ReDim CracInletSpeciModule.outlet_offz(inum)
                ReDim CracInletSpeciModule.outlet_offzu(inum)

                ' Division by outlet_num is Double division, so a count of 0 gives infinity or NaN
                ' instead of raising an exception. Whenever the n+1 gaps reach the full side, the
                ' size comes out zero or negative.
                If crlen > crwid Then
                    ' Along the longer side, n outlets share the length with n+1 equal gaps of
                    ' Delta_x: one at each end and one between each pair. For example, crlen 2.0,
                    ' Delta_x 0.1 and three outlets give (2.0 − 4 × 0.1) / 3 ≈ 0.533 each. Across
                    ' the unit, the outlet fills the width less a Delta_z margin on each side.
                    CracInletSpeciModule.outlet_len = (crlen - (CracInletSpeciModule.outlet_num + 1) * Me.Delta_x) / CracInletSpeciModule.outlet_num
                    ' For example, crwid 0.8 with Delta_z 0.05 gives 0.8 − 0.1 = 0.7, whatever the
                    ' count.
                    CracInletSpeciModule.outlet_wid = crwid - 2.0# * Me.Delta_z
                Else
                    ' The test is strictly greater-than, so equal sides land here and a square
                    ' unit spreads its outlets along the width (z).
                    CracInletSpeciModule.outlet_len = crlen - 2.0# * Me.Delta_x
                    ' This is the lengthwise rule with z and width swapped. crlen 0.6, crwid 1.2,
                    ' Delta_z 0.1 and two outlets give (1.2 − 3 × 0.1) / 2 = 0.45 each, while the
                    ' length loses only its two Delta_x margins.
                    CracInletSpeciModule.outlet_wid = (crwid - (CracInletSpeciModule.outlet_num + 1) * Me.Delta_z) / CracInletSpeciModule.outlet_num
                End If
                ' Index 1 is used for the sizes and for every offset unit below. Each unit combo
                ' box must hold at least two items, or setting SelectedIndex raises
                ' ArgumentOutOfRangeException.
                CracInletSpeciModule.outlet_lunit = 1
                ' Both size units are reset on every count change, so a unit the user picked
                ' before is replaced along with the sizes.
                CracInletSpeciModule.outlet_wunit = 1


                ' Both orientation branches choose the same diagram. PictureBox2 is shown for two
                ' or more outlets and PictureBox1 otherwise, including a count of 0. This handler
                ' always hides PictureBox3 to PictureBox6.
                If CracInletSpeciModule.crlen > CracInletSpeciModule.crwid Then
                    If CracInletSpeciModule.outlet_num > 2 Then
                        ' Each branch assigns all six boxes, so exactly one diagram is visible
                        ' afterwards, whichever one was shown before.
                        PictureBox1.Visible = False
                        PictureBox2.Visible = True
                        PictureBox3.Visible = False
                        PictureBox4.Visible = False
                        PictureBox5.Visible = False
                        PictureBox6.Visible = False
                    Else
                        ' Only a count of exactly 2 passes this inner test, because 3 and more
                        ' were already taken by the outer one.
                        If CracInletSpeciModule.outlet_num > 1 Then
                            PictureBox1.Visible = False
                            PictureBox2.Visible = True
                            PictureBox3.Visible = False
                            PictureBox4.Visible = False
                            PictureBox5.Visible = False
                            PictureBox6.Visible = False
                        Else
                            ' Counts of 1 or less reach this branch, including 0 and any negative
                            ' count the control allows.
                            PictureBox1.Visible = True
                            PictureBox2.Visible = False
                            PictureBox3.Visible = False
                            PictureBox4.Visible = False
                            PictureBox5.Visible = False
                            PictureBox6.Visible = False
                        End If
                    End If
                    ' These fields repeat the sizes just computed and keep them on the form after
                    ' the handler returns. Their formulas must stay in step with those for
                    ' outlet_len and outlet_wid.
                    max_outlet_len = (CracInletSpeciModule.crlen _
                                      - (CracInletSpeciModule.outlet_num + 1) * Me.Delta_x) _
                         / CracInletSpeciModule.outlet_num
                    ' With the example numbers, crwid 0.8 and Delta_z 0.05, this is 0.7, the same
                    ' value just stored in outlet_wid.
                    max_outlet_wid = CracInletSpeciModule.crwid - 2.0# * Me.Delta_z
                Else
                    If CracInletSpeciModule.outlet_num > 2 Then
                        PictureBox1.Visible = False
                        PictureBox2.Visible = True
                        PictureBox3.Visible = False
                        PictureBox4.Visible = False
                        PictureBox5.Visible = False
                        PictureBox6.Visible = False
                    Else
                        If CracInletSpeciModule.outlet_num > 1 Then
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
                    ' In the width-wise layout the outlets run along z, so the length only loses
                    ' its two Delta_x margins.
                    max_outlet_len = CracInletSpeciModule.crlen - 2.0# * Me.Delta_x
                    ' With crwid 1.2, Delta_z 0.1 and two outlets this gives 0.45, matching
                    ' outlet_wid from the sizing step. For a count of 0 it holds infinity or NaN,
                    ' just as outlet_wid does.
                    max_outlet_wid = (CracInletSpeciModule.crwid _
                                      - (CracInletSpeciModule.outlet_num + 1) * Me.Delta_z) _
                         / CracInletSpeciModule.outlet_num
                End If
                ' The implicit Double-to-String conversion formats with the current culture, so
                ' the decimal separator shown follows the user's locale.
                outletLen.Text = CracInletSpeciModule.outlet_len
                ' For a count of 0 the boxes show the culture's text for infinity or NaN rather
                ' than a number, because the division above raises no error.
                outletWid.Text = CracInletSpeciModule.outlet_wid
                ' Both unit boxes take index 1 from the module fields set above, so the form and
                ' the module agree on the size units after each count change.
                outletLenUnit.SelectedIndex = CracInletSpeciModule.outlet_lunit
                outletWidUnit.SelectedIndex = CracInletSpeciModule.outlet_wunit


                ' outlet_num still equals inum here, so these arrays have the same size as the
                ' ones created above, and every element starts again at 0.
                ReDim CracInletSpeciModule.outlet_offx(CracInletSpeciModule.outlet_num)
                ReDim CracInletSpeciModule.outlet_offxu(CracInletSpeciModule.outlet_num)
                ReDim CracInletSpeciModule.outlet_offz(CracInletSpeciModule.outlet_num)
                ReDim CracInletSpeciModule.outlet_offzu(CracInletSpeciModule.outlet_num)
                ' Both running positions start one gap in from the unit's edge, matching the end
                ' gaps in the size formulas.
                Dim x As Double = Me.Delta_x, z As Double = Me.Delta_z
                ' With a count of 0 the loop below runs from 0 to −1 and so never executes,
                ' leaving element 0 of each array at 0.
                Dim k As Integer
                ' Only indices 0 to outlet_num − 1 are filled, so the extra last element of each
                ' array stays 0.
                For k = 0 To CracInletSpeciModule.outlet_num - 1
                    ' Outlets are laid out in a single row. Only the coordinate along the longer
                    ' side advances; the other stays at its margin, Delta_z here or Delta_x in the
                    ' else branch.
                    If crlen > crwid Then
                        ' In the lengthwise layout each outlet gets the running x and the same z,
                        ' the Delta_z margin, so all outlets sit on one line across the width.
                        CracInletSpeciModule.outlet_offx(k) = x
                        CracInletSpeciModule.outlet_offz(k) = z
                        CracInletSpeciModule.outlet_offxu(k) = 1
                        ' The z unit is set even though z does not advance in this layout, so both
                        ' units are defined for each filled outlet. The unit index is 1, the same
                        ' index used for the sizes.
                        CracInletSpeciModule.outlet_offzu(k) = 1
                        ' Each step moves on by one outlet length plus one gap. With the numbers
                        ' above (Delta_x 0.1, length 0.533), the offsets are 0.1, 0.733 and 1.367.
                        ' The last outlet ends at 1.9, which leaves the closing 0.1 gap before
                        ' 2.0.
                        x = x + CracInletSpeciModule.outlet_len + Me.Delta_x
                    Else
                        ' In the width-wise layout x stays at Delta_x for every outlet, and z
                        ' carries the running position.
                        CracInletSpeciModule.outlet_offx(k) = x
                        CracInletSpeciModule.outlet_offz(k) = z
                        CracInletSpeciModule.outlet_offxu(k) = 1
                        CracInletSpeciModule.outlet_offzu(k) = 1
                        ' With Delta_z 0.1 and width 0.45, the z offsets are 0.1 and 0.65. The
                        ' second outlet ends at 1.1, leaving the closing 0.1 gap before a width of
                        ' 1.2.
                        z = z + CracInletSpeciModule.outlet_wid + Me.Delta_z
                    End If
                Next

                ' This scrolls the panel back to its origin so the first outlet's fields are in
                ' view after the set of visible rows changes.
                Panel2.AutoScrollPosition = New Point(0, 0)


                ' Outlet k+1's fields show element k of the offset arrays. For outlets 1 to 6, the
                ' X rows use Label29, 28, 27, 26, 25, 19 and the Z rows use Label18, 17, 16, 15,
                ' 14, 4. A count outside 1 to 6 matches no case, so field visibility and text stay
                ' as they were.
                Select Case inum
                    ' One outlet: row 1 shows the offsets from index 0, and rows 2 to 6 are
                    ' hidden. With crlen 2.0, crwid 0.8, Delta_x 0.1 and Delta_z 0.05, the single
                    ' outlet is (2.0 − 2 × 0.1) / 1 = 1.8 long and its offsets are X 0.1 and Z
                    ' 0.05.
                    Case 1
                        Label29.Visible = True
                        outletOffX1.Visible = True
                        outletOffX1unit.Visible = True
                        ' X1 receives the first running x, which is Delta_x in both layouts
                        ' because the loop starts x there and only the second layout leaves it
                        ' unchanged.
                        outletOffX1.Text = CracInletSpeciModule.outlet_offx(0)
                        outletOffX1unit.SelectedIndex = CracInletSpeciModule.outlet_offxu(0)
                        Label18.Visible = True
                        outletOffZ1.Visible = True
                        outletOffZ1unit.Visible = True
                        ' Z1 likewise shows the starting z, Delta_z, in both layouts.
                        outletOffZ1.Text = CracInletSpeciModule.outlet_offz(0)
                        outletOffZ1unit.SelectedIndex = CracInletSpeciModule.outlet_offzu(0)

                        ' Rows 2 to 6 are only hidden. Their text and unit selections are not
                        ' cleared, so values from an earlier count remain in the hidden boxes.
                        Label28.Visible = False
                        outletOffX2.Visible = False
                        outletOffX2unit.Visible = False
                        Label17.Visible = False
                        outletOffZ2.Visible = False
                        outletOffZ2unit.Visible = False

                        Label27.Visible = False
                        outletOffX3.Visible = False
                        outletOffX3unit.Visible = False
                        Label16.Visible = False
                        outletOffZ3.Visible = False
                        outletOffZ3unit.Visible = False

                        Label26.Visible = False
                        outletOffX4.Visible = False
                        outletOffX4unit.Visible = False
                        Label15.Visible = False
                        outletOffZ4.Visible = False
                        outletOffZ4unit.Visible = False

                        Label25.Visible = False
                        outletOffX5.Visible = False
                        outletOffX5unit.Visible = False
                        Label14.Visible = False
                        outletOffZ5.Visible = False
                        outletOffZ5unit.Visible = False

                        Label19.Visible = False
                        outletOffX6.Visible = False
                        outletOffX6unit.Visible = False
                        Label4.Visible = False
                        outletOffZ6.Visible = False
                        outletOffZ6unit.Visible = False
                    ' Two outlets: rows 1 and 2 show indices 0 and 1. In the width-wise example
                    ' (crwid 1.2, Delta_z 0.1, width 0.45), both X fields show Delta_x, while Z1
                    ' shows 0.1 and Z2 shows 0.65.
                    Case 2

                        Label29.Visible = True
                        outletOffX1.Visible = True
                        outletOffX1unit.Visible = True
                        outletOffX1.Text = CracInletSpeciModule.outlet_offx(0)
                        outletOffX1unit.SelectedIndex = CracInletSpeciModule.outlet_offxu(0)
                        Label18.Visible = True
                        outletOffZ1.Visible = True
                        outletOffZ1unit.Visible = True
                        outletOffZ1.Text = CracInletSpeciModule.outlet_offz(0)
                        outletOffZ1unit.SelectedIndex = CracInletSpeciModule.outlet_offzu(0)

                        Label28.Visible = True
                        outletOffX2.Visible = True
                        outletOffX2unit.Visible = True
                        outletOffX2.Text = CracInletSpeciModule.outlet_offx(1)
                        outletOffX2unit.SelectedIndex = CracInletSpeciModule.outlet_offxu(1)
                        Label17.Visible = True
                        outletOffZ2.Visible = True
                        outletOffZ2unit.Visible = True
                        outletOffZ2.Text = CracInletSpeciModule.outlet_offz(1)
                        outletOffZ2unit.SelectedIndex = CracInletSpeciModule.outlet_offzu(1)

                        ' Every case assigns all six rows, so going from a larger count down to 2
                        ' hides rows 3 to 6 that were shown before.
                        Label27.Visible = False
                        outletOffX3.Visible = False
                        outletOffX3unit.Visible = False
                        Label16.Visible = False
                        outletOffZ3.Visible = False
                        outletOffZ3unit.Visible = False

                        Label26.Visible = False
                        outletOffX4.Visible = False
                        outletOffX4unit.Visible = False
                        Label15.Visible = False
                        outletOffZ4.Visible = False
                        outletOffZ4unit.Visible = False

                        Label25.Visible = False
                        outletOffX5.Visible = False
                        outletOffX5unit.Visible = False
                        Label14.Visible = False
                        outletOffZ5.Visible = False
                        outletOffZ5unit.Visible = False

                        Label19.Visible = False
                        outletOffX6.Visible = False
                        outletOffX6unit.Visible = False
                        Label4.Visible = False
                        outletOffZ6.Visible = False
                        outletOffZ6unit.Visible = False
                    ' Three outlets: with the lengthwise example (crlen 2.0, Delta_x 0.1), rows 1
                    ' to 3 show X offsets 0.1, 0.733 and 1.367, and every Z field shows Delta_z.
                    Case 3
                        Label29.Visible = True
                        outletOffX1.Visible = True
                        outletOffX1unit.Visible = True
                        outletOffX1.Text = CracInletSpeciModule.outlet_offx(0)
                        outletOffX1unit.SelectedIndex = CracInletSpeciModule.outlet_offxu(0)
                        Label18.Visible = True
                        outletOffZ1.Visible = True
                        outletOffZ1unit.Visible = True
                        outletOffZ1.Text = CracInletSpeciModule.outlet_offz(0)
                        outletOffZ1unit.SelectedIndex = CracInletSpeciModule.outlet_offzu(0)

                        Label28.Visible = True
                        outletOffX2.Visible = True
                        outletOffX2unit.Visible = True
                        outletOffX2.Text = CracInletSpeciModule.outlet_offx(1)
                        outletOffX2unit.SelectedIndex = CracInletSpeciModule.outlet_offxu(1)
                        Label17.Visible = True
                        outletOffZ2.Visible = True
                        outletOffZ2unit.Visible = True
                        outletOffZ2.Text = CracInletSpeciModule.outlet_offz(1)
                        outletOffZ2unit.SelectedIndex = CracInletSpeciModule.outlet_offzu(1)

                        Label27.Visible = True
                        outletOffX3.Visible = True
                        outletOffX3unit.Visible = True
                        ' Row 3 is the last row filled from the arrays in this case; rows 4 to 6
                        ' are hidden below.
                        outletOffX3.Text = CracInletSpeciModule.outlet_offx(2)
                        outletOffX3unit.SelectedIndex = CracInletSpeciModule.outlet_offxu(2)
                        Label16.Visible = True
                        outletOffZ3.Visible = True
                        outletOffZ3unit.Visible = True
                        outletOffZ3.Text = CracInletSpeciModule.outlet_offz(2)
                        outletOffZ3unit.SelectedIndex = CracInletSpeciModule.outlet_offzu(2)

                        Label26.Visible = False
                        outletOffX4.Visible = False
                        outletOffX4unit.Visible = False
                        Label15.Visible = False
                        outletOffZ4.Visible = False
                        outletOffZ4unit.Visible = False

                        Label25.Visible = False
                        outletOffX5.Visible = False
                        outletOffX5unit.Visible = False
                        Label14.Visible = False
                        outletOffZ5.Visible = False
                        outletOffZ5unit.Visible = False

                        Label19.Visible = False
                        outletOffX6.Visible = False
                        outletOffX6unit.Visible = False
                        Label4.Visible = False
                        outletOffZ6.Visible = False
                        outletOffZ6unit.Visible = False
                    ' Four outlets: rows 1 to 4 show indices 0 to 3, and rows 5 and 6 are hidden.
                    ' With crlen 2.0 and Delta_x 0.1, each outlet is (2.0 − 5 × 0.1) / 4 = 0.375
                    ' long, and the X offsets are 0.1, 0.575, 1.05 and 1.525.
                    Case 4

                        Label29.Visible = True
                        outletOffX1.Visible = True
                        outletOffX1unit.Visible = True
                        outletOffX1.Text = CracInletSpeciModule.outlet_offx(0)
                        outletOffX1unit.SelectedIndex = CracInletSpeciModule.outlet_offxu(0)
                        Label18.Visible = True
                        outletOffZ1.Visible = True
                        outletOffZ1unit.Visible = True
                        outletOffZ1.Text = CracInletSpeciModule.outlet_offz(0)
                        outletOffZ1unit.SelectedIndex = CracInletSpeciModule.outlet_offzu(0)

                        Label28.Visible = True
                        outletOffX2.Visible = True
                        outletOffX2unit.Visible = True
                        outletOffX2.Text = CracInletSpeciModule.outlet_offx(1)
                        outletOffX2unit.SelectedIndex = CracInletSpeciModule.outlet_offxu(1)
                        Label17.Visible = True
                        outletOffZ2.Visible = True
                        outletOffZ2unit.Visible = True
                        outletOffZ2.Text = CracInletSpeciModule.outlet_offz(1)
                        outletOffZ2unit.SelectedIndex = CracInletSpeciModule.outlet_offzu(1)


                        Label27.Visible = True
                        outletOffX3.Visible = True
                        outletOffX3unit.Visible = True
                        outletOffX3.Text = CracInletSpeciModule.outlet_offx(2)
                        outletOffX3unit.SelectedIndex = CracInletSpeciModule.outlet_offxu(2)
                        Label16.Visible = True
                        outletOffZ3.Visible = True
                        outletOffZ3unit.Visible = True
                        outletOffZ3.Text = CracInletSpeciModule.outlet_offz(2)
                        outletOffZ3unit.SelectedIndex = CracInletSpeciModule.outlet_offzu(2)

                        Label26.Visible = True
                        outletOffX4.Visible = True
                        outletOffX4unit.Visible = True
                        ' With the lengthwise numbers above, row 4 shows 1.525. Its 0.375 outlet
                        ' ends at 1.9, leaving the closing 0.1 gap.
                        outletOffX4.Text = CracInletSpeciModule.outlet_offx(3)
                        outletOffX4unit.SelectedIndex = CracInletSpeciModule.outlet_offxu(3)
                        Label15.Visible = True
                        outletOffZ4.Visible = True
                        outletOffZ4unit.Visible = True
                        outletOffZ4.Text = CracInletSpeciModule.outlet_offz(3)
                        outletOffZ4unit.SelectedIndex = CracInletSpeciModule.outlet_offzu(3)

                        Label25.Visible = False
                        outletOffX5.Visible = False
                        outletOffX5unit.Visible = False
                        Label14.Visible = False
                        outletOffZ5.Visible = False
                        outletOffZ5unit.Visible = False

                        Label19.Visible = False
                        outletOffX6.Visible = False
                        outletOffX6unit.Visible = False
                        Label4.Visible = False
                        outletOffZ6.Visible = False
                        outletOffZ6unit.Visible = False
                    ' Five outlets: rows 1 to 5 show indices 0 to 4, and only row 6 is hidden.
                    ' With crlen 2.0 and Delta_x 0.1, each outlet is (2.0 − 0.6) / 5 = 0.28 long,
                    ' and the X offsets are 0.1, 0.48, 0.86, 1.24 and 1.62.
                    Case 5
                        Label29.Visible = True
                        outletOffX1.Visible = True
                        outletOffX1unit.Visible = True
                        outletOffX1.Text = CracInletSpeciModule.outlet_offx(0)
                        outletOffX1unit.SelectedIndex = CracInletSpeciModule.outlet_offxu(0)
                        Label18.Visible = True
                        outletOffZ1.Visible = True
                        outletOffZ1unit.Visible = True
                        outletOffZ1.Text = CracInletSpeciModule.outlet_offz(0)
                        outletOffZ1unit.SelectedIndex = CracInletSpeciModule.outlet_offzu(0)

                        Label28.Visible = True
                        outletOffX2.Visible = True
                        outletOffX2unit.Visible = True
                        outletOffX2.Text = CracInletSpeciModule.outlet_offx(1)
                        outletOffX2unit.SelectedIndex = CracInletSpeciModule.outlet_offxu(1)
                        Label17.Visible = True
                        outletOffZ2.Visible = True
                        outletOffZ2unit.Visible = True
                        outletOffZ2.Text = CracInletSpeciModule.outlet_offz(1)
                        outletOffZ2unit.SelectedIndex = CracInletSpeciModule.outlet_offzu(1)


                        Label27.Visible = True
                        outletOffX3.Visible = True
                        outletOffX3unit.Visible = True
                        outletOffX3.Text = CracInletSpeciModule.outlet_offx(2)
                        outletOffX3unit.SelectedIndex = CracInletSpeciModule.outlet_offxu(2)
                        Label16.Visible = True
                        outletOffZ3.Visible = True
                        outletOffZ3unit.Visible = True
                        outletOffZ3.Text = CracInletSpeciModule.outlet_offz(2)
                        outletOffZ3unit.SelectedIndex = CracInletSpeciModule.outlet_offzu(2)

                        Label26.Visible = True
                        outletOffX4.Visible = True
                        outletOffX4unit.Visible = True
                        outletOffX4.Text = CracInletSpeciModule.outlet_offx(3)
                        outletOffX4unit.SelectedIndex = CracInletSpeciModule.outlet_offxu(3)
                        Label15.Visible = True
                        outletOffZ4.Visible = True
                        outletOffZ4unit.Visible = True
                        outletOffZ4.Text = CracInletSpeciModule.outlet_offz(3)
                        outletOffZ4unit.SelectedIndex = CracInletSpeciModule.outlet_offzu(3)

                        Label25.Visible = True
                        outletOffX5.Visible = True
                        outletOffX5unit.Visible = True
                        outletOffX5.Text = CracInletSpeciModule.outlet_offx(4)
                        outletOffX5unit.SelectedIndex = CracInletSpeciModule.outlet_offxu(4)
                        Label14.Visible = True
                        outletOffZ5.Visible = True
                        outletOffZ5unit.Visible = True
                        outletOffZ5.Text = CracInletSpeciModule.outlet_offz(4)
                        outletOffZ5unit.SelectedIndex = CracInletSpeciModule.outlet_offzu(4)

                        ' Row 6 is hidden with the same six controls that Case 6 shows, Label19
                        ' and Label4 among them.
                        Label19.Visible = False
                        outletOffX6.Visible = False
                        outletOffX6unit.Visible = False
                        Label4.Visible = False
                        outletOffZ6.Visible = False
                        outletOffZ6unit.Visible = False
                    ' Six outlets is the largest count with fields: every row is shown and none is
                    ' hidden. Rows hidden by an earlier smaller count come back holding the new
                    ' default values.
                    Case 6
                        Label29.Visible = True
                        outletOffX1.Visible = True
                        outletOffX1unit.Visible = True
                        outletOffX1.Text = CracInletSpeciModule.outlet_offx(0)
                        outletOffX1unit.SelectedIndex = CracInletSpeciModule.outlet_offxu(0)
                        Label18.Visible = True
                        outletOffZ1.Visible = True
                        outletOffZ1unit.Visible = True
                        outletOffZ1.Text = CracInletSpeciModule.outlet_offz(0)
                        outletOffZ1unit.SelectedIndex = CracInletSpeciModule.outlet_offzu(0)

                        Label28.Visible = True
                        outletOffX2.Visible = True
                        outletOffX2unit.Visible = True
                        outletOffX2.Text = CracInletSpeciModule.outlet_offx(1)
                        outletOffX2unit.SelectedIndex = CracInletSpeciModule.outlet_offxu(1)
                        Label17.Visible = True
                        outletOffZ2.Visible = True
                        outletOffZ2unit.Visible = True
                        outletOffZ2.Text = CracInletSpeciModule.outlet_offz(1)
                        outletOffZ2unit.SelectedIndex = CracInletSpeciModule.outlet_offzu(1)


                        Label27.Visible = True
                        outletOffX3.Visible = True
                        outletOffX3unit.Visible = True
                        outletOffX3.Text = CracInletSpeciModule.outlet_offx(2)
                        outletOffX3unit.SelectedIndex = CracInletSpeciModule.outlet_offxu(2)
                        Label16.Visible = True
                        outletOffZ3.Visible = True
                        outletOffZ3unit.Visible = True
                        outletOffZ3.Text = CracInletSpeciModule.outlet_offz(2)
                        outletOffZ3unit.SelectedIndex = CracInletSpeciModule.outlet_offzu(2)

                        Label26.Visible = True
                        outletOffX4.Visible = True
                        outletOffX4unit.Visible = True
                        outletOffX4.Text = CracInletSpeciModule.outlet_offx(3)
                        outletOffX4unit.SelectedIndex = CracInletSpeciModule.outlet_offxu(3)
                        Label15.Visible = True
                        outletOffZ4.Visible = True
                        outletOffZ4unit.Visible = True
                        outletOffZ4.Text = CracInletSpeciModule.outlet_offz(3)
                        outletOffZ4unit.SelectedIndex = CracInletSpeciModule.outlet_offzu(3)

                        Label25.Visible = True
                        outletOffX5.Visible = True
                        outletOffX5unit.Visible = True
                        outletOffX5.Text = CracInletSpeciModule.outlet_offx(4)
                        outletOffX5unit.SelectedIndex = CracInletSpeciModule.outlet_offxu(4)
                        Label14.Visible = True
                        outletOffZ5.Visible = True
                        outletOffZ5unit.Visible = True
                        outletOffZ5.Text = CracInletSpeciModule.outlet_offz(4)
                        outletOffZ5unit.SelectedIndex = CracInletSpeciModule.outlet_offzu(4)

                        Label19.Visible = True
                        outletOffX6.Visible = True
                        outletOffX6unit.Visible = True
                        ' Index 5, the sixth outlet, is the highest index read. The arrays hold
                        ' outlet_num + 1 = 7 elements, and the last one, index 6, is never filled
                        ' by the loop or shown.
                        outletOffX6.Text = CracInletSpeciModule.outlet_offx(5)
                        outletOffX6unit.SelectedIndex = CracInletSpeciModule.outlet_offxu(5)
                        Label4.Visible = True
                        outletOffZ6.Visible = True
                        outletOffZ6unit.Visible = True
                        outletOffZ6.Text = CracInletSpeciModule.outlet_offz(5)
                        outletOffZ6unit.SelectedIndex = CracInletSpeciModule.outlet_offzu(5)

                End Select

            End With
        End If
    End Sub

    ''' <summary>
    ''' Inlet settings are saved first, and updateOutletCrack runs only when that returns True.
    ''' DialogResult is set only when both succeed, which closes a form shown with ShowDialog. On
    ''' any failure the dialog stays open.
    ''' </summary>
    Private Sub aaplyBttn_Click(ByVal sender As Object, ByVal e As EventArgs) Handles aaplyBttn.Click
        If updateInletCrack() Then
            If updateOutletCrack() Then
                ' When neither update or only the first one returns True, DialogResult is not
                ' assigned and keeps whatever value it had. A caller of ShowDialog therefore sees
                ' OK only after both updates succeed.
                Me.DialogResult = Windows.Forms.DialogResult.OK
            End If
        End If
    End Sub

End Class
