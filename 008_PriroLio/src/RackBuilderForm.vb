Option Explicit On
Imports System
Imports System.Drawing.Printing
Imports System.Data.Odbc
Imports Microsoft.VisualBasic
Imports Microsoft.Win32
Imports System.Security.Permissions
Imports System.Collections
Imports System.ComponentModel
Imports System.Windows.Forms
Imports System.Type

Imports Welvoro.Comm
Imports Welvoro.CoolSim.Thermal
Imports Welvoro.CoolSim

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class RackBuilderForm
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Declares the controls and working state of a Windows form. The controls are Friend
    ''' WithEvents fields, so a handler bound to one of them with a Handles clause is detached and
    ''' reattached whenever that field is assigned a different control. None of the state fields has
    ''' an initializer, so the integers start at zero and the object references and arrays start as
    ''' Nothing until other code assigns them.
    ''' </summary>
    Friend WithEvents cmbIndHeatLoadUnit As System.Windows.Forms.ComboBox
    Friend WithEvents txtIndFlowRate As System.Windows.Forms.TextBox
    Friend WithEvents cmbIndFlowRateUnit As System.Windows.Forms.ComboBox
    Friend WithEvents Label34 As System.Windows.Forms.Label
    Friend WithEvents txtIndTempRise As System.Windows.Forms.TextBox
    Friend WithEvents Label35 As System.Windows.Forms.Label
    Friend WithEvents cmbIndTempRiseUnit As System.Windows.Forms.ComboBox
    Friend WithEvents cmbThermalSpeForInd As System.Windows.Forms.ComboBox
    Friend WithEvents Label36 As System.Windows.Forms.Label
    Friend WithEvents btnEstimate As System.Windows.Forms.Button
    Friend WithEvents btnUpdate As System.Windows.Forms.Button
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents txtType As System.Windows.Forms.TextBox
    Friend WithEvents Label38 As System.Windows.Forms.Label
    Friend WithEvents cmbMake As System.Windows.Forms.ComboBox
    Friend WithEvents tabControlList As System.Windows.Forms.TabControl
    Friend WithEvents TabPageServers As System.Windows.Forms.TabPage
    Friend WithEvents TabPageBlank As System.Windows.Forms.TabPage
    Friend WithEvents pnlBlank As System.Windows.Forms.Panel
    Friend WithEvents TabPageGap As System.Windows.Forms.TabPage
    Friend WithEvents pnlGap As System.Windows.Forms.Panel
    Friend WithEvents btnDelete As System.Windows.Forms.Button
    Friend WithEvents btnIndEstimate As System.Windows.Forms.Button
    Friend WithEvents txt1 As System.Windows.Forms.TextBox
    Friend WithEvents pnlOut As System.Windows.Forms.Panel
    Friend WithEvents rbtTotRackSummary As System.Windows.Forms.RadioButton
    Friend WithEvents rbtRackSummary As System.Windows.Forms.RadioButton
    Friend WithEvents grbrackSummary As System.Windows.Forms.GroupBox
    Friend WithEvents txtColFlowRate As System.Windows.Forms.TextBox
    Friend WithEvents cmbColFlowRateUnit As System.Windows.Forms.ComboBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents txtColHeatLoad As System.Windows.Forms.TextBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents cmbColHeatLoadUnit As System.Windows.Forms.ComboBox
    Friend WithEvents txtColServers As System.Windows.Forms.TextBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents txtDerating As System.Windows.Forms.TextBox
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents btnHelp As System.Windows.Forms.Button
    Friend WithEvents btnGuideMe As System.Windows.Forms.Button
    Friend WithEvents lblmsg As System.Windows.Forms.Label

    ''' <summary>
    ''' Both Label fields start as Nothing, so code that reads them before assigning them must test
    ''' for Nothing to avoid a NullReferenceException.
    ''' </summary>
    Private objLable As Label
    Private OldLable As Label
    Private path_lib As String
    Private m_ObjRackBuilder As RackBuilderVO

    ''' <summary>
    ''' ArrayList holds its items as Object, so values read back from ArrServerInRack and
    ''' DelServerList must be cast to their real type before their members can be used with type
    ''' checking.
    ''' </summary>
    Private ArrServerInRack As ArrayList
    Private DelServerList As ArrayList
    Private objButton As Button
    Private objRack As RackBuilderVO
    ''' <summary>
    ''' TotSize is declared without bounds, so it is Nothing and any index access throws until a
    ''' ReDim gives it a size.
    ''' </summary>
    Private TotSize() As Integer
    Private LastIndex As Integer
    ''' <summary>
    ''' One rack unit is 1.75 inches under the common rack standard. Because this is a Public Const,
    ''' its value is compiled into any other assembly that reads it, so a change reaches those
    ''' assemblies only after they are rebuilt.
    ''' </summary>
    Public Const Usize As Double = 1.75
    ''' <summary>
    ''' These index fields all default to zero, which is also the first valid index of an array or a
    ''' ComboBox list, so a value of zero alone cannot show whether an index was ever set.
    ''' </summary>
    Private HeatIndex As Integer
    Private FlowIndex As Integer
    Private TempriseIndex As Integer
    Private IndHeatIndex As Integer
    Private IndFlowIndex As Integer
    Private IndTempriseIndex As Integer
    Private TotHeatIndex As Integer
    Private TotFlowIndex As Integer
    ''' <summary>
    ''' Dim at class level declares a private field, the same as Private, so these three TabPage
    ''' references are visible only inside this class and start as Nothing.
    ''' </summary>
    Dim TempTab0 As TabPage
    Dim TempTab1 As TabPage
    Dim TempTab2 As TabPage
    Private RackIndex As Integer
    Private RackName As String
    Private IndFlag As Integer
    ''' <summary>
    ''' RackServers has no bounds until a ReDim sizes it, so reading it first throws a
    ''' NullReferenceException.
    ''' </summary>
    Private RackServers() As Integer
    ''' <summary>
    ''' RackHeatLoad and RackFlowRate are two-dimensional. ReDim Preserve can resize only their last
    ''' dimension, so growing the first dimension means losing the stored values.
    ''' </summary>
    Private RackHeatLoad(,) As Double
    Private RackFlowRate(,) As Double

    ''' <summary>
    ''' m_ArrAllRackInfo is untyped like the other ArrayList fields, so each item needs a cast when
    ''' it is read.
    ''' </summary>
    Private m_ArrAllRackInfo As ArrayList
    Private m_frm As Form
    Private m_RBFlag As Integer

End Class
