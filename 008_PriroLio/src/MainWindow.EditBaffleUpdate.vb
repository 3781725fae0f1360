' Loads the baffle that matches the design surface's current selection into the baffle edit
' controls. First it rebuilds the sub-object list from arlBaffleObject. Then it finds the first
' flagged baffle whose name equals the selected object's name and copies that baffle's
' coordinates, units, location, plane, open-area, fill, color and visibility into the form. The
' surface selection is cleared while the controls are filled, then set to that baffle's rectangle
' object.
Imports System.Linq.Enumerable

Imports PriroLio.GraphicObjects
Imports PriroLio.GraphicObjects.Tools


Partial Public Class MainWindow
    Inherits System.Windows.Forms.Form

    Friend WithEvents editBaffleFill As System.Windows.Forms.CheckBox
    Friend WithEvents editBaffleColor As System.Windows.Forms.Label

    ''' <summary>
    ''' DesignSurface1.SelectedObject must not be Nothing when a flagged baffle exists, because its
    ''' Name is read on each pass of the search loop. The local Baffle_id hides the form field of
    ''' the same name, so the field is written only through Me.
    ''' </summary>
    Public Sub editBaffleupdate()
        ' Only baffles with both flag and visibility set are listed, so the list can be shorter
        ' than arlBaffleObject and its indexes do not match baffle indexes.
        editsubobjInput.Items.Clear()
        Dim Baffle_id As Integer
        For Baffle_id = 0 To arlBaffleObject.Count - 1
            If arlBaffleObject(Baffle_id).flag = True Then
                If arlBaffleObject(Baffle_id).visibility = True Then
                    editsubobjInput.Items.Add(arlBaffleObject(Baffle_id).name)
                End If
            End If
        Next
        ' Visibility is not checked here, so a hidden but flagged baffle can still be loaded even
        ' though it is missing from the list. The search stops at the first name match.
        For Baffle_id = 0 To arlBaffleObject.Count - 1
            If (arlBaffleObject(Baffle_id).flag) Then
                If arlBaffleObject(Baffle_id).name = DesignSurface1.SelectedObject.Name Then
                    ' Records which baffle the edit controls now show.
                    Me.Baffle_id = Baffle_id
                    Dim selectedobject As GraphicObject
                    selectedobject = DesignSurface1.SelectedObject
                    DesignSurface1.SelectedObject = Nothing
                    editbaffleName.Text = CStr(arlBaffleObject(Baffle_id).name)
                    editdummybaffleName.Text = CStr(arlBaffleObject(Baffle_id).name)
                    editbaffleLocation.SelectedIndex = CType(arlBaffleObject(Baffle_id).loc, Integer)
                    ' Three location codes are folded into two non-raised entries: loc 0 and 1 map
                    ' to index 0, and loc 2 maps to index 1. Any other loc leaves the combo
                    ' unchanged.
                    If nonRaisedFloor.Checked Then
                        Select Case CType(arlBaffleObject(Baffle_id).loc, Integer)
                            Case 0
                                cmbBaffleLocForNonRaised.SelectedIndex = 0
                            Case 1
                                cmbBaffleLocForNonRaised.SelectedIndex = 0
                            Case 2
                                cmbBaffleLocForNonRaised.SelectedIndex = 1
                        End Select
                    End If
                    editbafflePlane.SelectedIndex = CType(arlBaffleObject(Baffle_id).plane, Integer)
                    editbafflestartXUnit.SelectedIndex = CType(arlBaffleObject(Baffle_id).SxUnit, Integer)
                    editbaffleEndXUnit.SelectedIndex = CType(arlBaffleObject(Baffle_id).ExUnit, Integer)
                    editbafflestartYUnit.SelectedIndex = CType(arlBaffleObject(Baffle_id).SyUnit, Integer)
                    editbaffleEndYUnit.SelectedIndex = CType(arlBaffleObject(Baffle_id).EyUnit, Integer)
                    editbafflestartZUnit.SelectedIndex = CType(arlBaffleObject(Baffle_id).SzUnit, Integer)
                    editbaffleEndZUnit.SelectedIndex = CType(arlBaffleObject(Baffle_id).EzUnit, Integer)
                    editbafflestartX.Text = CStr(Math.Round(arlBaffleObject(Baffle_id).Sx, 4))
                    editbaffleEndX.Text = CStr(Math.Round(arlBaffleObject(Baffle_id).Ex, 4))
                    editbafflestartY.Text = CStr(Math.Round(arlBaffleObject(Baffle_id).Sy, 4))
                    editbaffleEndY.Text = CStr(Math.Round(arlBaffleObject(Baffle_id).Ey, 4))
                    editbafflestartZ.Text = CStr(Math.Round(arlBaffleObject(Baffle_id).Sz, 4))
                    editbaffleEndZ.Text = CStr(Math.Round(arlBaffleObject(Baffle_id).Ez, 4))
                    editbaffleAllowFlowInput.Checked = CType(arlBaffleObject(Baffle_id).allowFlow, Boolean)
                    editBafflePerOpenAreaInput.Text = CStr(Math.Round(arlBaffleObject(Baffle_id).percentOpenArea, 3))
                    editBafflePerOpenAreaUnit.SelectedIndex = CType(arlBaffleObject(Baffle_id).POAUnit, Integer)
                    editBaffleFill.Checked = CType(arlBaffleObject(Baffle_id).Fill, Boolean)
                    editBaffleColor.BackColor = arlBaffleObject(Baffle_id).color
                    editBaffleVisible.Checked = CType(arlBaffleObject(Baffle_id).Visible, Boolean)
                    ' For every location, plane 0 forces the end Z to equal the start Z, and plane
                    ' 1 forces the end X to equal the start X, each with the start's unit. For
                    ' example, loc 1, plane 1 and Sx 2.5 give end X "2.5". The thin axis therefore
                    ' has zero extent in the form.
                    If arlBaffleObject(Baffle_id).loc = 0 And arlBaffleObject(Baffle_id).plane = 0 Then
                        editbaffleEndZ.Text = Math.Round(arlBaffleObject(Baffle_id).Sz, 4)
                        editbaffleEndZUnit.SelectedIndex() = editbafflestartZUnit.SelectedIndex()
                    End If
                    If arlBaffleObject(Baffle_id).loc = 0 And arlBaffleObject(Baffle_id).plane = 1 Then
                        editbaffleEndX.Text = CDbl(editbafflestartX.Text)
                        editbaffleEndXUnit.SelectedIndex() = editbafflestartXUnit.SelectedIndex()
                    End If
                    If arlBaffleObject(Baffle_id).loc = 1 And arlBaffleObject(Baffle_id).plane = 0 Then
                        editbaffleEndZ.Text = CDbl(editbafflestartZ.Text)
                        editbaffleEndZUnit.SelectedIndex() = editbafflestartZUnit.SelectedIndex()
                    End If
                    If arlBaffleObject(Baffle_id).loc = 1 And arlBaffleObject(Baffle_id).plane = 1 Then
                        editbaffleEndX.Text = CDbl(editbafflestartX.Text)
                        editbaffleEndXUnit.SelectedIndex() = editbafflestartXUnit.SelectedIndex()
                    End If
                    If arlBaffleObject(Baffle_id).loc = 2 And arlBaffleObject(Baffle_id).plane = 0 Then
                        editbaffleEndZ.Text = Math.Round(arlBaffleObject(Baffle_id).Sz, 4)
                        editbaffleEndZUnit.SelectedIndex() = editbafflestartZUnit.SelectedIndex()
                    End If
                    If arlBaffleObject(Baffle_id).loc = 2 And arlBaffleObject(Baffle_id).plane = 1 Then
                        editbaffleEndX.Text = CDbl(editbafflestartX.Text)
                        editbaffleEndXUnit.SelectedIndex() = editbafflestartXUnit.SelectedIndex()
                    End If
                    ' The open-area unit index is kept in slot 6 of bftemp.
                    bftemp(6) = editBafflePerOpenAreaUnit.SelectedIndex
                    ' All six coordinate boxes are parsed back with CDbl and rounded again to 4
                    ' places, including the end values just copied from the start values.
                    editbafflestartX.Text() = Math.Round(CDbl(editbafflestartX.Text), 4)
                    editbafflestartY.Text = Math.Round(CDbl(editbafflestartY.Text), 4)
                    editbafflestartZ.Text = Math.Round(CDbl(editbafflestartZ.Text), 4)
                    editbaffleEndX.Text = Math.Round(CDbl(editbaffleEndX.Text), 4)
                    editbaffleEndY.Text = Math.Round(CDbl(editbaffleEndY.Text), 4)
                    editbaffleEndZ.Text = Math.Round(CDbl(editbaffleEndZ.Text), 4)

                    ' Selects the baffle by name. This only works when it is visible, because
                    ' hidden baffles were not added to the list.
                    editsubobjInput.SelectedItem = arlBaffleObject(Baffle_id).name
                    DesignSurface1.SelectedObject = selectedobject
                    ' Overrides the restored selection straight away, so the surface ends up
                    ' selecting the baffle's own rectangle object rather than the object that was
                    ' selected before.
                    DesignSurface1.SelectedObject = CType(arlBaffleObject(Baffle_id).bafflerecObject, GraphicObject)
                    Exit For
                End If
            End If
        Next
    End Sub
End Class
