Option Strict Off
Imports System
Imports System.Math
Imports System.Drawing.Drawing2D
Imports System.Windows.Forms
Imports System.Data.OleDb
Imports Microsoft.Win32
Imports System.Runtime.Serialization.Formatters.Binary
Imports Welvoro.RSFLib
Imports Welvoro.CoolSim
Imports Welvoro.Comm
Imports Welvoro.Comm.Gui

Partial Public Class MainWindow
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Объемный коэф-т подачи компрессора в зависимости от относительного давления
    ''' </summary>
    ''' <param name="Area">отношение внешнего давления к внутреннему</param>
    Private Function CalXCoeffQ(ByVal Area As Double) As Double
        ' If anything throws, the empty Catch falls through and the function returns its default
        ' of 0.
        Try
            ' Area = 0.5 gives about 4.37; Area = 1 gives 0.
            Return 1.0 / (Area * Area) * (0.707 * (1.0 - Area) ^ (3.0 / 8.0) + 1.0 - Area) ^ 2.0
        Catch ex As Exception
        End Try
    End Function
End Class
