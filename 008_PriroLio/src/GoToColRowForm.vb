''' <summary>
''' Modal dialog whose two buttons set DialogResult to OK or Cancel; assigning DialogResult closes a
''' form shown with ShowDialog and returns that value.
''' </summary>
Public Class GoToColRowForm

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    Private Sub appBttn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles appBttn.Click
        Me.DialogResult() = System.Windows.Forms.DialogResult.OK
    End Sub

    Private Sub canBttn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles canBttn.Click
        Me.DialogResult() = System.Windows.Forms.DialogResult.Cancel
    End Sub
End Class
