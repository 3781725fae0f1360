' Holds the instance state of a Windows Forms form and sets up and tears down the form. Field
' initializers create empty lists, server and rack objects, a tooltip and spare controls, and zero
' most counters. The constructor then builds the designer-created controls. Dispose releases the
' component container before the base form cleans up.
Imports System.ComponentModel
Imports Welvoro.CoolSim
Imports GraphicObjects
Imports System.Drawing.Drawing2D
Imports System.Data.SqlClient
Imports System.Runtime.Serialization.Formatters.Soap
Imports GraphicsSurface
Imports Welvoro.Comm.Gui.Common
Imports Welvoro.Comm.Gui.ColorControls
Imports Welvoro.Comm.Gui.Comm
Imports Welvoro.Comm.Gui.DB
Imports Welvoro.Comm.Gui.Editors
Imports Welvoro.Comm.Gui.Math
Imports Welvoro.Comm.Gui.Menu
Imports Welvoro.Comm.Gui.SelectControls
Imports Welvoro.Comm.Gui.ListControls
Imports Welvoro.Comm.Gui.Tree
Imports Welvoro.Comm.Gui.Windows
Imports Welvoro.Comm.Math
Imports Welvoro.Comm.Utilities
Imports Welvoro.Comm.Rtp
Imports Welvoro.Comm.Graphics
Imports Welvoro.Comm.Gui.Dialogs
Imports Welvoro.Comm.Schematics
Imports Welvoro.Comm.Gui.ViewControls
Imports Welvoro.Comm.CommHttp

Partial Public Class RackBuilderForm
    Inherits Form

	Dim objServer As ServerVO = New ServerVO()
	Private toolTip1 As ToolTip = New ToolTip()
	Private top1 As Integer = 0
	Private Hgh As Integer = 0
	
	Private libstr As String = ""
	Private delLbl As Label = New Label
	Private ArrServerFromLib As ArrayList = New ArrayList
	Private RackNames As ArrayList = New ArrayList
	Private TotNoOfServers As Integer = 0
	Private OldButton As Button = New Button
	Private delBtn As Button = New Button
	Private StartLoc As Integer = 0
	Private EndLoc As Integer = 0
	Private index As Integer = 0
	''' <summary>
	''' These three counters start at 1, unlike the other integer fields, which start at 0.
	''' </summary>
	Private x As Integer = 1, g As Integer = 1, b As Integer = 1
	Private ServCount As Integer = 0
    Private AddToLibFlag As Integer = 0
	Private objLibServ As ServerVO = New ServerVO
    Private LoadFlag As Integer = 0
    Private TempRack0 As RackBuilderVO = New RackBuilderVO
	Private MaxRackSize As Integer = 0
	Private BlankCnt As Integer = 0
	Private GapCnt As Integer = 0
	Private col As Integer = 0
	''' <summary>
	''' This flag starts set (1), while CheckFlag and the others start cleared.
	''' </summary>
	Private SetDefaultFlag As Integer = 1
	Private CheckFlag As Integer = 0
	Private Selected As Integer = 0
	Private FirstTime As Integer = 0

	''' <summary>
	''' Field initializers have already run when InitializeComponent is called, so every object
	''' field is non-null by then.
	''' </summary>
	Public Sub New()
		InitializeComponent()
	End Sub

	<System.Diagnostics.DebuggerNonUserCode()>
	Protected Overrides Sub Dispose(ByVal disposing As Boolean)
		' Components are disposed only when disposing is True, meaning an explicit Dispose call,
		' not finalization. The Finally block still runs the base Dispose if that call throws.
		Try
			If disposing AndAlso components IsNot Nothing Then components.Dispose()
		Finally
			MyBase.Dispose(disposing)
		End Try
	End Sub
End Class
