''' <summary>
''' Guide for creating a block, opened by Guide Me on the block panel.
''' </summary>
Public Class GuideMeBlockForm
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Set first, because the label and button below are placed from this size.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        Me.Text = "Block Guide"
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.ClientSize = New System.Drawing.Size(360, 140)
        Dim msgLabel As New System.Windows.Forms.Label
        msgLabel.Text = "Pick the block type (cube, cylinder or polygon), its location, size and position, then Create."
        msgLabel.Location = New System.Drawing.Point(16, 16)
        ' Gives 16-pixel side margins: 360 - 32 = 328 wide and 140 - 64 = 76 tall, so the text
        ' ends at y 92, above the button.
        msgLabel.Size = New System.Drawing.Size(Me.ClientSize.Width - 32, Me.ClientSize.Height - 64)
        Me.Controls.Add(msgLabel)
        Dim okBttn As New System.Windows.Forms.Button
        okBttn.Text = "OK"
        okBttn.DialogResult = System.Windows.Forms.DialogResult.OK
        okBttn.Anchor = System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right
        ' This lands at x 272, y 104 (360 - 88, 140 - 36).
        okBttn.Location = New System.Drawing.Point(Me.ClientSize.Width - 88, Me.ClientSize.Height - 36)
        Me.Controls.Add(okBttn)
        ' Enter closes the dialog with OK too.
        Me.AcceptButton = okBttn
    End Sub

End Class
