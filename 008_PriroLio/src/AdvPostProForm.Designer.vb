<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class AdvPostProForm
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(AdvPostProForm))
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.lblMaxPressure = New System.Windows.Forms.Label
        Me.lblMinPressure = New System.Windows.Forms.Label
        Me.lblMaxTemp = New System.Windows.Forms.Label
        Me.lblMinTemp = New System.Windows.Forms.Label
        Me.txtMaxTemprature = New System.Windows.Forms.TextBox
        Me.txtMaxPressure = New System.Windows.Forms.TextBox
        Me.txtMinPressure = New System.Windows.Forms.TextBox
        Me.txtMinTemprature = New System.Windows.Forms.TextBox
        Me.chkPressure = New System.Windows.Forms.CheckBox
        Me.chkTemprature = New System.Windows.Forms.CheckBox
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.btnApply = New System.Windows.Forms.Button
        Me.btnClose = New System.Windows.Forms.Button
        Me.grbPathLines = New System.Windows.Forms.GroupBox
        Me.cmbPathLines = New System.Windows.Forms.ComboBox
        Me.Label11 = New System.Windows.Forms.Label
        Me.GroupBox1.SuspendLayout()
        Me.grbPathLines.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.lblMaxPressure)
        Me.GroupBox1.Controls.Add(Me.lblMinPressure)
        Me.GroupBox1.Controls.Add(Me.lblMaxTemp)
        Me.GroupBox1.Controls.Add(Me.lblMinTemp)
        Me.GroupBox1.Controls.Add(Me.txtMaxTemprature)
        Me.GroupBox1.Controls.Add(Me.txtMaxPressure)
        Me.GroupBox1.Controls.Add(Me.txtMinPressure)
        Me.GroupBox1.Controls.Add(Me.txtMinTemprature)
        Me.GroupBox1.Controls.Add(Me.chkPressure)
        Me.GroupBox1.Controls.Add(Me.chkTemprature)
        Me.GroupBox1.Controls.Add(Me.Label5)
        Me.GroupBox1.Controls.Add(Me.Label4)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox1.Location = New System.Drawing.Point(28, 3)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(591, 112)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Contour Plots"
        '
        'lblMaxPressure
        '
        Me.lblMaxPressure.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMaxPressure.Location = New System.Drawing.Point(490, 82)
        Me.lblMaxPressure.Name = "lblMaxPressure"
        Me.lblMaxPressure.Size = New System.Drawing.Size(97, 22)
        Me.lblMaxPressure.TabIndex = 14
        '
        'lblMinPressure
        '
        Me.lblMinPressure.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMinPressure.Location = New System.Drawing.Point(313, 83)
        Me.lblMinPressure.Name = "lblMinPressure"
        Me.lblMinPressure.Size = New System.Drawing.Size(87, 22)
        Me.lblMinPressure.TabIndex = 13
        '
        'lblMaxTemp
        '
        Me.lblMaxTemp.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMaxTemp.Location = New System.Drawing.Point(493, 51)
        Me.lblMaxTemp.Name = "lblMaxTemp"
        Me.lblMaxTemp.Size = New System.Drawing.Size(59, 19)
        Me.lblMaxTemp.TabIndex = 12
        '
        'lblMinTemp
        '
        Me.lblMinTemp.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMinTemp.Location = New System.Drawing.Point(317, 52)
        Me.lblMinTemp.Name = "lblMinTemp"
        Me.lblMinTemp.Size = New System.Drawing.Size(61, 19)
        Me.lblMinTemp.TabIndex = 11
        '
        'txtMaxTemprature
        '
        Me.txtMaxTemprature.Location = New System.Drawing.Point(404, 48)
        Me.txtMaxTemprature.Name = "txtMaxTemprature"
        Me.txtMaxTemprature.Size = New System.Drawing.Size(81, 21)
        Me.txtMaxTemprature.TabIndex = 10
        '
        'txtMaxPressure
        '
        Me.txtMaxPressure.Location = New System.Drawing.Point(404, 78)
        Me.txtMaxPressure.Name = "txtMaxPressure"
        Me.txtMaxPressure.Size = New System.Drawing.Size(81, 21)
        Me.txtMaxPressure.TabIndex = 9
        '
        'txtMinPressure
        '
        Me.txtMinPressure.Location = New System.Drawing.Point(227, 79)
        Me.txtMinPressure.Name = "txtMinPressure"
        Me.txtMinPressure.Size = New System.Drawing.Size(82, 21)
        Me.txtMinPressure.TabIndex = 8
        '
        'txtMinTemprature
        '
        Me.txtMinTemprature.Location = New System.Drawing.Point(227, 49)
        Me.txtMinTemprature.Name = "txtMinTemprature"
        Me.txtMinTemprature.Size = New System.Drawing.Size(82, 21)
        Me.txtMinTemprature.TabIndex = 7
        '
        'chkPressure
        '
        Me.chkPressure.AutoSize = True
        Me.chkPressure.Checked = True
        Me.chkPressure.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkPressure.Location = New System.Drawing.Point(157, 84)
        Me.chkPressure.Name = "chkPressure"
        Me.chkPressure.Size = New System.Drawing.Size(15, 14)
        Me.chkPressure.TabIndex = 6
        Me.chkPressure.UseVisualStyleBackColor = True
        '
        'chkTemprature
        '
        Me.chkTemprature.AutoSize = True
        Me.chkTemprature.Checked = True
        Me.chkTemprature.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkTemprature.Location = New System.Drawing.Point(157, 52)
        Me.chkTemprature.Name = "chkTemprature"
        Me.chkTemprature.Size = New System.Drawing.Size(15, 14)
        Me.chkTemprature.TabIndex = 5
        Me.chkTemprature.UseVisualStyleBackColor = True
        '
        'Label5
        '
        Me.Label5.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.Location = New System.Drawing.Point(404, 17)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(81, 23)
        Me.Label5.TabIndex = 4
        Me.Label5.Text = "Maximum"
        '
        'Label4
        '
        Me.Label4.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(229, 18)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(80, 23)
        Me.Label4.TabIndex = 3
        Me.Label4.Text = "Minimum"
        '
        'Label3
        '
        Me.Label3.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(125, 18)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(89, 23)
        Me.Label3.TabIndex = 2
        Me.Label3.Text = "Auto Scale"
        '
        'Label2
        '
        Me.Label2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(27, 83)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(100, 23)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "Pressure"
        '
        'Label1
        '
        Me.Label1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(27, 52)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(100, 23)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Temperature"
        '
        'btnApply
        '
        Me.btnApply.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnApply.Location = New System.Drawing.Point(189, 196)
        Me.btnApply.Name = "btnApply"
        Me.btnApply.Size = New System.Drawing.Size(75, 23)
        Me.btnApply.TabIndex = 2
        Me.btnApply.Text = "Apply"
        Me.btnApply.UseVisualStyleBackColor = True
        '
        'btnClose
        '
        Me.btnClose.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnClose.Location = New System.Drawing.Point(371, 196)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(75, 23)
        Me.btnClose.TabIndex = 3
        Me.btnClose.Text = "Cancel"
        Me.btnClose.UseVisualStyleBackColor = True
        '
        'grbPathLines
        '
        Me.grbPathLines.Controls.Add(Me.cmbPathLines)
        Me.grbPathLines.Controls.Add(Me.Label11)
        Me.grbPathLines.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.grbPathLines.Location = New System.Drawing.Point(29, 123)
        Me.grbPathLines.Name = "grbPathLines"
        Me.grbPathLines.Size = New System.Drawing.Size(589, 58)
        Me.grbPathLines.TabIndex = 4
        Me.grbPathLines.TabStop = False
        Me.grbPathLines.Text = "PathLines"
        '
        'cmbPathLines
        '
        Me.cmbPathLines.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbPathLines.FormattingEnabled = True
        Me.cmbPathLines.Items.AddRange(New Object() {"Low", "Medium", "High"})
        Me.cmbPathLines.Location = New System.Drawing.Point(159, 22)
        Me.cmbPathLines.Name = "cmbPathLines"
        Me.cmbPathLines.Size = New System.Drawing.Size(93, 23)
        Me.cmbPathLines.TabIndex = 10
        '
        'Label11
        '
        Me.Label11.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label11.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label11.Location = New System.Drawing.Point(26, 23)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(119, 23)
        Me.Label11.TabIndex = 3
        Me.Label11.Text = "Pathline Quantity" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
        '
        'AdvPostProForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(648, 229)
        Me.Controls.Add(Me.grbPathLines)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.btnApply)
        Me.Controls.Add(Me.GroupBox1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.Name = "AdvPostProForm"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Advance Postprocessing"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.grbPathLines.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents chkPressure As System.Windows.Forms.CheckBox
    Friend WithEvents chkTemprature As System.Windows.Forms.CheckBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtMaxPressure As System.Windows.Forms.TextBox
    Friend WithEvents txtMinPressure As System.Windows.Forms.TextBox
    Friend WithEvents txtMinTemprature As System.Windows.Forms.TextBox
    Friend WithEvents btnApply As System.Windows.Forms.Button
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents txtMaxTemprature As System.Windows.Forms.TextBox
    Friend WithEvents lblMaxPressure As System.Windows.Forms.Label
    Friend WithEvents lblMinPressure As System.Windows.Forms.Label
    Friend WithEvents lblMaxTemp As System.Windows.Forms.Label
    Friend WithEvents lblMinTemp As System.Windows.Forms.Label
    Friend WithEvents grbPathLines As System.Windows.Forms.GroupBox
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents cmbPathLines As System.Windows.Forms.ComboBox
End Class
