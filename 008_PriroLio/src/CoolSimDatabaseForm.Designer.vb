<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CoolSimDatabaseForm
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
    Friend WithEvents cracVendorPanel As System.Windows.Forms.GroupBox
    Friend WithEvents copyCRACFrom As System.Windows.Forms.ComboBox
    Friend WithEvents label1 As System.Windows.Forms.Label

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(CoolSimDatabaseForm))
        Me.cracVendorPanel = New System.Windows.Forms.GroupBox
        Me.cracmanf = New System.Windows.Forms.ComboBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.canBttn = New System.Windows.Forms.Button
        Me.appBttn = New System.Windows.Forms.Button
        Me.copyCRACFrom = New System.Windows.Forms.ComboBox
        Me.label1 = New System.Windows.Forms.Label
        Me.cracVendorPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'cracVendorPanel
        '
        Me.cracVendorPanel.Controls.Add(Me.cracmanf)
        Me.cracVendorPanel.Controls.Add(Me.Label2)
        Me.cracVendorPanel.Controls.Add(Me.canBttn)
        Me.cracVendorPanel.Controls.Add(Me.appBttn)
        Me.cracVendorPanel.Controls.Add(Me.copyCRACFrom)
        Me.cracVendorPanel.Controls.Add(Me.label1)
        Me.cracVendorPanel.Location = New System.Drawing.Point(16, 8)
        Me.cracVendorPanel.Name = "cracVendorPanel"
        Me.cracVendorPanel.Size = New System.Drawing.Size(320, 144)
        Me.cracVendorPanel.TabIndex = 41
        Me.cracVendorPanel.TabStop = False
        Me.cracVendorPanel.Text = "Copy From "
        '
        'cracmanf
        '
        Me.cracmanf.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cracmanf.Items.AddRange(New Object() {"DataAire", "Liebert", "User Defined"})
        Me.cracmanf.Location = New System.Drawing.Point(168, 24)
        Me.cracmanf.Name = "cracmanf"
        Me.cracmanf.Size = New System.Drawing.Size(144, 21)
        Me.cracmanf.TabIndex = 47
        '
        'Label2
        '
        Me.Label2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label2.Location = New System.Drawing.Point(8, 24)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(144, 21)
        Me.Label2.TabIndex = 46
        Me.Label2.Text = "Make"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'canBttn
        '
        Me.canBttn.Location = New System.Drawing.Point(168, 104)
        Me.canBttn.Name = "canBttn"
        Me.canBttn.Size = New System.Drawing.Size(144, 24)
        Me.canBttn.TabIndex = 45
        Me.canBttn.Text = "Cancel"
        '
        'appBttn
        '
        Me.appBttn.Location = New System.Drawing.Point(8, 104)
        Me.appBttn.Name = "appBttn"
        Me.appBttn.Size = New System.Drawing.Size(144, 24)
        Me.appBttn.TabIndex = 44
        Me.appBttn.Text = "Apply"
        '
        'copyCRACFrom
        '
        Me.copyCRACFrom.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.copyCRACFrom.Items.AddRange(New Object() {"Model-1", "Model-2", "Model-3"})
        Me.copyCRACFrom.Location = New System.Drawing.Point(168, 64)
        Me.copyCRACFrom.Name = "copyCRACFrom"
        Me.copyCRACFrom.Size = New System.Drawing.Size(144, 21)
        Me.copyCRACFrom.TabIndex = 43
        '
        'label1
        '
        Me.label1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.label1.Location = New System.Drawing.Point(8, 64)
        Me.label1.Name = "label1"
        Me.label1.Size = New System.Drawing.Size(144, 21)
        Me.label1.TabIndex = 40
        Me.label1.Text = "Model"
        Me.label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Form19
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(352, 166)
        Me.Controls.Add(Me.cracVendorPanel)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximumSize = New System.Drawing.Size(360, 200)
        Me.MinimumSize = New System.Drawing.Size(360, 200)
        Me.Name = "Form19"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.Text = "CoolSim Database"
        Me.cracVendorPanel.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents canBttn As System.Windows.Forms.Button
    Friend WithEvents appBttn As System.Windows.Forms.Button
    Friend WithEvents cracmanf As System.Windows.Forms.ComboBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
End Class
