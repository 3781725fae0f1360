' Fills the rack dimension drop-downs with fixed choices for the selected rack model and unit, and
' copies the current room object into the room edit controls. setChatRack reads editRackModel and
' the three unit combo boxes and rebuilds the width, depth and height item lists, but it never
' selects an item. editroomupdate reads objRoom, converts and rounds the dimension fields through
' returnUsingUnit, returnToFeet and returntofeetindex, and sets the grid-layout menu check marks.
' While the controls are written it clears DesignSurface1's selection, and at the end it puts the
' same object back.
Option Strict Off
Option Explicit On

Imports System

Imports System.Math
Imports PriroLio.RowGridLib

Imports PriroLio.GraphicObjects


Imports System.Runtime.Serialization.Formatters.Soap
Imports System.Runtime.Serialization.Formatters.Binary

Imports System.Drawing.Image
Imports Microsoft.VisualBasic.Compatibility


Imports System.Resources

Imports System.Globalization.CultureInfo

Partial Public Class MainWindow

    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Model index 0 offers several choices per dimension (two widths, six depths, four heights in
    ''' each unit case), and any other model offers one value per unit. A unit index with no
    ''' matching Case, such as -1 when nothing is selected, leaves that list exactly as it was.
    ''' </summary>
    Public Sub setChatRack()
        If editRackModel.SelectedIndex = 0 Then
            'rack Width is hard code depending to model number
            Select Case editRackChatWidthUnit.SelectedIndex
                ' Each case clears the list before adding, so calling this again after a unit
                ' change replaces the choices instead of appending duplicates.
                Case 0
                    editRackChatWidth.Items.Clear()
                    editRackChatWidth.Items.Add(2.0)
                    editRackChatWidth.Items.Add(2.3)
                Case 1
                    editRackChatWidth.Items.Clear()
                    editRackChatWidth.Items.Add(24.0)
                    editRackChatWidth.Items.Add(27.6)
                Case 2
                    editRackChatWidth.Items.Clear()
                    editRackChatWidth.Items.Add(0.6)
                    editRackChatWidth.Items.Add(0.7)
                Case 3
                    editRackChatWidth.Items.Clear()
                    editRackChatWidth.Items.Add(60)
                    editRackChatWidth.Items.Add(70)
                Case 4
                    editRackChatWidth.Items.Clear()
                    editRackChatWidth.Items.Add(600)
                    editRackChatWidth.Items.Add(700)
            End Select
        Else
            ' Any model other than index 0 gets a single width entry, so the drop-down has no real
            ' choice for these models.
            Select Case editRackChatWidthUnit.SelectedIndex
                Case 0
                    editRackChatWidth.Items.Clear()
                    editRackChatWidth.Items.Add(2.0)
                Case 1
                    editRackChatWidth.Items.Clear()
                    editRackChatWidth.Items.Add(24.0)
                Case 2
                    editRackChatWidth.Items.Clear()
                    editRackChatWidth.Items.Add(0.61)
                Case 3
                    editRackChatWidth.Items.Clear()
                    editRackChatWidth.Items.Add(61)
                Case 4
                    editRackChatWidth.Items.Clear()
                    editRackChatWidth.Items.Add(610)
            End Select
        End If
        ' Depth is keyed by its own unit box, so width, depth and height can each be listed in a
        ' different unit in the same call.
        If editRackModel.SelectedIndex = 0 Then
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
                    editRackChatDepth.Items.Add(1.171)
                    editRackChatDepth.Items.Add(1.196)
                    editRackChatDepth.Items.Add(1.222)
                    editRackChatDepth.Items.Add(1.247)
                    editRackChatDepth.Items.Add(1.273)
                    editRackChatDepth.Items.Add(1.295)
                Case 3
                    editRackChatDepth.Items.Clear()
                    editRackChatDepth.Items.Add(117.1)
                    editRackChatDepth.Items.Add(119.6)
                    editRackChatDepth.Items.Add(122.2)
                    editRackChatDepth.Items.Add(124.7)
                    editRackChatDepth.Items.Add(127.3)
                    editRackChatDepth.Items.Add(129.5)
                Case 4
                    editRackChatDepth.Items.Clear()
                    editRackChatDepth.Items.Add(1171)
                    editRackChatDepth.Items.Add(1196)
                    editRackChatDepth.Items.Add(1222)
                    editRackChatDepth.Items.Add(1247)
                    editRackChatDepth.Items.Add(1273)
                    editRackChatDepth.Items.Add(1295)
            End Select
        Else
            ' Non-zero models again get one depth value per unit case.
            Select Case editRackChatDepthUnit.SelectedIndex
                Case 0
                    editRackChatDepth.Items.Clear()
                    editRackChatDepth.Items.Add(3.5)
                Case 1
                    editRackChatDepth.Items.Clear()
                    editRackChatDepth.Items.Add(42)
                Case 2
                    editRackChatDepth.Items.Clear()
                    editRackChatDepth.Items.Add(1.067)
                Case 3
                    editRackChatDepth.Items.Clear()
                    editRackChatDepth.Items.Add(106.7)
                Case 4
                    editRackChatDepth.Items.Clear()
                    editRackChatDepth.Items.Add(1067)
            End Select

        End If
        ' Height is the only dimension with a sixth unit index (Case 5). A width or depth unit
        ' index of 5 falls through their Select Case blocks and leaves those lists unchanged.
        If editRackModel.SelectedIndex = 0 Then
            Select Case editRackChatHeightUnit.SelectedIndex
                Case 0
                    editRackChatHeight.Items.Clear()
                    editRackChatHeight.Items.Add(6.62)
                    editRackChatHeight.Items.Add(6.76)
                    editRackChatHeight.Items.Add(6.91)
                    editRackChatHeight.Items.Add(7.05)
                Case 1
                    editRackChatHeight.Items.Clear()
                    editRackChatHeight.Items.Add(79.4)
                    editRackChatHeight.Items.Add(81.14)
                    editRackChatHeight.Items.Add(82.91)
                    editRackChatHeight.Items.Add(84.65)
                Case 2
                    editRackChatHeight.Items.Clear()
                    editRackChatHeight.Items.Add(2.017)
                    editRackChatHeight.Items.Add(2.061)
                    editRackChatHeight.Items.Add(2.106)
                    editRackChatHeight.Items.Add(2.15)
                Case 3
                    editRackChatHeight.Items.Clear()
                    editRackChatHeight.Items.Add(201.7)
                    editRackChatHeight.Items.Add(206.1)
                    editRackChatHeight.Items.Add(210.6)
                    editRackChatHeight.Items.Add(215.0)
                Case 4
                    editRackChatHeight.Items.Clear()
                    editRackChatHeight.Items.Add(2017)
                    editRackChatHeight.Items.Add(2061)
                    editRackChatHeight.Items.Add(2106)
                    editRackChatHeight.Items.Add(2150)
                ' Unlike the other height cases, this list steps by whole numbers from 42 to 45.
                Case 5
                    editRackChatHeight.Items.Clear()
                    editRackChatHeight.Items.Add(42)
                    editRackChatHeight.Items.Add(43)
                    editRackChatHeight.Items.Add(44)
                    editRackChatHeight.Items.Add(45)
            End Select
        Else
            Select Case editRackChatHeightUnit.SelectedIndex
                Case 0
                    editRackChatHeight.Items.Clear()
                    editRackChatHeight.Items.Add(7.07)
                Case 1
                    editRackChatHeight.Items.Clear()
                    editRackChatHeight.Items.Add(84.9)
                Case 2
                    editRackChatHeight.Items.Clear()
                    editRackChatHeight.Items.Add(2.16)
                Case 3
                    editRackChatHeight.Items.Clear()
                    editRackChatHeight.Items.Add(215.6)
                Case 4
                    editRackChatHeight.Items.Clear()
                    editRackChatHeight.Items.Add(2156.4)
                ' The single-value model likewise has a Case 5 entry, matching the last value of
                ' the model-0 list above.
                Case 5
                    editRackChatHeight.Items.Clear()
                    editRackChatHeight.Items.Add(45)
            End Select
        End If
    End Sub

    ''' <summary>
    ''' Loads every room edit control from objRoom. Unit combo boxes for length, width, height and
    ''' plenum are matched by item value, while tile offsets, layout and return plenum unit are set
    ''' by index, so the stored values must fit those forms.
    ''' </summary>
    Public Sub editroomupdate()
        ' The sub-object list is cut down to just the room's name, and that single entry is
        ' selected.
        editsubobjInput.Items.Clear()
        editsubobjInput.Items.Add(objRoom.RoomName)
        editsubobjInput.SelectedItem = objRoom.RoomName
        editroomName.Text = objRoom.RoomName
        editroomlenUnit.SelectedItem = objRoom.RoomLUnit
        editroomWidUnit.SelectedItem = objRoom.RoomWUnit
        editroomHghUnit.SelectedItem = objRoom.RoomHUnit
        editroomptUnit.SelectedItem = objRoom.RoomPUnit
        ' With Option Strict Off, the numeric room fields are implicitly turned into text here.
        ' Later steps read them back with CDbl.
        editroomlen.Text = objRoom.RoomLength
        editroomWid.Text = objRoom.RoomWidth
        editroomHgh.Text = objRoom.RoomHeight
        editroompt.Text = objRoom.PlenumHeight


        tileoffsetxunit.SelectedIndex = objRoom.Tileoffsetxunit
        tileoffsetx.Text = objRoom.Tileoffsetx
        tileoffsetzunit.SelectedIndex = objRoom.Tileoffsetzunit
        tileoffsetz.Text = objRoom.Tileoffsetz

        gridLayout.SelectedIndex = objRoom.RoomLayout
        returnPlenhtunit.SelectedIndex = objRoom.RetPlenumhtunit
        ' Keeps the current selection so it can be restored after all controls are written.
        Dim saveselect As GraphicObjects.GraphicObject = DesignSurface1.SelectedObject
        DesignSurface1.SelectedObject = Nothing
        'now show
        If objRoom.RaisedFloor = True Then 'enable  or disable Return Plenum for rf
            roomReturn.Checked = Not objRoom.Retplenum
            If roomReturn.Checked = True Then
                raisedFloor.Checked = True
                roomReturn.Checked = True
                If createGril.Visible = True Then
                    createGril.Visible = False
                End If
                Label220.Enabled = False
                returnPlenht.Enabled = False
                returnPlenhtunit.Enabled = False
                ' With room return the return plenum height text is forced to 0, so it adds
                ' nothing to the total height computed below.
                returnPlenht.Text = 0
                returnPlenhtunit.SelectedIndex = objRoom.RetPlenumhtunit
            Else
                ' The createGril control is shown only in the ceiling-return case and hidden in
                ' the room-return case.
                If createGril.Visible = False Then
                    createGril.Visible = True
                End If
                raisedFloor.Checked = True
                celReturn.Checked = True
                Label220.Enabled = True
                returnPlenht.Enabled = True
                returnPlenhtunit.Enabled = True
                ' Ceiling return restores the stored return plenum height input, so it counts
                ' toward the total height.
                returnPlenht.Text = objRoom.RetPlenumhtinput
                returnPlenhtunit.SelectedIndex = objRoom.RetPlenumhtunit
            End If
        Else
            ' On a non-raised floor the return plenum height box keeps whatever text and enabled
            ' state it already had. Only the radio choice is settled: roomReturn stays if already
            ' checked, otherwise celReturn is checked.
            nonRaisedFloor.Checked = True
            If roomReturn.Checked = True Then 'use ceiling plenum return default clicked
                roomReturn.Checked = True
            Else
                celReturn.Checked = True
            End If

        End If

        ' Room height, plenum height and return plenum height are each passed through returnToFeet
        ' or returntofeetindex with their own unit, summed, then passed to returnUsingUnit with
        ' the room height unit index. In the room-return branch the last term is built from "0".
        ' In the non-raised branch it comes from the box's earlier text, which must parse as a
        ' Double.
        totalht.Text = returnUsingUnit(returnToFeet(objRoom.RoomHeight, objRoom.RoomHUnit) + returnToFeet(objRoom.PlenumHeight, objRoom.RoomPUnit) + returntofeetindex(CType(returnPlenht.Text, Double), returnPlenhtunit.SelectedIndex), editroomHghUnit.SelectedIndex)
        ' The total height is shown in the same unit index as the room height it was converted
        ' into.
        totalhtunit.SelectedIndex = editroomHghUnit.SelectedIndex

        ' Length and width are passed through returnUsingUnit with their own unit index, while
        ' height and plenum are only rounded below.
        editroomlen.Text = returnUsingUnit(editroomlen.Text, editroomlenUnit.SelectedIndex)
        editroomWid.Text = returnUsingUnit(editroomWid.Text, editroomWidUnit.SelectedIndex)

        ' Each field is parsed back with CDbl and rounded to four decimals, e.g. 12.345678 becomes
        ' 12.3457. Math.Round uses round-half-to-even by default.
        editroomlen.Text = Math.Round(CDbl(editroomlen.Text), 4)
        editroomWid.Text = Math.Round(CDbl(editroomWid.Text), 4)
        editroomHgh.Text = Math.Round(CDbl(editroomHgh.Text), 4)
        editroompt.Text = Math.Round(CDbl(editroompt.Text), 4)
        returnPlenht.Text = Math.Round(CDbl(returnPlenht.Text), 4)
        totalht.Text = Math.Round(CDbl(totalht.Text), 4)

        editRoomColor.BackColor = objRoom.Roomcolor
        editRoomFill.Checked = objRoom.IsroomFill
        editRoomVisible.Checked = objRoom.IsroomVisibility
        ' Exactly one of the five layout menu items ends up checked for indexes 0 to 4. Any other
        ' index leaves all five as they were.
        Select Case gridLayout.SelectedIndex
            Case 0
                MenuItem19.Checked = True
                MenuItem20.Checked = False
                MenuItem21.Checked = False
                MenuItem22.Checked = False
                MenuItem23.Checked = False
            Case 1
                MenuItem19.Checked = False
                MenuItem20.Checked = True
                MenuItem21.Checked = False
                MenuItem22.Checked = False
                MenuItem23.Checked = False
            Case 2
                MenuItem19.Checked = False
                MenuItem20.Checked = False
                MenuItem21.Checked = True
                MenuItem22.Checked = False
                MenuItem23.Checked = False
            Case 3
                MenuItem19.Checked = False
                MenuItem20.Checked = False
                MenuItem21.Checked = False
                MenuItem22.Checked = True
                MenuItem23.Checked = False
            Case 4
                MenuItem19.Checked = False
                MenuItem20.Checked = False
                MenuItem21.Checked = False
                MenuItem22.Checked = False
                MenuItem23.Checked = True
        End Select


        'restore back
        DesignSurface1.SelectedObject = saveselect
    End Sub

    Friend WithEvents editRoomVisible As System.Windows.Forms.CheckBox
    Friend WithEvents editRoomFill As System.Windows.Forms.CheckBox
    ''' <summary>
    ''' The room colour is shown as this label's BackColor, not as text.
    ''' </summary>
    Friend WithEvents editRoomColor As System.Windows.Forms.Label
End Class
