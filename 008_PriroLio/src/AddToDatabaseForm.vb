' Dialog that edits a shared user-defined name: on load it rescales itself and its controls and
' shows CracUserLibModule.userDefName, and Apply writes the textbox back to that field before
' closing with OK.
Imports System.Windows.Forms.Form

Public Class AddToDatabaseForm

    Private Sub appBttn_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles appBttn.Click
        ' Only the Apply path copies the text back, so Cancel leaves the shared value unchanged.
        CracUserLibModule.userDefName = userDefName.Text
        Me.DialogResult = DialogResult.OK
    End Sub

    Private Sub canBttn_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles canBttn.Click
        Me.DialogResult = DialogResult.Cancel

    End Sub

    Private Sub Form20_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Get the form's aspect ratio.
        Dim aspect_ratio As Double = Me.Width / Me.Height

        ' Change the form's height and set the
        '  horizontal ratio based on that height.
        Me.Height *= vert_ratio
        Dim old_form_wid As Object = Me.Width
        Me.Width = Me.Height * aspect_ratio
        ' Width keeps the original aspect ratio, so a 400x300 form with vert_ratio 1.5 becomes
        ' 600x450 and horz_ratio becomes 1.5.
        horz_ratio = Me.Width / old_form_wid

        Dim new_size As Size
        new_size.Width = Me.Size.Width
        new_size.Height = Me.Size.Height
        ' Equal minimum and maximum sizes fix the scaled size so the user cannot resize the
        ' dialog.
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
        userDefName.Text = CracUserLibModule.userDefName
    End Sub

 
End Class
