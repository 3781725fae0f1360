' Keeps the rack builder's server data in step with what is typed on the form. It draws the
' library, blank and gap lists as stacked labels and filters keystrokes in the numeric and name
' boxes. It recalculates airflow when a heat load is entered, and writes an edited server or a
' rack's individual values back into the per-rack array ArrRackInfo before re-running the rack and
' row summaries. The three list builders share the layout cursor top1 and reset it themselves.
' ArrRackInfo is always indexed by cmbRacks.SelectedIndex. During an update, every rack's copy of
' a server is refreshed first, and only then is the selected rack's derating applied.
Imports Welvoro.Comm
Imports Welvoro.RSFLib
Imports System.Math
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Runtime.Serialization.Formatters.Soap
Imports System.Xml.Serialization
Imports Welvoro.CoolSim
Imports System
Imports System.Security.AccessControl

Partial Public Class RackBuilderForm
    Inherits System.Windows.Forms.Form

#Region "Methods"
    ''' <summary>
    ''' Empties the rack whose name is in objRack and resets the form's totals and selections; any
    ''' exception is shown in a message box rather than raised.
    ''' </summary>
    Private Sub ClearAllRackData()
        Try
            Dim RackName As String
            ' The name is read before the arrays are rebuilt, because it is the only key used to
            ' find this rack's stored entry in ArrAllRackInfo.
            RackName = objRack.RackUnitName.ToString
            ' ReDim without Preserve drops the old contents, so both arrays come back with
            ' NoOfRacks slots, all Nothing; with NoOfRacks = 4 the upper bound is 3.
            ReDim ArrRackInfo(ObjRackBuilder.NoOfRacks - 1)
            ReDim TotSize(ObjRackBuilder.NoOfRacks - 1)
            ' A fresh label replaces OldLable, sitting at the bottom edge of pnlRack; since a new
            ' label's Left starts at 0, it ends up at -1.
            OldLable = New System.Windows.Forms.Label

            OldLable.Top = pnlRack.Height
            OldLable.Left = OldLable.Left - 1
            SetDefaults()
            Dim i As Integer = 0
            Dim J As Integer = 0
            For J = 0 To ArrRackInfo.Count - 1
                ArrRackInfo(J) = Nothing
            Next
            Dim objRackInfo As Object()
            For i = 0 To ArrAllRackInfo.Count - 1
                objRackInfo = ArrAllRackInfo(i)
                Dim objRackInfo1 As New RackBuilderVO
                ' The first element of each stored array identifies its rack. An entry whose
                ' first element is Nothing (a cleared rack) is skipped.
                objRackInfo1 = objRackInfo(0)
                If objRackInfo1 IsNot Nothing AndAlso objRackInfo1.RackUnitName = RackName Then
                    ' This stores a reference to ArrRackInfo itself, so the stored slot and
                    ' ArrRackInfo are the same array afterwards, and later writes to ArrRackInfo
                    ' show through ArrAllRackInfo(i). Only the first matching entry is replaced.
                    ArrAllRackInfo(i) = ArrRackInfo
                    Exit For
                End If
            Next
            FillRackCombo()
            path_lib = findDir()
            libstr = getUserWorkingDir() & "\CoolSim_Files\User_Lib\Server_Lib"
            ' Puts the make, the heat and flow indexes, the total unit combos and the three total
            ' boxes back to their starting values after the rack is emptied.
            cmbMake.SelectedIndex = 0
            HeatIndex = 1
            FlowIndex = 1
            cmbTotHeatLoadUnit.SelectedIndex = cpUnit
            cmbTotFlowRateUnit.SelectedIndex = frUnit
            txtTotHeatLoad.Text = "0"
            txtTotFlowRate.Text = "0"
            txtTotNoOfServers.Text = "0"
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Sub
    ''' <summary>
    ''' Rebuilds pnlServers from ArrServerFromLib with one clickable label per library server; the
    ''' label's Name carries the server name that the mouse handlers receive.
    ''' </summary>
    Private Function FilterServers() As Integer

        Dim i As Integer = 0
        Dim objServerLib As New ServerVO
        pnlServers.Controls.Clear()
        top1 = 0
        For i = 0 To ArrServerFromLib.Count - 1
            objServerLib = ArrServerFromLib(i)
            objLable = New System.Windows.Forms.Label
            objLable.Height = 30
            objLable.Width = pnlServers.Width - 25
            ' Labels are 30 high on a 31 pitch, leaving a 1-pixel gap. The first label sits at 10,
            ' the second at 41 and the third at 72.
            objLable.Top = top1 + 10
            objLable.Left = 5
            objLable.FlatStyle = FlatStyle.Flat
            objLable.BorderStyle = BorderStyle.FixedSingle
            objLable.BackColor = Color.PaleGreen
            objLable.Name = objServerLib.Name
            objLable.TextAlign = ContentAlignment.MiddleCenter
            objLable.Text = objServerLib.Name
            top1 = top1 + 31
            AddHandler objLable.MouseDown, AddressOf Label_MouseDown
            AddHandler objLable.MouseEnter, AddressOf Label_MouseEnter
            AddHandler objLable.MouseLeave, AddressOf Label_MouseLeave
            AddHandler objLable.MouseClick, AddressOf Label_MouseClick
            pnlServers.Controls.Add(objLable)

        Next

        ' The result is always 0.
        Return 0

    End Function
    ''' <summary>
    ''' Fills pnlBlank with draggable filler labels that use the same layout cursor and mouse
    ''' handlers as the server list, but have no click handler.
    ''' </summary>
    Public Sub GenrateBlank()
        pnlBlank.Controls.Clear()
        top1 = 0
        Dim i As Integer = 0
        Dim Labels As Label
        ' Ten labels are made, named and captioned "1U" through "10U".
        For i = 0 To 9
            Labels = New System.Windows.Forms.Label
            Labels.Height = 30
            Labels.Width = pnlBlank.Width - 25
            Labels.Top = top1 + 10
            Labels.Left = 12
            Labels.BackColor = Color.Pink
            Labels.Name = (i + 1).ToString + "U"
            Labels.BorderStyle = BorderStyle.FixedSingle
            Labels.FlatStyle = FlatStyle.Flat
            Labels.Text = Labels.Name
            Labels.TextAlign = ContentAlignment.MiddleCenter
            top1 = top1 + 31
            AddHandler Labels.MouseDown, AddressOf Label_MouseDown
            AddHandler Labels.MouseEnter, AddressOf Label_MouseEnter
            AddHandler Labels.MouseLeave, AddressOf Label_MouseLeave

            pnlBlank.Controls.Add(Labels)
        Next

    End Sub
    ''' <summary>
    ''' Fills pnlGap the same way as GenrateBlank, with light-yellow gap labels.
    ''' </summary>
    Public Sub GenrateGap()

        pnlGap.Controls.Clear()
        top1 = 0
        Dim i As Integer = 0
        Dim Labels As Label
        ' The loop starts at 3, so the seven labels run from "4U" to "10U".
        For i = 3 To 9
            Labels = New System.Windows.Forms.Label
            Labels.Height = 30
            Labels.Width = pnlGap.Width - 25
            Labels.Top = top1 + 10
            Labels.Left = 12
            Labels.BackColor = Color.LightYellow
            Labels.Name = (i + 1).ToString + "U"
            Labels.BorderStyle = BorderStyle.FixedSingle
            Labels.FlatStyle = FlatStyle.Flat
            Labels.Text = Labels.Name
            Labels.TextAlign = ContentAlignment.MiddleCenter
            top1 = top1 + 31
            AddHandler Labels.MouseDown, AddressOf Label_MouseDown
            AddHandler Labels.MouseEnter, AddressOf Label_MouseEnter
            AddHandler Labels.MouseLeave, AddressOf Label_MouseLeave
            pnlGap.Controls.Add(Labels)

        Next
    End Sub
    ''' <summary>
    ''' When the heat load box loses focus, it rejects an empty or zero value and otherwise fills
    ''' txtFlowRate with the airflow computed from the heat load and the temperature rise.
    ''' </summary>
    Private Sub txtHeatLoad_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtHeatLoad.Leave
        Try
            If txtHeatLoad.Text = "" Then
                MsgBox("Please enter proper heat load", vbOKOnly + vbCritical, "CoolSim")
                txtHeatLoad.Focus()
                Exit Sub
            Else
                ' CDbl raises an exception on non-numeric text, which the Catch shows as a
                ' message. Only an exact zero is stopped here; a minus sign cannot be typed,
                ' because the KeyPress filter blocks it.
                If CDbl(txtHeatLoad.Text) = 0 Then
                    MsgBox("Heat load cannot be less than or equal to 0", vbOKOnly + vbCritical, "CoolSim")
                    txtHeatLoad.Focus()
                    Exit Sub
                End If
            End If
            ' Both inputs are turned into common units first, using each unit combo's index: the
            ' temperature rise through returntoDeltaF and the heat load through returntoWatt.
            Dim dblTempRise As Double = returntoDeltaF(CDbl(txtTempRise.Text), cmbTempRiseUnit.SelectedIndex)
            Dim index As Integer
            index = cmbFlowRateUnit.SelectedIndex
            ' The flow unit combo is held at index 0 while the computed value is written, then the
            ' user's unit is selected again.
            cmbFlowRateUnit.SelectedIndex = 0
            Dim dblHeatLoadWatt As Double = returntoWatt(CDbl(txtHeatLoad.Text), cmbHeatUnit.SelectedIndex)
            Dim dblAirFlowRate As Double = computetheCFM(dblTempRise, dblHeatLoadWatt)
            ' The airflow is rounded to three places, for example 412.34567 becomes 412.346, and
            ' is converted to text on assignment.
            txtFlowRate.Text = Math.Round(dblAirFlowRate, 3)
            cmbFlowRateUnit.SelectedIndex = index
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Unlike the heat load check, this uses Val, which reads leading digits and returns 0 when
    ''' there are none. So "." or "0.0" both trigger the message and keep the focus in the box.
    ''' </summary>
    Private Sub txtTempRise_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtTempRise.Leave
        If txtTempRise.Text = "" Then
            MsgBox("Please enter proper Temperature rise", vbOKOnly + vbCritical, "CoolSim")
            txtTempRise.Focus()
        Else
            If Val(txtTempRise.Text) = 0 Then
                MsgBox("Temperature rise cannot be less than or equal to 0", vbOKOnly + vbCritical, "CoolSim")
                txtTempRise.Focus()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Blocks space and every printable ASCII character except digits; control keys such as
    ''' Backspace fall below "!" and pass. And binds tighter than Or, so each range test is
    ''' evaluated as a pair. A "." is let back in only if the box holds no dot yet, so typing "."
    ''' into "12.5" is refused.
    ''' </summary>
    Private Sub txtIndHeatLoad_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtIndHeatLoad.KeyPress
        Try
            If (e.KeyChar >= "!") And (e.KeyChar <= "/") Or (e.KeyChar >= ":") And (e.KeyChar <= "~") Or (e.KeyChar = " ") Then
                e.Handled = True
            End If
            ' The dot test looks at the whole text, not the selection, so a selected dot cannot be
            ' overtyped with another dot.
            If (e.KeyChar = "." And txtIndHeatLoad.Text.LastIndexOf(".") = -1) Then
                e.Handled = False
            End If
            If e.KeyChar = "-" Then
                e.Handled = True
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Same digit-and-one-dot filter as txtIndHeatLoad_KeyPress, applied to the individual
    ''' temperature rise box.
    ''' </summary>
    Private Sub txtIndTempRise_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtIndTempRise.KeyPress
        Try
            If (e.KeyChar >= "!") And (e.KeyChar <= "/") Or (e.KeyChar >= ":") And (e.KeyChar <= "~") Or (e.KeyChar = " ") Then
                e.Handled = True
            End If
            If (e.KeyChar = "." And txtIndTempRise.Text.LastIndexOf(".") = -1) Then
                e.Handled = False
            End If
            If e.KeyChar = "-" Then
                e.Handled = True
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Same filter, for the individual flow rate box.
    ''' </summary>
    Private Sub txtIndFlowRate_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtIndFlowRate.KeyPress
        Try
            If (e.KeyChar >= "!") And (e.KeyChar <= "/") Or (e.KeyChar >= ":") And (e.KeyChar <= "~") Or (e.KeyChar = " ") Then
                e.Handled = True
            End If
            If (e.KeyChar = "." And txtIndFlowRate.Text.LastIndexOf(".") = -1) Then
                e.Handled = False
            End If
            If e.KeyChar = "-" Then
                e.Handled = True
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Same filter for the heat load box; its Leave handler relies on it to keep minus signs out.
    ''' </summary>
    Private Sub txtHeatLoad_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtHeatLoad.KeyPress
        Try
            If (e.KeyChar >= "!") And (e.KeyChar <= "/") Or (e.KeyChar >= ":") And (e.KeyChar <= "~") Or (e.KeyChar = " ") Then
                e.Handled = True
            End If
            If (e.KeyChar = "." And txtHeatLoad.Text.LastIndexOf(".") = -1) Then
                e.Handled = False
            End If
            If e.KeyChar = "-" Then
                e.Handled = True
            End If
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Same filter for the temperature rise box.
    ''' </summary>
    Private Sub txtTempRise_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtTempRise.KeyPress
        Try
            If (e.KeyChar >= "!") And (e.KeyChar <= "/") Or (e.KeyChar >= ":") And (e.KeyChar <= "~") Or (e.KeyChar = " ") Then
                e.Handled = True
            End If
            If (e.KeyChar = "." And txtTempRise.Text.LastIndexOf(".") = -1) Then
                e.Handled = False
            End If
            If e.KeyChar = "-" Then
                e.Handled = True
            End If
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Same filter for the flow rate box.
    ''' </summary>
    Private Sub txtFlowRate_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtFlowRate.KeyPress
        Try
            If (e.KeyChar >= "!") And (e.KeyChar <= "/") Or (e.KeyChar >= ":") And (e.KeyChar <= "~") Or (e.KeyChar = " ") Then
                e.Handled = True
            End If
            If (e.KeyChar = "." And txtFlowRate.Text.LastIndexOf(".") = -1) Then
                e.Handled = False
            End If
            If e.KeyChar = "-" Then
                e.Handled = True
            End If
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Lets letters, digits, space and control keys through and blocks the other ASCII punctuation
    ''' ranges. Underscore falls inside the "[" to "`" range and is re-allowed afterwards.
    ''' </summary>
    Private Sub txtServerName_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtServerName.KeyPress
        Try
            If (e.KeyChar >= "!") And (e.KeyChar <= "/") Or (e.KeyChar >= ":") And (e.KeyChar <= "@") Or (e.KeyChar >= "[") And (e.KeyChar <= "`") Or (e.KeyChar >= "{") And (e.KeyChar <= "~") Then
                e.Handled = True
            End If
            If (e.KeyChar = "_") Then
                e.Handled = False
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Only digits, space and control keys pass; space is allowed because it sits just below "!".
    ''' </summary>
    Private Sub txtServerSize_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtServerSize.KeyPress
        Try
            If (e.KeyChar >= "!") And (e.KeyChar <= "/") Or (e.KeyChar >= ":") And (e.KeyChar <= "~") Then
                e.Handled = True
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Saves the edited values. On the server tab, the server's values are pushed into every rack
    ''' that holds a server of that name. On the individual tab, with chkIndividual checked, the
    ''' selected rack's own heat, flow and temperature rise are written instead. The tab's Visible
    ''' state makes the two branches mutually exclusive.
    ''' </summary>
    Private Sub btnUpdate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnUpdate.Click
        Try
            If Not (tabIndividual.Visible) Then
                ' A result of 0 from ValidateServerInput means the input passed. The Estimate
                ' button's click handler is run before any field is read.
                If ValidateServerInput() = 0 Then
                    btnEstimate.PerformClick()
                    ' The unit selections are captured here, so they can be re-selected after
                    ' cmbMake is reset further down.
                    Dim flow As Integer = cmbFlowRateUnit.SelectedIndex
                    Dim heat As Integer = cmbHeatUnit.SelectedIndex
                    Dim temp As Integer = cmbTempRiseUnit.SelectedIndex
                    Dim flag As Integer
                    Dim objServer As New ServerVO
                    objServer.Make = cmbMake.SelectedItem
                    objServer.Model = txtServerName.Text
                    ' The name from txt1 is the key UpdateServers and UpdateDerating use to find
                    ' matching servers.
                    objServer.Name = txt1.Text
                    objServer.Size = txtServerSize.Text
                    objServer.ThermalSpec = cmbSpec.SelectedIndex
                    objServer.HeatLoad = txtHeatLoad.Text
                    objServer.HeatLoadUnit = cmbHeatUnit.SelectedIndex
                    objServer.TempRise = txtTempRise.Text
                    objServer.TempRiseUnit = cmbTempRiseUnit.SelectedIndex
                    objServer.FlowRate = txtFlowRate.Text
                    objServer.FlowRateUnit = cmbFlowRateUnit.SelectedIndex
                    objServer.Type = "Server"
                    If flag = 0 Then
                        ' UpdateServers runs over all racks first. UpdateDerating then overwrites
                        ' the derating, in the selected rack only, with txtDerating's percentage.
                        UpdateServers(objServer)
                        cmbMake.SelectedIndex = 0
                        UpdateDerating(txt1.Text.ToString)
                        CaluculateRackSummary()
                        CaluculateRackROWSummary()
                        objServer.HeatLoadUnit = heat
                        cmbHeatUnit.SelectedIndex = heat
                        objServer.TempRiseUnit = temp
                        cmbTempRiseUnit.SelectedIndex = temp
                        objServer.FlowRateUnit = flow
                        cmbFlowRateUnit.SelectedIndex = flow
                        objServer.HeatLoad = txtHeatLoad.Text
                        objServer.TempRise = txtTempRise.Text
                        objServer.FlowRate = txtFlowRate.Text
                        MsgBox("Server in Rack updated successfully", vbInformation, "CoolSim")
                    End If

                End If
            End If
            ' Individual mode writes straight onto the selected rack's RackBuilderVO, using the
            ' text and unit indexes from the individual boxes.
            If chkIndividual.Checked = True And tabIndividual.Visible = True Then
                btnIndEstimate.PerformClick()
                Dim new_heat_kW As Double = returntoWatt(CDbl(txtIndHeatLoad.Text), cmbIndHeatLoadUnit.SelectedIndex)
                Dim new_temp_rise_C As Double = returnFlowtoSi(CDbl(txtIndFlowRate.Text), cmbIndFlowRateUnit.SelectedIndex)
                Dim objRack As New RackBuilderVO
                ' The slot at cmbRacks.SelectedIndex must hold a rack. After ClearAllRackData
                ' every slot is Nothing, and the property writes would then raise an exception,
                ' which is caught and shown below.
                objRack = ArrRackInfo(cmbRacks.SelectedIndex)
                objRack.HeatLoad = txtIndHeatLoad.Text
                objRack.HeatLoadUnit = cmbIndHeatLoadUnit.SelectedIndex
                objRack.FlowRate = txtIndFlowRate.Text
                objRack.FlowRateUnit = cmbIndFlowRateUnit.SelectedIndex
                objRack.TempRise = txtIndTempRise.Text
                objRack.TempRiseUnit = cmbIndTempRiseUnit.SelectedIndex
                ArrRackInfo(cmbRacks.SelectedIndex) = objRack
                CaluculateRackSummary()
                CaluculateRackROWSummary()
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Sub
    ''' <summary>
    ''' Returns the given percentage of MaxLoad; for example, Derate 80 and MaxLoad 500 give 400.
    ''' </summary>
    Private Function CalDeratedLoad(ByVal Derate As Double, ByVal MaxLoad As Double) As Double
        Return (Derate / 100) * MaxLoad

    End Function
    ''' <summary>
    ''' Applies txtDerating to every server named ServName in the selected rack, duplicates
    ''' included. The box texts are converted to Double implicitly, so non-numeric text raises an
    ''' exception that the caller's Try reports.
    ''' </summary>
    Private Sub UpdateDerating(ByVal ServName As String)
        Dim i As Integer
        Dim Newobject As RackBuilderVO = New RackBuilderVO
        Newobject = ArrRackInfo(cmbRacks.SelectedIndex)
        Dim arrServers As ArrayList
        arrServers = Newobject.ArrServerInfo
        For i = 0 To arrServers.Count - 1
            Dim objserver As ServerVO = New ServerVO
            objserver = arrServers(i)
            If objserver.Name = ServName Then
                objserver.DeratedPerc = txtDerating.Text
                Dim DeratedLoad1 As Double = CalDeratedLoad(txtDerating.Text, txtHeatLoad.Text)
                objserver.DeratedHeatLoad = DeratedLoad1
            End If
        Next

    End Sub

    ''' <summary>
    ''' Copies heat, flow and temperature rise, with their units, from NewobjServ onto every server
    ''' of the same name in every rack. After each match it refreshes that server's derated load and
    ''' re-runs both summaries. The function has no Return, so callers get 0.
    ''' </summary>
    Public Function UpdateServers(ByVal NewobjServ As ServerVO) As Integer
        Dim i As Integer
        Dim j As Integer
        For i = 0 To ArrRackInfo.Count - 1
            Dim Newobject As RackBuilderVO = New RackBuilderVO
            Newobject = ArrRackInfo(i)
            Dim arrServers As ArrayList
            arrServers = Newobject.ArrServerInfo
            For j = 0 To arrServers.Count - 1
                Dim objserver As ServerVO = New ServerVO
                objserver = arrServers(j)
                If objserver.Name = NewobjServ.Name Then
                    Dim dblHeatLoadWatt As Double = returntoWatt(NewobjServ.HeatLoad, NewobjServ.HeatLoadUnit)
                    Dim dblAirFlowRate As Double = returnFlowtoSi(NewobjServ.FlowRate, NewobjServ.FlowRateUnit)
                    objserver.HeatLoad = NewobjServ.HeatLoad
                    objserver.HeatLoadUnit = NewobjServ.HeatLoadUnit
                    objserver.FlowRate = NewobjServ.FlowRate
                    objserver.FlowRateUnit = NewobjServ.FlowRateUnit
                    objserver.TempRise = NewobjServ.TempRise
                    objserver.TempRiseUnit = NewobjServ.TempRiseUnit
                    ' A stored percentage is kept: 75 on a heat load of 400 gives 300. With 0 or
                    ' less, the full heat load is used and the percentage is set to 100.
                    If objserver.DeratedPerc > 0 Then
                        Dim DeratedLoad1 As Double = CalDeratedLoad(objserver.DeratedPerc, objserver.HeatLoad)
                        objserver.DeratedHeatLoad = DeratedLoad1
                    Else
                        objserver.DeratedHeatLoad = NewobjServ.HeatLoad
                        objserver.DeratedPerc = 100
                    End If

                    arrServers(j) = objserver
                    Newobject.ArrServerInfo = arrServers
                    ArrRackInfo(i) = Newobject
                    ' The summaries are recalculated after each match, so a server found in three
                    ' racks triggers three recalculations.
                    CaluculateRackSummary()
                    CaluculateRackROWSummary()

                End If
            Next

        Next
    End Function

    ''' <summary>
    ''' One ToolTip is created on the first mouse entry and reused to set the delete button's hint.
    ''' </summary>
    Private Sub btnDelete_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnDelete.MouseEnter
        Try
            ' A Static local in an instance method lives per form instance, so each
            ' RackBuilderForm builds this ToolTip once.
            Static ToolTipHelp As New System.Windows.Forms.ToolTip()
            ToolTipHelp.SetToolTip(Me.btnDelete, "Remove Server from Rack")
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub


#End Region

End Class
