' Switches the performance-data form between three kinds of cooling specification picked in
' SupCoolSpec: heat, temperature and temperature drop. When the selection changes, the handler
' first scrolls Panel1 to the top. It then shows the matching panel and unit combo and locks or
' unlocks the whole entry grid through enableInputsforCRAC, based on one flag per kind. Last, it
' copies the first supdatanum stored values of that kind from SupCoolSpeciModule into the heatData
' text boxes. The handler only reads the flags, unit indexes and supdatanum, so they must hold
' current values before the selection changes.
Imports Welvoro.RSFLib
Imports GraphicObjects
Imports GraphicsSurface
Imports Welvoro.CoolSim
Imports Welvoro.Comm.Graphics
Imports Welvoro.Comm.Gui.Forms

Partial Public Class PerformanceDataForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Sets Enabled on the point-count box, the thermostat value and unit controls, the three unit
    ''' combos and all seventeen air and seventeen heat data boxes in one call. Passing False locks
    ''' the entry grid and True reopens it. A data control added to the form later must also be
    ''' listed here, or it will stay editable while the others are locked.
    ''' </summary>
    Public Sub enableInputsforCRAC(ByVal state As Boolean)
        Me.DataNum.Enabled = state
        Me.editthermotemp.Enabled = state
        Me.editthermotempUnit.Enabled = state
        Me.retU.Enabled = state
        Me.tempU.Enabled = state
        Me.heatU.Enabled = state
        Me.airData1.Enabled = state
        Me.airData2.Enabled = state
        Me.airData3.Enabled = state
        Me.airData4.Enabled = state
        Me.airData5.Enabled = state
        Me.airData6.Enabled = state
        Me.airData7.Enabled = state
        Me.airData8.Enabled = state
        Me.airData9.Enabled = state
        Me.airData10.Enabled = state
        Me.airData11.Enabled = state
        Me.airData12.Enabled = state
        Me.airdata13.Enabled = state
        Me.airData14.Enabled = state
        Me.airData15.Enabled = state
        Me.airData16.Enabled = state
        Me.airData17.Enabled = state
        Me.heatData1.Enabled = state
        Me.heatData2.Enabled = state
        Me.heatData3.Enabled = state
        Me.heatData4.Enabled = state
        Me.heatData5.Enabled = state
        Me.heatData6.Enabled = state
        Me.heatData7.Enabled = state
        Me.heatData8.Enabled = state
        Me.heatData9.Enabled = state
        Me.heatData10.Enabled = state
        Me.heatData11.Enabled = state
        Me.heatData12.Enabled = state
        Me.heatData13.Enabled = state
        Me.heatData14.Enabled = state
        Me.heatData15.Enabled = state
        Me.heatData16.Enabled = state
        Me.heatData17.Enabled = state
    End Sub

    ''' <summary>
    ''' Runs each time the user picks a specification kind. Each kind follows the same pattern:
    ''' apply its lock flag, show its panel and unit combo, then fill the data boxes from that
    ''' kind's stored array.
    ''' </summary>
    Private Sub SupCoolSpec_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles SupCoolSpec.SelectedIndexChanged

        ' DataNum's text is converted to Integer implicitly. Text that is not numeric makes this
        ' conversion throw, and the handler then stops before any panel, lock or value changes.
        Dim Num As Integer = DataNum.Text
        Dim SpecIndex As Integer
        ' SelectedIndex is -1 when nothing is selected. That value, or any index above 2, matches
        ' no Case, so only the scroll reset and the fu update run.
        SpecIndex = Me.SupCoolSpec.SelectedIndex
        ' Resets the scroll origin so the panel shown next starts at its top instead of keeping
        ' the previous kind's scroll offset.
        Me.Panel1.AutoScrollPosition = New Point(0, 0)
        Select Case SpecIndex
            Case 0
                ' When supcool is True, every input is disabled; otherwise all of them are
                ' re-enabled. Both branches set the lock state, so switching kinds never carries
                ' over the lock state of the previous kind.
                If supcool = True Then
                    enableInputsforCRAC(False)
                Else
                    enableInputsforCRAC(True)
                End If
                ' The heat kind is the only one that shows HeatPanel and heatU; the other two
                ' panels and tempU are hidden.
                Me.HeatPanel.Visible = True
                Me.TempPanel.Visible = False
                Me.tempDropPanel.Visible = False
                Me.heatU.Visible = True
                ' Restores the stored heat unit index. Assigning SelectedIndex raises heatU's
                ' SelectedIndexChanged when the value differs, and an index outside the combo's
                ' item range throws.
                Me.heatU.SelectedIndex = cpUnit
                Me.tempU.Visible = False


                ' Each If below fills one more box, so together they copy entries 0 to
                ' supdatanum−1 of supdata4 into heatData1 onward. For example, with supdatanum = 6
                ' this first block fills boxes 1 to 4 and the next two fill boxes 5 and 6, while
                ' boxes 7 to 17 keep their old text. A supdatanum below 4 or above 17 writes
                ' nothing.
                If supdatanum = 4 Or supdatanum = 5 Or supdatanum = 6 Or supdatanum = 7 Or supdatanum = 8 Or supdatanum = 9 Or supdatanum = 10 Or supdatanum = 11 Or supdatanum = 12 Or supdatanum = 13 Or supdatanum = 14 Or supdatanum = 15 Or supdatanum = 16 Or supdatanum = 17 Then
                    heatData1.Text = SupCoolSpeciModule.supdata4(0)
                    heatData2.Text = SupCoolSpeciModule.supdata4(1)
                    heatData3.Text = SupCoolSpeciModule.supdata4(2)
                    heatData4.Text = SupCoolSpeciModule.supdata4(3)
                End If
                ' From here each condition starts one value higher than the one before, so box N
                ' is written only when supdatanum is at least N.
                If supdatanum = 5 Or supdatanum = 6 Or supdatanum = 7 Or supdatanum = 8 Or supdatanum = 9 Or supdatanum = 10 Or supdatanum = 11 Or supdatanum = 12 Or supdatanum = 13 Or supdatanum = 14 Or supdatanum = 15 Or supdatanum = 16 Or supdatanum = 17 Then
                    heatData5.Text = SupCoolSpeciModule.supdata4(4)
                End If
                If supdatanum = 6 Or supdatanum = 7 Or supdatanum = 8 Or supdatanum = 9 Or supdatanum = 10 Or supdatanum = 11 Or supdatanum = 12 Or supdatanum = 13 Or supdatanum = 14 Or supdatanum = 15 Or supdatanum = 16 Or supdatanum = 17 Then
                    heatData6.Text = SupCoolSpeciModule.supdata4(5)
                End If
                If supdatanum = 7 Or supdatanum = 8 Or supdatanum = 9 Or supdatanum = 10 Or supdatanum = 11 Or supdatanum = 12 Or supdatanum = 13 Or supdatanum = 14 Or supdatanum = 15 Or supdatanum = 16 Or supdatanum = 17 Then
                    heatData7.Text = SupCoolSpeciModule.supdata4(6)
                End If
                If supdatanum = 8 Or supdatanum = 9 Or supdatanum = 10 Or supdatanum = 11 Or supdatanum = 12 Or supdatanum = 13 Or supdatanum = 14 Or supdatanum = 15 Or supdatanum = 16 Or supdatanum = 17 Then
                    heatData8.Text = SupCoolSpeciModule.supdata4(7)
                End If
                If supdatanum = 9 Or supdatanum = 10 Or supdatanum = 11 Or supdatanum = 12 Or supdatanum = 13 Or supdatanum = 14 Or supdatanum = 15 Or supdatanum = 16 Or supdatanum = 17 Then
                    heatData9.Text = SupCoolSpeciModule.supdata4(8)
                End If
                If supdatanum = 10 Or supdatanum = 11 Or supdatanum = 12 Or supdatanum = 13 Or supdatanum = 14 Or supdatanum = 15 Or supdatanum = 16 Or supdatanum = 17 Then
                    heatData10.Text = SupCoolSpeciModule.supdata4(9)
                End If
                If supdatanum = 11 Or supdatanum = 12 Or supdatanum = 13 Or supdatanum = 14 Or supdatanum = 15 Or supdatanum = 16 Or supdatanum = 17 Then
                    heatData11.Text = SupCoolSpeciModule.supdata4(10)
                End If
                If supdatanum = 12 Or supdatanum = 13 Or supdatanum = 14 Or supdatanum = 15 Or supdatanum = 16 Or supdatanum = 17 Then
                    heatData12.Text = SupCoolSpeciModule.supdata4(11)
                End If
                If supdatanum = 13 Or supdatanum = 14 Or supdatanum = 15 Or supdatanum = 16 Or supdatanum = 17 Then
                    heatData13.Text = SupCoolSpeciModule.supdata4(12)
                End If
                If supdatanum = 14 Or supdatanum = 15 Or supdatanum = 16 Or supdatanum = 17 Then
                    heatData14.Text = SupCoolSpeciModule.supdata4(13)
                End If
                If supdatanum = 15 Or supdatanum = 16 Or supdatanum = 17 Then
                    heatData15.Text = SupCoolSpeciModule.supdata4(14)
                End If
                If supdatanum = 16 Or supdatanum = 17 Then
                    heatData16.Text = SupCoolSpeciModule.supdata4(15)
                End If
                ' Only a supdatanum of exactly 17 reaches the last box and index 16, the highest
                ' entry any of the three arrays is read at.
                If supdatanum = 17 Then
                    heatData17.Text = SupCoolSpeciModule.supdata4(16)
                End If


            Case 1
                ' supsuptemp decides the lock state for the temperature kind in the same way
                ' supcool does for heat.
                If supsuptemp = True Then
                    enableInputsforCRAC(False)
                Else
                    enableInputsforCRAC(True)
                End If
                ' Shows TempPanel and swaps the heat unit combo for tempU, which is set to the
                ' stored temperature unit index.
                Me.HeatPanel.Visible = False
                Me.TempPanel.Visible = True
                Me.tempDropPanel.Visible = False
                Me.tempU.Visible = True
                Me.tempU.SelectedIndex = tmUnit
                Me.heatU.Visible = False

                ' Same cascade as the heat case but reading supdata3. The values still go into the
                ' heatData boxes, so they replace whatever the heat case wrote there. With
                ' supdatanum = 10, heatData1 to heatData10 receive supdata3(0) to supdata3(9).
                If supdatanum = 4 Or supdatanum = 5 Or supdatanum = 6 Or supdatanum = 7 Or supdatanum = 8 Or supdatanum = 9 Or supdatanum = 10 Or supdatanum = 11 Or supdatanum = 12 Or supdatanum = 13 Or supdatanum = 14 Or supdatanum = 15 Or supdatanum = 16 Or supdatanum = 17 Then
                    heatData1.Text = SupCoolSpeciModule.supdata3(0)
                    heatData2.Text = SupCoolSpeciModule.supdata3(1)
                    heatData3.Text = SupCoolSpeciModule.supdata3(2)
                    heatData4.Text = SupCoolSpeciModule.supdata3(3)
                End If
                ' Box 5 and each later box are again written only when supdatanum reaches that
                ' box's number.
                If supdatanum = 5 Or supdatanum = 6 Or supdatanum = 7 Or supdatanum = 8 Or supdatanum = 9 Or supdatanum = 10 Or supdatanum = 11 Or supdatanum = 12 Or supdatanum = 13 Or supdatanum = 14 Or supdatanum = 15 Or supdatanum = 16 Or supdatanum = 17 Then
                    heatData5.Text = SupCoolSpeciModule.supdata3(4)
                End If
                If supdatanum = 6 Or supdatanum = 7 Or supdatanum = 8 Or supdatanum = 9 Or supdatanum = 10 Or supdatanum = 11 Or supdatanum = 12 Or supdatanum = 13 Or supdatanum = 14 Or supdatanum = 13 Or supdatanum = 14 Or supdatanum = 15 Or supdatanum = 16 Or supdatanum = 17 Then
                    heatData6.Text = SupCoolSpeciModule.supdata3(5)
                End If
                If supdatanum = 7 Or supdatanum = 8 Or supdatanum = 9 Or supdatanum = 10 Or supdatanum = 11 Or supdatanum = 12 Or supdatanum = 13 Or supdatanum = 14 Or supdatanum = 15 Or supdatanum = 16 Or supdatanum = 17 Then
                    heatData7.Text = SupCoolSpeciModule.supdata3(6)
                End If
                If supdatanum = 8 Or supdatanum = 9 Or supdatanum = 10 Or supdatanum = 11 Or supdatanum = 12 Or supdatanum = 13 Or supdatanum = 14 Or supdatanum = 15 Or supdatanum = 16 Or supdatanum = 17 Then
                    heatData8.Text = SupCoolSpeciModule.supdata3(7)
                End If
                If supdatanum = 9 Or supdatanum = 10 Or supdatanum = 11 Or supdatanum = 12 Or supdatanum = 13 Or supdatanum = 14 Or supdatanum = 15 Or supdatanum = 16 Or supdatanum = 17 Then
                    heatData9.Text = SupCoolSpeciModule.supdata3(8)
                End If
                If supdatanum = 10 Or supdatanum = 11 Or supdatanum = 12 Or supdatanum = 13 Or supdatanum = 14 Or supdatanum = 15 Or supdatanum = 16 Or supdatanum = 17 Then
                    heatData10.Text = SupCoolSpeciModule.supdata3(9)
                End If
                If supdatanum = 11 Or supdatanum = 12 Or supdatanum = 13 Or supdatanum = 14 Or supdatanum = 15 Or supdatanum = 16 Or supdatanum = 17 Then
                    heatData11.Text = SupCoolSpeciModule.supdata3(10)
                End If
                If supdatanum = 12 Or supdatanum = 13 Or supdatanum = 14 Or supdatanum = 15 Or supdatanum = 16 Or supdatanum = 17 Then
                    heatData12.Text = SupCoolSpeciModule.supdata3(11)
                End If
                If supdatanum = 13 Or supdatanum = 14 Or supdatanum = 15 Or supdatanum = 16 Or supdatanum = 17 Then
                    heatData13.Text = SupCoolSpeciModule.supdata3(12)
                End If
                If supdatanum = 14 Or supdatanum = 15 Or supdatanum = 16 Or supdatanum = 17 Then
                    heatData14.Text = SupCoolSpeciModule.supdata3(13)
                End If
                If supdatanum = 15 Or supdatanum = 16 Or supdatanum = 17 Then
                    heatData15.Text = SupCoolSpeciModule.supdata3(14)
                End If
                If supdatanum = 16 Or supdatanum = 17 Then
                    heatData16.Text = SupCoolSpeciModule.supdata3(15)
                End If
                ' As in the heat case, only 17 points reach heatData17.
                If supdatanum = 17 Then
                    heatData17.Text = SupCoolSpeciModule.supdata3(16)
                End If


            Case 2
                ' suptempdrop is the lock flag for the temperature-drop kind.
                If suptempdrop = True Then
                    enableInputsforCRAC(False)
                Else
                    enableInputsforCRAC(True)
                End If
                ' Shows tempDropPanel and hides the heat and temperature panels.
                Me.HeatPanel.Visible = False
                Me.TempPanel.Visible = False
                Me.tempDropPanel.Visible = True
                ' The temperature-drop kind uses tempU and tmUnit, the same as the temperature
                ' kind, so both kinds show the same temperature unit selection.
                Me.tempU.Visible = True
                Me.tempU.SelectedIndex = tmUnit
                Me.heatU.Visible = False

                ' Same cascade again, reading supdata5 into heatData1 onward. With supdatanum = 4,
                ' only this first block runs and boxes 5 to 17 are left untouched.
                If supdatanum = 4 Or supdatanum = 5 Or supdatanum = 6 Or supdatanum = 7 Or supdatanum = 8 Or supdatanum = 9 Or supdatanum = 10 Or supdatanum = 11 Or supdatanum = 12 Or supdatanum = 13 Or supdatanum = 14 Or supdatanum = 15 Or supdatanum = 16 Or supdatanum = 17 Then
                    heatData1.Text = SupCoolSpeciModule.supdata5(0)
                    heatData2.Text = SupCoolSpeciModule.supdata5(1)
                    heatData3.Text = SupCoolSpeciModule.supdata5(2)
                    heatData4.Text = SupCoolSpeciModule.supdata5(3)
                End If
                ' The boxes above the fourth are filled one per step, following the same
                ' supdatanum thresholds as the other two kinds.
                If supdatanum = 5 Or supdatanum = 6 Or supdatanum = 7 Or supdatanum = 8 Or supdatanum = 9 Or supdatanum = 10 Or supdatanum = 11 Or supdatanum = 12 Or supdatanum = 13 Or supdatanum = 14 Or supdatanum = 15 Or supdatanum = 16 Or supdatanum = 17 Then
                    heatData5.Text = SupCoolSpeciModule.supdata5(4)
                End If
                If supdatanum = 6 Or supdatanum = 7 Or supdatanum = 8 Or supdatanum = 9 Or supdatanum = 10 Or supdatanum = 11 Or supdatanum = 12 Or supdatanum = 13 Or supdatanum = 14 Or supdatanum = 15 Or supdatanum = 16 Or supdatanum = 17 Then
                    heatData6.Text = SupCoolSpeciModule.supdata5(5)
                End If
                If supdatanum = 7 Or supdatanum = 8 Or supdatanum = 9 Or supdatanum = 10 Or supdatanum = 11 Or supdatanum = 12 Or supdatanum = 13 Or supdatanum = 14 Or supdatanum = 15 Or supdatanum = 16 Or supdatanum = 17 Then
                    heatData7.Text = SupCoolSpeciModule.supdata5(6)
                End If
                If supdatanum = 8 Or supdatanum = 9 Or supdatanum = 10 Or supdatanum = 11 Or supdatanum = 12 Or supdatanum = 13 Or supdatanum = 14 Or supdatanum = 15 Or supdatanum = 16 Or supdatanum = 17 Then
                    heatData8.Text = SupCoolSpeciModule.supdata5(7)
                End If
                If supdatanum = 9 Or supdatanum = 10 Or supdatanum = 11 Or supdatanum = 12 Or supdatanum = 13 Or supdatanum = 14 Or supdatanum = 15 Or supdatanum = 16 Or supdatanum = 17 Then
                    heatData9.Text = SupCoolSpeciModule.supdata5(8)
                End If
                If supdatanum = 10 Or supdatanum = 11 Or supdatanum = 12 Or supdatanum = 13 Or supdatanum = 14 Or supdatanum = 15 Or supdatanum = 16 Or supdatanum = 17 Then
                    heatData10.Text = SupCoolSpeciModule.supdata5(9)
                End If
                If supdatanum = 11 Or supdatanum = 12 Or supdatanum = 13 Or supdatanum = 14 Or supdatanum = 15 Or supdatanum = 16 Or supdatanum = 17 Then
                    heatData11.Text = SupCoolSpeciModule.supdata5(10)
                End If
                If supdatanum = 12 Or supdatanum = 13 Or supdatanum = 14 Or supdatanum = 15 Or supdatanum = 16 Or supdatanum = 17 Then
                    heatData12.Text = SupCoolSpeciModule.supdata5(11)
                End If
                If supdatanum = 13 Or supdatanum = 14 Or supdatanum = 15 Or supdatanum = 16 Or supdatanum = 17 Then
                    heatData13.Text = SupCoolSpeciModule.supdata5(12)
                End If
                If supdatanum = 14 Or supdatanum = 15 Or supdatanum = 16 Or supdatanum = 17 Then
                    heatData14.Text = SupCoolSpeciModule.supdata5(13)
                End If
                If supdatanum = 15 Or supdatanum = 16 Or supdatanum = 17 Then
                    heatData15.Text = SupCoolSpeciModule.supdata5(14)
                End If
                If supdatanum = 16 Or supdatanum = 17 Then
                    heatData16.Text = SupCoolSpeciModule.supdata5(15)
                End If
                ' Again only a count of 17 writes the seventeenth box.
                If supdatanum = 17 Then
                    heatData17.Text = SupCoolSpeciModule.supdata5(16)
                End If


        End Select

        ' Runs after every selection, including one that matched no case. It copies the air flow
        ' unit combo's current index into fu, which is -1 when that combo has no selection.
        fu = AirFlowUnit.SelectedIndex

    End Sub

End Class
