' Converts heat load, temperature rise and flow rate values between the unit choices in the rack
' builder's combo boxes, and handles the form events that use those conversions. Each unit combo
' follows one pattern. A Click or MouseClick handler records the index the text is currently in.
' The SelectedIndexChanged handler then converts the text from that recorded unit into a base
' value with one helper, converts it into the newly chosen unit with the partner helper, and
' stores the new index. The same code also sets up the form for entering a new server, switches a
' rack between total-load and server-level modelling, and checks racks for emptiness and unfilled
' size before the caller goes on.
Imports Welvoro.CoolSim
Imports System.Windows.Forms
Imports System
Imports System.Math
Imports Welvoro.RSFLib.FileOps
Imports System.Data.SqlClient
Imports System.Runtime.Serialization.Formatters.Soap
Imports raltatec.Common.CommonClasses
Imports System.Text.RegularExpressions
Imports GraphicObjects
Imports Welvoro.Comm.Graphics
Imports Welvoro.Comm.Gui
Imports System.Drawing

Partial Public Class RackBuilderForm
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Multiplies by the factor for unit index hu to get watts; returnCCapUsingUnit divides by the
    ''' same factors, so the pair round-trips for indices 0 to 6. For example, 2.5 at index 0 gives
    ''' 2500. An index outside 0 to 6 returns the value unchanged, and no rounding is done here.
    ''' </summary>
    Public Function returntoWatt(ByVal heat As Double, ByVal hu As Integer) As Double

        Select Case hu
            Case 0

                heat = heat * 1000 'kw
            Case 1
                heat = heat * 1 'watt
            Case 2
                heat = heat * 1.3558
            Case 3
                heat = heat * 745.6999 'hp
            Case 4
                heat = heat * 0.2930833333333333
            Case 5
                heat = heat * 0.0000001
            Case 6
                heat = heat * 3517
        End Select
        Return heat
    End Function


    ''' <summary>
    ''' Takes an absolute temperature in kelvin and gives it in the unit at index id, rounded to
    ''' three places. For 300 K, index 0 gives 32 + 1.8 × 26.85 = 80.33, index 2 gives 26.85 and
    ''' index 3 gives 540. Unlike returntempusingUnit, the Fahrenheit case applies the 273.15 and 32
    ''' offsets. An index outside 0 to 3 returns 0.
    ''' </summary>
    Public Function returntempusingUnitAbsolute(ByVal temp As Double, ByVal id As Integer) As Double
        Dim converted As Double
        Select Case id
            Case 0  'degF
                converted = Math.Round(32 + ((9 / 5) * (temp - 273.15)), 3)
            Case 1 'K
                converted = Math.Round(temp, 3)
            Case 2  'Deg Cel
                converted = Math.Round(temp - 273.15, 3)
            Case 3  'Deg Rankine
                converted = Math.Round((9 / 5) * (temp), 3)
        End Select
        Return converted

    End Function

    ''' <summary>
    ''' Inverse of returntoWatt: takes watts and divides by the factor for index id. 2500 at index 0
    ''' gives 2.5, and at index 3 about 3.35. Unknown indices leave the value as it is, and callers
    ''' do their own rounding.
    ''' </summary>
    Public Function returnCCapUsingUnit(ByVal val As Double, ByVal id As Integer) As Double

        'convert heatload in to kw for 0
        'watt for 1
        'HP for 3
        Select Case id
            Case 0
                val = val / 1000 'kw
            Case 1
                val = val * 1 'watt
            Case 2
                val = val / 1.3558
            Case 3
                val = val / 745.6999  'hp
            Case 4
                val = val / 0.2930833333333333
            Case 5
                val = val / 0.0000001
            Case 6
                val = val / 3517
        End Select
        Return val
    End Function
    ''' <summary>
    ''' Converts a temperature difference from kelvin, so no offset applies and indices 1 and 2 give
    ''' the same number. A rise of 20 becomes 36 for index 0 and for index 3. Any other index
    ''' returns 0.
    ''' </summary>
    Public Function returntempusingUnit(ByVal temp As Double, ByVal id As Integer) As Double
        Dim converted As Double
        Select Case id
            Case 0  'degF
                converted = Math.Round((9 / 5) * (temp), 3)
            Case 1 'K
                converted = Math.Round(temp, 3)
            Case 2  'Deg Cel
                converted = Math.Round(temp, 3)
            Case 3  'Deg Rankine
                converted = Math.Round((9 / 5) * (temp), 3)
        End Select
        Return converted

    End Function


    ''' <summary>
    ''' Converts a flow at unit index fu to cubic metres per second and rounds to four places. 100
    ''' at index 0 gives 0.0471947…, which rounds to 0.0472. Any other index keeps the value, still
    ''' rounded.
    ''' </summary>
    Public Function returnFlowtoSi(ByVal flow As Double, ByVal fu As Integer) As Double
        Select Case fu
            Case 0  'cfm
                flow = flow * 0.00047194744393264364 'cfm
            Case 1  'm3/sec
                flow = flow * 1
        End Select
        flow = Math.Round(flow, 4)
        Return flow
    End Function

    ''' <summary>
    ''' Reverse of returnFlowtoSi. For index 0 the product is rounded to a whole number before the
    ''' final four-place rounding, so 0.0472 becomes round(100.011) = 100.
    ''' </summary>
    Public Function returnFlowUsingUnit(ByVal val As Double, ByVal id As Integer) As Double
        Select Case id
            Case 1  'm3/Sec
                val = 1 * val
            Case 0    'cfm
                val = Math.Round(val * 2118.88)
        End Select
        Return Math.Round(val, 4)

    End Function
    Private Sub cmbMake_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            ' Index -1 means no make is chosen, so no library lookup is made.
            If cmbMake.SelectedIndex <> -1 Then
                Dim indx As Integer = 0
                Dim objserverVO As New ServerVO
                Dim strMake As String = cmbMake.SelectedItem
                'getting model from library for selected make from comobox
                If (Not (ArrServerFromLib Is Nothing)) Then


                    For indx = 0 To ArrServerFromLib.Count - 1 'Loop in arraylist till match
                        objserverVO = DirectCast(ArrServerFromLib(indx), ServerVO) ' all the object stores in arraylist
                        If (Not (objserverVO Is Nothing)) Then

                            If (objserverVO.Make = strMake) Then
                            End If
                        End If
                    Next
                End If
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Converts the heat load text from the unit recorded in HeatIndex into the newly selected
    ''' unit, going through watts. For example, 0.5 with HeatIndex 0 becomes 500 when index 1 is
    ''' chosen. The result is rounded to three places after the new index is stored.
    ''' </summary>
    Private Sub cmbHeatUnit_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbHeatUnit.SelectedIndexChanged
        Try
            Dim heats As Double
            ' Only positive values are converted; zero or a negative value leaves both the text
            ' and HeatIndex as they are. Non-numeric text makes CDbl throw, and the error is shown
            ' in a message box.
            If CDbl(Me.txtHeatLoad.Text) > 0 Then
                'Update the textbox with the selected unit but do not change the heatload value in individual textbox and rack.
                heats = returntoWatt(CDbl(Me.txtHeatLoad.Text), HeatIndex)
                Me.txtHeatLoad.Text = returnCCapUsingUnit(heats, Me.cmbHeatUnit.SelectedIndex)
                HeatIndex = Me.cmbHeatUnit.SelectedIndex
                Me.txtHeatLoad.Text = Math.Round(CDbl(Me.txtHeatLoad.Text), 3)
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Records the unit the text is in before the list opens, so the change handler knows which
    ''' unit to convert from.
    ''' </summary>
    Private Sub cmbHeatUnit_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles cmbHeatUnit.MouseClick
        Try
            HeatIndex = Me.cmbHeatUnit.SelectedIndex
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Same pattern as the heat unit, but the value is a temperature rise. After returntoKelvin it
    ''' goes through returntempusingUnit, which adds no offset, and TempriseIndex names the old
    ''' unit.
    ''' </summary>
    Private Sub cmbTempRiseUnit_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbTempRiseUnit.SelectedIndexChanged
        Try
            If CDbl(Me.txtTempRise.Text) > 0 Then
                Me.txtTempRise.Text = returntempusingUnit(returntoKelvin(CDbl(Me.txtTempRise.Text), TempriseIndex), Me.cmbTempRiseUnit.SelectedIndex)
                TempriseIndex = Me.cmbTempRiseUnit.SelectedIndex
                Me.txtTempRise.Text = Math.Round(CDbl(Me.txtTempRise.Text), 3)
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Records the current temperature rise unit before the user picks another.
    ''' </summary>
    Private Sub cmbTempRiseUnit_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles cmbTempRiseUnit.MouseClick
        TempriseIndex = Me.cmbTempRiseUnit.SelectedIndex
    End Sub

    ''' <summary>
    ''' Converts the flow text from FlowIndex's unit, via cubic metres per second, into the new
    ''' unit; switching from index 1 to 0 turns 0.0472 into 100. Zero or negative values are left
    ''' alone, as for heat.
    ''' </summary>
    Private Sub cmbFlowRateUnit_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbFlowRateUnit.SelectedIndexChanged
        Try
            Dim flows As Double
            If CDbl(Me.txtFlowRate.Text) > 0 Then

                flows = returnFlowtoSi(CDbl(Me.txtFlowRate.Text), FlowIndex)

                Me.txtFlowRate.Text = returnFlowUsingUnit(flows, Me.cmbFlowRateUnit.SelectedIndex)
                FlowIndex = Me.cmbFlowRateUnit.SelectedIndex
                Me.txtFlowRate.Text = Math.Round(CDbl(Me.txtFlowRate.Text), 4)

            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Sub

    Private Sub cmbFlowRateUnit_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles cmbFlowRateUnit.MouseClick
        FlowIndex = Me.cmbFlowRateUnit.SelectedIndex
    End Sub

    ''' <summary>
    ''' Converts the total heat load with no check on its sign, so zero passes through as zero.
    ''' TotHeatIndex is updated only after the rounding, so non-numeric text throws before the
    ''' update and the old index remains.
    ''' </summary>
    Private Sub cmbTotHeatLoadUnit_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbTotHeatLoadUnit.SelectedIndexChanged
        Try

            Me.txtTotHeatLoad.Text = returnCCapUsingUnit(returntoWatt(CDbl(Me.txtTotHeatLoad.Text), TotHeatIndex), Me.cmbTotHeatLoadUnit.SelectedIndex)

            Me.txtTotHeatLoad.Text = Math.Round(CDbl(Me.txtTotHeatLoad.Text), 3)
            TotHeatIndex = Me.cmbTotHeatLoadUnit.SelectedIndex
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Click, rather than MouseClick, records the total heat unit; chkIndividual_CheckedChanged
    ''' also refreshes this index.
    ''' </summary>
    Private Sub cmbTotHeatLoadUnit_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbTotHeatLoadUnit.Click
        TotHeatIndex = Me.cmbTotHeatLoadUnit.SelectedIndex
    End Sub

    ''' <summary>
    ''' Same conversion for the total flow rate, from TotFlowIndex's unit to the selected one, with
    ''' four-place rounding and no check on the value's sign.
    ''' </summary>
    Private Sub cmbTotFlowRateUnit_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbTotFlowRateUnit.SelectedIndexChanged
        Try

            Me.txtTotFlowRate.Text = returnFlowUsingUnit(returnFlowtoSi(CDbl(Me.txtTotFlowRate.Text), TotFlowIndex), Me.cmbTotFlowRateUnit.SelectedIndex)
            Me.txtTotFlowRate.Text = Math.Round(CDbl(Me.txtTotFlowRate.Text), 4)
            TotFlowIndex = Me.cmbTotFlowRateUnit.SelectedIndex
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Records the unit the total flow text is in before a new one is chosen.
    ''' </summary>
    Private Sub cmbTotFlowRateUnit_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbTotFlowRateUnit.Click
        TotFlowIndex = Me.cmbTotFlowRateUnit.SelectedIndex
    End Sub
    ''' <summary>
    ''' When TempTab0 is inserted at the front, the page that was first shifts to index 1 and is
    ''' kept in TempTab1 before removal, so it can be put back later. The net effect is that the
    ''' first page is swapped for TempTab0 and the page count stays at two.
    ''' </summary>
    Private Sub RemoveTabPage()
        If tabServerSpeci.TabPages.Count = 2 Then
            If Not TempTab0 Is Nothing Then
                Me.tabServerSpeci.TabPages.Insert(0, TempTab0)
            End If
            TempTab1 = Me.tabServerSpeci.TabPages.Item(1)
            Me.tabServerSpeci.TabPages.RemoveAt(1)
        End If
        ' A second swap runs when the page named tabPageNewServ is still first. With no pages at
        ' all, Item(0) throws, and because there is no Try here the exception reaches the caller.
        If Me.tabServerSpeci.TabPages.Item(0).Name = "tabPageNewServ" Then
            Me.tabServerSpeci.TabPages.Insert(0, TempTab0)
            TempTab1 = Me.tabServerSpeci.TabPages.Item(1)
            Me.tabServerSpeci.TabPages.RemoveAt(1)

        End If
    End Sub
    ''' <summary>
    ''' Prepares the specification tab for a new server with size 1, heat load 100, flow 15 and
    ''' temperature rise 20. It unlocks the fields, marks them AntiqueWhite, and returns gap, blank
    ''' and server controls to their normal colours. Any exception is shown in a message box, and
    ''' the remaining steps are skipped.
    ''' </summary>
    Private Sub btnAddServer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAddServer.Click
        Try

            Dim objServerVO As ServerVO
            objServerVO = New ServerVO()
            tabServerSpeci.Visible = True
            tabIndividual.Visible = False
            tabServerSpeci.Enabled = True
            cmbMake.SelectedIndex = 0
            cmbMake.Enabled = False
            txtServerName.ReadOnly = False
            txtServerName.Text = "New Server"
            txtType.Text = "Server"
            txtType.Enabled = False
            txtServerSize.Text = 1
            cmbSpec.SelectedIndex = 0
            txtHeatLoad.Text = 100
            txtFlowRate.Text = 15
            txtTempRise.Text = 20
            objServerVO.Name = "New Server"
            objServerVO.Type = "Server"
            objServerVO.Size = 1
            objServerVO.HeatLoad = 100
            objServerVO.HeatLoadUnit = 1
            objServerVO.FlowRate = 15
            objServerVO.FlowRateUnit = 0
            objServerVO.TempRise = 20
            objServerVO.TempRiseUnit = 0
            objServerVO.Make = cmbMake.SelectedItem
            objServerVO.Model = objServerVO.Name
            ' The current indices are stored first, so that moving the combos below converts the
            ' texts from the unit they are really in. Setting a combo to the index it already
            ' holds raises no change event, so the stored index is then already correct.
            HeatIndex = Me.cmbHeatUnit.SelectedIndex
            FlowIndex = Me.cmbFlowRateUnit.SelectedIndex
            TempriseIndex = Me.cmbTempRiseUnit.SelectedIndex
            Me.cmbHeatUnit.SelectedIndex = 1
            Me.cmbTempRiseUnit.SelectedIndex = 0
            Me.cmbFlowRateUnit.SelectedIndex = 0
            ' The defaults are written again after the combos move to index 1 for heat and index 0
            ' for flow and rise, so 100, 15 and 20 are read in those units. Choosing cpUnit,
            ' frUnit and tmUnit then converts them; with cpUnit 0, for example, the heat text
            ' becomes 0.1.
            txtHeatLoad.Text = 100
            txtFlowRate.Text = 15
            txtTempRise.Text = 20
            Me.cmbHeatUnit.SelectedIndex = cpUnit
            Me.cmbFlowRateUnit.SelectedIndex = frUnit
            Me.cmbTempRiseUnit.SelectedIndex = tmUnit

            txtServerName.BackColor = Color.AntiqueWhite
            txtServerSize.BackColor = Color.AntiqueWhite
            cmbSpec.BackColor = Color.AntiqueWhite
            txtHeatLoad.BackColor = Color.AntiqueWhite
            txtDerating.BackColor = Color.AntiqueWhite
            txtFlowRate.BackColor = Color.AntiqueWhite
            txtTempRise.BackColor = Color.AntiqueWhite
            cmbHeatUnit.BackColor = Color.AntiqueWhite
            cmbFlowRateUnit.BackColor = Color.AntiqueWhite
            cmbTempRiseUnit.BackColor = Color.AntiqueWhite
            lblLocation.Visible = False
            txtFromLoc.Visible = False
            txtToLoc.Visible = False



            Label11.Visible = False


            txtServerSize.Enabled = True
            txtHeatLoad.Enabled = True
            cmbHeatUnit.Enabled = True
            txtFlowRate.Enabled = True
            cmbFlowRateUnit.Enabled = True
            txtTempRise.Enabled = True
            cmbTempRiseUnit.Enabled = True
            btnEstimate.Enabled = True
            txtDerating.Text = "100"
            txtDerating.Enabled = False
            btnAddToLib.Enabled = True

            btnUpdate.Enabled = False


            btnDelFromLib.Enabled = False


            ' Each control name in pnlRack is split at its first underscore. The prefix gap or
            ' blank sets the colour, and any other control shown SteelBlue or PaleGreen goes back
            ' to PaleGreen. A name without an underscore makes Substring throw, so the later steps
            ' are skipped.
            For Each cntrl As Control In pnlRack.Controls
                Dim rd As String = cntrl.Name.Substring(0, cntrl.Name.IndexOf("_"))
                If rd.ToLower = "gap" Then
                    cntrl.BackColor = Color.LightYellow
                ElseIf rd.ToLower = "blank" Then
                    cntrl.BackColor = Color.Pink
                Else
                    If cntrl.BackColor = Color.SteelBlue Or cntrl.BackColor = Color.PaleGreen Then
                        cntrl.BackColor = Color.PaleGreen
                    End If
                End If
            Next
            For Each cntrl As Control In pnlServers.Controls
                cntrl.BackColor = Color.PaleGreen
            Next
            For Each cntrl As Control In pnlBlank.Controls
                cntrl.BackColor = Color.Pink
            Next
            For Each cntrl As Control In pnlGap.Controls
                cntrl.BackColor = Color.LightYellow
            Next
            Selected = 0
            tabServerSpeci.SelectedIndex = 0

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Locks the server name and returns the entry fields to a white background. The typed values
    ''' and the visible tab stay as they are.
    ''' </summary>
    Private Sub btnCancel_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Try

            txtServerName.ReadOnly = True


            txtServerName.BackColor = Color.White
            txtServerSize.BackColor = Color.White
            cmbSpec.BackColor = Color.White
            txtHeatLoad.BackColor = Color.White
            txtDerating.BackColor = Color.White
            txtFlowRate.BackColor = Color.White
            txtTempRise.BackColor = Color.White
            cmbHeatUnit.BackColor = Color.White
            cmbFlowRateUnit.BackColor = Color.White
            cmbTempRiseUnit.BackColor = Color.White
            btnAddToLib.Enabled = False


            btnDelFromLib.Enabled = False


        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Switches the rack between modelling by total heat load (checked) and modelling with server
    ''' detail (unchecked), and shows the matching tab, button state and message.
    ''' </summary>
    Private Sub chkIndividual_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkIndividual.CheckedChanged
        Try

            If chkIndividual.Checked = True Then
                tabIndividual.Visible = True
                tabServerSpeci.Visible = False
                btnUpdate.Enabled = True
                btnAddToLib.Enabled = False
                ' When LoadFlag is 1 the rack's IndividualFlag is left unchanged; otherwise the
                ' checkbox state is written into it.
                If LoadFlag <> 1 Then 'Chk   flag independention
                    objRack.IndividualFlag = 1
                End If
                ' With CheckFlag 0, the total unit indices are refreshed from their combos before
                ' the summaries run, so later total unit changes convert from the unit now shown.
                ' Non-numeric individual heat or flow text makes CDbl throw, which skips the
                ' summaries.
                If CheckFlag = 0 Then
                    Dim heat As Double = returntoWatt(CDbl(Me.txtIndHeatLoad.Text), Me.cmbIndHeatLoadUnit.SelectedIndex)
                    Dim flow As Double = returnFlowtoSi(CDbl(Me.txtIndFlowRate.Text), Me.cmbIndFlowRateUnit.SelectedIndex)
                    TotHeatIndex = Me.cmbTotHeatLoadUnit.SelectedIndex

                    TotFlowIndex = Me.cmbTotFlowRateUnit.SelectedIndex

                    CaluculateRackSummary()
                    CaluculateRackROWSummary()
                End If
                cmbThermalSpeForInd.SelectedIndex = 0
                cmbThermalSpeForInd.BackColor = Color.AntiqueWhite
                txtIndHeatLoad.BackColor = Color.AntiqueWhite
                txtIndFlowRate.BackColor = Color.AntiqueWhite
                txtIndTempRise.BackColor = Color.AntiqueWhite
                cmbIndHeatLoadUnit.BackColor = Color.AntiqueWhite
                cmbIndFlowRateUnit.BackColor = Color.AntiqueWhite
                cmbIndTempRiseUnit.BackColor = Color.AntiqueWhite
                tabIndividual.SelectedIndex = 0
                lblmsg.Text = "Rack will be modeled using the total heat load."
                lblmsg.ForeColor = Color.Green

            Else

                If LoadFlag <> 1 Then 'chk the flag independetion
                    objRack.IndividualFlag = 0
                End If

                tabIndividual.Visible = False
                tabServerSpeci.Visible = True
                btnUpdate.Enabled = False
                tabServerSpeci.SelectedIndex = 0
                ' Clearing the make and name fields and disabling tabServerSpeci leaves no server
                ' selected; btnAddServer_Click is what enables the tab again.
                cmbMake.SelectedIndex = -1
                txtType.Text = ""
                txtServerName.Text = ""
                txtServerSize.Text = ""
                txtFromLoc.Text = ""
                txtToLoc.Text = ""
                tabServerSpeci.Enabled = False
                tabControlList.Enabled = True
                lblmsg.Text = "Rack  will  be  modeled  with  server  level  detail. The  mesh  size  will  be  increased  significantly."
                lblmsg.ForeColor = Color.Red
                ' Same recalculation as in the checked branch, with the same index refresh
                ' beforehand.
                If CheckFlag = 0 Then

                    Dim heat As Double = returntoWatt(CDbl(Me.txtIndHeatLoad.Text), Me.cmbIndHeatLoadUnit.SelectedIndex)
                    Dim flow As Double = returnFlowtoSi(CDbl(Me.txtIndFlowRate.Text), Me.cmbIndFlowRateUnit.SelectedIndex)
                    TotHeatIndex = Me.cmbTotHeatLoadUnit.SelectedIndex

                    TotFlowIndex = Me.cmbTotFlowRateUnit.SelectedIndex
                    CaluculateRackSummary()
                    CaluculateRackROWSummary()

                End If
            End If


        Catch ex As Exception

            MsgBox(ex.Message)

        End Try
    End Sub
    ''' <summary>
    ''' Same conversion as the heat unit on the server tab, using IndHeatIndex as the old unit,
    ''' which cmbIndHeatLoadUnit_Click records.
    ''' </summary>
    Private Sub cmbIndHeatLoadUnit_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbIndHeatLoadUnit.SelectedIndexChanged
        Try
            Dim heats As Double
            If CDbl(Me.txtIndHeatLoad.Text) > 0 Then
                'Update the textbox with the selected unit but do not change the heatload value in individual textbox and rack.
                heats = returntoWatt(CDbl(Me.txtIndHeatLoad.Text), IndHeatIndex)
                Me.txtIndHeatLoad.Text = returnCCapUsingUnit(heats, Me.cmbIndHeatLoadUnit.SelectedIndex)
                IndHeatIndex = Me.cmbIndHeatLoadUnit.SelectedIndex
                Me.txtIndHeatLoad.Text = Math.Round(CDbl(Me.txtIndHeatLoad.Text), 3)
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Sub
    Private Sub cmbIndHeatLoadUnit_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbIndHeatLoadUnit.Click

        IndHeatIndex = Me.cmbIndHeatLoadUnit.SelectedIndex


    End Sub
    Private Sub cmbIndTempRiseUnit_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbIndTempRiseUnit.Click
        IndTempriseIndex = Me.cmbIndTempRiseUnit.SelectedIndex
    End Sub

    ''' <summary>
    ''' The old unit comes from objRack.TempRiseUnit rather than from a stored index, and the rack's
    ''' field is then set to the new index, so the rack object tracks the unit shown in the text
    ''' box. Index -1 skips the conversion.
    ''' </summary>
    Private Sub cmbIndTempRiseUnit_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbIndTempRiseUnit.SelectedIndexChanged
        Try
            If cmbIndTempRiseUnit.SelectedIndex <> -1 Then
                Me.txtIndTempRise.Text = returntempusingUnit(returntoKelvin(CDbl(Me.txtIndTempRise.Text), objRack.TempRiseUnit), Me.cmbIndTempRiseUnit.SelectedIndex)
                objRack.TempRiseUnit = Me.cmbIndTempRiseUnit.SelectedIndex
                Me.txtIndTempRise.Text = Math.Round(CDbl(Me.txtIndTempRise.Text), 3)
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Sub

    Private Sub cmbIndFlowRateUnit_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbIndFlowRateUnit.Click
        IndFlowIndex = Me.cmbIndFlowRateUnit.SelectedIndex
    End Sub

    ''' <summary>
    ''' Converts the individual flow rate from IndFlowIndex's unit to the chosen one. There is no
    ''' check on the value's sign, so zero stays zero.
    ''' </summary>
    Private Sub cmbIndFlowRateUnit_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbIndFlowRateUnit.SelectedIndexChanged
        Try

            Me.txtIndFlowRate.Text = returnFlowUsingUnit(returnFlowtoSi(CDbl(Me.txtIndFlowRate.Text), IndFlowIndex), Me.cmbIndFlowRateUnit.SelectedIndex)
            IndFlowIndex = Me.cmbIndFlowRateUnit.SelectedIndex
            Me.txtIndFlowRate.Text = Math.Round(CDbl(Me.txtIndFlowRate.Text), 4)

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Remembers the chosen rack by index and name, and sets IndFlag to 1 or 0 from chkIndividual
    ''' at that moment. Index -1 leaves the stored values untouched.
    ''' </summary>
    Private Sub cmbRacks_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbRacks.Click
        Try

            If cmbRacks.SelectedIndex <> -1 Then
                RackIndex = Me.cmbRacks.SelectedIndex
                RackName = Me.cmbRacks.SelectedItem.ToString
                If chkIndividual.Checked Then
                    IndFlag = 1
                Else
                    IndFlag = 0
                End If
            End If

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub


    ''' <summary>
    ''' Returns 1 to stop the caller and 0 to let it go on, after two passes over ArrRackInfo. The
    ''' first pass stops at the first rack that is Nothing, or that has IndividualFlag 0 and holds
    ''' zero or one entries in ArrServerInfo. It names that rack as RackUnitName, an underscore and
    ''' its position counted from 1, so the third rack of unit R appears as R_3. Racks with
    ''' IndividualFlag 1 are never checked for emptiness or size.
    ''' </summary>
    Public Function CheckForEmptyRack() As Integer
        Dim i As Integer
        Dim flag As Integer
        Dim RackUnitName As String = ObjRackBuilder.RackUnitName.ToString
        For i = 0 To ArrRackInfo.Count - 1
            Dim ObjrackBuilderVO = New RackBuilderVO
            Dim objserverVO = New ServerVO
            ObjrackBuilderVO = DirectCast(ArrRackInfo(i), RackBuilderVO)

            If Not ObjrackBuilderVO Is Nothing Then
                If ObjrackBuilderVO.IndividualFlag = 0 Then
                    Dim ArrTemp = New ArrayList
                    ArrTemp = ObjrackBuilderVO.ArrServerInfo
                    If ArrTemp.Count = 0 Or ArrTemp.Count = 1 Then
                        flag = 1

                        MsgBox("Empty Rack is not allowed  Rack Name : " & RackUnitName + "_" + (i + 1).ToString, MsgBoxStyle.Critical, "CoolSim")

                        Return flag
                    End If
                End If
            Else
                flag = 1

                MsgBox("Empty Rack is not allowed  Rack Name : " & RackUnitName + "_" + (i + 1).ToString, MsgBoxStyle.Critical, "CoolSim")

                Return flag

            End If
        Next
        ' The second pass asks only about the first rack with IndividualFlag 0 whose TotSize(i)
        ' differs from MaxRackSize, and returns the answer at once, so later racks are not asked.
        For i = 0 To ArrRackInfo.Count - 1
            Dim ObjrackBuilderVO = New RackBuilderVO
            Dim objserverVO = New ServerVO
            ObjrackBuilderVO = DirectCast(ArrRackInfo(i), RackBuilderVO)
            If Not ObjrackBuilderVO Is Nothing Then

                If ObjrackBuilderVO.IndividualFlag = 0 Then
                    If TotSize(i) <> MaxRackSize Then
                        ' With an empty RackUnitName the question is skipped and the loop moves on
                        ' to the next rack.
                        If RackUnitName <> "" Then
                            Dim vl As Integer = MsgBox("Any remaining space at the top of the racks containing servers will be blanked ", MsgBoxStyle.OkCancel, "CoolSim")
                            ' OK gives 0 and lets the caller go on,
                            ' while Cancel gives 1.
                            If vl = MsgBoxResult.Ok Then
                                flag = 0
                            Else
                                flag = 1
                            End If
                            Return flag
                        End If
                    End If
                End If

            End If

        Next

        ' Reached when no rack stopped the checks, so flag still holds its default of 0.
        Return flag
    End Function
End Class
