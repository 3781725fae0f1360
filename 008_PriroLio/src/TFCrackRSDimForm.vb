' Holds the fields of a partial Windows Forms class that collects outlet dimensions. Each outlet
' offset (X1 to X6, Z1 and Z2), plus the outlet length and width, is entered in a TextBox paired
' with a unit ComboBox, and the outlet count comes from a NumericUpDown. Picture boxes sit
' alongside two group boxes and apply/cancel buttons, and a few Double and Boolean fields hold
' per-form state.
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class TFCrackRSDimForm
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Each offset pairs a value TextBox with a ComboBox whose name adds "unit", so code that reads
    ''' one offset must read its matching unit box too; WithEvents lets any handler with a Handles
    ''' clause attach to these controls.
    ''' </summary>
    Friend WithEvents outletOffZ2unit As System.Windows.Forms.ComboBox
    Friend WithEvents outletOffZ2 As System.Windows.Forms.TextBox
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents outletOffZ1unit As System.Windows.Forms.ComboBox
    Friend WithEvents outletOffZ1 As System.Windows.Forms.TextBox
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents outletOffX6unit As System.Windows.Forms.ComboBox
    Friend WithEvents outletOffX6 As System.Windows.Forms.TextBox
    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents outletOffX5unit As System.Windows.Forms.ComboBox
    Friend WithEvents outletOffX5 As System.Windows.Forms.TextBox
    Friend WithEvents Label25 As System.Windows.Forms.Label
    Friend WithEvents outletOffX4unit As System.Windows.Forms.ComboBox
    Friend WithEvents outletOffX4 As System.Windows.Forms.TextBox
    Friend WithEvents Label26 As System.Windows.Forms.Label
    Friend WithEvents outletOffX3unit As System.Windows.Forms.ComboBox
    Friend WithEvents outletOffX3 As System.Windows.Forms.TextBox
    Friend WithEvents Label27 As System.Windows.Forms.Label
    Friend WithEvents outletOffX2unit As System.Windows.Forms.ComboBox
    Friend WithEvents outletOffX2 As System.Windows.Forms.TextBox
    Friend WithEvents Label28 As System.Windows.Forms.Label
    Friend WithEvents outletOffX1unit As System.Windows.Forms.ComboBox
    Friend WithEvents outletOffX1 As System.Windows.Forms.TextBox
    Friend WithEvents Label29 As System.Windows.Forms.Label
    ''' <summary>
    ''' The NumericUpDown confines the outlet count to its Minimum to Maximum range, so no text
    ''' parsing is needed here, unlike the TextBox fields.
    ''' </summary>
    Friend WithEvents outletNum As System.Windows.Forms.NumericUpDown
    Friend WithEvents outletLenUnit As System.Windows.Forms.ComboBox
    Friend WithEvents outletLen As System.Windows.Forms.TextBox
    Friend WithEvents outletWidUnit As System.Windows.Forms.ComboBox
    Friend WithEvents outletWid As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    ''' <summary>
    ''' There are thirteen picture-box fields: six ZX, four ZY, two XY and one XY_TF.
    ''' </summary>
    Friend WithEvents PictureBoxZX6 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBoxZX5 As System.Windows.Forms.PictureBox
    Friend WithEvents grboxZX As System.Windows.Forms.GroupBox
    Friend WithEvents PictureBoxZX2 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBoxZX3 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBoxZX1 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBoxZX4 As System.Windows.Forms.PictureBox
    ''' <summary>
    ''' The apply button's field is named aaplyBttn, so any Handles clause must use that exact
    ''' spelling.
    ''' </summary>
    Friend WithEvents cancelBttn As System.Windows.Forms.Button
    Friend WithEvents aaplyBttn As System.Windows.Forms.Button
    Friend WithEvents grBoxZY_XY As System.Windows.Forms.GroupBox
    Friend WithEvents PictureBoxZY1 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBoxZY2 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBoxZY3 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBoxZY4 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBoxXY1 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBoxXY2 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBoxXY_TF As System.Windows.Forms.PictureBox

    ''' <summary>
    ''' Class-level Dim makes this Private to the form; it starts as False.
    ''' </summary>
    Dim flag As Boolean
    ''' <summary>
    ''' Each of these Doubles starts at 0.0 until something assigns it.
    ''' </summary>
    Dim Delta_x, Delta_z, oil, oiw, ool, oow As Double

    ''' <summary>
    ''' Starts as False when the form is created.
    ''' </summary>
    Dim update_crack As Boolean
    ' updates and window related variables
    Dim max_inlet_len, max_inlet_wid, max_outlet_len, max_outlet_wid As Double
End Class
