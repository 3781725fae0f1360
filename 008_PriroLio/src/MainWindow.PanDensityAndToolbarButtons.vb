' Handles toolbar and menu actions of the main window. These cover copying a rack's cable data to
' and from RackModule for editing, switching the design surfaces into and out of pan mode, editing
' density and the model description in modal dialogs, converting rack values when a unit changes,
' mouse-wheel zoom, and opening the simulation status viewer. The dialogs are not given data
' directly: each handler copies values into a module (RackModule, DensityModule,
' DescriptionModule, SimUserModule), shows the form, and copies the results back only when they
' are accepted. Every rack edit addresses rackObject(Rack_id), so Rack_id is expected to match the
' object selected on DesignSurface1.
Imports System.Windows.Forms
Imports System.ComponentModel
Imports PriroLio.GraphicObjects
Imports System.Math
Imports Welvoro.OPM
Imports System.IO
Imports System.Drawing.Text

Partial Public Class MainWindow
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' True while window zoom is active; entering and leaving pan mode both clear it.
    ''' </summary>
    Private windowZoom As Boolean
    ''' <summary>
    ''' Cleared together with hiding LegendPlot when leaving pan mode.
    ''' </summary>
    Private plot_mode As Boolean
    ''' <summary>
    ''' Cable editor form; its myKeyhaspressed event drives the write-back of edited cable data into
    ''' the selected rack.
    ''' </summary>
    Private WithEvents rfrs As CableCutoutSpeciForm
    ''' <summary>
    ''' Model description held by the window; ModelDescript_Click passes it to the dialog through
    ''' DescriptionModule.Description and takes it back only on OK.
    ''' </summary>
    Private description As String

    ''' <summary>
    ''' Cleared on entering and on leaving pan mode.
    ''' </summary>
    Private dummytile1 As GraphicObject
    ''' <summary>
    ''' Density settings edited by densityMenu_Click; its five fields mirror the fields of the same
    ''' names in DensityModule.
    ''' </summary>
    Dim density As DensityVO

    Friend WithEvents LegendPlot As System.Windows.Forms.GroupBox
    Friend WithEvents Panel2 As System.Windows.Forms.Panel


    ''' <summary>
    ''' Counterpart of cableUnderRack_Click: copies the edited cable layout from RackModule back
    ''' into the selected rack and then applies it. When no object is selected, nothing is written.
    ''' </summary>
    Private Sub rfrs_myKeyhaspressed() Handles rfrs.myKeyhaspressed


        Dim i As Integer
        ' updateBttn_Click only works when "edit crack"is on and the room is selected.
        If Not DesignSurface1.SelectedObject Is Nothing Then

            rackObject(Rack_id).cable.num = RackModule.num
            rackObject(Rack_id).cable.lcu = RackModule.lcu
            rackObject(Rack_id).cable.wcu = RackModule.wcu
            rackObject(Rack_id).cable.indCable = RackModule.indCable


            ' ReDim with num gives num+1 slots (indices 0..num), and the loop fills 0..num-1, so
            ' with num = 0 each array holds one default element. ReDim without Preserve discards
            ' the rack's previous entries, which is why all four arrays are refilled from
            ' RackModule.
            ReDim rackObject(Rack_id).cable.cable(RackModule.num)
            ReDim rackObject(Rack_id).cable.perflow(RackModule.num)
            ReDim rackObject(Rack_id).cable.lofcab(RackModule.num)
            ReDim rackObject(Rack_id).cable.wofcab(RackModule.num)

            For i = 0 To RackModule.num - 1
                rackObject(Rack_id).cable.cable(i) = RackModule.cable(i)
                rackObject(Rack_id).cable.perflow(i) = RackModule.perflow(i)
                rackObject(Rack_id).cable.lofcab(i) = RackModule.lofcab(i)
                rackObject(Rack_id).cable.wofcab(i) = RackModule.wofcab(i)
            Next i


            ' Applies the copied data through the same handler as the update button, passing no
            ' sender or event data.
            updateBttn_Click(Nothing, Nothing)
        End If


    End Sub

    ''' <summary>
    ''' Loads the selected rack's cable data into RackModule and opens the cable editor on it; edits
    ''' return through rfrs_myKeyhaspressed.
    ''' </summary>
    Private Sub cableUnderRack_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cableUnderRack.Click
        Dim i As Integer

        If Not DesignSurface1.SelectedObject Is Nothing Then

            'Add received Temperature & flow rate input into the scratchpad

            SaveTheScratch()
            ' The count is read from cable.num, the same field the write-back stores it in.
            RackModule.num = rackObject(Rack_id).cable.num
            RackModule.lcu = rackObject(Rack_id).cable.lcu
            RackModule.wcu = rackObject(Rack_id).cable.wcu
            RackModule.indCable = rackObject(Rack_id).cable.indCable


            ' The arrays are sized num+1 just as in the write-back, so both directions copy the
            ' same index range 0..num-1.
            ReDim RackModule.cable(RackModule.num)
            ReDim RackModule.perflow(RackModule.num)
            ReDim RackModule.lofcab(RackModule.num)
            ReDim RackModule.wofcab(RackModule.num)

            For i = 0 To RackModule.num - 1
                RackModule.cable(i) = rackObject(Rack_id).cable.cable(i)
                RackModule.perflow(i) = rackObject(Rack_id).cable.perflow(i)
                RackModule.lofcab(i) = rackObject(Rack_id).cable.lofcab(i)
                RackModule.wofcab(i) = rackObject(Rack_id).cable.wofcab(i)
            Next

            ' Rack length and width are handed to the editor after conversion by
            ' returntofeetindex, each using the rack's own unit index.
            RackModule.l_rack = returntofeetindex(rackObject(Rack_id).length, rackObject(Rack_id).lunit)
            RackModule.w_rack = returntofeetindex(rackObject(Rack_id).width, rackObject(Rack_id).wunit)

            ' Any open editor is closed and replaced with a new instance created after RackModule
            ' was filled; exceptions raised in this step are discarded.
            Try
                rfrs.Close()
                rfrs = New CableCutoutSpeciForm()
            Catch ex As Exception
            End Try

            rfrs.Show()

        End If

    End Sub


    Private Sub copyBttn_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles copyBttn.Click
        If Not Me.DesignSurface1.SelectedObject Is Nothing Then

            ' An object must be selected to copy it.
            Me.editCopy_Click(sender, e)
        End If
    End Sub


    ''' <summary>
    ''' Enters pan mode: both surfaces pan with a hand cursor, object creation is disabled, the edit
    ''' panel is hidden, and the selection and the dummy tile and rack placeholders are cleared.
    ''' </summary>
    Private Sub panButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles panButton.Click
        ' set flags
        windowZoom = False
        pan = True

        ' setup UI
        Me.creategroupBox.Enabled = False

        ' enable panning mode
        DesignSurface1.Pan = True
        DesignSurface2.Pan = True

        ' hide edit panel
        editPanel.Visible = False

        ' de-select any selected objects
        DesignSurface1.SelectedObject = Nothing

        ' change cursors to show panning possibility.
        DesignSurface1.Cursor = Cursors.Hand
        DesignSurface2.Cursor = Cursors.Hand

        dummytile1 = Nothing
        dummyrack1 = Nothing


    End Sub

    ''' <summary>
    ''' Leaves pan and plot mode and restores the editing view. Only DesignSurface1 is shown,
    ''' creation and the duct button are enabled again, delRec() runs, and each show/hide pair is
    ''' reset to its show option.
    ''' </summary>
    Private Sub returnPanBttn_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles returnPanBttn.Click
        ' set flags
        pan = False
        Me.creategroupBox.Enabled = True
        postPanel.Visible = False
        LegendPlot.Visible = False
        plot_mode = False
        windowZoom = False
        delRec()

        btnDuct.Enabled = True
        DesignSurface1.Visible = True
        DesignSurface2.Visible = False

        ' disable panning mode
        DesignSurface1.Pan = False

        ' change cursors to show panning possibility.
        DesignSurface1.Cursor = Cursors.Cross
        DesignSurface2.Cursor = Cursors.Cross

        dummytile1 = Nothing

        dummyrack1 = Nothing

        Panel2.Visible = True
        ' Each show option is checked and its hide partner unchecked explicitly, leaving every
        ' object category visible.
        onCRAC.Checked = True

        offCRAC.Checked = False

        showRack.Checked = True

        hideRack.Checked = False

        showTile.Checked = True

        hideTile.Checked = False

        showBlock.Checked = True

        hideBlock.Checked = False

        showCable.Checked = True

        hideCable.Checked = False
        showBaffle.Checked = True

        hideBaffle.Checked = False
        showGrill.Checked = True

        hideGrill.Checked = False
        showRoom.Checked = True

        hideRoom.Checked = False
        showPlenum.Checked = True

        hidePlenum.Checked = False
        showColumn1.Checked = True

        hideColumn1.Checked = False
        showRow1.Checked = True

        hideRow1.Checked = False
    End Sub


    ''' <summary>
    ''' Edits density through DensitySpeciForm using DensityModule. Current values are copied out
    ''' before the dialog and copied back only on OK, so Cancel leaves density unchanged even if the
    ''' dialog altered DensityModule.
    ''' </summary>
    Private Sub densityMenu_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles densityMenu.Click

        DensityModule.method = density.method
        DensityModule.density = density.density
        DensityModule.denunit = density.denunit
        DensityModule.height = density.height
        DensityModule.hghunit = density.hghunit

        Dim DenForm As DensitySpeciForm = New DensitySpeciForm

        Dim r As DialogResult

        r = DenForm.ShowDialog()


        If r = DialogResult.OK Then

            density.method = DensityModule.method
            density.density = DensityModule.density
            density.denunit = DensityModule.denunit
            density.height = DensityModule.height
            density.hghunit = DensityModule.hghunit


        Else
            Return
        End If

    End Sub

    ''' <summary>
    ''' Forwards to the baffle handler of the same name without the _1 suffix.
    ''' </summary>
    Private Sub editbaffleAllowFlowInput_CheckedChanged_1(ByVal sender As Object, ByVal e As System.EventArgs) Handles editbaffleAllowFlowInput.CheckedChanged
        editbaffleAllowFlowInput_CheckedChanged(sender, e)
    End Sub

    Private Sub editBafflePerOpenAreaInput_KeyDown1(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles editBafflePerOpenAreaInput.KeyDown
        editbaffleperopenareainput_Keydown(sender, e)
    End Sub

    Private Sub editBafflePerOpenAreaUnit_SelectedIndexChanged_1(ByVal sender As Object, ByVal e As System.EventArgs) Handles editBafflePerOpenAreaUnit.SelectedIndexChanged
        ' open area unit input?!?  Ignore.
    End Sub

    Private Sub editRackAirFlowInput_KeyDown1(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        editrackairflowinput_Keydown(sender, e)
    End Sub

    ''' <summary>
    ''' Re-expresses the stored airflow in the newly chosen unit. The value is converted to SI with
    ''' its old unit index and then into the new index, and only after that is the unit index
    ''' overwritten, so the physical flow stays the same. Overwriting the index first would make the
    ''' SI conversion read the new unit.
    ''' </summary>
    Private Sub editRackAirFlowUnit_SelectedIndexChanged_1(ByVal sender As Object, ByVal e As System.EventArgs)
        ' fix case where an airflow flowrate unit is changed during the middle of a simulation run.

        Dim u As Integer
        If Not DesignSurface1.SelectedObject Is Nothing Then
            If DesignSurface1.SelectedObject.Type = "RACK" Then

                ' When inds is set, each rack entry has its own flow and unit, chosen by
                ' editRackNumber; otherwise entry 0 holds the single value. Only the displayed
                ' text is rounded to 3 decimals; the stored value is not rounded.
                If rackObject(Rack_id).inds Then
                    u = editRackNumber.SelectedIndex
                    rackObject(Rack_id).flowRate(u) = returnFlowUsingUnit(returnFlowtoSi(rackObject(Rack_id).flowRate(u), rackObject(Rack_id).flowRateUnit(u)), editRackAirFlowUnit.SelectedIndex)
                    rackObject(Rack_id).flowRateUnit(u) = editRackAirFlowUnit.SelectedIndex
                    editRackAirFlowInput.Text = Round(rackObject(Rack_id).flowRate(u), 3)

                Else
                    u = 0
                    rackObject(Rack_id).flowRate(u) = returnFlowUsingUnit(returnFlowtoSi(rackObject(Rack_id).flowRate(u), rackObject(Rack_id).flowRateUnit(u)), editRackAirFlowUnit.SelectedIndex)
                    rackObject(Rack_id).flowRateUnit(u) = editRackAirFlowUnit.SelectedIndex
                    editRackAirFlowInput.Text = Round(rackObject(Rack_id).flowRate(u), 3)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same scheme as the airflow unit handler, through Kelvin: tempRise is converted using its old
    ''' unit index and expressed in the new one before tempRiseunit is updated.
    ''' </summary>
    Private Sub editRackTempRiseUnit_SelectedIndexChanged_1(ByVal sender As Object, ByVal e As System.EventArgs) Handles editRackTempRiseUnit.SelectedIndexChanged
        ' fix case where a temp unit is changed during the middle of a simulation run.
        Dim u As Integer

        If Not DesignSurface1.SelectedObject Is Nothing Then
            If DesignSurface1.SelectedObject.Type = "RACK" Then
                If rackObject(Rack_id).inds Then
                    u = editRackNumber.SelectedIndex
                    rackObject(Rack_id).tempRise(u) = returntempusingUnit(returntoKelvin(rackObject(Rack_id).tempRise(u), rackObject(Rack_id).tempRiseunit(u)), editRackTempRiseUnit.SelectedIndex)
                    rackObject(Rack_id).tempRiseunit(u) = editRackTempRiseUnit.SelectedIndex
                    editRackTempRiseInput.Text = Round(rackObject(Rack_id).tempRise(u), 3)
                Else
                    u = 0
                    rackObject(Rack_id).tempRise(u) = returntempusingUnit(returntoKelvin(rackObject(Rack_id).tempRise(u), rackObject(Rack_id).tempRiseunit(u)), editRackTempRiseUnit.SelectedIndex)
                    rackObject(Rack_id).tempRiseunit(u) = editRackTempRiseUnit.SelectedIndex
                    editRackTempRiseInput.Text = Round(rackObject(Rack_id).tempRise(u), 3)
                End If
            End If
        End If
    End Sub

    Private Sub editRackHeatLoadInput_KeyDown1(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        editrackheatloadinput_Keydown(sender, e)

    End Sub

    ''' <summary>
    ''' Opens the description dialog after checking the modification state held in ModeModule.
    ''' </summary>
    Private Sub ModelDescript_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ModelDescript.Click
        ' This routine replaces the hidden box
        ' Seems to me that all we need to do here is change the Description global variable and
        ' save it here, then save it again in Savethescratch.
        Dim modeldescform As ModelDescripForm
        Dim r As DialogResult
        Dim result As Integer
        ' You always want to be able to modify the description

        ' Enter the "modified" mode, but not original
        If ModeModule.dis_mode1 = 0 Then
            ' Reached only when dis_mode1 is 0; the save prompt then appears only for a nonzero
            ' dis_mode2.
            If ModeModule.dis_mode2 <> 0 Then
                result = MsgBox("The model will be modified, do you want to save it as a new model?", MsgBoxStyle.OkCancel, "CoolSim")
                ' On OK the modes become 2 and 1 and the model goes through save-as; comparing
                ' fname before and after shows whether it was saved under a new name. If the name
                ' is unchanged, the modes stay 2 and 1 and the description dialog still opens.
                If result = MsgBoxResult.Ok Then
                    ModeModule.dis_mode2 = 2
                    ModeModule.dis_mode1 = 1
                    Dim tempName As String
                    Dim tempName1 As String
                    tempName = fname
                    DesignSurface1.SelectedObject = Nothing
                    SimUserModule.SimName = ""
                    SimUserModule.SimLoc = ""
                    ' use "save as option"
                    Me.saveAsMenu_Click(sender, e)
                    tempName1 = fname
                    If tempName <> tempName1 Then
                        ' saved under a new name: the new model starts unmodified
                        ModeModule.dis_mode2 = 0
                        ModeModule.dis_mode1 = 0
                        SimUserModule.SimName = ""
                        SimUserModule.SimLoc = ""
                    End If
                Else
                    ' Abort the description change
                    DesignSurface1.SelectedObject = roomGraphicobject
                    editCrackTabControl.Visible = False
                    editblockTabControl.Visible = False
                    editbaffleTabControl.Visible = False
                    editTileTabControl.Visible = False
                    editRackTabControl.Visible = False
                    editCableTabcontrol.Visible = False
                    editRoomTabControl.Visible = True
                    editroomupdate()
                    ModeModule.dis_mode2 = 1
                    If Not dummyblock Is Nothing Then
                        DesignSurface1.DeleteObject(dummyblock)
                        dummyblock = Nothing
                    End If

                    Return
                End If
            End If
        End If
        ' The dialog works on DescriptionModule.Description; the window's own copy is replaced
        ' only on OK.
        DescriptionModule.Description = description
        modeldescform = New ModelDescripForm()
        r = modeldescform.ShowDialog()

        If r = DialogResult.OK Then

            description = DescriptionModule.Description

        End If
    End Sub

    ''' <summary>
    ''' Opens SimulationStatusForm without the credential prompt or the SimName and SimLoc swap that ViewStat_Click
    ''' does.
    ''' </summary>
    Private Sub refreshBttn_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles refreshBttn.Click

        Dim rForm As New SimulationStatusForm
        rForm.ShowDialog()

    End Sub

    ''' <summary>
    ''' A negative Delta (for example -120) halves through HalfX_Click, a positive one doubles
    ''' through DoubleX_Click, and a zero Delta does nothing.
    ''' </summary>
    Private Sub DesignSurface1_MouseWheel(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles DesignSurface1.MouseWheel
        If e.Delta <> 0 Then
            Dim Decrease As Boolean = (e.Delta < 0)

            If Decrease Then

                HalfX_Click(sender, e)
            Else
                DoubleX_Click(sender, e)

            End If
        End If
    End Sub

    Private Sub viewStatBttn_Click(ByVal sender As Object, ByVal e As System.EventArgs)
    End Sub

    Private Sub runSim_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles runSim.Click
        Me.runModel_Click(sender, e)
    End Sub

    Private Sub ViewStat_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ViewStat.Click

        ' The prompt appears only when both name and password are empty. If either is set, SimulationStatusForm
        ' opens directly.
        If SimUserModule.userName = "" And SimUserModule.userPasswd = "" Then
            Dim userinfoform As RSFUserInfoForm
            Dim r As DialogResult
            userinfoform = New RSFUserInfoForm()
            r = userinfoform.ShowDialog()
            If r = DialogResult.OK Then
                Dim tempSimName As String
                Dim tempSimLoc As String
                SimUserModule.userName = userinfoform.userName.Text
                SimUserModule.userPasswd = userinfoform.userPasswd.Text
                ' SimName and SimLoc are replaced for the duration of the SimulationStatusForm dialog and
                ' restored afterwards, so the model's own name and location survive the viewer.
                tempSimName = SimUserModule.SimName
                tempSimLoc = SimUserModule.SimLoc
                SimUserModule.SimName = ""
                ' While the viewer is open, the name is empty and the location is the process's
                ' current working directory.
                SimUserModule.SimLoc = Directory.GetCurrentDirectory()
                Me.Refresh()
                ' Minimize and maximize are disabled and a wait cursor is shown while the modal
                ' viewer is open, and all three are restored once it closes.
                Me.Cursor = Cursors.WaitCursor
                Me.MinimizeBox = False
                Me.MaximizeBox = False
                Dim rForm As New SimulationStatusForm
                rForm.ShowDialog()
                rForm.Refresh()
                Me.Cursor = Cursors.Default
                Me.MinimizeBox = True
                Me.MaximizeBox = True
                SimUserModule.SimLoc = tempSimLoc
                SimUserModule.SimName = tempSimName
            Else
                Return
            End If
        Else
            ' With stored credentials the viewer opens directly, and SimName and SimLoc keep their
            ' current values.
            Me.Cursor = Cursors.WaitCursor
            Me.MinimizeBox = False
            Me.MaximizeBox = False
            Dim rForm As New SimulationStatusForm
            rForm.ShowDialog()
            rForm.Refresh()
            Me.MinimizeBox = True
            Me.MaximizeBox = True
            Me.Cursor = Cursors.Default
        End If

    End Sub

    Private Sub exitBttn_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles exitBttn.Click
        ' call general processing
        exitMenu_Click(sender, e)

    End Sub

    ''' <summary>
    ''' Toolbar entry point that goes through the same credential check as ViewStat_Click.
    ''' </summary>
    Private Sub viewStatBttn_Click_1(ByVal sender As Object, ByVal e As System.EventArgs) Handles viewStatBttn.Click
        ViewStat_Click(sender, e)
    End Sub

End Class
