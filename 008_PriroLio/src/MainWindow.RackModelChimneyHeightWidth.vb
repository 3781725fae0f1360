' These handlers keep a selected rack's catalogue choices in step with its dimension fields, with
' the rack stored in rackObject(Rack_id). The catalogue choices are model, chimney height, width
' and depth, their unit lists, and a vertical exhaust duct flag. Picking a model fills the
' catalogue lists, selects defaults, converts them through returntofeetindex and returnUsingUnit
' into ldUnit, writes length, width and height, then runs updateBttn_Click. Every handler here
' returns early while DesignSurface1.SelectedObject is Nothing, so several handlers clear it
' briefly to stop SelectedIndex changes from cascading into the others. rackAlign decides whether
' the catalogue width lands in the length field or the width field.
Imports PriroLio.GraphicObjects
Imports Welvoro.RSFLib
Imports Welvoro.Drawing
Imports Welvoro.Comm.Data
Imports Welvoro.Comm
Imports Welvoro.CoolSim

Partial Public Class MainWindow
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Duct length field and its unit list. The duct handlers fill both with values converted into
    ''' ldUnit, and enable or disable them depending on celReturn.
    ''' </summary>
    Friend WithEvents editRackVEDLengthUnit As System.Windows.Forms.ComboBox
    Friend WithEvents editRackVEDLength As System.Windows.Forms.TextBox

    ''' <summary>
    ''' Compared against 2 when a catalogue width is applied. Below 2 the converted catalogue width
    ''' is used; at 2 or more a fixed 2 is written instead.
    ''' </summary>
    Dim TILE_SIZE As Double

#Region "Rack Properties"

#End Region

