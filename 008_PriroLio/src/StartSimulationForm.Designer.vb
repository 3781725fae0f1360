<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class StartSimulationForm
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
    Friend WithEvents SimBackgroundWorker As System.ComponentModel.BackgroundWorker
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label56 As System.Windows.Forms.Label
    Friend WithEvents Label57 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents cancelBttn As System.Windows.Forms.Button
    Friend WithEvents aaplyBttn As System.Windows.Forms.Button
    Friend WithEvents viewStatBttn As System.Windows.Forms.Button
    Friend WithEvents SimLoc As System.Windows.Forms.TextBox
    Friend WithEvents SimName As System.Windows.Forms.TextBox
    Friend WithEvents userPasswd As System.Windows.Forms.TextBox
    Friend WithEvents userName As System.Windows.Forms.TextBox

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(StartSimulationForm))
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.SimLoc = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.SimName = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.userPasswd = New System.Windows.Forms.TextBox()
        Me.userName = New System.Windows.Forms.TextBox()
        Me.Label56 = New System.Windows.Forms.Label()
        Me.Label57 = New System.Windows.Forms.Label()
        Me.cancelBttn = New System.Windows.Forms.Button()
        Me.aaplyBttn = New System.Windows.Forms.Button()
        Me.viewStatBttn = New System.Windows.Forms.Button()
        Me.SimBackgroundWorker = New System.ComponentModel.BackgroundWorker()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.SimLoc)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.SimName)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.userPasswd)
        Me.GroupBox1.Controls.Add(Me.userName)
        Me.GroupBox1.Controls.Add(Me.Label56)
        Me.GroupBox1.Controls.Add(Me.Label57)
        Me.GroupBox1.Location = New System.Drawing.Point(8, 8)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(280, 152)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        '
        'SimLoc
        '
        Me.SimLoc.BackColor = System.Drawing.SystemColors.Control
        Me.SimLoc.Location = New System.Drawing.Point(160, 88)
        Me.SimLoc.Name = "SimLoc"
        Me.SimLoc.ReadOnly = True
        Me.SimLoc.Size = New System.Drawing.Size(104, 20)
        Me.SimLoc.TabIndex = 19
        Me.SimLoc.Text = "job-1"
        '
        'Label2
        '
        Me.Label2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label2.Location = New System.Drawing.Point(16, 88)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(104, 20)
        Me.Label2.TabIndex = 18
        Me.Label2.Text = "Location"
        '
        'SimName
        '
        Me.SimName.Location = New System.Drawing.Point(160, 120)
        Me.SimName.Name = "SimName"
        Me.SimName.Size = New System.Drawing.Size(104, 20)
        Me.SimName.TabIndex = 15
        Me.SimName.Text = "simulation-1"
        '
        'Label1
        '
        Me.Label1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label1.Location = New System.Drawing.Point(16, 120)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(104, 20)
        Me.Label1.TabIndex = 14
        Me.Label1.Text = "Simulation Name"
        '
        'userPasswd
        '
        Me.userPasswd.Location = New System.Drawing.Point(160, 56)
        Me.userPasswd.Name = "userPasswd"
        Me.userPasswd.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.userPasswd.Size = New System.Drawing.Size(104, 20)
        Me.userPasswd.TabIndex = 13
        '
        'userName
        '
        Me.userName.Location = New System.Drawing.Point(160, 24)
        Me.userName.Name = "userName"
        Me.userName.Size = New System.Drawing.Size(104, 20)
        Me.userName.TabIndex = 12
        '
        'Label56
        '
        Me.Label56.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label56.Location = New System.Drawing.Point(16, 56)
        Me.Label56.Name = "Label56"
        Me.Label56.Size = New System.Drawing.Size(104, 20)
        Me.Label56.TabIndex = 11
        Me.Label56.Text = "RSF Password"
        '
        'Label57
        '
        Me.Label57.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label57.Location = New System.Drawing.Point(16, 24)
        Me.Label57.Name = "Label57"
        Me.Label57.Size = New System.Drawing.Size(104, 20)
        Me.Label57.TabIndex = 10
        Me.Label57.Text = "RSF UserName"
        '
        'cancelBttn
        '
        Me.cancelBttn.Location = New System.Drawing.Point(96, 216)
        Me.cancelBttn.Name = "cancelBttn"
        Me.cancelBttn.Size = New System.Drawing.Size(120, 24)
        Me.cancelBttn.TabIndex = 19
        Me.cancelBttn.Text = "Cancel"
        '
        'aaplyBttn
        '
        Me.aaplyBttn.Location = New System.Drawing.Point(8, 176)
        Me.aaplyBttn.Name = "aaplyBttn"
        Me.aaplyBttn.Size = New System.Drawing.Size(120, 24)
        Me.aaplyBttn.TabIndex = 18
        Me.aaplyBttn.Text = "Start CFD Simulation"
        '
        'viewStatBttn
        '
        Me.viewStatBttn.Location = New System.Drawing.Point(168, 176)
        Me.viewStatBttn.Name = "viewStatBttn"
        Me.viewStatBttn.Size = New System.Drawing.Size(120, 24)
        Me.viewStatBttn.TabIndex = 20
        Me.viewStatBttn.Text = "View Status"
        '
        'StartSimulationForm
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(292, 254)
        Me.Controls.Add(Me.viewStatBttn)
        Me.Controls.Add(Me.cancelBttn)
        Me.Controls.Add(Me.aaplyBttn)
        Me.Controls.Add(Me.GroupBox1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "Form11"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.Text = "Start the Simulation"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
End Class
