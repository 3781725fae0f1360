''' <summary>
''' Lets the user give each rack a cable cutout, or one cutout for all racks, as a percent-open
''' area, a length and a width, and stores these in the shared arrays cable, perflow, lofcab and
''' wofcab, with the unit choices in lcu and wcu. Load scales the form and then calls
''' indCableSpec_CheckedChanged. That handler rebuilds Panel1 with one row of controls per rack, or
''' a single "All Racks" row, and pushes the rows back through updateval. updateval and the Apply
''' button copy the rows the same way: each enabled row is converted to feet and checked against
''' l_rack and w_rack, and an oversized row stops the copy with a message. Changing a unit box
''' converts every stored length or width into the new unit by way of feet. myKeyhaspressed is
''' raised after each check-box toggle and mode rebuild, and once more before Apply closes the form.
''' </summary>
Public Class CableCutoutSpeciForm
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' One entry per row: the percent-open, length and width text boxes, and lbl, the
    ''' row caption.
    ''' </summary>
    Dim lbl() As Windows.Forms.Label
    ''' <summary>
    ''' Each array is ReDim'd to RackModule.num, so it has num+1 slots. Only indices 0 to num-1
    ''' receive controls in per-rack mode, and only index 0 in all-racks mode; the other slots stay
    ''' Nothing.
    ''' </summary>
    Dim openPercentBoxes() As Windows.Forms.TextBox
    Dim lengthBoxes() As Windows.Forms.TextBox
    Dim widthBoxes() As Windows.Forms.TextBox
    ''' <summary>
    ''' Unit-change handlers return while this is True, because Load sets SelectedIndex on both unit
    ''' boxes at points where the row text boxes may not exist yet, and the handlers write into
    ''' lengthBoxes and widthBoxes. Load clears it as its last step.
    ''' </summary>
    Dim firsttime As Boolean = True
    ''' <summary>
    ''' Raised after the shared cutout values may have been rewritten, so a listener can refresh.
    ''' Apply raises it just before closing the form.
    ''' </summary>
    Public Event myKeyhaspressed()

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' Stretches the height by vert_ratio, then sets the width so the original aspect ratio is
    ''' kept, and stores the actual width factor in horz_ratio. Example: a 600x400 form with
    ''' vert_ratio 1.5 has aspect 1.5, becomes 600 high and 900 wide, and horz_ratio = 900 / 600 =
    ''' 1.5.
    ''' </summary>
    Private Sub Form13_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim aspect As Double = Me.Width() / Me.Height()
        Me.Height = Me.Height * vert_ratio
        Dim temp_width As Double = Me.Width()
        Me.Width = Me.Height * aspect
        horz_ratio = Me.Width / temp_width

        ' Making the minimum and maximum size equal locks the form at its scaled size.
        Dim siz As New System.Drawing.Size
        siz.Width = Size.Width
        siz.Height = Size.Height
        Me.MinimumSize = siz
        Me.MaximumSize = siz

        Dim ctl As Windows.Forms.Control
        ' Scales the designer controls by both ratios. Row controls are created later at fixed
        ' pixel positions, so this scaling does not reach them.
        For Each ctl In Me.Controls
            ctl.Scale(horz_ratio, vert_ratio)
        Next ctl

        ' Font size grows by the horizontal factor only; for example 8.25 pt with horz_ratio 1.5
        ' becomes 12.375 pt.
        Dim newFontSize As Double
        newFontSize = Me.Font.SizeInPoints()
        newFontSize *= horz_ratio
        Me.Font = New Font(Me.Font.FontFamily, newFontSize)

        ' indCableSpec_CheckedChanged sizes these arrays again and fills them, so the rows come
        ' from that call and not from here.
        Dim num_row As Integer = RackModule.num
        ReDim lbl(num_row)
        ReDim openPercentBoxes(num_row)
        ReDim lengthBoxes(num_row)
        ReDim widthBoxes(num_row)

        Dim temp1_height, temp_gap As Integer
        temp1_height = 40
        temp_gap = 32
        ' Setting Checked fires CheckedChanged only when the value differs from the designer
        ' default, so the explicit call makes sure the rows are built in every case.
        Me.indCableSpec.Checked = indCable
        indCableSpec_CheckedChanged(sender, e)
        ' The unit boxes are set after the rows exist. Their change handlers still return at this
        ' point because firsttime is True, so stored values are not reconverted during Load.
        Me.cablelenunit.SelectedIndex = lcu
        Me.cablewidunit.SelectedIndex = wcu
        firsttime = False
    End Sub

    ''' <summary>
    ''' The check box Name holds its row index as text, set when the row was built, and the implicit
    ''' conversion to Integer turns it back into the array index. Toggling enables or disables that
    ''' row's three boxes, then updateval recopies every row, so an unchecked row is stored as cable
    ''' False with perflow 20.
    ''' </summary>
    Private Sub checkbox_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim chkbox As CheckBox = CType(sender, CheckBox)
        Dim Index As Integer = chkbox.Name
        If chkbox.Checked = False Then
            openPercentBoxes(Index).Enabled = False
            lengthBoxes(Index).Enabled = False
            widthBoxes(Index).Enabled = False
            updateval()

            RaiseEvent myKeyhaspressed()
        Else
            openPercentBoxes(Index).Enabled = True
            lengthBoxes(Index).Enabled = True
            widthBoxes(Index).Enabled = True
            updateval()

            RaiseEvent myKeyhaspressed()
        End If
    End Sub

    ''' <summary>
    ''' Copies the form into the shared arrays. In per-rack mode each enabled row's length and width
    ''' are converted to feet with the selected units and checked; the first row that fails shows a
    ''' message and ends the sub, so later rows keep their old values. Box text is converted to
    ''' Double implicitly, so empty or non-numeric text raises an exception here. Example: a length
    ''' of 30 in inches is 2.5 ft, which fails whenever l_rack is below 2.5.
    ''' </summary>
    Public Sub updateval()
        Dim i As Integer
        If Me.indCableSpec.Checked = True Then
            For i = 0 To RackModule.num - 1
                If openPercentBoxes(i).Enabled = True Then
                    If checkforLenandWid(returntofeetindex(lengthBoxes(i).Text, Me.cablelenunit.SelectedIndex), returntofeetindex(widthBoxes(i).Text, Me.cablewidunit.SelectedIndex)) = False Then
                        MsgBox("Length or width of the cable cutout under " & i + 1 & " rack is exceeding the rack length or width. " & vbLf & vbCr & "Please modify the length or width of cable cutout.", MsgBoxStyle.Information, "CoolSim")
                        Exit Sub
                    End If
                    lofcab(i) = lengthBoxes(i).Text
                    wofcab(i) = widthBoxes(i).Text
                    lcu = cablelenunit.SelectedIndex
                    wcu = cablewidunit.SelectedIndex
                    cable(i) = True
                    ' An empty percent box falls back to 20.
                    perflow(i) = If(openPercentBoxes(i).Text = "", 20, CDbl(openPercentBoxes(i).Text))
                Else
                    cable(i) = False
                    perflow(i) = 20
                End If
            Next
        Else
            ' All-racks mode checks row 0 on every pass and copies it to every rack. Row 0 never
            ' changes inside the loop, so it either fails on the first pass, before any rack is
            ' written, or passes on every pass.
            For i = 0 To RackModule.num - 1
                If openPercentBoxes(0).Enabled = True Then
                    If checkforLenandWid(returntofeetindex(lengthBoxes(0).Text, Me.cablelenunit.SelectedIndex), returntofeetindex(widthBoxes(0).Text, Me.cablewidunit.SelectedIndex)) = False Then
                        MsgBox("Length or width of the cable cutout is exceeding the rack length or width. " & vbLf & vbCr & "Please modify the length or width of cable cutout.", MsgBoxStyle.Information, "CoolSim")
                        Exit For
                    End If
                    cable(i) = True
                    perflow(i) = If(openPercentBoxes(0).Text = "", 20, CDbl(openPercentBoxes(0).Text))
                    lofcab(i) = lengthBoxes(0).Text
                    wofcab(i) = widthBoxes(0).Text
                    lcu = cablelenunit.SelectedIndex
                    wcu = cablewidunit.SelectedIndex
                Else
                    cable(i) = False
                    perflow(i) = 20
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' True only when both sizes fit; a value equal to l_rack or w_rack passes. Callers pass values
    ''' already converted to feet.
    ''' </summary>
    Function checkforLenandWid(ByVal len As Double, ByVal wid As Double) As Boolean
        If len > l_rack Or wid > w_rack Then
            Return False
        Else
            Return True
        End If
    End Function


    ''' <summary>
    ''' Runs the same copy as updateval, but an oversized row in either mode returns before the
    ''' event and Close, so the form stays open for correction. On success, listeners are notified
    ''' and the form closes.
    ''' </summary>
    Private Sub applyBttn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles applyBttn.Click
        Dim i As Integer
        If Me.indCableSpec.Checked = True Then
            For i = 0 To RackModule.num - 1
                If openPercentBoxes(i).Enabled = True Then
                    If checkforLenandWid(returntofeetindex(lengthBoxes(i).Text, Me.cablelenunit.SelectedIndex), returntofeetindex(widthBoxes(i).Text, Me.cablewidunit.SelectedIndex)) = False Then
                        MsgBox("Length or width of the cable cutout under " & i + 1 & " rack is exceeding the rack length or width. " & vbLf & vbCr & "Please modify the length or width of cable cutout.", MsgBoxStyle.Information, "CoolSim")
                        Exit Sub
                    End If
                    lofcab(i) = lengthBoxes(i).Text
                    wofcab(i) = widthBoxes(i).Text
                    lcu = cablelenunit.SelectedIndex
                    wcu = cablewidunit.SelectedIndex
                    cable(i) = True
                    perflow(i) = If(openPercentBoxes(i).Text = "", 20, CDbl(openPercentBoxes(i).Text))
                Else
                    cable(i) = False
                    perflow(i) = 20

                End If
            Next
        Else
            For i = 0 To RackModule.num - 1
                If openPercentBoxes(0).Enabled = True Then
                    If checkforLenandWid(returntofeetindex(lengthBoxes(0).Text, Me.cablelenunit.SelectedIndex), returntofeetindex(widthBoxes(0).Text, Me.cablewidunit.SelectedIndex)) = False Then
                        MsgBox("Length or width of the cable cutout is exceeding the rack length or width. " & vbLf & vbCr & "Please modify the length or width of cable cutout.", MsgBoxStyle.Information, "CoolSim")
                        Exit Sub
                    End If
                    cable(i) = True
                    perflow(i) = If(openPercentBoxes(0).Text = "", 20, CDbl(openPercentBoxes(0).Text))
                    lofcab(i) = lengthBoxes(0).Text
                    wofcab(i) = widthBoxes(0).Text
                    lcu = cablelenunit.SelectedIndex
                    wcu = cablewidunit.SelectedIndex
                Else
                    cable(i) = False
                    perflow(i) = 20
                End If
            Next
        End If
        RaiseEvent myKeyhaspressed()
        Me.Close()

    End Sub

    ''' <summary>
    ''' Closes without copying. Values already written by updateval while editing, on a check-box
    ''' toggle or a mode change, stay in the shared arrays.
    ''' </summary>
    Private Sub cancelBttn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cancelBttn.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Rebuilds Panel1 for the chosen mode and records the mode in indCable. Rows start at y 56 and
    ''' are 32 pixels apart, so the row for rack 3 (i = 2) sits at y 120. Each row loads from the
    ''' shared arrays, and its boxes are disabled when cable(i) is False. The updateval call at the
    ''' end writes the new layout back, so switching to all-racks copies row 0's values to every
    ''' rack.
    ''' </summary>
    Private Sub indCableSpec_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles indCableSpec.CheckedChanged
        Dim i, num_row, temp1_height, temp_gap As Integer
        If Me.indCableSpec.Checked = True Then

            ' Clearing removes the previous rows. The designer controls are added back so that
            ' only the generated rows disappear.
            Me.Panel1.Controls.Clear()
            Me.Panel1.Controls.Add(Me.AirPanel)
            Me.Panel1.Controls.Add(Me.TempPanel)
            Me.Panel1.Controls.Add(Me.Label1)
            Me.Panel1.Controls.Add(Me.Label2)
            Me.Panel1.Controls.Add(Me.Label3)
            Me.Panel1.Controls.Add(Me.cablelenunit)
            Me.Panel1.Controls.Add(Me.cablewidunit)

            Me.Panel1.Controls.Add(Me.GroupBox2)

            num_row = RackModule.num
            indCable = True
            ReDim lbl(num_row)
            ReDim openPercentBoxes(num_row)
            ReDim lengthBoxes(num_row)
            ReDim widthBoxes(num_row)

            temp1_height = 40
            temp_gap = 32
            ' lcu and wcu record the units the stored lofcab and wofcab values are in, so the
            ' boxes show those units before the rows display the values.
            Me.cablelenunit.SelectedIndex = lcu
            Me.cablewidunit.SelectedIndex = wcu
            For i = 0 To RackModule.num - 1
                lbl(i) = New Windows.Forms.Label
                lbl(i).Location = New System.Drawing.Point(8, 56 + i * temp_gap)
                lbl(i).Size = New System.Drawing.Size(100, 24)
                lbl(i).Text = CStr(i + 1)
                lbl(i).TextAlign = System.Drawing.ContentAlignment.MiddleCenter
                Me.Panel1.Controls.Add(lbl(i))

                ' The check box is not kept in an array. Its Name carries the row index that
                ' checkbox_CheckedChanged reads back.
                Dim chkbox As New CheckBox
                chkbox.Location = New System.Drawing.Point(140, 56 + i * temp_gap)
                chkbox.Size = New System.Drawing.Size(40, 24)
                chkbox.Checked = cable(i)
                chkbox.Name = CStr(i)
                chkbox.CheckAlign = System.Drawing.ContentAlignment.MiddleCenter
                AddHandler chkbox.CheckedChanged, AddressOf checkbox_CheckedChanged
                Me.Panel1.Controls.Add(chkbox)

                openPercentBoxes(i) = New Windows.Forms.TextBox
                openPercentBoxes(i).Location = New System.Drawing.Point(496, 56 + i * temp_gap)
                openPercentBoxes(i).Size = New System.Drawing.Size(80, 20)
                openPercentBoxes(i).Text = perflow(i)
                If cable(i) = False Then
                    openPercentBoxes(i).Enabled = False
                End If
                ' Leave validates the finished value and KeyPress filters keystrokes; the length
                ' and width boxes below are wired the same way.
                AddHandler openPercentBoxes(i).Leave, AddressOf OpeningPer_Leave
                AddHandler openPercentBoxes(i).KeyPress, AddressOf txtBox_KeyPress
                Me.Panel1.Controls.Add(openPercentBoxes(i))

                lengthBoxes(i) = New Windows.Forms.TextBox
                lengthBoxes(i).Location = New System.Drawing.Point(208, 56 + i * temp_gap)
                lengthBoxes(i).Size = New System.Drawing.Size(120, 20)
                lengthBoxes(i).Text = lofcab(i)
                If cable(i) = False Then
                    lengthBoxes(i).Enabled = False
                End If
                AddHandler lengthBoxes(i).Leave, AddressOf Length_Leave
                AddHandler lengthBoxes(i).KeyPress, AddressOf txtBox_KeyPress
                Me.Panel1.Controls.Add(lengthBoxes(i))

                widthBoxes(i) = New Windows.Forms.TextBox
                widthBoxes(i).Location = New System.Drawing.Point(352, 56 + i * temp_gap)
                widthBoxes(i).Size = New System.Drawing.Size(120, 20)
                widthBoxes(i).Text = wofcab(i)
                widthBoxes(i).Name = CStr(i)
                If cable(i) = False Then
                    widthBoxes(i).Enabled = False
                End If
                AddHandler widthBoxes(i).Leave, AddressOf Width_Leave
                AddHandler widthBoxes(i).KeyPress, AddressOf txtBox_KeyPress
                Me.Panel1.Controls.Add(widthBoxes(i))
            Next
        Else
            Me.Panel1.Controls.Clear()
            Me.Panel1.Controls.Add(Me.AirPanel)
            Me.Panel1.Controls.Add(Me.TempPanel)
            Me.Panel1.Controls.Add(Me.Label1)
            Me.Panel1.Controls.Add(Me.Label2)
            Me.Panel1.Controls.Add(Me.Label3)
            Me.Panel1.Controls.Add(Me.cablelenunit)
            Me.Panel1.Controls.Add(Me.cablewidunit)
            Me.Panel1.Controls.Add(Me.GroupBox2)

            num_row = RackModule.num
            ReDim lbl(num_row)
            ReDim openPercentBoxes(num_row)
            ReDim lengthBoxes(num_row)
            ReDim widthBoxes(num_row)

            temp1_height = 40
            temp_gap = 32
            Me.cablelenunit.SelectedIndex = lcu
            Me.cablewidunit.SelectedIndex = wcu

            indCable = False
            ' The all-racks row uses index 0, so it shows and edits the values stored for the
            ' first rack.
            i = 0
            lbl(i) = New Windows.Forms.Label
            lbl(i).Location = New System.Drawing.Point(8, 56 + i * temp_gap)
            lbl(i).Size = New System.Drawing.Size(100, 24)
            lbl(i).Text = "All Racks"
            lbl(i).TextAlign = System.Drawing.ContentAlignment.MiddleCenter
            Me.Panel1.Controls.Add(lbl(i))

            Dim chkbox As New CheckBox
            chkbox.Location = New System.Drawing.Point(140, 56 + i * temp_gap)
            chkbox.Size = New System.Drawing.Size(40, 24)
            chkbox.Checked = cable(i)
            chkbox.Name = CStr(i)
            chkbox.CheckAlign = System.Drawing.ContentAlignment.MiddleCenter
            AddHandler chkbox.CheckedChanged, AddressOf checkbox_CheckedChanged
            Me.Panel1.Controls.Add(chkbox)

            openPercentBoxes(i) = New Windows.Forms.TextBox
            openPercentBoxes(i).Location = New System.Drawing.Point(496, 56 + i * temp_gap)
            openPercentBoxes(i).Size = New System.Drawing.Size(80, 20)
            openPercentBoxes(i).Text = perflow(i)
            If cable(i) = False Then
                openPercentBoxes(i).Enabled = False
            End If
            AddHandler openPercentBoxes(i).Leave, AddressOf OpeningPer_Leave
            AddHandler openPercentBoxes(i).KeyPress, AddressOf txtBox_KeyPress
            Me.Panel1.Controls.Add(openPercentBoxes(i))

            lengthBoxes(i) = New Windows.Forms.TextBox
            lengthBoxes(i).Location = New System.Drawing.Point(208, 56 + i * temp_gap)
            lengthBoxes(i).Size = New System.Drawing.Size(120, 20)
            lengthBoxes(i).Text = lofcab(i)
            If cable(i) = False Then
                lengthBoxes(i).Enabled = False
            End If
            AddHandler lengthBoxes(i).Leave, AddressOf Length_Leave
            AddHandler lengthBoxes(i).KeyPress, AddressOf txtBox_KeyPress
            Me.Panel1.Controls.Add(lengthBoxes(i))

            widthBoxes(i) = New Windows.Forms.TextBox
            widthBoxes(i).Location = New System.Drawing.Point(352, 56 + i * temp_gap)
            widthBoxes(i).Size = New System.Drawing.Size(120, 20)
            widthBoxes(i).Text = wofcab(i)
            If cable(i) = False Then
                widthBoxes(i).Enabled = False
            End If
            AddHandler widthBoxes(i).Leave, AddressOf Width_Leave
            AddHandler widthBoxes(i).KeyPress, AddressOf txtBox_KeyPress
            Me.Panel1.Controls.Add(widthBoxes(i))

        End If
        ' Writes the rebuilt rows back at once; in all-racks mode this overwrites every rack with
        ' row 0.
        updateval()
        RaiseEvent myKeyhaspressed()
    End Sub

    ''' <summary>
    ''' Validates the percent-open value when focus leaves. A value above 50 clears the box, an
    ''' empty box is reset to 20, and zero clears the box; each of these cases returns focus to the
    ''' box. 50 itself passes. Text that cannot convert to Double throws, and the empty Catch leaves
    ''' the box as typed.
    ''' </summary>
    Private Sub OpeningPer_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim txtBox As TextBox
        Dim txtval As Double
        Try
            txtBox = CType(sender, TextBox)
            If txtBox.Text <> "" Then
                txtval = txtBox.Text
                If txtval > 50 Then
                    MsgBox("Percent open area should be less than 50%", MsgBoxStyle.Critical, "CoolSim")
                    txtBox.Text = ""
                    txtBox.Focus()
                End If
            Else
                MsgBox("Opening area can't be Null", MsgBoxStyle.Critical, "CoolSim")
                txtBox.Text = "20"
                txtval = 20
                txtBox.Focus()
            End If
            If txtval = 0 Then
                MsgBox("Percent open area can't be 0", MsgBoxStyle.Critical, "CoolSim")
                txtBox.Text = ""
                txtBox.Focus()
            End If
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' An empty or non-positive width shows a message, clears the box and puts focus back on it.
    ''' For non-numeric text Double.Parse throws, and the empty Catch absorbs the exception without
    ''' a message.
    ''' </summary>
    Private Sub Width_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim txtBox As TextBox
        Dim txtval As Double
        Try
            txtBox = CType(sender, TextBox)
            If txtBox.Text = "" Then
                MsgBox("Width can't be Null", MsgBoxStyle.Critical, "CoolSim")
                txtBox.Text = ""
                txtBox.Focus()
            Else
                txtval = Double.Parse(txtBox.Text)
                If txtval <= 0 Then
                    MsgBox("Width can't be equal to 0", MsgBoxStyle.Critical, "CoolSim")
                    txtBox.Text = ""
                    txtBox.Focus()
                End If
            End If
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Applies the same empty and non-positive checks as Width_Leave, but to a length box.
    ''' </summary>
    Private Sub Length_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim txtBox As TextBox
        Dim txtval As Double
        Try
            txtBox = CType(sender, TextBox)
            If txtBox.Text = "" Then
                MsgBox("Legth can't be Null", MsgBoxStyle.Critical, "CoolSim")
                txtBox.Text = ""
                txtBox.Focus()
            Else
                txtval = Double.Parse(txtBox.Text)
                If txtval <= 0 Then
                    MsgBox("Legth can't be equal to 0", MsgBoxStyle.Critical, "CoolSim")
                    txtBox.Text = ""
                    txtBox.Focus()
                End If
            End If
        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Marks every printable non-digit as handled, that is '!' to '/', ':' to '~' and space, which
    ''' leaves digits and control keys such as Backspace through. A '.' is then re-allowed only
    ''' while the box has none. '-' lies in the blocked range, so it stays blocked whether or not
    ''' the box is empty.
    ''' </summary>
    Private Sub txtBox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        Dim txtBox As TextBox
        Try
            txtBox = CType(sender, TextBox)
            If ((e.KeyChar >= "!" And e.KeyChar <= "/") Or (e.KeyChar >= ":" And e.KeyChar <= "~") Or (e.KeyChar = " ")) Then
                e.Handled() = True
            End If
            If e.KeyChar = "." And txtBox.Text.LastIndexOf(".") = -1 Then
                e.Handled = False
            End If
            If e.KeyChar = "-" And txtBox.Text = "" Then
                e.Handled = True
            End If
        Catch ex As Exception
        End Try
    End Sub

    'returns the value in the unit specified by id from the value in feet
    'id -->
    '0-feet
    '1-inches
    '2-m
    '3-cm
    '4-mm
    '5-tile

    Function returnUsingUnit(ByVal val As Double, ByVal id As Integer) As Double

        ' The factors convert from feet: 1 ft = 12 in = 0.3048 m = 30.48 cm = 304.8 mm. For
        ' example, 2 ft with id 3 gives 60.96. Case 5 rounds to a whole number with CInt, and the
        ' final Round keeps four decimals for every id; an id outside 0-5 returns the value
        ' unchanged apart from rounding.
        Select Case id
            Case 0
                val = 1 * val
                val = Math.Round(val, 4)
            Case 1
                val = 12 * val
                val = Math.Round(val, 4)
            Case 2
                val = 0.3048 * val
            Case 3
                val = 30.48 * val
            Case 4
                val = 304.8 * val
            Case 5
                val = CInt((val * 304.8 - 150) / 44.45)
        End Select
        Return Math.Round(val, 4)
    End Function

    ''' <summary>
    ''' For ids 0-4 this divides by the same factors that returnUsingUnit multiplies by; for example
    ''' 60.96 with id 3 gives 2 ft. Id 5 uses RackBuilderForm.Usize. Any other id, including -1 when
    ''' a unit box has no selection, returns 0.
    ''' </summary>
    Function returntofeetindex(ByVal val As Double, ByVal id As Integer) As Double
        Dim temp As Double

        Select Case id
            Case 0
                temp = val
            Case 1
                temp = val / 12
            Case 2
                temp = val / 0.3048
            Case 3
                temp = val / 30.48
            Case 4
                temp = val / 304.8
            Case 5
                temp = Math.Round(val * RackBuilderForm.Usize * 25.4 + 150) / 304.8
        End Select
        Return temp
    End Function

    ''' <summary>
    ''' Converts each stored length from the previous unit lcu to the new selection by way of feet,
    ''' shows it and writes it back into lofcab. Example: 24 in to cm is 24 / 12 = 2 ft, then 2 *
    ''' 30.48 = 60.96. lcu is updated only after the loop, because every rack must be converted from
    ''' the old unit. In all-racks mode each rack is converted but only row 0's box exists, so it
    ''' ends up showing the last rack's value.
    ''' </summary>
    Private Sub cablelenunit_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cablelenunit.SelectedIndexChanged
        Dim i As Integer
        If firsttime Then Exit Sub
        If Me.indCableSpec.Checked = True Then

            For i = 0 To RackModule.num - 1
                Me.lengthBoxes(i).Text = returnUsingUnit(returntofeetindex(lofcab(i), lcu), Me.cablelenunit.SelectedIndex)
                lofcab(i) = lengthBoxes(i).Text
            Next i
            lcu = cablelenunit.SelectedIndex
        Else
            For i = 0 To RackModule.num - 1
                Me.lengthBoxes(0).Text = returnUsingUnit(returntofeetindex(lofcab(i), lcu), Me.cablelenunit.SelectedIndex)
                lofcab(i) = lengthBoxes(0).Text
            Next i
            lcu = cablelenunit.SelectedIndex

        End If


    End Sub

    ''' <summary>
    ''' Performs the same conversion as the length handler, but for widths, using wofcab and wcu.
    ''' </summary>
    Private Sub cablewidunit_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cablewidunit.SelectedIndexChanged
        Dim i As Integer
        If firsttime Then Exit Sub
        If Me.indCableSpec.Checked = True Then

            For i = 0 To RackModule.num - 1
                Me.widthBoxes(i).Text = returnUsingUnit(returntofeetindex(wofcab(i), wcu), Me.cablewidunit.SelectedIndex)
                wofcab(i) = widthBoxes(i).Text
            Next i
            wcu = cablewidunit.SelectedIndex


        Else
            For i = 0 To RackModule.num - 1
                Me.widthBoxes(0).Text = returnUsingUnit(returntofeetindex(wofcab(i), wcu), Me.cablewidunit.SelectedIndex)
                wofcab(i) = widthBoxes(0).Text
            Next i
            wcu = cablewidunit.SelectedIndex
        End If
    End Sub

End Class
