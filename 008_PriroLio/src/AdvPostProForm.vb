''' <summary>
''' Edits the shared post-processing settings for the temperature range, the pressure range and the
''' path-line count, which are held in variables outside the form. Load copies those values into the
''' controls, treating a range as automatic (box ticked, entries disabled) when its flag is 0, and
''' labels the entries with the current temperature and pressure units. KeyPress handlers keep the
''' entries numeric, and Apply runs ValidateAll before writing the controls back and closing. Close
''' leaves the shared values untouched. Setting a checkbox raises its CheckedChanged handler, which
''' blanks both entries of that range.
''' </summary>
Public Class AdvPostProForm

    Private Sub chkTemprature_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkTemprature.CheckedChanged
        ' Both branches blank the entries, so toggling the box either way drops any typed limits.
        ' The user must re-enter them before ValidateAll will pass.
        If chkTemprature.Checked = True Then
            Me.txtMinTemprature.Enabled = False
            Me.txtMaxTemprature.Enabled = False
            Me.txtMaxTemprature.Text = ""
            Me.txtMinTemprature.Text = ""
        Else
            Me.txtMinTemprature.Enabled = True
            Me.txtMaxTemprature.Enabled = True
            txtMaxTemprature.Text = ""
            txtMinTemprature.Text = ""

        End If
    End Sub

    Private Sub AdvPostProForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Checked is set before the texts because changing it raises chkTemprature_CheckedChanged,
        ' which would blank values assigned earlier. On load the disabled boxes therefore show 0,
        ' but after a toggle they are empty.
        If Temprature_Auto = 0 Then
            Me.chkTemprature.Checked = True
            Me.txtMinTemprature.Enabled = False
            Me.txtMaxTemprature.Enabled = False
            Me.txtMaxTemprature.Text = 0
            Me.txtMinTemprature.Text = 0
        Else
            Me.chkTemprature.Checked = False
            Me.txtMinTemprature.Enabled = True
            Me.txtMaxTemprature.Enabled = True
            ' Stored limits are shown rounded to four places, for example 300.123456 appears as
            ' 300.1235. Applying without editing writes back the rounded value.
            Me.txtMaxTemprature.Text = Math.Round(MaxTemprature, 4)
            Me.txtMinTemprature.Text = Math.Round(MinTemprature, 4)
        End If
        ' Mirrors the temperature block. A Pressure_Auto of 0 ticks the box, and any other value
        ' loads the stored limits.
        If Pressure_Auto = 0 Then
            Me.chkPressure.Checked = True
            Me.txtMinPressure.Enabled = False
            Me.txtMaxPressure.Enabled = False
            Me.txtMaxPressure.Text = 0
            Me.txtMinPressure.Text = 0
        Else
            Me.chkPressure.Checked = False
            Me.txtMinPressure.Enabled = True
            Me.txtMaxPressure.Enabled = True
            Me.txtMaxPressure.Text = Math.Round(MaxPressure, 4)
            Me.txtMinPressure.Text = Math.Round(MinPressure, 4)
        End If

        If DefaultTemprature = 1 Then

        Else

        End If
        ' Unit codes 0 to 3 map to F, K, C and R. Any other code leaves the labels as they were.
        If TempUnit = 0 Then
            Me.lblMaxTemp.Text = "F"
            Me.lblMinTemp.Text = "F"
        End If
        If TempUnit = 1 Then
            Me.lblMaxTemp.Text = "K"
            Me.lblMinTemp.Text = "K"
        End If

        If TempUnit = 2 Then
            Me.lblMaxTemp.Text = "C"
            Me.lblMinTemp.Text = "C"
        End If

        If TempUnit = 3 Then
            Me.lblMaxTemp.Text = "R"
            Me.lblMinTemp.Text = "R"
        End If

        ' Pressure codes 0 to 2 are mapped here. Other codes keep the existing label text.
        If UnitModule.presUnit = 0 Then
            Me.lblMaxPressure.Text = "Inches of Water"
            Me.lblMinPressure.Text = "Inches of Water"
        End If

        If UnitModule.presUnit = 1 Then
            Me.lblMaxPressure.Text = "Pascal"
            Me.lblMinPressure.Text = "Pascal"
        End If

        If UnitModule.presUnit = 2 Then
            Me.lblMaxPressure.Text = "lbf/ft2"
            Me.lblMinPressure.Text = "lbf/ft2"
        End If
        Me.cmbPathLines.SelectedItem = Pathlines
        ' If the stored Pathlines value matches no list item, nothing is selected and the second
        ' entry (index 1) becomes the default.
        If Me.cmbPathLines.SelectedIndex = -1 Then
            Me.cmbPathLines.SelectedIndex = 1
        End If

    End Sub

    Private Sub chkPressure_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkPressure.CheckedChanged
        If chkPressure.Checked = True Then
            Me.txtMinPressure.Enabled = False
            Me.txtMaxPressure.Enabled = False
            Me.txtMaxPressure.Text = ""
            Me.txtMinPressure.Text = ""
        Else
            Me.txtMinPressure.Enabled = True
            Me.txtMaxPressure.Enabled = True
            Me.txtMaxPressure.Text = ""
            Me.txtMinPressure.Text = ""
        End If
    End Sub

    Private Sub txtMinTemprature_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtMinTemprature.KeyPress
        ' Blocks space and printable ASCII punctuation and letters. Digits fall between "/" and
        ' ":" and pass, as do control keys such as backspace. A first "." is let through again on
        ' the next line, and no minus sign is accepted here.
        If (e.KeyChar >= "!" And e.KeyChar <= "/") Or (e.KeyChar >= ":" And e.KeyChar <= "~") Or (e.KeyChar = " ") Then e.Handled = True
        If e.KeyChar = "." And txtMinTemprature.Text.LastIndexOf(".") = -1 Then e.Handled = False
    End Sub

    Private Sub txtMaxTemprature_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        If (e.KeyChar >= "!" And e.KeyChar <= "/") Or (e.KeyChar >= ":" And e.KeyChar <= "~") Or (e.KeyChar = " ") Then e.Handled = True
        If e.KeyChar = "." And txtMaxTemprature.Text.LastIndexOf(".") = -1 Then e.Handled = False
    End Sub
    Private Sub txtMinPressure_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtMinPressure.KeyPress
        If (e.KeyChar >= "!" And e.KeyChar <= "/") Or (e.KeyChar >= ":" And e.KeyChar <= "~") Or (e.KeyChar = " ") Then e.Handled = True
        If e.KeyChar = "." And txtMinPressure.Text.LastIndexOf(".") = -1 Then e.Handled = False
        ' A minus sign is accepted only into an empty box, so "-5" can be typed but "5-" cannot. A
        ' lone "-" still fails IsNumeric in ValidateAll.
        If e.KeyChar = "-" And txtMinPressure.Text = "" Then
            e.Handled = False
        End If
    End Sub

    Private Sub txtMaxPressure_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtMaxPressure.KeyPress
        If (e.KeyChar >= "!" And e.KeyChar <= "/") Or (e.KeyChar >= ":" And e.KeyChar <= "~") Or (e.KeyChar = " ") Then e.Handled = True
        If e.KeyChar = "." And txtMaxPressure.Text.LastIndexOf(".") = -1 Then e.Handled = False
        If e.KeyChar = "-" And txtMaxPressure.Text = "" Then
            e.Handled = False
        End If
    End Sub

    Private Sub btnApply_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnApply.Click
        If ValidateAll() = 0 Then
            Dim obj As New MainWindow
            obj.Dispose()

            If Me.chkTemprature.Checked = True Then
                Temprature_Auto = 0
                MinTemprature = 0
                MaxTemprature = 0
            Else
                Temprature_Auto = 1
                ' The text is converted implicitly into the shared numeric variable. This
                ' conversion relies on ValidateAll having confirmed that both entries are numeric.
                MinTemprature = Me.txtMinTemprature.Text
                MaxTemprature = Me.txtMaxTemprature.Text
            End If
            If Me.chkPressure.Checked = True Then
                Pressure_Auto = 0
                MinPressure = 0
                MaxPressure = 0
            Else
                Pressure_Auto = 1
                MinPressure = Me.txtMinPressure.Text
                MaxPressure = Me.txtMaxPressure.Text
            End If
            ' Stores the selected item itself, the same object that Load matches against the list.
            Pathlines = Me.cmbPathLines.SelectedItem
            ' Close runs only when the checks passed and the values are stored.
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' Returns 0 when every manual range has both entries as numbers, otherwise 1 after the first
    ''' failing check; empty or non-numeric entries are rejected.
    ''' </summary>
    Public Function ValidateAll() As Integer
        ValidateAll = 0
        ' An automatic range is skipped entirely, so its entries may be empty or non-numeric.
        If chkTemprature.Checked <> True Then

            ' Or evaluates every operand, but IsNumeric of an empty string is already false, so
            ' the empty checks do not change the result.
            If txtMaxTemprature.Text = "" Or txtMinTemprature.Text = "" Or Not IsNumeric(txtMaxTemprature.Text) Or Not IsNumeric(txtMinTemprature.Text) Then
                MsgBox("Please Enter the  Minimun and Maximum Tempratures")
                txtMinTemprature.Focus()
                ValidateAll = 1
                Exit Function
            End If
        End If
        If chkPressure.Checked <> True Then
            If txtMaxPressure.Text = "" Or txtMinPressure.Text = "" Or Not IsNumeric(txtMaxPressure.Text) Or Not IsNumeric(txtMinPressure.Text) Then
                MsgBox("Please Enter the Minimun and Maximum Pressures")
                txtMinPressure.Focus()
                ValidateAll = 1
                Exit Function
            End If
        End If

    End Function
    ''' <summary>
    ''' Closes without validating or storing anything. All shared settings keep the values Load
    ''' read.
    ''' </summary>
    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Same filter as the minimum temperature box: digits, control keys and a single "." are
    ''' allowed, and a minus sign is not.
    ''' </summary>
    Private Sub txtMaxTemprature_KeyPress_1(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtMaxTemprature.KeyPress
        If (e.KeyChar >= "!" And e.KeyChar <= "/") Or (e.KeyChar >= ":" And e.KeyChar <= "~") Or (e.KeyChar = " ") Then e.Handled = True
        If e.KeyChar = "." And txtMaxTemprature.Text.LastIndexOf(".") = -1 Then e.Handled = False
    End Sub
    ''' <summary>
    ''' Unlike the range filters, no "." or "-" exception follows, so only digits and control keys
    ''' get through.
    ''' </summary>
    Private Sub txtPathLines_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        If (e.KeyChar >= "!" And e.KeyChar <= "/") Or (e.KeyChar >= ":" And e.KeyChar <= "~") Or (e.KeyChar = " ") Then e.Handled = True
    End Sub


End Class
