' Dismisses the form as cancelled when its cancel button is clicked.
Imports Welvoro.CoolSim
Imports Welvoro.CoolSim.Online

Partial Public Class CRACPerformDataForm
    Inherits System.Windows.Forms.Form

	Private Sub cancelBttn_Click(ByVal sender As Object, ByVal e As System.EventArgs)		Handles cancelBttn.Click
		' On a form shown by ShowDialog, setting DialogResult closes it and returns Cancel.
		Me.DialogResult = DialogResult.Cancel
	End Sub


End Class
