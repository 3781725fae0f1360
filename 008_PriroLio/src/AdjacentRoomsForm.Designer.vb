<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class AdjacentRoomsForm
    Inherits System.Windows.Forms.Form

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

    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox

    Friend WithEvents cancelBttn As System.Windows.Forms.Button
    Friend WithEvents aaplyBttn As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents addRoomTemp As System.Windows.Forms.TextBox
    Friend WithEvents wallRes As System.Windows.Forms.TextBox
    Friend WithEvents addRoomUnit As System.Windows.Forms.ComboBox
    Friend WithEvents wallResUnit As System.Windows.Forms.ComboBox
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(AdjacentRoomsForm))
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.wallResUnit = New System.Windows.Forms.ComboBox
        Me.addRoomUnit = New System.Windows.Forms.ComboBox
        Me.wallRes = New System.Windows.Forms.TextBox
        Me.addRoomTemp = New System.Windows.Forms.TextBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.cancelBttn = New System.Windows.Forms.Button
        Me.aaplyBttn = New System.Windows.Forms.Button
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.wallResUnit)
        Me.GroupBox1.Controls.Add(Me.addRoomUnit)
        Me.GroupBox1.Controls.Add(Me.wallRes)
        Me.GroupBox1.Controls.Add(Me.addRoomTemp)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Location = New System.Drawing.Point(8, 16)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(368, 104)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        '
        'wallResUnit
        '
        Me.wallResUnit.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.wallResUnit.Items.AddRange(New Object() {"ft2-h-F/Btu", "m2-k/W"})
        Me.wallResUnit.Location = New System.Drawing.Point(272, 64)
        Me.wallResUnit.Name = "wallResUnit"
        Me.wallResUnit.Size = New System.Drawing.Size(80, 21)
        Me.wallResUnit.TabIndex = 7
        '
        'addRoomUnit
        '
        Me.addRoomUnit.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.addRoomUnit.Items.AddRange(New Object() {"F", "K", "C", "R"})
        Me.addRoomUnit.Location = New System.Drawing.Point(272, 24)
        Me.addRoomUnit.Name = "addRoomUnit"
        Me.addRoomUnit.Size = New System.Drawing.Size(80, 21)
        Me.addRoomUnit.TabIndex = 6
        '
        'wallRes
        '
        Me.wallRes.Location = New System.Drawing.Point(192, 64)
        Me.wallRes.Name = "wallRes"
        Me.wallRes.Size = New System.Drawing.Size(64, 20)
        Me.wallRes.TabIndex = 3
        Me.wallRes.Text = "2.0"
        '
        'addRoomTemp
        '
        Me.addRoomTemp.Location = New System.Drawing.Point(192, 24)
        Me.addRoomTemp.Name = "addRoomTemp"
        Me.addRoomTemp.Size = New System.Drawing.Size(64, 20)
        Me.addRoomTemp.TabIndex = 2
        Me.addRoomTemp.Text = "72"
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(24, 56)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(160, 32)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "Wall Thermal Resistance"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(24, 16)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(160, 32)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Adjacent Room Temperature"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cancelBttn
        '
        Me.cancelBttn.Location = New System.Drawing.Point(216, 136)
        Me.cancelBttn.Name = "cancelBttn"
        Me.cancelBttn.Size = New System.Drawing.Size(160, 32)
        Me.cancelBttn.TabIndex = 21
        Me.cancelBttn.Text = "Cancel"
        '
        'aaplyBttn
        '
        Me.aaplyBttn.Location = New System.Drawing.Point(8, 136)
        Me.aaplyBttn.Name = "aaplyBttn"
        Me.aaplyBttn.Size = New System.Drawing.Size(168, 32)
        Me.aaplyBttn.TabIndex = 20
        Me.aaplyBttn.Text = "Apply"
        '
        'Form18
        '
        Me.AllowDrop = True
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(384, 182)
        Me.Controls.Add(Me.cancelBttn)
        Me.Controls.Add(Me.aaplyBttn)
        Me.Controls.Add(Me.GroupBox1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "Form18"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.Text = "Adjacent Rooms"
        Me.GroupBox1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
