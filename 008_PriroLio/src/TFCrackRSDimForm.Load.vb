' Prepares the vent-dimension form when it loads. It resizes the form by the shared vertical ratio
' while keeping the aspect ratio, stores the matching horizontal ratio, locks the size, and scales
' every child control and the font to match. It then copies the shared inlet and outlet settings
' into the input fields. Along the way it picks the offset-axis labels from TFFlowDir, chooses one
' preview picture from whether crlen exceeds crwid and from inlet_num, and shows one offset row
' per vent. It writes the rounded inlet_len and inlet_wid back, recomputes the four max_inlet and
' max_outlet limits from crlen, crwid, Delta_x and Delta_z, and sets flag to True near the end.
Partial Class TFCrackRSDimForm
    Inherits System.Windows.Forms.Form

    Private Sub TFCrackRSDimForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' The aspect ratio must be taken before Height changes, because the new Width is derived
        ' from it. For example, 800 by 600 gives about 1.3333.
        Dim AspectRatio As Double = Width / CDbl(Height)
        ' Only the height is driven by the shared vertical ratio. CInt rounds to the nearest
        ' integer, with halves going to the even neighbour. For example, 600 with vert_ratio 1.25
        ' becomes 750.
        Height = CInt(Height * VertHorzRatioModule.vert_ratio)
        ' The width before resizing is kept so the horizontal ratio can be measured once the new
        ' width is known.
        Dim OldWidth = Width
        ' The new width follows from the new height and the original aspect ratio. Continuing the
        ' example, CInt(750 * 1.3333) gives 1000, so the form grows uniformly instead of
        ' stretching in one direction.
        Width = CInt(Height * AspectRatio)

        ' The horizontal ratio is measured from the actual pixel change, not assumed equal to
        ' vert_ratio, so integer rounding of Width is reflected. In the example, 1000 / 800 =
        ' 1.25. The value overwrites the shared module field on every load.
        VertHorzRatioModule.horz_ratio = Width / OldWidth

        ' Size is read after Width and Height have been set, so it holds the resized dimensions.
        Dim sz As Size
        sz.Width = Size.Width
        sz.Height = Size.Height

        ' Setting both the minimum and the maximum to the same size fixes the form at its scaled
        ' dimensions. The user cannot resize it, and the control scaling below stays valid.
        Me.MinimumSize = sz
        Me.MaximumSize = sz

        ' The inlet count control is read-only while the form loads. It is disabled again at the
        ' end of this handler.
        inletNum.Enabled = False
        ' Give each control the right scale ratio.

        For Each obj As Control In Controls
            Dim sngOldFontSize As Font = obj.Font
            ' Each direct child of the form is scaled in place, horizontally by horz_ratio and
            ' vertically by vert_ratio. The layout then stretches in step with the form, which was
            ' resized by hand above rather than scaled.
            obj.Scale(CSng(VertHorzRatioModule.horz_ratio), CSng(VertHorzRatioModule.vert_ratio))
        Next obj


        ' The form always opens with the ZY/XY group shown and the ZX group hidden, whatever the
        ' stored settings are.
        grBoxZY_XY.Visible = True
        grboxZX.Visible = False
        ' Adjust the fonts, after set to the correct size.
        Dim ObjFontSize As Double = Font.SizeInPoints

        ' The point size is multiplied by the horizontal ratio only. For example, 8.25 pt with
        ' horz_ratio 1.25 becomes 10.3125 pt.
        ObjFontSize *= VertHorzRatioModule.horz_ratio
        ' A new Font object is needed because Font properties are read-only. Assigning the form's
        ' font is inherited by child controls that have no font of their own. This constructor
        ' uses the regular style, so any style on the old font is not carried over.
        Font = New Font(Font.FontFamily, CSng(ObjFontSize))

        ' Only the exact string "New" enables the CRAC inputs. Any other value, including an empty
        ' string or a different case, passes False to enableInputsforCRAC.
        If cracLib = "New" Then
            enableInputsforCRAC(True)
        Else
            enableInputsforCRAC(False)
        End If

        Dim ListItm As New ListViewItem

        '======================================================
        ' Inlet Vent(s)

        Dim Int As Integer
        ' The stored inlet count is copied into Int, which also selects the offset rows in the
        ' Select Case below.
        Int = inlet_num
        ' A NumericUpDown raises ArgumentOutOfRangeException when given a value outside its
        ' Minimum to Maximum range, so inlet_num must fit the control's designed limits.
        inletNum.Value = Int

        ' For flow along X, the return opening is described by height and width, and the vent
        ' offsets are measured along Z. When TFFlowDir matches neither the X nor the Z branch, the
        ' labels, inlet text boxes, inlet_len and inlet_wid are all left unchanged.
        If TFFlowDir = "+X" Or TFFlowDir = "-X" Then
            lblRtnLH.Text = "Return Height(H)"
            lblRtnWH.Text = "Return Width(W)"

            ' When the stored length exactly equals crHgh, a third of crHgh is shown instead. For
            ' example, crHgh 10 gives 3.33, and crHgh 9 gives 3. Otherwise the stored length is
            ' shown, rounded to 2 decimals.
            If crHgh = inlet_len Then
                inletLen.Text = CStr(Math.Round(crHgh / 3, 2))
            Else
                inletLen.Text = CStr(Math.Round(inlet_len, 2))
            End If
            ' In this branch the width is rounded to 4 decimals, while the length is rounded to 2.
            inletWid.Text = CStr(Math.Round(inlet_wid, 4))

            ' The shared values are re-parsed from the displayed text, so inlet_len and inlet_wid
            ' hold exactly what the user sees, including the crHgh/3 default. CStr and CDbl both
            ' use the current culture, so the text converts back to the same rounded number.
            inlet_len = CDbl(inletLen.Text)
            inlet_wid = CDbl(inletWid.Text)

            ' In X-direction flow, the six offset labels name the Z axis.
            lbl1.Text = "Offset(Z1)"
            lbl2.Text = "Offset(Z2)"
            lbl3.Text = "Offset(Z3)"
            lbl4.Text = "Offset(Z4)"
            lbl5.Text = "Offset(Z5)"
            lbl6.Text = "Offset(Z6)"

        ElseIf TFFlowDir = "+Z" Or TFFlowDir = "-Z" Then
            lblRtnWH.Text = "Return Height(H)"
            lblRtnLH.Text = "Return Length(L)"
            inletLen.Text = CStr(Math.Round(inlet_len, 4))
            If crHgh = inlet_wid Then
                inletWid.Text = CStr(Math.Round(crHgh / 3, 2))
            Else
                inletWid.Text = CStr(Math.Round(inlet_wid, 2))
            End If
            ' As in the X branch, the rounded displayed values replace the shared inlet_len and
            ' inlet_wid.
            inlet_len = CDbl(inletLen.Text)
            inlet_wid = CDbl(inletWid.Text)

            ' In Z-direction flow, the six offset labels name the X axis.
            lbl1.Text = "Offset(X1)"
            lbl2.Text = "Offset(X2)"
            lbl3.Text = "Offset(X3)"
            lbl4.Text = "Offset(X4)"
            lbl5.Text = "Offset(X5)"
            lbl6.Text = "Offset(X6)"
        End If

        ' Unit selections are restored by index. A ComboBox raises ArgumentOutOfRangeException for
        ' an index of -2 or lower, or for one at or beyond its item count, while -1 clears the
        ' selection.
        inletLenunit.SelectedIndex = inlet_lunit
        inletwidUnit.SelectedIndex = inlet_wunit

        ' The preview picture depends on orientation and inlet count. When crlen exceeds crwid,
        ' more than two inlets show ZX6, exactly two show ZX1, and one or fewer show XY_TF.
        ' Otherwise, more than two show ZX5, two show ZX2, and one or fewer show ZX3. Exactly one
        ' picture is visible afterwards, and ZX4 stays hidden in every branch.
        If crlen > crwid Then
            If inlet_num > 2 Then
                PictureBoxZX1.Visible = False
                PictureBoxZX2.Visible = False
                PictureBoxZX3.Visible = False
                PictureBoxZX4.Visible = False
                PictureBoxZX5.Visible = False
                PictureBoxZX6.Visible = True
                PictureBoxXY_TF.Visible = False
            ElseIf inlet_num > 1 Then
                PictureBoxZX1.Visible = True
                PictureBoxZX2.Visible = False
                PictureBoxZX3.Visible = False
                PictureBoxZX4.Visible = False
                PictureBoxZX5.Visible = False
                PictureBoxZX6.Visible = False
                PictureBoxXY_TF.Visible = False
            Else
                PictureBoxZX1.Visible = False
                PictureBoxZX2.Visible = False
                PictureBoxZX3.Visible = False
                PictureBoxZX4.Visible = False
                PictureBoxZX5.Visible = False
                PictureBoxZX6.Visible = False
                PictureBoxXY_TF.Visible = True
            End If
            ' When the room is longer than it is wide, the inlets sit side by side along the
            ' length, with a Delta_x gap before, between and after them, which makes inlet_num + 1
            ' gaps in all. For example, crlen 100, Delta_x 4 and two inlets give (100 - 12) / 2 =
            ' 44.
            max_inlet_len = (crlen - (inlet_num + 1) * Delta_x) / inlet_num
            ' Math.Round with no mode rounds halves to the even integer, so 44.5 becomes 44 and
            ' 45.5 becomes 46.
            max_inlet_len = Math.Round(max_inlet_len, 0)
            ' Across the width, each inlet keeps a Delta_z margin on both sides. For example,
            ' crwid 60 with Delta_z 5 gives 50.
            max_inlet_wid = crwid - (2 * Delta_z)
            max_inlet_wid = Math.Round(max_inlet_wid, 0)
        Else
            If inlet_num > 2 Then
                PictureBoxZX1.Visible = False
                PictureBoxZX2.Visible = False
                PictureBoxZX3.Visible = False
                PictureBoxZX4.Visible = False
                PictureBoxZX5.Visible = True
                PictureBoxZX6.Visible = False
                PictureBoxXY_TF.Visible = False
            ElseIf inlet_num > 1 Then
                PictureBoxZX1.Visible = False
                PictureBoxZX2.Visible = True
                PictureBoxZX3.Visible = False
                PictureBoxZX4.Visible = False
                PictureBoxZX5.Visible = False
                PictureBoxZX6.Visible = False
                PictureBoxXY_TF.Visible = False
            Else
                PictureBoxZX1.Visible = False
                PictureBoxZX2.Visible = False
                PictureBoxZX3.Visible = True
                PictureBoxZX4.Visible = False
                PictureBoxZX5.Visible = False
                PictureBoxZX6.Visible = False
                PictureBoxXY_TF.Visible = False
            End If
            ' When the width is at least the length, the length limit is the length left after a
            ' Delta_x margin on each end, multiplied by 3. For example, crlen 50 with Delta_x 5
            ' gives 40 * 3 = 120.
            max_inlet_len = crlen - (2 * Delta_x)
            max_inlet_len = max_inlet_len * 3
            max_inlet_len = Math.Round(max_inlet_len, 0)
            ' In this orientation the inlets are spread across the width, with inlet_num + 1 gaps
            ' of Delta_z. For example, crwid 80, Delta_z 5 and three inlets give (80 - 20) / 3 =
            ' 20.
            max_inlet_wid = (crwid - (inlet_num + 1) * Delta_z) / inlet_num
            max_inlet_wid = Math.Round(max_inlet_wid, 0)
        End If

        ' The outlet limits follow the same orientation rule as the inlets, using outlet_num, but
        ' without the factor of 3 on the length. Both values are rounded after the branch, to
        ' whole numbers with halves to even.
        If crlen > crwid Then
            max_outlet_len = (crlen - (outlet_num + 1) * Delta_x) / outlet_num
            max_outlet_wid = crwid - (2 * Delta_z)
        Else
            max_outlet_len = crlen - (2 * Delta_x)
            max_outlet_wid = (crwid - (outlet_num + 1) * Delta_z) / outlet_num
        End If
        max_outlet_len = Math.Round(max_outlet_len, 0)
        max_outlet_wid = Math.Round(max_outlet_wid, 0)

        ' Int selects how many offset rows are shown. Each case fills rows 1 to N from indices 0
        ' to N-1 of inlet_offx, inlet_offxu, inlet_offz and inlet_offzu, and hides the remaining
        ' rows. Those arrays need at least N elements for the reads to succeed. A count outside 1
        ' to 6 matches no case, so the rows keep their current visibility and text.
        Select Case Int
            Case 1
                Label8.Visible = True
                inletOffX1.Visible = True
                inletOffX1unit.Visible = True
                ' Offsets are shown with CStr without rounding, unlike the inlet length and width.
                inletOffX1.Text = CStr(inlet_offx(0))
                inletOffX1unit.SelectedIndex = inlet_offxu(0)

                lbl1.Visible = True
                inletOffZ1.Visible = True
                inletOffZ1unit.Visible = True
                inletOffZ1.Text = CStr(inlet_offz(0))
                inletOffZ1unit.SelectedIndex = inlet_offzu(0)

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

            ' Two inlets: rows 1 and 2 are shown and filled from indices 0 and 1, and rows 3 to 6
            ' are hidden.
            Case 2

                Label8.Visible = True
                inletOffX1.Visible = True
                inletOffX1unit.Visible = True
                inletOffX1.Text = CStr(inlet_offx(0))
                inletOffX1unit.SelectedIndex = inlet_offxu(0)

                lbl2.Visible = True
                inletOffZ1.Visible = True
                inletOffZ1unit.Visible = True
                inletOffZ1.Text = CStr(inlet_offz(0))
                inletOffZ1unit.SelectedIndex = inlet_offzu(0)

                Label9.Visible = True
                inletOffX2.Visible = True
                inletOffX2unit.Visible = True
                inletOffX2.Text = CStr(inlet_offx(1))
                inletOffX2unit.SelectedIndex = inlet_offxu(1)
                lbl2.Visible = True
                inletOffZ2.Visible = True
                inletOffZ2unit.Visible = True
                inletOffZ2.Text = CStr(inlet_offz(1))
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

            ' Three inlets: rows 1 to 3 are filled from indices 0 to 2, and rows 4 to 6 are
            ' hidden.
            Case 3
                Label8.Visible = True
                inletOffX1.Visible = True
                inletOffX1unit.Visible = True
                inletOffX1.Text = CStr(inlet_offx(0))
                inletOffX1unit.SelectedIndex = inlet_offxu(0)
                lbl3.Visible = True
                inletOffZ1.Visible = True
                inletOffZ1unit.Visible = True
                inletOffZ1.Text = CStr(inlet_offz(0))
                inletOffZ1unit.SelectedIndex = inlet_offzu(0)

                Label9.Visible = True
                inletOffX2.Visible = True
                inletOffX2unit.Visible = True
                inletOffX2.Text = CStr(inlet_offx(1))
                inletOffX2unit.SelectedIndex = inlet_offxu(1)
                lbl2.Visible = True
                inletOffZ2.Visible = True
                inletOffZ2unit.Visible = True
                inletOffZ2.Text = CStr(inlet_offz(1))
                inletOffZ2unit.SelectedIndex = inlet_offzu(1)

                Label10.Visible = True
                inletOffX3.Visible = True
                inletOffX3unit.Visible = True
                inletOffX3.Text = CStr(inlet_offx(2))
                inletOffX3unit.SelectedIndex = inlet_offxu(2)
                lbl3.Visible = True
                inletOffZ3.Visible = True
                inletOffZ3unit.Visible = True
                inletOffZ3.Text = CStr(inlet_offz(2))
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

            ' Four inlets: rows 1 to 4 are filled from indices 0 to 3, and rows 5 and 6 are
            ' hidden.
            Case 4
                Label8.Visible = True
                inletOffX1.Visible = True
                inletOffX1unit.Visible = True
                inletOffX1.Text = CStr(inlet_offx(0))
                inletOffX1unit.SelectedIndex = inlet_offxu(0)

                lbl4.Visible = True
                inletOffZ1.Visible = True
                inletOffZ1unit.Visible = True
                inletOffZ1.Text = CStr(inlet_offz(0))
                inletOffZ1unit.SelectedIndex = inlet_offzu(0)

                Label9.Visible = True
                inletOffX2.Visible = True
                inletOffX2unit.Visible = True
                inletOffX2.Text = CStr(inlet_offx(1))
                inletOffX2unit.SelectedIndex = inlet_offxu(1)
                lbl2.Visible = True
                inletOffZ2.Visible = True
                inletOffZ2unit.Visible = True
                inletOffZ2.Text = CStr(inlet_offz(1))
                inletOffZ2unit.SelectedIndex = inlet_offzu(1)

                Label10.Visible = True
                inletOffX3.Visible = True
                inletOffX3unit.Visible = True
                inletOffX3.Text = CStr(inlet_offx(2))
                inletOffX3unit.SelectedIndex = inlet_offxu(2)
                lbl3.Visible = True
                inletOffZ3.Visible = True
                inletOffZ3unit.Visible = True
                inletOffZ3.Text = CStr(inlet_offz(2))
                inletOffZ3unit.SelectedIndex = inlet_offzu(2)

                Label11.Visible = True
                inletOffX4.Visible = True
                inletOffX4unit.Visible = True
                inletOffX4.Text = CStr(inlet_offx(3))
                inletOffX4unit.SelectedIndex = inlet_offxu(3)
                lbl4.Visible = True
                inletOffZ4.Visible = True
                inletOffZ4unit.Visible = True
                inletOffZ4.Text = CStr(inlet_offz(3))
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

            ' Five inlets: rows 1 to 5 are filled from indices 0 to 4, and only row 6 is hidden.
            Case 5
                Label8.Visible = True
                inletOffX1.Visible = True
                inletOffX1unit.Visible = True
                inletOffX1.Text = CStr(inlet_offx(0))
                inletOffX1unit.SelectedIndex = inlet_offxu(0)

                lbl5.Visible = True
                inletOffZ1.Visible = True
                inletOffZ1unit.Visible = True
                inletOffZ1.Text = CStr(inlet_offz(0))
                inletOffZ1unit.SelectedIndex = inlet_offzu(0)

                Label9.Visible = True
                inletOffX2.Visible = True
                inletOffX2unit.Visible = True
                inletOffX2.Text = CStr(inlet_offx(1))
                inletOffX2unit.SelectedIndex = inlet_offxu(1)
                lbl2.Visible = True
                inletOffZ2.Visible = True
                inletOffZ2unit.Visible = True
                inletOffZ2.Text = CStr(inlet_offz(1))
                inletOffZ2unit.SelectedIndex = inlet_offzu(1)

                Label10.Visible = True
                inletOffX3.Visible = True
                inletOffX3unit.Visible = True
                inletOffX3.Text = CStr(inlet_offx(2))
                inletOffX3unit.SelectedIndex = inlet_offxu(2)
                lbl3.Visible = True
                inletOffZ3.Visible = True
                inletOffZ3unit.Visible = True
                inletOffZ3.Text = CStr(inlet_offz(2))
                inletOffZ3unit.SelectedIndex = inlet_offzu(2)

                Label11.Visible = True
                inletOffX4.Visible = True
                inletOffX4unit.Visible = True
                inletOffX4.Text = CStr(inlet_offx(3))
                inletOffX4unit.SelectedIndex = inlet_offxu(3)
                lbl4.Visible = True
                inletOffZ4.Visible = True
                inletOffZ4unit.Visible = True
                inletOffZ4.Text = CStr(inlet_offz(3))
                inletOffZ4unit.SelectedIndex = inlet_offzu(3)

                lbl5.Visible = True
                inletOffX5.Visible = True
                inletOffX5unit.Visible = True
                inletOffX5.Text = CStr(inlet_offx(4))
                inletOffX5unit.SelectedIndex = inlet_offxu(4)
                Label23.Visible = True
                inletOffZ5.Visible = True
                inletOffZ5unit.Visible = True
                inletOffZ5.Text = CStr(inlet_offz(4))
                inletOffZ5unit.SelectedIndex = inlet_offzu(4)

                Label13.Visible = False
                inletOffX6.Visible = False
                inletOffX6unit.Visible = False
                lbl6.Visible = False
                inletOffZ6.Visible = False
                inletOffZ6unit.Visible = False

            ' Six inlets: every row is shown and filled from indices 0 to 5, so nothing needs
            ' hiding. The arrays must have at least six elements.
            Case 6
                Label8.Visible = True
                inletOffX1.Visible = True
                inletOffX1unit.Visible = True
                inletOffX1.Text = CStr(inlet_offx(0))
                inletOffX1unit.SelectedIndex = inlet_offxu(0)

                lbl6.Visible = True
                inletOffZ1.Visible = True
                inletOffZ1unit.Visible = True
                inletOffZ1.Text = CStr(inlet_offz(0))
                inletOffZ1unit.SelectedIndex = inlet_offzu(0)

                Label9.Visible = True
                inletOffX2.Visible = True
                inletOffX2unit.Visible = True
                inletOffX2.Text = CStr(inlet_offx(1))
                inletOffX2unit.SelectedIndex = inlet_offxu(1)
                lbl2.Visible = True
                inletOffZ2.Visible = True
                inletOffZ2unit.Visible = True
                inletOffZ2.Text = CStr(inlet_offz(1))
                inletOffZ2unit.SelectedIndex = inlet_offzu(1)

                Label10.Visible = True
                inletOffX3.Visible = True
                inletOffX3unit.Visible = True
                inletOffX3.Text = CStr(inlet_offx(2))
                inletOffX3unit.SelectedIndex = inlet_offxu(2)
                lbl3.Visible = True
                inletOffZ3.Visible = True
                inletOffZ3unit.Visible = True
                inletOffZ3.Text = CStr(inlet_offz(2))
                inletOffZ3unit.SelectedIndex = inlet_offzu(2)

                Label11.Visible = True
                inletOffX4.Visible = True
                inletOffX4unit.Visible = True
                inletOffX4.Text = CStr(inlet_offx(3))
                inletOffX4unit.SelectedIndex = inlet_offxu(3)
                lbl4.Visible = True
                inletOffZ4.Visible = True
                inletOffZ4unit.Visible = True
                inletOffZ4.Text = CStr(inlet_offz(3))
                inletOffZ4unit.SelectedIndex = inlet_offzu(3)

                lbl5.Visible = True
                inletOffX5.Visible = True
                inletOffX5unit.Visible = True
                inletOffX5.Text = CStr(inlet_offx(4))
                inletOffX5unit.SelectedIndex = inlet_offxu(4)
                Label23.Visible = True
                inletOffZ5.Visible = True
                inletOffZ5unit.Visible = True
                inletOffZ5.Text = CStr(inlet_offz(4))
                inletOffZ5unit.SelectedIndex = inlet_offzu(4)

                Label13.Visible = True
                inletOffX6.Visible = True
                inletOffX6unit.Visible = True
                inletOffX6.Text = CStr(inlet_offx(5))
                inletOffX6unit.SelectedIndex = inlet_offxu(5)
                lbl6.Visible = True
                inletOffZ6.Visible = True
                inletOffZ6unit.Visible = True
                inletOffZ6.Text = CStr(inlet_offz(5))
                inletOffZ6unit.SelectedIndex = inlet_offzu(5)

        End Select
        ''=================================================================================
        ''Outlet Vent(s)
        Dim Lst As New ListViewItem

        ' The outlet count drives the outlet Select Case below. As with inletNum, it must lie
        ' within outletNum's Minimum to Maximum range.
        Dim Int2 As Integer
        Int2 = outlet_num
        outletNum.Value = Int2
        ' Outlet length and width are shown rounded to 4 decimals, with no crHgh default and no
        ' flow-direction labels. Unlike the inlet values, outlet_len and outlet_wid are not
        ' written back from the text.
        outletLen.Text = CStr(Math.Round(outlet_len, 4))
        outletWid.Text = CStr(Math.Round(outlet_wid, 4))
        ' The outlet unit indices are subject to the same ComboBox range rule as the inlet units.
        outletLenUnit.SelectedIndex = outlet_lunit
        outletWidUnit.SelectedIndex = outlet_wunit


        ' This mirrors the inlet rows. For outlet count N, rows 1 to N are filled from indices 0
        ' to N-1 of outlet_offx, outlet_offxu, outlet_offz and outlet_offzu, and the rest are
        ' hidden. A count outside 1 to 6 changes no row.
        Select Case Int2
            Case 1
                Label29.Visible = True
                outletOffX1.Visible = True
                outletOffX1unit.Visible = True
                ' Outlet offsets, like inlet offsets, are converted with CStr without rounding.
                outletOffX1.Text = CStr(outlet_offx(0))
                outletOffX1unit.SelectedIndex = outlet_offxu(0)
                Label18.Visible = True
                outletOffZ1.Visible = True
                outletOffZ1unit.Visible = True
                outletOffZ1.Text = CStr(outlet_offz(0))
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

            ' Two outlets: rows 1 and 2 are filled from indices 0 and 1, and rows 3 to 6 are
            ' hidden.
            Case 2
                Label29.Visible = True
                outletOffX1.Visible = True
                outletOffX1unit.Visible = True
                outletOffX1.Text = CStr(outlet_offx(0))
                outletOffX1unit.SelectedIndex = outlet_offxu(0)
                Label18.Visible = True
                outletOffZ1.Visible = True
                outletOffZ1unit.Visible = True
                outletOffZ1.Text = CStr(outlet_offz(0))
                outletOffZ1unit.SelectedIndex = outlet_offzu(0)

                Label28.Visible = True
                outletOffX2.Visible = True
                outletOffX2unit.Visible = True
                outletOffX2.Text = CStr(outlet_offx(1))
                outletOffX2unit.SelectedIndex = outlet_offxu(1)
                Label17.Visible = True
                outletOffZ2.Visible = True
                outletOffZ2unit.Visible = True
                outletOffZ2.Text = CStr(outlet_offz(1))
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

            ' Three outlets: rows 1 to 3 are filled from indices 0 to 2, and rows 4 to 6 are
            ' hidden.
            Case 3
                Label29.Visible = True
                outletOffX1.Visible = True
                outletOffX1unit.Visible = True
                outletOffX1.Text = CStr(outlet_offx(0))
                outletOffX1unit.SelectedIndex = outlet_offxu(0)
                Label18.Visible = True
                outletOffZ1.Visible = True
                outletOffZ1unit.Visible = True
                outletOffZ1.Text = CStr(outlet_offz(0))
                outletOffZ1unit.SelectedIndex = outlet_offzu(0)

                Label28.Visible = True
                outletOffX2.Visible = True
                outletOffX2unit.Visible = True
                outletOffX2.Text = CStr(outlet_offx(1))
                outletOffX2unit.SelectedIndex = outlet_offxu(1)
                Label17.Visible = True
                outletOffZ2.Visible = True
                outletOffZ2unit.Visible = True
                outletOffZ2.Text = CStr(outlet_offz(1))
                outletOffZ2unit.SelectedIndex = outlet_offzu(1)

                Label27.Visible = True
                outletOffX3.Visible = True
                outletOffX3unit.Visible = True
                outletOffX3.Text = CStr(outlet_offx(2))
                outletOffX3unit.SelectedIndex = outlet_offxu(2)
                Label16.Visible = True
                outletOffZ3.Visible = True
                outletOffZ3unit.Visible = True
                outletOffZ3.Text = CStr(outlet_offz(2))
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

            ' Four outlets: rows 1 to 4 are filled from indices 0 to 3, and rows 5 and 6 are
            ' hidden.
            Case 4
                Label29.Visible = True
                outletOffX1.Visible = True
                outletOffX1unit.Visible = True
                outletOffX1.Text = CStr(outlet_offx(0))
                outletOffX1unit.SelectedIndex = outlet_offxu(0)
                Label18.Visible = True
                outletOffZ1.Visible = True
                outletOffZ1unit.Visible = True
                outletOffZ1.Text = CStr(outlet_offz(0))
                outletOffZ1unit.SelectedIndex = outlet_offzu(0)

                Label28.Visible = True
                outletOffX2.Visible = True
                outletOffX2unit.Visible = True
                outletOffX2.Text = CStr(outlet_offx(1))
                outletOffX2unit.SelectedIndex = outlet_offxu(1)
                Label17.Visible = True
                outletOffZ2.Visible = True
                outletOffZ2unit.Visible = True
                outletOffZ2.Text = CStr(outlet_offz(1))
                outletOffZ2unit.SelectedIndex = outlet_offzu(1)

                Label27.Visible = True
                outletOffX3.Visible = True
                outletOffX3unit.Visible = True
                outletOffX3.Text = CStr(outlet_offx(2))
                outletOffX3unit.SelectedIndex = outlet_offxu(2)
                Label16.Visible = True
                outletOffZ3.Visible = True
                outletOffZ3unit.Visible = True
                outletOffZ3.Text = CStr(outlet_offz(2))
                outletOffZ3unit.SelectedIndex = outlet_offzu(2)

                Label26.Visible = True
                outletOffX4.Visible = True
                outletOffX4unit.Visible = True
                outletOffX4.Text = CStr(outlet_offx(3))
                outletOffX4unit.SelectedIndex = outlet_offxu(3)
                Label15.Visible = True
                outletOffZ4.Visible = True
                outletOffZ4unit.Visible = True
                outletOffZ4.Text = CStr(outlet_offz(3))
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

            ' Five outlets: rows 1 to 5 are filled from indices 0 to 4, and only row 6 is hidden.
            Case 5
                Label29.Visible = True
                outletOffX1.Visible = True
                outletOffX1unit.Visible = True
                outletOffX1.Text = CStr(outlet_offx(0))
                outletOffX1unit.SelectedIndex = outlet_offxu(0)
                Label18.Visible = True
                outletOffZ1.Visible = True
                outletOffZ1unit.Visible = True
                outletOffZ1.Text = CStr(outlet_offz(0))
                outletOffZ1unit.SelectedIndex = outlet_offzu(0)

                Label28.Visible = True
                outletOffX2.Visible = True
                outletOffX2unit.Visible = True
                outletOffX2.Text = CStr(outlet_offx(1))
                outletOffX2unit.SelectedIndex = outlet_offxu(1)
                Label17.Visible = True
                outletOffZ2.Visible = True
                outletOffZ2unit.Visible = True
                outletOffZ2.Text = CStr(outlet_offz(1))
                outletOffZ2unit.SelectedIndex = outlet_offzu(1)

                Label27.Visible = True
                outletOffX3.Visible = True
                outletOffX3unit.Visible = True
                outletOffX3.Text = CStr(outlet_offx(2))
                outletOffX3unit.SelectedIndex = outlet_offxu(2)
                Label16.Visible = True
                outletOffZ3.Visible = True
                outletOffZ3unit.Visible = True
                outletOffZ3.Text = CStr(outlet_offz(2))
                outletOffZ3unit.SelectedIndex = outlet_offzu(2)

                Label26.Visible = True
                outletOffX4.Visible = True
                outletOffX4unit.Visible = True
                outletOffX4.Text = CStr(outlet_offx(3))
                outletOffX4unit.SelectedIndex = outlet_offxu(3)
                Label15.Visible = True
                outletOffZ4.Visible = True
                outletOffZ4unit.Visible = True
                outletOffZ4.Text = CStr(outlet_offz(3))
                outletOffZ4unit.SelectedIndex = outlet_offzu(3)

                Label25.Visible = True
                outletOffX5.Visible = True
                outletOffX5unit.Visible = True
                outletOffX5.Text = CStr(outlet_offx(4))
                outletOffX5unit.SelectedIndex = outlet_offxu(4)
                Label14.Visible = True
                outletOffZ5.Visible = True
                outletOffZ5unit.Visible = True
                outletOffZ5.Text = CStr(outlet_offz(4))
                outletOffZ5unit.SelectedIndex = outlet_offzu(4)

                Label19.Visible = False
                outletOffX6.Visible = False
                outletOffX6unit.Visible = False
                Label4.Visible = False
                outletOffZ6.Visible = False
                outletOffZ6unit.Visible = False

            ' Six outlets: all rows are filled from indices 0 to 5. The outlet arrays must hold at
            ' least six elements.
            Case 6
                Label29.Visible = True
                outletOffX1.Visible = True
                outletOffX1unit.Visible = True
                outletOffX1.Text = CStr(outlet_offx(0))
                outletOffX1unit.SelectedIndex = outlet_offxu(0)
                Label18.Visible = True
                outletOffZ1.Visible = True
                outletOffZ1unit.Visible = True
                outletOffZ1.Text = CStr(outlet_offz(0))
                outletOffZ1unit.SelectedIndex = outlet_offzu(0)

                Label28.Visible = True
                outletOffX2.Visible = True
                outletOffX2unit.Visible = True
                outletOffX2.Text = CStr(outlet_offx(1))
                outletOffX2unit.SelectedIndex = outlet_offxu(1)
                Label17.Visible = True
                outletOffZ2.Visible = True
                outletOffZ2unit.Visible = True
                outletOffZ2.Text = CStr(outlet_offz(1))
                outletOffZ2unit.SelectedIndex = outlet_offzu(1)

                Label27.Visible = True
                outletOffX3.Visible = True
                outletOffX3unit.Visible = True
                outletOffX3.Text = CStr(outlet_offx(2))
                outletOffX3unit.SelectedIndex = outlet_offxu(2)
                Label16.Visible = True
                outletOffZ3.Visible = True
                outletOffZ3unit.Visible = True
                outletOffZ3.Text = CStr(outlet_offz(2))
                outletOffZ3unit.SelectedIndex = outlet_offzu(2)

                Label26.Visible = True
                outletOffX4.Visible = True
                outletOffX4unit.Visible = True
                outletOffX4.Text = CStr(outlet_offx(3))
                outletOffX4unit.SelectedIndex = outlet_offxu(3)
                Label15.Visible = True
                outletOffZ4.Visible = True
                outletOffZ4unit.Visible = True
                outletOffZ4.Text = CStr(outlet_offz(3))
                outletOffZ4unit.SelectedIndex = outlet_offzu(3)

                Label25.Visible = True
                outletOffX5.Visible = True
                outletOffX5unit.Visible = True
                outletOffX5.Text = CStr(outlet_offx(4))
                outletOffX5unit.SelectedIndex = outlet_offxu(4)
                Label14.Visible = True
                outletOffZ5.Visible = True
                outletOffZ5unit.Visible = True
                outletOffZ5.Text = CStr(outlet_offz(4))
                outletOffZ5unit.SelectedIndex = outlet_offzu(4)

                Label19.Visible = True
                outletOffX6.Visible = True
                outletOffX6unit.Visible = True
                outletOffX6.Text = CStr(outlet_offx(5))
                outletOffX6unit.SelectedIndex = outlet_offxu(5)
                Label4.Visible = True
                outletOffZ6.Visible = True
                outletOffZ6unit.Visible = True
                outletOffZ6.Text = CStr(outlet_offz(5))
                outletOffZ6unit.SelectedIndex = outlet_offzu(5)
        End Select

        ' flag is set after every text, value and selection above has been assigned. Change events
        ' raised by those assignments run synchronously before this line.
        flag = True
        ' inletNum is disabled once more after its value and the dependent fields are in place, so
        ' it stays read-only after loading.
        inletNum.Enabled = False

    End Sub

End Class
