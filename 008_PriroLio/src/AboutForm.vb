''' <summary>
''' The About box of the Help menu; it names the product, version and company the program's assembly carries.
''' </summary>
Public Class AboutForm
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Application.ProductName, ProductVersion and CompanyName come from the running assembly's
    ''' attributes, so the title and text change only with that metadata.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        Me.Text = "About " & Application.ProductName
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.ClientSize = New System.Drawing.Size(360, 160)
        Dim msgLabel As New System.Windows.Forms.Label
        msgLabel.Text = Application.ProductName & vbNewLine & "Version " & Application.ProductVersion & vbNewLine & vbNewLine & Application.CompanyName
        msgLabel.Location = New System.Drawing.Point(16, 16)
        ' The label takes the client area less 16-pixel side margins and a 64-pixel strip for the
        ' button: 360 - 32 = 328 wide, 160 - 64 = 96 tall.
        msgLabel.Size = New System.Drawing.Size(Me.ClientSize.Width - 32, Me.ClientSize.Height - 64)
        Me.Controls.Add(msgLabel)
        Dim okBttn As New System.Windows.Forms.Button
        okBttn.Text = "OK"
        okBttn.DialogResult = System.Windows.Forms.DialogResult.OK
        okBttn.Anchor = System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right
        ' At (272, 124) the button sits 88 pixels from the right and 36 from the bottom; the
        ' anchor keeps those offsets on resize.
        okBttn.Location = New System.Drawing.Point(Me.ClientSize.Width - 88, Me.ClientSize.Height - 36)
        Me.Controls.Add(okBttn)
        Me.AcceptButton = okBttn
    End Sub

End Class
