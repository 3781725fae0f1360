<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DensitySpeciForm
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents applyBttn As System.Windows.Forms.Button
    Friend WithEvents cancelBttn As System.Windows.Forms.Button
    Friend WithEvents densityBttn As System.Windows.Forms.RadioButton
    Friend WithEvents altitudeBttn As System.Windows.Forms.RadioButton
    Friend WithEvents densityInput As System.Windows.Forms.TextBox
    Friend WithEvents heightInput As System.Windows.Forms.TextBox
    Friend WithEvents densityUnit As System.Windows.Forms.ComboBox
    Friend WithEvents heightUnit As System.Windows.Forms.ComboBox
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(DensitySpeciForm))
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.heightUnit = New System.Windows.Forms.ComboBox
        Me.densityUnit = New System.Windows.Forms.ComboBox
        Me.heightInput = New System.Windows.Forms.TextBox
        Me.densityInput = New System.Windows.Forms.TextBox
        Me.altitudeBttn = New System.Windows.Forms.RadioButton
        Me.densityBttn = New System.Windows.Forms.RadioButton
        Me.applyBttn = New System.Windows.Forms.Button
        Me.cancelBttn = New System.Windows.Forms.Button
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.heightUnit)
        Me.GroupBox1.Controls.Add(Me.densityUnit)
        Me.GroupBox1.Controls.Add(Me.heightInput)
        Me.GroupBox1.Controls.Add(Me.densityInput)
        Me.GroupBox1.Controls.Add(Me.altitudeBttn)
        Me.GroupBox1.Controls.Add(Me.densityBttn)
        Me.GroupBox1.Location = New System.Drawing.Point(8, 8)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(320, 112)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        '
        'heightUnit
        '
        Me.heightUnit.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.heightUnit.Items.AddRange(New Object() {"m", "km", "feet", "miles"})
        Me.heightUnit.Location = New System.Drawing.Point(248, 24)
        Me.heightUnit.Name = "heightUnit"
        Me.heightUnit.Size = New System.Drawing.Size(64, 21)
        Me.heightUnit.TabIndex = 5
        '
        'densityUnit
        '
        Me.densityUnit.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.densityUnit.Items.AddRange(New Object() {"lbm/ft3", "kg/m3"})
        Me.densityUnit.Location = New System.Drawing.Point(248, 64)
        Me.densityUnit.Name = "densityUnit"
        Me.densityUnit.Size = New System.Drawing.Size(64, 21)
        Me.densityUnit.TabIndex = 4
        '
        'heightInput
        '
        Me.heightInput.Location = New System.Drawing.Point(168, 24)
        Me.heightInput.Name = "heightInput"
        Me.heightInput.Size = New System.Drawing.Size(72, 20)
        Me.heightInput.TabIndex = 3
        Me.heightInput.Text = "0"
        '
        'densityInput
        '
        Me.densityInput.Location = New System.Drawing.Point(168, 64)
        Me.densityInput.Name = "densityInput"
        Me.densityInput.Size = New System.Drawing.Size(72, 20)
        Me.densityInput.TabIndex = 2
        Me.densityInput.Text = "0.07647"
        '
        'altitudeBttn
        '
        Me.altitudeBttn.Checked = True
        Me.altitudeBttn.Location = New System.Drawing.Point(8, 24)
        Me.altitudeBttn.Name = "altitudeBttn"
        Me.altitudeBttn.Size = New System.Drawing.Size(160, 24)
        Me.altitudeBttn.TabIndex = 1
        Me.altitudeBttn.TabStop = True
        Me.altitudeBttn.Text = "Altitude (from Sea Level)"
        Me.altitudeBttn.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'densityBttn
        '
        Me.densityBttn.Location = New System.Drawing.Point(8, 64)
        Me.densityBttn.Name = "densityBttn"
        Me.densityBttn.Size = New System.Drawing.Size(80, 24)
        Me.densityBttn.TabIndex = 0
        Me.densityBttn.Text = "Density"
        Me.densityBttn.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'applyBttn
        '
        Me.applyBttn.Location = New System.Drawing.Point(8, 128)
        Me.applyBttn.Name = "applyBttn"
        Me.applyBttn.Size = New System.Drawing.Size(144, 32)
        Me.applyBttn.TabIndex = 1
        Me.applyBttn.Text = "Apply"
        '
        'cancelBttn
        '
        Me.cancelBttn.Location = New System.Drawing.Point(184, 128)
        Me.cancelBttn.Name = "cancelBttn"
        Me.cancelBttn.Size = New System.Drawing.Size(144, 32)
        Me.cancelBttn.TabIndex = 2
        Me.cancelBttn.Text = "Cancel"
        '
        'Form15
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(336, 174)
        Me.Controls.Add(Me.cancelBttn)
        Me.Controls.Add(Me.applyBttn)
        Me.Controls.Add(Me.GroupBox1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "Form15"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.Text = "Density Specifications"
        Me.GroupBox1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
