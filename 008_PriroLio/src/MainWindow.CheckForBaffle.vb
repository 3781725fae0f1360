' Validates the baffle coordinates typed into the edit fields before they are accepted. It first
' runs the partition check, then checks start/end order on one axis chosen by the baffle's stored
' plane, and finally bounds Start Y against the room and plenum heights. Every failure shows a
' message box, writes the stored values of the baffle at `Baffle_id` in `arlBaffleObject` back
' into the affected fields, and returns False. Values are converted to feet before comparison, so
' the fields may use mixed units.
Imports System
Imports System.Collections
Imports System.Windows.Forms
Imports Microsoft.VisualBasic
Imports Microsoft.Win32
Imports Welvoro.CoolSim
Imports System.Runtime.Serialization.Formatters.Soap

Partial Public Class MainWindow
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns True when the edited baffle passes every check that applies to it. It reads the form
    ''' controls, `objRoom` and `arlBaffleObject(Baffle_id)`, and on failure writes stored values
    ''' back into the form controls.
    ''' </summary>
    Public Function checkforBaffle() As Boolean

        Dim dblEndX As Double
        Dim dblstartX As Double
        Dim dblEndY As Double
        Dim dblstartY As Double
        Dim dblEndZ As Double
        Dim dblstartZ As Double

        Dim dblroomlen As Double = objRoom.RoomLength
        Dim dblroomwd As Double = objRoom.RoomWidth
        Dim dblrmhtinfeet As Double = returnToFeet(objRoom.RoomHeight, objRoom.RoomHUnit)
        Dim dblpluminfeet As Double = returnToFeet(objRoom.PlenumHeight, objRoom.RoomPUnit)
        ' When the baffle's flag is set, the six entered coordinates are converted to feet, and
        ' each extent is taken as end minus start.
        If arlBaffleObject(Baffle_id).flag Then
            dblstartX = returntofeetindex(editbafflestartX.Text, editbafflestartXUnit.SelectedIndex)
            dblstartY = returntofeetindex(editbafflestartY.Text, editbafflestartYUnit.SelectedIndex)
            dblstartZ = returntofeetindex(editbafflestartZ.Text, editbafflestartZUnit.SelectedIndex)
            dblEndX = returntofeetindex(editbaffleEndX.Text, editbaffleEndXUnit.SelectedIndex)
            dblEndY = returntofeetindex(editbaffleEndY.Text, editbaffleEndYUnit.SelectedIndex)
            dblEndZ = returntofeetindex(editbaffleEndZ.Text, editbaffleEndZUnit.SelectedIndex)

            Dim dblbaflen As Double
            Dim dblbafht As Double
            Dim dblbafwd As Double

            dblbaflen = dblEndX - dblstartX
            dblbafht = dblEndZ - dblstartZ
            dblbafwd = dblEndY - dblstartY

        End If
        ' The partition check runs before any coordinate check. If it fails, the baffle is reset
        ' through `resetbaffle` and no coordinate is examined.
        If (checkForPartition() = False) Then
            resetbaffle()
            Return False
        End If

        '======================== Check for the End co-ordinate less than start co-ordinate  ========================
        '================================= For X-Co-ordinate =======================================================
        dblstartX = returntofeetindex(editbafflestartX.Text, editbafflestartXUnit.SelectedIndex)
        dblEndX = returntofeetindex(editbaffleEndX.Text, editbaffleEndXUnit.SelectedIndex)
        ' Plane 0 is read from the stored baffle, not from the plane combo. Equal ends are
        ' rejected as well as reversed ones, so a start of 5 ft with an end of 5 ft fails. On
        ' rollback the unit indices are restored before the text, for the X pair and the Y pair.
        If arlBaffleObject(Baffle_id).plane = 0 Then
            If (dblEndX <= dblstartX) Then
                MsgBox("End X can not be less than Start X")
                editbafflestartXUnit.SelectedIndex = arlBaffleObject(Baffle_id).SxUnit()
                editbaffleEndXUnit.SelectedIndex = arlBaffleObject(Baffle_id).ExUnit()
                editbafflestartX.Text = arlBaffleObject(Baffle_id).Sx()
                editbaffleEndX.Text = arlBaffleObject(Baffle_id).Ex()
                editbafflestartYUnit.SelectedIndex = arlBaffleObject(Baffle_id).SyUnit()
                editbaffleEndYUnit.SelectedIndex = arlBaffleObject(Baffle_id).EyUnit()
                editbafflestartY.Text = arlBaffleObject(Baffle_id).Sy()
                editbaffleEndY.Text = arlBaffleObject(Baffle_id).Ey()
                Return False
            End If
        End If
        '============================== For X-Co-ordinate Ends ===================================================


        '================================= For Z-Co-ordinate =======================================================
        dblstartX = returntofeetindex(editbafflestartZ.Text, editbafflestartZUnit.SelectedIndex)
        dblEndX = returntofeetindex(editbaffleEndZ.Text, editbaffleEndZUnit.SelectedIndex)
        If arlBaffleObject(Baffle_id).plane = 1 Then
            If (dblEndX <= dblstartX) Then
                MsgBox("End Z can not be less than Start Z")
                editbafflestartZUnit.SelectedIndex = arlBaffleObject(Baffle_id).SzUnit()
                editbaffleEndZUnit.SelectedIndex = arlBaffleObject(Baffle_id).EzUnit()
                editbafflestartZ.Text = arlBaffleObject(Baffle_id).Sz()
                editbaffleEndZ.Text = arlBaffleObject(Baffle_id).Ez()
                editbafflestartYUnit.SelectedIndex = arlBaffleObject(Baffle_id).SyUnit()
                editbaffleEndYUnit.SelectedIndex = arlBaffleObject(Baffle_id).EyUnit()
                editbafflestartY.Text = arlBaffleObject(Baffle_id).Sy()
                editbaffleEndY.Text = arlBaffleObject(Baffle_id).Ey()
                Return False
            End If
        End If
        '============================== For Z-Co-ordinate Ends ===================================================

        '================================= For Y-Co-ordinate =======================================================
        dblstartX = returntofeetindex(editbafflestartY.Text, editbafflestartYUnit.SelectedIndex)
        dblEndX = returntofeetindex(editbaffleEndY.Text, editbaffleEndYUnit.SelectedIndex)
        ' This branch reads the plane combo rather than the stored plane. Every path inside it
        ' returns, so the code below runs only when the combo index is 2.
        If editbafflePlane.SelectedIndex <> 2 Then
            ' Equal Y values are accepted at once, so a start and end of 3 ft each return True and
            ' skip the order message.
            If dblstartX = dblEndX Then Return True
            ' A reversed Y pair restores all three axes, units and text, from the stored baffle.
            If (dblEndX <= dblstartX) Then
                MsgBox("End Y can not be less than Start Y")
                editbafflestartXUnit.SelectedIndex = arlBaffleObject(Baffle_id).SxUnit()
                editbaffleEndXUnit.SelectedIndex = arlBaffleObject(Baffle_id).ExUnit()
                editbafflestartX.Text = arlBaffleObject(Baffle_id).Sx()
                editbaffleEndX.Text = arlBaffleObject(Baffle_id).Ex()
                editbafflestartZUnit.SelectedIndex = arlBaffleObject(Baffle_id).SzUnit()
                editbaffleEndZUnit.SelectedIndex = arlBaffleObject(Baffle_id).EzUnit()
                editbafflestartZ.Text = arlBaffleObject(Baffle_id).Sz()
                editbaffleEndZ.Text = arlBaffleObject(Baffle_id).Ez()
                editbafflestartYUnit.SelectedIndex = arlBaffleObject(Baffle_id).SyUnit()
                editbaffleEndYUnit.SelectedIndex = arlBaffleObject(Baffle_id).EyUnit()
                editbafflestartY.Text = arlBaffleObject(Baffle_id).Sy()
                editbaffleEndY.Text = arlBaffleObject(Baffle_id).Ey()
                Return False
            End If
            Return True
        End If
        '============================== For Y-Co-ordinate Ends ===================================================

        '======================== Check for the End co-ordinate less than start co-ordinate Ends ==================

        Dim dblpluminfeetneg As Double

        ' With plane index 2, only Start Y is bounded. For location index 1 it must be at most 0
        ' and at least minus the plenum height. With a 2 ft plenum, -1.5 passes, while -2.5 and
        ' 0.5 both fail.
        If (editbaffleLocation.SelectedIndex = 1 And editbafflePlane.SelectedIndex = 2) Then
            If (dblstartX > 0.0) Then
                MsgBox("In plenum Start Y can not be greater than End Y")
                editbafflestartYUnit.SelectedIndex = arlBaffleObject(Baffle_id).SyUnit()
                editbaffleEndYUnit.SelectedIndex = arlBaffleObject(Baffle_id).EyUnit()
                editbafflestartY.Text = arlBaffleObject(Baffle_id).Sy()
                editbaffleEndY.Text = arlBaffleObject(Baffle_id).Ey()
                Return False
            End If

            ' The plenum height is converted with the room's plenum unit, so the lower bound is in
            ' the same feet as Start Y.
            dblpluminfeetneg = returnToFeet(objRoom.PlenumHeight, objRoom.RoomPUnit)
            If (dblstartX < -dblpluminfeetneg) Then
                MsgBox("Object out of room is not allowed")
                editbafflestartYUnit.SelectedIndex = arlBaffleObject(Baffle_id).SyUnit()
                editbaffleEndYUnit.SelectedIndex = arlBaffleObject(Baffle_id).EyUnit()
                editbafflestartY.Text = arlBaffleObject(Baffle_id).Sy()
                editbaffleEndY.Text = arlBaffleObject(Baffle_id).Ey()
                Return False
            End If
        ElseIf (editbaffleLocation.SelectedIndex = 0 And editbafflePlane.SelectedIndex = 2) Then
            dblpluminfeetneg = returnToFeet(objRoom.PlenumHeight, objRoom.RoomPUnit)
            If dblstartX < -dblpluminfeetneg Then
                MsgBox("Object out of room is not allowed")
                editbafflestartYUnit.SelectedIndex = arlBaffleObject(Baffle_id).SyUnit()
                editbaffleEndYUnit.SelectedIndex = arlBaffleObject(Baffle_id).EyUnit()
                editbafflestartY.Text = arlBaffleObject(Baffle_id).Sy()
                editbaffleEndY.Text = arlBaffleObject(Baffle_id).Ey()
                Return False
            End If

        End If


        ' The upper bound adds the return plenum height to the room height. The return plenum
        ' height is converted from its raw input and unit index through `returntofeetindex`.
        If editbafflePlane.SelectedIndex = 2 Then
            Dim dblpluminfeetneg1 As Double

            dblpluminfeetneg1 = returntofeetindex(objRoom.RetPlenumhtinput, objRoom.RetPlenumhtunit)

            Dim dblrmhtinfeet1 As Double

            dblrmhtinfeet1 = returnToFeet(objRoom.RoomHeight, objRoom.RoomHUnit)
            dblrmhtinfeet1 = dblpluminfeetneg1 + dblrmhtinfeet1
            ' With a 10 ft room and a 2 ft return plenum, a Start Y of 12.5 fails and 12 passes.
            If (dblstartX > dblrmhtinfeet1) Then
                MsgBox("Object out of room is not allowed")
                editbafflestartYUnit.SelectedIndex = arlBaffleObject(Baffle_id).SyUnit()
                editbaffleEndYUnit.SelectedIndex = arlBaffleObject(Baffle_id).EyUnit()
                editbafflestartY.Text = arlBaffleObject(Baffle_id).Sy()
                editbaffleEndY.Text = arlBaffleObject(Baffle_id).Ey()
                Return False
            ElseIf (editbaffleLocation.SelectedIndex = 2 And editbafflePlane.SelectedIndex = 2) Then
                dblpluminfeetneg1 = returnToFeet(objRoom.PlenumHeight, objRoom.RoomPUnit)


                If (dblstartX < -dblpluminfeetneg1) Then
                    MsgBox("Object out of room is not allowed")
                    editbafflestartYUnit.SelectedIndex = arlBaffleObject(Baffle_id).SyUnit()
                    editbaffleEndYUnit.SelectedIndex = arlBaffleObject(Baffle_id).EyUnit()
                    editbafflestartY.Text = arlBaffleObject(Baffle_id).Sy()
                    editbaffleEndY.Text = arlBaffleObject(Baffle_id).Ey()
                    Return False

                End If
            End If


            ' Without a raised floor, any negative Start Y is rejected whatever the location, even
            ' one that passed the plenum bound above.
            If nonRaisedFloor.Checked Then
                If dblstartX < 0.0 And editbafflePlane.SelectedIndex = 2 Then
                    MsgBox("Object out of room is not allowed")
                    editbafflestartYUnit.SelectedIndex = arlBaffleObject(Baffle_id).SyUnit()
                    editbaffleEndYUnit.SelectedIndex = arlBaffleObject(Baffle_id).EyUnit()
                    editbafflestartY.Text = arlBaffleObject(Baffle_id).Sy()
                    editbaffleEndY.Text = arlBaffleObject(Baffle_id).Ey()
                    Return False
                End If

            End If
        End If


        ' Reached only with plane index 2, once every applicable bound has held.
        Return True
    End Function

End Class
