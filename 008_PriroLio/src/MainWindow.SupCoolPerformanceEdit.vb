' Handlers for a supply-cooler object and a crack object on the design surface: editing the
' cooler's performance curve in a modal dialog, switching the cooler between one shared setting
' and per-element data points, showing one element's values and outline, and toggling a crack
' option. All cooler handlers work on SupCoolobject(SupCool_id) and only act while DesignSurface1
' has a selected object. ModeModule.dis_mode1 and dis_mode2 decide what an edit does. With both at
' 0 the edit applies at once. With dis_mode1 at 0 and dis_mode2 nonzero the user is asked to save
' a new model: OK applies the edit and runs save-as, and Cancel returns to the room view with
' dis_mode2 set to 1. With dis_mode1 at 1 the edit applies after that check.
Imports Welvoro.Coolsim
Imports System.Drawing.Printing
Imports System.Drawing
Imports Welvoro.Comm
Imports PriroLio.GraphicObjects

Partial Public Class MainWindow
	Inherits System.Windows.Forms.Form

	''' <summary>
	''' Outline graphic on the design surface that editSupindNum_SelectedIndexChanged deletes and
	''' sets to Nothing whenever the data-point choice changes.
	''' </summary>
	Private dummysupcool2 As GraphicObject


#Region "    --- obj of Sup Cooling Performance window --- "


	''' <summary>
	''' Stages the cooler's performance curve in shared modules, shows PerformanceDataForm modally
	''' and, if the user confirms with OK, applies the curve through changePerformdataForSupCool,
	''' subject to the dis_mode checks.
	''' </summary>
	Private Sub editSupCoolPerfBttn_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles editSupCoolPerfBttn.Click
		If Not DesignSurface1.SelectedObject Is Nothing Then

			' The scalar curve settings are copied into SupCoolSpeciModule before the dialog
			' opens.
			SupCoolSpeciModule.supdatanum = SupCoolobject(SupCool_id).pcurve.num
			SupCoolSpeciModule.supmethod = SupCoolobject(SupCool_id).pcurve.method
			SupCoolSpeciModule.supflowRate = SupCoolobject(SupCool_id).pcurve.flowRate
			SupCoolSpeciModule.supflowRateUnit = SupCoolobject(SupCool_id).pcurve.flowRateUnit
			SupCoolSpeciModule.suptstat = SupCoolobject(SupCool_id).pcurve.tstat
			SupCoolSpeciModule.suptstatu = SupCoolobject(SupCool_id).pcurve.tstatu
			SupCoolSpeciModule.supretu = SupCoolobject(SupCool_id).pcurve.retu
			SupCoolSpeciModule.suptempu = SupCoolobject(SupCool_id).pcurve.tempu
			SupCoolSpeciModule.supdropu = SupCoolobject(SupCool_id).pcurve.dropu
			SupCoolSpeciModule.supheatu = SupCoolobject(SupCool_id).pcurve.heatu
			SupCoolSpeciModule.supcool = SupCoolobject(SupCool_id).pcurve.libcool
			SupCoolSpeciModule.supsuptemp = SupCoolobject(SupCool_id).pcurve.libsuptemp
			SupCoolSpeciModule.suptempdrop = SupCoolobject(SupCool_id).pcurve.libtempdrop

			' The ReDim upper bound is supdatanum, so each array gets one slot more than the loop
			' fills. For example, supdatanum = 5 gives indices 0..5, and the loop writes 0..4.
			ReDim SupCoolSpeciModule.supdata1(SupCoolSpeciModule.supdatanum)
			ReDim SupCoolSpeciModule.supdata2(SupCoolSpeciModule.supdatanum)
			ReDim SupCoolSpeciModule.supdata3(SupCoolSpeciModule.supdatanum)
			ReDim SupCoolSpeciModule.supdata4(SupCoolSpeciModule.supdatanum)
			ReDim SupCoolSpeciModule.supdata5(SupCoolSpeciModule.supdatanum)
			ReDim SupCoolSpeciModule.supatu(SupCoolSpeciModule.supdatanum)
			ReDim SupCoolSpeciModule.suphru(SupCoolSpeciModule.supdatanum)
			ReDim SupCoolSpeciModule.supstu(SupCoolSpeciModule.supdatanum)
			ReDim SupCoolSpeciModule.suptdu(SupCoolSpeciModule.supdatanum)

			' SupCoolUpdateModule gets its own count and a second copy of data3 to data5. These
			' copies are separate from the SupCoolSpeciModule arrays.
			SupCoolUpdateModule.supnum = SupCoolSpeciModule.supdatanum
			ReDim SupCoolUpdateModule.supdata3(SupCoolSpeciModule.supdatanum)
			ReDim SupCoolUpdateModule.supdata4(SupCoolSpeciModule.supdatanum)
			ReDim SupCoolUpdateModule.supdata5(SupCoolSpeciModule.supdatanum)
			For i As Integer = 0 To SupCoolSpeciModule.supdatanum - 1
				SupCoolSpeciModule.supdata1(i) = SupCoolobject(SupCool_id).pcurve.data1(i)
				SupCoolSpeciModule.supdata2(i) = SupCoolobject(SupCool_id).pcurve.data2(i)
				SupCoolSpeciModule.supdata3(i) = SupCoolobject(SupCool_id).pcurve.data3(i)
				SupCoolSpeciModule.supdata4(i) = SupCoolobject(SupCool_id).pcurve.data4(i)
				SupCoolSpeciModule.supdata5(i) = SupCoolobject(SupCool_id).pcurve.data5(i)
				SupCoolSpeciModule.supatu(i) = SupCoolobject(SupCool_id).pcurve.atu(i)
				SupCoolUpdateModule.supdata3(i) = SupCoolobject(SupCool_id).pcurve.data3(i)
				SupCoolUpdateModule.supdata4(i) = SupCoolobject(SupCool_id).pcurve.data4(i)
				SupCoolUpdateModule.supdata5(i) = SupCoolobject(SupCool_id).pcurve.data5(i)
				' Only the unit array that matches method 0, 1 or 2 is filled. The other two keep
				' the default values from the ReDim above.
				If SupCoolSpeciModule.supmethod = 0 Then
					SupCoolSpeciModule.suphru(i) = SupCoolobject(SupCool_id).pcurve.hru(i)
				End If
				If SupCoolSpeciModule.supmethod = 1 Then
					SupCoolSpeciModule.supstu(i) = SupCoolobject(SupCool_id).pcurve.stu(i)
				End If
				If SupCoolSpeciModule.supmethod = 2 Then
					SupCoolSpeciModule.suptdu(i) = SupCoolobject(SupCool_id).pcurve.tdu(i)
				End If
			Next
			' The form is created before SetPcurveforSupcool runs and before make and model are
			' staged. It reads nothing until ShowDialog below.
			Dim PerformanceDataFormObj As New PerformanceDataForm

			SetPcurveforSupcool()

			EditSupCoolModule.SupCoolMake = SupCoolobject(SupCool_id).make
			EditSupCoolModule.SupCoolModel = SupCoolobject(SupCool_id).model

			' Any result other than OK leaves the cooler unchanged and exits.
			If PerformanceDataFormObj.ShowDialog = DialogResult.OK Then

				If ModeModule.dis_mode1 = 0 Then
					If ModeModule.dis_mode2 = 0 Then

						changePerformdataForSupCool()
						Exit Sub

					Else

						' If checkPerformDiffForSupCool returns False, dis_mode1 stays 0. The step
						' after this block is then skipped, and the dialog's result is not
						' applied.
						If checkPerformDiffForSupCool() Then
							Dim result As Integer = MsgBox("The model is modified, do you want to save the new model?", MsgBoxStyle.OkCancel, "CoolSim")
							If result = MsgBoxResult.Ok Then
								changePerformdataForSupCool()
								ModeModule.dis_mode2 = 2
								ModeModule.dis_mode1 = 1
								' fname is captured before save-as so the code can tell afterwards
								' whether the save picked a new file name.
								Dim tempname As String = fname

								' saveAsMenu_Click runs with nothing selected and with SimName and
								' SimLoc empty.
								DesignSurface1.SelectedObject = Nothing
								SimName = ""
								SimLoc = ""
								saveAsMenu_Click(sender, e)

								' After the save, the room becomes the selection, only the room
								' tab stays visible and editPanel is hidden.
								DesignSurface1.SelectedObject = roomGraphicobject


								editSupCoolTabControl.Visible = False
								editblockTabControl.Visible = False
								editbaffleTabControl.Visible = False
								editTileTabControl.Visible = False
								editRackTabControl.Visible = False
								editCableTabcontrol.Visible = False
								editRoomTabControl.Visible = True
								editroomupdate()
								editPanel.Visible = False

								' A new file name resets both modes and the name fields. Later
								' edits in these handlers then take the direct-apply path with no
								' prompt.
								If tempname <> fname Then
									ModeModule.dis_mode2 = 0
									ModeModule.dis_mode1 = 0
									SimName = ""
									SimLoc = ""
								End If

							Else

								' On Cancel nothing is applied. Setting dis_mode2 to 1 keeps it
								' nonzero, so the next edit here prompts again.
								DesignSurface1.SelectedObject = roomGraphicobject


								editSupCoolTabControl.Visible = False
								editblockTabControl.Visible = False
								editbaffleTabControl.Visible = False
								editTileTabControl.Visible = False
								editRackTabControl.Visible = False
								editCableTabcontrol.Visible = False
								editRoomTabControl.Visible = True
								editroomupdate()

								ModeModule.dis_mode2 = 1

								Exit Sub
							End If
						End If

					End If

				End If

				' After a save-as in the branch above, dis_mode1 is already 1 when the file
				' name did not change, so changePerformdataForSupCool runs a second time here. If the
				' name changed, both modes were reset to 0 and this step is skipped.
				If ModeModule.dis_mode1 = 1 Then

					changePerformdataForSupCool()
				End If


			Else

				Exit Sub

			End If


		End If

	End Sub

#End Region


#Region "-- Sup General tab Status windows--"

	''' <summary>
	''' Switches the cooler between one shared setting and per-element data points. Checking copies
	''' element 0's values into every element. Unchecking clears the inds flag and redraws the
	''' cooler. Both directions go through the same dis_mode handling as the performance dialog.
	''' </summary>
	Private Sub editSupinds_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles editSupinds.CheckedChanged
		Dim i As Integer
		If editSupinds.Checked = True Then
			editSupindNum.Enabled = True
			' Setting SelectedIndex to 0 raises editSupindNum_SelectedIndexChanged when the index
			' actually changes. That handler exits early while nothing is selected.
			editSupindNum.SelectedIndex = 0
			If Not DesignSurface1.SelectedObject Is Nothing Then

				If ModeModule.dis_mode1 = 0 Then
					If ModeModule.dis_mode2 = 0 Then
						'when switch individual data points from false to true, 
						' copy check create to have individual data points
						If editSupinds.Checked Then
							' Selecting the cooler, keeping it in heldCooler and then clearing the
							' selection means the handlers fired by the control assignments
							' below see no selected object. The handlers shown here all return
							' early in that case.
							DesignSurface1.SelectedObject = SupCoolobject(SupCool_id).SupCoolGraphicobject
							Dim heldCooler As GraphicObject = DesignSurface1.SelectedObject
							DesignSurface1.SelectedObject = Nothing

							' Element 0's stored values are loaded into the controls. The loop
							' below then writes those same values into every element.
							editSupFlowRate.Text = SupCoolobject(SupCool_id).flowRate(0)
							editSupFlowRateUnit.SelectedIndex = SupCoolobject(SupCool_id).flowRateUnit(0)
							editSupCoolSpec.SelectedIndex = SupCoolobject(SupCool_id).coolSpec
							editSupCoolCap.Text = SupCoolobject(SupCool_id).coolCap(0)
							editSupCoolCapUnit.SelectedIndex = SupCoolobject(SupCool_id).coolCapUnit(0)
							editSupTempDrop.Text = SupCoolobject(SupCool_id).tempDrop(0)
							editSupTempDropUnit.SelectedIndex = SupCoolobject(SupCool_id).tempDropUnit(0)
							editSupSupTemp.Text = SupCoolobject(SupCool_id).supTemp(0)
							editSupSupTempUnit.SelectedIndex = SupCoolobject(SupCool_id).supTempUnit(0)

							' The second assignment overwrites the first, so the checkbox ends up
							' showing fanstatus(0). In the loop, status and fanstatus of every
							' element both take that one value.
							editsupcoolOn.Checked = SupCoolobject(SupCool_id).status(0)
							editsupcoolOn.Checked = SupCoolobject(SupCool_id).fanstatus(0)
							editsupcoolCoilStatus.Checked = SupCoolobject(SupCool_id).coilstatus(0)
							editsupcoolFanNum.SelectedIndex = SupCoolobject(SupCool_id).fan(0)

							DesignSurface1.SelectedObject = heldCooler

							' updating_obj runs after the cooler is selected again.
							updating_obj()

							' Covers elements 0..num-1. coolSpec is a single value, so writing it
							' on each pass has the same result. freq is not copied.
							For i = 0 To SupCoolobject(SupCool_id).num - 1
								SupCoolobject(SupCool_id).flowRate(i) = editSupFlowRate.Text
								SupCoolobject(SupCool_id).flowRateUnit(i) = editSupFlowRateUnit.SelectedIndex
								SupCoolobject(SupCool_id).coolSpec = Me.editSupCoolSpec.SelectedIndex
								SupCoolobject(SupCool_id).coolCap(i) = editSupCoolCap.Text
								SupCoolobject(SupCool_id).coolCapUnit(i) = editSupCoolCapUnit.SelectedIndex
								SupCoolobject(SupCool_id).tempDrop(i) = editSupTempDrop.Text
								SupCoolobject(SupCool_id).tempDropUnit(i) = editSupTempDropUnit.SelectedIndex

								SupCoolobject(SupCool_id).supTemp(i) = editSupSupTemp.Text
								SupCoolobject(SupCool_id).supTempUnit(i) = editSupSupTempUnit.SelectedIndex

								SupCoolobject(SupCool_id).status(i) = editsupcoolOn.Checked
								SupCoolobject(SupCool_id).fanstatus(i) = editsupcoolOn.Checked
								SupCoolobject(SupCool_id).coilstatus(i) = editsupcoolCoilStatus.Checked
								SupCoolobject(SupCool_id).fan(i) = editsupcoolFanNum.SelectedIndex
							Next
							' Reloads the controls and the outline for the element currently
							' picked in editSupindNum.
							editSupindNum_SelectedIndexChanged(sender, e)
						End If
						Exit Sub

					Else

						' On OK, the element copy is done before save-as, so the saved model
						' already holds the per-element values.
						Dim result As Integer = MsgBox("The model is modified, do you want to save the new model?", MsgBoxStyle.OkCancel, "CoolSim")
						If result = MsgBoxResult.Ok Then
							If editSupinds.Checked Then
								DesignSurface1.SelectedObject = SupCoolobject(SupCool_id).SupCoolGraphicobject
								Dim heldCooler As GraphicObject = DesignSurface1.SelectedObject
								DesignSurface1.SelectedObject = Nothing

								editSupFlowRate.Text = SupCoolobject(SupCool_id).flowRate(0)
								editSupFlowRateUnit.SelectedIndex = SupCoolobject(SupCool_id).flowRateUnit(0)
								editSupCoolSpec.SelectedIndex = SupCoolobject(SupCool_id).coolSpec
								editSupCoolCap.Text = SupCoolobject(SupCool_id).coolCap(0)
								editSupCoolCapUnit.SelectedIndex = SupCoolobject(SupCool_id).coolCapUnit(0)
								editSupTempDrop.Text = SupCoolobject(SupCool_id).tempDrop(0)
								editSupTempDropUnit.SelectedIndex = SupCoolobject(SupCool_id).tempDropUnit(0)
								editSupSupTemp.Text = SupCoolobject(SupCool_id).supTemp(0)
								editSupSupTempUnit.SelectedIndex = SupCoolobject(SupCool_id).supTempUnit(0)

								editsupcoolOn.Checked = SupCoolobject(SupCool_id).status(0)
								editsupcoolOn.Checked = SupCoolobject(SupCool_id).fanstatus(0)
								editsupcoolCoilStatus.Checked = SupCoolobject(SupCool_id).coilstatus(0)
								editsupcoolFanNum.SelectedIndex = SupCoolobject(SupCool_id).fan(0)

								DesignSurface1.SelectedObject = heldCooler

								updating_obj()

								For i = 0 To SupCoolobject(SupCool_id).num - 1
									SupCoolobject(SupCool_id).flowRate(i) = editSupFlowRate.Text
									SupCoolobject(SupCool_id).flowRateUnit(i) = editSupFlowRateUnit.SelectedIndex
									SupCoolobject(SupCool_id).coolSpec = Me.editSupCoolSpec.SelectedIndex
									SupCoolobject(SupCool_id).coolCap(i) = editSupCoolCap.Text
									SupCoolobject(SupCool_id).coolCapUnit(i) = editSupCoolCapUnit.SelectedIndex
									SupCoolobject(SupCool_id).tempDrop(i) = editSupTempDrop.Text
									SupCoolobject(SupCool_id).tempDropUnit(i) = editSupTempDropUnit.SelectedIndex

									SupCoolobject(SupCool_id).supTemp(i) = editSupSupTemp.Text
									SupCoolobject(SupCool_id).supTempUnit(i) = editSupSupTempUnit.SelectedIndex

									SupCoolobject(SupCool_id).status(i) = editsupcoolOn.Checked
									SupCoolobject(SupCool_id).fanstatus(i) = editsupcoolOn.Checked
									SupCoolobject(SupCool_id).coilstatus(i) = editsupcoolCoilStatus.Checked
									SupCoolobject(SupCool_id).fan(i) = editsupcoolFanNum.SelectedIndex
								Next
								editSupindNum_SelectedIndexChanged(sender, e)
							End If

							ModeModule.dis_mode2 = 2
							ModeModule.dis_mode1 = 1

							' As in the performance dialog, a changed file name after save-as
							' resets both modes and the name fields.
							Dim tempname As String = fname

							DesignSurface1.SelectedObject = Nothing
							SimName = ""
							SimLoc = ""
							saveAsMenu_Click(sender, e)

							DesignSurface1.SelectedObject = roomGraphicobject


							editCrackTabControl.Visible = False
							editblockTabControl.Visible = False
							editbaffleTabControl.Visible = False
							editTileTabControl.Visible = False
							editSupCoolTabControl.Visible = False
							editRackTabControl.Visible = False
							editCableTabcontrol.Visible = False
							editRoomTabControl.Visible = True
							editroomupdate()
							editPanel.Visible = False

							If tempname <> fname Then
								ModeModule.dis_mode2 = 0
								ModeModule.dis_mode1 = 0
								SimName = ""
								SimLoc = ""
							End If

						Else

							' On Cancel the checkbox stays checked, but no values are copied and
							' dis_mode2 becomes 1.
							DesignSurface1.SelectedObject = roomGraphicobject

							editCrackTabControl.Visible = False
							editRackTabControl.Visible = False
							editblockTabControl.Visible = False
							editbaffleTabControl.Visible = False
							editTileTabControl.Visible = False
							editSupCoolTabControl.Visible = False
							editCableTabcontrol.Visible = False
							editRoomTabControl.Visible = True
							editroomupdate()

							ModeModule.dis_mode2 = 1

							Exit Sub
						End If

					End If
				End If


				' This step also runs right after an OK save-as that kept the same file name,
				' because dis_mode1 is then 1. In that case the copy and reload happen a second
				' time.
				If ModeModule.dis_mode1 = 1 Then
					'when switch individual data points from false to true, 
					' copy check create to have individual data points
					If editSupinds.Checked Then
						DesignSurface1.SelectedObject = SupCoolobject(SupCool_id).SupCoolGraphicobject
						Dim heldCooler As GraphicObject = DesignSurface1.SelectedObject
						DesignSurface1.SelectedObject = Nothing

						editSupFlowRate.Text = SupCoolobject(SupCool_id).flowRate(0)
						editSupFlowRateUnit.SelectedIndex = SupCoolobject(SupCool_id).flowRateUnit(0)
						editSupCoolSpec.SelectedIndex = SupCoolobject(SupCool_id).coolSpec
						editSupCoolCap.Text = SupCoolobject(SupCool_id).coolCap(0)
						editSupCoolCapUnit.SelectedIndex = SupCoolobject(SupCool_id).coolCapUnit(0)
						editSupTempDrop.Text = SupCoolobject(SupCool_id).tempDrop(0)
						editSupTempDropUnit.SelectedIndex = SupCoolobject(SupCool_id).tempDropUnit(0)
						editSupSupTemp.Text = SupCoolobject(SupCool_id).supTemp(0)
						editSupSupTempUnit.SelectedIndex = SupCoolobject(SupCool_id).supTempUnit(0)

						editsupcoolOn.Checked = SupCoolobject(SupCool_id).status(0)
						editsupcoolOn.Checked = SupCoolobject(SupCool_id).fanstatus(0)
						editsupcoolCoilStatus.Checked = SupCoolobject(SupCool_id).coilstatus(0)
						editsupcoolFanNum.SelectedIndex = SupCoolobject(SupCool_id).fan(0)

						DesignSurface1.SelectedObject = heldCooler

						updating_obj()

						For i = 0 To SupCoolobject(SupCool_id).num - 1
							SupCoolobject(SupCool_id).flowRate(i) = editSupFlowRate.Text
							SupCoolobject(SupCool_id).flowRateUnit(i) = editSupFlowRateUnit.SelectedIndex
							SupCoolobject(SupCool_id).coolSpec = Me.editSupCoolSpec.SelectedIndex
							SupCoolobject(SupCool_id).tempDrop(i) = editSupTempDrop.Text
							SupCoolobject(SupCool_id).tempDropUnit(i) = editSupTempDropUnit.SelectedIndex
							SupCoolobject(SupCool_id).coolCap(i) = editSupCoolCap.Text
							SupCoolobject(SupCool_id).coolCapUnit(i) = editSupCoolCapUnit.SelectedIndex

							SupCoolobject(SupCool_id).supTemp(i) = editSupSupTemp.Text
							SupCoolobject(SupCool_id).supTempUnit(i) = editSupSupTempUnit.SelectedIndex

							SupCoolobject(SupCool_id).status(i) = editsupcoolOn.Checked
							SupCoolobject(SupCool_id).fanstatus(i) = editsupcoolOn.Checked
							SupCoolobject(SupCool_id).coilstatus(i) = editsupcoolCoilStatus.Checked
							SupCoolobject(SupCool_id).fan(i) = editsupcoolFanNum.SelectedIndex
						Next

						editSupindNum_SelectedIndexChanged(sender, e)
					End If


				End If

			End If

		Else

			' Unchecking: turns off the inds flag and hands the graphic's X and Y to
			' recentsupcoolupdate.
			If Not DesignSurface1.SelectedObject Is Nothing Then

				If ModeModule.dis_mode1 = 0 Then
					If ModeModule.dis_mode2 = 0 Then
						editSupindNum.Enabled = False
						SupCoolobject(SupCool_id).inds = editSupinds.Checked

						Dim i2 As Double = (SupCoolobject(SupCool_id).SupCoolGraphicobject.X)
						Dim j2 As Double = (SupCoolobject(SupCool_id).SupCoolGraphicobject.Y)
						recentsupcoolupdate(i2, j2)
						Exit Sub

					Else
						' The prompt and the save-as/Cancel handling match the checked branch.
						' Only the change that gets applied differs.
						Dim result As Integer = MsgBox("The model is modified, do you want to save the new model?", MsgBoxStyle.OkCancel, "CoolSim")
						If result = MsgBoxResult.Ok Then
							editSupindNum.Enabled = False
							SupCoolobject(SupCool_id).inds = editSupinds.Checked

							Dim i2 As Double = (SupCoolobject(SupCool_id).SupCoolGraphicobject.X)
							Dim j2 As Double = (SupCoolobject(SupCool_id).SupCoolGraphicobject.Y)
							recentsupcoolupdate(i2, j2)

							ModeModule.dis_mode2 = 2
							ModeModule.dis_mode1 = 1

							Dim tempname As String = fname

							DesignSurface1.SelectedObject = Nothing
							SimName = ""
							SimLoc = ""
							saveAsMenu_Click(sender, e)

							DesignSurface1.SelectedObject = roomGraphicobject

							editCrackTabControl.Visible = False
							editRackTabControl.Visible = False
							editblockTabControl.Visible = False
							editbaffleTabControl.Visible = False
							editTileTabControl.Visible = False
							editSupCoolTabControl.Visible = False
							editCableTabcontrol.Visible = False
							editRoomTabControl.Visible = True
							editroomupdate()
							editPanel.Visible = False

							If tempname <> fname Then
								ModeModule.dis_mode2 = 0
								ModeModule.dis_mode1 = 0
								SimName = ""
								SimLoc = ""
							End If

						Else

							DesignSurface1.SelectedObject = roomGraphicobject

							editCrackTabControl.Visible = False
							editRackTabControl.Visible = False
							editblockTabControl.Visible = False
							editbaffleTabControl.Visible = False
							editTileTabControl.Visible = False
							editSupCoolTabControl.Visible = False
							editCableTabcontrol.Visible = False
							editRoomTabControl.Visible = True
							editroomupdate()

							ModeModule.dis_mode2 = 1

							Exit Sub
						End If

					End If
				End If


				If ModeModule.dis_mode1 = 1 Then
					' Label168 is disabled only on this path.
					Label168.Enabled = False
					editSupindNum.Enabled = False
					SupCoolobject(SupCool_id).inds = editSupinds.Checked

					Dim i2 As Double = (SupCoolobject(SupCool_id).SupCoolGraphicobject.X)
					Dim j2 As Double = (SupCoolobject(SupCool_id).SupCoolGraphicobject.Y)
					recentsupcoolupdate(i2, j2)

				End If


			End If
		End If
	End Sub


