<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ParametricSimForm
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ParametricSimForm))
        Me.grbPara = New System.Windows.Forms.GroupBox()
        Me.lblTrial = New System.Windows.Forms.Label()
        Me.DGVParametric = New System.Windows.Forms.DataGridView()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.btnGuide = New System.Windows.Forms.Button()
        Me.rbtParaOff = New System.Windows.Forms.RadioButton()
        Me.rbtParaOn = New System.Windows.Forms.RadioButton()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txtNoOfTrials = New System.Windows.Forms.TextBox()
        Me.btnEnter = New System.Windows.Forms.Button()
        Me.btnApply = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.grbPara.SuspendLayout()
        CType(Me.DGVParametric, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'grbPara
        '
        Me.grbPara.Controls.Add(Me.lblTrial)
        Me.grbPara.Controls.Add(Me.DGVParametric)
        Me.grbPara.Location = New System.Drawing.Point(16, 135)
        Me.grbPara.Name = "grbPara"
        Me.grbPara.Size = New System.Drawing.Size(611, 290)
        Me.grbPara.TabIndex = 2
        Me.grbPara.TabStop = False
        Me.grbPara.Text = "CRAC Failure Analysis Trials"
        '
        'lblTrial
        '
        Me.lblTrial.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTrial.Location = New System.Drawing.Point(45, 20)
        Me.lblTrial.Name = "lblTrial"
        Me.lblTrial.Size = New System.Drawing.Size(44, 14)
        Me.lblTrial.TabIndex = 4
        Me.lblTrial.Text = "Trial# ="
        Me.lblTrial.Visible = False
        '
        'DGVParametric
        '
        Me.DGVParametric.AllowUserToAddRows = False
        Me.DGVParametric.AllowUserToDeleteRows = False
        Me.DGVParametric.AllowUserToResizeColumns = False
        Me.DGVParametric.AllowUserToResizeRows = False
        Me.DGVParametric.BackgroundColor = System.Drawing.SystemColors.Control
        Me.DGVParametric.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.DGVParametric.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DGVParametric.Location = New System.Drawing.Point(17, 17)
        Me.DGVParametric.MultiSelect = False
        Me.DGVParametric.Name = "DGVParametric"
        Me.DGVParametric.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.AutoSizeToAllHeaders
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.Color.Silver
        Me.DGVParametric.RowsDefaultCellStyle = DataGridViewCellStyle1
        Me.DGVParametric.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.CellSelect
        Me.DGVParametric.ShowEditingIcon = False
        Me.DGVParametric.Size = New System.Drawing.Size(575, 262)
        Me.DGVParametric.TabIndex = 1
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.Label4)
        Me.GroupBox2.Controls.Add(Me.Label3)
        Me.GroupBox2.Controls.Add(Me.btnGuide)
        Me.GroupBox2.Controls.Add(Me.rbtParaOff)
        Me.GroupBox2.Controls.Add(Me.rbtParaOn)
        Me.GroupBox2.Controls.Add(Me.Label2)
        Me.GroupBox2.Controls.Add(Me.Label1)
        Me.GroupBox2.Controls.Add(Me.txtNoOfTrials)
        Me.GroupBox2.Controls.Add(Me.btnEnter)
        Me.GroupBox2.Location = New System.Drawing.Point(16, 9)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(611, 120)
        Me.GroupBox2.TabIndex = 3
        Me.GroupBox2.TabStop = False
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(13, 99)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(588, 15)
        Me.Label4.TabIndex = 8
        Me.Label4.Text = "Uncheck the box to switch off a CRAC"
        Me.Label4.Visible = False
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(11, 81)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(588, 15)
        Me.Label3.TabIndex = 7
        Me.Label3.Text = """Trial 0"" will be done with all  CRACs ON"
        Me.Label3.Visible = False
        '
        'btnGuide
        '
        Me.btnGuide.Location = New System.Drawing.Point(517, 33)
        Me.btnGuide.Name = "btnGuide"
        Me.btnGuide.Size = New System.Drawing.Size(75, 46)
        Me.btnGuide.TabIndex = 6
        Me.btnGuide.Text = "Guide Me"
        Me.btnGuide.UseVisualStyleBackColor = True
        '
        'rbtParaOff
        '
        Me.rbtParaOff.AutoSize = True
        Me.rbtParaOff.Location = New System.Drawing.Point(210, 19)
        Me.rbtParaOff.Name = "rbtParaOff"
        Me.rbtParaOff.Size = New System.Drawing.Size(45, 17)
        Me.rbtParaOff.TabIndex = 5
        Me.rbtParaOff.Text = "OFF"
        Me.rbtParaOff.UseVisualStyleBackColor = True
        '
        'rbtParaOn
        '
        Me.rbtParaOn.AutoSize = True
        Me.rbtParaOn.Location = New System.Drawing.Point(156, 19)
        Me.rbtParaOn.Name = "rbtParaOn"
        Me.rbtParaOn.Size = New System.Drawing.Size(41, 17)
        Me.rbtParaOn.TabIndex = 4
        Me.rbtParaOn.Text = "ON"
        Me.rbtParaOn.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label2.Location = New System.Drawing.Point(17, 17)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(126, 23)
        Me.Label2.TabIndex = 3
        Me.Label2.Text = "CRAC Failure Analysis" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
        '
        'Label1
        '
        Me.Label1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label1.Location = New System.Drawing.Point(16, 51)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(127, 23)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "Number Of Trials"
        '
        'txtNoOfTrials
        '
        Me.txtNoOfTrials.Location = New System.Drawing.Point(154, 53)
        Me.txtNoOfTrials.Name = "txtNoOfTrials"
        Me.txtNoOfTrials.Size = New System.Drawing.Size(50, 20)
        Me.txtNoOfTrials.TabIndex = 1
        Me.txtNoOfTrials.Text = "0"
        '
        'btnEnter
        '
        Me.btnEnter.Location = New System.Drawing.Point(210, 51)
        Me.btnEnter.Name = "btnEnter"
        Me.btnEnter.Size = New System.Drawing.Size(75, 23)
        Me.btnEnter.TabIndex = 0
        Me.btnEnter.Text = "Enter"
        Me.btnEnter.UseVisualStyleBackColor = True
        '
        'btnApply
        '
        Me.btnApply.Location = New System.Drawing.Point(176, 431)
        Me.btnApply.Name = "btnApply"
        Me.btnApply.Size = New System.Drawing.Size(75, 23)
        Me.btnApply.TabIndex = 4
        Me.btnApply.Text = "Apply"
        Me.btnApply.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(346, 431)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 5
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'ParametricSimForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(645, 460)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnApply)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.grbPara)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.Name = "ParametricSimForm"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.Text = "CRAC Failure Analysis"
        Me.grbPara.ResumeLayout(False)
        CType(Me.DGVParametric, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents grbPara As System.Windows.Forms.GroupBox
    Friend WithEvents DGVParametric As System.Windows.Forms.DataGridView
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtNoOfTrials As System.Windows.Forms.TextBox
    Friend WithEvents btnEnter As System.Windows.Forms.Button
    Friend WithEvents btnApply As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button

    Friend WithEvents rbtParaOff As System.Windows.Forms.RadioButton
    Friend WithEvents rbtParaOn As System.Windows.Forms.RadioButton
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents lblTrial As System.Windows.Forms.Label
    Friend WithEvents btnGuide As System.Windows.Forms.Button
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
End Class
