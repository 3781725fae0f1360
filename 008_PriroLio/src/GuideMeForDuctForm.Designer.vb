<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class GuideMeForDuctForm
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(GuideMeForDuctForm))
        Me.pBoxDuctZ = New System.Windows.Forms.PictureBox()
        Me.PBoxDuctX = New System.Windows.Forms.PictureBox()
        CType(Me.pBoxDuctZ, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PBoxDuctX, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'pBoxDuctZ
        '
        Me.pBoxDuctZ.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.pBoxDuctZ.Image = CType(resources.GetObject("Z_dir1.JPG"), System.Drawing.Image)
        Me.pBoxDuctZ.Location = New System.Drawing.Point(12, 12)
        Me.pBoxDuctZ.Name = "pBoxDuctZ"
        Me.pBoxDuctZ.Size = New System.Drawing.Size(422, 354)
        Me.pBoxDuctZ.TabIndex = 1
        Me.pBoxDuctZ.TabStop = False
        Me.pBoxDuctZ.Visible = False
        '
        'PBoxDuctX
        '
        Me.PBoxDuctX.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PBoxDuctX.Image = CType(resources.GetObject("X_dir1.JPG"), System.Drawing.Image)
        Me.PBoxDuctX.Location = New System.Drawing.Point(12, 12)
        Me.PBoxDuctX.Name = "PBoxDuctX"
        Me.PBoxDuctX.Size = New System.Drawing.Size(422, 354)
        Me.PBoxDuctX.TabIndex = 0
        Me.PBoxDuctX.TabStop = False
        '
        'GuideMeForDuctForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(448, 381)
        Me.Controls.Add(Me.pBoxDuctZ)
        Me.Controls.Add(Me.PBoxDuctX)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.Name = "GuideMeForDuctForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Duct System Guide"
        CType(Me.pBoxDuctZ, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PBoxDuctX, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents PBoxDuctX As System.Windows.Forms.PictureBox
    Friend WithEvents pBoxDuctZ As System.Windows.Forms.PictureBox
End Class