#Region "Rack Events"

    ''' <summary>
    ''' Runs only when outputIsThere() is true, a rack is selected and the make index is 0. Model 0
    ''' offers several widths, depths and heights, while model 1 offers exactly one of each. Both
    ''' branches end by pushing the new dimensions into the rack through updateBttn_Click.
    ''' </summary>
    Private Sub editRackModel_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles editRackModel.SelectedIndexChanged
        If outputIsThere() = True Then
            If Not (DesignSurface1.SelectedObject Is Nothing) Then
                If editRackMake.SelectedIndex = 0 Then
                    ' Model 0 loads width items 600/700 and six depth items. Their unit lists are
                    ' filled in the order feet, inch, m, cm, mm, so unit index 4 is the "mm" item
                    ' and index 1 is the "inch" item.
                    If editRackModel.SelectedIndex = 0 Then
                        editRackChatWidth.Items.Clear()
                        editRackChatWidth.Items.Add("600")
                        editRackChatWidth.Items.Add("700")
                        editRackChatWidthUnit.Items.Clear()
                        editRackChatWidthUnit.Items.Add("feet")
                        editRackChatWidthUnit.Items.Add("inch")
                        editRackChatWidthUnit.Items.Add("m")
                        editRackChatWidthUnit.Items.Add("cm")
                        editRackChatWidthUnit.Items.Add("mm")
                        editRackChatDepth.Items.Clear()
                        editRackChatDepth.Items.Add("1171")
                        editRackChatDepth.Items.Add("1196")
                        editRackChatDepth.Items.Add("1222")
                        editRackChatDepth.Items.Add("1247")
                        editRackChatDepth.Items.Add("1273")
                        editRackChatDepth.Items.Add("1295")
                        editRackChatDepthUnit.Items.Clear()
                        editRackChatDepthUnit.Items.Add("feet")
                        editRackChatDepthUnit.Items.Add("inch")
                        editRackChatDepthUnit.Items.Add("m")
                        editRackChatDepthUnit.Items.Add("cm")
                        editRackChatDepthUnit.Items.Add("mm")
                        ' Height items 42..45 match the list that
                        ' editRackChatHeightUnit_SelectedIndexChanged builds for height unit index
                        ' 5. The unit index chosen below therefore agrees with these labels.
                        editRackChatHeight.Items.Clear()
                        editRackChatHeight.Items.Add("42")
                        editRackChatHeight.Items.Add("43")
                        editRackChatHeight.Items.Add("44")
                        editRackChatHeight.Items.Add("45")
                        ' The selection is parked so that setting the SelectedIndex values below
                        ' doesn't run the width, height and unit handlers. Each of those returns
                        ' at once while SelectedObject is Nothing, so they neither relabel the
                        ' lists nor call updateBttn_Click mid-way.
                        Dim store = DesignSurface1.SelectedObject
                        DesignSurface1.SelectedObject = Nothing
                        ' The height unit list isn't refilled here; only its index is set. Index 5
                        ' pairs with the 42..45 items added above.
                        editRackChatHeightUnit.SelectedIndex = 5
                        editRackChatWidth.SelectedIndex = 0
                        ' Width and depth default to the first item in unit index 4, so width 600
                        ' and depth 1171 are read with the "mm" entry of their unit lists.
                        editRackChatWidthUnit.SelectedIndex = 4
                        editRackChatDepth.SelectedIndex = 0
                        editRackChatDepthUnit.SelectedIndex = 4
                        editRackChatHeight.SelectedIndex = 0
                        ' rackAlign 0 sends the catalogue width to the length field and the depth
                        ' to the width field; any other value swaps them.
                        ' editRackChatWidth_SelectedIndexChanged keeps the same mapping by testing
                        ' for 1.
                        If rackObject(Rack_id).rackAlign = 0 Then
                            ' With TILE_SIZE below 2 the selected width item is converted from its
                            ' unit. Otherwise a fixed 2 is written in the same base that
                            ' returntofeetindex returns. For example, TILE_SIZE = 2 shows 2
                            ' converted to ldUnit rather than 600 mm.
                            If TILE_SIZE < 2 Then
                                editRackLen.Text = returnUsingUnit(returntofeetindex(editRackChatWidth.SelectedItem, editRackChatWidthUnit.SelectedIndex), ldUnit)
                                editRacklunit.SelectedIndex = ldUnit
                            Else
                                editRackLen.Text = returnUsingUnit(2, ldUnit)
                                editRacklunit.SelectedIndex = ldUnit
                            End If
                            editRackWid.Text = returnUsingUnit(returntofeetindex(editRackChatDepth.SelectedItem, editRackChatDepthUnit.SelectedIndex), ldUnit)
                            editRackwunit.SelectedIndex = ldUnit
                        Else
                            If TILE_SIZE < 2 Then
                                editRackWid.Text = returnUsingUnit(returntofeetindex(editRackChatWidth.SelectedItem, editRackChatWidthUnit.SelectedIndex), ldUnit)
                                editRackwunit.SelectedIndex = ldUnit
                            Else
                                editRackWid.Text = returnUsingUnit(2, ldUnit)
                                editRackwunit.SelectedIndex = ldUnit
                            End If
                            editRackLen.Text = returnUsingUnit(returntofeetindex(editRackChatDepth.SelectedItem, editRackChatDepthUnit.SelectedIndex), ldUnit)
                            editRacklunit.SelectedIndex = ldUnit
                        End If
                        ' Height comes from the first height item (42) read with height unit index
                        ' 5, then converted into ldUnit. Every dimension unit list is then set to
                        ' ldUnit so that each number and its unit agree.
                        editRackHgh.Text = returnUsingUnit(returntofeetindex(editRackChatHeight.SelectedItem, editRackChatHeightUnit.SelectedIndex), ldUnit)
                        editRackhunit.SelectedIndex = ldUnit
                        ' The selection is restored before updateBttn_Click because the update
                        ' runs against the selected object. With SelectedObject still Nothing, the
                        ' handler chain would have nothing to apply the values to.
                        DesignSurface1.SelectedObject = store
                        updateBttn_Click(sender, e)
                    ElseIf editRackModel.SelectedIndex = 1 Then
                        editRackChatWidth.Items.Clear()
                        editRackChatWidth.Items.Add("24")
                        editRackChatWidthUnit.Items.Clear()
                        editRackChatWidthUnit.Items.Add("feet")
                        editRackChatWidthUnit.Items.Add("inch")
                        editRackChatWidthUnit.Items.Add("m")
                        editRackChatWidthUnit.Items.Add("cm")
                        editRackChatWidthUnit.Items.Add("mm")
                        editRackChatDepth.Items.Clear()
                        editRackChatDepth.Items.Add("42")
                        editRackChatDepthUnit.Items.Clear()
                        editRackChatDepthUnit.Items.Add("feet")
                        editRackChatDepthUnit.Items.Add("inch")
                        editRackChatDepthUnit.Items.Add("m")
                        editRackChatDepthUnit.Items.Add("cm")
                        editRackChatDepthUnit.Items.Add("mm")
                        editRackChatHeight.Items.Clear()
                        editRackChatHeight.Items.Add("45")
                        Dim store = DesignSurface1.SelectedObject
                        DesignSurface1.SelectedObject = Nothing
                        ' Index 5 again pairs with the height list; for model 1 the height unit
                        ' handler builds only the single item 45 at that index.
                        editRackChatHeightUnit.SelectedIndex = 5
                        editRackChatWidth.SelectedIndex = 0
                        editRackChatWidthUnit.SelectedIndex = 1
                        editRackChatDepth.SelectedIndex = 0
                        editRackChatDepthUnit.SelectedIndex = 1
                        editRackChatHeight.SelectedIndex = 0
                        If rackObject(Rack_id).rackAlign = 0 Then
                            If TILE_SIZE < 2 Then
                                editRackLen.Text = returnUsingUnit(returntofeetindex(editRackChatWidth.SelectedItem, editRackChatWidthUnit.SelectedIndex), ldUnit)
                                editRacklunit.SelectedIndex = ldUnit
                            Else
                                editRackLen.Text = returnUsingUnit(2, ldUnit)
                                editRacklunit.SelectedIndex = ldUnit
                            End If
                            editRackWid.Text = returnUsingUnit(returntofeetindex(editRackChatDepth.SelectedItem, editRackChatDepthUnit.SelectedIndex), ldUnit)
                            editRackwunit.SelectedIndex = ldUnit
                        Else
                            If TILE_SIZE < 2 Then
                                editRackWid.Text = returnUsingUnit(returntofeetindex(editRackChatWidth.SelectedItem, editRackChatWidthUnit.SelectedIndex), ldUnit)
                                editRackwunit.SelectedIndex = ldUnit
                            Else
                                editRackWid.Text = returnUsingUnit(2, ldUnit)
                                editRackwunit.SelectedIndex = ldUnit
                            End If
                            editRackLen.Text = returnUsingUnit(returntofeetindex(editRackChatDepth.SelectedItem, editRackChatDepthUnit.SelectedIndex), ldUnit)
                            editRacklunit.SelectedIndex = ldUnit
                        End If
                        ' The model 1 height is a fixed 7.075 in the returntofeetindex base, not a
                        ' conversion of the 45 item. editRackChatHeight_SelectedIndexChanged uses
                        ' the same constant, so both paths give the same height.
                        editRackHgh.Text = returnUsingUnit(7.075, ldUnit)
                        editRackhunit.SelectedIndex = ldUnit
                        DesignSurface1.SelectedObject = store
                        updateBttn_Click(sender, e)
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Computes the duct length as room height minus rack height, both converted by
    ''' returnToFeet/returntofeetindex into one base. With celReturn checked, no further amount is
    ''' subtracted. Without it, a further 1.5 is subtracted. Example: room 10 and rack 7 give 3 with
    ''' celReturn and 1.5 without.
    ''' </summary>
    Private Sub editRackVED_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles editRackVED.CheckedChanged
        If outputIsThere() = True Then
            If Not (DesignSurface1.SelectedObject Is Nothing) Then
                ' The checkbox state is captured once. The else branch uses it both to enable the
                ' length box and to choose between the duct and no-duct paths.
                Dim enabledReturn As Boolean
                enabledReturn = editRackVED.Checked

                ' With celReturn checked the length is derived, so the text box is locked while
                ' its unit list stays usable.
                If celReturn.Checked = True Then
                    editRackVEDLength.Enabled = False
                    editRackVEDLengthUnit.Enabled = True
                    If editRackVED.Checked = True Then
                        Dim length As Double
                        length = returnToFeet(objRoom.RoomHeight, objRoom.RoomHUnit) - returntofeetindex(rackObject(Rack_id).height, rackObject(Rack_id).hunit)
                        editRackVEDLength.Text = returnUsingUnit(length, ldUnit)
                        editRackVEDLengthUnit.SelectedIndex = ldUnit
                        ' editRacktype follows the duct flag: 1 while a duct is fitted, 0 when it
                        ' is removed.
                        editRacktype.SelectedIndex = 1
                        If editRackMake.SelectedIndex = 0 Then
                            ' The length is re-read from the text box and converted into unit
                            ' index 1 (the slot labelled "inch" in the width and depth unit lists)
                            ' before the 59 test. This limit is checked only for make 0, and it
                            ' only warns; the duct stays.
                            If returnUsingUnit(returntofeetindex(editRackVEDLength.Text, editRackVEDLengthUnit.SelectedIndex), 1) > 59.0 Then
                                MsgBox("For the following cabinet, Vertical Exhaust Duct length exceeds standard specifications:" & vbLf & vbCr & rackObject(Rack_id).name, MsgBoxStyle.Information, "CoolSim")
                            End If
                            ' The empty Then branch makes only a zero or negative length act. That
                            ' happens when the rack is as tall as the room or taller, after the
                            ' 1.5 allowance on the other path.
                            If returnUsingUnit(returntofeetindex(editRackVEDLength.Text, editRackVEDLengthUnit.SelectedIndex), 1) > 0 Then
                            Else
                                MsgBox("Room height is too short to place vertical exhaust duct. Please change the height of the rack or height of the room.", MsgBoxStyle.Information, "CoolSim")
                                ' Unchecking re-enters this handler with Checked False. That path
                                ' writes a 0 length in ldUnit and resets editRacktype to 0, so the
                                ' rejected duct leaves no length behind.
                                editRackVED.Checked = False
                            End If
                        Else
                            If returnUsingUnit(returntofeetindex(editRackVEDLength.Text, editRackVEDLengthUnit.SelectedIndex), 1) > 0 Then
                            Else
                                MsgBox("Room height is too short to place vertical exhaust duct. Please change the height of the rack or height of the room.", MsgBoxStyle.Information, "CoolSim")
                                editRackVED.Checked = False
                            End If
                        End If
                    Else
                        editRackVEDLength.Text = returnUsingUnit(0.0, ldUnit)
                        editRackVEDLengthUnit.SelectedIndex = ldUnit
                        editRacktype.SelectedIndex = 0
                    End If
                Else
                    ' Without celReturn the length box is editable only while the duct is on. The
                    ' length is still computed even when unchecking, but the no-duct branch then
                    ' overwrites it with 0.
                    editRackVEDLength.Enabled = enabledReturn
                    editRackVEDLengthUnit.Enabled = True

                    Dim length As Double
                    length = returnToFeet(objRoom.RoomHeight, objRoom.RoomHUnit) - returntofeetindex(rackObject(Rack_id).height, rackObject(Rack_id).hunit) - 1.5
                    editRackVEDLength.Text = returnUsingUnit(length, ldUnit)
                    editRackVEDLengthUnit.SelectedIndex = ldUnit
                    If enabledReturn = True Then
                        editRacktype.SelectedIndex = 1
                        If editRackMake.SelectedIndex = 0 Then
                            If returnUsingUnit(returntofeetindex(editRackVEDLength.Text, editRackVEDLengthUnit.SelectedIndex), 1) > 59.0 Then
                                MsgBox("For the following cabinet, Vertical Exhaust Duct length exceeds standard specifications:" & vbLf & vbCr & rackObject(Rack_id).name, MsgBoxStyle.Information, "CoolSim")
                            End If
                            If returnUsingUnit(returntofeetindex(editRackVEDLength.Text, editRackVEDLengthUnit.SelectedIndex), 1) > 0 Then
                            Else
                                MsgBox("Room height is too short to place vertical exhaust duct. Please change the height of the rack or height of the room.", MsgBoxStyle.Information, "CoolSim")
                                editRackVED.Checked = False
                            End If
                        Else
                            If returnUsingUnit(returntofeetindex(editRackVEDLength.Text, editRackVEDLengthUnit.SelectedIndex), 1) > 0 Then
                            Else
                                MsgBox("Room height is too short to place vertical exhaust duct. Please change the height of the rack or height of the room.", MsgBoxStyle.Information, "CoolSim")
                                editRackVED.Checked = False
                            End If
                        End If
                    Else
                        editRackVEDLength.Text = returnUsingUnit(0.0, ldUnit)
                        editRackVEDLengthUnit.SelectedIndex = ldUnit
                        editRacktype.SelectedIndex = 0
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Maps the chosen catalogue height to the rack's height field and stores it on the rack. If a
    ''' duct is fitted, it also recomputes the duct length, because that length depends on rack
    ''' height.
    ''' </summary>
    Private Sub editRackChatHeight_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles editRackChatHeight.SelectedIndexChanged
        If outputIsThere() = True Then
            If Not (DesignSurface1.SelectedObject Is Nothing) Then

                Select Case editRackModel.SelectedIndex
                    Case 0
                        ' The height comes from the item index, not the item text. Index 0..3 map
                        ' to 2017, 2061, 2106, 2150 at unit index 4. Relabelling the list in
                        ' another unit therefore never changes the stored height.
                        Select Case editRackChatHeight.SelectedIndex         ' use to set the value in the text & dropdown box
                            Case 0
                                editRackhunit.SelectedIndex = ldUnit
                                editRackHgh.Text = returnUsingUnit(returntofeetindex(2017, 4), ldUnit)
                            Case 1
                                editRackhunit.SelectedIndex = ldUnit
                                editRackHgh.Text = returnUsingUnit(returntofeetindex(2061, 4), ldUnit)
                            Case 2
                                editRackhunit.SelectedIndex = ldUnit
                                editRackHgh.Text = returnUsingUnit(returntofeetindex(2106, 4), ldUnit)
                            Case 3
                                editRackhunit.SelectedIndex = ldUnit
                                editRackHgh.Text = returnUsingUnit(returntofeetindex(2150, 4), ldUnit)
                        End Select
                    ' Model 1 ignores the index and always uses the fixed 7.075, matching
                    ' editRackModel_SelectedIndexChanged.
                    Case 1
                        editRackhunit.SelectedIndex = ldUnit
                        editRackHgh.Text = returnUsingUnit(7.075, ldUnit)
                End Select

                ' The rack keeps the converted height text with its unit index, plus the catalogue
                ' item index (hid) and the catalogue unit index (hidU).
                rackObject(Rack_id).height = editRackHgh.Text
                rackObject(Rack_id).hunit = editRackhunit.SelectedIndex
                rackObject(Rack_id).hid = editRackChatHeight.SelectedIndex
                rackObject(Rack_id).hidU = editRackChatHeightUnit.SelectedIndex
                ' The duct length follows the same formulas as editRackVED_CheckedChanged. Here a
                ' zero or negative length is stored as-is with no message; only the make-0 warning
                ' above 59 is shown.
                If editRackVED.Checked = True Then
                    If celReturn.Checked = True Then

                        Dim length As Double
                        length = returnToFeet(objRoom.RoomHeight, objRoom.RoomHUnit) - returntofeetindex(rackObject(Rack_id).height, rackObject(Rack_id).hunit)
                        editRackVEDLengthUnit.SelectedIndex = ldUnit
                        editRackVEDLength.Text = returnUsingUnit(length, ldUnit)
                        If editRackMake.SelectedIndex = 0 Then
                            If returnUsingUnit(returntofeetindex(editRackVEDLength.Text, editRackVEDLengthUnit.SelectedIndex), 1) > 59.0 Then
                                MsgBox("For the following cabinet, Vertical Exhaust Duct length exceeds standard specifications:" & vbLf & vbCr & rackObject(Rack_id).name, MsgBoxStyle.Information, "CoolSim")
                            End If
                        End If
                    Else

                        Dim length As Double
                        length = returnToFeet(objRoom.RoomHeight, objRoom.RoomHUnit) - returntofeetindex(rackObject(Rack_id).height, rackObject(Rack_id).hunit) - 1.5
                        editRackVEDLengthUnit.SelectedIndex = ldUnit
                        editRackVEDLength.Text = returnUsingUnit(length, ldUnit)
                        If editRackMake.SelectedIndex = 0 Then
                            If returnUsingUnit(returntofeetindex(editRackVEDLength.Text, editRackVEDLengthUnit.SelectedIndex), 1) > 59.0 Then
                                MsgBox("For the following cabinet, Vertical Exhaust Duct length exceeds standard specifications:" & vbLf & vbCr & rackObject(Rack_id).name, MsgBoxStyle.Information, "CoolSim")
                            End If
                        End If
                    End If
                    ' The recomputed length and its unit index are written back onto the rack, so
                    ' they stay in step with the new height.
                    rackObject(Rack_id).VEDLength = editRackVEDLength.Text
                    rackObject(Rack_id).VEDLengthunit = editRackVEDLengthUnit.SelectedIndex
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Relabels the height items in the chosen unit and keeps the selected position. Unlike most
    ''' handlers here, it doesn't check outputIsThere(), only the selected object.
    ''' </summary>
    Private Sub editRackChatHeightUnit_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles editRackChatHeightUnit.SelectedIndexChanged
        If Not (DesignSurface1.SelectedObject Is Nothing) Then
            If editRackModel.SelectedIndex = 0 Then
                ' For model 0 each unit index has four items in the same order as the index-based
                ' heights. For example, index 4 shows 2017..2150 and index 5 shows 42..45.
                Select Case editRackChatHeightUnit.SelectedIndex
                    Case 0
                        Dim store As Integer
                        ' The index is saved before Clear empties the list, then reselected. The
                        ' object is still selected at that point, so reselecting can run
                        ' editRackChatHeight_SelectedIndexChanged, which recomputes the height
                        ' from the index.
                        store = editRackChatHeight.SelectedIndex
                        editRackChatHeight.Items.Clear()
                        editRackChatHeight.Items.Add(6.62)
                        editRackChatHeight.Items.Add(6.76)
                        editRackChatHeight.Items.Add(6.91)
                        editRackChatHeight.Items.Add(7.05)
                        editRackChatHeight.SelectedIndex = store
                    Case 1
                        Dim store As Integer
                        store = editRackChatHeight.SelectedIndex
                        editRackChatHeight.Items.Clear()
                        editRackChatHeight.Items.Add(79.4)
                        editRackChatHeight.Items.Add(81.14)
                        editRackChatHeight.Items.Add(82.91)
                        editRackChatHeight.Items.Add(84.65)
                        editRackChatHeight.SelectedIndex = store
                    Case 2
                        Dim store As Integer
                        store = editRackChatHeight.SelectedIndex
                        editRackChatHeight.Items.Clear()
                        editRackChatHeight.Items.Add(2.017)
                        editRackChatHeight.Items.Add(2.061)
                        editRackChatHeight.Items.Add(2.106)
                        editRackChatHeight.Items.Add(2.15)
                        editRackChatHeight.SelectedIndex = store
                    Case 3
                        Dim store As Integer
                        store = editRackChatHeight.SelectedIndex
                        editRackChatHeight.Items.Clear()
                        editRackChatHeight.Items.Add(201.7)
                        editRackChatHeight.Items.Add(206.1)
                        editRackChatHeight.Items.Add(210.6)
                        editRackChatHeight.Items.Add(215.0)
                        editRackChatHeight.SelectedIndex = store
                    Case 4
                        Dim store As Integer
                        store = editRackChatHeight.SelectedIndex
                        editRackChatHeight.Items.Clear()
                        editRackChatHeight.Items.Add(2017)
                        editRackChatHeight.Items.Add(2061)
                        editRackChatHeight.Items.Add(2106)
                        editRackChatHeight.Items.Add(2150)
                        editRackChatHeight.SelectedIndex = store
                    Case 5
                        Dim store As Integer
                        store = editRackChatHeight.SelectedIndex
                        editRackChatHeight.Items.Clear()
                        editRackChatHeight.Items.Add(42)
                        editRackChatHeight.Items.Add(43)
                        editRackChatHeight.Items.Add(44)
                        editRackChatHeight.Items.Add(45)
                        editRackChatHeight.SelectedIndex = store
                End Select
            Else

                ' Other models get a one-item list per unit, so a saved index of 0 lines up with
                ' the single item.
                Select Case editRackChatHeightUnit.SelectedIndex
                    Case 0
                        Dim store As Integer
                        store = editRackChatHeight.SelectedIndex
                        editRackChatHeight.Items.Clear()
                        editRackChatHeight.Items.Add(7.07)
                        editRackChatHeight.SelectedIndex = store
                    Case 1
                        Dim store As Integer
                        store = editRackChatHeight.SelectedIndex
                        editRackChatHeight.Items.Clear()
                        editRackChatHeight.Items.Add(84.9)
                        editRackChatHeight.SelectedIndex = store
                    Case 2
                        Dim store As Integer
                        store = editRackChatHeight.SelectedIndex
                        editRackChatHeight.Items.Clear()
                        editRackChatHeight.Items.Add(2.16)
                        editRackChatHeight.SelectedIndex = store
                    Case 3
                        Dim store As Integer
                        store = editRackChatHeight.SelectedIndex
                        editRackChatHeight.Items.Clear()
                        editRackChatHeight.Items.Add(215.6)
                        editRackChatHeight.SelectedIndex = store
                    Case 4
                        Dim store As Integer
                        store = editRackChatHeight.SelectedIndex
                        editRackChatHeight.Items.Clear()
                        editRackChatHeight.Items.Add(2156.4)
                        editRackChatHeight.SelectedIndex = store
                    Case 5
                        Dim store As Integer
                        store = editRackChatHeight.SelectedIndex
                        editRackChatHeight.Items.Clear()
                        editRackChatHeight.Items.Add(45)
                        editRackChatHeight.SelectedIndex = store
                End Select
            End If
        End If
    End Sub

    ''' <summary>
    ''' Writes the chosen catalogue width into the length or width field, depending on rackAlign,
    ''' and then applies it through updateBttn_Click.
    ''' </summary>
    Private Sub editRackChatWidth_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles editRackChatWidth.SelectedIndexChanged
        If outputIsThere() = True Then
            If Not (DesignSurface1.SelectedObject Is Nothing) Then
                Select Case editRackModel.SelectedIndex
                    Case 0
                        Select Case editRackChatWidth.SelectedIndex        ' use to set the value in the text & dropdown box
                            Case 0

                                ' Only the first model 0 width (600 at unit index 4) is subject to
                                ' the TILE_SIZE rule. At TILE_SIZE 2 or more it becomes a fixed 2,
                                ' matching the rule in editRackModel_SelectedIndexChanged.
                                If TILE_SIZE < 2 Then
                                    If rackObject(Rack_id).rackAlign = 1 Then
                                        editRackWid.Text = returnUsingUnit(returntofeetindex(600, 4), ldUnit)
                                        editRackwunit.SelectedIndex = ldUnit
                                    Else
                                        editRackLen.Text = returnUsingUnit(returntofeetindex(600, 4), ldUnit)
                                        editRacklunit.SelectedIndex = ldUnit
                                    End If
                                Else

                                    If rackObject(Rack_id).rackAlign = 1 Then
                                        editRackWid.Text = returnUsingUnit(2, ldUnit)
                                        editRackwunit.SelectedIndex = ldUnit
                                    Else
                                        editRackLen.Text = returnUsingUnit(2, ldUnit)
                                        editRacklunit.SelectedIndex = ldUnit
                                    End If
                                End If

                            ' The second width (700 at unit index 4) is always converted and
                            ' written, whatever TILE_SIZE is.
                            Case 1

                                If rackObject(Rack_id).rackAlign = 1 Then
                                    editRackWid.Text = returnUsingUnit(returntofeetindex(700, 4), ldUnit)
                                    editRackwunit.SelectedIndex = ldUnit
                                Else
                                    editRackLen.Text = returnUsingUnit(returntofeetindex(700, 4), ldUnit)
                                    editRacklunit.SelectedIndex = ldUnit
                                End If
                        End Select
                    ' Model 1 always writes 2 whatever TILE_SIZE or the selected item is. The
                    ' model handler instead converts 24 at unit index 1 when TILE_SIZE is below 2.
                    Case 1

                        If rackObject(Rack_id).rackAlign = 1 Then
                            editRackWid.Text = returnUsingUnit(2, ldUnit)
                            editRackwunit.SelectedIndex = ldUnit
                        Else
                            editRackLen.Text = returnUsingUnit(2, ldUnit)
                            editRacklunit.SelectedIndex = ldUnit
                        End If
                End Select
                ' Any width change is pushed to the rack at once, including when the model 1
                ' branch rewrote the same value.
                updateBttn_Click(sender, e)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Relabels the width items in the chosen unit while keeping the same position. Model 0 has two
    ''' items, for example 600/700 at index 4 or 2.0/2.3 at index 0. Other models have one.
    ''' </summary>
    Private Sub editRackChatWidthUnit_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles editRackChatWidthUnit.SelectedIndexChanged
        If Not (DesignSurface1.SelectedObject Is Nothing) Then
            Dim store As Integer
            ' The index is saved before the list is cleared, because Clear drops the selection
            ' along with the items.
            store = editRackChatWidth.SelectedIndex
            If editRackModel.SelectedIndex = 0 Then
                Select Case editRackChatWidthUnit.SelectedIndex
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
            ' The selection is parked while the index is restored, so
            ' editRackChatWidth_SelectedIndexChanged returns early. The relabelling then neither
            ' rewrites the length or width field nor calls updateBttn_Click.
            Dim temp = DesignSurface1.SelectedObject
            DesignSurface1.SelectedObject = Nothing
            editRackChatWidth.SelectedIndex = store
            DesignSurface1.SelectedObject = temp
        End If
    End Sub

#End Region

End Class
