Partial Class RSFUserInfoForm
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents userPasswd As System.Windows.Forms.TextBox
    Friend WithEvents userName As System.Windows.Forms.TextBox
    Friend WithEvents Label56 As System.Windows.Forms.Label
    Friend WithEvents Label57 As System.Windows.Forms.Label
    Friend WithEvents applyBttn As System.Windows.Forms.Button
    Friend WithEvents cancelBttn As System.Windows.Forms.Button
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub
    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(RSFUserInfoForm))
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.userPasswd = New System.Windows.Forms.TextBox
        Me.userName = New System.Windows.Forms.TextBox
        Me.Label56 = New System.Windows.Forms.Label
        Me.Label57 = New System.Windows.Forms.Label
        Me.applyBttn = New System.Windows.Forms.Button
        Me.cancelBttn = New System.Windows.Forms.Button
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.userPasswd)
        Me.GroupBox1.Controls.Add(Me.userName)
        Me.GroupBox1.Controls.Add(Me.Label56)
        Me.GroupBox1.Controls.Add(Me.Label57)
        Me.GroupBox1.Location = New System.Drawing.Point(8, 8)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(280, 88)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        '
        'userPasswd
        '
        Me.userPasswd.Location = New System.Drawing.Point(160, 56)
        Me.userPasswd.Name = "userPasswd"
        Me.userPasswd.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.userPasswd.Size = New System.Drawing.Size(104, 20)
        Me.userPasswd.TabIndex = 17
        Me.userPasswd.Text = ""
        '
        'userName
        '
        Me.userName.Location = New System.Drawing.Point(160, 24)
        Me.userName.Name = "userName"
        Me.userName.Size = New System.Drawing.Size(104, 20)
        Me.userName.TabIndex = 16
        Me.userName.Text = ""
        '
        'Label56
        '
        Me.Label56.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label56.Location = New System.Drawing.Point(16, 56)
        Me.Label56.Name = "Label56"
        Me.Label56.Size = New System.Drawing.Size(104, 20)
        Me.Label56.TabIndex = 15
        Me.Label56.Text = "RSF Password"
        '
        'Label57
        '
        Me.Label57.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label57.Location = New System.Drawing.Point(16, 24)
        Me.Label57.Name = "Label57"
        Me.Label57.Size = New System.Drawing.Size(104, 20)
        Me.Label57.TabIndex = 14
        Me.Label57.Text = "RSF UserName"
        '
        'applyBttn
        '
        Me.applyBttn.Location = New System.Drawing.Point(8, 112)
        Me.applyBttn.Name = "applyBttn"
        Me.applyBttn.Size = New System.Drawing.Size(120, 24)
        Me.applyBttn.TabIndex = 1
        Me.applyBttn.Text = "Apply"
        '
        'cancelBttn
        '
        Me.cancelBttn.Location = New System.Drawing.Point(168, 112)
        Me.cancelBttn.Name = "cancelBttn"
        Me.cancelBttn.Size = New System.Drawing.Size(120, 24)
        Me.cancelBttn.TabIndex = 2
        Me.cancelBttn.Text = "Cancel"
        '
        'Form8
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(296, 150)
        Me.Controls.Add(Me.cancelBttn)
        Me.Controls.Add(Me.applyBttn)
        Me.Controls.Add(Me.GroupBox1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "Form8"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.Text = "RSF User Information"
        Me.GroupBox1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
