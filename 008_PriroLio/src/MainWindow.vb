' Reveals the object-creation controls on the form when this handler runs, preselects the first
' object type, and shows the room tabs only when a form-level flag is set.
Imports System
Imports System.ComponentModel
Imports System.Drawing
Imports System.Windows.Forms

Imports Welvoro.CoolSim
Imports RSFLib
Imports Welvoro.Comm
Imports Welvoro.Comm.Gui
Imports Welvoro.Comm.Graphics
Imports System.Runtime.Serialization.Formatters.Soap
Imports System.Runtime.Serialization.Formatters


Partial Public Class MainWindow
    Inherits Form




#Region " Windows Form Designer generated code "

    Friend WithEvents createPanel As System.Windows.Forms.Panel
	Friend WithEvents objTypesCreate As System.Windows.Forms.ComboBox
	Friend WithEvents createobjBttn As System.Windows.Forms.Button
	Friend WithEvents bttnSaveasDef As System.Windows.Forms.Button
	Friend WithEvents roomTabcontrol As System.Windows.Forms.TabControl


#End Region

	''' <summary>
	''' Decides whether the handler also reveals the room tab control; it starts as False.
	''' </summary>
	Dim flag As Boolean
	Private Sub createBttn_CheckedChanged_2(ByVal sender As System.Object, ByVal e As System.EventArgs)

		createPanel.Visible = True
		objTypesCreate.Visible = True
		' Needs at least one item in the list, since Items(0) throws when the list is empty.
		objTypesCreate.Text = CStr(objTypesCreate.Items(0))
		createobjBttn.Visible = True
		bttnSaveasDef.Visible = True

		If flag Then
			roomTabcontrol.Visible = True
		End If


	End Sub

End Class
