Partial Class CopyPanelForm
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
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents xDist As System.Windows.Forms.TextBox
    Friend WithEvents yDist As System.Windows.Forms.TextBox
    Friend WithEvents zDist As System.Windows.Forms.TextBox
    Friend WithEvents xDistUnit As System.Windows.Forms.ComboBox
    Friend WithEvents yDistUnit As System.Windows.Forms.ComboBox
    Friend WithEvents zDistUnit As System.Windows.Forms.ComboBox
    Friend WithEvents aaplyBttn As System.Windows.Forms.Button
    Friend WithEvents cancelBttn As System.Windows.Forms.Button
    Friend WithEvents copyNum As System.Windows.Forms.NumericUpDown
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents cpBttn As System.Windows.Forms.RadioButton
    Friend WithEvents mvBttn As System.Windows.Forms.RadioButton
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(CopyPanelForm))
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.copyNum = New System.Windows.Forms.NumericUpDown()
        Me.xDist = New System.Windows.Forms.TextBox()
        Me.yDist = New System.Windows.Forms.TextBox()
        Me.zDist = New System.Windows.Forms.TextBox()
        Me.xDistUnit = New System.Windows.Forms.ComboBox()
        Me.yDistUnit = New System.Windows.Forms.ComboBox()
        Me.zDistUnit = New System.Windows.Forms.ComboBox()
        Me.aaplyBttn = New System.Windows.Forms.Button()
        Me.cancelBttn = New System.Windows.Forms.Button()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.cpBttn = New System.Windows.Forms.RadioButton()
        Me.mvBttn = New System.Windows.Forms.RadioButton()
        CType(Me.copyNum, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label1.Location = New System.Drawing.Point(16, 24)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(120, 18)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Number of Copies"
        '
        'Label2
        '
        Me.Label2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label2.Location = New System.Drawing.Point(16, 66)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(120, 18)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "Distance along X"
        '
        'Label3
        '
        Me.Label3.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label3.Location = New System.Drawing.Point(16, 150)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(120, 18)
        Me.Label3.TabIndex = 2
        Me.Label3.Text = "Distance along Y"
        '
        'Label4
        '
        Me.Label4.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label4.Location = New System.Drawing.Point(16, 108)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(120, 18)
        Me.Label4.TabIndex = 3
        Me.Label4.Text = "Distance along Z"
        '
        'copyNum
        '
        Me.copyNum.BackColor = System.Drawing.Color.White
        Me.copyNum.Location = New System.Drawing.Point(168, 24)
        Me.copyNum.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.copyNum.Name = "copyNum"
        Me.copyNum.Size = New System.Drawing.Size(56, 20)
        Me.copyNum.TabIndex = 4
        Me.copyNum.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'xDist
        '
        Me.xDist.Location = New System.Drawing.Point(168, 66)
        Me.xDist.Name = "xDist"
        Me.xDist.Size = New System.Drawing.Size(56, 20)
        Me.xDist.TabIndex = 5
        Me.xDist.Text = "0"
        '
        'yDist
        '
        Me.yDist.Location = New System.Drawing.Point(168, 150)
        Me.yDist.Name = "yDist"
        Me.yDist.Size = New System.Drawing.Size(56, 20)
        Me.yDist.TabIndex = 6
        Me.yDist.Text = "0"
        '
        'zDist
        '
        Me.zDist.Location = New System.Drawing.Point(168, 108)
        Me.zDist.Name = "zDist"
        Me.zDist.Size = New System.Drawing.Size(56, 20)
        Me.zDist.TabIndex = 7
        Me.zDist.Text = "0"
        '
        'xDistUnit
        '
        Me.xDistUnit.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.xDistUnit.Items.AddRange(New Object() {"feet", "inch", "m", "cm", "mm"})
        Me.xDistUnit.Location = New System.Drawing.Point(232, 66)
        Me.xDistUnit.Name = "xDistUnit"
        Me.xDistUnit.Size = New System.Drawing.Size(56, 21)
        Me.xDistUnit.TabIndex = 8
        '
        'yDistUnit
        '
        Me.yDistUnit.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.yDistUnit.Items.AddRange(New Object() {"feet", "inch", "m", "cm", "mm"})
        Me.yDistUnit.Location = New System.Drawing.Point(232, 150)
        Me.yDistUnit.Name = "yDistUnit"
        Me.yDistUnit.Size = New System.Drawing.Size(56, 21)
        Me.yDistUnit.TabIndex = 10
        '
        'zDistUnit
        '
        Me.zDistUnit.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.zDistUnit.Items.AddRange(New Object() {"feet", "inch", "m", "cm", "mm"})
        Me.zDistUnit.Location = New System.Drawing.Point(232, 108)
        Me.zDistUnit.Name = "zDistUnit"
        Me.zDistUnit.Size = New System.Drawing.Size(56, 21)
        Me.zDistUnit.TabIndex = 11
        '
        'aaplyBttn
        '
        Me.aaplyBttn.Location = New System.Drawing.Point(16, 184)
        Me.aaplyBttn.Name = "aaplyBttn"
        Me.aaplyBttn.Size = New System.Drawing.Size(120, 32)
        Me.aaplyBttn.TabIndex = 12
        Me.aaplyBttn.Text = "Apply"
        '
        'cancelBttn
        '
        Me.cancelBttn.Location = New System.Drawing.Point(168, 184)
        Me.cancelBttn.Name = "cancelBttn"
        Me.cancelBttn.Size = New System.Drawing.Size(120, 32)
        Me.cancelBttn.TabIndex = 13
        Me.cancelBttn.Text = "Cancel"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.cpBttn)
        Me.GroupBox1.Controls.Add(Me.mvBttn)
        Me.GroupBox1.Location = New System.Drawing.Point(16, 8)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(272, 48)
        Me.GroupBox1.TabIndex = 16
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Visible = False
        '
        'cpBttn
        '
        Me.cpBttn.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.cpBttn.Checked = True
        Me.cpBttn.Location = New System.Drawing.Point(152, 16)
        Me.cpBttn.Name = "cpBttn"
        Me.cpBttn.Size = New System.Drawing.Size(96, 24)
        Me.cpBttn.TabIndex = 17
        Me.cpBttn.TabStop = True
        Me.cpBttn.Text = "Copy"
        Me.cpBttn.Visible = False
        '
        'mvBttn
        '
        Me.mvBttn.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.mvBttn.Location = New System.Drawing.Point(24, 16)
        Me.mvBttn.Name = "mvBttn"
        Me.mvBttn.Size = New System.Drawing.Size(96, 24)
        Me.mvBttn.TabIndex = 16
        Me.mvBttn.Text = "Move"
        Me.mvBttn.Visible = False
        '
        'CopyPanelForm
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(312, 230)
        Me.Controls.Add(Me.cancelBttn)
        Me.Controls.Add(Me.aaplyBttn)
        Me.Controls.Add(Me.zDistUnit)
        Me.Controls.Add(Me.yDistUnit)
        Me.Controls.Add(Me.xDistUnit)
        Me.Controls.Add(Me.zDist)
        Me.Controls.Add(Me.yDist)
        Me.Controls.Add(Me.xDist)
        Me.Controls.Add(Me.copyNum)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.GroupBox1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "Form5"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.Text = "Copy Panel - CoolSim"
        CType(Me.copyNum, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

#End Region

End Class
