' Lays out a row of equal, evenly spaced inlets inside a rectangle whenever the inlet count
' control changes, then shows the matching input rows. The handler reads the rectangle size in
' crlen and crwid and the gaps Delta_x and Delta_z. It splits the longer side into inlet_num equal
' pieces with a gap before, between and after them, and keeps a one-gap margin on the shorter
' side. It writes the sizes, their maxima and each inlet's default offset and unit into form-level
' fields and arrays. Sizes must be computed before offsets, because each offset steps forward by
' inlet_len or inlet_wid.
Imports Welvoro.CoolSim.DTC

Imports System.Windows.Forms.ListView
Partial Public Class CracRSDimXYForm
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Runs on every change of inletNum. It rebuilds the offset arrays from scratch, so any offsets
    ''' typed in earlier are replaced by the computed defaults.
    ''' </summary>
    Private Sub inletNum_valuechanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles inletNum.ValueChanged
        Dim i As Integer
        Dim number As Integer
        Dim x, y, len, wid As Double

        ' The whole update runs only while flag is True; when it is False, a count change leaves
        ' every field, array and control as it was.
        If flag = True Then
            ' Local copies of the rectangle fields; len and wid drive the size split and the
            ' offset loop, while the picture and maxima block below tests crlen and crwid
            ' directly, which hold the same values.
            x = crx
            y = cry
            len = crlen
            wid = crwid
            Dim item As New ListViewItem
            ' Writes the control's value back into its text, and the count is then parsed from
            ' that text rather than from Value.
            inletNum.Text = inletNum.Value
            ' CInt rounds to the nearest whole number, with halves going to the even neighbour, so
            ' a count of 2.5 would become 2.
            number = CInt(CDbl(inletNum.Text))
            inlet_num = number
            ' ReDim without Preserve allocates upper bound number, which is number + 1 elements,
            ' and drops all earlier contents; the loop below fills indices 0 to number - 1, so the
            ' last slot stays 0.
            ReDim inlet_offx(number)
            ReDim inlet_offxu(number)
            ReDim inlet_offz(number)
            ReDim inlet_offzu(number)
            ' The longer side gets the row of inlets; when the sides are equal the Else branch
            ' runs and the inlets are stacked along the width.
            If len > wid Then
                ' With n inlets there are n + 1 gaps along the length, so for len 2.0, Delta_x 0.1
                ' and n 3 this gives (2.0 - 0.4) / 3 = 0.5333 per inlet.
                inlet_len = (len - (inlet_num + 1) * Delta_x) / inlet_num
                ' Across the short side there is a single inlet with a gap on each edge, so wid
                ' 0.8 with Delta_z 0.1 gives 0.6.
                inlet_wid = wid - 2 * Delta_z
            Else
                ' Mirror of the case above: for len 0.8, wid 2.0, both gaps 0.1 and n 3, this
                ' gives inlet_len 0.6 and inlet_wid (2.0 - 0.4) / 3 = 0.5333.
                inlet_len = len - 2 * Delta_x
                ' If inlet_num is 0, this division has a Double numerator and so yields an
                ' infinite or NaN size rather than raising an error.
                inlet_wid = (wid - (inlet_num + 1) * Delta_z) / inlet_num

            End If
            ' Both size units are reset to list index 1 on every count change, whatever unit was
            ' chosen before.
            inlet_lunit = 1
            inlet_wunit = 1
            If crlen > crwid Then
                ' Counts of 2 or more show PictureBox2, and a count of 1 or less shows
                ' PictureBox1; PictureBox3 to PictureBox6 are hidden on every path through this
                ' handler.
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

                ' Computed from the same inputs as inlet_len and inlet_wid, so just after this
                ' handler the maxima equal the sizes; they live in separate fields, so later
                ' changes to the sizes leave them as set here.
                max_inlet_len = (crlen - (inlet_num + 1) * Delta_x) / inlet_num
                max_inlet_wid = (crwid - 2 * Delta_z)
            Else
                ' The picture choice in this branch matches the one above; only the maxima differ
                ' by orientation.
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
                ' When the inlets stack along the width, the length has one inlet with a gap at
                ' each end, for example 0.8 - 0.2 = 0.6.
                max_inlet_len = (crlen - 2 * Delta_x)
                max_inlet_wid = (crwid - (inlet_num + 1) * Delta_z) / inlet_num
            End If



            ' The Double sizes are turned into text by implicit conversion, using default
            ' formatting such as 0.533333333333333.
            inletLen.Text = inlet_len
            inletWid.Text = inlet_wid
            ' Selects the second entry of each unit list; each list must hold at least two items,
            ' because an out-of-range SelectedIndex throws.
            inletLenunit.SelectedIndex = inlet_lunit
            inletwidUnit.SelectedIndex = inlet_wunit

            ' Running position of the next inlet's corner, starting one gap in from the
            ' rectangle's origin on both axes.
            Dim grille_x As Double
            Dim grille_z As Double
            grille_x = Delta_x
            grille_z = Delta_z

            ' Only the coordinate along the long side advances, and the other stays at one gap.
            ' For the length case above, x runs 0.1, 0.7333, 1.3667 while z stays 0.1. The last
            ' inlet ends at 1.9, leaving exactly one Delta_x before the far edge.
            For i = 0 To inlet_num - 1
                If len > wid Then
                    inlet_offx(i) = grille_x
                    inlet_offz(i) = grille_z
                    ' Offset units are fixed at index 1, like the size units above.
                    inlet_offxu(i) = 1
                    inlet_offzu(i) = 1
                    ' Step by one inlet length plus one gap, so neighbouring inlets never overlap
                    ' and are spaced by exactly Delta_x.
                    grille_x = grille_x + inlet_len + Delta_x

                Else
                    inlet_offx(i) = grille_x
                    inlet_offz(i) = grille_z
                    inlet_offxu(i) = 1
                    inlet_offzu(i) = 1
                    ' Same stepping along z, using inlet_wid and Delta_z, for rectangles whose
                    ' width is at least their length.
                    grille_z = grille_z + inlet_wid + Delta_z
                End If

            Next

            ' Scrolls the panel back to its top-left corner before rows are shown or hidden below,
            ' so the first offset row is in view.
            Panel1.AutoScrollPosition = New System.Drawing.Point(0, 0)

            ' Each case from 1 to 6 shows the first n offset rows, fills them from the arrays and
            ' hides the rest. There is no Case Else, so a count of 0 or above 6 leaves the row
            ' controls showing old values even though the arrays were just reset.
            Select Case number
                ' One inlet shows only the first row. Its X and Z text come from inlet_offx(0) and
                ' inlet_offz(0), and rows 2 to 6 are hidden.
                Case 1
                    Label8.Visible = True
                    inletOffX1.Visible = True
                    inletOffX1unit.Visible = True
                    ' The row text takes the computed offset through implicit conversion, and the
                    ' unit box then takes the index stored for the same inlet.
                    inletOffX1.Text = inlet_offx(0)
                    inletOffX1unit.SelectedIndex = inlet_offxu(0)
                    Label.Visible = True
                    inletOffZ1.Visible = True
                    inletOffZ1unit.Visible = True
                    inletOffZ1.Text = inlet_offz(0)
                    inletOffZ1unit.SelectedIndex = inlet_offzu(0)
                    ' Hiding each label, text box and unit box in the unused rows stops values
                    ' left from a larger earlier count from staying on screen.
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
                ' Two inlets fill rows 1 and 2 from array indices 0 and 1 and hide rows 3 to 6, so
                ' row k always shows index k - 1.
                Case 2
                    Label8.Visible = True
                    inletOffX1.Visible = True
                    inletOffX1unit.Visible = True
                    inletOffX1.Text = inlet_offx(0)
                    inletOffX1unit.SelectedIndex = inlet_offxu(0)
                    Label.Visible = True
                    inletOffZ1.Visible = True
                    inletOffZ1unit.Visible = True
                    inletOffZ1.Text = inlet_offz(0)
                    inletOffZ1unit.SelectedIndex = inlet_offzu(0)
                    Label9.Visible = True
                    inletOffX2.Visible = True
                    inletOffX2unit.Visible = True
                    inletOffX2.Text = inlet_offx(1)
                    inletOffX2unit.SelectedIndex = inlet_offxu(1)
                    Label20.Visible = True
                    inletOffZ2.Visible = True
                    inletOffZ2unit.Visible = True
                    inletOffZ2.Text = inlet_offz(1)
                    inletOffZ2unit.SelectedIndex = inlet_offzu(1)
                    ' Rows 3 to 6 are hidden because they have no inlet at this count.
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
                ' Three inlets show rows 1 to 3 from indices 0 to 2; for the length example these
                ' rows read X 0.1, 0.7333, 1.3667, with Z 0.1 in each.
                Case 3
                    Label8.Visible = True
                    inletOffX1.Visible = True
                    inletOffX1unit.Visible = True
                    inletOffX1.Text = inlet_offx(0)
                    inletOffX1unit.SelectedIndex = inlet_offxu(0)
                    Label.Visible = True
                    inletOffZ1.Visible = True
                    inletOffZ1unit.Visible = True
                    inletOffZ1.Text = inlet_offz(0)
                    inletOffZ1unit.SelectedIndex = inlet_offzu(0)
                    Label9.Visible = True
                    inletOffX2.Visible = True
                    inletOffX2unit.Visible = True
                    inletOffX2.Text = inlet_offx(1)
                    inletOffX2unit.SelectedIndex = inlet_offxu(1)
                    Label20.Visible = True
                    inletOffZ2.Visible = True
                    inletOffZ2unit.Visible = True
                    inletOffZ2.Text = inlet_offz(1)
                    inletOffZ2unit.SelectedIndex = inlet_offzu(1)
                    Label10.Visible = True
                    inletOffX3.Visible = True
                    inletOffX3unit.Visible = True
                    inletOffX3.Text = inlet_offx(2)
                    inletOffX3unit.SelectedIndex = inlet_offxu(2)
                    Label21.Visible = True
                    inletOffZ3.Visible = True
                    inletOffZ3unit.Visible = True
                    inletOffZ3.Text = inlet_offz(2)
                    inletOffZ3unit.SelectedIndex = inlet_offzu(2)
                    ' From row 4 on, the controls are only hidden, and their text is left as it
                    ' was.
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
                ' Four inlets show rows 1 to 4 and hide rows 5 and 6.
                Case 4
                    Label8.Visible = True
                    inletOffX1.Visible = True
                    inletOffX1unit.Visible = True
                    inletOffX1.Text = inlet_offx(0)
                    inletOffX1unit.SelectedIndex = inlet_offxu(0)
                    Label.Visible = True
                    inletOffZ1.Visible = True
                    inletOffZ1unit.Visible = True
                    inletOffZ1.Text = inlet_offz(0)
                    inletOffZ1unit.SelectedIndex = inlet_offzu(0)
                    Label9.Visible = True
                    inletOffX2.Visible = True
                    inletOffX2unit.Visible = True
                    inletOffX2.Text = inlet_offx(1)
                    inletOffX2unit.SelectedIndex = inlet_offxu(1)
                    Label20.Visible = True
                    inletOffZ2.Visible = True
                    inletOffZ2unit.Visible = True
                    inletOffZ2.Text = inlet_offz(1)
                    inletOffZ2unit.SelectedIndex = inlet_offzu(1)
                    Label10.Visible = True
                    inletOffX3.Visible = True
                    inletOffX3unit.Visible = True
                    inletOffX3.Text = inlet_offx(2)
                    inletOffX3unit.SelectedIndex = inlet_offxu(2)
                    Label21.Visible = True
                    inletOffZ3.Visible = True
                    inletOffZ3unit.Visible = True
                    inletOffZ3.Text = inlet_offz(2)
                    inletOffZ3unit.SelectedIndex = inlet_offzu(2)
                    Label11.Visible = True
                    inletOffX4.Visible = True
                    inletOffX4unit.Visible = True
                    inletOffX4.Text = inlet_offx(3)
                    inletOffX4unit.SelectedIndex = inlet_offxu(3)
                    Label22.Visible = True
                    inletOffZ4.Visible = True
                    inletOffZ4unit.Visible = True
                    inletOffZ4.Text = inlet_offz(3)
                    inletOffZ4unit.SelectedIndex = inlet_offzu(3)
                    ' Row 5 uses Label12, inletOffX5 and inletOffZ5, and row 6 uses Label13 and
                    ' Label24; the label numbers do not follow the row numbers.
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
                ' Five inlets show rows 1 to 5 and hide only row 6.
                Case 5
                    Label8.Visible = True
                    inletOffX1.Visible = True
                    inletOffX1unit.Visible = True
                    inletOffX1.Text = inlet_offx(0)
                    inletOffX1unit.SelectedIndex = inlet_offxu(0)
                    Label.Visible = True
                    inletOffZ1.Visible = True
                    inletOffZ1unit.Visible = True
                    inletOffZ1.Text = inlet_offz(0)
                    inletOffZ1unit.SelectedIndex = inlet_offzu(0)
                    Label9.Visible = True
                    inletOffX2.Visible = True
                    inletOffX2unit.Visible = True
                    inletOffX2.Text = inlet_offx(1)
                    inletOffX2unit.SelectedIndex = inlet_offxu(1)
                    Label20.Visible = True
                    inletOffZ2.Visible = True
                    inletOffZ2unit.Visible = True
                    inletOffZ2.Text = inlet_offz(1)
                    inletOffZ2unit.SelectedIndex = inlet_offzu(1)
                    Label10.Visible = True
                    inletOffX3.Visible = True
                    inletOffX3unit.Visible = True
                    inletOffX3.Text = inlet_offx(2)
                    inletOffX3unit.SelectedIndex = inlet_offxu(2)
                    Label21.Visible = True
                    inletOffZ3.Visible = True
                    inletOffZ3unit.Visible = True
                    inletOffZ3.Text = inlet_offz(2)
                    inletOffZ3unit.SelectedIndex = inlet_offzu(2)
                    Label11.Visible = True
                    inletOffX4.Visible = True
                    inletOffX4unit.Visible = True
                    inletOffX4.Text = inlet_offx(3)
                    inletOffX4unit.SelectedIndex = inlet_offxu(3)
                    Label22.Visible = True
                    inletOffZ4.Visible = True
                    inletOffZ4unit.Visible = True
                    inletOffZ4.Text = inlet_offz(3)
                    inletOffZ4unit.SelectedIndex = inlet_offzu(3)
                    Label12.Visible = True
                    inletOffX5.Visible = True
                    inletOffX5unit.Visible = True
                    inletOffX5.Text = inlet_offx(4)
                    inletOffX5unit.SelectedIndex = inlet_offxu(4)
                    Label23.Visible = True
                    inletOffZ5.Visible = True
                    inletOffZ5unit.Visible = True
                    inletOffZ5.Text = inlet_offz(4)
                    inletOffZ5unit.SelectedIndex = inlet_offzu(4)
                    ' Only row 6 is hidden here, since it is the one row without an inlet.
                    Label13.Visible = False
                    inletOffX6.Visible = False
                    inletOffX6unit.Visible = False
                    Label24.Visible = False
                    inletOffZ6.Visible = False
                    inletOffZ6unit.Visible = False

                ' Six inlets use every row, so nothing is hidden; this is the largest count with
                ' its own rows, and indices 0 to 5 are all read.
                Case 6
                    Label8.Visible = True
                    inletOffX1.Visible = True
                    inletOffX1unit.Visible = True
                    inletOffX1.Text = inlet_offx(0)
                    inletOffX1unit.SelectedIndex = inlet_offxu(0)
                    Label.Visible = True
                    inletOffZ1.Visible = True
                    inletOffZ1unit.Visible = True
                    inletOffZ1.Text = inlet_offz(0)
                    inletOffZ1unit.SelectedIndex = inlet_offzu(0)
                    Label9.Visible = True
                    inletOffX2.Visible = True
                    inletOffX2unit.Visible = True
                    inletOffX2.Text = inlet_offx(1)
                    inletOffX2unit.SelectedIndex = inlet_offxu(1)
                    Label20.Visible = True
                    inletOffZ2.Visible = True
                    inletOffZ2unit.Visible = True
                    inletOffZ2.Text = inlet_offz(1)
                    inletOffZ2unit.SelectedIndex = inlet_offzu(1)
                    Label10.Visible = True
                    inletOffX3.Visible = True
                    inletOffX3unit.Visible = True
                    inletOffX3.Text = inlet_offx(2)
                    inletOffX3unit.SelectedIndex = inlet_offxu(2)
                    Label21.Visible = True
                    inletOffZ3.Visible = True
                    inletOffZ3unit.Visible = True
                    inletOffZ3.Text = inlet_offz(2)
                    inletOffZ3unit.SelectedIndex = inlet_offzu(2)
                    Label11.Visible = True
                    inletOffX4.Visible = True
                    inletOffX4unit.Visible = True
                    inletOffX4.Text = inlet_offx(3)
                    inletOffX4unit.SelectedIndex = inlet_offxu(3)
                    Label22.Visible = True
                    inletOffZ4.Visible = True
                    inletOffZ4unit.Visible = True
                    inletOffZ4.Text = inlet_offz(3)
                    inletOffZ4unit.SelectedIndex = inlet_offzu(3)
                    Label12.Visible = True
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
                    ' Index 5 is the highest slot the loop fills when the count is 6; the array's
                    ' extra top slot, index 6, is never shown.
                    inletOffX6.Text = inlet_offx(5)
                    inletOffX6unit.SelectedIndex = inlet_offxu(5)
                    Label24.Visible = True
                    inletOffZ6.Visible = True
                    inletOffZ6unit.Visible = True
                    inletOffZ6.Text = inlet_offz(5)
                    inletOffZ6unit.SelectedIndex = inlet_offzu(5)
            End Select

        End If
    End Sub

End Class
