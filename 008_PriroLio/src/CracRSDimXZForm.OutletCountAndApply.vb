' Handles two events of the crack dimension dialog: a change to the outlet count and a click on
' the apply button. When the count changes, the inlet length and width are read from
' CracInletSpeciModule, the longer side is split into that many equal outlets with gaps of delta_x
' or delta_z between and around them, and the resulting size and per-outlet offsets are written
' into form fields (outlet_len, outlet_wid, the outlet_off arrays and their unit arrays). The
' handler then shows one of six layout pictures and up to six rows of offset controls filled from
' those arrays. The apply button runs updateInletCrack and then updateOutletCrack, and sets the
' dialog result to OK only when both return True.
Imports Welvoro.RSFLib
Partial Public Class CracRSDimXZForm
    Inherits System.Windows.Forms.Form

#Region "GlobalVariant"
#End Region

#Region "outlet"

    ''' <summary>
    ''' Rebuilds the whole outlet layout from scratch whenever the count changes, so any offsets or
    ''' sizes entered for the previous count are overwritten with evenly spaced defaults. The shared
    ''' fields it fills are the ones the offset text boxes and unit combo boxes display.
    ''' </summary>
    Private Sub outletNum_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles outletNum.ValueChanged
        Dim i, index As Integer
        Dim crx, cry, crlen, crwid As Double
        Dim max_len, max_len_num, max_wid_num As Integer
        Dim len_remainder, wid_remainder As Double
        Dim thelem As System.Windows.Forms.ListViewItem
        ' When flag is False the handler changes nothing, so setting outletNum.Value while flag is
        ' False leaves the arrays, sizes and controls as they were.
        If flag Then
            ' The inlet length and width copied here drive every size and offset below; the
            ' outlets are laid out inside this rectangle.
            crx = CracInletSpeciModule.crx : cry = CracInletSpeciModule.cry : crlen = CracInletSpeciModule.crlen : crwid = CracInletSpeciModule.crwid
            thelem = New ListViewItem

            ' The numeric control's value becomes both the outlet count stored in outlet_num and
            ' the selector for which rows of offset controls are shown further down.
            index = Convert.ToInt32(outletNum.Value)

            outlet_num = index
            'ReDim those variant which can influenced by the outlet number
            ReDim outlet_offx(outlet_num)
            ReDim outlet_offxu(outlet_num)
            ReDim outlet_offz(outlet_num)
            ReDim outlet_offzu(outlet_num)

            'ReDim outlet length and width
            If crlen > crwid Then
                ' Length is the longer side, so the outlets sit in a row along it: n outlets leave
                ' n+1 gaps of delta_x, and the rest is shared equally. For example, crlen=10,
                ' crwid=4, delta_x=delta_z=0.5 and n=3 give (10-4*0.5)/3 ≈ 2.667 for the length
                ' and 4-2*0.5 = 3 for the width. The operands are Double, so a count of zero gives
                ' an infinite or NaN size instead of raising an error.
                outlet_len = (crlen - (outlet_num + 1) * delta_x) / outlet_num
                outlet_wid = crwid - 2 * delta_z
            Else
                ' Width is the longer side or the two are equal, so the outlets are stacked along
                ' the width instead and only one delta_x margin is removed from each end of the
                ' length.
                outlet_len = (crlen - 2 * delta_x)
                outlet_wid = (crwid - (outlet_num + 1) * delta_z) / outlet_num
            End If
            ' Both size unit selectors are reset to list index 1, matching the unit index given to
            ' every offset in the loop below.
            outlet_lunit = 1
            outlet_wunit = 1

            'Set Pictuebox for outlet condition
            If CracInletSpeciModule.crlen > CracInletSpeciModule.crwid Then
                ' Exactly one of the six pictures is left visible. With length longer than width,
                ' a count above 2 shows PictureBox6, a count of 2 shows PictureBox1, and any other
                ' count shows PictureBox4.
                Select Case outlet_num
                    Case Is > 2
                        PictureBox1.Visible = False
                        PictureBox2.Visible = False
                        PictureBox3.Visible = False
                        PictureBox4.Visible = False
                        PictureBox5.Visible = False
                        PictureBox6.Visible = True
                    Case 2
                        PictureBox1.Visible = True
                        PictureBox2.Visible = False
                        PictureBox3.Visible = False
                        PictureBox4.Visible = False
                        PictureBox5.Visible = False
                        PictureBox6.Visible = False
                    Case Else
                        PictureBox1.Visible = False
                        PictureBox2.Visible = False
                        PictureBox3.Visible = False
                        PictureBox4.Visible = True
                        PictureBox5.Visible = False
                        PictureBox6.Visible = False
                End Select

                ' Uses the same formulas as outlet_len and outlet_wid above, stored in separate
                ' fields, so right after a count change the default size and these values are
                ' equal.
                max_outlet_len = (crlen - (outlet_num + 1) * delta_x) / outlet_num
                max_outlet_wid = crwid - 2 * delta_z
            Else
                ' Same choice for the case where width is the longer side or equal to length: a
                ' count above 2 shows PictureBox5, a count of 2 shows PictureBox2, and any other
                ' count shows PictureBox3.
                Select Case outlet_num
                    Case Is > 2
                        PictureBox1.Visible = False
                        PictureBox2.Visible = False
                        PictureBox3.Visible = False
                        PictureBox4.Visible = False
                        PictureBox5.Visible = True
                        PictureBox6.Visible = False
                    Case 2
                        PictureBox1.Visible = False
                        PictureBox2.Visible = True
                        PictureBox3.Visible = False
                        PictureBox4.Visible = False
                        PictureBox5.Visible = False
                        PictureBox6.Visible = False
                    Case Else
                        PictureBox1.Visible = False
                        PictureBox2.Visible = False
                        PictureBox3.Visible = True
                        PictureBox4.Visible = False
                        PictureBox5.Visible = False
                        PictureBox6.Visible = False
                End Select

                max_outlet_len = crlen - 2 * delta_x
                max_outlet_wid = (crwid - (outlet_num + 1) * delta_z) / outlet_num
            End If

            ' The Double sizes are assigned to Text through implicit conversion, so the boxes show
            ' the computed defaults in their full default string form.
            outletLen.Text = outlet_len
            outletWid.Text = outlet_wid
            outletLenUnit.SelectedIndex = outlet_lunit
            outletWidUnit.SelectedIndex = outlet_wunit

            ' ReDim without Preserve gives fresh zero-filled arrays of outlet_num+1 elements,
            ' indices 0 to outlet_num. The loop below fills only indices 0 to outlet_num-1, so the
            ' last element stays zero.
            ReDim outlet_offx(outlet_num)
            ReDim outlet_offxu(outlet_num)
            ReDim outlet_offz(outlet_num)
            ReDim outlet_offzu(outlet_num)

            Dim prevOffX As Double
            Dim prevOffZ As Double
            ' The first outlet starts one gap in from the corner on both axes, which leaves the
            ' same margin before it as between outlets.
            prevOffX = delta_x
            prevOffZ = delta_z

            ' Offsets step along the same axis that was divided above, so the outlets and gaps add
            ' up exactly to the inlet side.
            For i = 0 To outlet_num - 1

                If crlen > crwid Then
                    ' Row along the length: z stays at delta_z for every outlet and x moves on by
                    ' one outlet length plus one gap. With the numbers above, x is 0.5, then
                    ' 0.5+2.667+0.5 ≈ 3.667, then ≈ 6.833. The last outlet ends at 6.833+2.667 =
                    ' 9.5, leaving a delta_x margin of 0.5 before crlen=10.
                    outlet_offx(i) = prevOffX
                    outlet_offz(i) = prevOffZ
                    outlet_offxu(i) = 1
                    outlet_offzu(i) = 1
                    prevOffX = prevOffX + outlet_len + delta_x
                Else
                    ' Column along the width: x stays at delta_x and z steps by
                    ' outlet_wid+delta_z. The last outlet ends one delta_z short of crwid in the
                    ' same way.
                    outlet_offx(i) = prevOffX
                    outlet_offz(i) = prevOffZ
                    outlet_offxu(i) = 1
                    outlet_offzu(i) = 1
                    prevOffZ = prevOffZ + outlet_wid + delta_z
                End If
            Next

            ' Scrolls the offset panel back to its top-left, so the first outlet rows are in view
            ' after rows are shown or hidden below.
            Panel2.AutoScrollPosition = New System.Drawing.Point(0, 0)

            ' Each case shows the label, text box and unit combo for the first index outlets on
            ' both axes, fills them from the arrays just built, and hides the rest of the six
            ' rows. A count outside 1 to 6 matches no case, so the rows keep whatever visibility
            ' and values they had before.
            Select Case index
                ' One outlet: only the first X row (Label29) and Z row (Label18) remain visible,
                ' showing outlet_offx(0) and outlet_offz(0). With a single outlet along the
                ' length, that is x=delta_x and z=delta_z.
                Case 1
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
                ' Two outlets: rows for indices 0 and 1 are shown, with the second pair labelled
                ' by Label28 and Label17. Rows 3 to 6 are hidden.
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
                ' Three outlets: the third pair (Label27, Label16) shows index 2. Rows 4 to 6 are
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
                ' Four outlets: the fourth pair (Label26, Label15) shows index 3. Rows 5 and 6 are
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
                ' Five outlets: the fifth pair (Label25, Label14) shows index 4. Only the sixth
                ' row is hidden.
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

                ' Six outlets: every row is shown and the sixth pair (Label19, Label4) reads index
                ' 5, the highest index this handler fills. There is no case that hides all rows.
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
#End Region



#Region "confirm"

    ''' <summary>
    ''' Applies the dialog in a fixed order: inlet first, then outlet. If updateInletCrack returns
    ''' False, updateOutletCrack is never called and the form's DialogResult is left unchanged, so a
    ''' dialog opened with ShowDialog stays open.
    ''' </summary>
    Private Sub aaplyBttn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles aaplyBttn.Click
        Dim res As Boolean
        res = updateInletCrack()
        ' The outlet update runs only after a successful inlet update, so a failed inlet step
        ' never leaves outlet data applied on its own.
        If res Then res = updateOutletCrack()
        ' Setting DialogResult to OK on a form shown with ShowDialog closes it and reports OK to
        ' the caller, and this happens only when both updates return True.
        If res Then Me.DialogResult = Windows.Forms.DialogResult.OK
    End Sub

#End Region

End Class
