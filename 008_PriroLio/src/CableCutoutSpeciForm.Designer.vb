Partial Class CableCutoutSpeciForm
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents cancelBttn As System.Windows.Forms.Button
    Friend WithEvents applyBttn As System.Windows.Forms.Button
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents AirPanel As System.Windows.Forms.Label
    Friend WithEvents TempPanel As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents cablelenunit As System.Windows.Forms.ComboBox
    Friend WithEvents cablewidunit As System.Windows.Forms.ComboBox
    Friend WithEvents indCableSpec As System.Windows.Forms.CheckBox

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.indCableSpec = New System.Windows.Forms.CheckBox
        Me.cancelBttn = New System.Windows.Forms.Button
        Me.applyBttn = New System.Windows.Forms.Button
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.cablewidunit = New System.Windows.Forms.ComboBox
        Me.cablelenunit = New System.Windows.Forms.ComboBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.AirPanel = New System.Windows.Forms.Label
        Me.TempPanel = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.GroupBox1.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.indCableSpec)
        Me.GroupBox1.Location = New System.Drawing.Point(8, 8)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(608, 408)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        '
        'indCableSpec
        '
        Me.indCableSpec.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.indCableSpec.Location = New System.Drawing.Point(16, 16)
        Me.indCableSpec.Name = "indCableSpec"
        Me.indCableSpec.Size = New System.Drawing.Size(168, 24)
        Me.indCableSpec.TabIndex = 60
        Me.indCableSpec.Text = "Individual Rack Specification"
        '
        'cancelBttn
        '
        Me.cancelBttn.Location = New System.Drawing.Point(320, 432)
        Me.cancelBttn.Name = "cancelBttn"
        Me.cancelBttn.Size = New System.Drawing.Size(144, 24)
        Me.cancelBttn.TabIndex = 21
        Me.cancelBttn.Text = "Cancel"
        '
        'applyBttn
        '
        Me.applyBttn.Location = New System.Drawing.Point(112, 432)
        Me.applyBttn.Name = "applyBttn"
        Me.applyBttn.Size = New System.Drawing.Size(144, 24)
        Me.applyBttn.TabIndex = 20
        Me.applyBttn.Text = "Apply"
        '
        'Panel1
        '
        Me.Panel1.AutoScroll = True
        Me.Panel1.Controls.Add(Me.GroupBox2)
        Me.Panel1.Location = New System.Drawing.Point(16, 56)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(592, 352)
        Me.Panel1.TabIndex = 22
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.cablewidunit)
        Me.GroupBox2.Controls.Add(Me.cablelenunit)
        Me.GroupBox2.Controls.Add(Me.Label2)
        Me.GroupBox2.Controls.Add(Me.Label1)
        Me.GroupBox2.Controls.Add(Me.AirPanel)
        Me.GroupBox2.Controls.Add(Me.TempPanel)
        Me.GroupBox2.Controls.Add(Me.Label3)
        Me.GroupBox2.Location = New System.Drawing.Point(8, 0)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(584, 48)
        Me.GroupBox2.TabIndex = 30
        Me.GroupBox2.TabStop = False
        '
        'cablewidunit
        '
        Me.cablewidunit.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cablewidunit.Items.AddRange(New Object() {"feet", "inch", "m", "cm", "mm"})
        Me.cablewidunit.Location = New System.Drawing.Point(424, 16)
        Me.cablewidunit.Name = "cablewidunit"
        Me.cablewidunit.Size = New System.Drawing.Size(48, 21)
        Me.cablewidunit.TabIndex = 36
        '
        'cablelenunit
        '
        Me.cablelenunit.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cablelenunit.Items.AddRange(New Object() {"feet", "inch", "m", "cm", "mm"})
        Me.cablelenunit.Location = New System.Drawing.Point(280, 16)
        Me.cablelenunit.Name = "cablelenunit"
        Me.cablelenunit.Size = New System.Drawing.Size(48, 21)
        Me.cablelenunit.TabIndex = 35
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(208, 16)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(72, 16)
        Me.Label2.TabIndex = 33
        Me.Label2.Text = "Length (X)"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(496, 16)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(72, 16)
        Me.Label1.TabIndex = 32
        Me.Label1.Text = "% Open"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'AirPanel
        '
        Me.AirPanel.Location = New System.Drawing.Point(16, 16)
        Me.AirPanel.Name = "AirPanel"
        Me.AirPanel.Size = New System.Drawing.Size(76, 16)
        Me.AirPanel.TabIndex = 30
        Me.AirPanel.Text = "Rack Number"
        Me.AirPanel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'TempPanel
        '
        Me.TempPanel.Location = New System.Drawing.Point(108, 16)
        Me.TempPanel.Name = "TempPanel"
        Me.TempPanel.Size = New System.Drawing.Size(76, 16)
        Me.TempPanel.TabIndex = 31
        Me.TempPanel.Text = "Cable Cutout"
        Me.TempPanel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(352, 16)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(72, 16)
        Me.Label3.TabIndex = 34
        Me.Label3.Text = "Width (Z)"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Form13
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(632, 470)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.cancelBttn)
        Me.Controls.Add(Me.applyBttn)
        Me.Controls.Add(Me.GroupBox1)
        Me.Name = "Form13"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.Text = "Cable Cutout Specifications"
        Me.GroupBox1.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
