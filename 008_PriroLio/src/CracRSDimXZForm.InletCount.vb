' The form reacts to a change in the inlet count by laying out that many equal inlets inside the
' rectangle whose length and width are held in CracInletSpeciModule, and it writes the sizes,
' offsets and unit indices back into that module's shared fields. The inlets are spread along the
' length when the length is greater than the width, and along the width otherwise, with a gap of
' Delta_x or Delta_z before, between and after them. The handler then shows one of six picture
' boxes chosen by orientation and count, fills the size and unit boxes, and shows one row of
' offset inputs for each inlet for counts from 1 to 6.
Partial Public Class CracRSDimXZForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs on every change of inletNum and rebuilds the whole inlet layout from the current
    ''' rectangle size. Any per-inlet offsets or units set earlier are discarded, because the shared
    ''' arrays are replaced with new ones before the defaults are written. Each step depends on
    ''' inlet_num and the new arrays, so the order of the blocks below matters.
    ''' </summary>
    Private Sub inletNum_valuechanged(sender As Object, e As EventArgs) Handles inletNum.ValueChanged
        ' The whole body is skipped unless the form's flag field is True, so a change of inletNum
        ' while flag is False leaves the module fields and the controls as they were.
        If flag = True Then
        Dim crX = CracInletSpeciModule.crx
        Dim crY = CracInletSpeciModule.cry
        ' The length and width are copied into locals, and these drive the size formulas and the
        ' offset loop. The picture-box block reads crlen and crwid from the module directly, but
        ' nothing in between changes them, so both branches agree on the orientation.
        Dim crlength = CracInletSpeciModule.crlen
        Dim crwidth = CracInletSpeciModule.crwid
        Dim itemx As New ListViewItem
        ' The spin box's Value is written into its Text and then read back through CDbl and CInt.
        ' The resulting i is the count that sizes the arrays and picks the Select Case branch.
        inletNum.Text = inletNum.Value
        Dim i = CInt(CDbl(inletNum.Text))
        ' inlet_num must be set before the size formulas below, because they divide by it and
        ' multiply the gap by inlet_num + 1.
        CracInletSpeciModule.inlet_num = i
        ' In Visual Basic, New Double(i) {} gives upper bound i and so i + 1 elements. The loop
        ' below fills only indices 0 to i - 1, and the last element keeps its default of 0. The
        ' unit arrays follow the same rule with Integer elements.
        CracInletSpeciModule.inlet_offx = New Double(i) {}
        CracInletSpeciModule.inlet_offxu = New Integer(i) {}
        CracInletSpeciModule.inlet_offz = New Double(i) {}
        CracInletSpeciModule.inlet_offzu = New Integer(i) {}
        ' When the length is greater than the width, n inlets and n + 1 gaps share the length. For
        ' example, length 10, width 4, Delta_x 1, Delta_z 0.5 and n 3 give inlet_len = (10 - 4 *
        ' 1) / 3 = 2.
        If crlength > crwidth Then
            CracInletSpeciModule.inlet_len = (crlength - (CracInletSpeciModule.inlet_num + 1) * Delta_x) / CracInletSpeciModule.inlet_num
            ' Each inlet spans the full width less a Delta_z border on both sides. In the same
            ' example, 4 - 2 * 0.5 gives 3.
            CracInletSpeciModule.inlet_wid = crwidth - 2 * Delta_z
        Else
            ' This branch also covers equal length and width. Here each inlet spans the full
            ' length less a Delta_x border on both ends, and the inlets are stacked along the
            ' width instead.
            CracInletSpeciModule.inlet_len = crlength - 2 * Delta_x
            ' The n inlets and n + 1 gaps share the width. For example, width 10, Delta_z 1 and n
            ' 2 give (10 - 3 * 1) / 2 = 3.5.
            CracInletSpeciModule.inlet_wid = (crwidth - (CracInletSpeciModule.inlet_num + 1) * Delta_z) / CracInletSpeciModule.inlet_num
        End If
        ' Both size unit indices are reset to 1 on every count change. This overrides any unit the
        ' user had picked for the inlet length or width.
        CracInletSpeciModule.inlet_lunit = 1
        CracInletSpeciModule.inlet_wunit = 1
        ' Exactly one of the six picture boxes stays visible, chosen by orientation and by count:
        ' more than two, two, or one and below.
        If CracInletSpeciModule.crlen > CracInletSpeciModule.crwid Then
            ' With the length greater than the width and three or more inlets, only PictureBox6 is
            ' shown.
            If CracInletSpeciModule.inlet_num > 2 Then
                PictureBox1.Visible = False
                PictureBox2.Visible = False
                PictureBox3.Visible = False
                PictureBox4.Visible = False
                PictureBox5.Visible = False
                PictureBox6.Visible = True
            ElseIf CracInletSpeciModule.inlet_num > 1 Then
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
            ' max_inlet_len and max_inlet_wid use the same formulas as inlet_len and inlet_wid
            ' above, so right after this handler runs they hold equal values. They are stored in
            ' the form's own fields rather than in the module.
            max_inlet_len = (CracInletSpeciModule.crlen - (CracInletSpeciModule.inlet_num + 1) * Delta_x) / CracInletSpeciModule.inlet_num
            max_inlet_wid = CracInletSpeciModule.crwid - 2 * Delta_z
        Else
            ' Width-wise layout, which includes the equal-sides case: PictureBox5 for three or
            ' more inlets, PictureBox2 for two, and PictureBox3 for any lower count.
            If CracInletSpeciModule.inlet_num > 2 Then
                PictureBox1.Visible = False
                PictureBox2.Visible = False
                PictureBox3.Visible = False
                PictureBox4.Visible = False
                PictureBox5.Visible = True
                PictureBox6.Visible = False
            ElseIf CracInletSpeciModule.inlet_num > 1 Then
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

            ' The limits match the width-wise size formulas: the full length less two Delta_x
            ' borders, and the width shared by n inlets and n + 1 Delta_z gaps.
            max_inlet_len = CracInletSpeciModule.crlen - 2 * Delta_x
            max_inlet_wid = (CracInletSpeciModule.crwid - (CracInletSpeciModule.inlet_num + 1) * Delta_z) / CracInletSpeciModule.inlet_num
        End If
        ' The computed sizes are written into the text boxes through Visual Basic's implicit
        ' Double-to-String conversion.
        inletLen.Text = CracInletSpeciModule.inlet_len
        inletWid.Text = CracInletSpeciModule.inlet_wid
        ' The unit combo boxes are set to the index 1 stored just above, so each combo must
        ' already hold at least two items.
        inletLenunit.SelectedIndex = CracInletSpeciModule.inlet_lunit
        inletwidUnit.SelectedIndex = CracInletSpeciModule.inlet_wunit
        ' Both position cursors start one gap in from the rectangle's origin. Only the cursor
        ' along the layout direction moves in the loop; the other stays at its border value for
        ' every inlet.
        Dim x = Delta_x
        Dim z = Delta_z
        ' This loop runs once per inlet and runs zero times when the count is 0. Each inlet's
        ' start offset and its unit index 1 are recorded before the cursor moves on by one inlet
        ' plus one gap.
        For j = 0 To CracInletSpeciModule.inlet_num - 1
            If crlength > crwidth Then
                ' With length 10, Delta_x 1, Delta_z 0.5 and 3 inlets of length 2, the x offsets
                ' come out as 1, 4 and 7 and every z offset is 0.5. The last inlet ends at 9,
                ' which leaves a final gap of 1.
                CracInletSpeciModule.inlet_offx(j) = x
                CracInletSpeciModule.inlet_offz(j) = z
                CracInletSpeciModule.inlet_offxu(j) = 1
                CracInletSpeciModule.inlet_offzu(j) = 1
                ' Each step moves by inlet_len + Delta_x, so the next inlet starts exactly one gap
                ' after the current one ends.
                x = x + CracInletSpeciModule.inlet_len + Delta_x
            Else
                ' In the width-wise layout, every inlet shares the x offset Delta_x, and the z
                ' offsets step by inlet_wid + Delta_z.
                CracInletSpeciModule.inlet_offx(j) = x
                CracInletSpeciModule.inlet_offz(j) = z
                CracInletSpeciModule.inlet_offxu(j) = 1
                CracInletSpeciModule.inlet_offzu(j) = 1

                ' With Delta_z 1 and an inlet width of 3.5, the z offsets come out as 1 and 5.5
                ' for two inlets, and the second inlet ends at 9 inside a width of 10.
                z = z + CracInletSpeciModule.inlet_wid + Delta_z
            End If
        Next
        ' The scroll panel is returned to its top-left before rows are shown or hidden, so the
        ' first offset rows are in view after the count changes.
        Panel1.AutoScrollPosition = New Point(0, 0)
        ' Each case shows the first i offset rows, each made of an X label, box and unit combo and
        ' a Z label, box and unit combo. It fills them from array indices 0 to i - 1 and hides the
        ' rows above i. A count of 0 or above 6 matches no case, so the rows keep their earlier
        ' visibility and text.
        Select Case i
            ' A single inlet: only row 1 is shown, filled from index 0.
            Case 1
                Label8.Visible = True
                inletOffX1.Visible = True
                inletOffX1unit.Visible = True
                inletOffX1.Text = CracInletSpeciModule.inlet_offx(0)
                inletOffX1unit.SelectedIndex = CracInletSpeciModule.inlet_offxu(0)
                ' The label for the first Z offset is the control named Label. Labels 20 to 24
                ' belong to the Z offsets of rows 2 to 6.
                Label.Visible = True
                inletOffZ1.Visible = True
                inletOffZ1unit.Visible = True
                inletOffZ1.Text = CracInletSpeciModule.inlet_offz(0)
                inletOffZ1unit.SelectedIndex = CracInletSpeciModule.inlet_offzu(0)
                ' Rows 2 to 6 are hidden but keep their old text, which a later higher count
                ' overwrites from the new arrays.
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
            ' Two inlets: rows 1 and 2 are shown, filled from indices 0 and 1, and rows 3 to 6 are
            ' hidden.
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
                inletOffX2.Text = CracInletSpeciModule.inlet_offx(1)
                inletOffX2unit.SelectedIndex = CracInletSpeciModule.inlet_offxu(1)
                Label20.Visible = True
                inletOffZ2.Visible = True
                inletOffZ2unit.Visible = True
                inletOffZ2.Text = CracInletSpeciModule.inlet_offz(1)
                inletOffZ2unit.SelectedIndex = CracInletSpeciModule.inlet_offzu(1)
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
            ' Three inlets: rows 1 to 3 are shown, filled from indices 0 to 2, and rows 4 to 6 are
            ' hidden.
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
            ' Four inlets: rows 1 to 4 are shown, filled from indices 0 to 3, and rows 5 and 6 are
            ' hidden.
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
            ' Five inlets: rows 1 to 5 are shown, filled from indices 0 to 4, and only row 6 is
            ' hidden.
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
                inletOffZ5.Text = CracInletSpeciModule.inlet_offz(4)
                inletOffZ5unit.SelectedIndex = CracInletSpeciModule.inlet_offzu(4)
                Label13.Visible = False
                inletOffX6.Visible = False
                inletOffX6unit.Visible = False
                Label24.Visible = False
                inletOffZ6.Visible = False
                inletOffZ6unit.Visible = False
            ' Six inlets: every row is shown and nothing is hidden. Index 5 is the highest entry
            ' the loop filled, while the arrays themselves run to index 6.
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
                ' The sixth row reads index 5, which is the last offset the loop wrote for a count
                ' of 6.
                inletOffX6.Text = CracInletSpeciModule.inlet_offx(5)
                inletOffX6unit.SelectedIndex = CracInletSpeciModule.inlet_offxu(5)
                Label24.Visible = True
                inletOffZ6.Visible = True
                inletOffZ6unit.Visible = True
                inletOffZ6.Text = CracInletSpeciModule.inlet_offz(5)
                inletOffZ6unit.SelectedIndex = CracInletSpeciModule.inlet_offzu(5)
        End Select
        End If
    End Sub

End Class
