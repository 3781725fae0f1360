Partial Class CracRSDimXZForm
    Inherits System.Windows.Forms.Form

    Friend WithEvents Label As System.Windows.Forms.Label
    Friend WithEvents outletOffZ6unit As ComboBox
    Friend WithEvents outletOffZ6 As TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents outletOffZ5unit As ComboBox
    Friend WithEvents outletOffZ5 As TextBox
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents outletOffZ4unit As ComboBox
    Friend WithEvents outletOffZ4 As TextBox
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents outletOffZ3unit As ComboBox
    Friend WithEvents outletOffZ3 As TextBox
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents outletOffZ2unit As ComboBox
    Friend WithEvents outletOffZ2 As TextBox
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents outletOffZ1unit As ComboBox
    Friend WithEvents outletOffZ1 As TextBox
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents outletOffX6unit As ComboBox
    Friend WithEvents outletOffX6 As TextBox
    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents outletOffX5unit As ComboBox
    Friend WithEvents outletOffX5 As TextBox
    Friend WithEvents Label25 As System.Windows.Forms.Label
    Friend WithEvents outletOffX4unit As ComboBox
    Friend WithEvents outletOffX4 As TextBox
    Friend WithEvents Label26 As System.Windows.Forms.Label
    Friend WithEvents outletOffX3unit As ComboBox
    Friend WithEvents outletOffX3 As TextBox
    Friend WithEvents Label27 As System.Windows.Forms.Label
    Friend WithEvents outletOffX2unit As ComboBox
    Friend WithEvents outletOffX2 As TextBox
    Friend WithEvents Label28 As System.Windows.Forms.Label
    Friend WithEvents outletOffX1unit As ComboBox
    Friend WithEvents outletOffX1 As TextBox
    Friend WithEvents Label29 As System.Windows.Forms.Label
    Friend WithEvents PictureBox2 As PictureBox
    Friend WithEvents PictureBox3 As PictureBox
    Friend WithEvents PictureBox4 As PictureBox
    Friend WithEvents PictureBox5 As PictureBox
    Friend WithEvents PictureBox6 As PictureBox
End Class
