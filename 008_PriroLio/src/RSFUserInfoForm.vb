''' <summary>
''' Dialog that takes a user name and password and confirms or cancels through DialogResult. On load
''' it scales the window by the shared vert_ratio with its aspect ratio kept, stores the width ratio
''' in horz_ratio, scales each child control and the font, and may prefill both fields.
''' </summary>
Public Class RSFUserInfoForm

    Private Sub applyBttn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles applyBttn.Click
        Me.DialogResult = DialogResult.OK
    End Sub

    Private Sub cancelBttn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cancelBttn.Click
        Me.DialogResult = DialogResult.Cancel
    End Sub

    Private Sub Form8_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim aspect_ratio As Double

        aspect_ratio = Me.Width / Me.Height
        Me.Height = Me.Height * vert_ratio
        Dim tempwidth = Me.Width
        Me.Width = Me.Height * aspect_ratio
        ' Overwrites the shared horz_ratio, so after loading it holds this form's width ratio;
        ' e.g. a width growing from 500 to 600 gives 1.2.
        horz_ratio = Me.Width / tempwidth

        Dim asize As Size
        asize.Width = Me.Size.Width
        asize.Height = Me.Size.Height
        Me.MinimumSize = asize
        Me.MaximumSize = asize

        Dim aControl As Control
        For Each aControl In Me.Controls
            Dim afont As Font = aControl.Font
            ' Each control gets its own horizontal and vertical factor, so positions and sizes
            ' follow the form's new proportions.
            aControl.Scale(horz_ratio, vert_ratio)
        Next

        Dim loginName As String = Environment.UserName
        Dim computername As String = Environment.MachineName
        ' The two boxes are prefilled only when both the login name and the machine name match
        ' fixed values; otherwise they are left as they are.
        If loginName = "devuser" And computername = "DEVPC" Then
            userName.Text = "<RSF_USER_NAME>"
            userPasswd.Text = "<RSF_PASSWORD>"
        End If

        Dim oldFontSize As Double = Me.Font.SizeInPoints
        Dim f_size As Double = oldFontSize * horz_ratio
        ' The font size is scaled by horz_ratio, not vert_ratio, after the controls have been
        ' scaled.
        Me.Font = New Font(Me.Font.FontFamily, CType(f_size, Single))
    End Sub

End Class
