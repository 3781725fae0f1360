' Declares a Windows Forms dialog for editing a main duct, its sub-ducts and the rows listed for
' each, and holds its controls and working state. Field initializers run first and create the two
' duct grids, the two crack records and a GuideMeForDuctForm. The constructor then calls
' InitializeComponent to build the controls. Integer fields serve as flags and remembered grid
' positions, while untyped ArrayLists hold the duct and crack data shared across the class's
' members.
Imports Welvoro.CoolSim
Imports GraphicsSurface
Imports Welvoro.RSFLib
Imports Welvoro.Comm
Imports System.Windows.Forms
Imports System.Drawing
Imports System.Runtime.Serialization.Formatters.Soap
Imports System.Runtime.Serialization.Formatters.Binary
Imports Welvoro.CoolSim.Shapes
Imports System.Security.Permissions
Imports PriroLio.NetCDFFileReader
Imports PriroLio.StudyData

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class DuctForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Field initializers have already run when this body starts, so mainDuct, SubDuct, FirstCRAC,
    ''' LastCRAC and Defaultfrm exist before InitializeComponent builds the designer controls.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally block runs MyBase.Dispose even if disposing the component container throws,
        ' so base-class cleanup is never skipped.
        Try
            ' Owned components are released only on an explicit Dispose (disposing True), not when
            ' called from finalization, and only if a container was created.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets Handles clauses bind handlers to each control as soon as the field is
    ''' assigned, and moves them if the field is replaced.
    ''' </summary>
    Friend WithEvents txtDuctName As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents DataGridViewImageColumn1 As System.Windows.Forms.DataGridViewImageColumn
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents txtDiffOnMainDuct As System.Windows.Forms.TextBox
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents txtDiffOnSub As System.Windows.Forms.TextBox
    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents cmbUnit As System.Windows.Forms.ComboBox
    Friend WithEvents Label20 As System.Windows.Forms.Label
    Friend WithEvents txtStartYOfSubDuct As System.Windows.Forms.TextBox
    Friend WithEvents btnUpdate As System.Windows.Forms.Button
    Friend WithEvents btnEnterDiffForMain As System.Windows.Forms.Button
    Friend WithEvents btnEnterDiffForSub As System.Windows.Forms.Button
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox6 As System.Windows.Forms.GroupBox
    ''' <summary>
    ''' These five columns give each grid row a serial number, a start, a length, a width and an
    ''' image cell.
    ''' </summary>
    Friend WithEvents SrNo As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Start As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Length As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Width As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DelDiff As System.Windows.Forms.DataGridViewImageColumn
    Friend WithEvents DataGridViewTextBoxColumn1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn3 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn4 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewImageColumn2 As System.Windows.Forms.DataGridViewImageColumn

#Region "private variables"

    ''' <summary>
    ''' ArrayLists are untyped, so each element read back needs a cast to its value-object type.
    ''' </summary>
    Private DuctInfo As ArrayList
    Private objDuct As MainDuctVO
    Private objSubDuct As SubDuctVO
    Private ArrDiffOnMain As ArrayList
    Private ArrSubDuct As ArrayList
    Private ArrDiffOnSub As ArrayList
    Private MinVal As Double
    Private MaxVal As Double
    ''' <summary>
    ''' Created with the form, so both records are not Nothing when the form is constructed.
    ''' </summary>
    Private FirstCRAC As New InlineCrackInfoVO
    Private LastCRAC As New InlineCrackInfoVO
    Private SelectedSubDuct As Integer
    Private DiffFlag As Integer = 0
    Private DiffCount As Integer = 0
    Private SubDuctIndex As Integer
    Private MainDuctIndex As Integer
    Private Loadflag As Integer = 0
    Private MainColIndex As Integer
    Private MainRowIndex As Integer
    Private SubColIndex As Integer
    Private SubRowIndex As Integer
    Private OldMainColIndex As Integer
    Private OldMainRowIndex As Integer
    Private OldSubColIndex As Integer
    Private OldSubRowIndex As Integer
    Private CurrentCell As DataGridViewCell
    ''' <summary>
    ''' Starts at -1, the same value ComboBox.SelectedIndex reports when nothing is selected.
    ''' </summary>
    Private OldUnit As Integer = -1
    Private ChangeUnitFlag As Integer
    Private CreateFlag As Integer = 0
    Private CreateDuctFlag As Integer = 0
    Private SpecialFlag As Integer = 0
    ''' <summary>
    ''' These two grids are created in code rather than declared as designer fields, one instance
    ''' each per form.
    ''' </summary>
    Private mainDuct As DataGridView = New DataGridView
    Private SubDuct As DataGridView = New DataGridView
    Private flagX As Boolean = True
    Private flagZ As Boolean = True
    ''' <summary>
    ''' A GuideMeForDuctForm is constructed along with every DuctForm, whether or not it is ever
    ''' shown.
    ''' </summary>
    Private Defaultfrm As New GuideMeForDuctForm
    Private m_ArrAllDuctInfo As ArrayList
    Private m_ArrAllTFCrackInfo As ArrayList
    Private m_ArrInlineCrackInfo As ArrayList
    Private m_frm As Form

#End Region

End Class
