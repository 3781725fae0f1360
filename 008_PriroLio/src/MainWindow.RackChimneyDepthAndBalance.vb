' Rack and block property editors for the main window, tied to the object selected on
' DesignSurface1, plus a button that reports an RSF account balance. Picking a depth unit fills
' editRackChatDepth with the depths for the chosen rack model. Picking a depth then writes the
' matching size into the rack's width or length box, depending on rackObject(Rack_id).rackAlign,
' and calls updateBttn_Click. The depth-change handler does nothing while
' DesignSurface1.SelectedObject is Nothing, so the unit handler clears that selection around its
' own index change. The block flow-unit handler re-expresses the stored flow in the new unit, then
' records that unit.
Imports System.Security.Cryptography
Imports Microsoft.VisualBasic
Imports Microsoft.Win32
Imports PriroLio.GraphicObjects
Imports System
Imports System.ComponentModel
Imports System.Drawing
Imports System.Windows.Forms
Imports GraphicObjects
Imports Welvoro.Comm.Graphics
Imports Welvoro.CoolSim
Imports Welvoro.RSFLib


Partial Public Class MainWindow
    Inherits System.Windows.Forms.Form


#Region " Windows Form Designer generated code "

#End Region

    ''' <summary>
    ''' Runs only when outputIsThere() returns True and an object is selected. For model 0 the
    ''' selected position picks one of six values, which are the same numbers listed for depth unit
    ''' index 4. For model 1 a single fixed size is used, so the position is ignored.
    ''' </summary>
    Private Sub editRackChatDepth_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles editRackChatDepth.SelectedIndexChanged
        If outputIsThere() Then
            If Not DesignSurface1.SelectedObject Is Nothing Then
                If editRackModel.SelectedIndex = 0 Then
                    ' Example: position 2 sends 1222 with unit index 4 through returntofeetindex,
                    ' then through returnUsingUnit with ldUnit. The unit box is set to ldUnit so
                    ' that the text and its unit agree. A position outside 0 to 5, including -1
                    ' after the list is cleared, matches no case and changes no size box.
                    Select Case editRackChatDepth.SelectedIndex
                        Case 0
                            ' A rackAlign of 0 puts the depth on the width box. Any other value
                            ' puts it on the length box.
                            If rackObject(Rack_id).rackAlign = 0 Then
                                editRackWid.Text = returnUsingUnit(returntofeetindex(1171, 4), ldUnit)
                                editRackwunit.SelectedIndex = ldUnit
                            Else
                                editRackLen.Text = returnUsingUnit(returntofeetindex(1171, 4), ldUnit)
                                editRacklunit.SelectedIndex = ldUnit
                            End If
                        Case 1
                            If rackObject(Rack_id).rackAlign = 0 Then
                                editRackWid.Text = returnUsingUnit(returntofeetindex(1196, 4), ldUnit)
                                editRackwunit.SelectedIndex = ldUnit
                            Else
                                editRackLen.Text = returnUsingUnit(returntofeetindex(1196, 4), ldUnit)
                                editRacklunit.SelectedIndex = ldUnit
                            End If
                        Case 2
                            If rackObject(Rack_id).rackAlign = 0 Then
                                editRackWid.Text = returnUsingUnit(returntofeetindex(1222, 4), ldUnit)
                                editRackwunit.SelectedIndex = ldUnit
                            Else
                                editRackLen.Text = returnUsingUnit(returntofeetindex(1222, 4), ldUnit)
                                editRacklunit.SelectedIndex = ldUnit
                            End If
                        Case 3
                            If rackObject(Rack_id).rackAlign = 0 Then
                                editRackWid.Text = returnUsingUnit(returntofeetindex(1247, 4), ldUnit)
                                editRackwunit.SelectedIndex = ldUnit
                            Else
                                editRackLen.Text = returnUsingUnit(returntofeetindex(1247, 4), ldUnit)
                                editRacklunit.SelectedIndex = ldUnit
                            End If

                        Case 4
                            If rackObject(Rack_id).rackAlign = 0 Then
                                editRackWid.Text = returnUsingUnit(returntofeetindex(1273, 4), ldUnit)
                                editRackwunit.SelectedIndex = ldUnit
                            Else
                                editRackLen.Text = returnUsingUnit(returntofeetindex(1273, 4), ldUnit)
                                editRacklunit.SelectedIndex = ldUnit
                            End If

                        Case 5
                            If rackObject(Rack_id).rackAlign = 0 Then
                                editRackWid.Text = returnUsingUnit(returntofeetindex(1295, 4), ldUnit)
                                editRackwunit.SelectedIndex = ldUnit
                            Else
                                editRackLen.Text = returnUsingUnit(returntofeetindex(1295, 4), ldUnit)
                                editRacklunit.SelectedIndex = ldUnit
                            End If
                    End Select

                ElseIf editRackModel.SelectedIndex = 1 Then
                    ' Model 1 has a single depth, and its size comes from the fixed 42 in unit
                    ' index 1, not from the selected entry.
                    If rackObject(Rack_id).rackAlign = 0 Then
                        editRackWid.Text = returnUsingUnit(returntofeetindex(42, 1), ldUnit)
                        editRackwunit.SelectedIndex = ldUnit
                    Else
                        editRackLen.Text = returnUsingUnit(returntofeetindex(42, 1), ldUnit)
                        editRacklunit.SelectedIndex = ldUnit
                    End If
                End If
                ' This runs for either model, even when no case matched, so the edited sizes are
                ' applied to the selected rack straight away.
                updateBttn_Click(sender, e)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds the depth list in the chosen unit while keeping the same position. Position k means
    ''' the same physical depth in every unit, because the lists are kept in parallel. For example,
    ''' position 0 is 1.171 under unit 2, 117.1 under unit 3 and 1171 under unit 4.
    ''' </summary>
    Private Sub editRackChatDepthUnit_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles editRackChatDepthUnit.SelectedIndexChanged
        If Not DesignSurface1.SelectedObject Is Nothing Then
            ' The index is saved before Items.Clear, because clearing the list resets
            ' SelectedIndex to -1.
            Dim savedDepthIndex As Integer = editRackChatDepth.SelectedIndex
            If editRackModel.SelectedIndex = 0 Then
                ' A unit index outside 0 to 4 matches no case, so the old list stays as it was.
                Select Case editRackChatDepthUnit.SelectedIndex
                    Case 0
                        editRackChatDepth.Items.Clear()
                        editRackChatDepth.Items.Add(3.84)
                        editRackChatDepth.Items.Add(3.92)
                        editRackChatDepth.Items.Add(4.0)
                        editRackChatDepth.Items.Add(4.09)
                        editRackChatDepth.Items.Add(4.18)
                        editRackChatDepth.Items.Add(4.25)
                    Case 1
                        editRackChatDepth.Items.Clear()
                        editRackChatDepth.Items.Add(46.1)
                        editRackChatDepth.Items.Add(47.09)
                        editRackChatDepth.Items.Add(48.11)
                        editRackChatDepth.Items.Add(49.09)
                        editRackChatDepth.Items.Add(50.12)
                        editRackChatDepth.Items.Add(50.98)
                    Case 2
                        editRackChatDepth.Items.Clear()
                        editRackChatDepth.Items.Add(1.171) '1.171
                        editRackChatDepth.Items.Add(1.196) '1.196
                        editRackChatDepth.Items.Add(1.222) '1.222
                        editRackChatDepth.Items.Add(1.247) '1.247
                        editRackChatDepth.Items.Add(1.273) '1.273
                        editRackChatDepth.Items.Add(1.295) '1.295
                    Case 3
                        editRackChatDepth.Items.Clear()
                        editRackChatDepth.Items.Add(117.1) '117.1
                        editRackChatDepth.Items.Add(119.6) '119.6
                        editRackChatDepth.Items.Add(122.2) '122.2
                        editRackChatDepth.Items.Add(124.7) '124.7
                        editRackChatDepth.Items.Add(127.3) '127.3
                        editRackChatDepth.Items.Add(129.5) '129.5
                    Case 4
                        editRackChatDepth.Items.Clear()
                        editRackChatDepth.Items.Add(1171) '1171
                        editRackChatDepth.Items.Add(1196) '1196
                        editRackChatDepth.Items.Add(1222) '1222
                        editRackChatDepth.Items.Add(1247) '1247
                        editRackChatDepth.Items.Add(1273) '1273
                        editRackChatDepth.Items.Add(1295) '1295
                End Select
            Else
                ' Every model other than 0 gets a one-entry list, which matches the single fixed
                ' size used for model 1 in the depth handler.
                Select Case editRackChatDepthUnit.SelectedIndex
                    Case 0
                        editRackChatDepth.Items.Clear()
                        editRackChatDepth.Items.Add(3.5) '3.5
                    Case 1
                        editRackChatDepth.Items.Clear()
                        editRackChatDepth.Items.Add(42) '42
                    Case 2
                        editRackChatDepth.Items.Clear()
                        editRackChatDepth.Items.Add(1.067) '1.067
                    Case 3
                        editRackChatDepth.Items.Clear()
                        editRackChatDepth.Items.Add(106.7) '106.7
                    Case 4
                        editRackChatDepth.Items.Clear()
                        editRackChatDepth.Items.Add(1067) '1067
                End Select
            End If
            ' With no object selected, restoring the index fires
            ' editRackChatDepth_SelectedIndexChanged, but that handler returns at once. A change
            ' of unit alone therefore never rewrites the rack's size or calls updateBttn_Click.
            ' The selection is put back afterwards.
            Dim tempGraphicObject As GraphicObjects.GraphicObject = DesignSurface1.SelectedObject
            DesignSurface1.SelectedObject = Nothing
            editRackChatDepth.SelectedIndex = savedDepthIndex
            DesignSurface1.SelectedObject = tempGraphicObject
        End If
    End Sub

    Private Sub getBalance_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles getBalance.Click
        ' The RSFLib_URL environment variable overrides the endpoint. When it is unset or empty, a
        ' fixed default is used.
        Dim rsfUrl As String = Environ("RSFLib_URL")
        If String.IsNullOrEmpty(rsfUrl) Then
            rsfUrl = "https://rsolve.fluent.com/fluent/services/MsgApi"
        End If
        ' These assignments overwrite the class-level userName and userPasswd fields, so anything
        ' else in the class that reads them sees these values afterwards.
        userName = "RSF_USER_PLACEHOLDER"
        userPasswd = "RSF_PASSWORD_PLACEHOLDER"
        Dim rsfInterface As New FluentRsfInterface
        ' Login returns either a session token or a marker string. The text "connectionerror"
        ' means the service could not be reached, and "loginerror" means the credentials were
        ' rejected. Each case gets its own message box.
        Dim rsfSessionToken As String = rsfInterface.Login(userName, userPasswd, rsfUrl)
        If rsfSessionToken = "connectionerror" Then
            MsgBox("Connection to RSF is not established. Please check your Internet connection and try again.", vbOKOnly + MsgBoxStyle.Information, "CoolSim Error")
        Else
            If rsfSessionToken = "loginerror" Then
                MsgBox("Connection to RSF is not established. Please check your RSF username and password and try again.", vbOKOnly + MsgBoxStyle.Information, "CoolSim Error")
            Else
                ' This check comes after the string comparisons. In Visual Basic, comparing
                ' Nothing with a string treats it as empty, so a Nothing token falls through the
                ' first two tests and reaches this one.
                If rsfSessionToken Is Nothing Then
                    MsgBox("Error while connecting to RSF.", vbOKOnly + MsgBoxStyle.Information, "CoolSim Error")
                Else
                    ' A valid token is passed straight to GetAccountBalance, and its result is
                    ' shown as it stands.
                    MsgBox(rsfInterface.GetAccountBalance(rsfSessionToken))
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Mirrors the type choice into editRacktype, but only when make index 0 is selected. Type
    ''' index 0 maps to rack type 0 and type index 1 maps to rack type 2. Other indices leave
    ''' editRacktype unchanged.
    ''' </summary>
    Private Sub editRackTypeChat_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles editRackTypeChat.SelectedIndexChanged
        If Not DesignSurface1.SelectedObject Is Nothing Then
            If editRackMake.SelectedIndex = 0 Then
                Select Case editRackTypeChat.SelectedIndex
                    Case 0
                        editRacktype.SelectedIndex = 0
                    Case 1
                        editRacktype.SelectedIndex = 2
                End Select
            End If
        End If
    End Sub

    ''' <summary>
    ''' Keeps the block's stored flow in whatever unit is selected. The value is first taken to SI
    ''' from the old unit, then converted into the newly chosen unit.
    ''' </summary>
    Private Sub editblockflowRateUnit_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles editblockflowRateUnit.SelectedIndexChanged
        If Not DesignSurface1.SelectedObject Is Nothing Then
            ' The conversion reads blockObject(Block_id).flowUnit as the old unit. That field is
            ' therefore updated only afterwards, because setting it first would treat the stored
            ' number as already being in the new unit.
            blockObject(Block_id).flow = returnFlowUsingUnit(returnFlowtoSi(blockObject(Block_id).flow, blockObject(Block_id).flowUnit), editblockflowRateUnit.SelectedIndex)
            ' The converted number is shown in the flow box, so the displayed text always matches
            ' the newly selected unit.
            editblockflowRate.Text = blockObject(Block_id).flow
            blockObject(Block_id).flowUnit = editblockflowRateUnit.SelectedIndex
        End If
    End Sub

End Class
