' Applies the values in the crack edit panel to the record crackObject(Crac_id) and redraws that
' crack on DesignSurface1. recentCrackUpdate copies the text boxes, unit combos and check boxes
' into the record and settles the Frontflowdir string. It converts position and size to graph
' units through convertGraphLength and Origin_x/Origin_y, deletes the old graphic and its
' adornments, and rebuilds them through addArrow, drawtext_crac, drawrec_crac and
' createCrackObject. From the shape of the new graphic it lays out the inlet and outlet openings,
' converts the position back to the chosen edit units, and copies sizes, counts and offsets into
' shared fields. It relies on Crac_id naming the record being edited and on that crack's graphic
' being the surface's selected object.
Imports PriroLio.GraphicObjects
Imports Welvoro.Units.Conv

Partial Public Class MainWindow
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Works entirely on crackObject(Crac_id). Len and Wid leave this method in graph units, while
    ''' XPos and YPos leave it in the units picked in the X and Y combos. Inlet and outlet sizes are
    ''' left in the form marked by unit index 1.
    ''' </summary>
    Public Sub recentCrackUpdate(ByVal org_x As Double, ByVal org_y As Double)
        Dim selectedGraphic As GraphicObject = DesignSurface1.SelectedObject
        Dim textLen As Integer
        Dim fanName As String

        ' Uses the same mapping as the crack position further down: scale by convertGraphLength,
        ' then offset by the graph origin.
        org_x = org_x * convertGraphLength + Origin_x
        org_y = org_y * convertGraphLength + Origin_y

        ' This reads turningVane before editVaneCheck is copied below, so it uses the vane state
        ' from before this edit. The same block runs again after the copy.
        If crackObject(Crac_id).turningVane = True Then
            crackObject(Crac_id).FlowDirection = editVaneCurveFlow.SelectedItem
            crackObject(Crac_id).TurningVaneHgh = CType(txtVaneHgh.Text, Double)
            crackObject(Crac_id).TurninhVaneHghUnit = cmbVaneHghUnit.SelectedIndex
        Else
            crackObject(Crac_id).FlowDirection = 0
        End If
        crackObject(Crac_id).name = editCrackName.Text
        ' CType from text raises InvalidCastException on non-numeric input. Any fields assigned
        ' before the failing line keep their new values.
        crackObject(Crac_id).XPos = CType(editCrackXInput.Text, Double)
        crackObject(Crac_id).YPos = CType(editCrackYInput.Text, Double)
        crackObject(Crac_id).Len = CType(editCrackLenInput.Text, Double)
        crackObject(Crac_id).Wid = CType(editCrackWidInput.Text, Double)
        crackObject(Crac_id).Hgh = CType(editCrackHghInput.Text, Double)
        crackObject(Crac_id).Xunit = editCrackXUnit.SelectedIndex
        crackObject(Crac_id).Yunit = editCrackYUnit.SelectedIndex
        crackObject(Crac_id).lenUnit = editCracklenUnit.SelectedIndex
        crackObject(Crac_id).widUnit = editCrackWidUnit.SelectedIndex
        crackObject(Crac_id).hghUnit = editCrackHghUnit.SelectedIndex
        crackObject(Crac_id).CrackStatus = editCrackStatus.SelectedIndex
        ' remove_ext follows its check box only on a raised floor. Otherwise it is forced to True.
        If raisedFloor.Checked = True Then
            crackObject(Crac_id).remove_ext = editcrackRemoveExt.Checked
        Else
            crackObject(Crac_id).remove_ext = True
        End If
        crackObject(Crac_id).coilstat = editCrackCoilStatus.Checked
        crackObject(Crac_id).turningVane = editVaneCheck.Checked
        ' FlowType is read from the combo only on a raised floor. On other floors it keeps its
        ' previous value, which the checks below then use.
        If raisedFloor.Checked = True Then
            crackObject(Crac_id).FlowType = CracFLowType.SelectedIndex
        End If
        If nonRaisedFloor.Checked = True Then
        End If
        ' For FlowType 1, Frontflowdir follows the longer side. If Len > Wid, "+Z"/"-Z" become
        ' "+X"/"-X" and an unset value becomes "+X". Otherwise X becomes Z with the same sign. Len
        ' and Wid are compared as entered, each in its own unit.
        If crackObject(Crac_id).FlowType = 1 Then
            If crackObject(Crac_id).Len > crackObject(Crac_id).Wid Then
                If crackObject(Crac_id).Frontflowdir = "+Z" Then
                    crackObject(Crac_id).Frontflowdir = "+X"
                ElseIf crackObject(Crac_id).Frontflowdir = "-Z" Then
                    crackObject(Crac_id).Frontflowdir = "-X"
                ElseIf crackObject(Crac_id).Frontflowdir = Nothing Then
                    crackObject(Crac_id).Frontflowdir = "+X"
                End If
            Else
                If crackObject(Crac_id).Frontflowdir = "+X" Then
                    crackObject(Crac_id).Frontflowdir = "+Z"
                ElseIf crackObject(Crac_id).Frontflowdir = "-X" Then
                    crackObject(Crac_id).Frontflowdir = "-Z"
                ElseIf crackObject(Crac_id).Frontflowdir = Nothing Then
                    crackObject(Crac_id).Frontflowdir = "+Z"
                End If
            End If
        End If
        ' For FlowType 0 and 2 the mapping is the other way round, and the sign is dropped. If Len
        ' > Wid, both "+X" and "-X" become "+Z". Otherwise both Z values become "+X". An unset
        ' value takes the positive axis.
        If crackObject(Crac_id).FlowType = 2 Or crackObject(Crac_id).FlowType = 0 Then
            If crackObject(Crac_id).Len > crackObject(Crac_id).Wid Then
                If crackObject(Crac_id).Frontflowdir = "+X" Then
                    crackObject(Crac_id).Frontflowdir = "+Z"
                ElseIf crackObject(Crac_id).Frontflowdir = "-X" Then
                    crackObject(Crac_id).Frontflowdir = "+Z"
                ElseIf crackObject(Crac_id).Frontflowdir = Nothing Then
                    crackObject(Crac_id).Frontflowdir = "+Z"
                End If
            Else
                If crackObject(Crac_id).Frontflowdir = "+Z" Then
                    crackObject(Crac_id).Frontflowdir = "+X"
                ElseIf crackObject(Crac_id).Frontflowdir = "-Z" Then
                    crackObject(Crac_id).Frontflowdir = "+X"
                ElseIf crackObject(Crac_id).Frontflowdir = Nothing Then
                    crackObject(Crac_id).Frontflowdir = "+X"
                End If
            End If
        End If

        '#############Submitting crack size in Module to check sizes############
        If crackObject(Crac_id).FlowType = 0 Then
            ' crlen and crwid are the returntofeetindex results times 12. They are later compared
            ' against the graphic's width and height to pick the layout orientation.
            crlen = returntofeetindex(crackObject(Crac_id).Len, crackObject(Crac_id).lenUnit) * 12
            crwid = returntofeetindex(crackObject(Crac_id).Wid, crackObject(Crac_id).widUnit) * 12
        ElseIf crackObject(Crac_id).FlowType = 1 Then
            ' For front flow along X, height replaces length; for flow along Z, height replaces
            ' width. So the face the air passes through is what gets measured.
            If crackObject(Crac_id).Frontflowdir = "+X" Or _
               crackObject(Crac_id).Frontflowdir = "-X" Then
                crlen = returntofeetindex(crackObject(Crac_id).Hgh, crackObject(Crac_id).hghUnit) * 12
                crwid = returntofeetindex(crackObject(Crac_id).Wid, crackObject(Crac_id).widUnit) * 12
            Else
                crlen = returntofeetindex(crackObject(Crac_id).Len, crackObject(Crac_id).lenUnit) * 12
                crwid = returntofeetindex(crackObject(Crac_id).Hgh, crackObject(Crac_id).hghUnit) * 12
            End If
        End If


        ' Same selection as for FlowType 1, applied to FlowType 2.
        If crackObject(Crac_id).FlowType = 2 Then
            If crackObject(Crac_id).Frontflowdir = "+X" Or _
         crackObject(Crac_id).Frontflowdir = "-X" Then
                crlen = returntofeetindex(crackObject(Crac_id).Hgh, crackObject(Crac_id).hghUnit) * 12
                crwid = returntofeetindex(crackObject(Crac_id).Wid, crackObject(Crac_id).widUnit) * 12
            Else
                crlen = returntofeetindex(crackObject(Crac_id).Len, crackObject(Crac_id).lenUnit) * 12
                crwid = returntofeetindex(crackObject(Crac_id).Hgh, crackObject(Crac_id).hghUnit) * 12
            End If
        End If


        If crackObject(Crac_id).turningVane = True Then
            crackObject(Crac_id).FlowDirection = editVaneCurveFlow.SelectedItem
            crackObject(Crac_id).TurningVaneHgh = CType(txtVaneHgh.Text, Double)
            crackObject(Crac_id).TurninhVaneHghUnit = cmbVaneHghUnit.SelectedIndex
        Else
            crackObject(Crac_id).FlowDirection = 0
        End If

        ' Every ccSpec case from 0 to 3 reads supTemp and thermoStat. Cases 0, 1 and 2 also read
        ' heatRejec and tempDrop. Case 3 keeps the previous heatRejec and tempDrop, and any other
        ' index reads none of these four.
        crackObject(Crac_id).airFlow = CType(editCrackairflowInput.Text, Double)
        crackObject(Crac_id).airFlowUnit = editCrackairflowUnit.SelectedIndex
        crackObject(Crac_id).ccSpec = editCrackCCspec.SelectedIndex
        If crackObject(Crac_id).ccSpec = 0 Then
            crackObject(Crac_id).heatRejec = CType(editCrackHeatRejecInput.Text, Double)
            crackObject(Crac_id).heatRejecUnit = editCrackHeatRejecUnit.SelectedIndex
            crackObject(Crac_id).thermoStat = CType(editthermotemp.Text, Double)
            crackObject(Crac_id).thermoStatUnit = editthermotempUnit.SelectedIndex
            crackObject(Crac_id).tempDrop = CType(editCrackTempDropInput.Text, Double)
            crackObject(Crac_id).tempDropUnit = editCrackTempDropUnit.SelectedIndex
            crackObject(Crac_id).supTemp = CType(editCrackSupTempInput.Text, Double)
            crackObject(Crac_id).supTempUnit = editCrackSupTempUnit.SelectedIndex
        ElseIf crackObject(Crac_id).ccSpec = 1 Then
            crackObject(Crac_id).tempDrop = CType(editCrackTempDropInput.Text, Double)
            crackObject(Crac_id).tempDropUnit = editCrackTempDropUnit.SelectedIndex
            crackObject(Crac_id).thermoStat = CType(editthermotemp.Text, Double)
            crackObject(Crac_id).thermoStatUnit = editthermotempUnit.SelectedIndex
            crackObject(Crac_id).heatRejec = CType(editCrackHeatRejecInput.Text, Double)
            crackObject(Crac_id).heatRejecUnit = editCrackHeatRejecUnit.SelectedIndex
            crackObject(Crac_id).supTemp = CType(editCrackSupTempInput.Text, Double)
            crackObject(Crac_id).supTempUnit = editCrackSupTempUnit.SelectedIndex
        ElseIf crackObject(Crac_id).ccSpec = 2 Then
            crackObject(Crac_id).tempDrop = CType(editCrackTempDropInput.Text, Double)
            crackObject(Crac_id).tempDropUnit = editCrackTempDropUnit.SelectedIndex
            crackObject(Crac_id).thermoStat = CType(editthermotemp.Text, Double)
            crackObject(Crac_id).thermoStatUnit = editthermotempUnit.SelectedIndex
            crackObject(Crac_id).heatRejec = CType(editCrackHeatRejecInput.Text, Double)
            crackObject(Crac_id).heatRejecUnit = editCrackHeatRejecUnit.SelectedIndex
            crackObject(Crac_id).supTemp = CType(editCrackSupTempInput.Text, Double)
            crackObject(Crac_id).supTempUnit = editCrackSupTempUnit.SelectedIndex
        ElseIf crackObject(Crac_id).ccSpec = 3 Then
            crackObject(Crac_id).supTemp = CType(editCrackSupTempInput.Text, Double)
            crackObject(Crac_id).supTempUnit = editCrackSupTempUnit.SelectedIndex
            crackObject(Crac_id).thermoStat = CType(editthermotemp.Text, Double)
            crackObject(Crac_id).thermoStatUnit = editthermotempUnit.SelectedIndex
        End If
        crackObject(Crac_id).color = editCrackColor.BackColor
        ' CBool on a CheckState gives False only for Unchecked (0). Checked (1) and Indeterminate
        ' (2) both give True.
        crackObject(Crac_id).Fill = CBool(editCrackFill.CheckState)
        crackObject(Crac_id).Visible = CBool(editCrackVisible.CheckState)
        ''##########################################convert crack coordinate and sizes into graph scale
        Select Case editCrackXUnit.SelectedIndex
            Case 0 'feet

                crackObject(Crac_id).XPos = 1 * crackObject(Crac_id).XPos
            Case 1 'inches
                crackObject(Crac_id).XPos = 1 / 12 * crackObject(Crac_id).XPos
            Case 2 'meter

                crackObject(Crac_id).XPos = 1 / 0.0254 / 12 * crackObject(Crac_id).XPos
            Case 3 'centimeters

                crackObject(Crac_id).XPos = 1 / 0.0254 / 12 / 100 * crackObject(Crac_id).XPos
            Case 4 'millimeters

                crackObject(Crac_id).XPos = 1 / 0.0254 / 12 / 1000 * crackObject(Crac_id).XPos
        End Select


        ' YPos uses the same feet conversion as XPos, keyed on the Y unit combo.
        Select Case editCrackYUnit.SelectedIndex
            Case 0 'feet

                crackObject(Crac_id).YPos = 1 * crackObject(Crac_id).YPos
            Case 1 'inches
                crackObject(Crac_id).YPos = 1 / 12 * crackObject(Crac_id).YPos
            Case 2 'meter

                crackObject(Crac_id).YPos = 1 / 0.0254 / 12 * crackObject(Crac_id).YPos
            Case 3 'centimeters

                crackObject(Crac_id).YPos = 1 / 0.0254 / 12 / 100 * crackObject(Crac_id).YPos
            Case 4 'millimeters

                crackObject(Crac_id).YPos = 1 / 0.0254 / 12 / 1000 * crackObject(Crac_id).YPos
        End Select

        ' Len is converted to feet the same way. Unlike XPos and YPos, it is never converted back
        ' at the end.
        Select Case editCracklenUnit.SelectedIndex
            Case 0 'feet

                crackObject(Crac_id).Len = 1 * crackObject(Crac_id).Len
            Case 1 'inches
                crackObject(Crac_id).Len = 1 / 12 * crackObject(Crac_id).Len
            Case 2 'meter

                crackObject(Crac_id).Len = 1 / 0.0254 / 12 * crackObject(Crac_id).Len
            Case 3 'centimeters

                crackObject(Crac_id).Len = 1 / 0.0254 / 12 / 100 * crackObject(Crac_id).Len
            Case 4 'millimeters

                crackObject(Crac_id).Len = 1 / 0.0254 / 12 / 1000 * crackObject(Crac_id).Len
        End Select

        ' Wid is converted to feet the same way and also stays in graph units afterwards. Hgh is
        ' never converted here; later code reads it through returntofeetindex with hghUnit.
        Select Case editCrackWidUnit.SelectedIndex
            Case 0 'feet

                crackObject(Crac_id).Wid = 1 * crackObject(Crac_id).Wid
            Case 1 'inches
                crackObject(Crac_id).Wid = 1 / 12 * crackObject(Crac_id).Wid
            Case 2 'meter

                crackObject(Crac_id).Wid = 1 / 0.0254 / 12 * crackObject(Crac_id).Wid
            Case 3 'centimeters

                crackObject(Crac_id).Wid = 1 / 0.0254 / 12 / 100 * crackObject(Crac_id).Wid
            Case 4 'millimeters

                crackObject(Crac_id).Wid = 1 / 0.0254 / 12 / 1000 * crackObject(Crac_id).Wid
        End Select


        ' Maps feet to graph coordinates. For example, with Origin_x 50 and convertGraphLength 10,
        ' 6.5617 feet becomes 50 + 65.617 = 115.617. Len and Wid are only scaled, with no origin
        ' offset.
        crackObject(Crac_id).XPos = Origin_x + crackObject(Crac_id).XPos * convertGraphLength
        crackObject(Crac_id).YPos = Origin_y + crackObject(Crac_id).YPos * convertGraphLength
        crackObject(Crac_id).Len = crackObject(Crac_id).Len * convertGraphLength
        crackObject(Crac_id).Wid = crackObject(Crac_id).Wid * convertGraphLength
        ' Removes whatever object the surface has selected. The new graphic built below takes its
        ' place.
        DesignSurface1.DeleteSelectedObject()
        ' The direction arrow is built only for a turning vane, from the graph-unit rectangle and
        ' FlowDirection. Without a vane, both the direction and turning references are cleared.
        If crackObject(Crac_id).turningVane = True Then
            crackObject(Crac_id).dirObject = addArrow(crackObject(Crac_id).XPos, crackObject(Crac_id).YPos, crackObject(Crac_id).Wid, crackObject(Crac_id).Len, crackObject(Crac_id).FlowDirection)
        Else
            crackObject(Crac_id).dirObject = Nothing
            crackObject(Crac_id).turobject = Nothing
        End If
        ' The status marker is a circle at offset (+5, +5) whose diameter is the shorter side
        ' divided by 7. For example, Len 100 and Wid 40 give 40 / 7 ≈ 5.7. The later colour
        ' assignments replace the green or red with the crack colour.
        If crackObject(Crac_id).CrackStatus = 0 Then
            Dim statObject As EllipseGraphic
            If crackObject(Crac_id).Len > crackObject(Crac_id).Wid Then
                statObject = New EllipseGraphic(crackObject(Crac_id).XPos + 5, crackObject(Crac_id).YPos + 5, crackObject(Crac_id).Wid / 7, crackObject(Crac_id).Wid / 7)
            Else
                statObject = New EllipseGraphic(crackObject(Crac_id).XPos + 5, crackObject(Crac_id).YPos + 5, crackObject(Crac_id).Len / 7, crackObject(Crac_id).Len / 7)
            End If
            statObject.LineColor = Color.Green
            statObject.FillColor = Color.Green
            statObject.LineColor = crackObject(Crac_id).color
            statObject.FillColor = crackObject(Crac_id).color
            statObject.Fill = True

            crackObject(Crac_id).statObject = Nothing
        Else
            Dim statObject As EllipseGraphic
            If crackObject(Crac_id).Len > crackObject(Crac_id).Wid Then
                statObject = New EllipseGraphic(crackObject(Crac_id).XPos + 5, crackObject(Crac_id).YPos + 5, crackObject(Crac_id).Wid / 7, crackObject(Crac_id).Wid / 7)
            Else
                statObject = New EllipseGraphic(crackObject(Crac_id).XPos + 5, crackObject(Crac_id).YPos + 5, crackObject(Crac_id).Len / 7, crackObject(Crac_id).Len / 7)
            End If
            statObject.LineColor = Color.Red
            statObject.FillColor = Color.Red
            statObject.LineColor = crackObject(Crac_id).color
            statObject.FillColor = crackObject(Crac_id).color
            statObject.Fill = True
            crackObject(Crac_id).statObject = Nothing
        End If

        ' Each adornment still on the surface is deleted and its reference set to Nothing. This
        ' keeps a later update from deleting an object that is already gone.
        If crackObject(Crac_id).ln1 IsNot Nothing And crackObject(Crac_id).ln2 IsNot Nothing Then
            DesignSurface1.DeleteObject(crackObject(Crac_id).ln1)
            DesignSurface1.DeleteObject(crackObject(Crac_id).ln2)
            crackObject(Crac_id).ln1 = Nothing
            crackObject(Crac_id).ln2 = Nothing
        End If

        If crackObject(Crac_id).text IsNot Nothing Then
            DesignSurface1.DeleteObject(crackObject(Crac_id).text)
            crackObject(Crac_id).text = Nothing
        End If
        If crackObject(Crac_id).cross_coil IsNot Nothing Then
            DesignSurface1.DeleteObject(crackObject(Crac_id).cross_coil)
            crackObject(Crac_id).cross_coil = Nothing
        End If
        If crackObject(Crac_id).cross_fan IsNot Nothing Then
            DesignSurface1.DeleteObject(crackObject(Crac_id).cross_fan)
            crackObject(Crac_id).cross_fan = Nothing
        End If
        If crackObject(Crac_id).coilstatObject IsNot Nothing Then
            DesignSurface1.DeleteObject(crackObject(Crac_id).coilstatObject)
            crackObject(Crac_id).coilstatObject = Nothing
        End If
        If crackObject(Crac_id).arrow IsNot Nothing Then
            DesignSurface1.DeleteObject(crackObject(Crac_id).arrow)
            crackObject(Crac_id).arrow = Nothing
        End If
        ' This decrement is paired with the increment near the end of the method.
        crack_count = crack_count - 1

        If raisedFloor.Checked = True Then
            textLen = crackObject(Crac_id).cracLibType.Length
            fanName = crackObject(Crac_id).cracLibType
        Else
            textLen = crackObject(Crac_id).cracLibType.Length
            fanName = "Top  Flow"
        End If
        ' Only FlowType 0 and 2 get a label. Non-raised floors always show a fixed flow name,
        ' while textLen still takes the length of the library type.
        If crackObject(Crac_id).FlowType = 0 Or crackObject(Crac_id).FlowType = 2 Then
            crackObject(Crac_id).makeText = drawtext_crac(crackObject(Crac_id).XPos, crackObject(Crac_id).YPos, crackObject(Crac_id).Len, crackObject(Crac_id).Wid, Color.Black, 0, crackObject(Crac_id).loc, textLen, fanName)
        ElseIf crackObject(Crac_id).FlowType = 1 Then
            crackObject(Crac_id).makeText = Nothing
        End If

        ' The outline and the full crack graphic are rebuilt from the graph-unit rectangle,
        ' together with the label and arrow references prepared above.
        crackObject(Crac_id).recObject = drawrec_crac(crackObject(Crac_id).XPos, crackObject(Crac_id).YPos, crackObject(Crac_id).Len, crackObject(Crac_id).Wid, Color.Black, 0, crackObject(Crac_id).loc)
        createCrackObject(crackObject(Crac_id).XPos, crackObject(Crac_id).YPos, crackObject(Crac_id).Len, crackObject(Crac_id).Wid, crackObject(Crac_id).color, _
                                 crackObject(Crac_id).name, crackObject(Crac_id).CrackStatus, crackObject(Crac_id).statObject, crackObject(Crac_id).turningVane, _
                                 crackObject(Crac_id).dirObject, crackObject(Crac_id).FlowDirection, crackObject(Crac_id).turobject, Crac_id, crackObject(Crac_id).recObject, _
                                 crackObject(Crac_id).makeText, crackObject(Crac_id).coilstat, crackObject(Crac_id).FlowType)
        ' CType from Double to Integer rounds to the nearest whole number, with halves going to
        ' the even value: 10.5 becomes 10 and 11.5 becomes 12. The hit region can therefore differ
        ' from the drawn rectangle by up to half a unit per edge.
        Pat.AddRectangle(New Rectangle(CType(crackObject(Crac_id).XPos, Integer), CType(crackObject(Crac_id).YPos, Integer), CType(crackObject(Crac_id).Len, Integer), CType(crackObject(Crac_id).Wid, Integer)))
        crackObject(Crac_id).reg = New Region(Pat)
        ' Stores gObject as it stands after createCrackObject. Its Width and Height drive the
        ' layout choice below.
        crackObject(Crac_id).crackGraphicObject = gObject


        '########-------------modify flow areas according to the flow direction
        If gObject.Width > gObject.Height And crlen < crwid Then ' width is greater than height then flow direction is X and Z
            If crackObject(Crac_id).FlowType = 0 Then
                ' FlowType 0 places num inlets side by side with a gap of Delta_x before, between
                ' and after them. For example, a 72 length, num 2 and Delta_x 4 give (72 - 3 × 4)
                ' / 2 = 30 each. The width keeps a Delta_z margin on both sides.
                crackObject(Crac_id).inl.len = (((crackObject(Crac_id).Len * 12 / convertGraphLength - ((crackObject(Crac_id).inl.num + 1) * Delta_x)) / crackObject(Crac_id).inl.num))
                crackObject(Crac_id).inl.wid = (crackObject(Crac_id).Wid * 12 / convertGraphLength - (2 * Delta_z))
            ElseIf crackObject(Crac_id).FlowType = 1 Then
                If crackObject(Crac_id).Frontflowdir = "+X" Or _
                       crackObject(Crac_id).Frontflowdir = "-X" Then
                    ' For FlowType 1 the face height is divided among the inlets. The other side
                    ' is the graph length taken back through 12 / convertGraphLength.
                    crackObject(Crac_id).inl.len = returntofeetindex(crackObject(Crac_id).Hgh, crackObject(Crac_id).hghUnit) * 12 / crackObject(Crac_id).inl.num
                    crackObject(Crac_id).inl.wid = crackObject(Crac_id).Wid * 12 / convertGraphLength

                Else
                    crackObject(Crac_id).inl.len = crackObject(Crac_id).Len * 12 / convertGraphLength
                    crackObject(Crac_id).inl.wid = returntofeetindex(crackObject(Crac_id).Hgh, crackObject(Crac_id).hghUnit) * 12 / crackObject(Crac_id).inl.num
                End If

            End If
            ' FlowType 2 keeps the stored inlet size and only converts it from its own lunit and
            ' wunit with the same times-12 scaling.
            If crackObject(Crac_id).FlowType = 2 Then
                crackObject(Crac_id).inl.len = returntofeetindex(crackObject(Crac_id).inl.len, crackObject(Crac_id).inl.lunit) * 12
                crackObject(Crac_id).inl.wid = returntofeetindex(crackObject(Crac_id).inl.wid, crackObject(Crac_id).inl.wunit) * 12
            End If

            ' Setting lunit and wunit to 1 marks the values as converted. This matches index 1
            ' being inches in the unit lists above.
            crackObject(Crac_id).inl.lunit = 1
            crackObject(Crac_id).inl.wunit = 1
            If Not crackObject(Crac_id).FlowType = 2 Then
                ' ReDim with num gives num + 1 elements, indices 0 to num. The loop fills only 0
                ' to num - 1, so the last slot stays 0. If num is 0, the divisions above give
                ' Infinity or NaN without raising, and the loop does nothing.
                ReDim crackObject(Crac_id).inl.offx(crackObject(Crac_id).inl.num)
                ReDim crackObject(Crac_id).inl.offxu(crackObject(Crac_id).inl.num)
                ReDim crackObject(Crac_id).inl.offz(crackObject(Crac_id).inl.num)
                ReDim crackObject(Crac_id).inl.offzu(crackObject(Crac_id).inl.num)

                ' In this wide case, offsets advance along x. With the example above, inlet 0 sits
                ' at 4 and inlet 1 at 4 + 30 + 4 = 38, ending at 68 and leaving the 4 margin
                ' before 72. FlowType 1 puts every inlet at 0.
                Dim tempj As Double = Delta_x
                Dim tempi As Double = Delta_z
                For i As Integer = 0 To crackObject(Crac_id).inl.num - 1
                    If crackObject(Crac_id).FlowType <> 1 Then
                        crackObject(Crac_id).inl.offx(i) = tempj
                        crackObject(Crac_id).inl.offz(i) = tempi
                    Else
                        crackObject(Crac_id).inl.offx(i) = 0
                        crackObject(Crac_id).inl.offz(i) = 0
                    End If
                    crackObject(Crac_id).inl.offxu(i) = 1
                    crackObject(Crac_id).inl.offzu(i) = 1
                    tempj = tempj + (crackObject(Crac_id).inl.len) + Delta_x
                Next

            End If
        End If
        ' This is the tall case. Inlets are stacked along z instead, so the roles of length and
        ' width, and of Delta_x and Delta_z, swap.
        If gObject.Width < gObject.Height And crlen > crwid Then
            If crackObject(Crac_id).FlowType = 0 Then
                crackObject(Crac_id).inl.len = (crackObject(Crac_id).Len * 12 / convertGraphLength - (2 * Delta_x))
                ' With Wid 72, num 3 and Delta_z 3, each inlet is (72 - 4 × 3) / 3 = 20 wide. The
                ' length keeps a 2 × Delta_x margin.
                crackObject(Crac_id).inl.wid = ((crackObject(Crac_id).Wid * 12 / convertGraphLength - ((crackObject(Crac_id).inl.num + 1) * Delta_z)) / crackObject(Crac_id).inl.num)
            ElseIf crackObject(Crac_id).FlowType = 1 Then
                If crackObject(Crac_id).Frontflowdir = "+X" Or _
                       crackObject(Crac_id).Frontflowdir = "-X" Then
                    crackObject(Crac_id).inl.len = returntofeetindex(crackObject(Crac_id).Hgh, crackObject(Crac_id).hghUnit) * 12 / crackObject(Crac_id).inl.num
                    crackObject(Crac_id).inl.wid = crackObject(Crac_id).Wid * 12 / convertGraphLength

                Else
                    crackObject(Crac_id).inl.len = crackObject(Crac_id).Len * 12 / convertGraphLength
                    crackObject(Crac_id).inl.wid = returntofeetindex(crackObject(Crac_id).Hgh, crackObject(Crac_id).hghUnit) * 12 / crackObject(Crac_id).inl.num
                End If
            End If
            If crackObject(Crac_id).FlowType = 2 Then
                crackObject(Crac_id).inl.len = returntofeetindex(crackObject(Crac_id).inl.len, crackObject(Crac_id).inl.lunit) * 12
                crackObject(Crac_id).inl.wid = returntofeetindex(crackObject(Crac_id).inl.wid, crackObject(Crac_id).inl.wunit) * 12
            End If

            crackObject(Crac_id).inl.lunit = 1
            crackObject(Crac_id).inl.wunit = 1
            If Not crackObject(Crac_id).FlowType = 2 Then
                ReDim crackObject(Crac_id).inl.offx(crackObject(Crac_id).inl.num)
                ReDim crackObject(Crac_id).inl.offxu(crackObject(Crac_id).inl.num)
                ReDim crackObject(Crac_id).inl.offz(crackObject(Crac_id).inl.num)
                ReDim crackObject(Crac_id).inl.offzu(crackObject(Crac_id).inl.num)

                Dim tempj As Double = Delta_x
                Dim tempi As Double = Delta_z
                ' tempi starts at Delta_z and grows by wid + Delta_z, giving 3, 26 and 49 in the
                ' example above. Only FlowType 0 uses these values; FlowType 1 sets 0.
                For i As Integer = 0 To crackObject(Crac_id).inl.num - 1
                    If crackObject(Crac_id).FlowType = 0 Then
                        crackObject(Crac_id).inl.offx(i) = tempj
                        crackObject(Crac_id).inl.offz(i) = tempi
                    ElseIf crackObject(Crac_id).FlowType = 1 Then
                        crackObject(Crac_id).inl.offx(i) = 0
                        crackObject(Crac_id).inl.offz(i) = 0
                    End If

                    crackObject(Crac_id).inl.offxu(i) = 1
                    crackObject(Crac_id).inl.offzu(i) = 1
                    tempi = tempi + (crackObject(Crac_id).inl.wid) + Delta_z
                Next

            End If
        End If
        ' Outlets use the same wide-case split as inlets. For FlowType 1, though, the full height
        ' times 12 is used without dividing by num.
        If gObject.Width > gObject.Height And crlen < crwid Then
            If crackObject(Crac_id).FlowType = 0 Then
                crackObject(Crac_id).out.len = (crackObject(Crac_id).Len * 12 / convertGraphLength - ((crackObject(Crac_id).out.num + 1) * Delta_x)) / crackObject(Crac_id).out.num
                crackObject(Crac_id).out.wid = crackObject(Crac_id).Wid * 12 / convertGraphLength - (2 * Delta_z)
            ElseIf crackObject(Crac_id).FlowType = 1 Then
                If crackObject(Crac_id).Frontflowdir = "+X" Or _
                       crackObject(Crac_id).Frontflowdir = "-X" Then
                    crackObject(Crac_id).out.len = returntofeetindex(crackObject(Crac_id).Hgh, crackObject(Crac_id).hghUnit) * 12
                    crackObject(Crac_id).out.wid = crackObject(Crac_id).Wid * 12 / convertGraphLength
                Else
                    crackObject(Crac_id).out.len = crackObject(Crac_id).Len * 12 / convertGraphLength
                    crackObject(Crac_id).out.wid = returntofeetindex(crackObject(Crac_id).Hgh, crackObject(Crac_id).hghUnit) * 12
                End If

            End If
            ' For FlowType 2 the outlet size, units and offsets are left exactly as they were.
            ' Only FlowType 0 and 1 are re-laid out here.
            If Not crackObject(Crac_id).FlowType = 2 Then
                crackObject(Crac_id).out.lunit = 1
                crackObject(Crac_id).out.wunit = 1
                ReDim crackObject(Crac_id).out.offx(crackObject(Crac_id).out.num)
                ReDim crackObject(Crac_id).out.offxu(crackObject(Crac_id).out.num)
                ReDim crackObject(Crac_id).out.offz(crackObject(Crac_id).out.num)
                ReDim crackObject(Crac_id).out.offzu(crackObject(Crac_id).out.num)

                Dim tempj As Double = Delta_x
                Dim tempi As Double = Delta_z
                For i As Integer = 0 To crackObject(Crac_id).out.num - 1
                    If crackObject(Crac_id).FlowType = 0 Then
                        crackObject(Crac_id).out.offx(i) = tempj
                        crackObject(Crac_id).out.offz(i) = tempi
                    ElseIf crackObject(Crac_id).FlowType = 1 Or crackObject(Crac_id).FlowType = 2 Then
                        crackObject(Crac_id).out.offx(i) = 0
                        crackObject(Crac_id).out.offz(i) = 0
                    End If

                    crackObject(Crac_id).out.offxu(i) = 1
                    crackObject(Crac_id).out.offzu(i) = 1
                    ' Offsets advance along x by the outlet length plus Delta_x, the same way as
                    ' the inlet x spacing.
                    tempj = tempj + (crackObject(Crac_id).out.len) + Delta_x
                Next
            End If

        End If
        ' This is the tall outlet case: outlets are stacked along z with Delta_z gaps, mirroring
        ' the tall inlet case.
        If gObject.Width < gObject.Height And crlen > crwid Then

            If crackObject(Crac_id).FlowType = 0 Then
                crackObject(Crac_id).out.len = crackObject(Crac_id).Len * 12 / convertGraphLength - 2 * Delta_x
                crackObject(Crac_id).out.wid = (crackObject(Crac_id).Wid * 12 / convertGraphLength - (crackObject(Crac_id).out.num + 1) * Delta_z) / crackObject(Crac_id).out.num
            ElseIf crackObject(Crac_id).FlowType = 1 Then
                If crackObject(Crac_id).Frontflowdir = "+X" Or _
                       crackObject(Crac_id).Frontflowdir = "-X" Then
                    crackObject(Crac_id).out.len = returntofeetindex(crackObject(Crac_id).Hgh, crackObject(Crac_id).hghUnit) * 12
                    crackObject(Crac_id).out.wid = crackObject(Crac_id).Wid * 12 / convertGraphLength
                Else
                    crackObject(Crac_id).out.len = crackObject(Crac_id).Len * 12 / convertGraphLength
                    crackObject(Crac_id).out.wid = returntofeetindex(crackObject(Crac_id).Hgh, crackObject(Crac_id).hghUnit) * 12
                End If

            End If
            If Not crackObject(Crac_id).FlowType = 2 Then
                crackObject(Crac_id).out.lunit = 1
                crackObject(Crac_id).out.wunit = 1
                ReDim crackObject(Crac_id).out.offx(crackObject(Crac_id).out.num)
                ReDim crackObject(Crac_id).out.offxu(crackObject(Crac_id).out.num)
                ReDim crackObject(Crac_id).out.offz(crackObject(Crac_id).out.num)
                ReDim crackObject(Crac_id).out.offzu(crackObject(Crac_id).out.num)

                Dim tempj As Double = Delta_x
                Dim tempi As Double = Delta_z
                For i As Integer = 0 To crackObject(Crac_id).out.num - 1

                    If crackObject(Crac_id).FlowType = 0 Then
                        crackObject(Crac_id).out.offx(i) = tempj
                        crackObject(Crac_id).out.offz(i) = tempi
                    ElseIf crackObject(Crac_id).FlowType = 1 Or crackObject(Crac_id).FlowType = 2 Then
                        crackObject(Crac_id).out.offx(i) = 0
                        crackObject(Crac_id).out.offz(i) = 0
                    End If

                    crackObject(Crac_id).out.offxu(i) = 1
                    crackObject(Crac_id).out.offzu(i) = 1
                    ' Outlet z offsets grow by the outlet width plus Delta_z for each outlet.
                    tempi = tempi + (crackObject(Crac_id).out.wid) + Delta_z
                Next

            End If
        End If
        ' Undoes the graph mapping of XPos and YPos, giving feet. Continuing the earlier example,
        ' (115.617 - 50) / 10 = 6.5617.
        crackObject(Crac_id).flag = True
        crackObject(Crac_id).XPos = (crackObject(Crac_id).XPos - Origin_x) / convertGraphLength
        crackObject(Crac_id).YPos = (crackObject(Crac_id).YPos - Origin_y) / convertGraphLength
        ' Converts feet back to the selected unit: 6.5617 × 0.3048 ≈ 2 meters. This returns the
        ' position to the value the user entered. An index outside 0–4 leaves it in feet.
        Select Case editCrackXUnit.SelectedIndex
            Case 0 'feet

                crackObject(Crac_id).XPos = 1 * crackObject(Crac_id).XPos
            Case 1 'inches
                crackObject(Crac_id).XPos = 12 * crackObject(Crac_id).XPos
            Case 2 'meter

                crackObject(Crac_id).XPos = 0.3048 * crackObject(Crac_id).XPos
            Case 3 'centimeters

                crackObject(Crac_id).XPos = 30.48 * crackObject(Crac_id).XPos
            Case 4 'millimeters

                crackObject(Crac_id).XPos = 304.8 * crackObject(Crac_id).XPos
        End Select


        ' YPos goes through the same conversion back, keyed on the Y unit combo.
        Select Case editCrackYUnit.SelectedIndex
            Case 0 'feet

                crackObject(Crac_id).YPos = 1 * crackObject(Crac_id).YPos
            Case 1 'inches
                crackObject(Crac_id).YPos = 12 * crackObject(Crac_id).YPos
            Case 2 'meter

                crackObject(Crac_id).YPos = 0.3048 * crackObject(Crac_id).YPos
            Case 3 'centimeters

                crackObject(Crac_id).YPos = 30.48 * crackObject(Crac_id).YPos
            Case 4 'millimeters

                crackObject(Crac_id).YPos = 304.8 * crackObject(Crac_id).YPos
        End Select

        crack_count = crack_count + 1
        ' The shared fields from here on receive the edited crack's values, with the position in
        ' the user's units.
        crx = crackObject(Crac_id).XPos
        cry = crackObject(Crac_id).YPos
        ' crlen and crwid are recomputed from the graph-unit Len and Wid. Len × 12 /
        ' convertGraphLength gives the feet length times 12, matching the scale of the earlier
        ' sizes from returntofeetindex.
        If crackObject(Crac_id).FlowType = 0 Then
            crlen = crackObject(Crac_id).Len * 12 / convertGraphLength
            crwid = crackObject(Crac_id).Wid * 12 / convertGraphLength
        ElseIf crackObject(Crac_id).FlowType = 1 Then
            If crackObject(Crac_id).Frontflowdir = "+X" Or _
               crackObject(Crac_id).Frontflowdir = "-X" Then
                crlen = returntofeetindex(crackObject(Crac_id).Hgh, crackObject(Crac_id).hghUnit) * 12
                crwid = crackObject(Crac_id).Wid * 12 / convertGraphLength
            Else
                crlen = crackObject(Crac_id).Len * 12 / convertGraphLength
                crwid = returntofeetindex(crackObject(Crac_id).Hgh, crackObject(Crac_id).hghUnit) * 12
            End If
        End If


        If crackObject(Crac_id).FlowType = 2 Then
            If crackObject(Crac_id).Frontflowdir = "+X" Or _
         crackObject(Crac_id).Frontflowdir = "-X" Then
                crlen = returntofeetindex(crackObject(Crac_id).Hgh, crackObject(Crac_id).hghUnit) * 12
                crwid = crackObject(Crac_id).Wid * 12 / convertGraphLength
            Else
                crlen = crackObject(Crac_id).Len * 12 / convertGraphLength
                crwid = returntofeetindex(crackObject(Crac_id).Hgh, crackObject(Crac_id).hghUnit) * 12
            End If
        End If




        ' All four shared unit indices are set to 1, regardless of the X and Y units chosen in the
        ' panel.
        crxu = 1
        cryu = 1
        crlenu = 1
        crwidu = 1
        inlet_num = crackObject(Crac_id).inl.num
        outlet_num = crackObject(Crac_id).out.num


        ' The shared offset arrays are re-created with num + 1 slots, like the crack's own arrays.
        ' Only indices 0 to num - 1 are copied into them.
        ReDim inlet_offx(crackObject(Crac_id).inl.num)
        ReDim inlet_offxu(crackObject(Crac_id).inl.num)
        ReDim outlet_offx(crackObject(Crac_id).out.num)
        ReDim outlet_offxu(crackObject(Crac_id).out.num)

        ReDim inlet_offz(crackObject(Crac_id).inl.num)
        ReDim inlet_offzu(crackObject(Crac_id).inl.num)
        ReDim outlet_offz(crackObject(Crac_id).out.num)
        ReDim outlet_offzu(crackObject(Crac_id).out.num)
        Dim j As Integer
        ' The copy assumes the crack's inl and out offset arrays hold at least num elements. That
        ' holds for FlowType 0 and 1 when a layout branch ran above.
        For j = 0 To crackObject(Crac_id).inl.num - 1
            inlet_offx(j) = crackObject(Crac_id).inl.offx(j)
            inlet_offxu(j) = crackObject(Crac_id).inl.offxu(j)
            inlet_offz(j) = crackObject(Crac_id).inl.offz(j)
            inlet_offzu(j) = crackObject(Crac_id).inl.offzu(j)
        Next
        For j = 0 To crackObject(Crac_id).out.num - 1
            outlet_offx(j) = crackObject(Crac_id).out.offx(j)
            outlet_offxu(j) = crackObject(Crac_id).out.offxu(j)
            outlet_offz(j) = crackObject(Crac_id).out.offz(j)
            outlet_offzu(j) = crackObject(Crac_id).out.offzu(j)
        Next

        ' The sizes and unit markers of the first inlet and outlet are copied into the shared
        ' fields as they stand after the layout above.
        inlet_len = crackObject(Crac_id).inl.len
        inlet_wid = crackObject(Crac_id).inl.wid
        inlet_lunit = crackObject(Crac_id).inl.lunit
        inlet_wunit = crackObject(Crac_id).inl.wunit
        outlet_len = crackObject(Crac_id).out.len
        outlet_wid = crackObject(Crac_id).out.wid
        outlet_lunit = crackObject(Crac_id).out.lunit
        outlet_wunit = crackObject(Crac_id).out.wunit
    End Sub

End Class
