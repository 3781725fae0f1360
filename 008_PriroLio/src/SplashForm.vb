''' <summary>
''' The splash screen MainWindow shows while it loads.
''' </summary>
Public Class SplashForm
    Inherits System.Windows.Forms.Form


    Public Sub New()
        MyBase.New()
        Me.Text = Application.ProductName
        ' FormBorderStyle and StartPosition are each set twice. The later values, None and
        ' CenterScreen, are the ones that take effect.
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.ClientSize = New System.Drawing.Size(360, 140)
        Me.ControlBox = False
        Me.ShowInTaskbar = False
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Dim msgLabel As New System.Windows.Forms.Label
        msgLabel.Text = Application.ProductName & " " & Application.ProductVersion & vbNewLine & vbNewLine & "Loading..."
        msgLabel.Location = New System.Drawing.Point(16, 16)
        ' The label is inset 16 pixels on each side and 48 pixels at the bottom: in the 360x140
        ' client area it gets 328x76.
        msgLabel.Size = New System.Drawing.Size(Me.ClientSize.Width - 32, Me.ClientSize.Height - 64)
        Me.Controls.Add(msgLabel)
    End Sub

End Class
