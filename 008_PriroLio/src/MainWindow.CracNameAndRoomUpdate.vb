' Handles edits to the name of a CRAC object and of the room, reloads the baffle edit fields, and
' redraws the room. ChangeCRACName checks the typed name before storing it on both the CRAC data
' object and its graphic. The check requires a non-empty name, turns a leading digit into "C",
' keeps at most 11 characters and rejects a name another CRAC already has. changeRoomName trims
' the room name the same way, calls roomUpdate, and then puts underscores in place of spaces in
' objRoom.RoomName. roomUpdate reads the ModeModule.dis_mode1 and dis_mode2 flags to choose
' between redrawing at once and first offering to save the model.
#Region "Imports"

Imports System.Resources

Imports Welvoro.Comm.Graphics.GraphicLayer
Imports Welvoro.CoolSim.VO.Input

Imports PriroLio.DirectoryEx

#End Region 'Imports

#Region "MainWindow"

Partial Public Class MainWindow
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Crac_id picks the CRAC being edited. When a name is rejected, the text box gets back the
    ''' name already stored.
    ''' </summary>
    Public Sub ChangeCRACName(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)

        If editCrackName.Text.Length <> 0 Then

            Dim ipString As String = editCrackName.Text


            If Char.IsDigit(ipString.Chars(0)) = True Then

                ' Only the leading digit is swapped, so "1A1" becomes "CA1".
                ipString = "C" & ipString.Substring(1)
                editCrackName.Text = ipString

            End If

            ' Remove(11, Length - 11) keeps only the first 11 characters, so "CRAC_UNIT_0001"
            ' becomes "CRAC_UNIT_000".
            If ipString.Length > 11 Then
                ipString = ipString.Remove(11, ipString.Length - 11)

                editCrackName.Text = ipString
            End If

            ' The typed text, with its spaces turned into underscores, is compared with every
            ' other CRAC's stored name, so "A B" clashes with an existing "A_B". On a clash the
            ' sub exits before SaveTheScratch and before any change is stored.
            For i As Integer = 0 To (crack_count - 1) Step 1
                If (i = Crac_id) Then
                ElseIf (editCrackName.Text.Replace(" ", "_") = crackObject(i).name) Then
                    MsgBox("This name is already associated with other CRAC object", MsgBoxStyle.Information)
                    editCrackName.Text = crackObject(Crac_id).name
                    Exit Sub

                End If
            Next
            ' SaveTheScratch runs only once the name has passed every check, and before the name
            ' is changed.
            SaveTheScratch()
            crackObject(Crac_id).name = editCrackName.Text
            ' The name with underscores is also written back to the text box, so the box, the data
            ' object and the graphic all hold the same name.
            crackObject(Crac_id).name = crackObject(Crac_id).name.Replace(" ", "_")
            editCrackName.Text = crackObject(Crac_id).name


            crackObject(Crac_id).crackGraphicObject.Name = editCrackName.Text

            editCrackUpdate()
            editsubobjInput.SelectedItem = crackObject(Crac_id).name

        Else
            MsgBox("Name of CRAC can not be empty, hence name is not changed", MsgBoxStyle.Information)
            editCrackName.Text = crackObject(Crac_id).name
        End If

    End Sub
    ''' <summary>
    ''' Copies the stored start and end coordinates and unit indices of baffle Baffle_id back into
    ''' the baffle edit controls, overwriting whatever was typed there.
    ''' </summary>
    Public Sub resetbaffle()

        editbafflestartX.Text = arlBaffleObject(Baffle_id).Sx
        editbafflestartY.Text = arlBaffleObject(Baffle_id).Sy
        editbafflestartZ.Text = arlBaffleObject(Baffle_id).Sz

        editbaffleEndX.Text = arlBaffleObject(Baffle_id).Ex
        editbaffleEndY.Text = arlBaffleObject(Baffle_id).Ey
        editbaffleEndZ.Text = arlBaffleObject(Baffle_id).Ez

        editbafflestartXUnit.SelectedIndex = arlBaffleObject(Baffle_id).SxUnit
        editbafflestartYUnit.SelectedIndex = arlBaffleObject(Baffle_id).SyUnit
        editbafflestartZUnit.SelectedIndex = arlBaffleObject(Baffle_id).SzUnit

        editbaffleEndXUnit.SelectedIndex = arlBaffleObject(Baffle_id).ExUnit
        editbaffleEndYUnit.SelectedIndex = arlBaffleObject(Baffle_id).EyUnit
        editbaffleEndZUnit.SelectedIndex = arlBaffleObject(Baffle_id).EzUnit
    End Sub
    Public Sub changeRoomName()
        ' When DesignSurface1 has no selected object, nothing runs, not even the empty-name
        ' message.
        If (DesignSurface1.SelectedObject IsNot Nothing) Then

            If editroomName.Text.Length <> 0 Then

                Dim ipString As String = editroomName.Text

                If ipString.Length > 11 Then
                    ipString = ipString.Remove(11, ipString.Length - 11)

                    editroomName.Text = ipString
                End If

                roomUpdate()

                ' The sub-object list is rebuilt so that it holds only the room name.
                editsubobjInput.Items.Clear()
                objRoom.RoomName = objRoom.RoomName.Replace(" ", "_")
                editroomName.Text = objRoom.RoomName
                editsubobjInput.Items.Add(objRoom.RoomName)
                editsubobjInput.SelectedItem = objRoom.RoomName

            Else
                MsgBox("Name of Room can not be empty, hence name is not changed", MsgBoxStyle.Information)
                editroomName.Text = objRoom.RoomName
            End If

        End If

    End Sub
