' Dialog for editing the shared Description text: loading scales the form, controls and font and
' fills the textbox, key filtering limits punctuation and length while typing, and Apply stores
' the flattened, capped text before closing with OK.
Imports System.Windows.Forms.Form

Public Class ModelDescripForm

    Private Sub Form2_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Get the form's aspect ratio.
        Dim aspect_ratio As Double = Me.Width / Me.Height

        ' Change the form's height and set the
        '  horizontal ratio based on that height.
        Me.Height *= vert_ratio
        Dim old_form_wid As Object = Me.Width
        Me.Width = Me.Height * aspect_ratio
        horz_ratio = Me.Width / old_form_wid

        Dim new_size As Size
        new_size.Width = Me.Size.Width
        new_size.Height = Me.Size.Height
        Me.MinimumSize = new_size
        Me.MaximumSize = new_size

        Dim myfont As Font
        Dim fontsize As Double
        For Each ctrl As Control In Me.Controls
            myfont = ctrl.Font
            ctrl.Scale(horz_ratio, vert_ratio)
        Next ctrl

        fontsize = Me.Font.SizeInPoints
        fontsize = fontsize * horz_ratio
        Me.Font = New Font(Me.Font.FontFamily, fontsize)
        dtcDescribe.Text = ""
        dtcDescribe.Text = Description

    End Sub

   
    Private Sub ApplyBttn_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ApplyBttn.Click
        Dim descriptionText As String
        ' Lines are joined with single spaces, so the stored description holds no line breaks.
        descriptionText = String.Join(" ", dtcDescribe.Lines)
        If (descriptionText.Length > 1022) Then
            ' Truncation enforces the 1022-character cap on the stored value however the text was
            ' entered.
            descriptionText = descriptionText.Substring(0, 1022)
        End If
        Description = descriptionText
        Me.DialogResult = DialogResult.OK


    End Sub

    Private Sub cancelBttn_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cancelBttn.Click
        Me.DialogResult = DialogResult.Cancel

    End Sub

    Private Sub dtcDescribe_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles dtcDescribe.KeyPress
        ' Rejects punctuation in the ASCII ranges ! to /, : to @, [ to ` and { to ~, while
        ' letters, digits and space pass.
        If (e.KeyChar >= "!" And e.KeyChar <= "/" Or e.KeyChar >= ":" And e.KeyChar <= "@" Or e.KeyChar >= "[" And e.KeyChar <= "`" Or e.KeyChar >= "{" And e.KeyChar <= "~") Then
            e.Handled = True

        End If
        ' Re-allows these five characters although they fall in the rejected ranges, so '.' is
        ' accepted while '#' stays blocked.
        If e.KeyChar = "_" Or e.KeyChar = "-" Or e.KeyChar = "," Or e.KeyChar = ";" Or e.KeyChar = "." Then
            e.Handled = False

        End If
        ' Once the text holds 1022 characters, every key except Backspace is rejected, matching
        ' the cap applied on Apply.
        If (dtcDescribe.Text.Length > 1021) And e.KeyChar <> ControlChars.Back Then
            e.Handled = True
        End If

    End Sub

End Class
