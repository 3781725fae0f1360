' Declares a form whose load and closing handlers are empty, so neither event runs custom code.
Imports System.ComponentModel

Public Class CoolSimNavForm

    Private Sub Form29_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub

    Private Sub Form29_Closing(ByVal sender As Object, ByVal e As CancelEventArgs) Handles Me.Closing

    End Sub
End Class
