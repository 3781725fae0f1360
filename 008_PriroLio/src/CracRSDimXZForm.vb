' Declares the state of a Windows Forms dialog whose controls are split across an inlet tab and an
' outlet tab of one TabControl. Each tab pairs a count spinner with length and width text boxes,
' and each text box has its own unit ComboBox. The inlet side also has six X-offset and six
' Z-offset text boxes, each with a unit ComboBox. Eight private Double fields hold numeric values,
' and they stay 0 until code assigns them. Option Strict Off allows implicit narrowing conversions
' and late binding throughout the class, and Option Explicit On still requires every variable to
' be declared.
Option Strict Off
Option Explicit On
Imports System
Imports System.ComponentModel
Imports System.Drawing
Imports System.Windows.Forms

Partial Public Class CracRSDimXZForm
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Class-level Dim makes these four Doubles private to the form, and each starts at 0.0 until
    ''' assigned.
    ''' </summary>
    Dim oil As Double
    Dim oiw As Double
    Dim ool As Double
    Dim oow As Double
    ''' <summary>
    ''' These four private Doubles also default to 0.0, so any comparison against them before
    ''' assignment compares against zero.
    ''' </summary>
    Dim max_inlet_len As Double
    Dim max_inlet_wid As Double
    Dim max_outlet_len As Double
    Dim max_outlet_wid As Double
    ''' <summary>
    ''' This private container is Nothing until something assigns it, so code that disposes through
    ''' it must check it first.
    ''' </summary>
    Private components As IContainer

#Region " Windows Form Designer generated code "

    ''' <summary>
    ''' WithEvents lets methods bind to these controls' events with Handles clauses, and Friend
    ''' exposes the controls to the rest of the assembly.
    ''' </summary>
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents inletTabControl As System.Windows.Forms.TabPage
    Friend WithEvents OutletTabControl As System.Windows.Forms.TabPage
    Friend WithEvents inletwidUnit As System.Windows.Forms.ComboBox
    Friend WithEvents inletWid As System.Windows.Forms.TextBox
    Friend WithEvents inletLenunit As System.Windows.Forms.ComboBox
    Friend WithEvents inletLen As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    ''' <summary>
    ''' inletNum and outletNum are NumericUpDown controls, so their Value is a Decimal bounded by
    ''' the control's Minimum and Maximum.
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
    ''' Each offset TextBox is paired with a same-named ComboBox ending in "unit", so any value read
    ''' from the box has to be read with its ComboBox.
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
    ''' <summary>
    ''' The six Z-offset pairs mirror the X-offset pairs one for one, and only five Z labels,
    ''' Label20 to Label24, are declared for them.
    ''' </summary>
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

#End Region


End Class
