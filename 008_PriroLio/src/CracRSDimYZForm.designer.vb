Partial Class CracRSDimYZForm
    Inherits System.Windows.Forms.Form

    Public flag As Boolean = False
    Public Delta_x As Double = 0
    Public Delta_z As Double = 0
    Public update_crack As Boolean = False

    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents inletTabControl As System.Windows.Forms.TabPage
    Friend WithEvents OutletTabControl As System.Windows.Forms.TabPage
    Friend WithEvents inletwidUnit As System.Windows.Forms.ComboBox
    Friend WithEvents inletWid As System.Windows.Forms.TextBox
    Friend WithEvents inletLenunit As System.Windows.Forms.ComboBox
    Friend WithEvents inletLen As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents inletNum As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents cancelBttn As System.Windows.Forms.Button
    Friend WithEvents aaplyBttn As System.Windows.Forms.Button
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents outletWidUnit As System.Windows.Forms.ComboBox
    Friend WithEvents outletWid As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents outletNum As System.Windows.Forms.NumericUpDown
    Friend WithEvents outletLenUnit As System.Windows.Forms.ComboBox
    Friend WithEvents outletLen As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents inletOffX6unit As System.Windows.Forms.ComboBox
    Friend WithEvents inletOffX6 As System.Windows.Forms.TextBox
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents inletOffX5unit As System.Windows.Forms.ComboBox
    Friend WithEvents inletOffX5 As System.Windows.Forms.TextBox
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents inletOffX4unit As System.Windows.Forms.ComboBox
    Friend WithEvents inletOffX4 As System.Windows.Forms.TextBox
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents inletOffX3unit As System.Windows.Forms.ComboBox
    Friend WithEvents inletOffX3 As System.Windows.Forms.TextBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents inletOffX2unit As System.Windows.Forms.ComboBox
    Friend WithEvents inletOffX2 As System.Windows.Forms.TextBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents inletOffX1unit As System.Windows.Forms.ComboBox
    Friend WithEvents inletOffX1 As System.Windows.Forms.TextBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents inletOffZ1unit As System.Windows.Forms.ComboBox
    Friend WithEvents inletOffZ1 As System.Windows.Forms.TextBox
    Friend WithEvents Label As System.Windows.Forms.Label
    Friend WithEvents inletOffZ2unit As System.Windows.Forms.ComboBox
    Friend WithEvents inletOffZ2 As System.Windows.Forms.TextBox
    Friend WithEvents Label20 As System.Windows.Forms.Label
    Friend WithEvents inletOffZ3unit As System.Windows.Forms.ComboBox
    Friend WithEvents inletOffZ3 As System.Windows.Forms.TextBox
    Friend WithEvents Label21 As System.Windows.Forms.Label
    Friend WithEvents inletOffZ4unit As System.Windows.Forms.ComboBox
    Friend WithEvents inletOffZ4 As System.Windows.Forms.TextBox
    Friend WithEvents Label22 As System.Windows.Forms.Label
    Friend WithEvents inletOffZ5unit As System.Windows.Forms.ComboBox
    Friend WithEvents inletOffZ5 As System.Windows.Forms.TextBox
    Friend WithEvents Label23 As System.Windows.Forms.Label
    Friend WithEvents inletOffZ6unit As System.Windows.Forms.ComboBox
    Friend WithEvents inletOffZ6 As System.Windows.Forms.TextBox
    Friend WithEvents Label24 As System.Windows.Forms.Label
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
End Class
