' Handles the crack editing controls on the main window. When a unit selector changes for a
' selected "CRAC" object, the matching value of crackObject(Crac_id) is re-expressed in the new
' unit and its text box is refreshed. When the status or vane flow selector changes, that entry's
' drawn shapes are removed and recentCrackUpdate is called with the object's position. Each
' non-empty handler does nothing without a selection on DesignSurface1, and relies on Crac_id
' already indexing the selected crack.
Imports System.Drawing.Drawing2D
Imports System.Data.OleDb
Imports System.Drawing.Printing

Partial Public Class MainWindow
	Inherits System.Windows.Forms.Form

	Private Sub Label58_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label58.Click

	End Sub

	Private Sub editCrackXUnit_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles editCrackXUnit.SelectedIndexChanged
		If Not DesignSurface1.SelectedObject Is Nothing Then
			If DesignSurface1.SelectedObject.Type = "CRAC" Then
				' The stored X and its old unit index go to returntofeetindex, and that result
				' goes with the new index to returnUsingUnit; Xunit is replaced only afterwards,
				' since overwriting it first would convert from the wrong unit.
				crackObject(Crac_id).XPos = returnUsingUnit(returntofeetindex(crackObject(Crac_id).XPos, crackObject(Crac_id).Xunit), editCrackXUnit.SelectedIndex)
				crackObject(Crac_id).Xunit = editCrackXUnit.SelectedIndex
				' Only the displayed text is rounded to four decimals, e.g. 3.2808399 shows as
				' 3.2808, while XPos keeps full precision.
				editCrackXInput.Text = Math.Round(crackObject(Crac_id).XPos, 4)

			End If
		End If
	End Sub

	Private Sub editCrackYUnit_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles editCrackYUnit.SelectedIndexChanged
		If Not DesignSurface1.SelectedObject Is Nothing Then
			If DesignSurface1.SelectedObject.Type = "CRAC" Then
				' Same order as the X handler: Yunit must be read before it is replaced.
				crackObject(Crac_id).YPos = returnUsingUnit(returntofeetindex(crackObject(Crac_id).YPos, crackObject(Crac_id).Yunit), editCrackYUnit.SelectedIndex)
				crackObject(Crac_id).Yunit = editCrackYUnit.SelectedIndex
				editCrackYInput.Text = Math.Round(crackObject(Crac_id).YPos, 4)
			End If
		End If
	End Sub

	Private Sub editCracklenUnit_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles editCracklenUnit.SelectedIndexChanged
		If Not DesignSurface1.SelectedObject Is Nothing Then
			If DesignSurface1.SelectedObject.Type = "CRAC" Then
				' Unlike position and height, Len itself is not rewritten here; only lenUnit and
				' the displayed text change.
				crackObject(Crac_id).lenUnit = editCracklenUnit.SelectedIndex
				' Len divided by convertGraphLength is treated as unit index 0, so the text is
				' always rebuilt from the stored length rather than the previous display, and
				' repeated unit switches do not compound rounding.
				editCrackLenInput.Text = Math.Round(returnUsingUnit(returntofeetindex(((crackObject(Crac_id).Len) / convertGraphLength), 0), editCracklenUnit.SelectedIndex), 4)
			End If
		End If
	End Sub

	Private Sub editCrackWidUnit_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles editCrackWidUnit.SelectedIndexChanged
		If Not DesignSurface1.SelectedObject Is Nothing Then
			If DesignSurface1.SelectedObject.Type = "CRAC" Then
				crackObject(Crac_id).widUnit = editCrackWidUnit.SelectedIndex
				' Wid is handled like Len: it stays as stored and only the text is recomputed for
				' the new unit.
				editCrackWidInput.Text = Math.Round(returnUsingUnit(returntofeetindex(((crackObject(Crac_id).Wid) / convertGraphLength), 0), editCrackWidUnit.SelectedIndex), 4)
			End If
		End If
	End Sub

	Private Sub editCrackHghUnit_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles editCrackHghUnit.SelectedIndexChanged
		If Not DesignSurface1.SelectedObject Is Nothing Then
			If DesignSurface1.SelectedObject.Type = "CRAC" Then
				' Height is converted in place like position, so hghUnit must still hold the old
				' index here.
				crackObject(Crac_id).Hgh = returnUsingUnit(returntofeetindex(crackObject(Crac_id).Hgh, crackObject(Crac_id).hghUnit), editCrackHghUnit.SelectedIndex)
				crackObject(Crac_id).hghUnit = editCrackHghUnit.SelectedIndex
				editCrackHghInput.Text = Math.Round(crackObject(Crac_id).Hgh, 4)
			End If
		End If
	End Sub

	Private Sub editCrackStatus_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles editCrackStatus.SelectedIndexChanged
		If Not DesignSurface1.SelectedObject Is Nothing Then
			Dim clickPointx As Double
			Dim clickPointy As Double
			' Converts surface coordinates relative to the origin: with X = 250, Origin_x = 50 and
			' convertGraphLength = 20, clickPointx is 10.
			clickPointx = (DesignSurface1.SelectedObject.X - Origin_x) / convertGraphLength
			clickPointy = (DesignSurface1.SelectedObject.Y - Origin_y) / convertGraphLength
			editVaneCheck.Checked = crackObject(Crac_id).turningVane
			' Each of the four attached shapes is removed only when present, so entries lacking
			' some of them pass through before recentCrackUpdate runs.
			If Not crackObject(Crac_id).statObject Is Nothing Then
				DesignSurface1.DeleteObject(crackObject(Crac_id).statObject)
			End If
			If Not crackObject(Crac_id).dirObject Is Nothing Then
				DesignSurface1.DeleteObject(crackObject(Crac_id).dirObject)
			End If
			If Not crackObject(Crac_id).recObject Is Nothing Then
				DesignSurface1.DeleteObject(crackObject(Crac_id).recObject)
			End If
			If Not crackObject(Crac_id).makeText Is Nothing Then
				DesignSurface1.DeleteObject(crackObject(Crac_id).makeText)
			End If
			recentCrackUpdate(clickPointx, clickPointy)
		End If
	End Sub

	Private Sub SaveBttn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

	End Sub

	Private Sub Label129_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

	End Sub

	Private Sub editVaneCurveFlow_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles editVaneCurveFlow.SelectedIndexChanged
		If Not DesignSurface1.SelectedObject Is Nothing Then
			If DesignSurface1.SelectedObject.Type = "CRAC" Then
				Dim clickPointx As Double
				Dim clickPointy As Double
				' Same point calculation and shape removal as the status handler, but only for a
				' CRAC selection and without resyncing the vane checkbox.
				clickPointx = (DesignSurface1.SelectedObject.X - Origin_x) / convertGraphLength
				clickPointy = (DesignSurface1.SelectedObject.Y - Origin_y) / convertGraphLength
				If Not crackObject(Crac_id).statObject Is Nothing Then
					DesignSurface1.DeleteObject(crackObject(Crac_id).statObject)
				End If
				If Not crackObject(Crac_id).dirObject Is Nothing Then
					DesignSurface1.DeleteObject(crackObject(Crac_id).dirObject)
				End If
				If Not crackObject(Crac_id).recObject Is Nothing Then
					DesignSurface1.DeleteObject(crackObject(Crac_id).recObject)
				End If
				If Not crackObject(Crac_id).makeText Is Nothing Then
					DesignSurface1.DeleteObject(crackObject(Crac_id).makeText)
				End If
				recentCrackUpdate(clickPointx, clickPointy)
			End If
		End If
	End Sub

End Class
