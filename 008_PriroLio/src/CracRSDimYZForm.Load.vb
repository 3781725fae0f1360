' Sets up a fixed-size dialog for the counts, sizes and offsets of inlets and outlets when it
' first loads. The load handler grows the form height by vert_ratio and keeps the aspect ratio. It
' derives horz_ratio from the new width, then scales every top-level control and the font by those
' ratios. It then copies values held outside the handler into the input controls: inlet and outlet
' counts, lengths, widths, unit indexes and per-opening offset arrays. It shows one offset row per
' opening and hides the rest. Along the way it works out max_inlet_len, max_inlet_wid,
' max_outlet_len and max_outlet_wid from crlen, crwid, Delta_x and Delta_z, and it sets flag only
' after all of this is done.
Partial Class CracRSDimYZForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs on the form's Load event, before the form is first shown, so the scaling is applied
    ''' once per form instance. The steps run in a fixed order: resize, scale controls and font, set
    ''' the CRAC input state, fill inlet data and limits, fill outlet data, and finally raise flag.
    ''' </summary>
    Private Sub form37_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        '计算Ratio
        Dim ratio As Double = Me.Width() / Me.Height()
        ' The aspect ratio is read before Height changes so that Width can be rebuilt from it. For
        ' an 800 by 600 form with vert_ratio 1.2, ratio is 1.333, Height becomes 720 and Width
        ' becomes 960.
        Me.Height = Me.Height * vert_ratio
        ' The old width is kept so that horz_ratio can be measured as the growth Width actually
        ' gets once it is assigned.
        Dim w As Object = Me.Width
        Me.Width = Me.Height * ratio
        ' horz_ratio is measured rather than copied from vert_ratio because Width and Height are
        ' whole pixels and round on assignment. In the example, 960 / 800 gives exactly 1.2, but
        ' other starting sizes can make the two ratios differ slightly, and the controls and font
        ' below use this measured value.
        horz_ratio = Me.Width / w

        '确定窗体的大小
        Dim itemsize As New Drawing.Size
        ' The new size is built from the width and height of size as they stand after the resize
        ' above.
        itemsize.Width = size.Width
        itemsize.Height = size.Height
        ' Minimum and maximum size get the same value, which pins the form to one size so the user
        ' cannot drag it larger or smaller after the scaling.
        Me.MinimumSize = itemsize
        Me.MaximumSize = itemsize

        '对每个控件缩放
        For Each control_obj As Control In Me.Controls
            Dim label_font As Drawing.Font = control_obj.Font
            ' Control.Scale multiplies both location and size, and it also scales each control's
            ' children, so looping over only the form's direct controls covers nested ones too.
            ' For example, a control at X 100 and width 50 with horz_ratio 1.2 moves to X 120 with
            ' width 60.
            control_obj.Scale(horz_ratio, vert_ratio)
        Next

        '设置文本大小
        Dim sizeinpoint As Double = Me.Font.SizeInPoints
        ' The font follows horz_ratio only, not vert_ratio. A 9 point form font with horz_ratio
        ' 1.2 becomes 10.8 points.
        sizeinpoint *= horz_ratio
        ' A new Font object is created because a Font's size cannot be changed in place. Controls
        ' that do not set a font of their own inherit this one from the form.
        Me.Font = New Drawing.Font(Me.Font.FontFamily, sizeinpoint)

        ' CRAC inputs are switched on only when cracLib is exactly the string New; every other
        ' value passes False.
        If cracLib = "New" Then
            enableInputsforCRAC(True)
        Else
            enableInputsforCRAC(False)
        End If

        Dim item As New ListViewItem


        'inlet numbers
        Dim inlet_num_temp As Integer = inlet_num
        ' The count is copied into an Integer, and the Select Case below branches on that copy, so
        ' the number of visible rows matches the value shown in inletNum.
        inletNum.Value = inlet_num_temp
        ' Lengths are rounded to four decimal places before display; for example, 1.234567 shows
        ' as 1.2346. The offsets further down are shown without rounding.
        inletLen.Text = Math.Round(inlet_len, 4)
        inletWid.Text = Math.Round(inlet_wid, 4)
        ' Unit lists are set by stored index, so each stored index must be -1 or within the list's
        ' items, otherwise the assignment throws.
        inletLenunit.SelectedIndex = inlet_lunit
        inletwidUnit.SelectedIndex = inlet_wunit


        ' The longer of crlen and crwid decides the layout. When crlen is larger, the openings are
        ' laid out along the length. Otherwise, including when the two are equal, they are laid
        ' out along the width.
        If crlen > crwid Then
            ' In this branch and in the matching one below, one inlet (or fewer) shows PictureBox1
            ' and two or more show PictureBox2. The greater-than-2 and greater-than-1 branches set
            ' identical pictures, and PictureBox3 to PictureBox6 are hidden in every path.
            If inlet_num > 2 Then
                PictureBox1.Visible = False
                PictureBox2.Visible = True
                PictureBox3.Visible = False
                PictureBox4.Visible = False
                PictureBox5.Visible = False
                PictureBox6.Visible = False
            ElseIf inlet_num > 1 Then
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
            ' n inlets in a row along the length leave n + 1 gaps of Delta_x: one at each end and
            ' one between each pair of neighbours. The remaining length is split evenly. With
            ' crlen 2.0, Delta_x 0.1 and three inlets, this gives (2.0 - 0.4) / 3 = 0.5333. The
            ' division assumes at least one inlet.
            Me.max_inlet_len = (crlen - (inlet_num + 1) * Delta_x) / inlet_num
            ' Across the row only a Delta_z margin on each side is removed, so each inlet may be
            ' as wide as crwid minus 2 * Delta_z. For crwid 1.2 and Delta_z 0.1, that is 1.0.
            Me.max_inlet_wid = crwid - 2 * Delta_z
        Else
            ' Same picture choice as the branch above, because it depends only on inlet_num and
            ' not on which side is longer.
            If inlet_num > 2 Then
                PictureBox1.Visible = False
                PictureBox2.Visible = True
                PictureBox3.Visible = False
                PictureBox4.Visible = False
                PictureBox5.Visible = False
                PictureBox6.Visible = False
            ElseIf inlet_num > 1 Then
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
            ' With the row running along the width, the roles swap: length loses only a Delta_x
            ' margin at each end, giving 1.8 for crlen 2.0 and Delta_x 0.1.
            Me.max_inlet_len = crlen - 2 * Delta_x
            ' The width is shared among the inlets with n + 1 gaps of Delta_z. For crwid 1.2,
            ' Delta_z 0.1 and two inlets, this is (1.2 - 0.3) / 2 = 0.45. The division assumes at
            ' least one inlet.
            Me.max_inlet_wid = (crwid - (inlet_num + 1) * Delta_z) / inlet_num
        End If

        ' Outlet limits use the same orientation test and the same gap rule with outlet_num, so
        ' inlets and outlets are always laid out along the same side. No picture is chosen for
        ' outlets.
        If crlen > crwid Then
            ' For example, two outlets on crlen 2.0 with Delta_x 0.1 give (2.0 - 0.3) / 2 = 0.85.
            max_outlet_len = (crlen - (outlet_num + 1) * Delta_x) / outlet_num
            max_outlet_wid = crwid - 2 * Delta_z
        Else
            max_outlet_len = crlen - 2 * Delta_x
            ' When the width is the longer side or the sides are equal, three outlets on crwid 1.2
            ' with Delta_z 0.1 give (1.2 - 0.4) / 3 = 0.2667.
            max_outlet_wid = (crwid - (outlet_num + 1) * Delta_z) / outlet_num
        End If


        ' Each case shows offset rows 1 to n and hides rows n + 1 to 6. Row k reads index k - 1 of
        ' inlet_offx, inlet_offz, inlet_offxu and inlet_offzu, so those arrays need at least n
        ' entries. A count outside 1 to 6 matches no case and leaves every row's visibility and
        ' text as set in the designer.
        Select Case inlet_num_temp
            ' One inlet: only row 1 is shown. Its X caption is Label8 and its Z caption is Label.
            Case 1
                Label8.Visible = True
                inletOffX1.Visible = True
                inletOffX1unit.Visible = True
                ' Offsets are converted to text as stored, without the four-place rounding applied
                ' to the inlet length and width.
                inletOffX1.Text = inlet_offx(0)
                ' Each unit list is set from its own index array, so X and Z offsets of the same
                ' row can use different units.
                inletOffX1unit.SelectedIndex = inlet_offxu(0)
                Label.Visible = True
                inletOffZ1.Visible = True
                inletOffZ1unit.Visible = True
                inletOffZ1.Text = inlet_offz(0)
                inletOffZ1unit.SelectedIndex = inlet_offzu(0)
                ' Rows 2 to 6 pair captions Label9 to Label13 with the X fields and Label20 to
                ' Label24 with the Z fields.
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

            ' Two inlets: rows 1 and 2 are filled from indexes 0 and 1, and rows 3 to 6 are
            ' hidden.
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
                ' The hiding part of each case always starts at the row after the count, so a
                ' smaller count entered later hides the higher rows again.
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

            ' Three inlets: rows 1 to 3 are filled from indexes 0 to 2, and rows 4 to 6 are
            ' hidden.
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

            ' Four inlets: rows 1 to 4 are filled from indexes 0 to 3, and rows 5 and 6 are
            ' hidden.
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


            ' Five inlets: rows 1 to 5 are filled from indexes 0 to 4, and only row 6 is hidden.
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
                Label13.Visible = False
                inletOffX6.Visible = False
                inletOffX6unit.Visible = False
                Label24.Visible = False
                inletOffZ6.Visible = False
                inletOffZ6unit.Visible = False

            ' Six inlets use every row and read indexes 0 to 5 of each array, so this case hides
            ' nothing.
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
                inletOffX6.Text = inlet_offx(5)
                inletOffX6unit.SelectedIndex = inlet_offxu(5)
                Label24.Visible = True
                inletOffZ6.Visible = True
                inletOffZ6unit.Visible = True
                inletOffZ6.Text = inlet_offz(5)
                inletOffZ6unit.SelectedIndex = inlet_offzu(5)
        End Select

        '==========
        'outlets
        '==========

        Dim item2 As New ListViewItem
        ' The outlet count, length, width and units load the same way as the inlet ones, with
        ' lengths rounded to four places and unit lists set by stored index.
        Dim outlet_num_temp As Integer = outlet_num
        outletNum.Value = outlet_num_temp
        outletLen.Text = Math.Round(outlet_len, 4)
        outletWid.Text = Math.Round(outlet_wid, 4)
        outletLenUnit.SelectedIndex = outlet_lunit
        outletWidUnit.SelectedIndex = outlet_wunit

        ' Outlet rows follow the inlet pattern. Row k reads index k - 1 of outlet_offx,
        ' outlet_offz, outlet_offxu and outlet_offzu. The X captions for rows 1 to 6 are Label29,
        ' Label28, Label27, Label26, Label25 and Label19, and the Z captions are Label18, Label17,
        ' Label16, Label15, Label14 and Label4. A count outside 1 to 6 changes no row.
        Select Case outlet_num_temp
            ' One outlet: only row 1 is filled and rows 2 to 6 are hidden.
            Case 1
                Label29.Visible = True
                outletOffX1.Visible = True
                outletOffX1unit.Visible = True
                ' Like the inlet offsets, outlet offsets are shown as stored, with no rounding.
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

            ' Two outlets: rows 1 and 2 are filled from indexes 0 and 1, and rows 3 to 6 are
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

            ' Three outlets: rows 1 to 3 are filled from indexes 0 to 2, and rows 4 to 6 are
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

            ' Four outlets: rows 1 to 4 are filled from indexes 0 to 3, and rows 5 and 6 are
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

            ' Five outlets: rows 1 to 5 are filled from indexes 0 to 4, and only row 6 is hidden.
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

            ' Six outlets fill every row from indexes 0 to 5 of each outlet array, so this case
            ' hides nothing.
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

        ' Set as the very last step, after the form size, the maximum inlet and outlet dimensions
        ' and all offset rows have been filled in. Anything that reads flag therefore sees it
        ' false for the whole of this handler.
        flag = True
    End Sub

End Class
