Partial Class SimNameForm
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents applyBttn As System.Windows.Forms.Button
    Friend WithEvents simName As System.Windows.Forms.TextBox
    Friend WithEvents cancelBttn As System.Windows.Forms.Button
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(SimNameForm))
        Me.Label1 = New System.Windows.Forms.Label()
        Me.simName = New System.Windows.Forms.TextBox()
        Me.applyBttn = New System.Windows.Forms.Button()
        Me.cancelBttn = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label1.Location = New System.Drawing.Point(16, 32)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(120, 24)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Simulation Name"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'simName
        '
        Me.simName.Location = New System.Drawing.Point(160, 32)
        Me.simName.Name = "simName"
        Me.simName.Size = New System.Drawing.Size(112, 20)
        Me.simName.TabIndex = 1
        Me.simName.Text = "Simulation-2"
        '
        'applyBttn
        '
        Me.applyBttn.Location = New System.Drawing.Point(16, 80)
        Me.applyBttn.Name = "applyBttn"
        Me.applyBttn.Size = New System.Drawing.Size(120, 24)
        Me.applyBttn.TabIndex = 2
        Me.applyBttn.Text = "Apply"
        '
        'cancelBttn
        '
        Me.cancelBttn.Location = New System.Drawing.Point(160, 80)
        Me.cancelBttn.Name = "cancelBttn"
        Me.cancelBttn.Size = New System.Drawing.Size(112, 24)
        Me.cancelBttn.TabIndex = 3
        Me.cancelBttn.Text = "Cancel"
        '
        'Form6
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(292, 118)
        Me.Controls.Add(Me.cancelBttn)
        Me.Controls.Add(Me.applyBttn)
        Me.Controls.Add(Me.simName)
        Me.Controls.Add(Me.Label1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "Form6"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.Text = "Simulation Name"
        Me.ResumeLayout(False)

    End Sub

#End Region

End Class
