' Computes airflow and heat-load figures for the rack builder form and shows them in summary text
' boxes. Individual heat-load entries become a CFM estimate through returntoDeltaF and
' computetheCFM. Per-rack and all-rack summaries are built by summing server entries held in
' ArrRackInfo. The single-rack summary caches its displayed text and unit indexes in RackServers,
' RackHeatLoad and RackFlowRate, and the unit combo handlers read those cached indexes as the
' source unit when they convert the shown values. Leave handlers check text boxes and put focus
' back on bad input, and most handlers swallow exceptions.
Imports CoolSim

Partial Public Class RackBuilderForm
    Inherits System.Windows.Forms.Form
#Region " Controls "
    ''' <summary>
    ''' One RackBuilderVO per rack, indexed by cmbRacks.SelectedIndex in the single-rack summary and
    ''' walked in full by the row summary.
    ''' </summary>
    Private ArrRackInfo As Object()
#End Region

    Private Sub btnDelete_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnDelete.Click
        Try
            ' The handler only acts when delLbl currently sits inside the panel named "pnlRack",
            ' and then forwards the same sender and event args to AddToolStripMenuItem_Click.
            If delLbl.Parent IsNot Nothing Then
                If delLbl.Parent.Name = "pnlRack" Then
                    AddToolStripMenuItem_Click(sender, e)
                End If
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Sub RackBuilderForm_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseMove
        Try
            ' The hint is only set while the tab control is disabled. The pointer position is
            ' relative to the form and is tested strictly inside the tab control's bounds. Once
            ' set, the tooltip is not cleared here.
            If tabControlList.Enabled = False Then
                If e.X > tabControlList.Location.X And e.X < tabControlList.Location.X + tabControlList.Width And e.Y > tabControlList.Top And e.Y < tabControlList.Top + tabControlList.Height Then
                    toolTip1.SetToolTip(Me, "To drag a server into the rack, please set Average Load to OFF")
                End If
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub txtIndHeatLoad_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtIndHeatLoad.Leave
        Try
            ' VB compares the text numerically with 0, so text that is not a number throws, and
            ' the empty Catch then skips the estimate without a message.
            If txtIndHeatLoad.Text = "" Then
                MsgBox("Please enter proper heat load", MsgBoxStyle.Critical, "CoolSim")
                txtIndHeatLoad.Focus()
                Exit Sub
            ElseIf txtIndHeatLoad.Text = 0 Then
                MsgBox("Heat load cannot be less than or equal to 0", MsgBoxStyle.Critical, "CoolSim")
                txtIndHeatLoad.Focus()
                Exit Sub
            End If
            ' The rise is scaled to °F before the flow is computed, because computetheCFM works in
            ' °F.
            Dim delta_T As Double = returntoDeltaF(txtIndTempRise.Text, cmbIndTempRiseUnit.SelectedIndex)
            Dim prevUnit As Integer = cmbIndFlowRateUnit.SelectedIndex
            ' The flow box receives a CFM figure, so index 0 is selected while the value is
            ' written. The user's earlier unit selection is put back afterwards.
            cmbIndFlowRateUnit.SelectedIndex = 0
            ' The converted value goes to computetheCFM as the heat load, and that method treats
            ' it as watts.
            Dim temp_load As Double = returntoWatt(txtIndHeatLoad.Text, cmbIndHeatLoadUnit.SelectedIndex)
            Dim CFM As Double = computetheCFM(delta_T, temp_load)
            ' CFM is already rounded to a whole number, so the rounding to 3 places here does not
            ' change the result.
            txtIndFlowRate.Text = Math.Round(CFM, 3)
            cmbIndFlowRateUnit.SelectedIndex = prevUnit
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Converts a temperature rise to °F by scaling only, with no 32° offset, so it is valid for
    ''' differences, not absolute temperatures. Indexes 0 and 3 pass through unchanged, 1 and 2
    ''' multiply by 1.8, and any other index passes through. Example: 10 with index 1 gives 18.
    ''' The result is rounded to 3 decimals.
    ''' </summary>
    Function returntoDeltaF(ByVal temp As Double, ByVal tu As Integer) As Double
        Select Case tu
            Case 0
            Case 1
                temp = 1.8 * temp
            Case 2
                temp = 1.8 * temp
            Case 3
                temp = temp
        End Select
        temp = Math.Round(temp, 3)
        Return temp
    End Function

    ''' <summary>
    ''' Solves heat = 60 × density × specific heat × CFM × ΔT for CFM, using 3.4123 BTU/h per watt,
    ''' a density of 0.076 and 0.24 as the specific heat. Example: 1000 W gives 3412.3. With ΔT 18
    ''' the divisor is 60 × 0.076 × 0.24 × 18 = 19.6992, so the flow is 173.22, which rounds to 173.
    ''' Because this is Double division, a ΔT of 0 gives Infinity rather than an exception.
    ''' </summary>
    Function computetheCFM(ByVal delta_T As Double, ByVal heat_load As Double) As Double
        Dim heat_msg As Double = heat_load * 3.4123 ' Watt to BTU
        Dim pressure As Double, CFM As Double
        pressure = 0.076 ' Standard 0°C and 1 atmosphere at sea level,at this conditiion pressure of air in lb/ft ^ 3'
        CFM = heat_msg / (60 * pressure * 0.24 * delta_T)

        '        Volumetric Flow rate in (ft) 3 / min = CFM = V = Volumetric Flow Rate mass flow rate in lb / min = m = lb / min heat capacity or specific heat in BTU / lb °F = C = BTU / (lb °F) Change in temperature(outlet - inlet) in ° F = dT = °F density of air in (lb) / (ft) ^ 3 = p = 0.076 lb / ft k factor = 0.24  '60 * 0.076 * CFM * 0.24 * delta_T = Heat * 3.42
        CFM = Math.Round(CFM, 0)
        Return CFM
    End Function

    Private Sub btnEstimate_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnEstimate.Click
        Try
            ' Runs the group heat-load Leave logic from another part of this class, so the
            ' estimate follows the same validation as leaving that box.
            txtHeatLoad_Leave(sender, e)
        Catch ex As Exception

        End Try
    End Sub
    Private Sub btnIndEstimate_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnIndEstimate.Click
        Try
            ' The button repeats the Leave handler, so validation and the CFM recalculation happen
            ' without moving focus away.
            txtIndHeatLoad_Leave(sender, e)
        Catch ex As Exception

        End Try
    End Sub

    Private Sub txtIndTempRise_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtIndTempRise.Leave
        Try
            ' Only validates the value. Focus goes back to the box so the user cannot leave it
            ' empty or at 0. Non-numeric text throws and is ignored.
            If txtIndTempRise.Text = "" Then
                MsgBox("Please enter proper Temperature rise", MsgBoxStyle.Critical, "CoolSim")
                txtIndTempRise.Focus()
                Exit Sub
            ElseIf txtIndTempRise.Text = 0 Then
                MsgBox("Temperature rise cannot be less than or equal to 0", MsgBoxStyle.Critical, "CoolSim")
                txtIndTempRise.Focus()
                Exit Sub
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub txtIndFlowRate_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtIndFlowRate.Leave
        Try
            ' Same pattern as the temperature-rise check: empty or zero text returns focus, and
            ' other values pass without change.
            If txtIndFlowRate.Text = "" Then
                MsgBox("Please enter proper Flow rate", MsgBoxStyle.Critical, "CoolSim")
                txtIndFlowRate.Focus()
                Exit Sub
            ElseIf txtIndFlowRate.Text = 0 Then
                MsgBox("Flow rate cannot be less than or equal to 0", MsgBoxStyle.Critical, "CoolSim")
                txtIndFlowRate.Focus()
                Exit Sub
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub txtFlowRate_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtFlowRate.Leave
        Try
            ' Validates the group flow-rate box with the same rules as the individual one.
            If txtFlowRate.Text = "" Then
                MsgBox("Please enter proper Flow rate", MsgBoxStyle.Critical, "CoolSim")
                txtFlowRate.Focus()
                Exit Sub
            ElseIf txtFlowRate.Text = 0 Then
                MsgBox("Flow rate cannot be less than or equal to 0", MsgBoxStyle.Critical, "CoolSim")
                txtFlowRate.Focus()
                Exit Sub
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Totals the selected rack. If IndividualFlag is 0, every entry whose Type is "server" in any
    ''' case is summed. If the flag is 1 with zero or one entries, the rack's own heat load and flow
    ''' are used. If the flag is 1 with more entries, the servers are summed and the totals are
    ''' written back into the rack. Afterwards the results are shown in the chosen units and cached
    ''' per rack.
    ''' </summary>
    Private Sub CaluculateRackSummary()
        Dim heat_load As Double = 0
        Dim flow_rate As Double = 0
        Dim NoOfServers As Integer = 0
        Dim rackVO As New RackBuilderVO
        Dim arrCollections As ArrayList
        Dim i As Integer
        If cmbRacks.SelectedIndex = -1 Then
            Exit Sub
        End If
        rackVO = ArrRackInfo(cmbRacks.SelectedIndex)
        If rackVO Is Nothing Then Exit Sub

        arrCollections = rackVO.ArrServerInfo

        'Check whether the rack is in  individual or unit mode
        If rackVO.IndividualFlag = 0 Then
            For i = 0 To arrCollections.Count - 1
                Dim sVO As New ServerVO
                Dim serHL As Double
                Dim serFR As Double
                sVO = arrCollections.Item(i)
                ' Only entries typed "server" add load, flow and count. Other items in the
                ' collection are skipped.
                If sVO.Type.ToString.ToLower = "server" Then
                    serHL = returntoWatt(sVO.DeratedHeatLoad, sVO.HeatLoadUnit)
                    heat_load = heat_load + serHL
                    serFR = returnFlowtoSi(sVO.FlowRate, sVO.FlowRateUnit)
                    flow_rate = flow_rate + serFR
                    NoOfServers = NoOfServers + 1
                End If
            Next
        ElseIf rackVO.IndividualFlag = 1 And (rackVO.ArrServerInfo.Count = 0 Or rackVO.ArrServerInfo.Count = 1) Then
            'Just a Rack is present without any servers
            Dim rackHL As Double
            Dim rackFR As Double

            rackHL = returntoWatt(rackVO.HeatLoad, rackVO.HeatLoadUnit)
            heat_load = heat_load + rackHL
            rackFR = returnFlowtoSi(rackVO.FlowRate, rackVO.FlowRateUnit)
            flow_rate = flow_rate + rackFR
        ElseIf rackVO.IndividualFlag = 1 And rackVO.ArrServerInfo.Count > 1 Then
            'When individual alone we can use the details else we should update from the collection

            For i = 0 To arrCollections.Count - 1
                Dim sVO1 As New ServerVO
                Dim serHL As Double
                Dim serFR As Double
                sVO1 = arrCollections.Item(i)
                If sVO1.Type.ToString.ToLower = "server" Then
                    serHL = returntoWatt(sVO1.DeratedHeatLoad, sVO1.HeatLoadUnit)
                    heat_load = heat_load + serHL
                    serFR = returnFlowtoSi(sVO1.FlowRate, sVO1.FlowRateUnit)
                    flow_rate = flow_rate + serFR
                    NoOfServers = NoOfServers + 1

                    ' The write-back runs on every counted server, so the rack ends up holding the
                    ' totals through the last server. The unit index 1 marks these values as
                    ' already converted.
                    rackVO.HeatLoad = heat_load
                    rackVO.HeatLoadUnit = 1
                    rackVO.FlowRate = flow_rate
                    rackVO.FlowRateUnit = 1
                End If
            Next
        End If

        ' The sums are passed with unit index 1, the same index written into the rack in the
        ' write-back branch, and then formatted into the unit chosen in the combo.
        txtColHeatLoad.Text = returnCCapUsingUnit( _
        (returntoWatt(heat_load, 1)), cmbColHeatLoadUnit.SelectedIndex)

        txtColFlowRate.Text = returnFlowUsingUnit( _
        (returnFlowtoSi(flow_rate, 1)), cmbColFlowRateUnit.SelectedIndex)

        txtColServers.Text = NoOfServers
        ' The cache stores the displayed text together with its unit index in column 1. The
        ' unit-change handlers need that index to know which unit the text is currently in.
        RackServers(cmbRacks.SelectedIndex) = NoOfServers
        RackHeatLoad(cmbRacks.SelectedIndex, 0) = txtColHeatLoad.Text
        RackHeatLoad(cmbRacks.SelectedIndex, 1) = cmbColHeatLoadUnit.SelectedIndex
        RackFlowRate(cmbRacks.SelectedIndex, 0) = txtColFlowRate.Text
        RackFlowRate(cmbRacks.SelectedIndex, 1) = cmbColFlowRateUnit.SelectedIndex
    End Sub

    Private Sub cmbColHeatLoadUnit_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbColHeatLoadUnit.SelectedIndexChanged
        Try
            If cmbRacks.SelectedIndex = -1 Then
                Exit Sub
            End If
            ' Converts the shown text from the cached unit to the newly chosen one. Example: if
            ' the cache says unit 1 and the user picks unit 0, the text goes from unit 1 through
            ' returntoWatt into unit 0.
            txtColHeatLoad.Text = returnCCapUsingUnit(returntoWatt(txtColHeatLoad.Text, (RackHeatLoad(cmbRacks.SelectedIndex, 1))), cmbColHeatLoadUnit.SelectedIndex)
            txtColHeatLoad.Text = Math.Round(CDbl(txtColHeatLoad.Text), 3)
            ' The new unit is recorded only after the conversion. Updating it first would make the
            ' next conversion start from the wrong unit.
            RackHeatLoad(cmbRacks.SelectedIndex, 1) = cmbColHeatLoadUnit.SelectedIndex
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Sub cmbColFlowRateUnit_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbColFlowRateUnit.SelectedIndexChanged
        Try
            If cmbRacks.SelectedIndex = -1 Then
                Exit Sub
            End If
            ' Mirrors the heat-load unit change, using the flow cache and rounding to 4 places
            ' instead of 3.
            txtColFlowRate.Text = returnFlowUsingUnit(returnFlowtoSi(txtColFlowRate.Text, (RackFlowRate(cmbRacks.SelectedIndex, 1))), cmbColFlowRateUnit.SelectedIndex)
            txtColFlowRate.Text = Math.Round(CDbl(txtColFlowRate.Text), 4)
            RackFlowRate(cmbRacks.SelectedIndex, 1) = cmbColFlowRateUnit.SelectedIndex
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Sub rbtRackSummary_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbtRackSummary.CheckedChanged
        ' CheckedChanged fires for both the button gaining and the one losing the check, so each
        ' handler acts only on the checked one. That keeps exactly one summary group visible.
        If rbtRackSummary.Checked = True Then
            grbrackSummary.Visible = True
            grbTotRackSummary.Visible = False
        End If
    End Sub

    Private Sub rbtTotRackSummary_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbtTotRackSummary.CheckedChanged
        If rbtTotRackSummary.Checked = True Then
            grbrackSummary.Visible = False
            grbTotRackSummary.Visible = True
        End If
    End Sub

    ''' <summary>
    ''' Totals every rack in ArrRackInfo instead of only the selected one. For IndividualFlag 1, a
    ''' rack's own values are used only when it has no entries; otherwise its servers are summed.
    ''' Nothing is written back into the racks or cached, and no rack is processed when no rack is
    ''' selected.
    ''' </summary>
    Private Sub CaluculateRackROWSummary()
        Dim heat_load As Double = 0
        Dim flow_rate As Double = 0
        Dim NoOfServers As Integer = 0
        Dim rackVO As New RackBuilderVO
        Dim arrCollections As ArrayList
        Dim i As Integer, J As Integer

        If cmbRacks.SelectedIndex = -1 Then
            Exit Sub
        End If
        If rackVO Is Nothing Then Exit Sub
        For i = 0 To ArrRackInfo.Count - 1 ' Find the total number of servers,Flow rate and heat load using collection vo
            rackVO = ArrRackInfo(i)
            arrCollections = rackVO.ArrServerInfo

            If rackVO.IndividualFlag = 0 Then
                For J = 0 To arrCollections.Count - 1
                    Dim sVO As New ServerVO
                    Dim serHL As Double
                    Dim serFR As Double
                    sVO = arrCollections.Item(J)
                    If sVO.Type.ToString.ToLower = "server" Then
                        serHL = returntoWatt(sVO.DeratedHeatLoad, sVO.HeatLoadUnit)
                        heat_load = heat_load + serHL
                        serFR = returnFlowtoSi(sVO.FlowRate, sVO.FlowRateUnit)
                        flow_rate = flow_rate + serFR
                        NoOfServers = NoOfServers + 1
                    End If
                Next
            ElseIf rackVO.IndividualFlag = 1 And rackVO.ArrServerInfo.Count = 0 Then
                'Just a Rack is present without any servers
                Dim rackHL As Double
                Dim rackFR As Double

                rackHL = returntoWatt(rackVO.HeatLoad, rackVO.HeatLoadUnit)
                heat_load = heat_load + rackHL
                rackFR = returnFlowtoSi(rackVO.FlowRate, rackVO.FlowRateUnit)
                flow_rate = flow_rate + rackFR
            ElseIf rackVO.IndividualFlag = 1 And rackVO.ArrServerInfo.Count > 0 Then
                'When individual alone we can use the details else we should update from the collection
                For J = 0 To arrCollections.Count - 1
                    Dim sVO1 As New ServerVO
                    Dim serHL As Double
                    Dim serFR As Double
                    sVO1 = arrCollections.Item(J)
                    If sVO1.Type.ToString.ToLower = "server" Then
                        serHL = returntoWatt(sVO1.DeratedHeatLoad, sVO1.HeatLoadUnit)
                        heat_load = heat_load + serHL
                        serFR = returnFlowtoSi(sVO1.FlowRate, sVO1.FlowRateUnit)
                        flow_rate = flow_rate + serFR
                        NoOfServers = NoOfServers + 1
                    End If
                Next

            End If

        Next
        ' Like the single-rack summary, the sums are handed on with unit index 1 and shown in the
        ' unit chosen in the total combos.
        txtTotHeatLoad.Text = returnCCapUsingUnit( _
        (returntoWatt(heat_load, 1)), cmbTotHeatLoadUnit.SelectedIndex)

        txtTotFlowRate.Text = returnFlowUsingUnit( _
        (returnFlowtoSi(flow_rate, 1)), cmbTotFlowRateUnit.SelectedIndex)

        txtTotNoOfServers.Text = NoOfServers
    End Sub

    Private Sub txtDerating_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtDerating.Leave
        Try
            If txtDerating.Text = "" Then
                MsgBox("Please enter proper heat load", MsgBoxStyle.Critical, "CoolSim")
                txtDerating.Focus()
                Exit Sub
            ElseIf txtDerating.Text > 100 Then
                MsgBox("Derating cannot be gretter than 100", MsgBoxStyle.Critical, "CoolSim")
                txtDerating.Focus()
                Exit Sub
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub txtDerating_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtDerating.KeyPress
        Try
            ' VB's And binds tighter than Or, so this blocks the punctuation range '!' to '/', the
            ' range ':' to '~', and space. Digits and control keys such as backspace stay allowed.
            If e.KeyChar >= "!" And e.KeyChar <= "/" Or _
            e.KeyChar >= ":" And e.KeyChar <= "~" Or _
            e.KeyChar = " " Then
                e.Handled = True
            End If

            ' A '.' is let back through only while the text has no dot yet. Example: for "12.5"
            ' the first dot is accepted and a second one stays blocked.
            If e.KeyChar = "." And txtDerating.Text.LastIndexOf(".") = -1 Then
                e.Handled = False
            End If
            ' '-' is forced back to blocked after the dot rule, so negative deratings cannot be
            ' typed.
            If e.KeyChar = "-" Then
                e.Handled = True
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub btnHelp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnHelp.Click
        Try
            ' The document path is relative to AppDir. Any exception is swallowed, so the form
            ' stays usable.
            Welvoro.Comm.Utils.FileUtilities.OpenWithDesktop(IO.Path.Combine(AppDir, "Derating.pdf"))
        Catch ex As Exception
        End Try
    End Sub

    Private Sub btnGuideMe_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnGuideMe.Click
        Try
            ' Opens the guide document the same way the help button opens its document, with
            ' failures ignored.
            Welvoro.Comm.Utils.FileUtilities.OpenWithDesktop(IO.Path.Combine(AppDir, "RBT.pdf"))
        Catch ex As Exception
        End Try
    End Sub

    Private Sub pnlServers_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles pnlServers.Paint

    End Sub
End Class
