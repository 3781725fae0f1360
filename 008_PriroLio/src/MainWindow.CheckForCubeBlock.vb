' Validates the block editor's position and size entries before they are accepted, and shows a
' message box and returns False at the first rule that fails. Sign checks on the raw text come
' first. Then, depending on the location combo, the Y start and the height are converted to feet
' and compared with the room or plenum heights held by objRoom. When a placement check fails, the
' affected text boxes and unit combos are reset from blockObject(Block_id).cub, so that entry must
' hold the block's last accepted values before this is called.
Option Strict Off
Option Explicit On

Imports Welvoro.RSFLib
Imports VB = Microsoft.VisualBasic
Imports System.Runtime.Serialization.Formatters.Soap
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Runtime.InteropServices
Imports System.Math


Partial Public Class MainWindow
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Returns True when every check for the selected location passes. Location indices other than
    ''' 0, 1 and 3 get only the sign checks. Non-numeric text in any parsed box makes CDbl throw
    ''' instead of returning False.
    ''' </summary>
    Function checkforCubBlock() As Boolean
        Dim bloclength As Double
        Dim blockwidth As Double
        Dim blockheight As Double
        Dim roomLength As Double = objRoom.RoomLength
        Dim roomwidth As Double = objRoom.RoomWidth
        Dim roomheightfeet As Double = returnToFeet(objRoom.RoomHeight, objRoom.RoomHUnit)
        Dim roomplenheightfeet As Double = returnToFeet(objRoom.PlenumHeight, objRoom.RoomPUnit)
        Dim XDist As Double
        Dim ZDist As Double
        Dim YDist As Double
        ' The first five checks read the raw numbers in whatever unit is selected, because a sign
        ' or zero test does not depend on the unit, and they reset no fields. Y is not
        ' sign-checked here because location 1 expects it to be negative.
        If CDbl(editblockXDistInput.Text) < 0 Then
            MsgBox("Start X of a Block can not be negative.", MsgBoxStyle.Information, "CoolSim")
            Return False
        ElseIf CDbl(editblockZDistInput.Text) < 0 Then
            MsgBox("Start Z of a Block can not be negative.", MsgBoxStyle.Information, "CoolSim")
            Return False
        ElseIf CDbl(editblockLenInput.Text) <= 0 Then
            MsgBox("Length of a Block can not be less than or equal to 0.", MsgBoxStyle.Information, "CoolSim")
            Return False
        ElseIf CDbl(editblockWidInput.Text) <= 0 Then
            MsgBox("Width of a Block can not be less than or equal to 0.", MsgBoxStyle.Information, "CoolSim")
            Return False
        ElseIf CDbl(editblockHghInput.Text) <= 0 Then
            MsgBox("Height of a Block can not be less than or equal to 0.", MsgBoxStyle.Information, "CoolSim")
            Return False
        Else
            If blockObject(Block_id).flag = True Then
                bloclength = returntofeetindex((CDbl(editblockLenInput.Text)), editblockLenUnit.SelectedIndex)
                blockwidth = returntofeetindex((CDbl(editblockWidInput.Text)), editblockWidUnit.SelectedIndex)
                blockheight = returntofeetindex((CDbl(editblockHghInput.Text)), editblockHghUnit.SelectedIndex)
                XDist = returntofeetindex((CDbl(editblockXDistInput.Text)), editblockXDistUnit.SelectedIndex)
                YDist = returntofeetindex((CDbl(editBlockYDistInput.Text)), editBlockYDistUnit.SelectedIndex)
                ZDist = returntofeetindex((CDbl(editblockZDistInput.Text)), editblockZDistUnit.SelectedIndex)
            End If
            ' Locations 0 and 3 measure Y upward from the floor, so the block must start at or
            ' above 0. Its top (Y plus height, both in feet) must stay under a ceiling that
            ' depends on the location.
            If editBlockLocation.SelectedIndex = 0 Or editBlockLocation.SelectedIndex = 3 Then
                Dim basebloc As Double = returntofeetindex((CDbl(editBlockYDistInput.Text)), editBlockYDistUnit.SelectedIndex)
                Dim heightbloc As Double = returntofeetindex((CDbl(editblockHghInput.Text)), editblockHghUnit.SelectedIndex)
                Dim base_room As Double = returnToFeet(objRoom.RoomHeight, objRoom.RoomHUnit)
                Dim base_room1 As Double = returnToFeet(objRoom.PlenumHeight, objRoom.RoomPUnit)
                ' The return plenum height is converted by its unit index, while the room and
                ' supply plenum heights go through returnToFeet.
                Dim base_room2 As Double = returntofeetindex(objRoom.RetPlenumhtinput, objRoom.RetPlenumhtunit)
                If heightbloc <= 0 Then
                    MsgBox("Height of a Block can not be less than or equal to 0.", MsgBoxStyle.Information, "CoolSim")
                    ' The stored block's unit and height are written back so the form shows the
                    ' last accepted values after the message.
                    editblockHghUnit.SelectedIndex = blockObject(Block_id).cub.hUnit
                    editblockHghInput.Text = blockObject(Block_id).cub.height
                    Return False
                ElseIf basebloc < 0 Then
                    MsgBox("Block can not be placed out of the Room.", MsgBoxStyle.Information, "CoolSim")
                    editBlockYDistUnit.SelectedIndex = blockObject(Block_id).cub.yunit
                    editBlockYDistInput.Text = blockObject(Block_id).cub.Ydist
                    Return False
                End If
                ' Index 7 in editblocklocnew takes precedence over the location combo and allows
                ' the room height plus the return plenum height. Example: a 10 ft room, a 2 ft
                ' return plenum, Y 9 ft and height 2 ft give a top of 11, which is not above 12,
                ' so it passes.
                If editblocklocnew.SelectedIndex = 7 Then
                    If basebloc + heightbloc > base_room + base_room2 Then
                        MsgBox("Block can not be placed out of the Room.", MsgBoxStyle.Information, "CoolSim")
                        editblockHghUnit.SelectedIndex = blockObject(Block_id).cub.hUnit
                        editblockHghInput.Text = blockObject(Block_id).cub.height
                        editBlockYDistUnit.SelectedIndex = blockObject(Block_id).cub.yunit
                        editBlockYDistInput.Text = blockObject(Block_id).cub.Ydist
                        Return False
                    End If
                Else
                    If editBlockLocation.SelectedIndex = 0 Then
                        If basebloc + heightbloc > base_room + base_room2 Then
                            MsgBox("Block can not be placed out of the Room.", MsgBoxStyle.Information, "CoolSim")
                            editblockHghUnit.SelectedIndex = blockObject(Block_id).cub.hUnit
                            editblockHghInput.Text = blockObject(Block_id).cub.height
                            editBlockYDistUnit.SelectedIndex = blockObject(Block_id).cub.yunit
                            editBlockYDistInput.Text = blockObject(Block_id).cub.Ydist
                            Return False
                        End If
                    ElseIf editBlockLocation.SelectedIndex = 3 Then
                        ' Location 3 allows only the room height. With a 10 ft room, Y 8 ft and
                        ' height 3 ft give a top of 11, which is above 10, so both Y and height
                        ' are reset.
                        If basebloc + heightbloc > base_room Then
                            MsgBox("Block can not be placed out of the Room.", MsgBoxStyle.Information, "CoolSim")
                            editblockHghUnit.SelectedIndex = blockObject(Block_id).cub.hUnit
                            editblockHghInput.Text = blockObject(Block_id).cub.height
                            editBlockYDistUnit.SelectedIndex = blockObject(Block_id).cub.yunit
                            editBlockYDistInput.Text = blockObject(Block_id).cub.Ydist
                            Return False
                        End If
                    End If
                End If

            End If

            ' Location 1 places the block below floor level: its top must not rise above 0 and its
            ' base must not drop below minus the plenum height. Example: with a 2 ft plenum, Y
            ' -1.5 ft and height 1 ft give a top of -0.5 and a base above -2, so it passes; Y -2.5
            ' ft would fail.
            If editBlockLocation.SelectedIndex = 1 Then
                Dim basebloc As Double = returntofeetindex((CDbl(editBlockYDistInput.Text)), editBlockYDistUnit.SelectedIndex)
                Dim heightbloc As Double = returntofeetindex((CDbl(editblockHghInput.Text)), editblockHghUnit.SelectedIndex)
                Dim base_room As Double = returnToFeet(objRoom.RoomHeight, objRoom.RoomHUnit)
                Dim base_room1 As Double = returnToFeet(objRoom.PlenumHeight, objRoom.RoomPUnit)

                If heightbloc <= 0 Then
                    MsgBox("Height of a Block can not be less than or equal to 0", MsgBoxStyle.Information, "CoolSim")
                    editblockHghUnit.SelectedIndex = blockObject(Block_id).cub.hUnit
                    editblockHghInput.Text = blockObject(Block_id).cub.height
                    Return False
                End If

                ' A top exactly at 0 is allowed; anything above it resets both height and Y.
                If basebloc + heightbloc > 0 Then
                    MsgBox("Block can not be placed out of the Plenum.", MsgBoxStyle.Information, "CoolSim")
                    editblockHghUnit.SelectedIndex = blockObject(Block_id).cub.hUnit
                    editblockHghInput.Text = blockObject(Block_id).cub.height
                    editBlockYDistUnit.SelectedIndex = blockObject(Block_id).cub.yunit
                    editBlockYDistInput.Text = blockObject(Block_id).cub.Ydist
                    Return False
                End If
                ' Only Y is reset here, because the height has already passed its checks.
                If basebloc < -base_room1 Then
                    MsgBox("Block can not be placed out of the Plenum.", MsgBoxStyle.Information, "CoolSim")
                    editBlockYDistUnit.SelectedIndex = blockObject(Block_id).cub.yunit
                    editBlockYDistInput.Text = blockObject(Block_id).cub.Ydist
                    Return False
                End If

            End If
            ' Reached when no check for the selected location failed. This function only reads
            ' blockObject and writes nothing back to it.
            Return True
        End If

    End Function


End Class
