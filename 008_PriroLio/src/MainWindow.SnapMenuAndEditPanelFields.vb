' Declares part of the main form's control fields: menu items, labels, a panel, a tab page, a text
' box and a combo box. Each is declared WithEvents, so any method in the class with a Handles
' clause naming one of these fields is attached to that control's events when the field is
' assigned, and detached when the field is replaced.
Option Strict On


Imports System.Math
Imports System
Imports System.Windows.Forms
Imports System.Xml.XPath
Imports System.Data.OleDb
Imports Microsoft.Win32
Imports CoolSim.ManipulatorTree
Imports Welvoro.FileVersioning
Imports Welvoro.MultiThreading
Imports Welvoro.Units
Imports Welvoro.Tpc
Imports Welvoro.RteAdoNet
Imports Welvoro.ReportUtilities
Imports Welvoro.ReportWriter
Imports Welvoro.CoolSim
Imports Welvoro.CoolSim.Functions
Imports Welvoro.WelvoroLinq
Imports Welvoro.Physics
Imports GraphicObjects
Imports Welvoro.LinqFileLib
Imports PriroLio.BaseUtils
Imports PriroLio.Methods
Imports PriroLio.PipeSystem3D.Piping.PipeUtils
Imports PriroLio.PipeSystem3D.Piping
Imports PriroLio.Geometry3D
Imports PriroLio.Data.DBConnection
Imports PriroLio.Plots
Imports Welvoro.CoolSimLib

Partial Public Class MainWindow
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Friend lets any code in the same assembly reach these controls, not only this form.
    ''' </summary>
    Friend WithEvents MenuItem32 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem33 As System.Windows.Forms.MenuItem
    Friend WithEvents editcyVertPanel As System.Windows.Forms.Panel
    Friend WithEvents Label147 As System.Windows.Forms.Label
    Friend WithEvents Label149 As System.Windows.Forms.Label
    Friend WithEvents Label150 As System.Windows.Forms.Label
    Friend WithEvents Label151 As System.Windows.Forms.Label
    Friend WithEvents Label148 As System.Windows.Forms.Label
    Friend WithEvents loadinAirPak As System.Windows.Forms.MenuItem
    Friend WithEvents snapValue As System.Windows.Forms.MenuItem
    Friend WithEvents tileSize As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem26 As System.Windows.Forms.MenuItem
    Friend WithEvents Label223 As System.Windows.Forms.Label
    ''' <summary>
    ''' Declaring a field creates no control, so each of these stays Nothing until assigned, and
    ''' using it earlier throws a NullReferenceException.
    ''' </summary>
    Friend WithEvents editRackGeometry As System.Windows.Forms.TabPage
    Friend WithEvents vertHghLabel As System.Windows.Forms.Label
    Friend WithEvents TextBox2 As System.Windows.Forms.TextBox
    Friend WithEvents ComboBox7 As System.Windows.Forms.ComboBox
End Class
