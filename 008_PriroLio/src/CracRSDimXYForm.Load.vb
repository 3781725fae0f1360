Option Strict Off
Option Explicit On 
Imports System.Runtime.InteropServices
Imports System.Drawing.Drawing2D
Imports Microsoft.Win32
Imports Microsoft.VisualBasic
Partial Public Class CracRSDimXYForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs when the form's Load event fires. Each inlet or outlet count from 1 to 6 selects one
    ''' Case block, which shows and fills exactly that many offset rows. The size limits are derived
    ''' from the room dimensions crlen and crwid, the margins Delta_x and Delta_z and the counts,
    ''' and are stored in shared fields rather than returned.
    ''' </summary>
    Private Sub form36_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The width-to-height ratio is taken before any size changes, so the width can later
        ' follow the new height and the form keeps its proportions.
        Dim ratio As Double
        Dim orig_width
        ' Worked example: for a 400 x 300 form with vert_ratio 1.25, ratio is 1.3333, the height
        ' becomes 375, the width becomes 500, and horz_ratio ends up as 500 / 400 = 1.25.
        ratio = Me.Width / Me.Height
        ' Height is an integer property, so with Option Strict Off the Double product is rounded
        ' to a whole number when it is assigned. For example, 301 * 1.25 = 376.25 becomes 376.
        Me.Height = Me.Height * vert_ratio
        ' The width is saved before it changes, because horz_ratio is measured against this
        ' original width.
        orig_width = Me.Width
        ' The new width comes from the already-rounded new height, so a second rounding can make
        ' horz_ratio differ slightly from vert_ratio even though both factors aim at the same
        ' proportion.
        Me.Width = Me.Height * ratio
        ' horz_ratio is a shared field written here and then used below to scale the controls
        ' horizontally and to scale the font size.
        horz_ratio = Me.Width / orig_width

        ' The scaled size becomes both the minimum and the maximum, so the user cannot resize the
        ' form and the layout stays matched to horz_ratio and vert_ratio.
        Dim my_min_size As System.Drawing.Size
        my_min_size.Width = Me.Size.Width
        my_min_size.Height = Me.Size.Height
        Me.MinimumSize = my_min_size
        Me.MaximumSize = my_min_size

        Dim my_control As System.Windows.Forms.Control
        Dim my_font As System.Drawing.Font
        ' Each direct child of the form is moved and resized by the same horizontal and vertical
        ' factors as the form itself, so every control keeps its relative position inside the
        ' larger or smaller window.
        For Each my_control In Me.Controls
            my_font = my_control.Font
            ' The factors are Doubles passed where Single is expected, which Option Strict Off
            ' permits through implicit narrowing.
            my_control.Scale(horz_ratio, vert_ratio)
        Next
        Dim form_font_size As Double
        ' The form font is scaled by the horizontal factor only. For example, 8.25 pt * 1.25 gives
        ' 10.3125 pt. Controls that do not set their own font take the form's font, so their text
        ' grows with it.
        form_font_size = Me.Font.SizeInPoints
        form_font_size = form_font_size * horz_ratio
        ' A new Font object is built because a Font's size cannot be changed in place. The family
        ' is kept, and the style falls back to the constructor's default.
        Me.Font = New Font(Me.Font.FontFamily, form_font_size)
        ' cracLib must equal the text "New" for the inputs to be enabled. Any other value,
        ' including Nothing, which compares as an empty string, takes the False branch.
        If (cracLib = "New") Then
            enableInputsforCRAC(True)
        Else
            enableInputsforCRAC(False)
        End If
        Dim listitem As New ListViewItem
        Dim myformat As New System.Globalization.NumberFormatInfo
        Dim kount As Integer
        Dim outletItem As System.Windows.Forms.ListViewItem

        myformat.NumberDecimalSeparator = "."

        '''''''''inlet''''''''''''''''
        kount = inlet_num
        inletNum.Value = kount
        ' The length is rounded to four decimal places before the implicit conversion to text, so
        ' 0.123456 displays as 0.1235. The conversion uses the current culture's decimal
        ' separator.
        inletLen.Text = Math.Round(inlet_len, 4)
        inletWid.Text = Math.Round(inlet_wid, 4)
        ' The stored unit values are used directly as list positions. They must be valid indexes
        ' into each unit list's items, or the assignment fails.
        inletLenunit.SelectedIndex = inlet_lunit
        inletwidUnit.SelectedIndex = inlet_wunit

        ' Orientation test: when the length exceeds the width, inlets are laid out along the
        ' length. Equal length and width fall to the Else branch and are laid out along the width.
        If (crlen > crwid) Then
            ' Picture choice: two or more inlets show PictureBox2 alone, and a single inlet shows
            ' PictureBox1 together with PictureBox4. The Else branch below makes the same choice,
            ' so the picture depends only on the inlet count.
            If (inlet_num > 2) Then
                PictureBox1.Visible = False
                PictureBox2.Visible = True
                PictureBox3.Visible = False
                PictureBox4.Visible = False
                PictureBox5.Visible = False
                PictureBox6.Visible = False
            Else
                If (inlet_num > 1) Then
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
                    PictureBox4.Visible = True
                    PictureBox5.Visible = False
                    PictureBox6.Visible = False
                End If
            End If
            ' The maximum inlet length is the length left after n + 1 gaps of Delta_x, shared
            ' among n inlets. With crlen 10, Delta_x 0.5 and 3 inlets, this is (10 - 4 * 0.5) / 3
            ' = 2.6667.
            max_inlet_len = ((crlen) - (inlet_num + 1) * Delta_x) / inlet_num
            ' Across the width a single inlet spans the room with a Delta_z margin on each side.
            ' With crwid 4 and Delta_z 0.5, this is 4 - 1 = 3.
            max_inlet_wid = (crwid) - (2 * Delta_z)
        Else
            ' This branch handles rooms that are at least as wide as they are long. The picture
            ' logic repeats the one above so that the same image appears for the same inlet count.
            If (inlet_num > 2) Then
                PictureBox1.Visible = False
                PictureBox2.Visible = True
                PictureBox3.Visible = False
                PictureBox4.Visible = False
                PictureBox5.Visible = False
                PictureBox6.Visible = False
            Else
                If (inlet_num > 1) Then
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
                    PictureBox4.Visible = True
                    PictureBox5.Visible = False
                    PictureBox6.Visible = False
                End If
            End If
            ' Along the length a single inlet keeps a Delta_x margin at each end. With crlen 4 and
            ' Delta_x 0.5, the limit is 3.
            max_inlet_len = (crlen) - (2 * Delta_x)
            ' Here the inlets share the width instead. With crwid 10, Delta_z 0.5 and 2 inlets,
            ' the limit is (10 - 3 * 0.5) / 2 = 4.25.
            max_inlet_wid = ((crwid) - (inlet_num + 1) * Delta_z) / inlet_num
        End If
        ' The outlet limits use the same orientation rule and formulas as the inlets, but with
        ' outlet_num. They are computed from the stored count before the outlet controls are
        ' loaded further down.
        If (crlen > crwid) Then
            ' With crlen 12, Delta_x 1 and 2 outlets, the formula gives (12 - 3 * 1) / 2 = 4.5 per
            ' outlet.
            max_outlet_len = ((crlen) - (outlet_num + 1) * Delta_x) / outlet_num
            max_outlet_wid = (crwid) - (2 * Delta_z)
        Else
            max_outlet_len = (crlen) - (2 * Delta_x)
            ' With crwid 12, Delta_z 1 and 3 outlets, the formula gives (12 - 4 * 1) / 3 = 2.6667
            ' per outlet.
            max_outlet_wid = ((crwid) - (outlet_num + 1) * Delta_z) / outlet_num
        End If

        ' For a count n from 1 to 6, the first n X/Z offset rows are shown and filled from array
        ' indexes 0 to n - 1, and the remaining rows are hidden. A count outside 1 to 6 matches no
        ' case, so the rows keep their designer visibility and no array element is read.
        Select Case kount
            ' One inlet reads only index 0 of inlet_offx, inlet_offxu, inlet_offz and inlet_offzu,
            ' and hides rows 2 to 6.
            Case 1

                Label8.Visible = True
                inletOffX1.Visible = True
                inletOffX1unit.Visible = True
                ' The offsets are converted to text as stored, without the four-decimal rounding
                ' applied to the inlet length and width.
                inletOffX1.Text = inlet_offx(0)
                inletOffX1unit.SelectedIndex = inlet_offxu(0)

                ' The Z rows are labelled by Label, then Label20 to Label24 for rows 2 to 6, while
                ' the X rows use Label8 to Label13.
                Label.Visible = True
                inletOffZ1.Visible = True
                inletOffZ1unit.Visible = True
                inletOffZ1.Text = inlet_offz(0)
                inletOffZ1unit.SelectedIndex = inlet_offzu(0)

                ' Hiding a row changes only its visibility. The text and unit selection it already
                ' holds are left as they were.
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
            ' Two inlets fill rows 1 and 2 from indexes 0 and 1 and hide rows 3 to 6, so the
            ' offset arrays need at least two elements.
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

                ' The second row reads index 1, following the same pattern as row 1 one position
                ' later.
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
            ' Three inlets fill rows 1 to 3 from indexes 0 to 2 and hide rows 4 to 6.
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

                ' The third row is filled from index 2.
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
            ' Four inlets fill rows 1 to 4 from indexes 0 to 3, and only rows 5 and 6 stay hidden.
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

                ' The fourth row is filled from index 3 of each offset array.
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
            ' Five inlets fill rows 1 to 5 from indexes 0 to 4, and only row 6 is hidden.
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

                ' The fifth row is filled from index 4.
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


                ' Row 6 is hidden only when there are five inlets. With six inlets the next case
                ' shows it.
                Label13.Visible = False
                inletOffX6.Visible = False
                inletOffX6unit.Visible = False

                Label24.Visible = False
                inletOffZ6.Visible = False
                inletOffZ6unit.Visible = False
            ' Six inlets show every row and read indexes 0 to 5, so each of the four inlet offset
            ' arrays must hold at least six elements.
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

                ' The sixth X row is filled from index 5.
                Label13.Visible = True
                inletOffX6.Visible = True
                inletOffX6unit.Visible = True
                inletOffX6.Text = inlet_offx(5)
                inletOffX6unit.SelectedIndex = inlet_offxu(5)

                ' The sixth Z row, labelled by Label24, is filled from index 5.
                Label24.Visible = True
                inletOffZ6.Visible = True
                inletOffZ6unit.Visible = True
                inletOffZ6.Text = inlet_offz(5)
                inletOffZ6unit.SelectedIndex = inlet_offzu(5)

        End Select

        '''''''''outlet''''''''''''''''
        outletItem = New ListViewItem
        ' kount is reused for the outlet count once the inlet section has finished with it.
        kount = outlet_num
        outletNum.Value = kount
        ' The outlet length and width are rounded to four decimals before conversion to text, like
        ' the inlet length and width.
        outletLen.Text = Math.Round(outlet_len, 4)
        outletWid.Text = Math.Round(outlet_wid, 4)
        ' The outlet unit values are used directly as list indexes and must fall within each
        ' list's range.
        outletLenUnit.SelectedIndex = outlet_lunit
        outletWidUnit.SelectedIndex = outlet_wunit

        ' The outlet rows follow the inlet rule: a count n from 1 to 6 shows rows 1 to n filled
        ' from indexes 0 to n - 1, and other values match no case. The row labels pair as
        ' Label29/Label18, Label28/Label17, Label27/Label16, Label26/Label15, Label25/Label14 and
        ' Label19/Label4 for X/Z.
        Select Case kount
            ' One outlet reads only index 0 of outlet_offx, outlet_offxu, outlet_offz and
            ' outlet_offzu.
            Case 1

                Label29.Visible = True
                outletOffX1.Visible = True
                outletOffX1unit.Visible = True
                ' The outlet offsets are shown unrounded, in the same way as the inlet offsets.
                outletOffX1.Text = outlet_offx(0)
                outletOffX1unit.SelectedIndex = outlet_offxu(0)

                Label18.Visible = True
                outletOffZ1.Visible = True
                outletOffZ1unit.Visible = True
                outletOffZ1.Text = outlet_offz(0)
                outletOffZ1unit.SelectedIndex = outlet_offzu(0)

                ' The hidden outlet rows keep any earlier text and unit selection, because only
                ' their visibility changes.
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
            ' Two outlets fill rows 1 and 2 from indexes 0 and 1, so the outlet arrays need at
            ' least two entries.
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
            ' Three outlets fill rows 1 to 3 from indexes 0 to 2 and hide rows 4 to 6.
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
            ' Four outlets fill rows 1 to 4 from indexes 0 to 3, and rows 5 and 6 stay hidden.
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
            ' Five outlets fill rows 1 to 5 from indexes 0 to 4, and only the sixth row, labelled
            ' by Label19 and Label4, is hidden.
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
            ' Six outlets show every row and read indexes 0 to 5 of all four outlet offset arrays.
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

                ' The sixth outlet X row uses Label19 and index 5.
                Label19.Visible = True
                outletOffX6.Visible = True
                outletOffX6unit.Visible = True
                outletOffX6.Text = outlet_offx(5)
                outletOffX6unit.SelectedIndex = outlet_offxu(5)

                ' The sixth outlet Z row is labelled by Label4 and filled from index 5.
                Label4.Visible = True
                outletOffZ6.Visible = True
                outletOffZ6unit.Visible = True
                outletOffZ6.Text = outlet_offz(5)
                outletOffZ6unit.SelectedIndex = outlet_offzu(5)

        End Select


        ' flag is set only after every control has received its value. If an earlier line throws,
        ' the handler stops before this point and flag keeps its previous value.
        flag = True

    End Sub

End Class
