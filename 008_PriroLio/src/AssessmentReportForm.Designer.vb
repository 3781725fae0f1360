<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class AssessmentReportForm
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
    Friend WithEvents intersectList As System.Windows.Forms.ListView
    Friend WithEvents objName As System.Windows.Forms.ColumnHeader
    Friend WithEvents obType As System.Windows.Forms.ColumnHeader
    Friend WithEvents closeBttn As System.Windows.Forms.Button
    Friend WithEvents SaveBttn As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents grbParaSim As System.Windows.Forms.GroupBox
    Friend WithEvents cmbParaSim As System.Windows.Forms.ComboBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.grbParaSim = New System.Windows.Forms.GroupBox
        Me.cmbParaSim = New System.Windows.Forms.ComboBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.SaveBttn = New System.Windows.Forms.Button
        Me.closeBttn = New System.Windows.Forms.Button
        Me.intersectList = New System.Windows.Forms.ListView
        Me.objName = New System.Windows.Forms.ColumnHeader
        Me.obType = New System.Windows.Forms.ColumnHeader
        Me.Label1 = New System.Windows.Forms.Label
        Me.GroupBox1.SuspendLayout()
        Me.grbParaSim.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox1.Controls.Add(Me.grbParaSim)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.SaveBttn)
        Me.GroupBox1.Controls.Add(Me.closeBttn)
        Me.GroupBox1.Controls.Add(Me.intersectList)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Location = New System.Drawing.Point(8, 0)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(1000, 720)
        Me.GroupBox1.TabIndex = 3
        Me.GroupBox1.TabStop = False
        '
        'grbParaSim
        '
        Me.grbParaSim.Controls.Add(Me.cmbParaSim)
        Me.grbParaSim.Controls.Add(Me.Label4)
        Me.grbParaSim.Location = New System.Drawing.Point(8, 59)
        Me.grbParaSim.Name = "grbParaSim"
        Me.grbParaSim.Size = New System.Drawing.Size(984, 49)
        Me.grbParaSim.TabIndex = 10
        Me.grbParaSim.TabStop = False
        '
        'cmbParaSim
        '
        Me.cmbParaSim.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbParaSim.FormattingEnabled = True
        Me.cmbParaSim.Location = New System.Drawing.Point(150, 16)
        Me.cmbParaSim.Name = "cmbParaSim"
        Me.cmbParaSim.Size = New System.Drawing.Size(199, 21)
        Me.cmbParaSim.TabIndex = 1
        '
        'Label4
        '
        Me.Label4.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label4.Location = New System.Drawing.Point(72, 16)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(72, 23)
        Me.Label4.TabIndex = 0
        Me.Label4.Text = "Select Trial"
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(936, 16)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(48, 40)
        Me.Label3.TabIndex = 9
        '
        'Label2
        '
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.ForeColor = System.Drawing.SystemColors.ActiveCaption
        Me.Label2.Location = New System.Drawing.Point(16, 40)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(480, 16)
        Me.Label2.TabIndex = 8
        Me.Label2.Text = "Copyright (c) 2009, Northwind Simulation Ltd."
        '
        'SaveBttn
        '
        Me.SaveBttn.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.SaveBttn.Location = New System.Drawing.Point(56, 680)
        Me.SaveBttn.Name = "SaveBttn"
        Me.SaveBttn.Size = New System.Drawing.Size(288, 32)
        Me.SaveBttn.TabIndex = 6
        Me.SaveBttn.Text = "Save to a file"
        '
        'closeBttn
        '
        Me.closeBttn.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.closeBttn.Location = New System.Drawing.Point(640, 680)
        Me.closeBttn.Name = "closeBttn"
        Me.closeBttn.Size = New System.Drawing.Size(296, 32)
        Me.closeBttn.TabIndex = 3
        Me.closeBttn.Text = "Close"
        '
        'intersectList
        '
        Me.intersectList.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.intersectList.BackColor = System.Drawing.SystemColors.InactiveBorder
        Me.intersectList.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.objName, Me.obType})
        Me.intersectList.Font = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.intersectList.GridLines = True
        Me.intersectList.Location = New System.Drawing.Point(8, 112)
        Me.intersectList.Name = "intersectList"
        Me.intersectList.Size = New System.Drawing.Size(984, 552)
        Me.intersectList.TabIndex = 5
        Me.intersectList.UseCompatibleStateImageBehavior = False
        Me.intersectList.View = System.Windows.Forms.View.Details
        '
        'objName
        '
        Me.objName.Text = ""
        Me.objName.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.objName.Width = 346
        '
        'obType
        '
        Me.obType.Text = ""
        Me.obType.Width = 632
        '
        'Label1
        '
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.SystemColors.ActiveCaption
        Me.Label1.Location = New System.Drawing.Point(16, 16)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(480, 24)
        Me.Label1.TabIndex = 7
        Me.Label1.Text = "CoolSim Data Center Assessment Report"
        '
        'AssessmentReportForm
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(1016, 726)
        Me.Controls.Add(Me.GroupBox1)
        Me.Name = "Form26"
        Me.Text = "    CoolSim Data Center Assessment Report"
        Me.GroupBox1.ResumeLayout(False)
        Me.grbParaSim.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
