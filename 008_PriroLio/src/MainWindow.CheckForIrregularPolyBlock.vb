' Validates the vertical placement of an irregular polygon block being edited, according to the
' location chosen in editBlockLocation. The Y and height text boxes are converted with their
' selected unit indexes and compared with room dimensions taken from objRoom. On the first failed
' check a message is shown and the offending text boxes and unit selectors are reset from the
' stored blockObject(Block_id).poly.irreg values. False is then returned so the caller can reject
' the edit.
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports System.Drawing.Drawing2D
Imports GraphicObjects
Imports System
Imports Welvoro.CoolSim


Partial Public Class MainWindow
    Inherits System.Windows.Forms.Form

   
    Function checkforIrRegPolyBlock() As Boolean

        'for block lies inside  CalType (0=Room,1=Plenum ,2=Return Plenum)

        'Ir INDEX consists of 'VERT' index & Height Indx

        If editBlockLocation.SelectedIndex = 0 Then ' Inside Room
            Dim vert_y As Double
            Dim vert_ht As Double
            Dim vert_ht_indx As Double

            vert_y = returntofeetindex(editBlockIrregY.Text, editBlockIrregYUnit.SelectedIndex)
            vert_ht = returntofeetindex(editBlockIrregHgh.Text, editBlockIrregHghUnit.SelectedIndex)
            ' Values from returntofeetindex and returnToFeet are compared directly below, so both
            ' must yield the same unit.
            vert_ht_indx = returnToFeet(objRoom.RoomHeight, objRoom.RoomHUnit)

            Dim plenumht = returnToFeet(objRoom.PlenumHeight, objRoom.RoomPUnit)
            Dim retplenumht = returntofeetindex(objRoom.RetPlenumhtinput, objRoom.RetPlenumhtunit)


            ' Height is checked before position, so a block with zero height and a negative Y
            ' reports only the height error.
            If vert_ht <= 0 Then
                MsgBox("Height of a Block can not be less than or equal to 0", MsgBoxStyle.Information, "CoolSim")
                Me.editBlockIrregHghUnit.SelectedIndex = blockObject(Block_id).poly.irreg.hunit
                Me.editBlockIrregHgh.Text = blockObject(Block_id).poly.irreg.height
                Return False

            ElseIf vert_y < 0 Then 'means verterx outside Room
                MsgBox("Block can not be placed out of the Room", MsgBoxStyle.Information, "CoolSim")
                Me.editBlockIrregYUnit.SelectedIndex = blockObject(Block_id).poly.irreg.vert(0).yunit
                Me.editBlockIrregY.Text = blockObject(Block_id).poly.irreg.vert(0).y
                Return False

            ElseIf vert_y + vert_ht > vert_ht_indx + retplenumht Then 'means height of block more then Room thickness
                ' The top edge may reach into the return plenum: with room height 10 and return
                ' plenum 2, Y 7 plus height 6 gives 13 > 12 and is rejected, while height 5 gives
                ' 12 and passes.
                MsgBox("Block can not be placed out of the Room", MsgBoxStyle.Information, "CoolSim")
                Me.editBlockIrregHghUnit.SelectedIndex = blockObject(Block_id).poly.irreg.hunit
                Me.editBlockIrregHgh.Text = blockObject(Block_id).poly.irreg.height

                ' Both height and Y are restored because either one may have caused the overflow.
                Me.editBlockIrregYUnit.SelectedIndex = blockObject(Block_id).poly.irreg.vert(0).yunit
                Me.editBlockIrregY.Text = blockObject(Block_id).poly.irreg.vert(0).y
                Return False
            End If

        ElseIf editBlockLocation.SelectedIndex = 1 Then 'Inside Plenum
            Dim vert_y As Double
            Dim vert_ht As Double
            Dim vert_ht_indx As Double

            vert_y = returntofeetindex(editBlockIrregY.Text, editBlockIrregYUnit.SelectedIndex)
            vert_ht = returntofeetindex(editBlockIrregHgh.Text, editBlockIrregHghUnit.SelectedIndex)
            vert_ht_indx = returnToFeet(objRoom.RoomHeight, objRoom.RoomHUnit)

            Dim plenumht = returnToFeet(objRoom.PlenumHeight, objRoom.RoomPUnit)

            ' Plenum Y must lie between -plenumht and 0. Y is checked before height here, unlike
            ' the room case.
            If vert_y < -plenumht Then 'means verterx outside Plenum
                MsgBox("Block can not be placed out of the Plenum", MsgBoxStyle.Information, "CoolSim")
                Me.editBlockIrregYUnit.SelectedIndex = blockObject(Block_id).poly.irreg.vert(0).yunit
                Me.editBlockIrregY.Text = blockObject(Block_id).poly.irreg.vert(0).y
                Return False

            ElseIf vert_ht <= 0 Then
                MsgBox("Height of a Block can not be less than or equal to 0", MsgBoxStyle.Information, "CoolSim")
                Me.editBlockIrregHghUnit.SelectedIndex = blockObject(Block_id).poly.irreg.hunit
                Me.editBlockIrregHgh.Text = blockObject(Block_id).poly.irreg.height
                Return False

            ElseIf vert_y + vert_ht > 0 Then   'means height of Plenum block more then Room thickness
                ' With plenum height 3 and Y -2, a height of 1.5 ends at -0.5 and passes, while a
                ' height of 3 ends at 1, above 0, and is rejected.
                MsgBox("Block can not be placed out of the Plenum", MsgBoxStyle.Information, "CoolSim")
                Me.editBlockIrregHghUnit.SelectedIndex = blockObject(Block_id).poly.irreg.hunit
                Me.editBlockIrregHgh.Text = blockObject(Block_id).poly.irreg.height
                Me.editBlockIrregYUnit.SelectedIndex = blockObject(Block_id).poly.irreg.vert(0).yunit
                Me.editBlockIrregY.Text = blockObject(Block_id).poly.irreg.vert(0).y
                Return False
            End If

        ElseIf editBlockLocation.SelectedIndex = 2 Then 'Inside retplenum

        End If
        ' Reached when no check failed, including location index 2, whose branch performs no
        ' checks.
        Return True
    End Function


#Region "Updated Functions"




#End Region


End Class
