Partial Class AddVertexForm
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
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents blockXUnit As System.Windows.Forms.ComboBox
    Friend WithEvents blockX As System.Windows.Forms.TextBox
    Friend WithEvents blockYunit As System.Windows.Forms.ComboBox
    Friend WithEvents blockY As System.Windows.Forms.TextBox
    Friend WithEvents blockZunit As System.Windows.Forms.ComboBox
    Friend WithEvents blockZ As System.Windows.Forms.TextBox
    Friend WithEvents cancelBttn As System.Windows.Forms.Button
    Friend WithEvents aaplyBttn As System.Windows.Forms.Button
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
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(AddVertexForm))
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.cancelBttn = New System.Windows.Forms.Button
        Me.aaplyBttn = New System.Windows.Forms.Button
        Me.blockZunit = New System.Windows.Forms.ComboBox
        Me.blockZ = New System.Windows.Forms.TextBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.blockYunit = New System.Windows.Forms.ComboBox
        Me.blockY = New System.Windows.Forms.TextBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.blockXUnit = New System.Windows.Forms.ComboBox
        Me.blockX = New System.Windows.Forms.TextBox
        Me.Label10 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.cancelBttn)
        Me.GroupBox1.Controls.Add(Me.aaplyBttn)
        Me.GroupBox1.Controls.Add(Me.blockZunit)
        Me.GroupBox1.Controls.Add(Me.blockZ)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.blockYunit)
        Me.GroupBox1.Controls.Add(Me.blockY)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.blockXUnit)
        Me.GroupBox1.Controls.Add(Me.blockX)
        Me.GroupBox1.Controls.Add(Me.Label10)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Location = New System.Drawing.Point(8, 16)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(344, 208)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        '
        'cancelBttn
        '
        Me.cancelBttn.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cancelBttn.Location = New System.Drawing.Point(184, 160)
        Me.cancelBttn.Name = "cancelBttn"
        Me.cancelBttn.Size = New System.Drawing.Size(144, 32)
        Me.cancelBttn.TabIndex = 42
        Me.cancelBttn.Text = "Cancel"
        '
        'aaplyBttn
        '
        Me.aaplyBttn.Location = New System.Drawing.Point(16, 160)
        Me.aaplyBttn.Name = "aaplyBttn"
        Me.aaplyBttn.Size = New System.Drawing.Size(144, 32)
        Me.aaplyBttn.TabIndex = 41
        Me.aaplyBttn.Text = "Apply"
        '
        'blockZunit
        '
        Me.blockZunit.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.blockZunit.Items.AddRange(New Object() {"feet", "inch", "m", "cm", "mm"})
        Me.blockZunit.Location = New System.Drawing.Point(272, 112)
        Me.blockZunit.Name = "blockZunit"
        Me.blockZunit.Size = New System.Drawing.Size(56, 21)
        Me.blockZunit.TabIndex = 40
        '
        'blockZ
        '
        Me.blockZ.Location = New System.Drawing.Point(184, 112)
        Me.blockZ.Name = "blockZ"
        Me.blockZ.Size = New System.Drawing.Size(56, 20)
        Me.blockZ.TabIndex = 39
        Me.blockZ.Text = "0"
        '
        'Label3
        '
        Me.Label3.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(16, 112)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(144, 24)
        Me.Label3.TabIndex = 38
        Me.Label3.Text = "Z - Position"
        '
        'blockYunit
        '
        Me.blockYunit.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.blockYunit.Items.AddRange(New Object() {"Feet", "Inch", "cm", "mm"})
        Me.blockYunit.Location = New System.Drawing.Point(272, 112)
        Me.blockYunit.Name = "blockYunit"
        Me.blockYunit.Size = New System.Drawing.Size(56, 21)
        Me.blockYunit.TabIndex = 37
        Me.blockYunit.Visible = False
        '
        'blockY
        '
        Me.blockY.Location = New System.Drawing.Point(184, 112)
        Me.blockY.Name = "blockY"
        Me.blockY.Size = New System.Drawing.Size(56, 20)
        Me.blockY.TabIndex = 36
        Me.blockY.Text = "0"
        Me.blockY.Visible = False
        '
        'Label2
        '
        Me.Label2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(16, 116)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(144, 12)
        Me.Label2.TabIndex = 35
        Me.Label2.Text = "Y - Position"
        Me.Label2.Visible = False
        '
        'blockXUnit
        '
        Me.blockXUnit.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.blockXUnit.Items.AddRange(New Object() {"feet", "inch", "m", "cm", "mm"})
        Me.blockXUnit.Location = New System.Drawing.Point(272, 72)
        Me.blockXUnit.Name = "blockXUnit"
        Me.blockXUnit.Size = New System.Drawing.Size(56, 21)
        Me.blockXUnit.TabIndex = 34
        '
        'blockX
        '
        Me.blockX.Location = New System.Drawing.Point(184, 72)
        Me.blockX.Name = "blockX"
        Me.blockX.Size = New System.Drawing.Size(56, 20)
        Me.blockX.TabIndex = 33
        Me.blockX.Text = "0"
        '
        'Label10
        '
        Me.Label10.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label10.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label10.Location = New System.Drawing.Point(16, 72)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(144, 24)
        Me.Label10.TabIndex = 32
        Me.Label10.Text = "X - Position"
        '
        'Label1
        '
        Me.Label1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(76, 16)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(208, 32)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Vertex  Details"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Form7
        '
        Me.AcceptButton = Me.aaplyBttn
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me.cancelBttn
        Me.ClientSize = New System.Drawing.Size(360, 230)
        Me.Controls.Add(Me.GroupBox1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "Form7"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.Text = "Addtion of Vertex"
        Me.TopMost = True
        Me.GroupBox1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
