<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class AddToDatabaseForm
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
    Friend WithEvents canBttn As System.Windows.Forms.Button
    Friend WithEvents appBttn As System.Windows.Forms.Button
    Friend WithEvents label1 As System.Windows.Forms.Label
    Friend WithEvents userDefName As System.Windows.Forms.TextBox

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(AddToDatabaseForm))
        Me.cracVendorPanel = New System.Windows.Forms.GroupBox
        Me.userDefName = New System.Windows.Forms.TextBox
        Me.canBttn = New System.Windows.Forms.Button
        Me.appBttn = New System.Windows.Forms.Button
        Me.label1 = New System.Windows.Forms.Label
        Me.cracVendorPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'cracVendorPanel
        '
        Me.cracVendorPanel.Controls.Add(Me.userDefName)
        Me.cracVendorPanel.Controls.Add(Me.canBttn)
        Me.cracVendorPanel.Controls.Add(Me.appBttn)
        Me.cracVendorPanel.Controls.Add(Me.label1)
        Me.cracVendorPanel.Location = New System.Drawing.Point(14, 16)
        Me.cracVendorPanel.Name = "cracVendorPanel"
        Me.cracVendorPanel.Size = New System.Drawing.Size(264, 112)
        Me.cracVendorPanel.TabIndex = 42
        Me.cracVendorPanel.TabStop = False
        '
        'userDefName
        '
        Me.userDefName.Location = New System.Drawing.Point(144, 24)
        Me.userDefName.Name = "userDefName"
        Me.userDefName.Size = New System.Drawing.Size(104, 20)
        Me.userDefName.TabIndex = 46
        Me.userDefName.Text = "User-CRAC"
        '
        'canBttn
        '
        Me.canBttn.Location = New System.Drawing.Point(144, 72)
        Me.canBttn.Name = "canBttn"
        Me.canBttn.Size = New System.Drawing.Size(112, 24)
        Me.canBttn.TabIndex = 45
        Me.canBttn.Text = "Cancel"
        '
        'appBttn
        '
        Me.appBttn.Location = New System.Drawing.Point(8, 72)
        Me.appBttn.Name = "appBttn"
        Me.appBttn.Size = New System.Drawing.Size(112, 24)
        Me.appBttn.TabIndex = 44
        Me.appBttn.Text = "Apply"
        '
        'label1
        '
        Me.label1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.label1.Location = New System.Drawing.Point(8, 24)
        Me.label1.Name = "label1"
        Me.label1.Size = New System.Drawing.Size(112, 24)
        Me.label1.TabIndex = 40
        Me.label1.Text = "User Defined Name"
        Me.label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'AddToDatabaseForm
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(292, 142)
        Me.Controls.Add(Me.cracVendorPanel)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "Form20"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.Text = "Add to Database"
        Me.cracVendorPanel.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
End Class
