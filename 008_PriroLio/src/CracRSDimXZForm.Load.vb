' Sizes and fills this dialog when it loads. The load handler grows the form by vert_ratio while
' keeping its width-to-height shape, then locks that size and scales every control and the font by
' the same factors. It then copies the inlet and outlet values held outside this method (counts,
' sizes, units and per-opening offsets) into the form's controls. From the count and the longer
' side it picks one of six layout pictures and computes the largest inlet and outlet size that
' still fits. Offset rows beyond each count are hidden, and flag is raised last, once every
' control holds its loaded value.
Imports System.Drawing.Drawing2D
Imports Microsoft.VisualBasic.ControlChars

Imports GraphicObjects
Imports GraphicsSurface

Imports Welvoro.RSFLib

Partial Public Class CracRSDimXZForm
  Inherits System.Windows.Forms.Form

  ''' <summary>
  ''' Runs once per Load, before the form is first shown. Every step below reads values that are not
  ''' set in this method (vert_ratio, crlen, crwid, Delta_x, Delta_z, the inlet_ and outlet_ counts
  ''' and arrays), so they must be filled before the form opens. horz_ratio, the max_ bounds and
  ''' flag are written here and outlive the method.
  ''' </summary>
  Private Sub Form10_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

    'VERY IMPORTANT TO GET HERE ACTUAL FORM WIDTH TO HEIGHT RATIO...
    Dim old_form_HtoW_ratio As Double = CDbl(Me.Width / Me.Height)

    ' Height is scaled first, and the width is then recomputed from the new height, so both
    ' dimensions end up scaled by about the same factor.
    Me.Height = CInt(Me.Height * vert_ratio)  'This transition preserves the h/w ratio

    ' Holds the width, not a height, taken before the width changes and boxed as Object; it is the
    ' divisor that turns the new width into horz_ratio.
    Dim new_height As Object = Me.Width

    ' The width follows the new height times the saved width/height ratio, so the shape is kept.
    ' Example: an 800 x 600 form with vert_ratio 1.25 becomes 750 tall, and 750 x 1.3333 rounds to
    ' 1000 wide.
    Me.Width = CInt(Me.Height * old_form_HtoW_ratio)
    ' horz_ratio is the real width growth after integer rounding; in the example it is 1000 / 800
    ' = 1.25. It can differ slightly from vert_ratio when CInt rounds, and it is the factor used
    ' later for the font.
    horz_ratio = CDbl(Me.Width / new_height)

    Dim formksize As New Size
    formksize.Width = Me.Size.Width
    formksize.Height = Me.Size.Height
    ' Copying the new size into both MinimumSize and MaximumSize pins the form at exactly this
    ' size, so the user cannot resize it and the scaled layout stays as computed.
    Me.MinimumSize = formksize
    Me.MaximumSize = formksize

    ' Only the form's direct children are visited here. Control.Scale also scales each control's
    ' own children, so controls inside containers are covered through their parent.
    For Each ctrl As Control In Me.Controls
      Dim fkbold As Font = ctrl.Font
      ' Each control's position and size are multiplied by horz_ratio across and by vert_ratio
      ' down, matching the growth of the form itself.
      ctrl.Scale(CSng(horz_ratio), CSng(vert_ratio))  'This code controls resizing of the form...
    Next

    'Sept 10, 2007 sizing for better scaling...
    Dim currentSize As Double

    ' Get the current font size of the form 
    currentSize = Font.SizeInPoints

    ' Scale the font size by the horizontal ratio so the controls follow the form 
    currentSize *= horz_ratio
    ' The new font is the old point size times horz_ratio, for example 8.25 pt x 1.25 = 10.3125
    ' pt. Controls that do not set their own Font inherit the form's font, so their text grows
    ' with the layout, while controls with their own Font keep it.
    Font = New Font(Font.FontFamily, CType(currentSize, Single))

    ' The test is an exact string match, so enableInputsforCRAC gets True only when cracLib equals
    ' "New", and False for any other value.
    If cracLib = "New" Then
      enableInputsforCRAC(True)
    Else
      enableInputsforCRAC(False)
    End If

    Dim newFlowInvar As New System.Windows.Forms.ListViewItem

    ' The count is shown in inletNum and also decides below how many inlet offset rows are visible
    ' and filled.
    Dim inletNo As Integer = inlet_num
    inletNum.Value = inletNo
    ' Sizes are rounded to four decimals before display, so 0.123456 shows as 0.1235. The number
    ' is turned into text implicitly, using the current culture's number format.
    inletLen.Text = Math.Round(inlet_len, 4)
    inletWid.Text = Math.Round(inlet_wid, 4)
    ' The stored unit indexes are applied directly as list positions, so they must follow the item
    ' order of each unit list.
    inletLenunit.SelectedIndex = inlet_lunit
    inletwidUnit.SelectedIndex = inlet_wunit

    'Set crac Inlet boundary defaults here
    If crlen > crwid Then
      ' The length is the longer side here, so inlets are spread along x. Exactly one of the six
      ' pictures is shown: PictureBox6 for three or more inlets, PictureBox1 for two, and
      ' PictureBox4 otherwise, which covers one inlet or any count below one.
      If inlet_num > 2 Then
        PictureBox1.Visible = False
        PictureBox2.Visible = False
        PictureBox3.Visible = False
        PictureBox4.Visible = False
        PictureBox5.Visible = False
        PictureBox6.Visible = True
      ElseIf inlet_num > 1 Then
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
      ' With n inlets along x there are n + 1 gaps of Delta_x (before, between and after them),
      ' and the remaining length is split evenly. Example: crlen 2, Delta_x 0.1 and n 3 give (2 -
      ' 0.4) / 3 = 0.5333 per inlet.
      max_inlet_len = (crlen - (((inlet_num + 1) * Delta_x))) / inlet_num
      ' Across the shorter side, each inlet may span the full width less one Delta_z margin on
      ' each side; crwid 1 and Delta_z 0.1 give 0.8.
      max_inlet_wid = crwid - 2 * Delta_z
    Else
      ' Here the width is at least the length, so ties land in this branch and inlets are spread
      ' along z. The picture shown is PictureBox5 for three or more inlets, PictureBox2 for two,
      ' and PictureBox3 for fewer.
      If inlet_num > 2 Then
        PictureBox1.Visible = False
        PictureBox2.Visible = False
        PictureBox3.Visible = False
        PictureBox4.Visible = False
        PictureBox5.Visible = True
        PictureBox6.Visible = False
      ElseIf inlet_num > 1 Then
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
      ' The roles swap: the full length less two Delta_x margins is available, and the width is
      ' shared among the inlets with n + 1 gaps of Delta_z. For example, crwid 2, Delta_z 0.1 and
      ' n 2 give (2 - 0.3) / 2 = 0.85.
      max_inlet_len = crlen - 2 * Delta_x
      max_inlet_wid = (crwid - (((inlet_num + 1) * Delta_z))) / inlet_num
    End If

    'Now also set the max boundaries for the crac OUTLETS...
    If crlen > crwid Then
      ' Outlets use the same gap rule as inlets, with outlet_num in place of inlet_num, and are
      ' chosen by the same longer-side test. No picture is switched for them.
      max_outlet_len = (crlen - (((outlet_num + 1) * Delta_x))) / outlet_num
      max_outlet_wid = crwid - 2 * Delta_z
    Else
      ' With the width as the longer or equal side, outlets take the full length less two Delta_x
      ' margins and share the width with outlet_num + 1 gaps of Delta_z.
      max_outlet_len = crlen - 2 * Delta_x
      max_outlet_wid = (crwid - (((outlet_num + 1) * Delta_z))) / outlet_num
    End If

    ' Each case k shows the label, offset box and unit list for rows 1 to k, and loads them from
    ' index 0 to k - 1 of inlet_offx, inlet_offz and their unit arrays. Rows k + 1 to 6 are
    ' hidden, and the arrays need at least k entries. A count outside 1 to 6 matches no case and
    ' leaves every row as the designer set it.
    Select Case inletNo
      ' With one inlet, only row 1 is filled and shown; Label8 goes with the X box and Label with
      ' the Z box.
      Case 1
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

        ' Hidden rows keep their current text and selection, because only Visible changes for
        ' them.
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

      ' With two inlets, rows 1 and 2 are shown. Row 2 pairs Label9 and Label20 with the second X
      ' and Z offsets at index 1.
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
      ' With three inlets, rows 1 to 3 are shown, and index 2 goes to inletOffX3 and inletOffZ3.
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
      ' With four inlets, rows 1 to 4 are loaded, and rows 5 and 6 stay hidden.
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
      ' With five inlets, rows 1 to 5 are loaded, and only row 6 (Label13 and Label24) is hidden.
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

      ' With six inlets, every row is shown and index 5 is the last one read from each array, so
      ' six is the most rows this form can display.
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


    Dim newFlowInvar1 As New System.Windows.Forms.ListViewItem

    ' Outlets repeat the inlet steps with their own controls. The count is shown in outletNum and
    ' selects the case below.
    Dim outletNo As Integer = outlet_num
    outletNum.Value = outletNo
    ' As for inlets, sizes show four decimals and the unit indexes are applied as list positions.
    outletLen.Text = Math.Round(outlet_len, 4)
    outletWid.Text = Math.Round(outlet_wid, 4)
    outletLenUnit.SelectedIndex = outlet_lunit
    outletWidUnit.SelectedIndex = outlet_wunit

    ' The row pattern matches the inlet cases: case k shows and loads outlet rows 1 to k from
    ' index 0 to k - 1 and hides the rest. The label pairs for rows 1 to 6 are Label29 with
    ' Label18, Label28 with Label17, Label27 with Label16, Label26 with Label15, Label25 with
    ' Label14, and Label19 with Label4.
    Select Case outletNo
      ' With one outlet, only row 1 is visible and read from index 0.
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

      ' With two outlets, rows 1 and 2 are shown from indexes 0 and 1.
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
      ' With three outlets, rows 1 to 3 are shown, and rows 4 to 6 stay hidden.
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
      ' With four outlets, rows 1 to 4 are shown, and rows 5 and 6 stay hidden.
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

      ' With five outlets, rows 1 to 5 are shown, and row 6 (Label19 and Label4) is hidden.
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

      ' With six outlets, all rows are shown, and index 5 of each outlet array is read.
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

    ' flag is set to True only here, after every assignment above. Any change events those
    ' assignments raised have already run while flag still held its earlier value.
    flag = True
  End Sub

  End Class
