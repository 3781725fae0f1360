' Clears the showtext display and resets its alignment to top-left when the pointer leaves
' DesignSurface1, unless pan is set.
Option Strict Off
Option Explicit On

Imports System.Data.SqlClient

Imports GraphicsSurface
Imports GraphicObjects

Imports Welvoro.RSFLib
Imports Welvoro.CoolSim

Imports GotDotNet.Controls
Imports Welvoro.Comm.Graphics
Imports Welvoro.Comm.Gui
Imports Welvoro.Comm
Imports PriroLio.MathParserTK

Imports Welvoro.ProcData
Imports Welvoro.Control.Plc
Imports System.Drawing.Drawing2D

Partial Public Class MainWindow
    Inherits System.Windows.Forms.Form

#Region " PRIVATE MEMBERS "

#End Region

#Region " HELPER METHODS "

    Private Sub designsurface1_mouseleave(ByVal sender As Object, ByVal e As EventArgs) Handles DesignSurface1.MouseLeave
        ' While pan is True, the current text is kept on screen.
        If Not pan Then
            Me.showtext.Text = Nothing
            ' Alignment is reset together with the text, so later text does not keep an earlier
            ' alignment.
            Me.showtext.TextAlign = System.Drawing.ContentAlignment.TopLeft
        End If
    End Sub

    Private Sub designsurface1_DragLeave(ByVal sender As Object, ByVal e As EventArgs) Handles DesignSurface1.DragLeave

    End Sub

#End Region

End Class
