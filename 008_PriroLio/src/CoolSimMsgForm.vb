''' <summary>
''' Closes the message form when its OK button is clicked.
''' </summary>
Public Class CoolSimMsgForm

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Me.Close()
    End Sub
End Class