#End Region


#Region "-- Sup General tab data point windows--"

	''' <summary>
	''' Shows the element picked in editSupindNum. It removes any earlier outline graphics, computes
	''' the element's slice of the selected cooler's rectangle and passes it to drawsupcool, then
	''' loads that element's values into the controls.
	''' </summary>
	Private Sub editSupindNum_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles editSupindNum.SelectedIndexChanged
		' j indexes every per-element array below, so it must lie within 0..num-1.
		Dim j As Integer = editSupindNum.SelectedIndex

		' Old outline graphics are removed before the selection and checkbox tests. Unchecking
		' inds or clearing the selection therefore still removes them.
		If Not dummysupcool1 Is Nothing Then
			DesignSurface1.DeleteObject(dummysupcool1)
			dummysupcool1 = Nothing
		End If
		If Not dummysupcool2 Is Nothing Then
			DesignSurface1.DeleteObject(dummysupcool2)
			dummysupcool2 = Nothing
		End If

		If Not DesignSurface1.SelectedObject Is Nothing Then
			If editSupinds.Checked = True Then
				Dim rackX As Double = DesignSurface1.SelectedObject.X
				Dim rackY As Double = DesignSurface1.SelectedObject.Y
				Dim rackWid As Double = DesignSurface1.SelectedObject.Width
				Dim rackHgh As Double = DesignSurface1.SelectedObject.Height

				' The rectangle is split into num equal slices: across its width when align is 0,
				' otherwise down its height. For example, width 6, num 3 and j = 2 give rackWid =
				' 2 and rackX = X + 4.
				If SupCoolobject(SupCool_id).align = 0 Then
					rackWid = (DesignSurface1.SelectedObject.Width) / (SupCoolobject(SupCool_id).num)
					rackX = rackX + (j * rackWid)
				Else
					rackHgh = (DesignSurface1.SelectedObject.Height) / (SupCoolobject(SupCool_id).num)
					rackY = rackY + (j * rackHgh)

				End If

				drawsupcool(rackX, rackY, rackWid, rackHgh)
				editSupFlowRate.Text = SupCoolobject(SupCool_id).flowRate(j)
				editSupFlowRateUnit.SelectedIndex = SupCoolobject(SupCool_id).flowRateUnit(j)
				editSupCoolSpec.SelectedIndex = SupCoolobject(SupCool_id).coolSpec
				editSupCoolCap.Text = SupCoolobject(SupCool_id).coolCap(j)
				editSupCoolCapUnit.SelectedIndex = SupCoolobject(SupCool_id).coolCapUnit(j)
				editSupTempDrop.Text = SupCoolobject(SupCool_id).tempDrop(j)
				editSupTempDropUnit.SelectedIndex = SupCoolobject(SupCool_id).tempDropUnit(j)
				editSupSupTemp.Text = SupCoolobject(SupCool_id).supTemp(j)
				editSupSupTempUnit.SelectedIndex = SupCoolobject(SupCool_id).supTempUnit(j)

				' The selection is held and cleared while the remaining controls are set. Any
				' handlers those assignments fire then see no selected object, and the cooler is
				' selected again afterwards.
				Dim heldCooler As GraphicObject = DesignSurface1.SelectedObject
				DesignSurface1.SelectedObject = Nothing

				editsupCoolFreq.SelectedIndex = SupCoolobject(SupCool_id).freq(j)
				editsupcoolFanNum.SelectedIndex = SupCoolobject(SupCool_id).fan(j)
				editsupcoolOn.Checked = SupCoolobject(SupCool_id).status(j)
				editsupcoolOn.Checked = SupCoolobject(SupCool_id).fanstatus(j)
				editsupcoolCoilStatus.Checked = SupCoolobject(SupCool_id).coilstatus(j)

				DesignSurface1.SelectedObject = heldCooler
			End If

		End If
	End Sub


#End Region


#Region " -- Edit Crack --"

	''' <summary>
	''' Enables the crack height input only while editcrackRemoveExt is checked and sets a matching
	''' swatch color. It then applies the change right away, without waiting for the update button.
	''' </summary>
	Private Sub editcrackRemoveExt_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles editcrackRemoveExt.CheckedChanged

		If Not DesignSurface1.SelectedObject Is Nothing Then
			If editcrackRemoveExt.Checked = True Then
				editCrackHghInput.Enabled = True
				editCrackHghUnit.Enabled = True
				editCrackColor.BackColor = Color.LightCoral
			Else
				' Fully opaque color with red 255, green 128 and blue 0.
				editCrackColor.BackColor = Color.FromArgb(255, 255, 128, 0)
				editCrackHghInput.Enabled = False
				editCrackHghUnit.Enabled = False
			End If


			' Runs the update button's handler first and then editCrackUpdate.
			updateBttn_Click(sender, e)
			editCrackUpdate()

		End If

	End Sub


#End Region

End Class
