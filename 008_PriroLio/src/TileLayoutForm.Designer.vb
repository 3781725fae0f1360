<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class TileLayoutForm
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
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents tileoffsetzunit As System.Windows.Forms.ComboBox
    Friend WithEvents tileoffsetxunit As System.Windows.Forms.ComboBox
    Friend WithEvents tileoffsetzdist As System.Windows.Forms.TextBox
    Friend WithEvents tileoffsetxdist As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents mmcheckbox As System.Windows.Forms.RadioButton
    Friend WithEvents feetcheckbox As System.Windows.Forms.RadioButton
    Friend WithEvents tilelayoutcancel As System.Windows.Forms.Button
    Friend WithEvents tilelayoutapply As System.Windows.Forms.Button
    Friend WithEvents snapstatus As System.Windows.Forms.CheckBox

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.feetcheckbox = New System.Windows.Forms.RadioButton
        Me.mmcheckbox = New System.Windows.Forms.RadioButton
        Me.snapstatus = New System.Windows.Forms.CheckBox
        Me.tileoffsetzunit = New System.Windows.Forms.ComboBox
        Me.tileoffsetxunit = New System.Windows.Forms.ComboBox
        Me.tileoffsetzdist = New System.Windows.Forms.TextBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.tileoffsetxdist = New System.Windows.Forms.TextBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.tilelayoutcancel = New System.Windows.Forms.Button
        Me.tilelayoutapply = New System.Windows.Forms.Button
        Me.GroupBox1.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Panel1)
        Me.GroupBox1.Location = New System.Drawing.Point(8, 8)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(296, 200)
        Me.GroupBox1.TabIndex = 11
        Me.GroupBox1.TabStop = False
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.GroupBox2)
        Me.Panel1.Controls.Add(Me.snapstatus)
        Me.Panel1.Controls.Add(Me.tileoffsetzunit)
        Me.Panel1.Controls.Add(Me.tileoffsetxunit)
        Me.Panel1.Controls.Add(Me.tileoffsetzdist)
        Me.Panel1.Controls.Add(Me.Label2)
        Me.Panel1.Controls.Add(Me.tileoffsetxdist)
        Me.Panel1.Controls.Add(Me.Label1)
        Me.Panel1.Location = New System.Drawing.Point(8, 8)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(280, 184)
        Me.Panel1.TabIndex = 11
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.feetcheckbox)
        Me.GroupBox2.Controls.Add(Me.mmcheckbox)
        Me.GroupBox2.Location = New System.Drawing.Point(8, 72)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(264, 56)
        Me.GroupBox2.TabIndex = 24
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Tile Size"
        '
        'feetcheckbox
        '
        Me.feetcheckbox.Location = New System.Drawing.Point(8, 24)
        Me.feetcheckbox.Name = "feetcheckbox"
        Me.feetcheckbox.Size = New System.Drawing.Size(120, 24)
        Me.feetcheckbox.TabIndex = 24
        Me.feetcheckbox.Text = "2 ft X 2 ft"
        '
        'mmcheckbox
        '
        Me.mmcheckbox.Location = New System.Drawing.Point(136, 24)
        Me.mmcheckbox.Name = "mmcheckbox"
        Me.mmcheckbox.Size = New System.Drawing.Size(120, 24)
        Me.mmcheckbox.TabIndex = 23
        Me.mmcheckbox.Text = "600 mm X 600 mm"
        '
        'snapstatus
        '
        Me.snapstatus.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.snapstatus.Checked = True
        Me.snapstatus.CheckState = System.Windows.Forms.CheckState.Checked
        Me.snapstatus.Location = New System.Drawing.Point(8, 144)
        Me.snapstatus.Name = "snapstatus"
        Me.snapstatus.Size = New System.Drawing.Size(128, 24)
        Me.snapstatus.TabIndex = 23
        Me.snapstatus.Text = "Snap to Grid : On"
        '
        'tileoffsetzunit
        '
        Me.tileoffsetzunit.Items.AddRange(New Object() {"feet", "inch", "m", "cm", "mm"})
        Me.tileoffsetzunit.Location = New System.Drawing.Point(192, 40)
        Me.tileoffsetzunit.Name = "tileoffsetzunit"
        Me.tileoffsetzunit.Size = New System.Drawing.Size(80, 21)
        Me.tileoffsetzunit.TabIndex = 17
        '
        'tileoffsetxunit
        '
        Me.tileoffsetxunit.Items.AddRange(New Object() {"feet", "inch", "m", "cm", "mm"})
        Me.tileoffsetxunit.Location = New System.Drawing.Point(192, 8)
        Me.tileoffsetxunit.Name = "tileoffsetxunit"
        Me.tileoffsetxunit.Size = New System.Drawing.Size(80, 21)
        Me.tileoffsetxunit.TabIndex = 16
        '
        'tileoffsetzdist
        '
        Me.tileoffsetzdist.Location = New System.Drawing.Point(104, 40)
        Me.tileoffsetzdist.Name = "tileoffsetzdist"
        Me.tileoffsetzdist.Size = New System.Drawing.Size(80, 20)
        Me.tileoffsetzdist.TabIndex = 15
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(8, 40)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(76, 16)
        Me.Label2.TabIndex = 14
        Me.Label2.Text = "Offset Along Z"
        '
        'tileoffsetxdist
        '
        Me.tileoffsetxdist.Location = New System.Drawing.Point(104, 8)
        Me.tileoffsetxdist.Name = "tileoffsetxdist"
        Me.tileoffsetxdist.Size = New System.Drawing.Size(80, 20)
        Me.tileoffsetxdist.TabIndex = 13
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(8, 8)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(84, 16)
        Me.Label1.TabIndex = 12
        Me.Label1.Text = "Offset Along X"
        '
        'tilelayoutcancel
        '
        Me.tilelayoutcancel.Location = New System.Drawing.Point(184, 216)
        Me.tilelayoutcancel.Name = "tilelayoutcancel"
        Me.tilelayoutcancel.Size = New System.Drawing.Size(120, 32)
        Me.tilelayoutcancel.TabIndex = 21
        Me.tilelayoutcancel.Text = "Close"
        '
        'tilelayoutapply
        '
        Me.tilelayoutapply.Location = New System.Drawing.Point(8, 216)
        Me.tilelayoutapply.Name = "tilelayoutapply"
        Me.tilelayoutapply.Size = New System.Drawing.Size(120, 32)
        Me.tilelayoutapply.TabIndex = 20
        Me.tilelayoutapply.Text = "Apply"
        '
        'TileLayoutForm
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(304, 250)
        Me.Controls.Add(Me.tilelayoutcancel)
        Me.Controls.Add(Me.tilelayoutapply)
        Me.Controls.Add(Me.GroupBox1)
        Me.MaximumSize = New System.Drawing.Size(320, 288)
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(320, 288)
        Me.Name = "TileLayoutForm"
        Me.Text = "CoolSim Tile Layout"
        Me.GroupBox1.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
End Class
