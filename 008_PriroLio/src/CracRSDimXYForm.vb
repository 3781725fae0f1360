' Declares the fields and controls of a Windows Forms dialog with two tab pages, one for inlet
' fields and one for outlet fields. Each page has a count spinner and length and width text boxes,
' each paired with a unit combo box. The inlet side also has six X and six Z offset text boxes,
' each with its own unit combo. Eight Double fields sit alongside, and apply and cancel buttons
' complete the control set. Only declarations appear here, and every control field is WithEvents,
' so any Handles clause on the class can hook its events.
Imports Welvoro.RSFLib
Partial Public Class CracRSDimXYForm
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "
    ''' <summary>
    ''' Dim at class level makes these Private instance fields, each 0.0 until assigned; the
    ''' enclosing #Region only folds text in the editor and has no effect on compilation.
    ''' </summary>
    Dim oil, oiw, ool, oow As Double
    ''' <summary>
    ''' Four more Private Double fields, matching the inlet and outlet length and width pairings in
    ''' their names, all 0.0 until assigned.
    ''' </summary>
    Dim max_inlet_len, max_inlet_wid, max_outlet_len, max_outlet_wid As Double
#End Region

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' With WithEvents, assigning a new control to one of these fields detaches Handles-declared
    ''' handlers from the old instance and attaches them to the new one.
    ''' </summary>
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    ''' <summary>
    ''' Both tab-page fields are typed TabPage, even though their names end in TabControl.
    ''' </summary>
    Friend WithEvents inletTabControl As System.Windows.Forms.TabPage
    Friend WithEvents OutletTabControl As System.Windows.Forms.TabPage

    Friend WithEvents inletwidUnit As System.Windows.Forms.ComboBox
    ''' <summary>
    ''' Lengths and widths arrive as free text, and each text box pairs with the unit combo declared
    ''' beside it, so a number only has meaning together with that combo's selection.
    ''' </summary>
    Friend WithEvents inletWid As System.Windows.Forms.TextBox
    Friend WithEvents inletLenunit As System.Windows.Forms.ComboBox
    Friend WithEvents inletLen As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    ''' <summary>
    ''' NumericUpDown.Value is a Decimal clamped to the control's Minimum and Maximum, so reading it
    ''' as a count needs conversion.
    ''' </summary>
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
    ''' <summary>
    ''' Offset boxes follow the same text-plus-unit pairing, numbered 6 down to 1 for X here and 1
    ''' up to 6 for Z below.
    ''' </summary>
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
    Friend WithEvents Panel2 As System.Windows.Forms.Panel

End Class
