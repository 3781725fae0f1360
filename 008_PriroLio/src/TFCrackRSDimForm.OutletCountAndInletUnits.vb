' Handles the outlet count and the inlet unit selectors for the crack form. When the outlet count
' changes, the crack's longer side (crlen or crwid) is split into equal outlets separated by Delta
' gaps. A diagram picture box is then chosen from the flow direction, the crack shape and the
' count. Outlet offsets are laid out along that side, and only the offset rows for that count are
' shown. The unit handlers convert a stored value through feet, using returntofeetindex for the
' old unit and then returnUsingUnit for the new one, and write the new value and unit index back
' into shared fields. Each stored value and its unit index must therefore stay paired. The
' conversion factors match feet, inches, meters, centimeters and millimeters for indices 0 to 4.
#Region "Imports"

Imports GraphicsSurface
Imports Welvoro.CoolSim
#End Region


Partial Public Class TFCrackRSDimForm
    Inherits System.Windows.Forms.Form

#Region "General"

    ''' <summary>
    ''' Rebuilds the whole outlet layout from the crack size and the new count, replacing every
    ''' earlier outlet length, width, offset and unit setting. When flag is False nothing happens,
    ''' so outletNum can be set from code while flag is off without resetting the layout fields.
    ''' </summary>
    Private Sub outletNum_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles outletNum.ValueChanged
        'called whenever the number is changed
        If Me.flag Then
            Dim anum As Integer
            Dim i As Integer
            Dim xp As Double
            Dim zp As Double
            Dim leng As Double
            Dim wid As Double
            Dim aStr As System.Windows.Forms.ListViewItem

            ' Working copies of the crack size. xp and zp are overwritten before the offset loop,
            ' so only leng and wid matter from here.
            xp = crx
            zp = cry
            leng = crlen
            wid = crwid

            aStr = New System.Windows.Forms.ListViewItem

            ' NumericUpDown.Value is a Decimal. Convert.ToInt32 rounds it to the nearest whole
            ' number, with halves going to the even number, rather than truncating.
            anum = Convert.ToInt32(outletNum.Value)

            outlet_num = anum
            ' ReDim without Preserve discards any earlier offsets. An upper bound of anum gives
            ' anum+1 slots, one more than the loop fills.
            ReDim outlet_offx(anum), outlet_offxu(anum), outlet_offz(anum), outlet_offzu(anum)

            ' The outlets sit along the longer side, which needs outlet_num+1 gaps: one at each
            ' end and one between each pair. Across the other side only the two edge gaps are
            ' taken off. Example: leng 10, wid 4, Delta_x and Delta_z 0.5, 3 outlets gives length
            ' (10-4*0.5)/3 = 2.6667 and width 4-2*0.5 = 3. When length equals width, the Else
            ' branch splits the width.
            If leng > wid Then
                outlet_len = (leng - (outlet_num + 1) * Delta_x) / (outlet_num)
                outlet_wid = wid - 2 * Delta_z
            Else
                outlet_len = leng - 2 * Delta_x
                outlet_wid = (wid - (outlet_num + 1) * Delta_z) / (outlet_num)
            End If
            ' Both results are tagged with unit index 1, which is the index returntofeetindex
            ' divides by 12 and returnUsingUnit multiplies by 12.
            outlet_lunit = 1
            outlet_wunit = 1

            ' For Z flow the diagram depends only on the count: more than 2 outlets shows ZX3,
            ' exactly 2 shows ZX2, and otherwise ZX1. The crack shape only decides whether the
            ' maximum sizes are updated.
            If TFFlowDir = "+Z" Or TFFlowDir = "-Z" Then

                ' Here crlen and crwid are read directly, not the leng and wid copies. The values
                ' are the same, so this split agrees with the one above.
                If crlen > crwid Then
                    If outlet_num > 2 Then
                        Me.PictureBoxZX1.Visible = False
                        Me.PictureBoxZX2.Visible = False
                        Me.PictureBoxZX3.Visible = True
                        Me.PictureBoxZX4.Visible = False
                        Me.PictureBoxZX5.Visible = False
                        Me.PictureBoxZX6.Visible = False
                    Else
                        If outlet_num > 1 Then
                            Me.PictureBoxZX1.Visible = False
                            Me.PictureBoxZX2.Visible = True
                            Me.PictureBoxZX3.Visible = False
                            Me.PictureBoxZX4.Visible = False
                            Me.PictureBoxZX5.Visible = False
                            Me.PictureBoxZX6.Visible = False
                        Else
                            Me.PictureBoxZX1.Visible = True
                            Me.PictureBoxZX2.Visible = False
                            Me.PictureBoxZX3.Visible = False
                            Me.PictureBoxZX4.Visible = False
                            Me.PictureBoxZX5.Visible = False
                            Me.PictureBoxZX6.Visible = False
                        End If


                    End If


                    ' The maximum outlet size uses the same formula as outlet_len above. In the Z
                    ' branch it is only refreshed when crlen is greater than crwid; otherwise
                    ' max_outlet_len and max_outlet_wid keep their previous values.
                    Me.max_outlet_len = (crlen - (outlet_num + 1) * Delta_x) / (outlet_num)
                    Me.max_outlet_wid = crwid - 2 * Delta_z
                Else
                    If outlet_num > 2 Then
                        Me.PictureBoxZX1.Visible = False
                        Me.PictureBoxZX2.Visible = False
                        Me.PictureBoxZX3.Visible = True
                        Me.PictureBoxZX4.Visible = False
                        Me.PictureBoxZX5.Visible = False
                        Me.PictureBoxZX6.Visible = False
                    Else
                        If outlet_num > 1 Then
                            Me.PictureBoxZX1.Visible = False
                            Me.PictureBoxZX2.Visible = True
                            Me.PictureBoxZX3.Visible = False
                            Me.PictureBoxZX4.Visible = False
                            Me.PictureBoxZX5.Visible = False
                            Me.PictureBoxZX6.Visible = False
                        Else
                            Me.PictureBoxZX1.Visible = True
                            Me.PictureBoxZX2.Visible = False
                            Me.PictureBoxZX3.Visible = False
                            Me.PictureBoxZX4.Visible = False
                            Me.PictureBoxZX5.Visible = False
                            Me.PictureBoxZX6.Visible = False
                        End If

                    End If


                End If
            End If
            ' For X flow a long crack uses the second set of diagrams: ZX6 for more than 2
            ' outlets, ZX5 for 2 and ZX4 for 1. A wide or square crack reuses ZX1 to ZX3 as in the
            ' Z case. If the flow direction is none of the four strings, the picture boxes and
            ' maximum sizes are left unchanged.
            If TFFlowDir = "+X" Or TFFlowDir = "-X" Then


                If crlen > crwid Then
                    If outlet_num > 2 Then
                        Me.PictureBoxZX1.Visible = False
                        Me.PictureBoxZX2.Visible = False
                        Me.PictureBoxZX3.Visible = False
                        Me.PictureBoxZX4.Visible = False
                        Me.PictureBoxZX5.Visible = False
                        Me.PictureBoxZX6.Visible = True
                    Else
                        If outlet_num > 1 Then
                            Me.PictureBoxZX1.Visible = False
                            Me.PictureBoxZX2.Visible = False
                            Me.PictureBoxZX3.Visible = False
                            Me.PictureBoxZX4.Visible = False
                            Me.PictureBoxZX5.Visible = True
                            Me.PictureBoxZX6.Visible = False
                        Else
                            Me.PictureBoxZX1.Visible = False
                            Me.PictureBoxZX2.Visible = False
                            Me.PictureBoxZX3.Visible = False
                            Me.PictureBoxZX4.Visible = True
                            Me.PictureBoxZX5.Visible = False
                            Me.PictureBoxZX6.Visible = False
                        End If

                    End If

                    Me.max_outlet_len = (crlen - (outlet_num + 1) * Delta_x) / (outlet_num)
                    Me.max_outlet_wid = crwid - 2 * Delta_z
                Else
                    If outlet_num > 2 Then
                        Me.PictureBoxZX1.Visible = False
                        Me.PictureBoxZX2.Visible = False
                        Me.PictureBoxZX3.Visible = True
                        Me.PictureBoxZX4.Visible = False
                        Me.PictureBoxZX5.Visible = False
                        Me.PictureBoxZX6.Visible = False
                    Else
                        If outlet_num > 1 Then
                            Me.PictureBoxZX1.Visible = False
                            Me.PictureBoxZX2.Visible = True
                            Me.PictureBoxZX3.Visible = False
                            Me.PictureBoxZX4.Visible = False
                            Me.PictureBoxZX5.Visible = False
                            Me.PictureBoxZX6.Visible = False
                        Else
                            Me.PictureBoxZX1.Visible = True
                            Me.PictureBoxZX2.Visible = False
                            Me.PictureBoxZX3.Visible = False
                            Me.PictureBoxZX4.Visible = False
                            Me.PictureBoxZX5.Visible = False
                            Me.PictureBoxZX6.Visible = False
                        End If

                    End If

                    ' The wide-crack case splits the width, mirroring the Else branch of the
                    ' outlet size calculation above.
                    Me.max_outlet_len = crlen - 2 * Delta_x
                    Me.max_outlet_wid = (crwid - (outlet_num + 1) * Delta_z) / (outlet_num)
                End If
            End If


            ' The Double values are turned into text by implicit conversion, so they are shown
            ' unrounded, such as 2.66666666666667.
            outletLen.Text = outlet_len
            outletWid.Text = outlet_wid
            outletLenUnit.SelectedIndex = outlet_lunit
            outletWidUnit.SelectedIndex = outlet_wunit
            ' Reallocates the offset arrays again with the same bound and clears them, just before
            ' the loop fills them.
            ReDim outlet_offx(outlet_num), outlet_offxu(outlet_num), outlet_offz(outlet_num), outlet_offzu(outlet_num)
            ' The first outlet starts one gap in from both edges.
            xp = Delta_x
            zp = Delta_z
            ' Each outlet starts where the previous one ends plus one gap, along the longer side,
            ' and keeps the same coordinate on the other axis. With leng 10, outlet_len 2.6667 and
            ' gaps of 0.5, the x offsets are 0.5, 3.6667 and 6.8333. The last outlet ends at 9.5,
            ' which leaves the final 0.5 gap before the edge. Every offset is tagged with unit
            ' index 1.
            For i = 0 To outlet_num - 1          'x,z offset of each outlet
                If leng > wid Then
                    outlet_offx(i) = xp
                    outlet_offz(i) = zp
                    outlet_offxu(i) = 1
                    outlet_offzu(i) = 1
                    xp = xp + outlet_len + Delta_x
                Else
                    outlet_offx(i) = xp
                    outlet_offz(i) = zp
                    outlet_offxu(i) = 1
                    outlet_offzu(i) = 1
                    zp = zp + outlet_wid + Delta_z
                End If

            Next
            ' Scrolls the offset panel back to the top so the first outlet's row is visible after
            ' rows are shown or hidden.
            Panel2.AutoScrollPosition = New Point(0, 0)
            ' Case k shows and fills the first k rows from array slots 0 to k-1 and hides the
            ' rest. Each row is a pair of labels with an X box, an X unit box, a Z box and a Z
            ' unit box. There is no Case Else, so a count outside 1 to 6 leaves the rows as they
            ' were, even though the arrays and sizes have already been recomputed.
            Select Case anum
                ' One outlet: only row 1, which uses Label29 and Label18, stays visible.
                Case 1
                    Label29.Visible = True
                    Me.outletOffX1.Visible = True
                    Me.outletOffX1unit.Visible = True
                    Me.outletOffX1.Text = outlet_offx(0)
                    Me.outletOffX1unit.SelectedIndex = outlet_offxu(0)
                    Label18.Visible = True
                    Me.outletOffZ1.Visible = True
                    Me.outletOffZ1unit.Visible = True
                    Me.outletOffZ1.Text = outlet_offz(0)
                    Me.outletOffZ1unit.SelectedIndex = outlet_offzu(0)

                    Label28.Visible = False
                    Me.outletOffX2.Visible = False
                    Me.outletOffX2unit.Visible = False
                    Label17.Visible = False
                    Me.outletOffZ2.Visible = False
                    Me.outletOffZ2unit.Visible = False

                    Label27.Visible = False
                    Me.outletOffX3.Visible = False
                    Me.outletOffX3unit.Visible = False
                    Label16.Visible = False
                    Me.outletOffZ3.Visible = False
                    Me.outletOffZ3unit.Visible = False

                    Label26.Visible = False
                    Me.outletOffX4.Visible = False
                    Me.outletOffX4unit.Visible = False
                    Label15.Visible = False
                    Me.outletOffZ4.Visible = False
                    Me.outletOffZ4unit.Visible = False


                    Label25.Visible = False
                    Me.outletOffX5.Visible = False
                    Me.outletOffX5unit.Visible = False
                    Label14.Visible = False
                    Me.outletOffZ5.Visible = False
                    Me.outletOffZ5unit.Visible = False

                    Label19.Visible = False
                    Me.outletOffX6.Visible = False
                    Me.outletOffX6unit.Visible = False
                    Label4.Visible = False
                    Me.outletOffZ6.Visible = False
                    Me.outletOffZ6unit.Visible = False


                ' Two outlets: rows 1 and 2 are filled from slots 0 and 1, and rows 3 to 6 are
                ' hidden.
                Case 2
                    Label29.Visible = True
                    Me.outletOffX1.Visible = True
                    Me.outletOffX1unit.Visible = True
                    Me.outletOffX1.Text = outlet_offx(0)
                    Me.outletOffX1unit.SelectedIndex = outlet_offxu(0)
                    Label18.Visible = True
                    Me.outletOffZ1.Visible = True
                    Me.outletOffZ1unit.Visible = True
                    Me.outletOffZ1.Text = outlet_offz(0)
                    Me.outletOffZ1unit.SelectedIndex = outlet_offzu(0)

                    Label28.Visible = True
                    Me.outletOffX2.Visible = True
                    Me.outletOffX2unit.Visible = True
                    Me.outletOffX2.Text = outlet_offx(1)
                    Me.outletOffX2unit.SelectedIndex = outlet_offxu(1)
                    Label17.Visible = True
                    Me.outletOffZ2.Visible = True
                    Me.outletOffZ2unit.Visible = True
                    Me.outletOffZ2.Text = outlet_offz(1)
                    Me.outletOffZ2unit.SelectedIndex = outlet_offzu(1)

                    Label27.Visible = False
                    Me.outletOffX3.Visible = False
                    Me.outletOffX3unit.Visible = False
                    Label16.Visible = False
                    Me.outletOffZ3.Visible = False
                    Me.outletOffZ3unit.Visible = False

                    Label26.Visible = False
                    Me.outletOffX4.Visible = False
                    Me.outletOffX4unit.Visible = False
                    Label15.Visible = False
                    Me.outletOffZ4.Visible = False
                    Me.outletOffZ4unit.Visible = False


                    Label25.Visible = False
                    Me.outletOffX5.Visible = False
                    Me.outletOffX5unit.Visible = False
                    Label14.Visible = False
                    Me.outletOffZ5.Visible = False
                    Me.outletOffZ5unit.Visible = False

                    Label19.Visible = False
                    Me.outletOffX6.Visible = False
                    Me.outletOffX6unit.Visible = False
                    Label4.Visible = False
                    Me.outletOffZ6.Visible = False
                    Me.outletOffZ6unit.Visible = False

                ' Three outlets: row 3, which uses Label27 and Label16, shows slot 2.
                Case 3
                    Label29.Visible = True
                    Me.outletOffX1.Visible = True
                    Me.outletOffX1unit.Visible = True
                    Me.outletOffX1.Text = outlet_offx(0)
                    Me.outletOffX1unit.SelectedIndex = outlet_offxu(0)
                    Label18.Visible = True
                    Me.outletOffZ1.Visible = True
                    Me.outletOffZ1unit.Visible = True
                    Me.outletOffZ1.Text = outlet_offz(0)
                    Me.outletOffZ1unit.SelectedIndex = outlet_offzu(0)

                    Label28.Visible = True
                    Me.outletOffX2.Visible = True
                    Me.outletOffX2unit.Visible = True
                    Me.outletOffX2.Text = outlet_offx(1)
                    Me.outletOffX2unit.SelectedIndex = outlet_offxu(1)
                    Label17.Visible = True
                    Me.outletOffZ2.Visible = True
                    Me.outletOffZ2unit.Visible = True
                    Me.outletOffZ2.Text = outlet_offz(1)
                    Me.outletOffZ2unit.SelectedIndex = outlet_offzu(1)

                    Label27.Visible = True
                    Me.outletOffX3.Visible = True
                    Me.outletOffX3unit.Visible = True
                    Me.outletOffX3.Text = outlet_offx(2)
                    Me.outletOffX3unit.SelectedIndex = outlet_offxu(2)
                    Label16.Visible = True
                    Me.outletOffZ3.Visible = True
                    Me.outletOffZ3unit.Visible = True
                    Me.outletOffZ3.Text = outlet_offz(2)
                    Me.outletOffZ3unit.SelectedIndex = outlet_offzu(2)

                    Label26.Visible = False
                    Me.outletOffX4.Visible = False
                    Me.outletOffX4unit.Visible = False
                    Label15.Visible = False
                    Me.outletOffZ4.Visible = False
                    Me.outletOffZ4unit.Visible = False


                    Label25.Visible = False
                    Me.outletOffX5.Visible = False
                    Me.outletOffX5unit.Visible = False
                    Label14.Visible = False
                    Me.outletOffZ5.Visible = False
                    Me.outletOffZ5unit.Visible = False

                    Label19.Visible = False
                    Me.outletOffX6.Visible = False
                    Me.outletOffX6unit.Visible = False
                    Label4.Visible = False
                    Me.outletOffZ6.Visible = False
                    Me.outletOffZ6unit.Visible = False

                ' Four outlets: row 4, which uses Label26 and Label15, shows slot 3. Rows 5 and 6
                ' stay hidden.
                Case 4
                    Label29.Visible = True
                    Me.outletOffX1.Visible = True
                    Me.outletOffX1unit.Visible = True
                    Me.outletOffX1.Text = outlet_offx(0)
                    Me.outletOffX1unit.SelectedIndex = outlet_offxu(0)
                    Label18.Visible = True
                    Me.outletOffZ1.Visible = True
                    Me.outletOffZ1unit.Visible = True
                    Me.outletOffZ1.Text = outlet_offz(0)
                    Me.outletOffZ1unit.SelectedIndex = outlet_offzu(0)

                    Label28.Visible = True
                    Me.outletOffX2.Visible = True
                    Me.outletOffX2unit.Visible = True
                    Me.outletOffX2.Text = outlet_offx(1)
                    Me.outletOffX2unit.SelectedIndex = outlet_offxu(1)
                    Label17.Visible = True
                    Me.outletOffZ2.Visible = True
                    Me.outletOffZ2unit.Visible = True
                    Me.outletOffZ2.Text = outlet_offz(1)
                    Me.outletOffZ2unit.SelectedIndex = outlet_offzu(1)

                    Label27.Visible = True
                    Me.outletOffX3.Visible = True
                    Me.outletOffX3unit.Visible = True
                    Me.outletOffX3.Text = outlet_offx(2)
                    Me.outletOffX3unit.SelectedIndex = outlet_offxu(2)
                    Label16.Visible = True
                    Me.outletOffZ3.Visible = True
                    Me.outletOffZ3unit.Visible = True
                    Me.outletOffZ3.Text = outlet_offz(2)
                    Me.outletOffZ3unit.SelectedIndex = outlet_offzu(2)

                    Label26.Visible = True
                    Me.outletOffX4.Visible = True
                    Me.outletOffX4unit.Visible = True
                    Me.outletOffX4.Text = outlet_offx(3)
                    Me.outletOffX4unit.SelectedIndex = outlet_offxu(3)
                    Label15.Visible = True
                    Me.outletOffZ4.Visible = True
                    Me.outletOffZ4unit.Visible = True
                    Me.outletOffZ4.Text = outlet_offz(3)
                    Me.outletOffZ4unit.SelectedIndex = outlet_offzu(3)


                    Label25.Visible = False
                    Me.outletOffX5.Visible = False
                    Me.outletOffX5unit.Visible = False
                    Label14.Visible = False
                    Me.outletOffZ5.Visible = False
                    Me.outletOffZ5unit.Visible = False

                    Label19.Visible = False
                    Me.outletOffX6.Visible = False
                    Me.outletOffX6unit.Visible = False
                    Label4.Visible = False
                    Me.outletOffZ6.Visible = False
                    Me.outletOffZ6unit.Visible = False

                ' Five outlets: row 5, which uses Label25 and Label14, shows slot 4. Only row 6 is
                ' hidden.
                Case 5
                    Label29.Visible = True
                    Me.outletOffX1.Visible = True
                    Me.outletOffX1unit.Visible = True
                    Me.outletOffX1.Text = outlet_offx(0)
                    Me.outletOffX1unit.SelectedIndex = outlet_offxu(0)
                    Label18.Visible = True
                    Me.outletOffZ1.Visible = True
                    Me.outletOffZ1unit.Visible = True
                    Me.outletOffZ1.Text = outlet_offz(0)
                    Me.outletOffZ1unit.SelectedIndex = outlet_offzu(0)

                    Label28.Visible = True
                    Me.outletOffX2.Visible = True
                    Me.outletOffX2unit.Visible = True
                    Me.outletOffX2.Text = outlet_offx(1)
                    Me.outletOffX2unit.SelectedIndex = outlet_offxu(1)
                    Label17.Visible = True
                    Me.outletOffZ2.Visible = True
                    Me.outletOffZ2unit.Visible = True
                    Me.outletOffZ2.Text = outlet_offz(1)
                    Me.outletOffZ2unit.SelectedIndex = outlet_offzu(1)

                    Label27.Visible = True
                    Me.outletOffX3.Visible = True
                    Me.outletOffX3unit.Visible = True
                    Me.outletOffX3.Text = outlet_offx(2)
                    Me.outletOffX3unit.SelectedIndex = outlet_offxu(2)
                    Label16.Visible = True
                    Me.outletOffZ3.Visible = True
                    Me.outletOffZ3unit.Visible = True
                    Me.outletOffZ3.Text = outlet_offz(2)
                    Me.outletOffZ3unit.SelectedIndex = outlet_offzu(2)

                    Label26.Visible = True
                    Me.outletOffX4.Visible = True
                    Me.outletOffX4unit.Visible = True
                    Me.outletOffX4.Text = outlet_offx(3)
                    Me.outletOffX4unit.SelectedIndex = outlet_offxu(3)
                    Label15.Visible = True
                    Me.outletOffZ4.Visible = True
                    Me.outletOffZ4unit.Visible = True
                    Me.outletOffZ4.Text = outlet_offz(3)
                    Me.outletOffZ4unit.SelectedIndex = outlet_offzu(3)

                    Label25.Visible = True
                    Me.outletOffX5.Visible = True
                    Me.outletOffX5unit.Visible = True
                    Me.outletOffX5.Text = outlet_offx(4)
                    Me.outletOffX5unit.SelectedIndex = outlet_offxu(4)
                    Label14.Visible = True
                    Me.outletOffZ5.Visible = True
                    Me.outletOffZ5unit.Visible = True
                    Me.outletOffZ5.Text = outlet_offz(4)
                    Me.outletOffZ5unit.SelectedIndex = outlet_offzu(4)

                    Label19.Visible = False
                    Me.outletOffX6.Visible = False
                    Me.outletOffX6unit.Visible = False
                    Label4.Visible = False
                    Me.outletOffZ6.Visible = False
                    Me.outletOffZ6unit.Visible = False

                ' Six outlets fill every row. Row 6, which uses Label19 and Label4, reads slot 5,
                ' the highest index these controls can show.
                Case 6
                    Label29.Visible = True
                    Me.outletOffX1.Visible = True
                    Me.outletOffX1unit.Visible = True
                    Me.outletOffX1.Text = outlet_offx(0)
                    Me.outletOffX1unit.SelectedIndex = outlet_offxu(0)
                    Label18.Visible = True
                    Me.outletOffZ1.Visible = True
                    Me.outletOffZ1unit.Visible = True
                    Me.outletOffZ1.Text = outlet_offz(0)
                    Me.outletOffZ1unit.SelectedIndex = outlet_offzu(0)

                    Label28.Visible = True
                    Me.outletOffX2.Visible = True
                    Me.outletOffX2unit.Visible = True
                    Me.outletOffX2.Text = outlet_offx(1)
                    Me.outletOffX2unit.SelectedIndex = outlet_offxu(1)
                    Label17.Visible = True
                    Me.outletOffZ2.Visible = True
                    Me.outletOffZ2unit.Visible = True
                    Me.outletOffZ2.Text = outlet_offz(1)
                    Me.outletOffZ2unit.SelectedIndex = outlet_offzu(1)

                    Label27.Visible = True
                    Me.outletOffX3.Visible = True
                    Me.outletOffX3unit.Visible = True
                    Me.outletOffX3.Text = outlet_offx(2)
                    Me.outletOffX3unit.SelectedIndex = outlet_offxu(2)
                    Label16.Visible = True
                    Me.outletOffZ3.Visible = True
                    Me.outletOffZ3unit.Visible = True
                    Me.outletOffZ3.Text = outlet_offz(2)
                    Me.outletOffZ3unit.SelectedIndex = outlet_offzu(2)

                    Label26.Visible = True
                    Me.outletOffX4.Visible = True
                    Me.outletOffX4unit.Visible = True
                    Me.outletOffX4.Text = outlet_offx(3)
                    Me.outletOffX4unit.SelectedIndex = outlet_offxu(3)
                    Label15.Visible = True
                    Me.outletOffZ4.Visible = True
                    Me.outletOffZ4unit.Visible = True
                    Me.outletOffZ4.Text = outlet_offz(3)
                    Me.outletOffZ4unit.SelectedIndex = outlet_offzu(3)

                    Label25.Visible = True
                    Me.outletOffX5.Visible = True
                    Me.outletOffX5unit.Visible = True
                    Me.outletOffX5.Text = outlet_offx(4)
                    Me.outletOffX5unit.SelectedIndex = outlet_offxu(4)
                    Label14.Visible = True
                    Me.outletOffZ5.Visible = True
                    Me.outletOffZ5unit.Visible = True
                    Me.outletOffZ5.Text = outlet_offz(4)
                    Me.outletOffZ5unit.SelectedIndex = outlet_offzu(4)

                    Label19.Visible = True
                    Me.outletOffX6.Visible = True
                    Me.outletOffX6unit.Visible = True
                    Me.outletOffX6.Text = outlet_offx(5)
                    Me.outletOffX6unit.SelectedIndex = outlet_offxu(5)
                    Label4.Visible = True
                    Me.outletOffZ6.Visible = True
                    Me.outletOffZ6unit.Visible = True
                    Me.outletOffZ6.Text = outlet_offz(5)
                    Me.outletOffZ6unit.SelectedIndex = outlet_offzu(5)
            End Select

        End If
    End Sub

    ''' <summary>
    ''' Converts the stored inlet length from its old unit to the newly selected one. The old unit
    ''' in inlet_lunit must be read before it is overwritten. Example: 2 with unit 0, switched to
    ''' index 1, gives returntofeetindex(2, 0) = 2 and then returnUsingUnit(2, 1) = 24, so inlet_len
    ''' becomes 24 and inlet_lunit becomes 1.
    ''' </summary>
    Private Sub inletLenunit_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles inletLenunit.SelectedIndexChanged

        'whenever the unit of length is changed then that length should also change.
        inletLen.Text = returnUsingUnit(returntofeetindex(inlet_len, inlet_lunit), inletLenunit.SelectedIndex)
        ' The converted number is read back from the text box, so inlet_len keeps
        ' returnUsingUnit's four-decimal rounding. The two-decimal rounding below only changes
        ' what is displayed.
        inlet_len = CDbl(inletLen.Text)
        inlet_lunit = inletLenunit.SelectedIndex
        inletLen.Text = Math.Round(inlet_len, 2)
    End Sub

    ''' <summary>
    ''' Same conversion as the length handler, applied to inlet_wid and inlet_wunit. The stored unit
    ''' must also be read before it is replaced.
    ''' </summary>
    Private Sub inletwidUnit_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles inletwidUnit.SelectedIndexChanged
        'whenever the unit of width is changed then that width
        'should reflect that change
        inletWid.Text = returnUsingUnit(returntofeetindex(inlet_wid, inlet_wunit), inletwidUnit.SelectedIndex)
        ' CDbl parses the text using the current culture, and the result becomes the stored width
        ' in the new unit.
        inlet_wid = CDbl(inletWid.Text)
        inlet_wunit = inletwidUnit.SelectedIndex
        inletWid.Text = Math.Round(inlet_wid, 2)
    End Sub

    ''' <summary>
    ''' Converts a value in feet into the unit at index id by multiplying by that unit's count per
    ''' foot. Example: 1.5 feet to index 3 gives 30.48*1.5 = 45.72. Indices 0 and 1 are rounded
    ''' inside their cases as well. The final rounding to four decimals applies to every path,
    ''' including an index outside 0 to 4, which returns the feet value unchanged apart from that
    ''' rounding.
    ''' </summary>
    Public Function returnUsingUnit(ByVal val As Double, ByVal id As Integer) As Double
        Select Case id
            Case 0
                val = 1 * val
                val = Math.Round(val, 4)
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
    ''' Converts a value in the unit at index id back to feet, the shared base every handler here
    ''' goes through. Example: 45.72 at index 3 gives 45.72/30.48 = 1.5. Any other index falls out
    ''' of the Select with no Return, so the function returns 0, the Double default.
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
    End Function


    ''' <summary>
    ''' Re-expresses the first inlet's X offset in the newly selected unit, converting through feet
    ''' like the size handlers. inlet_offx and inlet_offxu must already have at least one element,
    ''' or the index 0 access fails.
    ''' </summary>
    Private Sub inletOffX1unit_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles inletOffX1unit.SelectedIndexChanged
        'whenever the unit of offset is changed then that offset should also be reflected for the user upon conversion
        inletOffX1.Text = returnUsingUnit(returntofeetindex(inlet_offx(0), inlet_offxu(0)), inletOffX1unit.SelectedIndex)
        ' Unlike the length and width handlers, the displayed text is not rounded again here. It
        ' keeps returnUsingUnit's four decimals, and the stored value matches it exactly.
        inlet_offx(0) = CDbl(inletOffX1.Text)
        inlet_offxu(0) = inletOffX1unit.SelectedIndex
    End Sub

    ''' <summary>
    ''' Same conversion for the first inlet's Z offset. The old unit is taken from inlet_offzu(0)
    ''' before it is replaced by the new selection.
    ''' </summary>
    Private Sub inletOffZ1unit_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles inletOffZ1unit.SelectedIndexChanged
        inletOffZ1.Text = returnUsingUnit(returntofeetindex(inlet_offz(0), inlet_offzu(0)), inletOffZ1unit.SelectedIndex)
        inlet_offz(0) = CDbl(inletOffZ1.Text)
        inlet_offzu(0) = inletOffZ1unit.SelectedIndex
    End Sub
#End Region

End Class