#Region "Room Updation"

    Public Sub roomUpdate()

        ' While m_NoUpdates is set, the whole update is skipped.
        If m_NoUpdates Then
            Return
        End If

        If (ModeModule.dis_mode1 = 0) Then

            If (ModeModule.dis_mode2 = 0) Then

                updating_room_graphics()
                editroomupdate()
                ' The room area decides which controls come to the front: 120 × 90 = 10800 brings
                ' DesignSurface1 forward, while 100 × 100 = 10000 brings the panels forward.
                If (objRoom.RoomLength * objRoom.RoomWidth > 10000) Then
                    Me.DesignSurface1.BringToFront()
                    Me.GroupBox24.SendToBack()
                Else

                    Me.Panel14.BringToFront()
                    Me.Label207.BringToFront()
                    Me.Panel2.BringToFront()
                    Me.GroupBox24.BringToFront()

                End If
                Return

            Else

                Dim res As Integer = MsgBox("The model is modified, do you want to save the new model?", MsgBoxStyle.OkCancel, "CoolSim")

                If (res = MsgBoxResult.Ok) Then

                    updating_room_graphics()
                    editroomupdate()
                    If (objRoom.RoomLength * objRoom.RoomWidth > 10000) Then
                        Me.DesignSurface1.BringToFront()
                    Else

                        Me.Panel14.BringToFront()
                        Me.Label207.BringToFront()
                        Me.Panel2.BringToFront()
                    End If



                    ' The flags are set before Save As, and fname is compared before and after it
                    ' to tell whether a save took place. If fname changed, the flags are reset to
                    ' 0, SimName and SimLoc are cleared, and save2file writes the model.
                    ModeModule.dis_mode2 = 2
                    ModeModule.dis_mode1 = 1
                    Dim fnameBefore As String = fname
                    Call saveAsMenu_Click(Nothing, Nothing)
                    Dim fnameAfter As String = fname

                    If fnameBefore <> fnameAfter Then

                        ModeModule.dis_mode2 = 0
                        ModeModule.dis_mode1 = 0
                        SimName = ""
                        SimLoc = ""

                        save2file()

                    End If
                Else

                    ' On Cancel the room graphic is selected again and dis_mode2 becomes 1, so the
                    ' next update asks again.
                    Me.DesignSurface1.SelectedObject = roomGraphicobject
                    editroomupdate()

                    ModeModule.dis_mode2 = 1
                End If
            End If

        End If

        ' This block is also reached after an Ok on the save prompt. If Save As left fname
        ' unchanged, dis_mode1 is still 1, so the room is redrawn a second time.
        If ModeModule.dis_mode1 = 1 Then


            updating_room_graphics()
            editroomupdate()
            If (objRoom.RoomLength * objRoom.RoomWidth > 10000) Then
                Me.DesignSurface1.BringToFront()
            Else

                Me.Panel14.BringToFront()
                Me.Label207.BringToFront()
                Me.Panel2.BringToFront()
            End If

        End If
    End Sub


#End Region 'Room Updation


#Region " Edit Baffle "

#End Region

End Class

#End Region 'MainWindow
