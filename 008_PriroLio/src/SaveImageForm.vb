''' <summary>
''' Shown while MainWindow copies the design surface into an image file.
''' </summary>
Public Class SaveImageForm
    Inherits System.Windows.Forms.Form


    Public Sub New()
        MyBase.New()
        Me.Text = Application.ProductName
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.ClientSize = New System.Drawing.Size(300, 80)
        ' With no control box the wait form has no close button, so it stays up until the code
        ' that showed it closes it.
        Me.ControlBox = False
        Me.ShowInTaskbar = False
        ' This later assignment overrides CenterParent above, so the form opens at its Location
        ' rather than centred on its owner.
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Dim msgLabel As New System.Windows.Forms.Label
        msgLabel.Text = "Saving the image, please wait..."
        msgLabel.Location = New System.Drawing.Point(16, 16)
        ' The size comes from the client area: 300 - 32 gives a 268-pixel width with 16-pixel side
        ' margins, and 80 - 64 gives a 16-pixel height.
        msgLabel.Size = New System.Drawing.Size(Me.ClientSize.Width - 32, Me.ClientSize.Height - 64)
        Me.Controls.Add(msgLabel)
    End Sub

End Class
