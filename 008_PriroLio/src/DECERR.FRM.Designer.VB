Partial Class IntersectChkFailForm
    Inherits System.Windows.Forms.Form

    ' <summary>
    '  Required designer variable.
    '</summary>

    Private components As System.ComponentModel.IContainer

    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents obType As System.Windows.Forms.ColumnHeader
    Friend WithEvents objName As System.Windows.Forms.ColumnHeader
    Friend WithEvents objInType As System.Windows.Forms.ColumnHeader
    Friend WithEvents objIntName As System.Windows.Forms.ColumnHeader
    Friend WithEvents intersectList As System.Windows.Forms.ListView

    '<summary>
    'Clean up any resources being used.
    '</summary>
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

#Region " Windows Form Designer generated code "

    '<summary>
    ' Required method for Designer support - do not modify
    ' the contents of this method with the code editor.
    '</summary>
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(IntersectChkFailForm))
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.intersectList = New System.Windows.Forms.ListView()
        Me.objName = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.obType = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.objIntName = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.objInType = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Button1)
        Me.GroupBox1.Controls.Add(Me.intersectList)
        Me.GroupBox1.Location = New System.Drawing.Point(12, -1)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(541, 187)
        Me.GroupBox1.TabIndex = 2
        Me.GroupBox1.TabStop = False
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(159, 146)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(184, 32)
        Me.Button1.TabIndex = 3
        Me.Button1.Text = "Close"
        '
        'intersectList
        '
        Me.intersectList.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.objName, Me.obType, Me.objIntName, Me.objInType})
        Me.intersectList.Font = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.intersectList.FullRowSelect = True
        Me.intersectList.GridLines = True
        Me.intersectList.Location = New System.Drawing.Point(3, 8)
        Me.intersectList.Name = "intersectList"
        Me.intersectList.Size = New System.Drawing.Size(535, 132)
        Me.intersectList.TabIndex = 5
        Me.intersectList.UseCompatibleStateImageBehavior = False
        Me.intersectList.View = System.Windows.Forms.View.Details
        '
        'objName
        '
        Me.objName.Text = "Object Name"
        Me.objName.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.objName.Width = 100
        '
        'obType
        '
        Me.obType.Text = "Object Type"
        Me.obType.Width = 138
        '
        'objIntName
        '
        Me.objIntName.Text = "Object Name"
        Me.objIntName.Width = 120
        '
        'objInType
        '
        Me.objInType.Text = "Object Type"
        Me.objInType.Width = 184
        '
        'IntersectChkFailForm
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.AutoScroll = True
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(573, 198)
        Me.Controls.Add(Me.GroupBox1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "IntersectChkFailForm"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Intersection Check Failure"
        Me.GroupBox1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

#End Region

End Class
