' Manages the server stack of one rack in the rack-builder dialog and commits or discards the
' whole rack set when the dialog closes. Servers are ServerVO records held in ArrServerInRack, and
' each record is mirrored by a Label named after it in pnlRack, so both must change together.
' Deleting goes through UpdateLocations to shift the records above the deleted one, then through
' the summary routines. DisplayRackServer rebuilds every label from the selected rack's record
' list. btnOk_Click stores the racks into ArrAllRackInfo or hands off to the main window's save-as
' flow. The unit helpers turn lengths into feet or metres and scale temperatures by unit index.
Imports System.IO

Partial Public Class RackBuilderForm
    Inherits System.Windows.Forms.Form

#Region "Server Selection Methods"
    ''' <summary>
    ''' Delete the selected server from the rack
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub AddToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddToolStripMenuItem.Click

        ' Removes the selected record outright when its label is the topmost one in the stack.
        ' When the label sits lower in the stack, a server or gap is turned into a blank in place,
        ' so the records above it keep their positions. Any error is reported in a message box
        ' rather than passed on.
        Try
            ' Selected is set elsewhere when a label is picked and is reset to 0 at the end, so a
            ' second click without a new selection does nothing.
            If Selected = 1 Then
                Dim lblname As String
                Dim delserverindex As Integer = 0
                Dim delserversize As Integer = 0

                lblname = delLbl.Name.Substring(0, delLbl.Name.LastIndexOf("_"))
                Dim i As Integer = 0

                ' Finds the record whose Name matches the clicked label. Labels are named after
                ' their records when they are drawn, so Name is the link between the two. If
                ' nothing matches, the size and index both stay 0.
                Dim DelServerVO As New ServerVO
                For i = 0 To ArrServerInRack.Count - 1
                    DelServerVO = CType(ArrServerInRack.Item(i), ServerVO)
                    If DelServerVO IsNot Nothing Then
                        If DelServerVO.Name = delLbl.Name Then
                            delserversize = DelServerVO.Size
                            delserverindex = i
                            Exit For
                        End If
                    End If
                Next
                ' flag becomes 1 once the top-of-stack path has handled the click, which keeps the
                ' in-place blanking loop below from running as well.
                Dim flag As Integer = 0
                ' OldLable holds the last label placed, which is the highest one in the stack, so
                ' this test picks out a delete at the top of the rack.
                If delLbl.Name = OldLable.Name Then
                    Dim prevServer As New ServerVO
                    If ArrServerInRack.Count > 0 Then
                        ' The record below the deleted one becomes the new top. At index 0 there
                        ' is nothing below, so the deleted record itself is read instead.
                        If delserverindex = 0 Then
                            prevServer = CType(ArrServerInRack.Item(0), ServerVO)
                        Else
                            prevServer = CType(ArrServerInRack.Item(delserverindex - 1), ServerVO)
                        End If
                        If prevServer IsNot Nothing Then
                            Dim pt As Control
                            ' Looks up the panel label of that lower record, because OldLable must
                            ' point at a real control for the next label to be stacked on it.
                            For Each pt In pnlRack.Controls
                                If pt.Name = prevServer.Name Then
                                    Dim ws As Integer
                                    ' Only real servers ask for confirmation; blanks and gaps at
                                    ' the top are removed silently in the Else branch.
                                    If DelServerVO.Type = "Server" Then
                                        ws = MsgBox("Are you sure you want to delete the server from the rack?", MsgBoxStyle.YesNo, "CoolSim")
                                        If ws = MsgBoxResult.Yes Then
                                            Dim dHeatLoadWatt As Double
                                            Dim dFlowRateCfm As Double
                                            dHeatLoadWatt = returntoWatt(DelServerVO.HeatLoad, DelServerVO.HeatLoadUnit)
                                            dFlowRateCfm = returnFlowtoSi(DelServerVO.FlowRate, DelServerVO.FlowRateUnit)
                                            ' Captures the chosen total-unit indexes before the
                                            ' summaries are recomputed below.
                                            HeatIndex = cmbTotHeatLoadUnit.SelectedIndex
                                            FlowIndex = cmbTotFlowRateUnit.SelectedIndex

                                            ' The lower label becomes the new top, and StartLoc
                                            ' and EndLoc fall by the removed size. For example, a
                                            ' top at 30 with a 2-unit server leaves 28.
                                            OldLable = pt
                                            StartLoc = StartLoc - delserversize
                                            EndLoc = EndLoc - delserversize
                                            flag = 1
                                            ' UpdateLocations is called before RemoveAt, so the
                                            ' index it receives still refers to the list before
                                            ' the removal.
                                            UpdateLocations(i, delserversize)
                                            ArrServerInRack.RemoveAt(delserverindex)
                                            Dim TempSum As Integer
                                            ' TotSize keeps the occupied units per rack, indexed
                                            ' like cmbRacks. Removing a 2-unit server from a rack
                                            ' at 30 leaves 28.
                                            If TotSize.Count > 0 Then
                                                TempSum = TotSize(cmbRacks.SelectedIndex)
                                                TempSum = TempSum - delserversize
                                                TotSize(cmbRacks.SelectedIndex) = TempSum
                                            End If

                                            CaluculateRackSummary()
                                            CaluculateRackROWSummary()

                                            ' The label leaves the panel and loses its mouse
                                            ' handlers, so the detached control no longer reacts
                                            ' to clicks.
                                            pnlRack.Controls.Remove(delLbl)

                                            RemoveHandler delLbl.MouseDown, AddressOf Label_MouseDown
                                            RemoveHandler delLbl.MouseUp, AddressOf Label_Mouseup
                                            RemoveHandler delLbl.MouseClick, AddressOf Label_MouseClick

                                        End If
                                        ' The flag is set even when the user answers No, so
                                        ' refusing at the top does not fall through to the
                                        ' blanking path.
                                        flag = 1
                                    Else
                                        ' A blank or gap at the top is dropped with the same
                                        ' bookkeeping as a server, but the rack summaries are not
                                        ' recomputed here.
                                        OldLable = pt
                                        StartLoc = StartLoc - delserversize
                                        EndLoc = EndLoc - delserversize
                                        flag = 1
                                        UpdateLocations(i, delserversize)
                                        ArrServerInRack.RemoveAt(delserverindex)
                                        Dim TempSum As Integer
                                        If TotSize.Count > 0 Then
                                            TempSum = TotSize(cmbRacks.SelectedIndex)
                                            TempSum = TempSum - delserversize
                                            TotSize(cmbRacks.SelectedIndex) = TempSum
                                        End If

                                        pnlRack.Controls.Remove(delLbl)

                                        RemoveHandler delLbl.MouseDown, AddressOf Label_MouseDown
                                        RemoveHandler delLbl.MouseUp, AddressOf Label_Mouseup
                                        RemoveHandler delLbl.MouseClick, AddressOf Label_MouseClick
                                    End If
                                    Exit For
                                End If
                            Next
                        End If
                    End If
                End If

                ' This is the middle-of-rack case, where the record stays in the list and is
                ' converted in place so that the locations of the records above it remain valid.
                If flag = 0 Then


                    DelServerVO = New ServerVO
                    For i = 0 To ArrServerInRack.Count - 1
                        DelServerVO = CType(ArrServerInRack.Item(i), ServerVO)
                        If DelServerVO IsNot Nothing Then
                            If DelServerVO.Name = delLbl.Name Then
                                delserversize = DelServerVO.Size
                                If DelServerVO.Type = "Server" Then
                                    Dim res As Integer
                                    res = MsgBox("If you delete a server in the middle of the rack, it will be replaced by a blank.  Do you wish to delete the server?", MsgBoxStyle.YesNo, "CoolSim")
                                    If res = MsgBoxResult.Yes Then
                                        Dim dHeatLoadWatt As Double
                                        Dim dFlowRateCfm As Double
                                        dHeatLoadWatt = returntoWatt(DelServerVO.HeatLoad, DelServerVO.HeatLoadUnit)
                                        dFlowRateCfm = returnFlowtoSi(DelServerVO.FlowRate, DelServerVO.FlowRateUnit)
                                        HeatIndex = cmbTotHeatLoadUnit.SelectedIndex
                                        FlowIndex = cmbTotFlowRateUnit.SelectedIndex
                                        ' The converted record gets the next Blank_ number, and
                                        ' its load, flow and temperature figures are zeroed. This
                                        ' way the recomputed summaries stop counting the record
                                        ' while its Size still fills the same slot.
                                        DelServerVO.Name = "Blank_" & BlankCnt.ToString
                                        DelServerVO.Type = "Blank"
                                        BlankCnt = BlankCnt + 1
                                        DelServerVO.HeatLoad = 0.0
                                        DelServerVO.HeatLoadUnit = 0
                                        DelServerVO.FlowRate = 0.0
                                        DelServerVO.FlowRateUnit = 0
                                        DelServerVO.TempRise = 0.0
                                        DelServerVO.TempRiseUnit = 0
                                        DelServerVO.ThermalSpec = 0
                                        DelServerVO.Make = ""
                                        DelServerVO.Model = DelServerVO.Name
                                        delLbl.Text = DelServerVO.Type
                                        delLbl.BackColor = Color.Pink
                                        delLbl.Name = DelServerVO.Name
                                        toolTip1.SetToolTip(delLbl, delLbl.Text)
                                        CaluculateRackSummary()
                                        CaluculateRackROWSummary()
                                        Exit For
                                    End If
                                End If
                                ' A blank is already the result that a delete would produce, so
                                ' nothing changes.
                                If DelServerVO.Type = "Blank" Then
                                    Exit For
                                End If
                                ' A gap is turned into a blank without asking, using the same
                                ' field resets as a server.
                                If DelServerVO.Type = "Gap" Then
                                    DelServerVO.Name = "Blank_" & BlankCnt.ToString
                                    DelServerVO.Type = "Blank"
                                    DelServerVO.HeatLoad = 0.0
                                    DelServerVO.HeatLoadUnit = 0
                                    DelServerVO.FlowRate = 0.0
                                    DelServerVO.FlowRateUnit = 0
                                    DelServerVO.TempRise = 0.0
                                    DelServerVO.TempRiseUnit = 0
                                    DelServerVO.ThermalSpec = 0
                                    DelServerVO.Make = ""
                                    DelServerVO.Model = DelServerVO.Name
                                    delLbl.BackColor = Color.Pink
                                    delLbl.Text = DelServerVO.Type
                                    delLbl.Name = DelServerVO.Name
                                    toolTip1.SetToolTip(delLbl, delLbl.Text)
                                    BlankCnt = BlankCnt + 1
                                    Exit For
                                End If
                            End If
                        End If
                    Next
                End If

                ' Writes the changed list back into the current rack object and into ArrRackInfo,
                ' so later redraws and btnOk_Click see the edit.
                pnlRack.ResumeLayout()
                objRack.ArrServerInfo = ArrServerInRack
                ArrRackInfo(cmbRacks.SelectedIndex) = objRack
                pnlRack.Refresh()
                ' Clears the spec inputs and disables the spec tab, because the selection they
                ' showed no longer exists.
                ClearAll()
                tabServerSpeci.Enabled = False
                Dim p As Integer = 0
                Dim RackVO As RackBuilderVO

                RackVO = CType(ArrRackInfo(cmbRacks.SelectedIndex), RackBuilderVO)
                Dim serverIndex As Integer = 0
                ' Checks whether any record of type Server remains; blanks and gaps on their own
                ' do not count.
                For p = 0 To RackVO.ArrServerInfo.Count - 1
                    Dim ServerVO As New ServerVO
                    ServerVO = CType(RackVO.ArrServerInfo.Item(p), ServerVO)
                    If (ServerVO.Type = "Server") Then
                        serverIndex = 1
                        Exit For
                    End If
                Next
                ' With no server left, the rack switches to the individual mode. Its list is
                ' replaced by a new empty ArrayList that is shared by RackVO and ArrServerInRack.
                If serverIndex = 0 Then

                    ' The box is set to False first and then True, so its Checked value always
                    ' goes through a change, even when it was already checked.
                    chkIndividual.Checked = False

                    RackVO.IndividualFlag = 1
                    chkIndividual.Checked = True
                    Dim newArrServerInRack As New ArrayList
                    RackVO.ArrServerInfo = newArrServerInRack
                    ArrServerInRack = newArrServerInRack
                    If RackVO.ArrServerInfo.Count = 0 And RackVO.IndividualFlag = 1 Then
                        RackVO.HeatLoadUnit = 1
                        RackVO.FlowRateUnit = 1
                        RackVO.TempRiseUnit = 0

                        ' These defaults match the ones DisplayRackServer writes back, so the
                        ' individual tab opens with the same figures on either path.
                        RackVO.HeatLoad = 4000
                        RackVO.FlowRate = 0.2945
                        RackVO.TempRise = 20
                        tabServerSpeci.Visible = False
                        tabIndividual.Visible = True
                        CaluculateRackSummary()
                        CaluculateRackROWSummary()
                    End If
                    ' An empty rack restarts stacking from location 0, and DisplayRackServer then
                    ' clears and redraws the panel for the empty list.
                    StartLoc = 0
                    EndLoc = 0
                    ArrRackInfo(cmbRacks.SelectedIndex) = RackVO
                    DisplayRackServer()
                    btnDelFromLib.Enabled = False



                End If
                ' The selection is consumed, whatever path was taken.
                Selected = 0
            End If
        Catch ex As Exception
            ' Any failure is shown to the user rather than passed on.
            MsgBox(ex.Message)
        End Try


    End Sub
    ''' <summary>
    ''' update the start and end location of all servers after the server that is deleted from the rack
    ''' </summary>
    ''' <param name="count">array index of deleted server in rack</param>
    ''' <param name="Size">size of deleted server</param>
    ''' <remarks></remarks>
    Private Sub UpdateLocations(ByVal count As Integer, ByVal Size As Integer)

        ' Shifts every record above index count down by Size units, both in the U location fields
        ' and in the drawing coordinates y1/y2.
        Dim x As Integer = 0
        Dim movedServer As New ServerVO
        Dim newy As Double
        For x = count To ArrServerInRack.Count - 1
            ' The loop starts at count but skips it, so only records with a higher index move.
            If count < x Then
                movedServer = CType(ArrServerInRack.Item(x), ServerVO)
                If movedServer IsNot Nothing Then
                    movedServer.StartLocation = movedServer.StartLocation - Size
                    movedServer.EndLocation = movedServer.EndLocation - Size
                    ' The drawing offset is Size times Usize. For example, a 2-unit removal moves
                    ' StartLocation 10 to 8 and lowers y1 by 2·Usize.
                    newy = Size * Usize
                    movedServer.y1 = movedServer.y1 - newy
                    ' The last record keeps its y2, so a trailing record that ends at the rack
                    ' top, such as the block CalRemaningRackSpace appends, still ends there.
                    If Not x = ArrServerInRack.Count - 1 Then
                        movedServer.y2 = movedServer.y2 - newy
                    End If
                    ArrServerInRack.Item(x) = movedServer
                    ' The location inputs are cleared each time a record moves, because their
                    ' values no longer describe the current layout.
                    txtFromLoc.Text = ""
                    txtToLoc.Text = ""
                End If
            End If
        Next
    End Sub
    ''' <summary>
    ''' Clear data
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub ClearAll()

        ' Resets the spec inputs to "0" or to no selection, and zeroes the top1/Hgh drawing
        ' values.
        cmbSpec.SelectedIndex = -1
        txtHeatLoad.Text = "0"
        txtDerating.Text = "0"
        cmbHeatUnit.SelectedIndex = -1
        txtTempRise.Text = "0"
        cmbTempRiseUnit.SelectedIndex = -1
        txtFlowRate.Text = "0"
        cmbFlowRateUnit.SelectedIndex = -1

        top1 = 0
        Hgh = 0


    End Sub
    ''' <summary>
    ''' Display rack server info
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub DisplayRackServer()
        ' Rebuilds the panel for the rack chosen in cmbRacks: it fills the individual-mode inputs,
        ' may empty a rack that has no server, and then stacks one label per record from the panel
        ' bottom upward. Nothing happens if the rack slot is Nothing.
        If ArrRackInfo(cmbRacks.SelectedIndex) IsNot Nothing Then
            Dim i As Integer = 0
            col = 1
            Dim ServerCnt As Integer = 0
            TempRack0 = CType(ArrRackInfo(0), RackBuilderVO)
            objRack = CType(ArrRackInfo(cmbRacks.SelectedIndex), RackBuilderVO)
            Dim displayArray As New ArrayList
            displayArray = objRack.ArrServerInfo
            clearRackPanel()
            ' An individual rack with no records shows its own stored load, flow and temperature
            ' values. ServerCnt stays 0 here, so no labels are drawn.
            If objRack.IndividualFlag = 1 And objRack.ArrServerInfo.Count = 0 Then
                cmbIndHeatLoadUnit.SelectedIndex = objRack.HeatLoadUnit
                cmbIndFlowRateUnit.SelectedIndex = objRack.FlowRateUnit
                cmbIndTempRiseUnit.SelectedIndex = objRack.TempRiseUnit

                txtIndHeatLoad.Text = CStr(objRack.HeatLoad)
                txtIndFlowRate.Text = CStr(objRack.FlowRate)
                txtIndTempRise.Text = CStr(objRack.TempRise)
                IndHeatIndex = cmbIndHeatLoadUnit.SelectedIndex
                IndFlowIndex = cmbIndFlowRateUnit.SelectedIndex
                IndTempriseIndex = cmbIndTempRiseUnit.SelectedIndex

                cmbThermalSpeForInd.SelectedIndex = objRack.ThermalSpec
                chkIndividual.Checked = True
                chkIndividual.Enabled = True
                TotSize(cmbRacks.SelectedIndex) = 0
            Else
                ' Any other rack has its individual values overwritten with the defaults 4000,
                ' 0.2945 and 20 before they are shown.
                objRack.HeatLoadUnit = 1
                objRack.FlowRateUnit = 1
                objRack.TempRiseUnit = 0

                objRack.HeatLoad = 4000
                objRack.FlowRate = 0.2945
                objRack.TempRise = 20
                cmbIndHeatLoadUnit.SelectedIndex = objRack.HeatLoadUnit
                cmbIndFlowRateUnit.SelectedIndex = objRack.FlowRateUnit
                cmbIndTempRiseUnit.SelectedIndex = objRack.TempRiseUnit

                txtIndHeatLoad.Text = CStr(objRack.HeatLoad)
                txtIndFlowRate.Text = CStr(objRack.FlowRate)
                txtIndTempRise.Text = CStr(objRack.TempRise)

                Dim eachrack As Integer = 0
                Dim tempRackVO As RackBuilderVO = CType(ArrRackInfo(cmbRacks.SelectedIndex), RackBuilderVO)
                ' ServerCnt becomes 1 as soon as one record of type Server is found; only then are
                ' labels drawn below.
                For eachrack = 0 To tempRackVO.ArrServerInfo.Count - 1
                    Dim tempserverVO As New ServerVO
                    tempserverVO = CType(tempRackVO.ArrServerInfo.Item(eachrack), ServerVO)
                    If (tempserverVO.Type = "Server") Then
                        ServerCnt = 1
                        Exit For
                    End If
                Next
                If tempRackVO.IndividualFlag = 1 Then
                    chkIndividual.Checked = True
                Else
                    chkIndividual.Checked = False
                End If
                If ServerCnt = 1 Then


                Else
                    ' A rack holding only blanks and gaps is emptied. It gets a fresh list, a zero
                    ' TotSize and zeroed locations, and it is switched to individual mode.
                    Dim newArrServerInRack As New ArrayList
                    displayArray = newArrServerInRack
                    ArrServerInRack = newArrServerInRack
                    tempRackVO.ArrServerInfo = newArrServerInRack
                    objRack.ArrServerInfo = newArrServerInRack
                    ArrRackInfo(cmbRacks.SelectedIndex) = tempRackVO
                    If TotSize.Count > 0 Then
                        Dim SumSize As Integer = TotSize(cmbRacks.SelectedIndex)
                        SumSize = 0
                        TotSize(cmbRacks.SelectedIndex) = SumSize
                    End If
                    StartLoc = 0
                    EndLoc = 0
                    objRack.IndividualFlag = 1
                End If
            End If

            If Not displayArray Is Nothing Then
                ' The individual checkbox can be changed only while the rack holds at most one
                ' record.
                If displayArray.Count = 0 Or displayArray.Count = 1 Then
                    chkIndividual.Enabled = True
                    If objRack.IndividualFlag = 1 Then
                        chkIndividual.Checked = True
                    Else

                    End If
                End If
            End If
            OldLable = New Label
            OldLable.Top = pnlRack.Height
            OldLable.Left = OldLable.Left - 1
            If ServerCnt = 1 Then
                If Not displayArray Is Nothing Then
                    ' Blank and gap counters are recounted from the records, so new Blank_ names
                    ' continue from the number of blanks drawn.
                    BlankCnt = 0
                    GapCnt = 0
                    For i = 0 To displayArray.Count - 1
                        Dim displayServer As ServerVO
                        displayServer = CType(displayArray.Item(i), ServerVO)
                        ' Records with LastBlockFlag set, such as the filler block from
                        ' CalRemaningRackSpace, are never drawn.
                        If displayServer.LastBlockFlag = 0 Then
                            ' After the loop, StartLoc and EndLoc hold the end location of the
                            ' last drawn record, which is where the next server will be stacked.
                            StartLoc = displayServer.EndLocation
                            EndLoc = displayServer.EndLocation

                            Dim displayServerSize As String
                            displayServerSize = CStr(displayServer.Size)
                            Dim addedlbl As New Label
                            ' Each unit is 10 pixels high. For a panel 500 high, a 2-unit record
                            ' gets Top 480 and a 1-unit record above it gets Top 470.
                            addedlbl.Height = 10 * CInt(displayServerSize)
                            addedlbl.Width = 212
                            Dim myFont As New Font("Tahoma", 6.5F, FontStyle.Regular)
                            addedlbl.Font = myFont
                            addedlbl.Top = OldLable.Top - addedlbl.Height
                            addedlbl.Left = OldLable.Left
                            addedlbl.Name = displayServer.Name
                            addedlbl.TextAlign = ContentAlignment.MiddleCenter
                            addedlbl.Text = displayServer.Model
                            Dim lblnam44 As String
                            lblnam44 = addedlbl.Name
                            toolTip1.SetToolTip(addedlbl, addedlbl.Text)
                            addedlbl.FlatStyle = FlatStyle.Flat
                            addedlbl.BorderStyle = BorderStyle.FixedSingle
                            If displayServer.Type = "Server" Then
                                addedlbl.BackColor = Color.PaleGreen
                                AddHandler addedlbl.MouseEnter, AddressOf Label_MouseEnter
                                AddHandler addedlbl.MouseLeave, AddressOf Label_MouseLeave
                            ElseIf displayServer.Type = "Blank" Then
                                addedlbl.BackColor = Color.Pink
                                addedlbl.Text = "Blank"
                                BlankCnt = BlankCnt + 1
                            ElseIf displayServer.Type = "Gap" Then
                                addedlbl.BackColor = Color.LightYellow
                                addedlbl.Text = "Gap"
                                GapCnt = GapCnt + 1
                            End If

                            AddHandler addedlbl.MouseUp, AddressOf Label_Mouseup
                            AddHandler addedlbl.MouseClick, AddressOf Label_MouseClick
                            OldLable = addedlbl
                            pnlRack.Controls.Add(addedlbl)

                            ' Label_MouseDown is never attached here, so removing it leaves the
                            ' label with only the MouseUp and MouseClick handlers for all types.
                            RemoveHandler addedlbl.MouseDown, AddressOf Label_MouseDown

                            col = col + 1

                            Dim LabelIndex As Integer = 0
                        End If
                    Next
                End If
            End If
            ' col advances once per drawn label and once more at the end.
            col = col + 1
        End If
    End Sub
    ''' <summary>
    ''' Store server info
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnApply_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try
            ' Stores the current rack's data without closing the dialog; no Handles clause is
            ' shown for this method.
            StoreRackServerInfo()
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Sub
    ''' <summary>
    ''' Set Rack Information and close form
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOk.Click


        Try
            Dim resultnew As Integer = 0

            ' IndFlag and RackIndex record the individual mode and the selected rack before
            ' anything is stored.
            If chkIndividual.Checked = True Then
                IndFlag = 1
            Else
                IndFlag = 0
            End If
            RackIndex = cmbRacks.SelectedIndex

            ' StoreRackServerInfo runs before the empty-rack check, and the dialog proceeds only
            ' when CheckForEmptyRack returns 0.
            StoreRackServerInfo()
            resultnew = CheckForEmptyRack()

            If resultnew = 0 Then
                Dim i As Integer
                For i = 0 To ArrRackInfo.Count - 1
                    If ArrRackInfo(i) IsNot Nothing Then
                        Dim rackInfo As New RackBuilderVO
                        rackInfo = CType(ArrRackInfo(i), RackBuilderVO)
                        ' Every rack gets the same server total and the same unit indexes from the
                        ' dialog. CInt throws on non-numeric text, and the Catch block reports
                        ' that.
                        rackInfo.TotServers = CInt(txtTotNoOfServers.Text)
                        rackInfo.TotSizeofRack = TotSize(i)
                        rackInfo.ThermalSpeciFlag = 0
                        rackInfo.RackHeatLoadUnit = cmbColHeatLoadUnit.SelectedIndex
                        rackInfo.RackFlowRateUnit = cmbColFlowRateUnit.SelectedIndex

                        rackInfo.RackRowHeatLoadUnit = cmbTotHeatLoadUnit.SelectedIndex
                        rackInfo.RackRowFlowRateUnit = cmbTotFlowRateUnit.SelectedIndex
                        ArrRackInfo(i) = rackInfo
                    End If
                Next

                Dim tempooObject As New MainWindow()
                ' The main-window work below goes through the existing frm instance.
                tempooObject = frm ' Opens the right sim at the time of selecting equipment.

                ' With both modes 0, the racks are simply stored and the dialog closes. When
                ' dis_mode1 is not 0, this block does nothing and the dialog stays open.
                If dis_mode1 = 0 Then
                    If (dis_mode2 = 0) Then
                        ' Avoids duplicate racks.
                        Dim found As Integer = 0
                        ' Entries in ArrAllRackInfo are matched by the RackUnitName of their first
                        ' rack. A match is replaced with the current rack set; otherwise the set
                        ' is appended.
                        If ArrAllRackInfo.Count = 0 Then
                            ArrAllRackInfo.Add(ArrRackInfo)
                        Else
                            Dim j As Integer = 0
                            For j = 0 To ArrAllRackInfo.Count - 1
                                Dim EachRackInfo() As Object = ArrAllRackInfo.Item(j)
                                Dim RackVO As New RackBuilderVO
                                RackVO = CType(EachRackInfo(0), RackBuilderVO)
                                If RackVO.RackUnitName = objRack.RackUnitName Then
                                    ArrAllRackInfo.Item(j) = ArrRackInfo
                                    found = 1
                                    Exit For
                                End If
                            Next
                            If found = 0 Then
                                ArrAllRackInfo.Add(ArrRackInfo)
                            End If
                        End If
                        Me.Close()
                        Exit Sub
                    Else
                        Dim Answer As Integer
                        ' With dis_mode2 not 0, the user chooses between saving the model through
                        ' the main window's save-as and just closing.
                        Answer = MsgBox("The model is modified, do you want to save the new model?", MsgBoxStyle.OkCancel, "CoolSim")
                        If Answer = MsgBoxResult.Ok Then ' To avoid duplication which is caused on clicking of open button immediately after saving the model and without closing it. ( Re-saving of the model opens a new simualtion by creating another instance of it) .
                            dis_mode2 = 2
                            dis_mode1 = 1
                            Dim nameBeforeSave As String
                            ' nameBeforeSave keeps the simulation name from before the save. A different
                            ' name afterwards means a new model was saved, so both modes and the
                            ' name are reset. On this path the dialog is not closed.
                            nameBeforeSave = SimName


                            tempooObject.DesignSurface1.SelectedObject = Nothing 'removes selected object, just to avoid rack addition to some other object like bloc else the rack shows blank in main window.
                            SimName = ""
                            SimLoc = ""

                            ' SimName and SimLoc are cleared first, so the save-as prompts for a
                            ' fresh name and location.
                            tempooObject.saveAsMenu_Click(sender, e)

                            tempooObject.DesignSurface1.SelectedObject = tempooObject.roomGraphicobject ' Avoids showing a blank object's property in the main window after addition of rack.

                            tempooObject.editCrackTabControl.Visible = False
                            tempooObject.editblockTabControl.Visible = False
                            tempooObject.editbaffleTabControl.Visible = False
                            tempooObject.editTileTabControl.Visible = False
                            tempooObject.editRackTabControl.Visible = False
                            tempooObject.editCableTabcontrol.Visible = False
                            tempooObject.editRoomTabControl.Visible = True
                            tempooObject.editroomupdate()
                            tempooObject.editPanel.Visible = False

                            If (nameBeforeSave <> SimName) Then
                                dis_mode2 = 0
                                dis_mode1 = 0
                                SimName = ""
                                SimLoc = ""
                            End If
                        Else

                            ' On Cancel, the main window is returned to the room view before the
                            ' dialog closes.
                            tempooObject.DesignSurface1.SelectedObject = tempooObject.roomGraphicobject ' Avoids showing a blank object's property in the main window after closing the dialog

                            tempooObject.editCrackTabControl.Visible = False
                            tempooObject.editblockTabControl.Visible = False
                            tempooObject.editbaffleTabControl.Visible = False
                            tempooObject.editTileTabControl.Visible = False
                            tempooObject.editRackTabControl.Visible = False
                            tempooObject.editCableTabcontrol.Visible = False
                            tempooObject.editRoomTabControl.Visible = True
                            tempooObject.editroomupdate()
                            Me.Close()
                            Exit Sub
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' convert value from feet to meter
    ''' </summary>
    ''' <param name="val"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Function returntoMeter(ByVal val As Double) As Double
        Dim temp As Double
        ' For example, 10 feet gives 3.048 metres after rounding to 5 decimals.
        temp = Math.Round(val * 0.3048, 5)
        Return temp
    End Function
    ''' <summary>
    '''  Returns the value in feet
    ''' </summary>
    ''' <param name="val">value</param>
    ''' <param name="id">value unit</param>
    ''' <returns>convert value in feet</returns>
    ''' <remarks></remarks>
    Public Function returntofeetindex(ByVal val As Double, ByVal id As Integer) As Double
        Dim temp As Double

        ' An index outside 0–5 leaves temp at 0, so 0 is returned.
        Select Case id
            Case 0 'feet
                temp = val
            Case 1 'inch
                temp = val / 12
            Case 2 'meter
                temp = val / 0.3048
            Case 3  'cm
                temp = val / 30.48
            Case 4  'mm
                temp = val / 304.8
            Case 5  'Uheight
                ' The rack-unit case converts val·Usize inches to millimetres and adds 150. It
                ' rounds that to a whole number with Math.Round, then divides by 304.8 mm per
                ' foot; for val·Usize = 42 this gives 1217 / 304.8 ≈ 3.993 ft.
                temp = Math.Round((val * Usize * 25.4) + 150) / 304.8

        End Select
        Return temp
    End Function
    ''' <summary>
    ''' Calculate remaining space in the rack
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub CalRemaningRackSpace()
        ' For each rack whose last record is not yet a filler block, adds up the record sizes and
        ' either appends a filler from the used height to the rack top or stretches the last
        ' record to the top.
        Dim i As Integer
        Dim arr As New ArrayList
        Dim vo As New RackBuilderVO

        For i = 0 To ArrRackInfo.Count - 1
            If ArrRackInfo(i) IsNot Nothing Then
                vo = CType(ArrRackInfo(i), RackBuilderVO)
                arr = vo.ArrServerInfo
                If arr IsNot Nothing Then
                    ' Empty or missing lists are skipped, so a rack with no records never gets a
                    ' filler.
                    If arr.Count > 0 Then
                        Dim server As New ServerVO
                        Dim usedSpace As Integer = 0
                        Dim remaningSpace As Integer = 0
                        server = CType(arr(arr.Count - 1), ServerVO)
                        ' If the last record already has LastBlockFlag 1, nothing is added, so
                        ' repeated calls do not stack further fillers.
                        If server.LastBlockFlag = 0 Then
                            Dim eachServer As New ServerVO
                            Dim blockServerVO As New ServerVO
                            Dim j As Integer = 0
                            Dim usedYLoc As Double = 0
                            Dim yLoc As Double = 0
                            For j = 0 To arr.Count - 1
                                eachServer = CType(arr(j), ServerVO)
                                Dim ssize As Integer = eachServer.Size
                                usedSpace = usedSpace + ssize
                                ' usedYLoc is the stacked drawing height, which is the sum of each
                                ' size times Usize.
                                usedYLoc = usedYLoc + ssize * Usize
                            Next
                            remaningSpace = usedSpace
                            ' When the used units differ from MaxRackSize, a Blank filler marked
                            ' LastBlockFlag 1 covers the rest of the rack height.
                            If remaningSpace <> MaxRackSize Then
                                yLoc = ObjRackBuilder.RackHeight * 6.857 * Usize
                                blockServerVO.y1 = usedYLoc
                                blockServerVO.y2 = yLoc
                                blockServerVO.LastBlockFlag = 1
                                ' Size is an Integer, so the difference is rounded. For example,
                                ' RackHeight 7 gives 47.999, and with 40 units used the filler
                                ' becomes 8.
                                usedSpace = (ObjRackBuilder.RackHeight * 6.857) - usedSpace
                                blockServerVO.Size = usedSpace
                                blockServerVO.Type = "Blank"
                                arr.Add(blockServerVO)

                            Else
                                ' A full rack gets no filler; instead its last record's y2 is
                                ' moved to the rack top.
                                blockServerVO = New ServerVO
                                blockServerVO = CType(arr(arr.Count - 1), ServerVO)
                                blockServerVO.y2 = ObjRackBuilder.RackHeight * 6.857 * Usize
                            End If
                        End If
                        vo.ArrServerInfo = arr
                        ArrRackInfo(i) = vo
                    End If
                End If
            End If

        Next
    End Sub
    ''' <summary>
    ''' Close the form with out storing data
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancelAll.Click
        Try
            ' Closes without calling StoreRackServerInfo, so edits are not stored by this path.
            Me.Close()
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try


    End Sub
    ''' <summary>
    ''' Delete the selected user defined server from the library
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnDelFromLib_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDelFromLib.Click
        Try
            ' Works only for a selected entry whose Make is "User Defined"; a missing library
            ' folder ends the method without a message.
            If Selected = 1 Then
                Dim DelFromDatabaseFrm As New DelFromDatabaseForm
                Dim ServerDir As String
                Dim libStatus As Integer = 0
                path_lib = findDir()
                ' User library servers are stored as <name>.def files in this folder under the
                ' working directory.
                ServerDir = getUserWorkingDir() & "\CoolSim_Files\User_Lib\Server_Lib\"
                If Directory.Exists(ServerDir) Then
                    If cmbMake.SelectedItem = "User Defined" Then
                        Dim servername As String
                        servername = txtServerName.Text
                        ' Deletion is refused while any rack, whether in this dialog or in
                        ' ArrAllRackInfo, still uses a server with this model name.
                        libStatus = CheckForLibInUse(txtServerName.Text)
                        If libStatus = 0 Then
                            Dim flg As Integer
                            flg = MsgBox("Are you sure you want to delete the server from the library?", MsgBoxStyle.YesNo, "CoolSim")

                            If flg = MsgBoxResult.Yes Then
                                File.Delete(ServerDir & servername & ".def")
                                cmbMake.SelectedIndex = -1
                                ' Setting the index to -1 before refilling and then to 0 makes the
                                ' make selection change again, so the list shows the refreshed
                                ' library.
                                FillServerList(ServerDir)
                                cmbMake.SelectedIndex = 0
                                MsgBox("Server " & Chr(34) & servername & Chr(34) & " has been deleted from the library.", MsgBoxStyle.Information, "CoolSim")
                                btnDelFromLib.Enabled = False
                                Selected = 0
                            End If
                        Else
                            MsgBox("Cannot delete server because it is present in one or more racks.", MsgBoxStyle.Critical, "CooSim")
                        End If
                    Else
                        MsgBox("Cannot delete Standard " & Chr(34) & cmbMake.SelectedItem.ToString & Chr(34) & " server .", MsgBoxStyle.Critical, "CooSim")
                    End If
                End If
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try


    End Sub

    ''' <summary>
    ''' Check whether server is in use in any rack
    ''' </summary>
    ''' <param name="LibName">Server name</param>
    ''' <returns>0-Available 1-not available</returns>
    ''' <remarks></remarks>
    Function CheckForLibInUse(ByVal LibName As String) As Integer
        Dim i As Integer
        Dim j As Integer
        Dim k As Integer
        Dim Flg As Integer = 0
        ' First searches the racks being edited, then every stored rack set. It compares each
        ' record's Model with txtServerName.Text and returns 1 on the first match.
        For i = 0 To ArrRackInfo.Count - 1

            Dim rackVO1 As New RackBuilderVO
            Dim serverVO1 As New ServerVO

            rackVO1 = CType(ArrRackInfo(i), RackBuilderVO)
            If Not rackVO1 Is Nothing Then
                For j = 0 To rackVO1.ArrServerInfo.Count - 1
                    serverVO1 = CType(rackVO1.ArrServerInfo.Item(j), ServerVO)
                    If serverVO1.Model = txtServerName.Text Then
                        Flg = 1
                        Return Flg
                    End If
                Next
            End If

        Next
        ' Each ArrAllRackInfo entry is an array of racks, and Nothing slots in it are skipped.
        For i = 0 To ArrAllRackInfo.Count - 1
            Dim allRacksArr() As Object
            Dim rackVO As New RackBuilderVO
            Dim rackServer As New ServerVO
            allRacksArr = ArrAllRackInfo.Item(i)
            For j = 0 To allRacksArr.Count - 1
                rackVO = CType(allRacksArr(j), RackBuilderVO)
                If Not rackVO Is Nothing Then
                    For k = 0 To rackVO.ArrServerInfo.Count - 1
                        rackServer = CType(rackVO.ArrServerInfo.Item(k), ServerVO)
                        If rackServer.Model = txtServerName.Text Then
                            Flg = 1
                            Return Flg
                        End If
                    Next
                End If
            Next
        Next
        ' 0 is returned when no rack holds a matching model, including when there are no racks at
        ' all.
        Return Flg
    End Function
    ''' <summary>
    ''' Convert temperature to kelvin
    ''' </summary>
    ''' <param name="temp">Temperature value</param>
    ''' <param name="tu">Temperature unit</param>
    ''' <returns>Temparature in kelvin</returns>
    ''' <remarks></remarks>
    Function returntoKelvin(ByVal temp As Double, ByVal tu As Integer) As Double

        ' Indexes 0 and 3 are multiplied by 5/9 with no offset, so 36 becomes 20; indexes 1, 2 and
        ' any other value are returned unchanged.
        Select Case tu
            Case 0
                temp = (5 / 9) * temp
            Case 1
                temp = temp
            Case 2
                temp = temp
            Case 3
                temp = (5 / 9) * temp
        End Select
        Return temp

    End Function
#End Region
End Class
