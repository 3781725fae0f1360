' Keeps a dialog's outlet layout in step with its outlet count and closes the dialog when both
' apply steps succeed. When the count spinner changes, the handler reads the crack length and
' width from CracInletSpeciModule. It splits the longer side into equal outlets separated by
' Delta_x or Delta_z gaps and fills the offset and unit arrays. It then copies those values into
' up to six offset rows whose visibility matches the count. The computed sizes, offsets and units
' are held in form fields, so they keep their values after the handler returns. The apply handler
' chains updateInletCrack and updateOutletCrack and sets an OK result only when both return True.
Partial Public Class CracRSDimXYForm
    Inherits System.Windows.Forms.Form



    ''' <summary>
    ''' Rebuilds every outlet-related field and on-screen row from the new count. Nothing the user
    ''' typed earlier into the offset boxes survives a change of count, because offsets are
    ''' recomputed from the crack size and margins alone.
    ''' </summary>
    Private Sub outletNum_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles outletNum.ValueChanged
        ' The whole body is skipped while flag is False, so setting outletNum.Value while flag is
        ' False leaves the layout fields, arrays and rows untouched.
        If flag Then


            Dim i As Integer
            Dim j As Integer

            ' Crack dimensions are read from module-level values at every change, so an update to
            ' those values in the module is picked up the next time the count changes; crlen and
            ' crwid drive every size computed below.
            Dim crx As Double = CracInletSpeciModule.crx
            Dim cry As Double = CracInletSpeciModule.cry
            Dim crlen As Double = CracInletSpeciModule.crlen
            Dim crwid As Double = CracInletSpeciModule.crwid

            Dim item As System.Windows.Forms.ListViewItem

            item = New System.Windows.Forms.ListViewItem

            ' j keeps the count for the Select Case further down, while outlet_num stores it in
            ' the form's field for the size formulas and the loop.
            j = Convert.ToInt32(outletNum.Value)
            outlet_num = j
            ' ReDim without Preserve creates new zero-filled arrays with upper bound outlet_num,
            ' so each has outlet_num + 1 slots. Only indices 0 to outlet_num - 1 are filled later,
            ' and any earlier offsets and units are discarded.
            ReDim outlet_offx(outlet_num)
            ReDim outlet_offxu(outlet_num)
            ReDim outlet_offz(outlet_num)
            ReDim outlet_offzu(outlet_num)



            ' Outlets are laid out along the longer side. When length exceeds width, they sit in a
            ' row along x and each spans the full width less a Delta_z margin on both sides;
            ' otherwise they stack along z. Equal sides take the else branch.
            If crlen > crwid Then
                ' There are outlet_num + 1 gaps along x, one before each outlet and one after the
                ' last. Example: crlen 10, Delta_x 0.5, 3 outlets gives (10 - 4 * 0.5) / 3 = 8 /
                ' 3, about 2.667; with crwid 4 and Delta_z 0.5, outlet_wid = 4 - 1 = 3.
                outlet_len = (crlen - (outlet_num + 1) * Delta_x) / outlet_num
                outlet_wid = crwid - 2 * Delta_z
            Else
                ' Mirror case: with crlen 4, crwid 10, both margins 0.5 and 2 outlets, outlet_len
                ' = 4 - 1 = 3 and outlet_wid = (10 - 3 * 0.5) / 2 = 4.25.
                outlet_len = crlen - 2 * Delta_x
                outlet_wid = (crwid - (outlet_num + 1) * Delta_z) / outlet_num
            End If


            ' Unit index 1 is preselected for both sizes and is pushed into the two unit combo
            ' boxes below.
            outlet_lunit = 1
            outlet_wunit = 1

            ' Both orientation branches choose the picture the same way, by count alone:
            ' PictureBox2 for two or more outlets and PictureBox1 otherwise, with boxes 3 to 6
            ' hidden in every case.
            If crlen > crwid Then

                ' The "more than two" and "exactly two" branches set identical visibility, so any
                ' count from 2 to 6 shows the same picture.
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
                        ' Reached for a count of 1, and also for any count below 1 the spinner
                        ' might allow.
                        PictureBox1.Visible = True
                        PictureBox2.Visible = False
                        PictureBox3.Visible = False
                        PictureBox4.Visible = False
                        PictureBox5.Visible = False
                        PictureBox6.Visible = False
                    End If
                End If

                ' Same formulas as outlet_len and outlet_wid in the first block, so these fields
                ' start equal to the sizes just computed for the current count along x.
                max_outlet_len = (crlen - (outlet_num + 1) * Delta_x) / outlet_num
                max_outlet_wid = crwid - 2 * Delta_z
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

                ' Same formulas as the else branch of the first block, so for the stacked-along-z
                ' layout these fields match outlet_len and outlet_wid.
                max_outlet_len = crlen - 2 * Delta_x
                max_outlet_wid = (crwid - (outlet_num + 1) * Delta_z) / outlet_num
            End If

            ' Assigning a Double to Text uses implicit conversion with the current culture's
            ' formatting. This code applies no rounding, so a value such as 8 / 3 appears with all
            ' its digits.
            outletLen.Text = outlet_len
            outletWid.Text = outlet_wid
            ' SelectedIndex 1 needs at least two entries in each unit combo box; a box with fewer
            ' entries throws ArgumentOutOfRangeException here.
            outletLenUnit.SelectedIndex = outlet_lunit
            outletWidUnit.SelectedIndex = outlet_wunit
            ' The four arrays are created again, zero-filled and with the same bounds, immediately
            ' before the loop that fills them.
            ReDim outlet_offx(outlet_num)
            ReDim outlet_offxu(outlet_num)
            ReDim outlet_offz(outlet_num)
            ReDim outlet_offzu(outlet_num)

            ' x and z are running cursors that start one margin in from the crack's edge; only the
            ' cursor along the longer side advances.
            Dim x, z As Double
            x = Delta_x
            z = Delta_z

            ' Fills one offset pair and its units per outlet. Each offset is the near edge of that
            ' outlet, measured from the crack's edge.
            For i = 0 To outlet_num - 1

                If crlen > crwid Then

                    ' Every outlet shares the same z offset, Delta_z. x moves on by one outlet
                    ' length plus one gap. Tracing the 3-outlet example: x offsets are 0.5, 3.667
                    ' and 6.833, and the last outlet ends at 9.5, leaving the final 0.5 gap before
                    ' crlen 10.
                    outlet_offx(i) = x
                    outlet_offz(i) = z
                    ' Offset units are all set to index 1, matching the size units chosen above.
                    outlet_offxu(i) = 1
                    outlet_offzu(i) = 1
                    x = x + outlet_len + Delta_x
                Else

                    ' Stacked along z, x stays at Delta_x and z advances by outlet_wid + Delta_z.
                    ' In the 2-outlet example, z offsets are 0.5 and 5.25, and the second outlet
                    ' ends at 9.5, leaving 0.5 to crwid 10.
                    outlet_offx(i) = x
                    outlet_offz(i) = z
                    outlet_offxu(i) = 1
                    outlet_offzu(i) = 1
                    z = z + outlet_wid + Delta_z

                End If
            Next
            ' Scrolls the offsets panel back to its origin before rows are shown or hidden, so the
            ' first row is in view after the count changes.
            Panel2.AutoScrollPosition = New System.Drawing.Point(0, 0)

            ' A count of k shows rows 1 to k and hides the rest, and row k displays element k - 1
            ' of the offset and unit arrays. Counts outside 1 to 6 match no case: every row keeps
            ' its previous visibility and text, even though the arrays were already rebuilt.
            Select Case j
                ' One outlet: only row 1's X and Z label, text box and unit box are shown and
                ' filled from index 0.
                Case 1

                    ' Label numbers do not follow row numbers. X rows 1 to 6 use Label29, 28, 27,
                    ' 26, 25 and 19, and Z rows use Label18, 17, 16, 15, 14 and 4. Any row change
                    ' must keep these pairings in all six cases.
                    Label29.Visible = True
                    outletOffX1.Visible = True
                    outletOffX1unit.Visible = True
                    outletOffX1.Text = outlet_offx(0)
                    outletOffX1unit.SelectedIndex = outlet_offxu(0)

                    Label18.Visible = True
                    outletOffZ1.Visible = True
                    outletOffZ1unit.Visible = True
                    outletOffZ1.Text = outlet_offz(0)
                    outletOffZ1unit.SelectedIndex = outlet_offzu(0)

                    ' Hidden rows are not cleared, so text left from a larger count stays in their
                    ' boxes until a later count shows and refills them.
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


                ' Two outlets: rows 1 and 2 are shown from indices 0 and 1; rows 3 to 6 are
                ' hidden.
                Case 2

                    Label29.Visible = True
                    outletOffX1.Visible = True
                    outletOffX1unit.Visible = True
                    outletOffX1.Text = outlet_offx(0)
                    outletOffX1unit.SelectedIndex = outlet_offxu(0)

                    Label18.Visible = True
                    outletOffZ1.Visible = True
                    outletOffZ1unit.Visible = True
                    outletOffZ1.Text = outlet_offz(0)
                    outletOffZ1unit.SelectedIndex = outlet_offzu(0)

                    Label28.Visible = True
                    outletOffX2.Visible = True
                    outletOffX2unit.Visible = True
                    outletOffX2.Text = outlet_offx(1)
                    outletOffX2unit.SelectedIndex = outlet_offxu(1)

                    Label17.Visible = True
                    outletOffZ2.Visible = True
                    outletOffZ2unit.Visible = True
                    outletOffZ2.Text = outlet_offz(1)
                    outletOffZ2unit.SelectedIndex = outlet_offzu(1)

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

                ' Three outlets: rows 1 to 3 are shown from indices 0 to 2; rows 4 to 6 are
                ' hidden.
                Case 3

                    Label29.Visible = True
                    outletOffX1.Visible = True
                    outletOffX1unit.Visible = True
                    outletOffX1.Text = outlet_offx(0)
                    outletOffX1unit.SelectedIndex = outlet_offxu(0)

                    Label18.Visible = True
                    outletOffZ1.Visible = True
                    outletOffZ1unit.Visible = True
                    outletOffZ1.Text = outlet_offz(0)
                    outletOffZ1unit.SelectedIndex = outlet_offzu(0)

                    Label28.Visible = True
                    outletOffX2.Visible = True
                    outletOffX2unit.Visible = True
                    outletOffX2.Text = outlet_offx(1)
                    outletOffX2unit.SelectedIndex = outlet_offxu(1)

                    Label17.Visible = True
                    outletOffZ2.Visible = True
                    outletOffZ2unit.Visible = True
                    outletOffZ2.Text = outlet_offz(1)
                    outletOffZ2unit.SelectedIndex = outlet_offzu(1)

                    Label27.Visible = True
                    outletOffX3.Visible = True
                    outletOffX3unit.Visible = True
                    outletOffX3.Text = outlet_offx(2)
                    outletOffX3unit.SelectedIndex = outlet_offxu(2)

                    Label16.Visible = True
                    outletOffZ3.Visible = True
                    outletOffZ3unit.Visible = True
                    outletOffZ3.Text = outlet_offz(2)
                    outletOffZ3unit.SelectedIndex = outlet_offzu(2)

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

                ' Four outlets: rows 1 to 4 are shown from indices 0 to 3; rows 5 and 6 are
                ' hidden.
                Case 4

                    Label29.Visible = True
                    outletOffX1.Visible = True
                    outletOffX1unit.Visible = True
                    outletOffX1.Text = outlet_offx(0)
                    outletOffX1unit.SelectedIndex = outlet_offxu(0)

                    Label18.Visible = True
                    outletOffZ1.Visible = True
                    outletOffZ1unit.Visible = True
                    outletOffZ1.Text = outlet_offz(0)
                    outletOffZ1unit.SelectedIndex = outlet_offzu(0)

                    Label28.Visible = True
                    outletOffX2.Visible = True
                    outletOffX2unit.Visible = True
                    outletOffX2.Text = outlet_offx(1)
                    outletOffX2unit.SelectedIndex = outlet_offxu(1)

                    Label17.Visible = True
                    outletOffZ2.Visible = True
                    outletOffZ2unit.Visible = True
                    outletOffZ2.Text = outlet_offz(1)
                    outletOffZ2unit.SelectedIndex = outlet_offzu(1)

                    Label27.Visible = True
                    outletOffX3.Visible = True
                    outletOffX3unit.Visible = True
                    outletOffX3.Text = outlet_offx(2)
                    outletOffX3unit.SelectedIndex = outlet_offxu(2)

                    Label16.Visible = True
                    outletOffZ3.Visible = True
                    outletOffZ3unit.Visible = True
                    outletOffZ3.Text = outlet_offz(2)
                    outletOffZ3unit.SelectedIndex = outlet_offzu(2)

                    Label26.Visible = True
                    outletOffX4.Visible = True
                    outletOffX4unit.Visible = True
                    outletOffX4.Text = outlet_offx(3)
                    outletOffX4unit.SelectedIndex = outlet_offxu(3)

                    Label15.Visible = True
                    outletOffZ4.Visible = True
                    outletOffZ4unit.Visible = True
                    outletOffZ4.Text = outlet_offz(3)
                    outletOffZ4unit.SelectedIndex = outlet_offzu(3)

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

                ' Five outlets: rows 1 to 5 are shown from indices 0 to 4; only row 6 is hidden.
                Case 5

                    Label29.Visible = True
                    outletOffX1.Visible = True
                    outletOffX1unit.Visible = True
                    outletOffX1.Text = outlet_offx(0)
                    outletOffX1unit.SelectedIndex = outlet_offxu(0)

                    Label18.Visible = True
                    outletOffZ1.Visible = True
                    outletOffZ1unit.Visible = True
                    outletOffZ1.Text = outlet_offz(0)
                    outletOffZ1unit.SelectedIndex = outlet_offzu(0)

                    Label28.Visible = True
                    outletOffX2.Visible = True
                    outletOffX2unit.Visible = True
                    outletOffX2.Text = outlet_offx(1)
                    outletOffX2unit.SelectedIndex = outlet_offxu(1)

                    Label17.Visible = True
                    outletOffZ2.Visible = True
                    outletOffZ2unit.Visible = True
                    outletOffZ2.Text = outlet_offz(1)
                    outletOffZ2unit.SelectedIndex = outlet_offzu(1)

                    Label27.Visible = True
                    outletOffX3.Visible = True
                    outletOffX3unit.Visible = True
                    outletOffX3.Text = outlet_offx(2)
                    outletOffX3unit.SelectedIndex = outlet_offxu(2)

                    Label16.Visible = True
                    outletOffZ3.Visible = True
                    outletOffZ3unit.Visible = True
                    outletOffZ3.Text = outlet_offz(2)
                    outletOffZ3unit.SelectedIndex = outlet_offzu(2)

                    Label26.Visible = True
                    outletOffX4.Visible = True
                    outletOffX4unit.Visible = True
                    outletOffX4.Text = outlet_offx(3)
                    outletOffX4unit.SelectedIndex = outlet_offxu(3)

                    Label15.Visible = True
                    outletOffZ4.Visible = True
                    outletOffZ4unit.Visible = True
                    outletOffZ4.Text = outlet_offz(3)
                    outletOffZ4unit.SelectedIndex = outlet_offzu(3)

                    Label25.Visible = True
                    outletOffX5.Visible = True
                    outletOffX5unit.Visible = True
                    outletOffX5.Text = outlet_offx(4)
                    outletOffX5unit.SelectedIndex = outlet_offxu(4)

                    Label14.Visible = True
                    outletOffZ5.Visible = True
                    outletOffZ5unit.Visible = True
                    outletOffZ5.Text = outlet_offz(4)
                    outletOffZ5unit.SelectedIndex = outlet_offzu(4)

                    Label19.Visible = False
                    outletOffX6.Visible = False
                    outletOffX6unit.Visible = False

                    Label4.Visible = False
                    outletOffZ6.Visible = False
                    outletOffZ6unit.Visible = False

                ' Six is the largest count with its own rows. Every row is shown, and index 5 is
                ' the highest element read, the last one the loop filled.
                Case 6

                    Label29.Visible = True
                    outletOffX1.Visible = True
                    outletOffX1unit.Visible = True
                    outletOffX1.Text = outlet_offx(0)
                    outletOffX1unit.SelectedIndex = outlet_offxu(0)

                    Label18.Visible = True
                    outletOffZ1.Visible = True
                    outletOffZ1unit.Visible = True
                    outletOffZ1.Text = outlet_offz(0)
                    outletOffZ1unit.SelectedIndex = outlet_offzu(0)

                    Label28.Visible = True
                    outletOffX2.Visible = True
                    outletOffX2unit.Visible = True
                    outletOffX2.Text = outlet_offx(1)
                    outletOffX2unit.SelectedIndex = outlet_offxu(1)

                    Label17.Visible = True
                    outletOffZ2.Visible = True
                    outletOffZ2unit.Visible = True
                    outletOffZ2.Text = outlet_offz(1)
                    outletOffZ2unit.SelectedIndex = outlet_offzu(1)

                    Label27.Visible = True
                    outletOffX3.Visible = True
                    outletOffX3unit.Visible = True
                    outletOffX3.Text = outlet_offx(2)
                    outletOffX3unit.SelectedIndex = outlet_offxu(2)

                    Label16.Visible = True
                    outletOffZ3.Visible = True
                    outletOffZ3unit.Visible = True
                    outletOffZ3.Text = outlet_offz(2)
                    outletOffZ3unit.SelectedIndex = outlet_offzu(2)

                    Label26.Visible = True
                    outletOffX4.Visible = True
                    outletOffX4unit.Visible = True
                    outletOffX4.Text = outlet_offx(3)
                    outletOffX4unit.SelectedIndex = outlet_offxu(3)

                    Label15.Visible = True
                    outletOffZ4.Visible = True
                    outletOffZ4unit.Visible = True
                    outletOffZ4.Text = outlet_offz(3)
                    outletOffZ4unit.SelectedIndex = outlet_offzu(3)

                    Label25.Visible = True
                    outletOffX5.Visible = True
                    outletOffX5unit.Visible = True
                    outletOffX5.Text = outlet_offx(4)
                    outletOffX5unit.SelectedIndex = outlet_offxu(4)

                    Label14.Visible = True
                    outletOffZ5.Visible = True
                    outletOffZ5unit.Visible = True
                    outletOffZ5.Text = outlet_offz(4)
                    outletOffZ5unit.SelectedIndex = outlet_offzu(4)

                    Label19.Visible = True
                    outletOffX6.Visible = True
                    outletOffX6unit.Visible = True
                    outletOffX6.Text = outlet_offx(5)
                    outletOffX6unit.SelectedIndex = outlet_offxu(5)

                    Label4.Visible = True
                    outletOffZ6.Visible = True
                    outletOffZ6unit.Visible = True
                    outletOffZ6.Text = outlet_offz(5)
                    outletOffZ6unit.SelectedIndex = outlet_offzu(5)

            End Select
        End If
    End Sub


    ''' <summary>
    ''' Runs the inlet update and then the outlet update, and marks the dialog OK only when both
    ''' succeed.
    ''' </summary>
    Private Sub aaplyBttn_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles aaplyBttn.Click


        ' updateOutletCrack is called only after updateInletCrack returns True; if either returns
        ' False, this handler leaves DialogResult unchanged.
        If updateInletCrack() Then
            If updateOutletCrack() Then
                ' On a form shown with ShowDialog, setting DialogResult closes it and makes
                ' ShowDialog return OK to the caller.
                Me.DialogResult = Windows.Forms.DialogResult.OK
            End If
        End If

    End Sub

End Class
