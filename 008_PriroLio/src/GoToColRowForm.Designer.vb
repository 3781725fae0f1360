Partial Class GoToColRowForm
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

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Friend WithEvents appBttn As System.Windows.Forms.Button
    Friend WithEvents canBttn As System.Windows.Forms.Button
    Friend WithEvents rowNum As System.Windows.Forms.ComboBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents column As System.Windows.Forms.Label
    Friend WithEvents colNum As System.Windows.Forms.ComboBox
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(GoToColRowForm))
        Me.appBttn = New System.Windows.Forms.Button
        Me.canBttn = New System.Windows.Forms.Button
        Me.rowNum = New System.Windows.Forms.ComboBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.column = New System.Windows.Forms.Label
        Me.colNum = New System.Windows.Forms.ComboBox
        Me.SuspendLayout()
        '
        'appBttn
        '
        Me.appBttn.Location = New System.Drawing.Point(16, 96)
        Me.appBttn.Name = "appBttn"
        Me.appBttn.Size = New System.Drawing.Size(88, 21)
        Me.appBttn.TabIndex = 0
        Me.appBttn.Text = "Go"
        '
        'canBttn
        '
        Me.canBttn.Location = New System.Drawing.Point(128, 96)
        Me.canBttn.Name = "canBttn"
        Me.canBttn.Size = New System.Drawing.Size(88, 21)
        Me.canBttn.TabIndex = 1
        Me.canBttn.Text = "Cancel"
        '
        'rowNum
        '
        Me.rowNum.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.rowNum.Items.AddRange(New Object() {"Liebert", "User Defined"})
        Me.rowNum.Location = New System.Drawing.Point(128, 40)
        Me.rowNum.Name = "rowNum"
        Me.rowNum.Size = New System.Drawing.Size(88, 21)
        Me.rowNum.TabIndex = 58
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(128, 16)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(88, 24)
        Me.Label1.TabIndex = 59
        Me.Label1.Text = "Row"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'column
        '
        Me.column.Location = New System.Drawing.Point(16, 16)
        Me.column.Name = "column"
        Me.column.Size = New System.Drawing.Size(88, 24)
        Me.column.TabIndex = 61
        Me.column.Text = "Column"
        Me.column.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'colNum
        '
        Me.colNum.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.colNum.Items.AddRange(New Object() {"Liebert", "User Defined"})
        Me.colNum.Location = New System.Drawing.Point(16, 40)
        Me.colNum.Name = "colNum"
        Me.colNum.Size = New System.Drawing.Size(88, 21)
        Me.colNum.TabIndex = 60
        '
        'Form31
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(232, 134)
        Me.Controls.Add(Me.column)
        Me.Controls.Add(Me.colNum)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.rowNum)
        Me.Controls.Add(Me.canBttn)
        Me.Controls.Add(Me.appBttn)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximumSize = New System.Drawing.Size(240, 168)
        Me.MinimumSize = New System.Drawing.Size(240, 168)
        Me.Name = "Form31"
        Me.Text = "CoolSim "
        Me.ResumeLayout(False)

    End Sub

End Class
