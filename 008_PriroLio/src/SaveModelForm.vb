''' <summary>
''' Asked when MainWindow closes: Yes saves the model first, No closes without saving and
''' Cancel keeps the window open.
''' </summary>
Public Class SaveModelForm
    Inherits System.Windows.Forms.Form

    Public Sub New()
        MyBase.New()
        Me.Text = Application.ProductName
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.ClientSize = New System.Drawing.Size(320, 100)
        Dim msgLabel As New System.Windows.Forms.Label
        msgLabel.Text = "Do you want to save the model before closing?"
        msgLabel.Location = New System.Drawing.Point(16, 16)
        msgLabel.Size = New System.Drawing.Size(288, 32)
        Me.Controls.Add(msgLabel)
        ' answers and names are parallel arrays, so index i pairs each button's caption with the
        ' DialogResult it returns.
        Dim answers() As System.Windows.Forms.DialogResult = {System.Windows.Forms.DialogResult.Yes, System.Windows.Forms.DialogResult.No, System.Windows.Forms.DialogResult.Cancel}
        Dim names() As String = {"Yes", "No", "Cancel"}
        Dim i As Integer
        For i = 0 To 2
            Dim bttn As New System.Windows.Forms.Button
            bttn.Text = names(i)
            ' On a modal form, clicking a button with a DialogResult closes the form and hands
            ' that result to the caller.
            bttn.DialogResult = answers(i)
            ' The buttons are spaced 84 pixels apart at x = 64, 148 and 232, all on the row at y =
            ' 64.
            bttn.Location = New System.Drawing.Point(64 + i * 84, 64)
            Me.Controls.Add(bttn)
        Next
        ' The last control added is the Cancel button, so pressing Esc returns Cancel; any control
        ' added after the loop would shift this index.
        Me.CancelButton = Me.Controls(Me.Controls.Count - 1)
    End Sub

End Class
