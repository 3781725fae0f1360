' Applies the values typed into the property editor to the object selected on DesignSurface1. The
' selected object's Type string picks the branch: ROOM, CRAC, RACK or RACKS, TILE, BLOCK, BAFFLE,
' CABLE, GRILL or supcool. Most branches follow the same order. They snapshot the object's stored
' fields, validate the editor text, and call the object's recent...update routine to rebuild it.
' They then test the new footprint with intersect and a height check. The change is kept through
' placeInRoom, or the snapshot is written back into the editor and the object is rebuilt. The
' shared GraphicsPath Pat is reset and refilled for each test, and the Region built from it is
' disposed at the end of the branch. Every branch that finishes without Exit Sub ends with
' callTheUpdate while an object is still selected.
Imports System.Drawing.Drawing2D
Imports System.Runtime.Serialization.Formatters.Soap
Imports Welvoro.RSFLib
Imports PriroLio.GraphicObjects
Imports System.Data.OleDb
Imports System.Security.Permissions
Imports System.Math
Imports System.Security.AccessControl

Partial Public Class MainWindow
    Inherits Form

    ''' <summary>
    ''' Commits the editor contents for the current selection. It takes no arguments: the target is
    ''' found through DesignSurface1.SelectedObject and the shared indexes Crac_id, Rack_id,
    ''' SupCool_id, Tile_id, Gril_id, Cable_id, Block_id and Baffle_id. Each validation failure
    ''' shows a message, refreshes the editor and leaves with Exit Sub. That also skips the closing
    ''' callTheUpdate, so a rejected input never reaches it.
    ''' </summary>
    Public Sub updating_obj()
        ' selectedobj starts at 0. With no selection it stays 0, but the ROOM branch then does
        ' nothing because it checks the selection again. A selected object whose Type matches none
        ' of the strings below also keeps 0 and is handled by the ROOM branch.
        Dim selectedobj As Integer
        If DesignSurface1.SelectedObject IsNot Nothing Then
            If DesignSurface1.SelectedObject.Type = "ROOM" Then selectedobj = 0
            If DesignSurface1.SelectedObject.Type = "CRAC" Then selectedobj = 1
            If DesignSurface1.SelectedObject.Type = "RACK" Or DesignSurface1.SelectedObject.Type = "RACKS" Then selectedobj = 2
            If DesignSurface1.SelectedObject.Type = "TILE" Or DesignSurface1.SelectedObject.Type = "TILE" Then selectedobj = 3
            If DesignSurface1.SelectedObject.Type = "BLOCK" Then selectedobj = 4
            If DesignSurface1.SelectedObject.Type = "BAFFLE" Then selectedobj = 5
            If DesignSurface1.SelectedObject.Type = "CABLE" Then selectedobj = 6
            If DesignSurface1.SelectedObject.Type = "GRILL" Then selectedobj = 7
            ' The supcool type string is compared exactly as written, in lower case, unlike the
            ' other type names.
            If DesignSurface1.SelectedObject.Type = "supcool" Then selectedobj = 8
            ' SELECT2 maps to 10, which leaves the method at once, before callTheUpdate.
            If DesignSurface1.SelectedObject.Type = "SELECT2" Then selectedobj = 10
        End If

        ' The case numbers follow the mapping above. Each case checks the selection again before
        ' touching the shared object arrays, except the baffle case, which starts with
        ' checkforBaffle.
        Select Case selectedobj
            Case 0
                If DesignSurface1.SelectedObject IsNot Nothing Then
                    ' The room must have a positive length, width and height. CDbl raises an
                    ' exception for text that is not a number, and nothing in this method catches
                    ' it, so non-numeric input ends the call with an exception rather than a
                    ' message. On a bad value the editor is refreshed through editroomupdate and
                    ' the stored room is left as it was.
                    If CDbl(editroomlen.Text) <= 0 Then
                        MsgBox("Length of Room can not be less than or equal to 0.", MsgBoxStyle.Information, "CoolSim")
                        editroomupdate()
                        Exit Sub
                    End If
                    If CDbl(editroomWid.Text) <= 0 Then
                        MsgBox("Width of Room can not be less than or equal to 0.", MsgBoxStyle.Information, "CoolSim")
                        editroomupdate()
                        Exit Sub
                    End If
                    If CDbl(editroomHgh.Text) <= 0 Then
                        MsgBox("Height of Room can not be less than or equal to 0.", MsgBoxStyle.Information, "CoolSim")
                        editroomupdate()
                        Exit Sub
                    End If

                    ' The room branch has no collision or height test; once the three dimensions
                    ' are positive, roomUpdate is called directly.
                    roomUpdate()
                End If

            Case 10
                ' SELECT2 returns here, so callTheUpdate is not run for it.
                Exit Sub

            Case 1
                If DesignSurface1.SelectedObject IsNot Nothing Then

                    ' Snapshot of the CRAC's size, units and position taken before any validation.
                    ' The reject branch further down uses it to refill the editor with the old
                    ' configuration.
                    Dim unit_save As Integer
                    Dim len As Double

                    unit_save = crackObject(Crac_id).Xunit
                    ' Len and Wid are held in drawing units, so dividing by convertGraphLength
                    ' brings them back to the scale of the typed values. Hgh is copied without
                    ' that division, so it is restored to the editor text exactly as stored.
                    len = crackObject(Crac_id).Len / convertGraphLength

                    Dim lunit_save As Integer
                    Dim wunit_save As Integer
                    Dim wid As Double
                    Dim hunit_save As Integer
                    Dim hgh As Double
                    Dim posx As Double
                    Dim posxunit As Integer
                    Dim posz As Double
                    Dim poszunit As Integer

                    lunit_save = crackObject(Crac_id).lenUnit

                    wid = crackObject(Crac_id).Wid / convertGraphLength
                    wunit_save = crackObject(Crac_id).widUnit

                    hgh = crackObject(Crac_id).Hgh
                    hunit_save = crackObject(Crac_id).hghUnit

                    ' The stored X and Z positions are turned into feet with their own unit
                    ' indexes. The reject branch later converts them back into whatever unit its
                    ' combo boxes are reset to.
                    posx = returntofeetindex(crackObject(Crac_id).XPos, crackObject(Crac_id).Xunit)
                    posxunit = crackObject(Crac_id).Xunit
                    posz = returntofeetindex(crackObject(Crac_id).YPos, crackObject(Crac_id).Yunit)
                    poszunit = crackObject(Crac_id).Yunit

                    Dim lenval As Double
                    Dim widval As Double
                    Dim hgtval As Double
                    ' lenval, widval and hgtval keep the pre-edit sizes unchanged. len and wid
                    ' themselves are overwritten with unit-converted values in the reject branch.
                    ' The accept paths compare these copies with the new input to decide whether
                    ' the inlet and outlet layout must be rebuilt.
                    lenval = len
                    widval = wid
                    hgtval = hgh

                    ' The name is checked before any numeric field. If ChangeCRACName1 returns
                    ' False, nothing else in the CRAC branch runs.
                    If Not ChangeCRACName1() Then Exit Sub

                    ' editCrackCCspec chooses which cooling quantity is entered, and only that
                    ' quantity is validated: index 0 cooling capacity, 1 temperature drop, 3
                    ' supply temperature. Index 2 has no check here. A non-positive entry puts the
                    ' stored value and unit back into that pair of controls only, without calling
                    ' editCrackUpdate.
                    If editCrackCCspec.SelectedIndex = 0 Then
                        Dim hrsave As Double
                        Dim hrunitsave As Integer
                        hrsave = crackObject(Crac_id).heatRejec
                        hrunitsave = crackObject(Crac_id).heatRejecUnit
                        If CDbl(editCrackHeatRejecInput.Text) <= 0 Then
                            MsgBox("Cooling Capacity of CRAC can not be less than or equal to 0.", MsgBoxStyle.Information, "CoolSim")
                            editCrackHeatRejecInput.Text = hrsave
                            editCrackHeatRejecUnit.SelectedIndex = hrunitsave
                            Exit Sub
                        End If
                    End If
                    If editCrackCCspec.SelectedIndex = 1 Then
                        Dim hrsave As Double
                        Dim hrunitsave As Integer
                        hrsave = crackObject(Crac_id).tempDrop
                        hrunitsave = crackObject(Crac_id).tempDropUnit
                        If CDbl(editCrackTempDropInput.Text) <= 0 Then
                            MsgBox("Temperature drop of CRAC can not be less than or equal to 0.", MsgBoxStyle.Information, "CoolSim")
                            editCrackTempDropInput.Text = hrsave
                            editCrackTempDropUnit.SelectedIndex = hrunitsave
                            Exit Sub
                        End If
                    End If
                    If editCrackCCspec.SelectedIndex = 3 Then
                        Dim hrsave As Double
                        Dim hrunitsave As Integer
                        hrsave = crackObject(Crac_id).supTemp
                        hrunitsave = crackObject(Crac_id).supTempUnit
                        If CDbl(editCrackSupTempInput.Text) <= 0 Then
                            MsgBox("Supply Temperature of CRAC can not be less than or equal to 0.", MsgBoxStyle.Information, "CoolSim")
                            editCrackSupTempInput.Text = hrsave
                            editCrackSupTempUnit.SelectedIndex = hrunitsave
                            Exit Sub
                        End If
                    End If
                    Dim tempval As Double
                    Dim tempunit As Integer
                    ' checkForTstat decides whether the thermostat temperature is acceptable. On
                    ' failure the stored thermostat value and unit are written back into the two
                    ' thermostat controls before leaving.
                    If Not checkForTstat(CDbl(editthermotemp.Text)) Then
                        tempval = crackObject(Crac_id).thermoStat
                        tempunit = crackObject(Crac_id).thermoStatUnit
                        MsgBox("The Thermostat Temperature value can not be specified to be less than or equal to 0.", MsgBoxStyle.Information, "CoolSim")
                        editthermotemp.Text = tempval
                        editthermotempUnit.SelectedIndex = tempunit
                        Exit Sub
                    End If
                    ' Positions may be zero but not negative, while length, width and height must
                    ' be strictly positive. Each failure calls editCrackUpdate and exits before
                    ' the CRAC is moved, so the stored object is never partly changed.
                    If CDbl(editCrackXInput.Text) < 0 Then
                        MsgBox("The input value for X Position of a CRAC can not be negative.", MsgBoxStyle.Information, "CoolSim")
                        editCrackUpdate()
                        Exit Sub
                    End If
                    If CDbl(editCrackYInput.Text) < 0 Then
                        MsgBox("The input value for Z Position of a CRAC can not be negative.", MsgBoxStyle.Information, "CoolSim")
                        editCrackUpdate()
                        Exit Sub
                    End If
                    If CDbl(editCrackLenInput.Text) <= 0 Then
                        MsgBox("The input value for Length of a CRAC can not be less than or equal to 0.", MsgBoxStyle.Information, "CoolSim")
                        editCrackUpdate()
                        Exit Sub
                    End If
                    If CDbl(editCrackWidInput.Text) <= 0 Then
                        MsgBox("The input value for Width of a CRAC can not be less than or equal to 0.", MsgBoxStyle.Information, "CoolSim")
                        editCrackUpdate()
                        Exit Sub
                    End If
                    If CDbl(editCrackHghInput.Text) <= 0 Then
                        MsgBox("The input value for height of a CRAC can not be less than or equal to 0.", MsgBoxStyle.Information, "CoolSim")
                        editCrackUpdate()
                        Exit Sub
                    End If
                    ' snapTheCrac runs before the selected graphic's X and Y are read, so x and y
                    ' below come from the snapped position.
                    snapTheCrac()

                    Dim x As Double
                    Dim y As Double

                    ' Converts the graphic's top-left corner from surface coordinates into the
                    ' room frame. With X = 170, Origin_x = 50, sdx = 0 and convertGraphLength =
                    ' 20, x = (170 - 50 - 0) / 20 = 6.
                    x = ((DesignSurface1.SelectedObject.X) - Origin_x - sdx) / convertGraphLength
                    y = ((DesignSurface1.SelectedObject.Y) - Origin_y - sdz) / convertGraphLength

                    ' The current flow direction is kept so the vane direction list can reselect
                    ' it after being rebuilt for a new length-to-width ratio.
                    Dim oflowdir As String
                    oflowdir = crackObject(Crac_id).FlowDirection
                    Dim ing As Double
                    ing = 0

                    Dim ch As Double
                    Dim oh As Double
                    ' ch is the new CRAC height and oh the room height, both through returnToFeet,
                    ' which takes the unit item rather than its index. ing is always 0 here, so ch
                    ' is just the typed height.
                    ch = returnToFeet(CDbl(editCrackHghInput.Text), editCrackHghUnit.SelectedItem) + ing
                    oh = returnToFeet(objRoom.RoomHeight, objRoom.RoomHUnit)

                    Dim gobj As GraphicObject
                    ' The selection is parked in gobj and cleared while inlet and outlet data and
                    ' the vane list are recomputed, then put back before the old decorations are
                    ' deleted. Anything run from the combo box changes during that span sees no
                    ' selected object.
                    gobj = DesignSurface1.SelectedObject
                    DesignSurface1.SelectedObject = Nothing

                    ' When FlowType is 1 and CracFLowType index 0 is chosen, the CRAC gets one
                    ' inlet and one outlet. Each takes its length from Len and its width from Hgh,
                    ' both multiplied by 12 and divided by convertGraphLength. With Len = 80 and
                    ' convertGraphLength = 20, inl.len = 80 * 12 / 20 = 48. All four unit fields
                    ' are then set to index 1.
                    If (crackObject(Crac_id).FlowType = 1) Then
                        If CracFLowType.SelectedIndex = 0 Then
                            crackObject(Crac_id).out.num = 1
                            crackObject(Crac_id).inl.num = 1
                            crackObject(Crac_id).inl.len = crackObject(Crac_id).Len * 12 / convertGraphLength
                            crackObject(Crac_id).inl.wid = crackObject(Crac_id).Hgh * 12 / convertGraphLength
                            crackObject(Crac_id).out.len = crackObject(Crac_id).Len * 12 / convertGraphLength
                            crackObject(Crac_id).out.wid = crackObject(Crac_id).Hgh * 12 / convertGraphLength
                            crackObject(Crac_id).inl.lunit = 1
                            crackObject(Crac_id).inl.wunit = 1
                            crackObject(Crac_id).out.lunit = 1
                            crackObject(Crac_id).out.wunit = 1
                        End If
                    End If

                    If (crackObject(Crac_id).FlowType = 2) Then
                        If (cmbNonRaiseCracFlowType.SelectedIndex = 1) Then
                        End If
                    End If

                    ' For FlowType 1 with cmbNonRaiseCracFlowType index 0, there is one inlet, and
                    ' the front direction decides which side spans the height. For +X or -X, the
                    ' opening length comes from the height in feet times 12, and the width from
                    ' Wid. Otherwise the length comes from Len and the width from the height.
                    ' out.num is not reset here, so the outlet size is divided by whatever count
                    ' it already has. A 6 ft height with out.num = 2 gives out.len = 6 * 12 / 2 =
                    ' 36.
                    If (crackObject(Crac_id).FlowType = 1) Then
                        If cmbNonRaiseCracFlowType.SelectedIndex = 0 Then
                            crackObject(Crac_id).inl.num = 1
                            If crackObject(Crac_id).Frontflowdir = "+X" Or crackObject(Crac_id).Frontflowdir = "-X" Then
                                'Len
                                crackObject(Crac_id).inl.len = returntofeetindex(crackObject(Crac_id).Hgh, crackObject(Crac_id).hghUnit) * 12 / crackObject(Crac_id).inl.num
                                crackObject(Crac_id).inl.wid = crackObject(Crac_id).Wid * 12 / convertGraphLength
                                'out overwrite
                                crackObject(Crac_id).out.len = returntofeetindex(crackObject(Crac_id).Hgh, crackObject(Crac_id).hghUnit) * 12 / crackObject(Crac_id).out.num
                                crackObject(Crac_id).out.wid = crackObject(Crac_id).Wid * 12 / convertGraphLength
                            Else
                                'Len
                                crackObject(Crac_id).inl.len = crackObject(Crac_id).Len * 12 / convertGraphLength
                                crackObject(Crac_id).inl.wid = returntofeetindex(crackObject(Crac_id).Hgh, crackObject(Crac_id).hghUnit) * 12 / crackObject(Crac_id).inl.num
                                'out overwrite
                                crackObject(Crac_id).out.wid = returntofeetindex(crackObject(Crac_id).Hgh, crackObject(Crac_id).hghUnit) * 12 / crackObject(Crac_id).out.num
                                crackObject(Crac_id).out.len = crackObject(Crac_id).Len * 12 / convertGraphLength
                            End If
                            crackObject(Crac_id).inl.lunit = 1
                            crackObject(Crac_id).inl.wunit = 1
                            crackObject(Crac_id).out.lunit = 1
                            crackObject(Crac_id).out.wunit = 1

                            'reposition 
                            ReDim crackObject(Crac_id).inl.offx(crackObject(Crac_id).inl.num)
                            ReDim crackObject(Crac_id).inl.offxu(crackObject(Crac_id).inl.num)
                            ReDim crackObject(Crac_id).inl.offz(crackObject(Crac_id).inl.num)
                            ReDim crackObject(Crac_id).inl.offzu(crackObject(Crac_id).inl.num)
                            Dim xo As Double = 0
                            Dim zo As Double = 0

                            ' Openings are laid side by side along the longer side of gObject.
                            ' When it is wider than tall, each next opening moves along x by
                            ' inl.len; otherwise along z by inl.wid. With inl.num = 2 and inl.len
                            ' = 24 on a wide object, the offsets are x = 0 and x = 24, both at z =
                            ' 0. Every offset is tagged with unit index 1.
                            For ss As Integer = 0 To crackObject(Crac_id).inl.num - 1
                                If Me.gObject.Width > Me.gObject.Height Then
                                    crackObject(Crac_id).inl.offx(ss) = xo
                                    crackObject(Crac_id).inl.offz(ss) = zo

                                    crackObject(Crac_id).inl.offxu(ss) = 1
                                    crackObject(Crac_id).inl.offzu(ss) = 1

                                    xo += crackObject(Crac_id).inl.len
                                Else
                                    crackObject(Crac_id).inl.offx(ss) = xo
                                    crackObject(Crac_id).inl.offz(ss) = zo

                                    crackObject(Crac_id).inl.offxu(ss) = 1
                                    crackObject(Crac_id).inl.offzu(ss) = 1

                                    zo += crackObject(Crac_id).inl.wid
                                End If
                            Next
                        End If
                    End If

                    ' For FlowType 0 with CracFLowType index 1, inlet and outlet sizes are
                    ' computed as in the FlowType 1 case above, and both sets of offsets are
                    ' rebuilt. The outlet count is again left as it was, so out.len or out.wid is
                    ' divided by that existing count.
                    If (crackObject(Crac_id).FlowType = 0) Then
                        If CracFLowType.SelectedIndex = 1 Then
                            crackObject(Crac_id).inl.num = 1
                            If crackObject(Crac_id).Frontflowdir = "+X" Or crackObject(Crac_id).Frontflowdir = "-X" Then
                                crackObject(Crac_id).inl.len = returntofeetindex(crackObject(Crac_id).Hgh, crackObject(Crac_id).hghUnit) * 12 / crackObject(Crac_id).inl.num
                                crackObject(Crac_id).inl.wid = crackObject(Crac_id).Wid * 12 / convertGraphLength
                                crackObject(Crac_id).out.len = returntofeetindex(crackObject(Crac_id).Hgh, crackObject(Crac_id).hghUnit) * 12 / crackObject(Crac_id).out.num
                                crackObject(Crac_id).out.wid = crackObject(Crac_id).Wid * 12 / convertGraphLength
                            Else
                                crackObject(Crac_id).inl.len = crackObject(Crac_id).Len * 12 / convertGraphLength
                                crackObject(Crac_id).inl.wid = returntofeetindex(crackObject(Crac_id).Hgh, crackObject(Crac_id).hghUnit) * 12 / crackObject(Crac_id).inl.num
                                crackObject(Crac_id).out.len = crackObject(Crac_id).Len * 12 / convertGraphLength
                                crackObject(Crac_id).out.wid = returntofeetindex(crackObject(Crac_id).Hgh, crackObject(Crac_id).hghUnit) * 12 / crackObject(Crac_id).out.num
                            End If
                            crackObject(Crac_id).inl.lunit = 1
                            crackObject(Crac_id).inl.wunit = 1
                            crackObject(Crac_id).out.lunit = 1
                            crackObject(Crac_id).out.wunit = 1

                            ReDim crackObject(Crac_id).inl.offx(crackObject(Crac_id).inl.num)
                            ReDim crackObject(Crac_id).inl.offxu(crackObject(Crac_id).inl.num)
                            ReDim crackObject(Crac_id).inl.offz(crackObject(Crac_id).inl.num)
                            ReDim crackObject(Crac_id).inl.offzu(crackObject(Crac_id).inl.num)
                            Dim xo As Double = 0
                            Dim zo As Double = 0

                            For ss As Integer = 0 To crackObject(Crac_id).inl.num - 1
                                If Me.gObject.Width > Me.gObject.Height Then
                                    crackObject(Crac_id).inl.offx(ss) = xo
                                    crackObject(Crac_id).inl.offz(ss) = zo

                                    crackObject(Crac_id).inl.offxu(ss) = 1
                                    crackObject(Crac_id).inl.offzu(ss) = 1

                                    xo += crackObject(Crac_id).inl.len
                                Else
                                    crackObject(Crac_id).inl.offx(ss) = xo
                                    crackObject(Crac_id).inl.offz(ss) = zo

                                    crackObject(Crac_id).inl.offxu(ss) = 1
                                    crackObject(Crac_id).inl.offzu(ss) = 1

                                    zo += crackObject(Crac_id).inl.wid
                                End If
                            Next
                            ' The outlet offsets are re-dimensioned from out.num and laid out with
                            ' the same rule as the inlets. xo and zo are zeroed first, so outlets
                            ' start again at the corner and do not continue from the last inlet.
                            ReDim crackObject(Crac_id).out.offx(crackObject(Crac_id).out.num)
                            ReDim crackObject(Crac_id).out.offxu(crackObject(Crac_id).out.num)
                            ReDim crackObject(Crac_id).out.offz(crackObject(Crac_id).out.num)
                            ReDim crackObject(Crac_id).out.offzu(crackObject(Crac_id).out.num)

                            xo = 0
                            zo = 0

                            For ss As Integer = 0 To crackObject(Crac_id).out.num - 1
                                If Me.gObject.Width > Me.gObject.Height Then
                                    crackObject(Crac_id).out.offx(ss) = xo
                                    crackObject(Crac_id).out.offz(ss) = zo

                                    crackObject(Crac_id).out.offxu(ss) = 1
                                    crackObject(Crac_id).out.offzu(ss) = 1

                                    xo += crackObject(Crac_id).out.len
                                Else
                                    crackObject(Crac_id).out.offx(ss) = xo
                                    crackObject(Crac_id).out.offz(ss) = zo

                                    crackObject(Crac_id).out.offxu(ss) = 1
                                    crackObject(Crac_id).out.offzu(ss) = 1

                                    zo += crackObject(Crac_id).out.wid
                                End If
                            Next
                        End If
                    End If
                    ' The vane direction list is rebuilt only for FlowType 0. Other flow types
                    ' keep the list they already have.
                    If crackObject(Crac_id).FlowType = 0 Then

                        ' Length and width are compared in feet, each with its own unit index.
                        ' When the unit is longer along length, only +z and -z are offered. When
                        ' it is longer along width, only +x and -x are offered. Equal sides offer
                        ' all four. The previous direction is reselected if it is still listed,
                        ' otherwise the first entry is selected.
                        If returntofeetindex(CDbl(editCrackLenInput.Text), editCracklenUnit.SelectedIndex) > _
                            returntofeetindex(CDbl(editCrackWidInput.Text), editCrackWidUnit.SelectedIndex) Then

                            editVaneCurveFlow.Items.Clear()
                            editVaneCurveFlow.Items.Add("+z")
                            editVaneCurveFlow.Items.Add("-z")
                            If editVaneCurveFlow.Items.Contains(oflowdir) Then
                                editVaneCurveFlow.SelectedItem = oflowdir
                            Else
                                editVaneCurveFlow.SelectedIndex = 0
                            End If
                        End If

                        If returntofeetindex(CDbl(editCrackLenInput.Text), editCracklenUnit.SelectedIndex) < _
                            returntofeetindex(CDbl(editCrackWidInput.Text), editCrackWidUnit.SelectedIndex) Then

                            editVaneCurveFlow.Items.Clear()
                            editVaneCurveFlow.Items.Add("+x")
                            editVaneCurveFlow.Items.Add("-x")
                            If editVaneCurveFlow.Items.Contains(oflowdir) Then
                                editVaneCurveFlow.SelectedItem = oflowdir
                            Else
                                editVaneCurveFlow.SelectedIndex = 0
                            End If
                        End If
                        ' Equality is tested on the converted doubles without rounding. A 4 ft
                        ' length against a 48-unit width is offered four directions only if both
                        ' conversions give exactly the same number.
                        If returntofeetindex(CDbl(editCrackLenInput.Text), editCracklenUnit.SelectedIndex) = _
                           returntofeetindex(CDbl(editCrackWidInput.Text), editCrackWidUnit.SelectedIndex) Then
                            editVaneCurveFlow.Items.Clear()
                            editVaneCurveFlow.Items.Add("+x")
                            editVaneCurveFlow.Items.Add("-x")
                            editVaneCurveFlow.Items.Add("+z")
                            editVaneCurveFlow.Items.Add("-z")
                            If editVaneCurveFlow.Items.Contains(oflowdir) Then
                                editVaneCurveFlow.SelectedItem = oflowdir
                            Else
                                editVaneCurveFlow.SelectedIndex = 0
                            End If
                        End If

                    Else
                    End If

                    ' The parked selection is restored before the old decorations are removed and
                    ' the CRAC is rebuilt, because the collision test and the reject branch read
                    ' DesignSurface1.SelectedObject again.
                    DesignSurface1.SelectedObject = gobj
                    ' The CRAC's status, direction, outline, label and arrow objects are removed
                    ' from the surface, each only if present, before recentCrackUpdate is called
                    ' with the new position.
                    If crackObject(Crac_id).statObject IsNot Nothing Then
                        DesignSurface1.DeleteObject(crackObject(Crac_id).statObject)
                    End If
                    If crackObject(Crac_id).dirObject IsNot Nothing Then
                        DesignSurface1.DeleteObject(crackObject(Crac_id).dirObject)
                    End If
                    If crackObject(Crac_id).recObject IsNot Nothing Then
                        DesignSurface1.DeleteObject(crackObject(Crac_id).recObject)
                    End If

                    If crackObject(Crac_id).makeText IsNot Nothing Then
                        DesignSurface1.DeleteObject(crackObject(Crac_id).makeText)
                    End If

                    If crackObject(Crac_id).arrow IsNot Nothing Then
                        DesignSurface1.DeleteObject(crackObject(Crac_id).arrow)
                    End If
                    recentCrackUpdate(x, y)
                    Dim selectionObject As GraphicObject
                    ' The collision region is built from the CRAC graphic as it stands after
                    ' recentCrackUpdate, so it reflects the new size and the snapped position.
                    selectionObject = crackObject(Crac_id).crackGraphicObject
                    Pat.Reset()
                    Pat.AddRectangle(New Rectangle(CInt(selectionObject.X), _
                                    CInt(selectionObject.Y), _
                                    CInt(selectionObject.Width), _
                                    CInt(selectionObject.Height)))

                    Dim reg As New Region(Pat)

                    ' Enters the check branch when intersect reports True or when the CRAC is
                    ' taller than the room by more than one part in ten thousand. For a 10 ft room
                    ' and a 12 ft CRAC, 1 - 10 / 12 = 0.167, above 0.0001, so the branch is taken.
                    ' A 10 ft CRAC in a 10 ft room gives 0 and does not trip the height test.
                    If intersect(reg, Crac_id, -1, -1, -1, -1, -1, -1, -1, create_intersect) Or (1 - oh / ch > 0.0001) Then

                        ' Inside that branch the change is still kept when out_room is True, the
                        ' height fits and the CRAC graphic is no wider or taller than the room
                        ' graphic. out_room is read after intersect has run. Failing any of these
                        ' leads to the reject branch.
                        If out_room = True And (1 - oh / ch) <= 0.0001 _
                        And crackObject(Crac_id).crackGraphicObject.Width <= roomGraphicobject.Width _
                        And crackObject(Crac_id).crackGraphicObject.Height <= roomGraphicobject.Height Then

                            Dim templencheck As Double
                            Dim tempwidcheck As Double
                            templencheck = returntofeetindex(CDbl(editCrackLenInput.Text), editCracklenUnit.SelectedIndex)
                            tempwidcheck = returntofeetindex(CDbl(editCrackWidInput.Text), editCrackWidUnit.SelectedIndex)

                            ' Inlet and outlet geometry is rebuilt only if the footprint changed,
                            ' comparing at two decimals. A stored width of 4.004 against a typed
                            ' 4.0 rounds to 4.00 on both sides and counts as unchanged. Height is
                            ' not part of this comparison, unlike the comparison on the
                            ' no-conflict path.
                            If Not (Math.Round(templencheck, 2) = Math.Round(lenval, 2)) Or Not (Math.Round(widval, 2) = Math.Round(tempwidcheck, 2)) Then

                                ' The inlet count is reset to 1 whatever it was, and the sizes are
                                ' recomputed from the rebuilt Len, Wid and Hgh. The branch on
                                ' gObject's aspect decides whether an opening takes a share of the
                                ' length or of the width. With one opening, the share is the whole
                                ' side.
                                crackObject(Crac_id).inl.num = 1
                                If gObject.Width > gObject.Height Then
                                    ' For FlowType 0 on a wide object, the length is divided among
                                    ' the inlets. With Len = 80, convertGraphLength = 20 and one
                                    ' inlet, inl.len = 80 * 12 / 20 / 1 = 48, and inl.wid takes
                                    ' the full width.
                                    If crackObject(Crac_id).FlowType = 0 Then
                                        'Len
                                        crackObject(Crac_id).inl.len = crackObject(Crac_id).Len * 12 / convertGraphLength / crackObject(Crac_id).inl.num
                                        crackObject(Crac_id).inl.wid = crackObject(Crac_id).Wid * 12 / convertGraphLength
                                    ElseIf crackObject(Crac_id).FlowType = 1 Then

                                        If crackObject(Crac_id).Frontflowdir = "+X" Or crackObject(Crac_id).Frontflowdir = "-X" Then
                                            'Len
                                            crackObject(Crac_id).inl.len = returntofeetindex(crackObject(Crac_id).Hgh, crackObject(Crac_id).hghUnit) * 12 / crackObject(Crac_id).inl.num
                                            crackObject(Crac_id).inl.wid = crackObject(Crac_id).Wid * 12 / convertGraphLength
                                        Else
                                            'Len
                                            crackObject(Crac_id).inl.len = crackObject(Crac_id).Len * 12 / convertGraphLength
                                            crackObject(Crac_id).inl.wid = returntofeetindex(crackObject(Crac_id).Hgh, crackObject(Crac_id).hghUnit) * 12 / crackObject(Crac_id).inl.num
                                        End If

                                    End If

                                    ' FlowType 2 uses the same orientation rule as FlowType 1,
                                    ' with the side facing +X or -X spanning the height.
                                    If (crackObject(Crac_id).FlowType = 2) Then
                                        If (crackObject(Crac_id).Frontflowdir = "+X" Or crackObject(Crac_id).Frontflowdir = "-X") Then
                                            crackObject(Crac_id).inl.len = returntofeetindex(crackObject(Crac_id).Hgh, crackObject(Crac_id).hghUnit) * 12 / crackObject(Crac_id).inl.num
                                            crackObject(Crac_id).inl.wid = crackObject(Crac_id).Wid * 12 / convertGraphLength
                                        Else
                                            crackObject(Crac_id).inl.len = crackObject(Crac_id).Len * 12 / convertGraphLength

                                            crackObject(Crac_id).inl.wid = returntofeetindex(crackObject(Crac_id).Hgh, crackObject(Crac_id).hghUnit) * 12 / crackObject(Crac_id).inl.num
                                        End If
                                    End If
                                Else
                                    ' On a tall object, FlowType 0 divides the width among the
                                    ' inlets instead of the length.
                                    If crackObject(Crac_id).FlowType = 0 Then
                                        crackObject(Crac_id).inl.len = crackObject(Crac_id).Len * 12 / convertGraphLength

                                        'Wid
                                        crackObject(Crac_id).inl.wid = crackObject(Crac_id).Wid * 12 / convertGraphLength / crackObject(Crac_id).inl.num
                                    ElseIf crackObject(Crac_id).FlowType = 1 Then
                                        If crackObject(Crac_id).Frontflowdir = "+X" Or crackObject(Crac_id).Frontflowdir = "-X" Then
                                            'Len
                                            crackObject(Crac_id).inl.len = returntofeetindex(crackObject(Crac_id).Hgh, crackObject(Crac_id).hghUnit) * 12 / crackObject(Crac_id).inl.num
                                            crackObject(Crac_id).inl.wid = crackObject(Crac_id).Wid * 12 / convertGraphLength
                                        Else
                                            'Len
                                            crackObject(Crac_id).inl.len = crackObject(Crac_id).Len * 12 / convertGraphLength
                                            crackObject(Crac_id).inl.wid = returntofeetindex(crackObject(Crac_id).Hgh, crackObject(Crac_id).hghUnit) * 12 / crackObject(Crac_id).inl.num
                                        End If
                                    End If
                                    If (crackObject(Crac_id).FlowType = 2) Then
                                        If (crackObject(Crac_id).Frontflowdir = "+X" Or crackObject(Crac_id).Frontflowdir = "-X") Then
                                            crackObject(Crac_id).inl.len = returntofeetindex(crackObject(Crac_id).Hgh, crackObject(Crac_id).hghUnit) * 12 / crackObject(Crac_id).inl.num
                                            crackObject(Crac_id).inl.wid = crackObject(Crac_id).Wid * 12 / convertGraphLength
                                        Else
                                            crackObject(Crac_id).inl.len = crackObject(Crac_id).Len * 12 / convertGraphLength

                                            crackObject(Crac_id).inl.wid = returntofeetindex(crackObject(Crac_id).Hgh, crackObject(Crac_id).hghUnit) * 12 / crackObject(Crac_id).inl.num
                                        End If
                                    End If
                                End If

                                crackObject(Crac_id).inl.lunit = 1
                                crackObject(Crac_id).inl.wunit = 1

                                'reposition 
                                ReDim crackObject(Crac_id).inl.offx(crackObject(Crac_id).inl.num)
                                ReDim crackObject(Crac_id).inl.offxu(crackObject(Crac_id).inl.num)
                                ReDim crackObject(Crac_id).inl.offz(crackObject(Crac_id).inl.num)
                                ReDim crackObject(Crac_id).inl.offzu(crackObject(Crac_id).inl.num)
                                Dim xo As Double = 0
                                Dim zo As Double = 0
                                For ss As Integer = 0 To crackObject(Crac_id).inl.num - 1
                                    If Me.gObject.Width > Me.gObject.Height Then
                                        crackObject(Crac_id).inl.offx(ss) = xo
                                        crackObject(Crac_id).inl.offz(ss) = zo

                                        crackObject(Crac_id).inl.offxu(ss) = 1
                                        crackObject(Crac_id).inl.offzu(ss) = 1

                                        xo += crackObject(Crac_id).inl.len
                                    Else
                                        crackObject(Crac_id).inl.offx(ss) = xo
                                        crackObject(Crac_id).inl.offz(ss) = zo

                                        crackObject(Crac_id).inl.offxu(ss) = 1
                                        crackObject(Crac_id).inl.offzu(ss) = 1

                                        zo += crackObject(Crac_id).inl.wid
                                    End If
                                Next

                                'out offset recalculation
                                If (crackObject(Crac_id).FlowType = 0) Then
                                    crackObject(Crac_id).out.num = 1
                                ElseIf (crackObject(Crac_id).FlowType = 1) Then
                                    crackObject(Crac_id).out.num = 2
                                End If

                                ' Every type other than 1 divides the length (on a wide object) or
                                ' the width (on a tall object) by out.num. FlowType 1 divides the
                                ' height-derived side by out.num instead. For FlowType 1 facing +X
                                ' with a 6 ft height, each of the two outlets gets 6 * 12 / 2 =
                                ' 36, laid out at 0 and 36 along the long side.
                                If Me.gObject.Width > Me.gObject.Height Then
                                    If Not (crackObject(Crac_id).FlowType = 1) Then
                                        'Len
                                        crackObject(Crac_id).out.len = crackObject(Crac_id).Len * 12 / convertGraphLength / crackObject(Crac_id).out.num
                                        crackObject(Crac_id).out.wid = crackObject(Crac_id).Wid * 12 / convertGraphLength
                                    Else
                                        If crackObject(Crac_id).Frontflowdir = "+X" Or crackObject(Crac_id).Frontflowdir = "-X" Then
                                            crackObject(Crac_id).out.len = returntofeetindex(crackObject(Crac_id).Hgh, crackObject(Crac_id).hghUnit) * 12 / crackObject(Crac_id).out.num
                                            crackObject(Crac_id).out.wid = crackObject(Crac_id).Wid * 12 / convertGraphLength
                                        Else
                                            crackObject(Crac_id).out.len = crackObject(Crac_id).Len * 12 / convertGraphLength
                                            crackObject(Crac_id).out.wid = returntofeetindex(crackObject(Crac_id).Hgh, crackObject(Crac_id).hghUnit) * 12 / crackObject(Crac_id).out.num
                                        End If
                                    End If
                                Else
                                    If Not (crackObject(Crac_id).FlowType = 1) Then
                                        'Len
                                        crackObject(Crac_id).out.len = crackObject(Crac_id).Len * 12 / convertGraphLength
                                        'Wid
                                        crackObject(Crac_id).out.wid = crackObject(Crac_id).Wid * 12 / convertGraphLength / crackObject(Crac_id).out.num
                                    Else
                                        If crackObject(Crac_id).Frontflowdir = "+X" Or crackObject(Crac_id).Frontflowdir = "-X" Then
                                            crackObject(Crac_id).out.len = returntofeetindex(crackObject(Crac_id).Hgh, crackObject(Crac_id).hghUnit) * 12 / crackObject(Crac_id).out.num
                                            crackObject(Crac_id).out.wid = crackObject(Crac_id).Wid * 12 / convertGraphLength
                                        Else
                                            crackObject(Crac_id).out.len = crackObject(Crac_id).Len * 12 / convertGraphLength
                                            crackObject(Crac_id).out.wid = returntofeetindex(crackObject(Crac_id).Hgh, crackObject(Crac_id).hghUnit) * 12 / crackObject(Crac_id).out.num
                                        End If
                                    End If
                                End If

                                crackObject(Crac_id).out.lunit = 1
                                crackObject(Crac_id).out.wunit = 1
                                ' The outlet offset arrays are re-dimensioned from the new out.num
                                ' before the layout loop, so their size always matches the count
                                ' just set.
                                ReDim crackObject(Crac_id).out.offx(crackObject(Crac_id).out.num)
                                ReDim crackObject(Crac_id).out.offxu(crackObject(Crac_id).out.num)
                                ReDim crackObject(Crac_id).out.offz(crackObject(Crac_id).out.num)
                                ReDim crackObject(Crac_id).out.offzu(crackObject(Crac_id).out.num)

                                xo = 0
                                zo = 0

                                For ss As Integer = 0 To crackObject(Crac_id).out.num - 1
                                    If Me.gObject.Width > Me.gObject.Height Then
                                        crackObject(Crac_id).out.offx(ss) = xo
                                        crackObject(Crac_id).out.offz(ss) = zo

                                        crackObject(Crac_id).out.offxu(ss) = 1
                                        crackObject(Crac_id).out.offzu(ss) = 1

                                        xo += crackObject(Crac_id).out.len
                                    Else
                                        crackObject(Crac_id).out.offx(ss) = xo
                                        crackObject(Crac_id).out.offz(ss) = zo

                                        crackObject(Crac_id).out.offxu(ss) = 1
                                        crackObject(Crac_id).out.offzu(ss) = 1

                                        zo += crackObject(Crac_id).out.wid
                                    End If
                                Next

                            End If

                            ' The editor is refreshed from the rebuilt CRAC before placeInRoom is
                            ' called, on both the changed and unchanged footprint paths.
                            editCrackUpdate()
                            placeInRoom()

                        Else
                            ' Reject branch. Every size and position field goes back to the
                            ' snapshot and the CRAC is rebuilt again from the old values.
                            MsgBox("Object is either out of room or intersecting with other object, hence retaining the old configuration", MsgBoxStyle.Information)

                            ' Unit combos are restored first, because the conversions just below
                            ' use the restored unit indexes to turn the saved feet values back
                            ' into display values.
                            editCracklenUnit.SelectedIndex = lunit_save
                            editCrackWidUnit.SelectedIndex = wunit_save
                            editCrackHghUnit.SelectedIndex = hunit_save
                            editCrackXUnit.SelectedIndex = posxunit
                            editCrackYUnit.SelectedIndex = poszunit

                            ' len, wid and the position were saved in feet. They are converted into the
                            ' restored display unit before being written back. For example, 4
                            ' ft shows as 48 when the saved unit is one with 12 to the foot.
                            len = returnUsingUnit(len, editCracklenUnit.SelectedIndex)
                            wid = returnUsingUnit(wid, editCrackWidUnit.SelectedIndex)
                            posx = returnUsingUnit(posx, editCrackXUnit.SelectedIndex)
                            posz = returnUsingUnit(posz, editCrackYUnit.SelectedIndex)
                            editCrackLenInput.Text = len
                            editCrackWidInput.Text = wid
                            ' Height is written back as stored, with no unit conversion, matching
                            ' how it was saved.
                            editCrackHghInput.Text = hgh
                            editCrackXInput.Text = posx
                            editCrackYInput.Text = posz
                            ' The vane list is repaired only when the saved direction is missing
                            ' from it. In that case it is rebuilt for the restored length-to-width
                            ' ratio and the saved direction is selected.
                            If returntofeetindex(CDbl(editCrackLenInput.Text), editCracklenUnit.SelectedIndex) > _
                               returntofeetindex(CDbl(editCrackWidInput.Text), editCrackWidUnit.SelectedIndex) Then

                                If Not (editVaneCurveFlow.Items.Contains(oflowdir)) Then
                                    editVaneCurveFlow.Items.Clear()
                                    editVaneCurveFlow.Items.Add("+z")
                                    editVaneCurveFlow.Items.Add("-z")
                                    editVaneCurveFlow.SelectedItem = oflowdir
                                End If
                            End If

                            If returntofeetindex(CDbl(editCrackLenInput.Text), editCracklenUnit.SelectedIndex) < _
                               returntofeetindex(CDbl(editCrackWidInput.Text), editCrackWidUnit.SelectedIndex) Then
                                If Not (editVaneCurveFlow.Items.Contains(oflowdir)) Then
                                    editVaneCurveFlow.Items.Clear()
                                    editVaneCurveFlow.Items.Add("+x")
                                    editVaneCurveFlow.Items.Add("-x")
                                    editVaneCurveFlow.SelectedItem = oflowdir
                                End If
                            End If

                            If returntofeetindex(CDbl(editCrackLenInput.Text), editCracklenUnit.SelectedIndex) = _
                              returntofeetindex(CDbl(editCrackWidInput.Text), editCrackWidUnit.SelectedIndex) Then
                                If Not (editVaneCurveFlow.Items.Contains(oflowdir)) Then
                                    editVaneCurveFlow.Items.Clear()
                                    editVaneCurveFlow.Items.Add("+x")
                                    editVaneCurveFlow.Items.Add("-x")
                                    editVaneCurveFlow.Items.Add("+z")
                                    editVaneCurveFlow.Items.Add("-z")
                                    editVaneCurveFlow.SelectedItem = oflowdir
                                End If
                            End If

                            x = posx * convertGraphLength
                            y = posz * convertGraphLength
                            ' The rebuild position is read from the selected graphic. Unlike the
                            ' first computation, sdx and sdz are not subtracted here.
                            x = ((DesignSurface1.SelectedObject.X) - Origin_x) / convertGraphLength
                            y = ((DesignSurface1.SelectedObject.Y) - Origin_y) / convertGraphLength
                            ' The decorations made by the rejected rebuild are removed before
                            ' recentCrackUpdate runs again with the restored values.
                            If crackObject(Crac_id).statObject IsNot Nothing Then
                                DesignSurface1.DeleteObject(crackObject(Crac_id).statObject)
                            End If
                            If crackObject(Crac_id).dirObject IsNot Nothing Then
                                DesignSurface1.DeleteObject(crackObject(Crac_id).dirObject)
                            End If
                            If crackObject(Crac_id).recObject IsNot Nothing Then
                                DesignSurface1.DeleteObject(crackObject(Crac_id).recObject)
                            End If

                            If crackObject(Crac_id).makeText IsNot Nothing Then
                                DesignSurface1.DeleteObject(crackObject(Crac_id).makeText)
                            End If
                            If crackObject(Crac_id).arrow IsNot Nothing Then
                                DesignSurface1.DeleteObject(crackObject(Crac_id).arrow)
                            End If
                            recentCrackUpdate(x, y)

                            editCrackUpdate()

                        End If
                    Else
                        ' No conflict and the height fits. The inlet and outlet layout is
                        ' recomputed only when length, width or height changed at two decimals.
                        Dim templencheck As Double
                        Dim tempwidcheck As Double
                        Dim temphghcheck As Double

                        templencheck = returntofeetindex(CDbl(editCrackLenInput.Text), editCracklenUnit.SelectedIndex)
                        tempwidcheck = returntofeetindex(CDbl(editCrackWidInput.Text), editCrackWidUnit.SelectedIndex)
                        temphghcheck = returntofeetindex(CDbl(editCrackHghInput.Text), editCrackHghUnit.SelectedIndex)
                        ' widval is first rounded to three places and then, like the other values,
                        ' compared at two. 4.0049 becomes 4.005, which then rounds to 4.00 or 4.01
                        ' by Math.Round's default rule.
                        widval = Math.Round(widval, 3)

                        If Not (Math.Round(templencheck, 2) = Math.Round(lenval, 2)) Or Not (Math.Round(widval, 2) = Math.Round(tempwidcheck, 2)) Or Not (Math.Round(hgtval, 2) = Math.Round(temphghcheck, 2)) Then

                            ' Same single-inlet sizing as in the out-of-room branch, but FlowType
                            ' 2 has no branch here, so its inlet sizes stay as they were.
                            crackObject(Crac_id).inl.num = 1
                            If gObject.Width > gObject.Height Then
                                If crackObject(Crac_id).FlowType = 0 Then
                                    'Len
                                    crackObject(Crac_id).inl.len = crackObject(Crac_id).Len * 12 / convertGraphLength / crackObject(Crac_id).inl.num
                                    crackObject(Crac_id).inl.wid = crackObject(Crac_id).Wid * 12 / convertGraphLength
                                ElseIf crackObject(Crac_id).FlowType = 1 Then

                                    If crackObject(Crac_id).Frontflowdir = "+X" Or crackObject(Crac_id).Frontflowdir = "-X" Then
                                        'Len
                                        crackObject(Crac_id).inl.len = returntofeetindex(crackObject(Crac_id).Hgh, crackObject(Crac_id).hghUnit) * 12 / crackObject(Crac_id).inl.num
                                        crackObject(Crac_id).inl.wid = crackObject(Crac_id).Wid * 12 / convertGraphLength
                                    Else
                                        'Len
                                        crackObject(Crac_id).inl.len = crackObject(Crac_id).Len * 12 / convertGraphLength
                                        crackObject(Crac_id).inl.wid = returntofeetindex(crackObject(Crac_id).Hgh, crackObject(Crac_id).hghUnit) * 12 / crackObject(Crac_id).inl.num
                                    End If

                                End If
                            Else
                                If crackObject(Crac_id).FlowType = 0 Then
                                    crackObject(Crac_id).inl.len = crackObject(Crac_id).Len * 12 / convertGraphLength

                                    'Wid
                                    crackObject(Crac_id).inl.wid = crackObject(Crac_id).Wid * 12 / convertGraphLength / crackObject(Crac_id).inl.num
                                ElseIf crackObject(Crac_id).FlowType = 1 Then
                                    If crackObject(Crac_id).Frontflowdir = "+X" Or crackObject(Crac_id).Frontflowdir = "-X" Then
                                        'Len
                                        crackObject(Crac_id).inl.len = returntofeetindex(crackObject(Crac_id).Hgh, crackObject(Crac_id).hghUnit) * 12 / crackObject(Crac_id).inl.num
                                        crackObject(Crac_id).inl.wid = crackObject(Crac_id).Wid * 12 / convertGraphLength
                                    Else
                                        'Len
                                        crackObject(Crac_id).inl.len = crackObject(Crac_id).Len * 12 / convertGraphLength
                                        crackObject(Crac_id).inl.wid = returntofeetindex(crackObject(Crac_id).Hgh, crackObject(Crac_id).hghUnit) * 12 / crackObject(Crac_id).inl.num
                                    End If
                                End If

                            End If

                            ' FlowType 2 inlets keep their units and offsets on this path.
                            If Not (crackObject(Crac_id).FlowType = 2) Then
                                crackObject(Crac_id).inl.lunit = 1
                                crackObject(Crac_id).inl.wunit = 1
                            End If

                            'reposition 
                            Dim xo As Double = 0
                            Dim zo As Double = 0
                            ' This loop writes inlet offsets without re-dimensioning them first.
                            ' It relies on the arrays already holding at least inl.num slots,
                            ' which is 1 after the reset above.
                            If Not (crackObject(Crac_id).FlowType = 2) Then
                                For ss As Integer = 0 To crackObject(Crac_id).inl.num - 1
                                    If Me.gObject.Width > Me.gObject.Height Then
                                        crackObject(Crac_id).inl.offx(ss) = xo
                                        crackObject(Crac_id).inl.offz(ss) = zo

                                        crackObject(Crac_id).inl.offxu(ss) = 1
                                        crackObject(Crac_id).inl.offzu(ss) = 1

                                        xo += crackObject(Crac_id).inl.len
                                    Else
                                        crackObject(Crac_id).inl.offx(ss) = xo
                                        crackObject(Crac_id).inl.offz(ss) = zo

                                        crackObject(Crac_id).inl.offxu(ss) = 1
                                        crackObject(Crac_id).inl.offzu(ss) = 1

                                        zo += crackObject(Crac_id).inl.wid
                                    End If
                                Next
                            End If

                            'out offset recalculation
                            If (crackObject(Crac_id).FlowType = 1) Then
                                crackObject(Crac_id).out.num = 2
                            ElseIf (crackObject(Crac_id).FlowType = 0) Then
                                crackObject(Crac_id).out.num = 1
                            End If

                            If Me.gObject.Width > Me.gObject.Height Then
                                If crackObject(Crac_id).FlowType = 0 Then
                                    'Len
                                    crackObject(Crac_id).out.len = crackObject(Crac_id).Len * 12 / convertGraphLength / crackObject(Crac_id).out.num
                                    crackObject(Crac_id).out.wid = crackObject(Crac_id).Wid * 12 / convertGraphLength

                                ElseIf crackObject(Crac_id).FlowType = 1 Then
                                    If crackObject(Crac_id).Frontflowdir = "+X" Or crackObject(Crac_id).Frontflowdir = "-X" Then
                                        crackObject(Crac_id).out.len = returntofeetindex(crackObject(Crac_id).Hgh, crackObject(Crac_id).hghUnit) * 12 / crackObject(Crac_id).out.num
                                        crackObject(Crac_id).out.wid = crackObject(Crac_id).Wid * 12 / convertGraphLength
                                    Else
                                        crackObject(Crac_id).out.len = crackObject(Crac_id).Len * 12 / convertGraphLength
                                        crackObject(Crac_id).out.wid = returntofeetindex(crackObject(Crac_id).Hgh, crackObject(Crac_id).hghUnit) * 12 / crackObject(Crac_id).out.num
                                    End If
                                End If

                            Else
                                If crackObject(Crac_id).FlowType = 0 Then
                                    'Len
                                    crackObject(Crac_id).out.len = crackObject(Crac_id).Len * 12 / convertGraphLength
                                    'Wid
                                    crackObject(Crac_id).out.wid = crackObject(Crac_id).Wid * 12 / convertGraphLength / crackObject(Crac_id).out.num

                                ElseIf crackObject(Crac_id).FlowType = 1 Then
                                    If crackObject(Crac_id).Frontflowdir = "+X" Or crackObject(Crac_id).Frontflowdir = "-X" Then
                                        crackObject(Crac_id).out.len = returntofeetindex(crackObject(Crac_id).Hgh, crackObject(Crac_id).hghUnit) * 12 / crackObject(Crac_id).out.num
                                        crackObject(Crac_id).out.wid = crackObject(Crac_id).Wid * 12 / convertGraphLength
                                    Else
                                        crackObject(Crac_id).out.len = crackObject(Crac_id).Len * 12 / convertGraphLength
                                        crackObject(Crac_id).out.wid = returntofeetindex(crackObject(Crac_id).Hgh, crackObject(Crac_id).hghUnit) * 12 / crackObject(Crac_id).out.num
                                    End If
                                End If
                            End If
                            ' Outlet units and offsets are rebuilt only for flow types other than
                            ' 2, with the same long-side layout rule as the inlets.
                            If Not (crackObject(Crac_id).FlowType = 2) Then

                                crackObject(Crac_id).out.lunit = 1
                                crackObject(Crac_id).out.wunit = 1
                                ReDim crackObject(Crac_id).out.offx(crackObject(Crac_id).out.num)
                                ReDim crackObject(Crac_id).out.offxu(crackObject(Crac_id).out.num)
                                ReDim crackObject(Crac_id).out.offz(crackObject(Crac_id).out.num)
                                ReDim crackObject(Crac_id).out.offzu(crackObject(Crac_id).out.num)

                                xo = 0
                                zo = 0

                                For ss As Integer = 0 To crackObject(Crac_id).out.num - 1
                                    If Me.gObject.Width > Me.gObject.Height Then
                                        crackObject(Crac_id).out.offx(ss) = xo
                                        crackObject(Crac_id).out.offz(ss) = zo

                                        crackObject(Crac_id).out.offxu(ss) = 1
                                        crackObject(Crac_id).out.offzu(ss) = 1

                                        xo += crackObject(Crac_id).out.len
                                    Else
                                        crackObject(Crac_id).out.offx(ss) = xo
                                        crackObject(Crac_id).out.offz(ss) = zo

                                        crackObject(Crac_id).out.offxu(ss) = 1
                                        crackObject(Crac_id).out.offzu(ss) = 1

                                        zo += crackObject(Crac_id).out.wid
                                    End If
                                Next
                            End If

                        End If
                        ' The editor is refreshed on the no-conflict path whether or not the
                        ' geometry was recomputed, so typed values are shown as the stored object
                        ' now reads them.
                        editCrackUpdate()
                    End If
                    ' The region built from Pat is released at the end of the CRAC branch. It is
                    ' not reached when a validation exits early, but the region is only created
                    ' after all validations.
                    reg.Dispose()

                End If

            Case 2
                If DesignSurface1.SelectedObject IsNot Nothing Then
                    ' Snapshot of the rack's count, position, size, units, alignment, flow
                    ' direction, type and individual-edit flag. The reject branch writes these
                    ' back into the editor.
                    Dim numsave As Integer
                    Dim zpossave As Double
                    Dim zunitsave As Integer
                    Dim xpossave As Double
                    Dim xunitsave As Integer
                    Dim lensave As Double
                    Dim widsave As Double
                    Dim hghsave As Double
                    Dim lunitsave As Integer
                    Dim wunitsave As Integer
                    Dim hunitsave As Integer
                    Dim algnsave As Integer
                    Dim flowdirsave As Integer
                    Dim typesave As Integer
                    Dim indsave As Boolean
                    Dim numsavebool As Boolean
                    numsave = rackObject(Rack_id).num
                    zpossave = rackObject(Rack_id).zPos
                    zunitsave = rackObject(Rack_id).zunit
                    xpossave = rackObject(Rack_id).xPos
                    xunitsave = rackObject(Rack_id).xunit
                    lensave = rackObject(Rack_id).length
                    widsave = rackObject(Rack_id).width
                    hghsave = rackObject(Rack_id).height
                    lunitsave = rackObject(Rack_id).lunit
                    wunitsave = rackObject(Rack_id).wunit
                    hunitsave = rackObject(Rack_id).hunit
                    algnsave = rackObject(Rack_id).rackAlign
                    flowdirsave = rackObject(Rack_id).flowDir
                    typesave = rackObject(Rack_id).type
                    indsave = rackObject(Rack_id).inds
                    If indsave = True Then
                        numsavebool = editRackNumber.SelectedIndex
                    End If
                    ' Airflow must be positive. editRackThermalCond chooses the other check: index
                    ' 0 requires a positive heat load, any other index a positive temperature
                    ' rise.
                    Dim airSupRate As Double
                    airSupRate = CDbl(editRackAirFlowInput.Text)
                    If airSupRate <= 0 Then
                        MsgBox("Flow rate for a Rack can not be less than or equal to 0.", MsgBoxStyle.Information, "CoolSim")
                        editrackUpdate()
                        Exit Sub
                    End If
                    If editRackThermalCond.SelectedIndex = 0 Then
                        If CDbl(editRackHeatLoadInput.Text) <= 0 Then
                            MsgBox("Heat load for a Rack can not be less than or equal to 0.", MsgBoxStyle.Information, "CoolSim")
                            editrackUpdate()
                            Exit Sub
                        End If
                    Else
                        If CDbl(editRackTempRiseInput.Text) <= 0 Then
                            MsgBox("Temperature rise for a Rack can not be less than or equal to 0.", MsgBoxStyle.Information, "CoolSim")
                            editrackUpdate()
                            Exit Sub
                        End If
                    End If
                    ' Per-rack thermal values are copied into local arrays sized from the stored
                    ' count, because the rack arrays are re-dimensioned later and lose their
                    ' contents. A stored count of 0 gives arrays with upper bound -1, which are
                    ' empty.
                    Dim distnum As Integer
                    distnum = rackObject(Rack_id).num
                    Dim distflowratesave(distnum - 1) As Double
                    Dim disttemprisesave(distnum - 1) As Double
                    Dim distheatloadsave(distnum - 1) As Double
                    Dim distexpectrisesave(distnum - 1) As Double
                    Dim distflowrateunitsave(distnum - 1) As Integer
                    Dim disttempriseunitsave(distnum - 1) As Integer
                    Dim distheatloadunitsave(distnum - 1) As Integer
                    Dim distexpectriseunitsave(distnum - 1) As Integer
                    Dim distflowratesavebool(distnum - 1) As Boolean
                    Dim distheatloadsaveold(distnum - 1) As Double
                    Dim distexpectrisesaveold(distnum - 1) As Integer
                    Dim hcsave As Integer
                    Dim colorsave As Color
                    hcsave = rackObject(Rack_id).thermalCond
                    For index1 As Integer = 0 To distnum - 1
                        distflowratesave(index1) = rackObject(Rack_id).flowRate(index1)
                        distflowrateunitsave(index1) = rackObject(Rack_id).flowRateUnit(index1)
                        disttemprisesave(index1) = rackObject(Rack_id).tempRise(index1)
                        disttempriseunitsave(index1) = rackObject(Rack_id).tempRiseunit(index1)
                        distheatloadsave(index1) = rackObject(Rack_id).heatload(index1)
                        distheatloadunitsave(index1) = rackObject(Rack_id).heatloadunit(index1)
                        distexpectrisesave(index1) = rackObject(Rack_id).expectrise(index1)
                        distexpectriseunitsave(index1) = rackObject(Rack_id).expectriseunit(index1)
                    Next
                    colorsave = rackObject(Rack_id).color

                    ' The name is validated only after the snapshot has been taken and before the
                    ' position and size checks.
                    If Not changerackname1() Then Exit Sub
                    If CDbl(editRackXDistInput.Text) < 0 Then
                        MsgBox("The input value for X Position of a Rack can not be negative", MsgBoxStyle.Information, "CoolSim")
                        editrackUpdate()
                        Exit Sub
                    End If
                    If CDbl(editRackZDistInput.Text) < 0 Then
                        MsgBox("The input value for Z Position of a Rack can not be negative", MsgBoxStyle.Information, "CoolSim")
                        editrackUpdate()
                        Exit Sub
                    End If
                    ' Length, width, height and the rack count must be strictly positive, while
                    ' positions only need to be non-negative.
                    If CDbl(editRackLen.Text) <= 0 Then
                        MsgBox("The input value for length of a Rack can not be less than or equal to 0.", MsgBoxStyle.Information, "CoolSim")
                        editrackUpdate()
                        Exit Sub
                    End If
                    If CDbl(editRackWid.Text) <= 0 Then
                        MsgBox("The input value for width of a Rack can not be less than or equal to 0.", MsgBoxStyle.Information, "CoolSim")
                        editrackUpdate()
                        Exit Sub
                    End If
                    If CDbl(editRackHgh.Text) <= 0 Then
                        MsgBox("The input value for height of a Rack can not be less than or equal to 0.", MsgBoxStyle.Information, "CoolSim")
                        editrackUpdate()
                        Exit Sub
                    End If
                    If CDbl(editracknum.Text) <= 0 Then
                        MsgBox("Number of Racks can not be less than or equal to 0", MsgBoxStyle.Information)
                        editrackUpdate()
                        Exit Sub
                    End If
                    ' snapTheRack runs before the editor positions are read, so x and y come from
                    ' the snapped values.
                    snapTheRack()
                    Dim x As Double
                    Dim y As Double
                    Dim roomx As Double
                    Dim roomy As Double
                    roomx = rackObject(Rack_id).rackGraphicobject.X _
                        + rackObject(Rack_id).rackGraphicobject.Width
                    roomy = rackObject(Rack_id).rackGraphicobject.Y _
                        + rackObject(Rack_id).rackGraphicobject.Height

                    ' Converts the typed positions to surface coordinates: feet times
                    ' convertGraphLength plus the origin. With 3 ft, convertGraphLength = 20 and
                    ' Origin_x = 50, x = 3 * 20 + 50 = 110.
                    x = returntofeetindex(CDbl(editRackXDistInput.Text), editRackXDistUnit.SelectedIndex) * convertGraphLength + Origin_x

                    y = returntofeetindex(CDbl(editRackZDistInput.Text), editRackZDistUnit.SelectedIndex) * convertGraphLength + Origin_y
                    ' vm keeps the rack count from before recentrackupdate. After the rebuild,
                    ' rackObject(Rack_id).num is compared with it to decide how the per-rack
                    ' arrays are resized.
                    Dim vm As Integer
                    vm = rackObject(Rack_id).num
                    ' old_rackx and old_rackz hold the graphic position before the rebuild, and
                    ' new_rackx and new_rackz become the move in surface units. Moving from 110 to
                    ' 150 leaves new_rackx = 40.
                    old_rackx = DesignSurface1.SelectedObject.X
                    old_rackz = DesignSurface1.SelectedObject.Y
                    recentrackupdate(x, y)
                    roomx = rackObject(Rack_id).rackGraphicobject.X _
                        + rackObject(Rack_id).rackGraphicobject.Width
                    roomy = rackObject(Rack_id).rackGraphicobject.Y _
                        + rackObject(Rack_id).rackGraphicobject.Height

                    new_rackx = x
                    new_rackz = y

                    new_rackx = new_rackx - old_rackx
                    new_rackz = new_rackz - old_rackz

                    ' index stays 0 unless individual editing is checked, in which case it is the
                    ' rack chosen in editRackNumber. Its thermal values are read after
                    ' recentrackupdate so they reflect what the rebuild stored.
                    Dim index As Integer
                    If editindividualRack.Checked = True Then
                        index = editRackNumber.SelectedIndex
                    End If
                    Dim flowrate As Double
                    Dim flowrateunit As Integer
                    Dim temprise As Double
                    Dim tempriseunit As Integer
                    Dim heatload As Double
                    Dim heatloadunit As Integer
                    Dim exprise As Double
                    Dim expriseunit As Integer
                    Dim thcon As Integer
                    flowrate = rackObject(Rack_id).flowRate(index)
                    flowrateunit = rackObject(Rack_id).flowRateUnit(index)

                    temprise = rackObject(Rack_id).tempRise(index)
                    tempriseunit = rackObject(Rack_id).tempRiseunit(index)

                    heatload = rackObject(Rack_id).heatload(index)
                    heatloadunit = rackObject(Rack_id).heatloadunit(index)

                    exprise = rackObject(Rack_id).expectrise(index)
                    expriseunit = rackObject(Rack_id).expectriseunit(index)
                    thcon = rackObject(Rack_id).thermalCond

                    ' Growing count. The arrays are re-dimensioned, which clears them. The old
                    ' entries come back from the snapshot, except the edited entry, which takes
                    ' its freshly read values. Each new entry copies entry 0 of the snapshot.
                    ' Going from 3 to 5 racks, entries 3 and 4 become copies of saved entry 0.
                    If rackObject(Rack_id).num > vm Then
                        ReDim rackObject(Rack_id).flowRate(rackObject(Rack_id).num - 1)
                        ReDim rackObject(Rack_id).flowRateUnit(rackObject(Rack_id).num - 1)
                        ReDim rackObject(Rack_id).tempRise(rackObject(Rack_id).num - 1)
                        ReDim rackObject(Rack_id).tempRiseunit(rackObject(Rack_id).num - 1)
                        ReDim rackObject(Rack_id).heatload(rackObject(Rack_id).num - 1)
                        ReDim rackObject(Rack_id).heatloadunit(rackObject(Rack_id).num - 1)
                        ReDim rackObject(Rack_id).expectrise(rackObject(Rack_id).num - 1)
                        ReDim rackObject(Rack_id).expectriseunit(rackObject(Rack_id).num - 1)
                        For index1 As Integer = 0 To vm - 1
                            If index1 <> index Then
                                rackObject(Rack_id).flowRate(index1) = distflowratesave(index1)
                                rackObject(Rack_id).flowRateUnit(index1) = distflowrateunitsave(index1)
                                rackObject(Rack_id).tempRise(index1) = disttemprisesave(index1)
                                rackObject(Rack_id).tempRiseunit(index1) = disttempriseunitsave(index1)
                                rackObject(Rack_id).heatload(index1) = distheatloadsave(index1)
                                rackObject(Rack_id).heatloadunit(index1) = distheatloadunitsave(index1)
                                rackObject(Rack_id).expectrise(index1) = distexpectrisesave(index1)
                                rackObject(Rack_id).expectriseunit(index1) = distexpectriseunitsave(index1)
                            Else
                                rackObject(Rack_id).flowRate(index1) = flowrate

                                rackObject(Rack_id).flowRateUnit(index1) = flowrateunit

                                rackObject(Rack_id).tempRise(index1) = temprise

                                rackObject(Rack_id).tempRiseunit(index1) = tempriseunit

                                rackObject(Rack_id).heatload(index1) = heatload

                                rackObject(Rack_id).heatloadunit(index1) = heatloadunit

                                rackObject(Rack_id).expectrise(index1) = exprise

                                rackObject(Rack_id).expectriseunit(index1) = expriseunit
                            End If
                        Next
                        For index1 As Integer = vm To rackObject(Rack_id).num - 1
                            rackObject(Rack_id).flowRate(index1) = distflowratesave(0)

                            rackObject(Rack_id).flowRateUnit(index1) = distflowrateunitsave(0)

                            rackObject(Rack_id).tempRise(index1) = disttemprisesave(0)

                            rackObject(Rack_id).tempRiseunit(index1) = disttempriseunitsave(0)

                            rackObject(Rack_id).heatload(index1) = distheatloadsave(0)

                            rackObject(Rack_id).heatloadunit(index1) = distheatloadunitsave(0)

                            rackObject(Rack_id).expectrise(index1) = distexpectrisesave(0)

                            rackObject(Rack_id).expectriseunit(index1) = distexpectriseunitsave(0)
                        Next
                    Else
                        ' Same or smaller count. Only the first num entries are restored, so
                        ' entries beyond the new count are dropped. The edited entry takes its
                        ' freshly read values. The loop reads the snapshot at each index below
                        ' num, which exists because num is not above vm here.
                        ReDim rackObject(Rack_id).flowRate(rackObject(Rack_id).num - 1)
                        ReDim rackObject(Rack_id).flowRateUnit(rackObject(Rack_id).num - 1)
                        ReDim rackObject(Rack_id).tempRise(rackObject(Rack_id).num - 1)
                        ReDim rackObject(Rack_id).tempRiseunit(rackObject(Rack_id).num - 1)
                        ReDim rackObject(Rack_id).heatload(rackObject(Rack_id).num - 1)
                        ReDim rackObject(Rack_id).heatloadunit(rackObject(Rack_id).num - 1)
                        ReDim rackObject(Rack_id).expectrise(rackObject(Rack_id).num - 1)
                        ReDim rackObject(Rack_id).expectriseunit(rackObject(Rack_id).num - 1)
                        For index1 As Integer = 0 To rackObject(Rack_id).num - 1
                            If index1 <> index Then
                                rackObject(Rack_id).flowRate(index1) = distflowratesave(index1)
                                rackObject(Rack_id).flowRateUnit(index1) = distflowrateunitsave(index1)
                                rackObject(Rack_id).tempRise(index1) = disttemprisesave(index1)
                                rackObject(Rack_id).tempRiseunit(index1) = disttempriseunitsave(index1)
                                rackObject(Rack_id).heatload(index1) = distheatloadsave(index1)
                                rackObject(Rack_id).heatloadunit(index1) = distheatloadunitsave(index1)
                                rackObject(Rack_id).expectrise(index1) = distexpectrisesave(index1)
                                rackObject(Rack_id).expectriseunit(index1) = distexpectriseunitsave(index1)
                            Else
                                rackObject(Rack_id).flowRate(index1) = flowrate

                                rackObject(Rack_id).flowRateUnit(index1) = flowrateunit

                                rackObject(Rack_id).tempRise(index1) = temprise

                                rackObject(Rack_id).tempRiseunit(index1) = tempriseunit

                                rackObject(Rack_id).heatload(index1) = heatload

                                rackObject(Rack_id).heatloadunit(index1) = heatloadunit

                                rackObject(Rack_id).expectrise(index1) = exprise

                                rackObject(Rack_id).expectriseunit(index1) = expriseunit
                            End If
                        Next
                    End If

                    ' A rectangle at the new position with the rebuilt rack graphic's size is
                    ' built only to feed the collision path.
                    Dim selectionObject As GraphicObject
                    Dim selwid As Double
                    Dim selhgh As Double
                    selwid = rackObject(Rack_id).rackGraphicobject.Width
                    selhgh = rackObject(Rack_id).rackGraphicobject.Height
                    vm = rackObject(Rack_id).num
                    Dim x_obj1 As RectangleGraphic
                    x_obj1 = New RectangleGraphic(x, y, selwid, selhgh)
                    x_obj1.LineWidth = line_width / 5
                    x_obj1.LineColor = System.Drawing.Color.Black

                    selectionObject = x_obj1

                    Pat.Reset()
                    Pat.AddRectangle(New Rectangle(CInt(selectionObject.X), _
                                    CInt(selectionObject.Y), _
                                    CInt(selectionObject.Width), _
                                    CInt(selectionObject.Height)))

                    Dim reg As New Region(Pat)

                    Dim room_comp As Double
                    room_comp = 0

                    Dim maxrh As Double
                    ' maxrh is the new rack height in feet (room_comp is 0) and w is the room
                    ' height. The height test below uses the same one-part-in-ten-thousand margin
                    ' as the CRAC branch.
                    maxrh = returntofeetindex(CDbl(editRackHgh.Text), editRackhunit.SelectedIndex) + room_comp
                    Dim w As Double
                    w = returnToFeet(objRoom.RoomHeight, objRoom.RoomHUnit)
                    ' Enters the check branch when intersect reports True or the rack is taller
                    ' than the room. The change is kept only if out_room is True, the height fits
                    ' and the rack graphic is no larger than the room graphic.
                    If intersect(reg, -1, -1, -1, Rack_id, -1, -1, -1, -1, create_intersect) Or (1 - w / maxrh) > 0.0001 Then

                        If out_room = True And (1 - w / maxrh) <= 0.0001 _
                         And rackObject(Rack_id).rackGraphicobject.Width <= roomGraphicobject.Width _
                        And rackObject(Rack_id).rackGraphicobject.Height <= roomGraphicobject.Height Then

                            ' On acceptance the rack is placed, the editor refreshed, and the rack
                            ' selector kept on the edited entry.
                            placeInRoom()
                            editrackUpdate()
                            editRackNumber.SelectedIndex = index
                        Else
                            ' Reject branch. Position, units, sizes, alignment, type, airflow,
                            ' colour, thermal mode and count go back to the editor, and the rack
                            ' is rebuilt at the saved position.
                            MsgBox("Object is either out of Room or intersecting with other objects, hence retaining the old object", MsgBoxStyle.Information)
                            x = returntofeetindex(xpossave, xunitsave) * convertGraphLength + Origin_x
                            y = returntofeetindex(zpossave, zunitsave) * convertGraphLength + Origin_y

                            editRackZDistUnit.SelectedIndex = zunitsave
                            editRackXDistUnit.SelectedIndex = xunitsave
                            editRackwunit.SelectedIndex = wunitsave
                            editRackhunit.SelectedIndex = hunitsave
                            editRacklunit.SelectedIndex = lunitsave
                            editRackZDistInput.Text = zpossave
                            editRackXDistInput.Text = xpossave
                            editRackLen.Text = lensave
                            editRackWid.Text = widsave
                            editRackHgh.Text = hghsave
                            editRackAlign.SelectedIndex = algnsave
                            editRacktype.SelectedIndex = typesave
                            editRackAirflow.SelectedIndex = flowdirsave
                            editRackColor.BackColor = colorsave
                            editRackThermalCond.SelectedIndex = hcsave
                            editracknum.Text = numsave
                            recentrackupdate(x, y)

                            ' The thermal arrays are rebuilt from the snapshot for num entries.
                            ' The snapshot holds distnum entries, so this relies on num being back
                            ' to the saved count after the rebuild.
                            vm = rackObject(Rack_id).num
                            ReDim rackObject(Rack_id).flowRate(vm - 1)
                            ReDim rackObject(Rack_id).flowRateUnit(vm - 1)
                            ReDim rackObject(Rack_id).tempRise(vm - 1)
                            ReDim rackObject(Rack_id).tempRiseunit(vm - 1)
                            ReDim rackObject(Rack_id).heatload(vm - 1)
                            ReDim rackObject(Rack_id).heatloadunit(vm - 1)
                            ReDim rackObject(Rack_id).expectrise(vm - 1)
                            ReDim rackObject(Rack_id).expectriseunit(vm - 1)
                            For ini_rac As Integer = 0 To rackObject(Rack_id).num - 1
                                rackObject(Rack_id).flowRateUnit(ini_rac) = distflowrateunitsave(ini_rac)
                                rackObject(Rack_id).flowRate(ini_rac) = distflowratesave(ini_rac)

                                rackObject(Rack_id).tempRise(ini_rac) = disttemprisesave(ini_rac)

                                rackObject(Rack_id).tempRiseunit(ini_rac) = disttempriseunitsave(ini_rac)

                                rackObject(Rack_id).heatload(ini_rac) = distheatloadsave(ini_rac)

                                rackObject(Rack_id).heatloadunit(ini_rac) = distheatloadunitsave(ini_rac)

                                rackObject(Rack_id).expectrise(ini_rac) = distexpectrisesave(ini_rac)
                                rackObject(Rack_id).expectriseunit(ini_rac) = distexpectriseunitsave(ini_rac)
                            Next

                            selwid = rackObject(Rack_id).rackGraphicobject.Width
                            selhgh = rackObject(Rack_id).rackGraphicobject.Height
                            x_obj1 = New RectangleGraphic(x, y, selwid, selhgh)
                            x_obj1.LineColor = System.Drawing.Color.Black
                            x_obj1.LineWidth = line_width / 5

                        End If
                    Else
                        ' No conflict. The editor is refreshed and editRackNumber is kept on the
                        ' edited entry.
                        editrackUpdate()
                        editRackNumber.SelectedIndex = index
                    End If
                    reg.Dispose()

                End If

            Case 8
                If DesignSurface1.SelectedObject IsNot Nothing Then
                    ' Snapshot of the supplemental cooler's count, make, model, flow direction and
                    ' alignment, plus the start position fields that belong to its make.
                    Dim nmsave As Integer
                    Dim msavw As Integer
                    Dim msavel As Integer
                    Dim flwdrsave As Integer
                    Dim algsave As Integer
                    Dim xdvoszsave As Double
                    Dim xdvoszunitsave As Integer
                    Dim xdvosxsave As Double
                    Dim xdvosxunitsave As Integer
                    Dim xdoosysave As Double
                    Dim xdoosyunitsave As Integer
                    Dim difflensave As Double
                    Dim diffwidsave As Double
                    Dim diffhghsave As Double
                    Dim difflunitsave As Integer
                    Dim diffwunitsav As Integer
                    Dim diffhunitsave As Integer
                    Dim indsaveobj As Boolean
                    Dim numberindsave As Boolean
                    Dim spnewx As Double
                    Dim spnewy As Double
                    nmsave = SupCoolobject(SupCool_id).num
                    msavw = SupCoolobject(SupCool_id).make
                    msavel = SupCoolobject(SupCool_id).model
                    flwdrsave = SupCoolobject(SupCool_id).flowdir
                    algsave = SupCoolobject(SupCool_id).align

                    ' Each make stores its start position in its own structure. XDV keeps x and z,
                    ' XDO also keeps a start y, and any other make keeps x and z together with
                    ' length, width, height and their units.
                    If SupCoolobject(SupCool_id).make = SupCoolList.XDV Then
                        '' XDV start position
                        xdvoszsave = SupCoolobject(SupCool_id).XDV.sz
                        xdvoszunitsave = SupCoolobject(SupCool_id).XDV.szunit
                        xdvosxsave = SupCoolobject(SupCool_id).XDV.sx
                        xdvosxunitsave = SupCoolobject(SupCool_id).XDV.sxunit

                    ElseIf SupCoolobject(SupCool_id).make = SupCoolList.XDO Then
                        '' XDO start position
                        xdvoszsave = SupCoolobject(SupCool_id).XDO.sz
                        xdvoszunitsave = SupCoolobject(SupCool_id).XDO.szunit
                        xdvosxsave = SupCoolobject(SupCool_id).XDO.sx
                        xdvosxunitsave = SupCoolobject(SupCool_id).XDO.sxunit
                        xdoosysave = SupCoolobject(SupCool_id).XDO.sy
                        xdoosyunitsave = SupCoolobject(SupCool_id).XDO.syunit

                    Else
                        '' Difference
                        xdvoszsave = SupCoolobject(SupCool_id).Diff.sz
                        xdvoszunitsave = SupCoolobject(SupCool_id).Diff.szunit
                        xdvosxsave = SupCoolobject(SupCool_id).Diff.sx
                        xdvosxunitsave = SupCoolobject(SupCool_id).Diff.sxunit
                        difflensave = SupCoolobject(SupCool_id).Diff.len
                        diffwidsave = SupCoolobject(SupCool_id).Diff.wid
                        diffhghsave = SupCoolobject(SupCool_id).Diff.hgh
                        difflunitsave = SupCoolobject(SupCool_id).Diff.lenunit
                        diffwunitsav = SupCoolobject(SupCool_id).Diff.widunit
                        diffhunitsave = SupCoolobject(SupCool_id).Diff.hghunit

                    End If

                    indsaveobj = SupCoolobject(SupCool_id).inds
                    ' numberindsave receives the selected index converted to Boolean, so it only
                    ' records whether that index is non-zero.
                    If indsaveobj = True Then
                        numberindsave = editSupindNum.SelectedIndex
                    End If
                    ' The flow rate must be positive. The stored coolSpec, not the combo box,
                    ' chooses the other check: 0 cooling capacity, 1 temperature drop, 3 supply
                    ' temperature. Other values have no extra check.
                    Dim suFrate As Double
                    suFrate = CDbl(editSupFlowRate.Text)
                    If suFrate <= 0 Then
                        MsgBox("Flow rate for a Supplemental Cooling can not be less than or equal to 0.", MsgBoxStyle.Information, "CoolSim")
                        editSupCoolUpdate()
                        Exit Sub
                    End If
                    Select Case SupCoolobject(SupCool_id).coolSpec
                        Case 0
                            If CDbl(editSupCoolCap.Text) <= 0 Then
                                MsgBox("Cooling Capacity for a Supplemental Cooling can not be less than or equal to 0.", MsgBoxStyle.Information, "CoolSim")
                                editSupCoolUpdate()
                                Exit Sub
                            End If
                        Case 1
                            If CDbl(editSupTempDrop.Text) <= 0 Then
                                MsgBox("Temperature drop for a Supplemental Cooling can not be less than or equal to 0.", MsgBoxStyle.Information, "CoolSim")
                                editSupCoolUpdate()
                                Exit Sub
                            End If
                        Case 3
                            If CDbl(editSupSupTemp.Text) <= 0 Then
                                MsgBox("Supply Temperature for a Supplemental Cooling can not be less than or equal to 0.", MsgBoxStyle.Information, "CoolSim")
                                editSupCoolUpdate()
                                Exit Sub
                            End If
                    End Select

                    ' size_dist is the stored count. Every per-unit value, status flag and drawn
                    ' graphic reference is copied into a local array of that size, because the
                    ' object's arrays are re-dimensioned below and lose their contents.
                    Dim size_dist As Integer
                    size_dist = SupCoolobject(SupCool_id).num
                    '' dimensing the distlen for the supplemental cooling objects in terms of flowRate, temp drop, 
                    '' cooling input, supply temp and the status of the supplemental cooling system 
                    '' and also setting the dimension of statusobj distlen for cross sectional view
                    Dim sp_distflowrate(size_dist - 1) As Double
                    Dim sp_distTempDrop(size_dist - 1) As Double
                    Dim sp_distSupTemp(size_dist - 1) As Double
                    Dim sp_distcoolinginput(size_dist - 1) As Double
                    Dim sp_distflowrateunit(size_dist - 1) As Integer
                    Dim sp_distTempDropunit(size_dist - 1) As Integer
                    Dim sp_distsuptempunit(size_dist - 1) As Integer
                    Dim sp_distcoolinginputunit(size_dist - 1) As Integer
                    Dim sp_diststatus(size_dist - 1) As Boolean
                    Dim sp_distbooleanstatus(size_dist - 1) As Boolean
                    Dim sp_diffstatus(size_dist - 1) As Boolean
                    Dim temp_distvaliddiffunit(size_dist - 1) As Double
                    Dim sp_diststatnus(size_dist - 1) As Integer
                    Dim temp_statobject(size_dist - 1) As GraphicObject
                    Dim temp_fan1object(size_dist - 1) As GraphicObject
                    Dim temp_fan2object(size_dist - 1) As GraphicObject
                    Dim temp_fan3object(size_dist - 1) As GraphicObject
                    Dim temp_coilobject(size_dist - 1) As GraphicObject
                    Dim temp_coilobject_cross(size_dist - 1) As GraphicObject
                    Dim temp_statobject_cross(size_dist - 1) As GraphicObject
                    Dim temp_fan(size_dist - 1) As Integer
                    Dim temp_freq(size_dist - 1) As Integer
                    Dim temp_distvalidstatus(size_dist - 1) As Integer
                    Dim temp_distvaliddiff(size_dist - 1) As Integer
                    Dim sp_previouscoolspec As Integer
                    sp_previouscoolspec = SupCoolobject(SupCool_id).coolSpec
                    For aa As Integer = 0 To size_dist - 1
                        sp_distflowrate(aa) = SupCoolobject(SupCool_id).flowRate(aa)
                        sp_distflowrateunit(aa) = SupCoolobject(SupCool_id).flowRateUnit(aa)

                        sp_distTempDrop(aa) = SupCoolobject(SupCool_id).tempDrop(aa)

                        sp_distTempDropunit(aa) = SupCoolobject(SupCool_id).tempDropUnit(aa)

                        sp_distcoolinginput(aa) = SupCoolobject(SupCool_id).coolCap(aa)

                        sp_distcoolinginputunit(aa) = SupCoolobject(SupCool_id).coolCapUnit(aa)

                        sp_distSupTemp(aa) = SupCoolobject(SupCool_id).supTemp(aa)

                        sp_distsuptempunit(aa) = SupCoolobject(SupCool_id).supTempUnit(aa)

                        sp_distbooleanstatus(aa) = SupCoolobject(SupCool_id).status(aa)
                        ' fanstatus and coilstatus are kept as integers through CInt and turned
                        ' back into Booleans with CBool when restored. True becomes -1 and back to
                        ' True, False becomes 0 and back to False.
                        temp_distvalidstatus(aa) = CInt(SupCoolobject(SupCool_id).fanstatus(aa))
                        temp_distvaliddiff(aa) = CInt(SupCoolobject(SupCool_id).coilstatus(aa))

                        temp_statobject(aa) = SupCoolobject(SupCool_id).statObject(aa)
                        temp_statobject_cross(aa) = SupCoolobject(SupCool_id).cross_statobject(aa)
                        temp_coilobject_cross(aa) = SupCoolobject(SupCool_id).cross_coilobject(aa)
                        temp_coilobject(aa) = SupCoolobject(SupCool_id).coilObject(aa)
                        temp_fan1object(aa) = SupCoolobject(SupCool_id).fan1object(aa)
                        temp_fan2object(aa) = SupCoolobject(SupCool_id).fan2object(aa)
                        temp_fan3object(aa) = SupCoolobject(SupCool_id).fan3object(aa)
                        temp_fan(aa) = SupCoolobject(SupCool_id).fan(aa)
                        temp_freq(aa) = SupCoolobject(SupCool_id).freq(aa)
                    Next

                    Dim colorsave As Color
                    colorsave = SupCoolobject(SupCool_id).color

                    '' changing makeType to XDV
                    If SupCoolobject(SupCool_id).make = SupCoolList.XDV Then
                        If CDbl(editXDVStartX.Text) < 0 Then
                            MsgBox("The input value for X Position of a supcool can not be negative", MsgBoxStyle.Information, "CoolSim")
                            editSupCoolUpdate()
                            Exit Sub
                        End If
                        If CDbl(editXDVStartZ.Text) < 0 Then
                            MsgBox("The input value for Z Position of a supcool can not be negative", MsgBoxStyle.Information, "CoolSim")
                            editSupCoolUpdate()
                            Exit Sub
                        End If

                        If CDbl(editSupNum.Text) <= 0 Then
                            MsgBox("Number of Supplemental Cooling can not be less than or equal to 0", MsgBoxStyle.Information)
                            editSupCoolUpdate()
                            Exit Sub
                        End If

                        ' The new position is feet times convertGraphLength plus the origin. With
                        ' 2 ft, convertGraphLength = 20 and Origin_x = 50, spnewx = 90.
                        spnewx = returntofeetindex(CDbl(editXDVStartX.Text), editXDVStartXunit.SelectedIndex) * convertGraphLength + Origin_x
                        spnewy = returntofeetindex(CDbl(editXDVStartZ.Text), editXDVStartZunit.SelectedIndex) * convertGraphLength + Origin_y

                    Else
                        '' changing makeType to XDO 
                        If SupCoolobject(SupCool_id).make = SupCoolList.XDO Then
                            If CDbl(editXDOStartX.Text) < 0 Then
                                MsgBox("The input value for X Position of a supcool can not be negative", MsgBoxStyle.Information, "CoolSim")
                                editSupCoolUpdate()
                                Exit Sub
                            End If
                            If CDbl(editXDOStartZ.Text) < 0 Then
                                MsgBox("The input value for Z Position of a supcool can not be negative", MsgBoxStyle.Information, "CoolSim")
                                editSupCoolUpdate()
                                Exit Sub
                            End If

                            If CDbl(editSupNum.Text) <= 0 Then
                                MsgBox("Number of Supplemental Cooling can not be less than or equal to 0", MsgBoxStyle.Information)
                                editSupCoolUpdate()
                                Exit Sub
                            End If

                            spnewx = returntofeetindex(CDbl(editXDOStartX.Text), editXDOStartXunit.SelectedIndex) * convertGraphLength + Origin_x
                            spnewy = returntofeetindex(CDbl(editXDOStartZ.Text), editXDOStartZunit.SelectedIndex) * convertGraphLength + Origin_y
                        Else

                            '' changing makeType to Differnce
                            If CDbl(editDiffStartX.Text) < 0 Then
                                MsgBox("The input value for X Position of a supcool can not be negative", MsgBoxStyle.Information, "CoolSim")
                                editSupCoolUpdate()
                                Exit Sub
                            End If
                            If CDbl(editDiffStartZ.Text) < 0 Then
                                MsgBox("The input value for Z Position of a supcool can not be negative", MsgBoxStyle.Information, "CoolSim")
                                editSupCoolUpdate()
                                Exit Sub
                            End If
                            If CDbl(editDiffLen.Text) <= 0 Then
                                MsgBox("The input value for length of a supcool can not be less than or equal to 0.", MsgBoxStyle.Information, "CoolSim")
                                editSupCoolUpdate()
                                Exit Sub
                            End If

                            If CDbl(editDiffWid.Text) <= 0 Then
                                MsgBox("The input value for width of a supcool can not be less than or equal to 0.", MsgBoxStyle.Information, "CoolSim")
                                editSupCoolUpdate()
                                Exit Sub
                            End If
                            If CDbl(editDiffHgh.Text) <= 0 Then
                                MsgBox("The input value for height of a supcool can not be less than or equal to 0.", MsgBoxStyle.Information, "CoolSim")
                                editSupCoolUpdate()
                                Exit Sub
                            End If

                            If CDbl(editSupNum.Text) <= 0 Then
                                MsgBox("Number of Supplemental Cooling can not be less than or equal to 0", MsgBoxStyle.Information)
                                editSupCoolUpdate()
                                Exit Sub
                            End If

                            spnewx = returntofeetindex(CDbl(editDiffStartX.Text), editDiffStartXunit.SelectedIndex) * convertGraphLength + Origin_x
                            spnewy = returntofeetindex(CDbl(editDiffStartZ.Text), editDiffStartZunit.SelectedIndex) * convertGraphLength + Origin_y

                        End If
                    End If

                    Dim vm As Integer
                    vm = SupCoolobject(SupCool_id).num

                    '' make | cool-spec | spvariable
                    Dim newNum As Integer
                    Dim indsarr As Integer
                    ' newNum is an Integer, so the typed count is rounded on assignment using the
                    ' language's round-half-to-even rule: 2.5 becomes 2 and 3.5 becomes 4.
                    newNum = CDbl(editSupNum.Text)
                    Dim ip As Boolean
                    ' indsarr has not been assigned yet and is 0, so ip, ifan, ir and ib are the
                    ' flags of entry 0.
                    ip = SupCoolobject(SupCool_id).status(indsarr)
                    Dim ifan As Boolean
                    ifan = SupCoolobject(SupCool_id).fanstatus(indsarr)
                    Dim ir As Integer
                    ir = SupCoolobject(SupCool_id).fan(indsarr)
                    Dim ib As Boolean
                    ib = SupCoolobject(SupCool_id).coilstatus(indsarr)
                    ' Growing count. Status flags, fan values and graphic references are
                    ' re-dimensioned. Old entries are restored from the snapshot, with entry
                    ' indsarr taking the flags read just above. New entries copy entry 0's flags
                    ' and fan value, and get no graphic objects.
                    If newNum > vm Then
                        ReDim SupCoolobject(SupCool_id).status(newNum - 1)
                        ReDim SupCoolobject(SupCool_id).fanstatus(newNum - 1)
                        ReDim SupCoolobject(SupCool_id).coilstatus(newNum - 1)
                        ReDim SupCoolobject(SupCool_id).statObject(newNum - 1)
                        ReDim SupCoolobject(SupCool_id).coilObject(newNum - 1)
                        ReDim SupCoolobject(SupCool_id).cross_coilobject(newNum - 1)
                        ReDim SupCoolobject(SupCool_id).cross_statobject(newNum - 1)
                        ReDim SupCoolobject(SupCool_id).fan1object(newNum - 1)
                        ReDim SupCoolobject(SupCool_id).fan2object(newNum - 1)
                        ReDim SupCoolobject(SupCool_id).fan3object(newNum - 1)
                        ReDim SupCoolobject(SupCool_id).fan(newNum - 1)
                        For index As Integer = 0 To vm - 1
                            If index <> indsarr Then
                                SupCoolobject(SupCool_id).status(index) = sp_distbooleanstatus(index)
                                SupCoolobject(SupCool_id).fanstatus(index) = CBool(temp_distvalidstatus(index))
                                SupCoolobject(SupCool_id).coilstatus(index) = CBool(temp_distvaliddiff(index))
                                SupCoolobject(SupCool_id).statObject(index) = temp_statobject(index)
                                SupCoolobject(SupCool_id).coilObject(index) = temp_coilobject(index)
                                SupCoolobject(SupCool_id).cross_coilobject(index) = temp_coilobject_cross(index)
                                SupCoolobject(SupCool_id).cross_statobject(index) = temp_statobject_cross(index)
                                SupCoolobject(SupCool_id).fan1object(index) = temp_fan1object(index)
                                SupCoolobject(SupCool_id).fan2object(index) = temp_fan2object(index)
                                SupCoolobject(SupCool_id).fan3object(index) = temp_fan3object(index)
                                SupCoolobject(SupCool_id).fan(index) = temp_fan(index)

                            Else
                                SupCoolobject(SupCool_id).status(index) = ip

                                SupCoolobject(SupCool_id).fanstatus(index) = ifan
                                SupCoolobject(SupCool_id).coilstatus(index) = ib
                                SupCoolobject(SupCool_id).statObject(index) = temp_statobject(index)
                                SupCoolobject(SupCool_id).coilObject(index) = temp_coilobject(index)
                                SupCoolobject(SupCool_id).fan1object(index) = temp_fan1object(index)
                                SupCoolobject(SupCool_id).fan2object(index) = temp_fan2object(index)
                                SupCoolobject(SupCool_id).fan3object(index) = temp_fan3object(index)
                                SupCoolobject(SupCool_id).cross_coilobject(index) = temp_coilobject_cross(index)
                                SupCoolobject(SupCool_id).cross_statobject(index) = temp_statobject_cross(index)
                                SupCoolobject(SupCool_id).fan(index) = ir
                            End If
                        Next
                        For index As Integer = vm To newNum - 1
                            SupCoolobject(SupCool_id).status(index) = sp_distbooleanstatus(0)
                            SupCoolobject(SupCool_id).fanstatus(index) = CBool(temp_distvalidstatus(0))
                            SupCoolobject(SupCool_id).coilstatus(index) = CBool(temp_distvaliddiff(0))
                            SupCoolobject(SupCool_id).statObject(index) = Nothing
                            SupCoolobject(SupCool_id).coilObject(index) = Nothing
                            SupCoolobject(SupCool_id).fan1object(index) = Nothing
                            SupCoolobject(SupCool_id).fan2object(index) = Nothing
                            SupCoolobject(SupCool_id).fan3object(index) = Nothing
                            SupCoolobject(SupCool_id).cross_coilobject(index) = Nothing
                            SupCoolobject(SupCool_id).cross_statobject(index) = Nothing
                            SupCoolobject(SupCool_id).fan(index) = temp_fan(0)
                        Next
                    Else
                        ReDim SupCoolobject(SupCool_id).status(newNum - 1)

                        ReDim SupCoolobject(SupCool_id).fanstatus(newNum - 1)
                        ReDim SupCoolobject(SupCool_id).coilstatus(newNum - 1)

                        ReDim SupCoolobject(SupCool_id).statObject(newNum - 1)
                        ReDim SupCoolobject(SupCool_id).coilObject(newNum - 1)
                        ReDim SupCoolobject(SupCool_id).cross_coilobject(newNum - 1)
                        ReDim SupCoolobject(SupCool_id).cross_statobject(newNum - 1)
                        ReDim SupCoolobject(SupCool_id).fan1object(newNum - 1)
                        ReDim SupCoolobject(SupCool_id).fan2object(newNum - 1)
                        ReDim SupCoolobject(SupCool_id).fan3object(newNum - 1)
                        ReDim SupCoolobject(SupCool_id).fan(newNum - 1)
                        For index As Integer = 0 To newNum - 1
                            If index <> indsarr Then
                                SupCoolobject(SupCool_id).status(index) = sp_distbooleanstatus(index)
                                SupCoolobject(SupCool_id).fanstatus(index) = CBool(temp_distvalidstatus(index))
                                SupCoolobject(SupCool_id).coilstatus(index) = CBool(temp_distvaliddiff(index))
                                SupCoolobject(SupCool_id).statObject(index) = temp_statobject(index)
                                SupCoolobject(SupCool_id).coilObject(index) = temp_coilobject(index)
                                SupCoolobject(SupCool_id).fan1object(index) = temp_fan1object(index)
                                SupCoolobject(SupCool_id).fan2object(index) = temp_fan2object(index)
                                SupCoolobject(SupCool_id).fan3object(index) = temp_fan3object(index)
                                SupCoolobject(SupCool_id).fan(index) = temp_fan(index)
                                SupCoolobject(SupCool_id).cross_coilobject(index) = temp_coilobject_cross(index)
                                SupCoolobject(SupCool_id).cross_statobject(index) = temp_statobject_cross(index)
                            Else
                                SupCoolobject(SupCool_id).status(index) = ip

                                SupCoolobject(SupCool_id).fanstatus(index) = ifan
                                SupCoolobject(SupCool_id).coilstatus(index) = ib
                                SupCoolobject(SupCool_id).statObject(index) = temp_statobject(index)
                                SupCoolobject(SupCool_id).coilObject(index) = temp_coilobject(index)
                                SupCoolobject(SupCool_id).fan1object(index) = temp_fan1object(index)
                                SupCoolobject(SupCool_id).fan2object(index) = temp_fan2object(index)
                                SupCoolobject(SupCool_id).fan3object(index) = temp_fan3object(index)
                                SupCoolobject(SupCool_id).fan(index) = ir
                                SupCoolobject(SupCool_id).cross_coilobject(index) = temp_coilobject_cross(index)
                                SupCoolobject(SupCool_id).cross_statobject(index) = temp_statobject_cross(index)
                            End If
                        Next
                        ' Graphics of units removed by a smaller count are deleted from the
                        ' surface. Their references were kept only in the local copies, so this is
                        ' the last point they can be reached.
                        For index As Integer = newNum To vm - 1
                            If Not temp_statobject(index) Is Nothing Then
                                DesignSurface1.DeleteObject(temp_statobject(index))
                            End If

                            If Not temp_fan1object(index) Is Nothing Then
                                DesignSurface1.DeleteObject(temp_fan1object(index))
                            End If
                            If Not temp_fan2object(index) Is Nothing Then
                                DesignSurface1.DeleteObject(temp_fan2object(index))
                            End If
                            If Not temp_fan3object(index) Is Nothing Then
                                DesignSurface1.DeleteObject(temp_fan3object(index))
                            End If

                            If Not temp_coilobject(index) Is Nothing Then
                                DesignSurface1.DeleteObject(temp_coilobject(index))
                            End If
                            If Not temp_coilobject_cross(index) Is Nothing Then
                                DesignSurface1.DeleteObject(temp_coilobject_cross(index))
                            End If
                            If Not temp_statobject_cross(index) Is Nothing Then
                                DesignSurface1.DeleteObject(temp_statobject_cross(index))
                            End If

                        Next index
                    End If
                    ' The cooler is rebuilt at the new position before indsarr is taken from
                    ' editSupindNum. The per-unit values read next therefore come from the rebuilt
                    ' object.
                    recentsupcoolupdate(spnewx, spnewy)
                    If editSupinds.Checked = True Then
                        indsarr = editSupindNum.SelectedIndex
                    End If

                    Dim oflowrt As Double
                    Dim oflowrtu As Integer
                    Dim otpd As Double
                    Dim otpdu As Integer
                    Dim ocsfly As Double
                    Dim ocsflyu As Integer
                    Dim ostpt As Double
                    Dim ostptu As Integer
                    Dim offy As Integer
                    Dim ocolspc As Integer
                    ' Values of the entry chosen by indsarr are read after the rebuild. They are
                    ' written back into that entry once the numeric arrays have been
                    ' re-dimensioned.
                    oflowrt = SupCoolobject(SupCool_id).flowRate(indsarr)
                    oflowrtu = SupCoolobject(SupCool_id).flowRateUnit(indsarr)
                    otpd = SupCoolobject(SupCool_id).tempDrop(indsarr)
                    otpdu = SupCoolobject(SupCool_id).tempDropUnit(indsarr)
                    ocsfly = SupCoolobject(SupCool_id).coolCap(indsarr)
                    ocsflyu = SupCoolobject(SupCool_id).coolCapUnit(indsarr)
                    ostpt = SupCoolobject(SupCool_id).supTemp(indsarr)
                    ostptu = SupCoolobject(SupCool_id).supTempUnit(indsarr)
                    offy = SupCoolobject(SupCool_id).freq(indsarr)
                    ocolspc = SupCoolobject(SupCool_id).coolSpec
                    ' Growing count. The numeric arrays and freq are re-dimensioned and refilled.
                    ' Old entries come from the snapshot, entry indsarr from the values just read,
                    ' and new entries copy entry 0.
                    If SupCoolobject(SupCool_id).num > vm Then
                        ReDim SupCoolobject(SupCool_id).flowRate(SupCoolobject(SupCool_id).num - 1)
                        ReDim SupCoolobject(SupCool_id).flowRateUnit(SupCoolobject(SupCool_id).num - 1)
                        ReDim SupCoolobject(SupCool_id).tempDrop(SupCoolobject(SupCool_id).num - 1)
                        ReDim SupCoolobject(SupCool_id).tempDropUnit(SupCoolobject(SupCool_id).num - 1)
                        ReDim SupCoolobject(SupCool_id).coolCap(SupCoolobject(SupCool_id).num - 1)
                        ReDim SupCoolobject(SupCool_id).coolCapUnit(SupCoolobject(SupCool_id).num - 1)
                        ReDim SupCoolobject(SupCool_id).supTemp(SupCoolobject(SupCool_id).num - 1)
                        ReDim SupCoolobject(SupCool_id).supTempUnit(SupCoolobject(SupCool_id).num - 1)
                        ReDim SupCoolobject(SupCool_id).freq(SupCoolobject(SupCool_id).num - 1)
                        For index As Integer = 0 To vm - 1
                            If index <> indsarr Then
                                SupCoolobject(SupCool_id).flowRate(index) = sp_distflowrate(index)
                                SupCoolobject(SupCool_id).flowRateUnit(index) = sp_distflowrateunit(index)
                                SupCoolobject(SupCool_id).tempDrop(index) = sp_distTempDrop(index)
                                SupCoolobject(SupCool_id).tempDropUnit(index) = sp_distTempDropunit(index)
                                SupCoolobject(SupCool_id).coolCap(index) = sp_distcoolinginput(index)
                                SupCoolobject(SupCool_id).coolCapUnit(index) = sp_distcoolinginputunit(index)
                                SupCoolobject(SupCool_id).supTemp(index) = sp_distSupTemp(index)
                                SupCoolobject(SupCool_id).supTempUnit(index) = sp_distsuptempunit(index)
                                SupCoolobject(SupCool_id).freq(index) = temp_freq(index)
                            Else
                                SupCoolobject(SupCool_id).flowRate(index) = oflowrt
                                SupCoolobject(SupCool_id).flowRateUnit(index) = oflowrtu
                                SupCoolobject(SupCool_id).tempDrop(index) = otpd
                                SupCoolobject(SupCool_id).tempDropUnit(index) = otpdu
                                SupCoolobject(SupCool_id).coolCap(index) = ocsfly
                                SupCoolobject(SupCool_id).coolCapUnit(index) = ocsflyu
                                SupCoolobject(SupCool_id).supTemp(index) = ostpt
                                SupCoolobject(SupCool_id).supTempUnit(index) = ostptu
                                SupCoolobject(SupCool_id).freq(index) = offy
                            End If
                        Next
                        For index As Integer = vm To SupCoolobject(SupCool_id).num - 1
                            SupCoolobject(SupCool_id).flowRate(index) = sp_distflowrate(0)
                            SupCoolobject(SupCool_id).flowRateUnit(index) = sp_distflowrateunit(0)
                            SupCoolobject(SupCool_id).tempDrop(index) = sp_distTempDrop(0)
                            SupCoolobject(SupCool_id).tempDropUnit(index) = sp_distTempDropunit(0)
                            SupCoolobject(SupCool_id).coolCap(index) = sp_distcoolinginput(0)
                            SupCoolobject(SupCool_id).coolCapUnit(index) = sp_distcoolinginputunit(0)
                            SupCoolobject(SupCool_id).supTemp(index) = sp_distSupTemp(0)
                            SupCoolobject(SupCool_id).supTempUnit(index) = sp_distsuptempunit(0)
                            SupCoolobject(SupCool_id).freq(index) = temp_freq(0)
                        Next
                    Else
                        ReDim SupCoolobject(SupCool_id).flowRate(SupCoolobject(SupCool_id).num - 1)
                        ReDim SupCoolobject(SupCool_id).flowRateUnit(SupCoolobject(SupCool_id).num - 1)
                        ReDim SupCoolobject(SupCool_id).tempDrop(SupCoolobject(SupCool_id).num - 1)
                        ReDim SupCoolobject(SupCool_id).tempDropUnit(SupCoolobject(SupCool_id).num - 1)
                        ReDim SupCoolobject(SupCool_id).coolCap(SupCoolobject(SupCool_id).num - 1)
                        ReDim SupCoolobject(SupCool_id).coolCapUnit(SupCoolobject(SupCool_id).num - 1)
                        ReDim SupCoolobject(SupCool_id).supTemp(SupCoolobject(SupCool_id).num - 1)
                        ReDim SupCoolobject(SupCool_id).supTempUnit(SupCoolobject(SupCool_id).num - 1)
                        ReDim SupCoolobject(SupCool_id).freq(SupCoolobject(SupCool_id).num - 1)

                        For index As Integer = 0 To SupCoolobject(SupCool_id).num - 1
                            If index <> indsarr Then
                                SupCoolobject(SupCool_id).flowRate(index) = sp_distflowrate(index)
                                SupCoolobject(SupCool_id).flowRateUnit(index) = sp_distflowrateunit(index)
                                SupCoolobject(SupCool_id).tempDrop(index) = sp_distTempDrop(index)
                                SupCoolobject(SupCool_id).tempDropUnit(index) = sp_distTempDropunit(index)
                                SupCoolobject(SupCool_id).coolCap(index) = sp_distcoolinginput(index)
                                SupCoolobject(SupCool_id).coolCapUnit(index) = sp_distcoolinginputunit(index)
                                SupCoolobject(SupCool_id).supTemp(index) = sp_distSupTemp(index)
                                SupCoolobject(SupCool_id).supTempUnit(index) = sp_distsuptempunit(index)
                                SupCoolobject(SupCool_id).freq(index) = temp_freq(index)
                            Else
                                SupCoolobject(SupCool_id).flowRate(index) = oflowrt
                                SupCoolobject(SupCool_id).flowRateUnit(index) = oflowrtu
                                SupCoolobject(SupCool_id).tempDrop(index) = otpd
                                SupCoolobject(SupCool_id).tempDropUnit(index) = otpdu
                                SupCoolobject(SupCool_id).coolCap(index) = ocsfly
                                SupCoolobject(SupCool_id).coolCapUnit(index) = ocsflyu
                                SupCoolobject(SupCool_id).supTemp(index) = ostpt
                                SupCoolobject(SupCool_id).supTempUnit(index) = ostptu
                                SupCoolobject(SupCool_id).freq(index) = offy
                            End If
                        Next
                    End If

                    ' The collision rectangle is placed at the new position with the rebuilt
                    ' cooler graphic's size.
                    Dim xs As Double
                    Dim ys As Double
                    xs = SupCoolobject(SupCool_id).SupCoolGraphicobject.Width

                    ys = SupCoolobject(SupCool_id).SupCoolGraphicobject.Height
                    vm = SupCoolobject(SupCool_id).num
                    Dim x_obj1 As RectangleGraphic
                    x_obj1 = New RectangleGraphic(spnewx, spnewy, xs, ys)
                    x_obj1.LineWidth = line_width / 5
                    x_obj1.LineColor = System.Drawing.Color.Black

                    Dim selectionobject As GraphicObject

                    selectionobject = x_obj1

                    Pat.Reset()
                    Pat.AddRectangle(New Rectangle( _
                                    CInt(selectionobject.X), _
                                    CInt(selectionobject.Y), _
                                    CInt(selectionobject.Width), _
                                    CInt(selectionobject.Height)))

                    Dim reg As New Region(Pat)
                    Dim minh As Double
                    Dim maxh As Double
                    minh = 0
                    ' maxh is the cooler's top in feet. XDV adds a fixed 1.16 and XDO a fixed
                    ' 1.875 to the start height. The Difference make adds its own typed height
                    ' instead.
                    If SupCoolobject(SupCool_id).make = SupCoolList.XDV Then
                        maxh = returntofeetindex(CDbl(editXDVStartY.Text), editXDVStartYunit.SelectedIndex) + 1.16
                    ElseIf SupCoolobject(SupCool_id).make = SupCoolList.XDO Then
                        maxh = returntofeetindex(CDbl(editXDOStartY.Text), editXDOStartYunit.SelectedIndex) + 1.875
                    Else
                        maxh = returntofeetindex(CDbl(editDiffStartY.Text), editDiffStartYunit.SelectedIndex) _
                                                          + returntofeetindex(CDbl(editDiffHgh.Text), editDiffHghunit.SelectedIndex)
                    End If
                    Dim w As Double
                    w = returnToFeet(objRoom.RoomHeight, objRoom.RoomHUnit)
                    ' For the XDO make, the return plenum height is added to the room height, so
                    ' its top may extend above the room ceiling by that amount.
                    If SupCoolobject(SupCool_id).make = SupCoolList.XDO Then
                        w += returntofeetindex(objRoom.RetPlenumhtinput, objRoom.RetPlenumhtunit)
                    End If

                    ' Enters the check branch when intersect reports True or the top is above w by
                    ' more than one part in ten thousand. With w = 10 and maxh = 10.5, 1 - 10 /
                    ' 10.5 = 0.048, so the branch is taken. The change is kept only with out_room
                    ' True, the height within limits and a footprint no larger than the room.
                    If intersect(reg, -1, -1, -1, -1, -1, -1, -1, SupCool_id, create_intersect) Or (1 - w / maxh) > 0.0001 Then

                        If out_room = True And (1 - w / maxh) <= 0.0001 _
                        And SupCoolobject(SupCool_id).SupCoolGraphicobject.Width <= roomGraphicobject.Width _
                       And SupCoolobject(SupCool_id).SupCoolGraphicobject.Height <= roomGraphicobject.Height Then

                            placeInRoom()
                        Else
                            ' Reject branch. The position is rebuilt from the saved start x and z
                            ' with their saved units.
                            MsgBox("Object is either out of Room or intersecting with other objects, hence retaining the old object", MsgBoxStyle.Information)
                            spnewx = returntofeetindex(xdvosxsave, xdvosxunitsave) * convertGraphLength + Origin_x
                            spnewy = returntofeetindex(xdvoszsave, xdvoszunitsave) * convertGraphLength + Origin_y
                            ' Which fields are written back is chosen from the saved make.
                            If msavw = 0 Or msavw = 1 Then
                                ' Make 0 restores the editXDV controls and make 1 the editXDO
                                ' controls. Both receive the saved start y, which was only read
                                ' from the object for the XDO make.
                                If msavw = 0 Then
                                    editXDVStartXunit.SelectedIndex = xdvosxunitsave
                                    editXDVStartZunit.SelectedIndex = xdvoszunitsave
                                    editXDVStartYunit.SelectedIndex = xdoosyunitsave
                                    editXDVStartX.Text = xdvosxsave
                                    editXDVStartZ.Text = xdvoszsave
                                    editXDVStartY.Text = xdoosysave
                                Else
                                    editXDOStartXunit.SelectedIndex = xdvosxunitsave
                                    editXDOStartZunit.SelectedIndex = xdvoszunitsave
                                    editXDOStartYunit.SelectedIndex = xdoosyunitsave
                                    editXDOStartX.Text = xdvosxsave
                                    editXDOStartZ.Text = xdvoszsave
                                    editXDOStartY.Text = xdoosysave
                                End If
                            Else
                                editDiffStartXunit.SelectedIndex = xdvosxunitsave
                                editDiffStartZunit.SelectedIndex = xdvoszunitsave
                                editDiffStartYunit.SelectedIndex = xdoosyunitsave
                                editDiffLenunit.SelectedIndex = difflunitsave
                                editDiffWidunit.SelectedIndex = diffwunitsav
                                editDiffHghunit.SelectedIndex = diffhunitsave
                                editDiffStartX.Text = xdvosxsave
                                editDiffStartZ.Text = xdvoszsave
                                editDiffStartY.Text = xdoosysave
                                editDiffLen.Text = difflensave
                                editDiffWid.Text = diffwidsave
                                editDiffHgh.Text = diffhghsave
                            End If

                            ' Alignment, flow direction, colour, the previous cooling spec and the
                            ' saved count are restored for every make.
                            editSupAlign.SelectedIndex = algsave
                            editSupFlowDir.SelectedIndex = flwdrsave
                            editSupColor.BackColor = colorsave
                            editSupCoolSpec.SelectedIndex = sp_previouscoolspec
                            editSupNum.Text = nmsave
                            ' Graphics of units added by the rejected count, from nmsave up to the
                            ' current count, are removed before the cooler is rebuilt with the
                            ' restored count.
                            For i As Integer = nmsave To SupCoolobject(SupCool_id).num - 1
                                If Not SupCoolobject(SupCool_id).statObject(i) Is Nothing Then
                                    DesignSurface1.DeleteObject(SupCoolobject(SupCool_id).statObject(i))
                                End If
                                If Not SupCoolobject(SupCool_id).cross_statobject(i) Is Nothing Then
                                    DesignSurface1.DeleteObject(SupCoolobject(SupCool_id).cross_statobject(i))
                                End If
                                If Not SupCoolobject(SupCool_id).cross_coilobject(i) Is Nothing Then
                                    DesignSurface1.DeleteObject(SupCoolobject(SupCool_id).cross_coilobject(i))
                                End If
                                If Not SupCoolobject(SupCool_id).coilObject(i) Is Nothing Then
                                    DesignSurface1.DeleteObject(SupCoolobject(SupCool_id).coilObject(i))
                                End If
                                If Not SupCoolobject(SupCool_id).fan1object(i) Is Nothing Then
                                    DesignSurface1.DeleteObject(SupCoolobject(SupCool_id).fan1object(i))
                                End If
                                If Not SupCoolobject(SupCool_id).fan2object(i) Is Nothing Then
                                    DesignSurface1.DeleteObject(SupCoolobject(SupCool_id).fan2object(i))
                                End If
                                If Not SupCoolobject(SupCool_id).fan3object(i) Is Nothing Then
                                    DesignSurface1.DeleteObject(SupCoolobject(SupCool_id).fan3object(i))
                                End If
                            Next i
                            recentsupcoolupdate(spnewx, spnewy)
                            vm = SupCoolobject(SupCool_id).num
                            ' The numeric arrays are re-dimensioned to the count after the rebuild
                            ' and refilled from the snapshot. The snapshot has the old count, so
                            ' this relies on the rebuild having returned the count to nmsave.
                            ReDim SupCoolobject(SupCool_id).flowRate(vm - 1)
                            ReDim SupCoolobject(SupCool_id).flowRateUnit(vm - 1)
                            ReDim SupCoolobject(SupCool_id).tempDrop(vm - 1)
                            ReDim SupCoolobject(SupCool_id).tempDropUnit(vm - 1)
                            ReDim SupCoolobject(SupCool_id).coolCap(vm - 1)
                            ReDim SupCoolobject(SupCool_id).coolCapUnit(vm - 1)
                            ReDim SupCoolobject(SupCool_id).supTemp(vm - 1)
                            ReDim SupCoolobject(SupCool_id).supTempUnit(vm - 1)
                            For index As Integer = 0 To SupCoolobject(SupCool_id).num - 1

                                SupCoolobject(SupCool_id).flowRateUnit(index) = sp_distflowrateunit(index)
                                SupCoolobject(SupCool_id).flowRate(index) = sp_distflowrate(index)
                                SupCoolobject(SupCool_id).tempDrop(index) = sp_distTempDrop(index)
                                SupCoolobject(SupCool_id).tempDropUnit(index) = sp_distTempDropunit(index)
                                SupCoolobject(SupCool_id).coolCap(index) = sp_distcoolinginput(index)
                                SupCoolobject(SupCool_id).coolCapUnit(index) = sp_distcoolinginputunit(index)
                                SupCoolobject(SupCool_id).supTemp(index) = sp_distSupTemp(index)
                                SupCoolobject(SupCool_id).supTempUnit(index) = sp_distsuptempunit(index)

                            Next

                            xs = SupCoolobject(SupCool_id).SupCoolGraphicobject.Width
                            ys = SupCoolobject(SupCool_id).SupCoolGraphicobject.Height

                            x_obj1 = New RectangleGraphic(spnewx, spnewy, xs, ys)
                            x_obj1.LineColor = System.Drawing.Color.Black
                            x_obj1.LineWidth = line_width / 5
                        End If
                    Else
                        ' No conflict. The editor is refreshed and the unit selector kept on the
                        ' edited entry.
                        editSupCoolUpdate()
                        editSupindNum.SelectedIndex = indsarr

                    End If
                    reg.Dispose()
                End If

            Case 3
                If DesignSurface1.SelectedObject IsNot Nothing Then
                    ' Snapshot of the tile's position, count, alignment and colour, and of each
                    ' tile's open area, make, model, adaptive flag, rack name and sensor height,
                    ' all sized from the stored count.
                    Dim zdsave As Double
                    Dim zuntsave As Integer
                    Dim xdsave As Double
                    Dim xuntsave As Integer
                    Dim numsave1 As Integer
                    Dim indsave2bool As Boolean
                    Dim indsave2 As Integer
                    Dim alignsave As Integer
                    Dim z_num As Integer
                    Dim colorsave As Color

                    zdsave = tileobject(Tile_id).zdist
                    zuntsave = tileobject(Tile_id).zunit
                    xdsave = tileobject(Tile_id).xdist
                    xuntsave = tileobject(Tile_id).xunit
                    numsave1 = tileobject(Tile_id).num
                    indsave2bool = tileobject(Tile_id).inds
                    If indsave2bool = True Then
                        indsave2 = editTileNumber.SelectedIndex
                    End If
                    alignsave = tileobject(Tile_id).align
                    z_num = tileobject(Tile_id).num
                    colorsave = tileobject(Tile_id).color
                    Dim vOpenArea(z_num - 1) As Double
                    Dim vOpenAreaunit(z_num - 1) As Integer
                    Dim vtileMake(z_num - 1) As String
                    Dim vtileModel(z_num - 1) As String
                    Dim oAdaptiveTileFlag(z_num - 1) As Integer
                    Dim bRackName(z_num - 1) As String
                    Dim bSensorHeight(z_num - 1) As Double
                    Dim SensorHghunit(z_num - 1) As Integer
                    For index As Integer = 0 To z_num - 1
                        vOpenArea(index) = tileobject(Tile_id).perOpenArea(index)
                        vOpenAreaunit(index) = tileobject(Tile_id).perOpenAreaUnit(index)
                        vtileMake(index) = tileobject(Tile_id).tileMake(index)
                        vtileModel(index) = tileobject(Tile_id).tileModel(index)
                        oAdaptiveTileFlag(index) = tileobject(Tile_id).AdaptiveTileFlag(index)
                        bRackName(index) = tileobject(Tile_id).RackName(index)
                        bSensorHeight(index) = tileobject(Tile_id).SensorHeight(index)
                        SensorHghunit(index) = tileobject(Tile_id).SensorHghUnit(index)
                    Next
                    ' The name check comes after the snapshot and before the position and count
                    ' checks. Tile sizes are not validated in this branch.
                    If Not changeTileName1() Then Exit Sub

                    If CDbl(editTileXDistInput.Text) < 0 Then
                        MsgBox("The input value for X Position of a Tile can not be negative", MsgBoxStyle.Information)
                        editTileUpdate()
                        Exit Sub
                    End If
                    If CDbl(editTileZDistInput.Text) < 0 Then
                        MsgBox("The input value for Z Position of a Tile can not be negative", MsgBoxStyle.Information)
                        editTileUpdate()
                        Exit Sub
                    End If
                    If CDbl(editTileNum.Text) <= 0 Then
                        MsgBox("Number of Tiles can not be less than or equal to 0", MsgBoxStyle.Information)
                        editTileUpdate()
                        Exit Sub
                    End If
                    Dim xtls As Double
                    Dim ztls As Double

                    ' Positions are taken into feet relative to sdx and sdz, which are added back
                    ' when the surface coordinates are built below.
                    xtls = returntofeetindex(CDbl(editTileXDistInput.Text), editTileXDistUnit.SelectedIndex) - sdx / convertGraphLength
                    ztls = returntofeetindex(CDbl(editTileZDistInput.Text), editTileZDistUnit.SelectedIndex) - sdz / convertGraphLength

                    ' With snapping on, the grid offset OFF_X and OFF_Z is removed, each
                    ' coordinate is rounded to the nearest multiple of TILE_SIZE, and the offset
                    ' is added back. With TILE_SIZE = 2 and xtls = 5.3, 5.3 Mod 2 = 1.3, which is
                    ' not below 1, so xtls becomes 5.3 + 0.7 = 6. xtls = 4.7 gives a remainder of
                    ' 0.7 and becomes 4.
                    If DO_TILE_SNAP = True Then
                        xtls -= OFF_X / convertGraphLength
                        ztls -= OFF_Z / convertGraphLength
                        ' For tile sizes below 2, both the shared TILE_SIZE and the positions are
                        ' converted into unit index 3 before rounding, then converted back.
                        ' TILE_SIZE is changed in place and restored only at the end of this
                        ' branch, so nothing between may leave the method.
                        If TILE_SIZE < 2 Then
                            TILE_SIZE = returnUsingUnit(TILE_SIZE, 3)
                            If returnUsingUnit(xtls, 3) Mod TILE_SIZE <> 0 Then
                                xtls = returnUsingUnit(xtls, 3)
                                If xtls Mod TILE_SIZE < TILE_SIZE / 2 Then
                                    xtls -= xtls Mod TILE_SIZE
                                Else
                                    xtls += TILE_SIZE - (xtls Mod TILE_SIZE)
                                End If
                                xtls = returntofeetindex(xtls, 3)
                            End If
                            If returnUsingUnit(ztls, 3) Mod TILE_SIZE <> 0 Then
                                ztls = returnUsingUnit(ztls, 3)
                                If ztls Mod TILE_SIZE < TILE_SIZE / 2 Then
                                    ztls -= ztls Mod TILE_SIZE
                                Else
                                    ztls += TILE_SIZE - (ztls Mod TILE_SIZE)
                                End If
                                ztls = returntofeetindex(ztls, 3)
                            End If
                            TILE_SIZE = returntofeetindex(TILE_SIZE, 3)
                        Else
                            ' Tile sizes of 2 or more are rounded directly in feet, and exact
                            ' multiples are left unchanged.
                            If xtls Mod TILE_SIZE <> 0 Then
                                If xtls Mod TILE_SIZE < TILE_SIZE / 2 Then
                                    xtls -= xtls Mod TILE_SIZE
                                Else
                                    xtls += TILE_SIZE - (xtls Mod TILE_SIZE)
                                End If
                            End If

                            If ztls Mod TILE_SIZE <> 0 Then
                                If ztls Mod TILE_SIZE < TILE_SIZE / 2 Then
                                    ztls -= ztls Mod TILE_SIZE
                                Else
                                    ztls += TILE_SIZE - (ztls Mod TILE_SIZE)
                                End If
                            End If
                        End If
                        xtls += OFF_X / convertGraphLength
                        ztls += OFF_Z / convertGraphLength
                    End If

                    Dim newtilex As Double
                    Dim newtiley As Double
                    ' Converts back to surface coordinates, adding the origin and the sdx and sdz
                    ' shift removed above, and rebuilds the tiles there.
                    newtilex = xtls * convertGraphLength + Origin_x + sdx
                    newtiley = ztls * convertGraphLength + Origin_y + sdz
                    recenttileupdate(newtilex, newtiley)

                    ' newNum is the tile picked in editTileNumber when individual editing is on,
                    ' and 0 otherwise. Its values are read after the rebuild and written back into
                    ' that slot.
                    Dim newNum As Integer
                    If editindividualtile.Checked = True Then
                        newNum = editTileNumber.SelectedIndex
                    End If

                    Dim dOpenArea As Double
                    Dim dOpenAreaunit As Integer
                    Dim dtileMake As String
                    Dim dtileModel As String
                    Dim dAdaptiveTileFlag As Integer
                    Dim dRackName As String
                    Dim dSensorHeight As Double
                    Dim dSensorHghunit As Integer
                    dOpenArea = tileobject(Tile_id).perOpenArea(newNum)
                    dOpenAreaunit = tileobject(Tile_id).perOpenAreaUnit(newNum)
                    dtileMake = tileobject(Tile_id).tileMake(newNum)
                    dtileModel = tileobject(Tile_id).tileModel(newNum)
                    dAdaptiveTileFlag = tileobject(Tile_id).AdaptiveTileFlag(newNum)
                    dRackName = tileobject(Tile_id).RackName(newNum)
                    dSensorHeight = tileobject(Tile_id).SensorHeight(newNum)
                    dSensorHghunit = tileobject(Tile_id).SensorHghUnit(newNum)
                    ' Growing count. The eight per-tile arrays are re-dimensioned and refilled:
                    ' old tiles from the snapshot, tile newNum from the values just read. New
                    ' tiles copy only the open area, its unit, make and model of tile 0. Their
                    ' adaptive flag, rack name and sensor height keep the defaults of a fresh
                    ' array.
                    If tileobject(Tile_id).num > z_num Then
                        ReDim tileobject(Tile_id).perOpenArea(tileobject(Tile_id).num - 1)
                        ReDim tileobject(Tile_id).perOpenAreaUnit(tileobject(Tile_id).num - 1)
                        ReDim tileobject(Tile_id).tileMake(tileobject(Tile_id).num - 1)
                        ReDim tileobject(Tile_id).tileModel(tileobject(Tile_id).num - 1)
                        ReDim tileobject(Tile_id).AdaptiveTileFlag(tileobject(Tile_id).num - 1)
                        ReDim tileobject(Tile_id).RackName(tileobject(Tile_id).num - 1)
                        ReDim tileobject(Tile_id).SensorHeight(tileobject(Tile_id).num - 1)
                        ReDim tileobject(Tile_id).SensorHghUnit(tileobject(Tile_id).num - 1)
                        For index As Integer = 0 To z_num - 1
                            If index <> newNum Then
                                tileobject(Tile_id).perOpenArea(index) = vOpenArea(index)
                                tileobject(Tile_id).perOpenAreaUnit(index) = vOpenAreaunit(index)
                                tileobject(Tile_id).tileMake(index) = vtileMake(index)
                                tileobject(Tile_id).tileModel(index) = vtileModel(index)
                                tileobject(Tile_id).AdaptiveTileFlag(index) = oAdaptiveTileFlag(index)
                                tileobject(Tile_id).RackName(index) = bRackName(index)
                                tileobject(Tile_id).SensorHeight(index) = bSensorHeight(index)
                                tileobject(Tile_id).SensorHghUnit(index) = SensorHghunit(index)
                            Else
                                tileobject(Tile_id).perOpenArea(index) = dOpenArea
                                tileobject(Tile_id).perOpenAreaUnit(index) = dOpenAreaunit
                                tileobject(Tile_id).tileMake(index) = dtileMake
                                tileobject(Tile_id).tileModel(index) = dtileModel
                                tileobject(Tile_id).AdaptiveTileFlag(index) = dAdaptiveTileFlag
                                tileobject(Tile_id).RackName(index) = dRackName
                                tileobject(Tile_id).SensorHeight(index) = dSensorHeight
                                tileobject(Tile_id).SensorHghUnit(index) = dSensorHghunit
                            End If
                        Next
                        For index As Integer = z_num To tileobject(Tile_id).num - 1
                            tileobject(Tile_id).perOpenArea(index) = vOpenArea(0)
                            tileobject(Tile_id).perOpenAreaUnit(index) = vOpenAreaunit(0)
                            tileobject(Tile_id).tileMake(index) = vtileMake(0)
                            tileobject(Tile_id).tileModel(index) = vtileModel(0)
                        Next
                    Else
                        ReDim tileobject(Tile_id).perOpenArea(tileobject(Tile_id).num - 1)
                        ReDim tileobject(Tile_id).perOpenAreaUnit(tileobject(Tile_id).num - 1)
                        ReDim tileobject(Tile_id).tileMake(tileobject(Tile_id).num - 1)
                        ReDim tileobject(Tile_id).tileModel(tileobject(Tile_id).num - 1)
                        ReDim tileobject(Tile_id).AdaptiveTileFlag(tileobject(Tile_id).num - 1)
                        ReDim tileobject(Tile_id).RackName(tileobject(Tile_id).num - 1)
                        ReDim tileobject(Tile_id).SensorHeight(tileobject(Tile_id).num - 1)
                        ReDim tileobject(Tile_id).SensorHghUnit(tileobject(Tile_id).num - 1)
                        For index As Integer = 0 To tileobject(Tile_id).num - 1
                            If index <> newNum Then
                                tileobject(Tile_id).perOpenArea(index) = vOpenArea(index)
                                tileobject(Tile_id).perOpenAreaUnit(index) = vOpenAreaunit(index)
                                tileobject(Tile_id).tileMake(index) = vtileMake(index)
                                tileobject(Tile_id).tileModel(index) = vtileModel(index)
                                tileobject(Tile_id).AdaptiveTileFlag(index) = oAdaptiveTileFlag(index)
                                tileobject(Tile_id).RackName(index) = bRackName(index)
                                tileobject(Tile_id).SensorHeight(index) = bSensorHeight(index)
                                tileobject(Tile_id).SensorHghUnit(index) = SensorHghunit(index)
                            Else
                                tileobject(Tile_id).perOpenArea(index) = dOpenArea
                                tileobject(Tile_id).perOpenAreaUnit(index) = dOpenAreaunit
                                tileobject(Tile_id).tileMake(index) = dtileMake
                                tileobject(Tile_id).tileModel(index) = dtileModel
                                tileobject(Tile_id).AdaptiveTileFlag(index) = dAdaptiveTileFlag
                                tileobject(Tile_id).RackName(index) = dRackName
                                tileobject(Tile_id).SensorHeight(index) = dSensorHeight
                                tileobject(Tile_id).SensorHghUnit(index) = dSensorHghunit
                            End If
                        Next
                    End If
                    Dim xs As Double
                    Dim ys As Double
                    Dim selectionobject As GraphicObject
                    xs = tileobject(Tile_id).tileGraphicobject.Width
                    ys = tileobject(Tile_id).tileGraphicobject.Height

                    Dim x_obj1 As RectangleGraphic
                    x_obj1 = New RectangleGraphic(newtilex, newtiley, xs, ys)
                    x_obj1.LineWidth = line_width / 5
                    x_obj1.LineColor = System.Drawing.Color.Black

                    selectionobject = x_obj1

                    ' The path rectangle is one unit narrower and shorter than the tile. A tile
                    ' that only shares an edge with a neighbour therefore does not overlap it.
                    Pat.Reset()
                    Pat.AddRectangle(New Rectangle( _
                                  CInt(selectionobject.X), _
                                  CInt(selectionobject.Y), _
                                  CInt(selectionobject.Width - 1), _
                                  CInt(selectionobject.Height - 1)))

                    Dim reg As New Region(Pat)

                    ' Tiles have no height test. Only intersect, out_room and the footprint
                    ' compared with the room graphic decide the outcome.
                    If intersect(reg, -1, -1, -1, -1, Tile_id, -1, -1, -1, create_intersect) Then

                        If out_room = True And tileobject(Tile_id).tileGraphicobject.Width <= roomGraphicobject.Width _
                            And tileobject(Tile_id).tileGraphicobject.Height <= roomGraphicobject.Height Then

                            placeInRoom()

                        Else
                            MsgBox("Object is either out of Room or intersecting with other objects, hence retaining the old object", MsgBoxStyle.Information)
                            ' Reject branch. Position, units, alignment, colour and count are
                            ' restored, the tiles are rebuilt at the saved position, and all
                            ' per-tile arrays are refilled from the snapshot.
                            newtilex = returntofeetindex(xdsave, xuntsave) * convertGraphLength + Origin_x
                            newtiley = returntofeetindex(zdsave, zuntsave) * convertGraphLength + Origin_y

                            editTileZDistUnit.SelectedIndex = zuntsave
                            editTileXDistUnit.SelectedIndex = xuntsave
                            editTileZDistInput.Text = zdsave
                            editTileXDistInput.Text = xdsave
                            editTileAlign.SelectedIndex = alignsave
                            editTileColor.BackColor = colorsave
                            editTileNum.Text = numsave1
                            recenttileupdate(newtilex, newtiley)
                            ' Four arrays are re-dimensioned to the saved count and four to the
                            ' count after the rebuild. The loop fills the saved count of entries
                            ' in all eight, so this relies on the rebuild restoring the count.
                            ReDim tileobject(Tile_id).perOpenArea(z_num - 1)
                            ReDim tileobject(Tile_id).perOpenAreaUnit(z_num - 1)
                            ReDim tileobject(Tile_id).tileMake(z_num - 1)
                            ReDim tileobject(Tile_id).tileModel(z_num - 1)
                            ReDim tileobject(Tile_id).AdaptiveTileFlag(tileobject(Tile_id).num - 1)
                            ReDim tileobject(Tile_id).RackName(tileobject(Tile_id).num - 1)
                            ReDim tileobject(Tile_id).SensorHeight(tileobject(Tile_id).num - 1)
                            ReDim tileobject(Tile_id).SensorHghUnit(tileobject(Tile_id).num - 1)
                            For index As Integer = 0 To z_num - 1
                                tileobject(Tile_id).perOpenArea(index) = vOpenArea(index)
                                tileobject(Tile_id).perOpenAreaUnit(index) = vOpenAreaunit(index)
                                tileobject(Tile_id).tileMake(index) = vtileMake(index)
                                tileobject(Tile_id).tileModel(index) = vtileModel(index)
                                tileobject(Tile_id).AdaptiveTileFlag(index) = oAdaptiveTileFlag(index)
                                tileobject(Tile_id).RackName(index) = bRackName(index)
                                tileobject(Tile_id).SensorHeight(index) = bSensorHeight(index)
                                tileobject(Tile_id).SensorHghUnit(index) = SensorHghunit(index)
                            Next
                            xs = tileobject(Tile_id).tileGraphicobject.Width
                            ys = tileobject(Tile_id).tileGraphicobject.Height
                            x_obj1 = New RectangleGraphic(newtilex, newtiley, xs, ys)
                            x_obj1.LineColor = System.Drawing.Color.Black
                            x_obj1.LineWidth = line_width / 5
                            editTileUpdate()
                            editTileNumber.SelectedIndex = indsave2
                        End If

                    End If
                    reg.Dispose()
                    ' These two lines run on every path that reaches them, so the tile selector
                    ' ends on newNum even after the reject branch has set it to the saved index.
                    editTileUpdate()
                    editTileNumber.SelectedIndex = newNum

                End If

            Case 7
                If DesignSurface1.SelectedObject IsNot Nothing Then
                    ' Snapshot of the grille's position, size, units, count, alignment, colour and
                    ' open area, written back by the reject branch.
                    Dim zdsave As Double
                    Dim zuntsave As Integer
                    Dim xdsave As Double
                    Dim xuntsave As Integer
                    Dim lensave As Double
                    Dim widsave As Double
                    Dim lunitsave As Integer
                    Dim wunitsave As Integer
                    Dim numsave As Integer
                    Dim algnsave As Integer
                    Dim cnumsave As Integer
                    Dim colorsave As Color
                    Dim oparsave As Double
                    Dim oparunitsave As Integer
                    zdsave = grilobject(Gril_id).zdist
                    zuntsave = grilobject(Gril_id).zunit
                    xdsave = grilobject(Gril_id).xdist
                    xuntsave = grilobject(Gril_id).xunit
                    lensave = grilobject(Gril_id).len
                    lunitsave = grilobject(Gril_id).lunit
                    widsave = grilobject(Gril_id).wid
                    wunitsave = grilobject(Gril_id).wunit
                    numsave = grilobject(Gril_id).num
                    algnsave = grilobject(Gril_id).align
                    cnumsave = grilobject(Gril_id).num
                    colorsave = grilobject(Gril_id).color
                    oparsave = grilobject(Gril_id).perOpenArea
                    oparunitsave = grilobject(Gril_id).perOpenAreaUnit
                    If Not changeGrilName1() Then Exit Sub

                    ' Grille positions must be non-negative. Size and open area are not validated
                    ' here.
                    If CDbl(editGrilStartX.Text) < 0 Then
                        MsgBox("The input value for X Position of a Grill can not be negative", MsgBoxStyle.Information)
                        editGrilUpdate()
                        Exit Sub
                    End If
                    If CDbl(editGrilStartZ.Text) < 0 Then
                        MsgBox("The input value for Z Position of a Grill can not be negative", MsgBoxStyle.Information)
                        editGrilUpdate()
                        Exit Sub
                    End If
                    ' snapTheGril runs before the editor positions are read, so the new position
                    ' comes from the snapped values.
                    snapTheGril()
                    Dim cx As Double
                    Dim cz As Double
                    Dim zsn As Double
                    Dim xsn As Double
                    ' The position is taken into feet relative to sdx and sdz, then turned into
                    ' surface coordinates with the origin and the same shift added back, so sdx
                    ' and sdz cancel. With 2 ft, convertGraphLength = 20, Origin_x = 50 and sdx =
                    ' 10: cx = 2 - 0.5 = 1.5 and xsn = 1.5 * 20 + 50 + 10 = 90.
                    cx = returntofeetindex(CDbl(editGrilStartX.Text), editGrilStartXunit.SelectedIndex) - sdx / convertGraphLength
                    cz = returntofeetindex(CDbl(editGrilStartZ.Text), editGrilStartZunit.SelectedIndex) - sdz / convertGraphLength
                    xsn = cx * convertGraphLength + Origin_x + sdx
                    zsn = cz * convertGraphLength + Origin_y + sdz
                    recentgrilupdate(xsn, zsn)
                    Dim nperOpenArea As Double
                    Dim nperOpenAreaunit As Integer
                    nperOpenArea = grilobject(Gril_id).perOpenArea
                    nperOpenAreaunit = grilobject(Gril_id).perOpenAreaUnit

                    Dim selectionObject As GraphicObject

                    Dim p_wid As Double
                    Dim p_hgh As Double
                    p_wid = grilobject(Gril_id).grilGraphicobject.Width
                    p_hgh = grilobject(Gril_id).grilGraphicobject.Height
                    Dim x_obj1 As RectangleGraphic
                    x_obj1 = New RectangleGraphic(xsn, zsn, p_wid, p_hgh)
                    x_obj1.LineWidth = line_width / 5
                    x_obj1.LineColor = System.Drawing.Color.Black

                    selectionObject = x_obj1

                    ' As with tiles, the path rectangle is one unit smaller than the grille, so
                    ' grilles that only touch along an edge are not counted as overlapping.
                    Pat.Reset()
                    Pat.AddRectangle(New Rectangle( _
                                    CInt(selectionObject.X), _
                                    CInt(selectionObject.Y), _
                                    CInt(selectionObject.Width - 1), _
                                    CInt(selectionObject.Height - 1)))

                    Dim reg As New Region(Pat)

                    ' Grilles have no height test. The outcome depends only on intersect, out_room
                    ' and the footprint.
                    If intersect(reg, -1, -1, -1, -1, -1, -1, Gril_id, -1, create_intersect) Then

                        If out_room = True And grilobject(Gril_id).grilGraphicobject.Width <= roomGraphicobject.Width _
                                     And grilobject(Gril_id).grilGraphicobject.Height <= roomGraphicobject.Height Then

                            placeInRoom()
                        Else
                            ' Reject branch. Position, size, units and colour are written back and
                            ' the grille is rebuilt at the saved position.
                            MsgBox("Object is either out of Room or intersecting with other objects, hence retaining the old object", MsgBoxStyle.Information)
                            xsn = returntofeetindex(xdsave, xuntsave) * convertGraphLength + Origin_x
                            zsn = returntofeetindex(zdsave, zuntsave) * convertGraphLength + Origin_y
                            editGrilStartZunit.SelectedIndex = zuntsave
                            editGrilStartXunit.SelectedIndex = xuntsave
                            editGrilStartZ.Text = zdsave
                            editGrilStartX.Text = xdsave
                            editGrillunit.SelectedIndex = lunitsave
                            editGrilwunit.SelectedIndex = wunitsave
                            editGrilLen.Text = lensave
                            editGrilWid.Text = widsave
                            editGrilColor.BackColor = colorsave
                            recentgrilupdate(xsn, zsn)
                            ' The open area is restored directly on the object after the rebuild,
                            ' not through the editor.
                            grilobject(Gril_id).perOpenArea = oparsave
                            grilobject(Gril_id).perOpenAreaUnit = oparunitsave
                            p_wid = grilobject(Gril_id).grilGraphicobject.Width
                            p_hgh = grilobject(Gril_id).grilGraphicobject.Height
                            x_obj1 = New RectangleGraphic(xsn, zsn, p_wid, p_hgh)
                            x_obj1.LineColor = System.Drawing.Color.Black
                            x_obj1.LineWidth = line_width / 5
                            editGrilUpdate()

                        End If
                    End If
                    reg.Dispose()
                    ' The editor is refreshed on every path after the region is disposed.
                    editGrilUpdate()

                End If

            Case 6
                If DesignSurface1.SelectedObject IsNot Nothing Then
                    ' Snapshot of the cable cutout's position, size, open value, their units and
                    ' colour, written back by the reject branch.
                    Dim zsave As Double
                    Dim zunitsave As Integer
                    Dim xsave As Double
                    Dim xunitsave As Integer
                    Dim lensav As Double
                    Dim widsave As Double
                    Dim lensavunit As Integer
                    Dim widsaveunit As Integer
                    Dim opensave As Double
                    Dim opensaveunit As Integer
                    Dim colorsave As Color
                    zsave = cableObject(Cable_id).z
                    zunitsave = cableObject(Cable_id).zunit
                    xsave = cableObject(Cable_id).x
                    xunitsave = cableObject(Cable_id).xunit
                    lensav = cableObject(Cable_id).len
                    widsave = cableObject(Cable_id).wid
                    lensavunit = cableObject(Cable_id).lenunit
                    widsaveunit = cableObject(Cable_id).widunit
                    opensave = cableObject(Cable_id).open
                    opensaveunit = cableObject(Cable_id).openunit
                    colorsave = cableObject(Cable_id).clr
                    If Not changeCableName1() Then Exit Sub

                    ' Positions must be non-negative and length and width strictly positive. The
                    ' open value is not validated.
                    If CDbl(editCableXDist.Text) < 0 Then
                        MsgBox("X Position of a Cable Cutout can not be negative.", MsgBoxStyle.Information, "CoolSim")
                        editcableUpdate()
                        Exit Sub
                    End If
                    If CDbl(editCableZDist.Text) < 0 Then
                        MsgBox("Z Position of a Cable Cutout can not be negative.", MsgBoxStyle.Information, "CoolSim")
                        editcableUpdate()
                        Exit Sub
                    End If

                    If CDbl(editCableLen.Text) <= 0 Then
                        MsgBox("Length of a Cable Cutout can not be less than or equal to 0.", MsgBoxStyle.Information, "CoolSim")
                        editcableUpdate()
                        Exit Sub
                    End If
                    If CDbl(editCableWid.Text) <= 0 Then
                        MsgBox("Width of a Cable Cutout can not be less than or equal to 0.", MsgBoxStyle.Information, "CoolSim")
                        editcableUpdate()
                        Exit Sub
                    End If
                    snapTheCable()
                    Dim cx As Double
                    Dim cz As Double
                    ' The snapped editor positions are turned into surface coordinates in feet
                    ' times convertGraphLength plus the origin, with no sdx or sdz shift.
                    cx = returntofeetindex(CDbl(editCableXDist.Text), editCableXUnit.SelectedIndex) * convertGraphLength + Origin_x

                    cz = returntofeetindex(CDbl(editCableZDist.Text), editCableZUnit.SelectedIndex) * convertGraphLength + Origin_y

                    recentCableupdate(cx, cz)
                    Dim selectionObject As GraphicObject
                    ' Unlike the tile and grille branches, the collision rectangle is the rebuilt
                    ' cable graphic itself, at full size.
                    selectionObject = cableObject(Cable_id).cablegraphicobject

                    Pat.Reset()
                    Pat.AddRectangle(New Rectangle(CInt(selectionObject.X), _
                                              CInt(selectionObject.Y), _
                                              CInt(selectionObject.Width), _
                                              CInt(selectionObject.Height)))

                    Dim reg As New Region(Pat)

                    ' Cable cutouts have no height test. The outcome depends only on intersect,
                    ' out_room and the footprint.
                    If intersect(reg, -1, -1, -1, -1, -1, Cable_id, -1, -1, create_intersect) Then

                        If out_room = True And cableObject(Cable_id).cablegraphicobject.Width <= roomGraphicobject.Width _
                         And cableObject(Cable_id).cablegraphicobject.Height <= roomGraphicobject.Height Then
                            placeInRoom()

                        Else
                            ' Reject branch. Position, size, open value, units and colour are
                            ' written back and the cutout is rebuilt at the saved position.
                            MsgBox("Object is either out of Room or intersecting with other objects, hence retaining the old object", MsgBoxStyle.Information)
                            cx = returntofeetindex(xsave, xunitsave) * convertGraphLength + Origin_x
                            cz = returntofeetindex(zsave, zunitsave) * convertGraphLength + Origin_y
                            editCableZUnit.SelectedIndex = zunitsave
                            editCableXUnit.SelectedIndex = xunitsave
                            editCableLenunit.SelectedIndex = lensavunit
                            editCableWidunit.SelectedIndex = widsaveunit
                            editCableZDist.Text = zsave
                            editCableXDist.Text = xsave
                            editCableLen.Text = lensav
                            editCableWid.Text = widsave
                            editCableOpen.Text = opensave
                            editCableOpenunit.SelectedIndex = opensaveunit
                            editCableColor.BackColor = colorsave

                            recentCableupdate(cx, cz)

                        End If
                    End If
                    reg.Dispose()
                    editcableUpdate()
                End If

            Case 4
                If DesignSurface1.SelectedObject IsNot Nothing Then
                    Dim sx As Double
                    Dim sz As Double

                    ' The block name is checked before the shape type is read. Exactly one of the
                    ' three shape sections below matches editBlockType.
                    If Not changeBlockName1() Then Exit Sub

                    If editBlockType.SelectedIndex = 0 Then

                        ' Snapshot of the cuboid's size, position, location and their units, taken
                        ' before snapping.
                        Dim blocklensave As Double = blockObject(Block_id).cub.length
                        Dim blockwidsave As Double = blockObject(Block_id).cub.width
                        Dim blockhghsave As Double = blockObject(Block_id).cub.height
                        Dim blockxpossave As Double = blockObject(Block_id).cub.Xdist
                        Dim blockypossave As Double = blockObject(Block_id).cub.Ydist
                        Dim blockzpossave As Double = blockObject(Block_id).cub.Zdist
                        Dim blocklocationsave As Integer = blockObject(Block_id).loc

                        Dim blocklenunitsave As Integer = blockObject(Block_id).cub.lUnit
                        Dim blockwidunitsave As Integer = blockObject(Block_id).cub.wUnit
                        Dim blockhghunitsave As Integer = blockObject(Block_id).cub.hUnit

                        Dim blockxunitsave As Integer = blockObject(Block_id).cub.xUnit
                        Dim blockyunitsave As Integer = blockObject(Block_id).cub.yunit
                        Dim blockzunitsave As Integer = blockObject(Block_id).cub.zUnit

                        SnaptheBlock()
                        Dim etemp As Double
                        Dim chktemp1 As Double
                        Dim chktemp As Double
                        ' chktemp is the cuboid's top in feet: the start height, rounded to 3
                        ' places, plus the block height, with the sum rounded to 2 places. With a
                        ' base of 2 ft and a height of 9 ft, chktemp = 11.
                        etemp = returnToFeet(CDbl(editBlockYDistInput.Text), editBlockYDistUnit.SelectedItem)
                        chktemp1 = Math.Round(etemp, 3)
                        chktemp = Math.Round(returnToFeet(CDbl(editblockHghInput.Text), editblockHghUnit.SelectedItem) + chktemp1, 2)
                        Dim w As Double
                        ' The allowed height w is the room height, plus the return plenum height
                        ' when the room has a return plenum.
                        If objRoom.Retplenum Then
                            w = returnToFeet(objRoom.RoomHeight, objRoom.RoomHUnit) + returntofeetindex(objRoom.RetPlenumhtinput, objRoom.RetPlenumhtunit)
                        Else
                            w = returnToFeet(objRoom.RoomHeight, objRoom.RoomHUnit)
                        End If

                        ' The surface position uses the typed X and Z directly times
                        ' convertGraphLength plus the origin, with no unit conversion.
                        sx = CDbl(editblockXDistInput.Text) * convertGraphLength + Origin_x
                        sz = CDbl(editblockZDistInput.Text) * convertGraphLength + Origin_y

                        ' When checkforCubBlock returns False, the editor is refilled from the
                        ' snapshot and the method leaves without rebuilding the block.
                        If checkforCubBlock() = False Then

                            editblockHghUnit.SelectedIndex = blockhghunitsave
                            editblockLenUnit.SelectedIndex = blocklenunitsave
                            editblockWidUnit.SelectedIndex = blockwidunitsave
                            editblockXDistUnit.SelectedIndex = blockxunitsave
                            editBlockYDistUnit.SelectedIndex = blockyunitsave
                            editblockZDistUnit.SelectedIndex = blockzunitsave

                            editblockHghInput.Text = blockhghsave
                            editblockLenInput.Text = blocklensave
                            editblockWidInput.Text = blockwidsave
                            editblockXDistInput.Text = blockxpossave
                            editBlockYDistInput.Text = blockypossave
                            ' For location 1, editBlockYDistInputNew shows the base height
                            ' measured from the floor below the plenum. With a plenum of 2 ft and
                            ' a base of 1 ft, it shows 3 ft in the selected unit. Other locations
                            ' show the saved base unchanged.
                            If editBlockLocation.SelectedIndex = 1 Then

                                Dim newy As Double
                                newy = returntofeetindex(CDbl(editBlockYDistInput.Text), editBlockYDistUnit.SelectedIndex)

                                Dim plenumheight As Double
                                plenumheight = returnToFeet(objRoom.PlenumHeight, objRoom.RoomPUnit)
                                newy = plenumheight + newy
                                newy = returnUsingUnit(newy, editBlockYDistUnit.SelectedIndex)
                                editBlockYDistInputNew.Text = newy

                            Else
                                editBlockYDistInputNew.Text = blockypossave
                            End If

                            editblockZDistInput.Text = blockzpossave

                            Exit Sub
                        End If
                        recentBlockupdate(sx, sz)
                        Dim selectionObject As GraphicObject
                        Dim reg As Region

                        selectionObject = blockObject(Block_id).blockgraphicobject

                        Pat.Reset()
                        Pat.AddRectangle(New Rectangle(CInt(selectionObject.X), _
                                              CInt(selectionObject.Y), _
                                              CInt(selectionObject.Width), _
                                              CInt(selectionObject.Height)))
                        reg = New Region(Pat)

                        ' For location 1, the limit becomes the plenum height rounded to 3 places
                        ' and the test uses only the block's own height, not its top. A 1.5 ft
                        ' block in a 2 ft plenum passes: 1 - 2 / 1.5 is negative.
                        If blockObject(Block_id).loc = 1 Then
                            w = Math.Round(returnToFeet(objRoom.PlenumHeight, objRoom.RoomPUnit), 3)
                            chktemp = chktemp - chktemp1
                        End If

                        ' Enters the check branch when intersect reports True or the block reaches
                        ' above w by more than one part in ten thousand. For the 11 ft block in a
                        ' 10 ft room, 1 - 10 / 11 = 0.09, so the branch is taken.
                        If intersect(reg, -1, Block_id, -1, -1, -1, -1, -1, -1, create_intersect) Or (1 - w / chktemp) > 0.0001 Then

                            If out_room = True And blockObject(Block_id).blockgraphicobject.Width <= roomGraphicobject.Width _
                              And blockObject(Block_id).blockgraphicobject.Height <= roomGraphicobject.Height And (1 - w / chktemp) <= 0.0001 Then

                                recentBlockupdate(sx, sz)
                                editblockupdate()
                                placeInRoom()
                            Else

                                ' Reject branch. Units and values are restored and the block is
                                ' rebuilt at the restored position. The X and Z text are used
                                ' without unit conversion, as in the forward path.
                                MsgBox("Object is either out of room or intersecting with other object, hence deleting the new object and retaining the old object", MsgBoxStyle.Information)
                                editblockHghUnit.SelectedIndex = blockhghunitsave
                                editblockLenUnit.SelectedIndex = blocklenunitsave
                                editblockWidUnit.SelectedIndex = blockwidunitsave
                                editblockXDistUnit.SelectedIndex = blockxunitsave
                                editBlockYDistUnit.SelectedIndex = blockyunitsave
                                editblockZDistUnit.SelectedIndex = blockzunitsave

                                editblockHghInput.Text = blockhghsave
                                editblockLenInput.Text = blocklensave
                                editblockWidInput.Text = blockwidsave
                                editblockXDistInput.Text = blockxpossave
                                editBlockYDistInput.Text = blockypossave
                                editblockZDistInput.Text = blockzpossave

                                sx = CDbl(editblockXDistInput.Text) * convertGraphLength + Origin_x
                                sz = CDbl(editblockZDistInput.Text) * convertGraphLength + Origin_y
                                recentBlockupdate(sx, sz)
                                editblockupdate()
                            End If
                        Else
                            ' No conflict. The block is rebuilt again at the new position and the
                            ' editor refreshed.
                            recentBlockupdate(sx, sz)
                            editblockupdate()
                        End If
                        reg.Dispose()
                    End If

                    If editBlockType.SelectedIndex = 1 Then

                        ' Snapshot of the cylinder's radius, height, centre and their units,
                        ' shared by the vertical and both horizontal layouts below.
                        Dim blocklensave As Double = blockObject(Block_id).cyl.Rad
                        Dim blockhghsave As Double = blockObject(Block_id).cyl.height
                        Dim blockxpossave As Double = blockObject(Block_id).cyl.Xcent
                        Dim blockypossave As Double = blockObject(Block_id).cyl.Ycent
                        Dim blockzpossave As Double = blockObject(Block_id).cyl.zcent

                        Dim blocklenunitsave As Integer = blockObject(Block_id).cyl.rUnit
                        Dim blockhghunitsave As Integer = blockObject(Block_id).cyl.hUnit

                        Dim blockxunitsave As Integer = blockObject(Block_id).cyl.xUnit
                        Dim blockyunitsave As Integer = blockObject(Block_id).cyl.yUnit
                        Dim blockzunitsave As Integer = blockObject(Block_id).cyl.zunit

                        ' Vertical cylinder: its top is the centre height plus the cylinder
                        ' height, both read before SnaptheBlock runs.
                        If editVertCyl.Checked Then
                            Dim etemp As Double
                            Dim chktemp1 As Double
                            Dim chktemp As Double
                            etemp = returnToFeet(CDbl(editBlockYcent.Text), editBlockYcentUnit.SelectedItem)
                            chktemp1 = etemp
                            chktemp = returnToFeet(CDbl(editBlockHgh.Text), editBlockHghCylUnit.SelectedItem) + chktemp1
                            Dim w As Double
                            If objRoom.Retplenum Then
                                w = returnToFeet(objRoom.RoomHeight, objRoom.RoomHUnit) + returntofeetindex(objRoom.RetPlenumhtinput, objRoom.RetPlenumhtunit)
                            Else
                                w = returnToFeet(objRoom.RoomHeight, objRoom.RoomHUnit)
                            End If
                            SnaptheBlock()

                            sx = CDbl(editBlockXcent.Text) * convertGraphLength + Origin_x

                            sz = CDbl(editBlockZcent.Text) * convertGraphLength + Origin_y

                            ' When checkforCylBlock returns False, the editor is refilled from the
                            ' snapshot and the method leaves without rebuilding the block.
                            ' editBlockRadNew gets twice the saved radius.
                            If checkforCylBlock() = False Then

                                editBlockHghCylUnit.SelectedIndex = blockhghunitsave
                                editBlockRadUnit.SelectedIndex = blocklenunitsave
                                editBlockXcentUnit.SelectedIndex = blockxunitsave
                                editBlockYcentUnit.SelectedIndex = blockyunitsave
                                editBlockZcentUnit.SelectedIndex = blockzunitsave

                                editBlockHgh.Text = blockhghsave
                                editBlockRad.Text = blocklensave
                                editBlockRadNew.Text = 2 * blocklensave
                                editBlockXcent.Text = blockxpossave
                                editBlockYcent.Text = blockypossave
                                editBlockZcent.Text = blockzpossave
                                ' For location 1, editBlockYcentNew shows the centre height plus
                                ' the plenum height, converted to the selected unit.
                                If editBlockLocation.SelectedIndex = 1 Then
                                    Dim newy As Double
                                    newy = returntofeetindex(CDbl(editBlockYcent.Text), editBlockYcentUnit.SelectedIndex)
                                    Dim plenumheight As Double
                                    plenumheight = returnToFeet(objRoom.PlenumHeight, objRoom.RoomPUnit)
                                    newy = plenumheight + newy
                                    newy = returnUsingUnit(newy, editBlockYcentUnit.SelectedIndex)
                                    editBlockYcentNew.Text = newy
                                Else
                                    editBlockYcentNew.Text = blockypossave
                                End If

                                Exit Sub

                            End If
                            recentBlockupdate(sx, sz)

                            Dim selectionObject As GraphicObject
                            Dim reg As Region
                            selectionObject = blockObject(Block_id).blockgraphicobject

                            Pat.Reset()
                            ' A vertical cylinder's footprint is added to the path as an ellipse
                            ' inside the graphic's bounds. Only that round shape counts for
                            ' overlap, not the corners of the box.
                            Pat.AddEllipse(New Rectangle(CInt(selectionObject.X), _
                                                      CInt(selectionObject.Y), _
                                                      CInt(selectionObject.Width), _
                                                      CInt(selectionObject.Height)))
                            reg = New Region(Pat)

                            ' For location 1 the limit becomes the plenum height and only the
                            ' cylinder height is tested.
                            If blockObject(Block_id).loc = 1 Then
                                w = Math.Round(returnToFeet(objRoom.PlenumHeight, objRoom.RoomPUnit), 3)
                                chktemp = chktemp - chktemp1
                            End If

                            If intersect(reg, -1, Block_id, -1, -1, -1, -1, -1, -1, create_intersect) Or (1 - w / chktemp) > 0.0001 Then

                                If out_room = True And blockObject(Block_id).blockgraphicobject.Width <= roomGraphicobject.Width _
                                       And blockObject(Block_id).blockgraphicobject.Height <= roomGraphicobject.Height And (1 - w / chktemp) <= 0.0001 Then

                                    recentBlockupdate(sx, sz)
                                    editblockupdate()
                                    placeInRoom()
                                Else
                                    MsgBox("Object is either out of room or intersecting with other object, hence deleting the new object and retaining the old object", MsgBoxStyle.Information)
                                    editBlockHghCylUnit.SelectedIndex = blockhghunitsave
                                    editBlockRadUnit.SelectedIndex = blocklenunitsave
                                    editBlockXcentUnit.SelectedIndex = blockxunitsave
                                    editBlockYcentUnit.SelectedIndex = blockyunitsave
                                    editBlockZcentUnit.SelectedIndex = blockzunitsave
                                    editBlockHgh.Text = blockhghsave

                                    ' After restoring the height, if it is greater than the room
                                    ' height typed in the room editor, the height unit is set to
                                    ' index 0 and the height text to 2.
                                    If Val(returntofeetindex(CDbl(editBlockHgh.Text), editBlockHghCylUnit.SelectedIndex)) > _
                                    Val(returnToFeet(CDbl(roomHeight.Text), roomhghUnit.SelectedIndex)) Then

                                        editBlockHghCylUnit.SelectedIndex = 0
                                        editBlockHgh.Text = 2
                                    End If
                                    editBlockRad.Text = blocklensave

                                    editBlockXcent.Text = blockxpossave
                                    editBlockYcent.Text = blockypossave
                                    editBlockZcent.Text = blockzpossave

                                    ' The rebuild position is taken from the saved centre values
                                    ' directly, without reading the editor text again.
                                    sx = blockxpossave * convertGraphLength + Origin_x
                                    sz = blockzpossave * convertGraphLength + Origin_y
                                    recentBlockupdate(sx, sz)
                                    editblockupdate()
                                End If
                            Else
                                recentBlockupdate(sx, sz)
                                editblockupdate()
                            End If
                            reg.Dispose()
                        Else

                            ' Horizontal cylinder. Index 0 of editblockplane uses the xy-plane
                            ' controls. Its bottom is the centre height minus the radius and its
                            ' top is the bottom plus twice the radius. With a centre at 3 ft and a
                            ' radius of 1 ft, the bottom is 2 ft and the top 4 ft.
                            If editblockplane.SelectedIndex = 0 Then
                                Dim etemp As Double
                                Dim chktemp1 As Double
                                Dim chktemp As Double
                                etemp = returnToFeet(CDbl(editcylxyplaneyinput.Text), editcylxyplaneyunit.SelectedItem) - returnToFeet(CDbl(editcylxyplanerinput.Text), editcylxyplanerunit.SelectedItem)
                                chktemp1 = etemp
                                chktemp = (2 * returnToFeet(CDbl(editcylxyplanerinput.Text), editcylxyplanerunit.SelectedItem)) + chktemp1
                                Dim w As Double
                                If objRoom.Retplenum Then
                                    w = returnToFeet(objRoom.RoomHeight, objRoom.RoomHUnit) + returntofeetindex(objRoom.RetPlenumhtinput, objRoom.RetPlenumhtunit)
                                Else
                                    w = returnToFeet(objRoom.RoomHeight, objRoom.RoomHUnit)
                                End If

                                SnaptheBlock()

                                sx = CDbl(editcylxyplanexinput.Text) * convertGraphLength + Origin_x
                                sz = CDbl(editcylxyplanezinput.Text) * convertGraphLength + Origin_y

                                If checkforCylBlock() = False Then

                                    editcylxyplanehunit.SelectedIndex = blockhghunitsave
                                    editcylxyplanerunit.SelectedIndex = blocklenunitsave
                                    editcylxyplanexunit.SelectedIndex = blockxunitsave
                                    editcylxyplaneyunit.SelectedIndex = blockyunitsave
                                    editcylxyplanezunit.SelectedIndex = blockzunitsave

                                    editcylxyplanehinput.Text = blockhghsave
                                    editcylxyplanerinput.Text = blocklensave
                                    editcylxyplanerinputNew.Text = blocklensave * 2
                                    editcylxyplanexinput.Text = blockxpossave
                                    editcylxyplaneyinput.Text = blockypossave
                                    editcylxyplanezinput.Text = blockzpossave
                                    If editBlockLocation.SelectedIndex = 1 Then
                                        Dim newy As Double
                                        newy = returntofeetindex(CDbl(editcylxyplaneyinput.Text), editcylxyplaneyunit.SelectedIndex)
                                        Dim plenumheight As Double
                                        plenumheight = returnToFeet(objRoom.PlenumHeight, objRoom.RoomPUnit)
                                        ' For location 1, the shown height adds the plenum height
                                        ' and subtracts the stored radius in feet. With a plenum
                                        ' of 2 ft, a centre value of 3 ft and a radius of 1 ft, it
                                        ' shows 4 ft.
                                        newy = (plenumheight + newy) - returntofeetindex(blockObject(Block_id).cyl.Rad, blockObject(Block_id).cyl.rUnit)
                                        newy = returnUsingUnit(newy, editcylxyplaneyunit.SelectedIndex)
                                        editcylxyplaneyinputNew.Text = newy
                                    Else
                                        editcylxyplaneyinputNew.Text = blockypossave
                                    End If

                                    Exit Sub

                                End If
                                recentBlockupdate(sx, sz)

                                Dim selectionObject As GraphicObject
                                Dim reg As Region

                                selectionObject = blockObject(Block_id).blockgraphicobject

                                Pat.Reset()
                                ' Horizontal cylinders use the graphic's bounding rectangle for
                                ' overlap, not an ellipse.
                                Pat.AddRectangle(New Rectangle(CInt(selectionObject.X), _
                                                      CInt(selectionObject.Y), _
                                                      CInt(selectionObject.Width), _
                                                      CInt(selectionObject.Height)))
                                reg = New Region(Pat)
                                ' For location 1 the limit becomes the plenum height and chktemp
                                ' becomes just the diameter, because the bottom height is
                                ' subtracted back out.
                                If blockObject(Block_id).loc = 1 Then
                                    w = Math.Round(returnToFeet(objRoom.PlenumHeight, objRoom.RoomPUnit), 3)
                                    chktemp = chktemp - chktemp1
                                End If

                                If intersect(reg, -1, Block_id, -1, -1, -1, -1, -1, -1, create_intersect) Or (1 - w / chktemp) > 0.0001 Then

                                    If out_room = True And blockObject(Block_id).blockgraphicobject.Width <= roomGraphicobject.Width _
                                  And blockObject(Block_id).blockgraphicobject.Height <= roomGraphicobject.Height And (1 - w / chktemp) <= 0.0001 Then

                                        recentBlockupdate(sx, sz)
                                        editblockupdate()

                                        placeInRoom()
                                    Else

                                        MsgBox("Object is either out of room or intersecting with other object, hence deleting the new object and retaining the old object", MsgBoxStyle.Information)
                                        editcylxyplanehunit.SelectedIndex = blockhghunitsave
                                        editcylxyplanerunit.SelectedIndex = blocklenunitsave
                                        editcylxyplanexunit.SelectedIndex = blockxunitsave
                                        editcylxyplaneyunit.SelectedIndex = blockyunitsave
                                        editcylxyplanezunit.SelectedIndex = blockzunitsave

                                        editcylxyplanehinput.Text = blockhghsave
                                        editcylxyplanerinput.Text = blocklensave
                                        editcylxyplanexinput.Text = blockxpossave
                                        editcylxyplaneyinput.Text = blockypossave
                                        editcylxyplanezinput.Text = blockzpossave

                                        sx = blockxpossave * convertGraphLength + Origin_x
                                        sz = blockzpossave * convertGraphLength + Origin_y
                                        recentBlockupdate(sx, sz)
                                        editblockupdate()
                                    End If
                                Else
                                    recentBlockupdate(sx, sz)
                                    editblockupdate()
                                End If
                                reg.Dispose()
                            Else

                                ' Any other plane index uses the yz-plane controls, with the same
                                ' bottom, top and diameter arithmetic as the xy plane.
                                Dim etemp As Double
                                Dim chktemp1 As Double
                                Dim chktemp As Double
                                etemp = returnToFeet(CDbl(editcylyzplaneyinput.Text), editcylyzplaneyunit.SelectedItem) - returnToFeet(CDbl(editcylyzplanerinput.Text), editcylyzplanerunit.SelectedItem)
                                chktemp1 = etemp
                                chktemp = 2 * returnToFeet(CDbl(editcylyzplanerinput.Text), editcylyzplanerunit.SelectedItem) + chktemp1
                                Dim w As Double
                                If objRoom.Retplenum Then
                                    w = returnToFeet(objRoom.RoomHeight, objRoom.RoomHUnit) + returntofeetindex(objRoom.RetPlenumhtinput, objRoom.RetPlenumhtunit)
                                Else
                                    w = returnToFeet(objRoom.RoomHeight, objRoom.RoomHUnit)
                                End If
                                SnaptheBlock()
                                sx = CDbl(editcylyzplanexinput.Text) * convertGraphLength + Origin_x
                                sz = CDbl(editcylyzplanezinput.Text) * convertGraphLength + Origin_y

                                If checkforCylBlock() = False Then

                                    editcylyzplanehunit.SelectedIndex = blockhghunitsave
                                    editcylyzplanerunit.SelectedIndex = blocklenunitsave
                                    editcylyzplanexunit.SelectedIndex = blockxunitsave
                                    editcylyzplaneyunit.SelectedIndex = blockyunitsave
                                    editcylyzplanezunit.SelectedIndex = blockzunitsave

                                    editcylyzplanehinput.Text = blockhghsave
                                    editcylyzplanerinput.Text = blocklensave
                                    editcylyzplanerinputNew.Text = blocklensave * 2
                                    editcylyzplanexinput.Text = blockxpossave
                                    editcylyzplaneyinput.Text = blockypossave
                                    editcylyzplanezinput.Text = blockzpossave

                                    If editBlockLocation.SelectedIndex = 1 Then
                                        Dim newy As Double
                                        newy = returntofeetindex(CDbl(editcylyzplaneyinput.Text), editcylyzplaneyunit.SelectedIndex)
                                        Dim plenumheight As Double
                                        plenumheight = returnToFeet(objRoom.PlenumHeight, objRoom.RoomPUnit)
                                        newy = (plenumheight + newy) - returntofeetindex(blockObject(Block_id).cyl.Rad, blockObject(Block_id).cyl.rUnit)
                                        newy = returnUsingUnit(newy, editcylyzplaneyunit.SelectedIndex)
                                        editcylyzplaneyinputNew.Text = newy
                                    Else
                                        editcylyzplaneyinputNew.Text = blockypossave
                                    End If

                                    Exit Sub

                                End If
                                recentBlockupdate(sx, sz)

                                Dim selectionObject As GraphicObject
                                Dim reg As Region

                                selectionObject = blockObject(Block_id).blockgraphicobject

                                Pat.Reset()
                                Pat.AddRectangle(New Rectangle(CInt(selectionObject.X), _
                                                      CInt(selectionObject.Y), _
                                                      CInt(selectionObject.Width), _
                                                      CInt(selectionObject.Height)))
                                reg = New Region(Pat)
                                If blockObject(Block_id).loc = 1 Then
                                    w = Math.Round(returnToFeet(objRoom.PlenumHeight, objRoom.RoomPUnit), 3)
                                    chktemp = chktemp - chktemp1
                                End If

                                If intersect(reg, -1, Block_id, -1, -1, -1, -1, -1, -1, create_intersect) Or (1 - w / chktemp) > 0.0001 Then

                                    If out_room = True And blockObject(Block_id).blockgraphicobject.Width <= roomGraphicobject.Width _
                                       And blockObject(Block_id).blockgraphicobject.Height <= roomGraphicobject.Height And (1 - w / chktemp) <= 0.0001 Then

                                        recentBlockupdate(sx, sz)
                                        editblockupdate()
                                        placeInRoom()
                                    Else

                                        MsgBox("Object is either out of room or intersecting with other object, hence deleting the new object and retaining the old object", MsgBoxStyle.Information)
                                        editcylyzplanehunit.SelectedIndex = blockhghunitsave
                                        editcylyzplanerunit.SelectedIndex = blocklenunitsave
                                        editcylyzplanexunit.SelectedIndex = blockxunitsave
                                        editcylyzplaneyunit.SelectedIndex = blockyunitsave
                                        editcylyzplanezunit.SelectedIndex = blockzunitsave

                                        editcylyzplanehinput.Text = blockhghsave
                                        editcylyzplanerinput.Text = blocklensave
                                        editcylyzplanexinput.Text = blockxpossave
                                        editcylyzplaneyinput.Text = blockypossave
                                        editcylyzplanezinput.Text = blockzpossave

                                        sx = blockxpossave * convertGraphLength + Origin_x
                                        sz = blockzpossave * convertGraphLength + Origin_y
                                        recentBlockupdate(sx, sz)
                                        editblockupdate()
                                    End If
                                Else
                                    recentBlockupdate(sx, sz)
                                    editblockupdate()
                                End If
                                reg.Dispose()
                            End If
                        End If
                    End If

                    If editBlockType.SelectedIndex = 2 Then

                        ' Regular polygon: its top is the start height plus the polygon height in
                        ' feet, rounded to 3 places.
                        If blockObject(Block_id).poly.type = 0 Then

                            SnaptheBlock()

                            Dim seysave As Double
                            Dim chreg As Double
                            seysave = returnToFeet(CDbl(editBlockstartY.Text), editBlockSYUnit.SelectedItem)
                            chreg = returnToFeet(CDbl(editblockReghgh.Text), editBlockHghregUnit.SelectedItem) + seysave
                            chreg = Math.Round(chreg, 3)

                            Dim w As Double
                            If objRoom.Retplenum Then
                                w = returnToFeet(objRoom.RoomHeight, objRoom.RoomHUnit) + returntofeetindex(objRoom.RetPlenumhtinput, objRoom.RetPlenumhtunit)
                            Else
                                w = returnToFeet(objRoom.RoomHeight, objRoom.RoomHUnit)
                            End If

                            sx = CDbl(editblockstartX.Text) * convertGraphLength + Origin_x
                            sz = CDbl(editBlockstartZ.Text) * convertGraphLength + Origin_y

                            ' Snapshot of the side count, side length, height and start position
                            ' with their units, written back if the check or the collision test
                            ' fails.
                            Dim blocknumsidessave1 As Integer = blockObject(Block_id).poly.reg.num
                            Dim blocklensavereg As Double = blockObject(Block_id).poly.reg.length
                            Dim blocklenunitsavereg As Integer = blockObject(Block_id).poly.reg.lUnit

                            Dim blockhghsavereg As Double = blockObject(Block_id).poly.reg.height
                            Dim blockhghunitsavereg As Integer = blockObject(Block_id).poly.reg.hUnit
                            Dim blockstartXsavereg As Double = blockObject(Block_id).poly.reg.startX
                            Dim blockStartXunitsavereg As Integer = blockObject(Block_id).poly.reg.sXUnit
                            Dim blockStartYsavereg As Double = blockObject(Block_id).poly.reg.StartY
                            Dim blockStartYunitsavereg As Integer = blockObject(Block_id).poly.reg.sYUnit

                            Dim blockstartzsavereg As Double = blockObject(Block_id).poly.reg.startz
                            Dim blockstartzunitsavereg As Integer = blockObject(Block_id).poly.reg.sZUnit

                            ' When checkforRegPolyBlock returns False, the editor is refilled from
                            ' the snapshot and the method leaves. For location 1 the shown start
                            ' height has the plenum height added.
                            If checkforRegPolyBlock() = False Then

                                editblockreglenunit.SelectedIndex = blocklenunitsavereg
                                editBlockHghregUnit.SelectedIndex = blockhghunitsavereg
                                editBlockSXUnit.SelectedIndex = blockStartXunitsavereg
                                editBlockSYUnit.SelectedIndex = blockStartYunitsavereg
                                editBlockSZUnit.SelectedIndex = blockstartzunitsavereg

                                editblockreglen.Text = blocklensavereg
                                editblockReghgh.Text = blockhghsavereg
                                editblockstartX.Text = blockstartXsavereg
                                editBlockstartY.Text = blockStartYsavereg
                                editBlockstartZ.Text = blockstartzsavereg

                                If editBlockLocation.SelectedIndex = 1 Then
                                    Dim newy As Double
                                    newy = returntofeetindex(CDbl(editBlockstartY.Text), editBlockSYUnit.SelectedIndex)
                                    Dim plenumheight As Double
                                    plenumheight = returnToFeet(objRoom.PlenumHeight, objRoom.RoomPUnit)
                                    newy = plenumheight + newy
                                    newy = returnUsingUnit(newy, editBlockSYUnit.SelectedIndex)
                                    editBlockstartYNew.Text = newy
                                Else
                                    editBlockstartYNew.Text = blockStartYsavereg
                                End If

                                Exit Sub

                            End If
                            ' A polygon needs at least 3 sides. With fewer, only the side count
                            ' text is put back and a message is shown, with no rebuild or
                            ' collision test.
                            If Not (CDbl(editBlocknumSides.Text) < 3) Then
                                recentBlockupdate(sx, sz)
                                Dim selectionObject As GraphicObject
                                Dim reg As Region

                                selectionObject = blockObject(Block_id).blockgraphicobject

                                Pat.Reset()
                                ' The path is built from the selected object's own points, so
                                ' overlap follows the polygon outline rather than its bounding
                                ' box.
                                Pat.AddPolygon(DesignSurface1.SelectedObject.pts)
                                reg = New Region(Pat)

                                If blockObject(Block_id).loc = 1 Then
                                    w = Math.Round(returnToFeet(objRoom.PlenumHeight, objRoom.RoomPUnit), 3)
                                    chreg = chreg - seysave
                                End If

                                If intersect(reg, -1, Block_id, -1, -1, -1, -1, -1, -1, create_intersect) Or (1 - w / chreg) > 0.0001 Then

                                    ' The footprint size is taken from the sorted point
                                    ' coordinates: the largest minus the smallest. Points with x =
                                    ' 10, 40 and 25 sort to 10, 25, 40, giving wid = 30. The
                                    ' polygon is kept only if both spans fit inside the room
                                    ' graphic.
                                    Dim screen_dimensions(DesignSurface1.SelectedObject.pts.Length - 1) As PointF
                                    Dim dimension_x(DesignSurface1.SelectedObject.pts.Length - 1) As Double
                                    Dim dimension_z(DesignSurface1.SelectedObject.pts.Length - 1) As Double

                                    screen_dimensions = DesignSurface1.SelectedObject.pts

                                    For i As Integer = 0 To screen_dimensions.Length - 1
                                        dimension_x(i) = screen_dimensions(i).X
                                        dimension_z(i) = screen_dimensions(i).Y
                                    Next

                                    Array.Sort(dimension_x)
                                    Array.Sort(dimension_z)

                                    Dim wid As Double = dimension_x(dimension_x.Length - 1) - dimension_x(0)
                                    Dim len As Double = dimension_z(dimension_z.Length - 1) - dimension_z(0)

                                    If out_room = True And wid <= roomGraphicobject.Width _
                                         And len <= roomGraphicobject.Height And (1 - w / chreg) <= 0.0001 Then

                                        recentBlockupdate(sx, sz)
                                        editblockupdate()
                                        placeInRoom()
                                    Else

                                        ' Reject branch. The regular polygon's size, height and
                                        ' start position are written back and the block is rebuilt
                                        ' at the saved start, using the X and Z values without
                                        ' unit conversion.
                                        MsgBox("Object is either out of room or intersecting with other object, hence deleting the new object and retaining the old object", MsgBoxStyle.Information)
                                        editblockreglenunit.SelectedIndex = blocklenunitsavereg
                                        editBlockHghregUnit.SelectedIndex = blockhghunitsavereg
                                        editBlockSXUnit.SelectedIndex = blockStartXunitsavereg
                                        editBlockSYUnit.SelectedIndex = blockStartYunitsavereg
                                        editBlockSZUnit.SelectedIndex = blockstartzunitsavereg

                                        editblockreglen.Text = blocklensavereg
                                        editblockReghgh.Text = blockhghsavereg
                                        editblockstartX.Text = blockstartXsavereg
                                        editBlockstartY.Text = blockStartYsavereg
                                        editBlockstartZ.Text = blockstartzsavereg
                                        sx = blockstartXsavereg * convertGraphLength + Origin_x
                                        sz = blockstartzsavereg * convertGraphLength + Origin_y

                                        recentBlockupdate(sx, sz)
                                        editblockupdate()
                                    End If
                                Else
                                    recentBlockupdate(sx, sz)
                                    editblockupdate()
                                End If
                                reg.Dispose()
                            Else
                                editBlocknumSides.Text = blocknumsidessave1
                                MsgBox("No. of Sides of a Polygon can not be less than 3, hence retaining the old configuration", MsgBoxStyle.Information)
                            End If

                        End If

                        If blockObject(Block_id).poly.type = 1 Then

                            Dim blocknumsavesave1 As Integer = blockObject(Block_id).poly.irreg.num
                            ' The vertex snapshot arrays are created with num as upper bound,
                            ' giving one spare slot. Only the first num vertices are filled.
                            Dim blockvertXsaveirreg() As Double = New Double(blocknumsavesave1) {}
                            Dim blockvertYsaveirreg() As Double = New Double(blocknumsavesave1) {}
                            Dim blockvertZsaveirreg() As Double = New Double(blocknumsavesave1) {}
                            Dim blockvertXunitsaveirreg() As Integer = New Integer(blocknumsavesave1) {}
                            Dim blockvertYunitsaveirreg() As Integer = New Integer(blocknumsavesave1) {}
                            Dim blockvertZunitsaveirreg() As Integer = New Integer(blocknumsavesave1) {}
                            Dim blockhghsaveirreg As Double
                            Dim blockhghunitsaveirreg As Integer
                            Dim blockYsaveirreg As Double

                            For i As Integer = 0 To blocknumsavesave1 - 1

                                blockvertXsaveirreg(i) = blockObject(Block_id).poly.irreg.vert(i).x
                                blockvertYsaveirreg(i) = blockObject(Block_id).poly.irreg.vert(i).y
                                blockvertZsaveirreg(i) = blockObject(Block_id).poly.irreg.vert(i).z
                                blockvertXunitsaveirreg(i) = blockObject(Block_id).poly.irreg.vert(i).xunit
                                blockvertYunitsaveirreg(i) = blockObject(Block_id).poly.irreg.vert(i).yunit
                                blockvertZunitsaveirreg(i) = blockObject(Block_id).poly.irreg.vert(i).zunit

                                ' Height, its unit and blockYsaveirreg are taken inside the vertex
                                ' loop, so with no vertices they stay unset. blockYsaveirreg ends
                                ' up as the last vertex's y.
                                blockhghsaveirreg = blockObject(Block_id).poly.irreg.height
                                blockhghunitsaveirreg = blockObject(Block_id).poly.irreg.hunit
                                blockYsaveirreg = blockObject(Block_id).poly.irreg.vert(i).y
                            Next

                            ' When checkforIrRegPolyBlock returns False, the editor is refilled
                            ' from the vertex currently selected in irregList and the method
                            ' leaves. For location 1 the shown y has the plenum height added.
                            If checkforIrRegPolyBlock() = False Then
                                editBlockIrregHgh.Text = blockhghsaveirreg
                                editBlockIrregHghUnit.SelectedIndex = blockhghunitsaveirreg

                                Dim sk2 As Integer = irregList.SelectedIndex
                                editBlockIrregXUnit.SelectedIndex = blockObject(Block_id).poly.irreg.vert(sk2).xunit
                                editBlockIrregYUnit.SelectedIndex = blockObject(Block_id).poly.irreg.vert(sk2).yunit
                                editBlockIrregZUnit.SelectedIndex = blockObject(Block_id).poly.irreg.vert(sk2).zunit
                                editBlockIrregX.Text = blockObject(Block_id).poly.irreg.vert(sk2).x
                                editBlockIrregY.Text = blockObject(Block_id).poly.irreg.vert(sk2).y
                                editBlockIrregZ.Text = blockObject(Block_id).poly.irreg.vert(sk2).z

                                If editBlockLocation.SelectedIndex = 1 Then
                                    Dim newy As Double
                                    newy = returntofeetindex(CDbl(editBlockIrregY.Text), editBlockIrregYUnit.SelectedIndex)
                                    Dim plenumheight As Double
                                    plenumheight = returnToFeet(objRoom.PlenumHeight, objRoom.RoomPUnit)
                                    newy = plenumheight + newy
                                    newy = returnUsingUnit(newy, editBlockIrregYUnit.SelectedIndex)
                                    editBlockIrregYNew.Text = newy
                                Else
                                    editBlockIrregYNew.Text = blockYsaveirreg
                                End If
                                Exit Sub

                            End If

                            ' The edited vertex, chosen by irregList, is written onto the object
                            ' before snapping and rebuilding. The reject branch must therefore put
                            ' every vertex back from the snapshot.
                            Dim sk As Integer
                            sk = irregList.SelectedIndex
                            blockObject(Block_id).poly.irreg.vert(sk).x = CDbl(editBlockIrregX.Text)
                            blockObject(Block_id).poly.irreg.vert(sk).y = CDbl(editBlockIrregY.Text)
                            blockObject(Block_id).poly.irreg.vert(sk).z = CDbl(editBlockIrregZ.Text)
                            blockObject(Block_id).poly.irreg.vert(sk).xunit = editBlockIrregXUnit.SelectedIndex
                            blockObject(Block_id).poly.irreg.vert(sk).yunit = editBlockIrregYUnit.SelectedIndex
                            blockObject(Block_id).poly.irreg.vert(sk).zunit = editBlockIrregZUnit.SelectedIndex

                            SnaptheBlock()
                            Dim seysave As Double
                            Dim chregf As Double
                            seysave = returnToFeet(CDbl(editBlockIrregY.Text), editBlockIrregYUnit.SelectedItem)
                            chregf = returnToFeet(CDbl(editBlockIrregHgh.Text), editBlockIrregHghUnit.SelectedItem) + seysave
                            chregf = Math.Round(chregf, 3)

                            Dim w As Double
                            If objRoom.Retplenum Then
                                w = returnToFeet(objRoom.RoomHeight, objRoom.RoomHUnit) + returntofeetindex(objRoom.RetPlenumhtinput, objRoom.RetPlenumhtunit)
                            Else
                                w = returnToFeet(objRoom.RoomHeight, objRoom.RoomHUnit)
                            End If

                            recentBlockupdate(sx, sz)

                            ' After the rebuild, every vertex takes the edited vertex's y and y
                            ' unit, so all vertices share one base height.
                            For i As Integer = 0 To blockObject(Block_id).poly.irreg.num - 1
                                blockObject(Block_id).poly.irreg.vert(i).y = blockObject(Block_id).poly.irreg.vert(sk).y
                                blockObject(Block_id).poly.irreg.vert(i).yunit = blockObject(Block_id).poly.irreg.vert(sk).yunit
                            Next

                            Dim selectionObject As GraphicObject
                            Dim reg As Region

                            selectionObject = blockObject(Block_id).blockgraphicobject

                            Pat.Reset()
                            Pat.AddPolygon(DesignSurface1.SelectedObject.pts)
                            reg = New Region(Pat)
                            If blockObject(Block_id).loc = 1 Then
                                w = Math.Round(returnToFeet(objRoom.PlenumHeight, objRoom.RoomPUnit), 3)
                                chregf = chregf - seysave
                            End If

                            ' Same rule as the regular polygon: the path is the selected outline,
                            ' the height uses chregf, and the bounding span of the points must fit
                            ' the room graphic.
                            If intersect(reg, -1, Block_id, -1, -1, -1, -1, -1, -1, create_intersect) Or (1 - w / chregf) > 0.0001 Then

                                Dim screen_dimensions(DesignSurface1.SelectedObject.pts.Length - 1) As PointF
                                Dim dimension_x(DesignSurface1.SelectedObject.pts.Length - 1) As Double
                                Dim dimension_z(DesignSurface1.SelectedObject.pts.Length - 1) As Double

                                screen_dimensions = DesignSurface1.SelectedObject.pts

                                For i As Integer = 0 To screen_dimensions.Length - 1
                                    dimension_x(i) = screen_dimensions(i).X
                                    dimension_z(i) = screen_dimensions(i).Y
                                Next

                                Array.Sort(dimension_x)
                                Array.Sort(dimension_z)

                                Dim wid As Double = dimension_x(dimension_x.Length - 1) - dimension_x(0)
                                Dim len As Double = dimension_z(dimension_z.Length - 1) - dimension_z(0)

                                If out_room = True And wid <= roomGraphicobject.Width _
                                 And len <= roomGraphicobject.Height And (1 - w / chregf) <= 0.0001 Then
                                    recentBlockupdate(sx, sz)
                                    editblockupdate()
                                    placeInRoom()
                                Else
                                    ' Reject branch. All saved vertices, the height and the vertex
                                    ' count are restored on the object.
                                    ' irregList_SelectedIndexChanged is then called with Nothing
                                    ' arguments to reload the vertex fields, and the block is
                                    ' rebuilt.
                                    MsgBox("Object is either out of room or intersecting with other object, hence retaining the old configuration", MsgBoxStyle.Information)
                                    For i As Integer = 0 To blocknumsavesave1 - 1

                                        blockObject(Block_id).poly.irreg.vert(i).x = blockvertXsaveirreg(i)
                                        blockObject(Block_id).poly.irreg.vert(i).y = blockvertYsaveirreg(i)
                                        blockObject(Block_id).poly.irreg.vert(i).z = blockvertZsaveirreg(i)
                                        blockObject(Block_id).poly.irreg.vert(i).xunit = blockvertXunitsaveirreg(i)
                                        blockObject(Block_id).poly.irreg.vert(i).yunit = blockvertYunitsaveirreg(i)
                                        blockObject(Block_id).poly.irreg.vert(i).zunit = blockvertZunitsaveirreg(i)

                                    Next
                                    blockObject(Block_id).poly.irreg.height = blockhghsaveirreg
                                    blockObject(Block_id).poly.irreg.hunit = blockhghunitsaveirreg
                                    blockObject(Block_id).poly.irreg.num = blocknumsavesave1

                                    editBlockIrregHgh.Text = blockhghsaveirreg
                                    editBlockIrregHghUnit.SelectedIndex = blockhghunitsaveirreg
                                    irregList_SelectedIndexChanged(Nothing, Nothing)

                                    recentBlockupdate(sx, sz)
                                    editblockupdate()
                                End If
                            Else
                                recentBlockupdate(sx, sz)
                                editblockupdate()
                            End If
                            reg.Dispose()

                        End If

                    End If
                End If

            Case 5
                ' The baffle branch runs checkforBaffle before reading anything and leaves when it
                ' returns False. Unlike the other branches, it does not check the selection first.
                If checkforBaffle() = False Then Exit Sub
                ' Snapshot of the baffle's end point, start point, plane and their units, written
                ' back by the reject branch.
                Dim xsave_baffle As Double = arlBaffleObject(Baffle_id).Ex
                Dim zsave_baffle As Double
                zsave_baffle = arlBaffleObject(Baffle_id).Ez
                Dim ysave_baffle As Double
                ysave_baffle = arlBaffleObject(Baffle_id).Ey
                Dim xpossave_baffle As Double = arlBaffleObject(Baffle_id).Sx

                Dim ypossave_baffle As Double = arlBaffleObject(Baffle_id).Sy
                Dim zpossave_baffle As Double = arlBaffleObject(Baffle_id).Sz
                Dim plane_val As Integer
                plane_val = arlBaffleObject(Baffle_id).plane
                Dim xsaveunit_baffle As Integer
                xsaveunit_baffle = arlBaffleObject(Baffle_id).ExUnit
                Dim zsaveunit_baffle As Integer
                zsaveunit_baffle = arlBaffleObject(Baffle_id).EzUnit
                Dim ysaveunit_baffle As Integer
                ysaveunit_baffle = arlBaffleObject(Baffle_id).EyUnit
                Dim xposunitsave_baffle As Integer
                xposunitsave_baffle = arlBaffleObject(Baffle_id).SxUnit
                Dim yposunitsave_baffle As Integer
                yposunitsave_baffle = arlBaffleObject(Baffle_id).SyUnit
                Dim zposunitsave_baffle As Integer
                zposunitsave_baffle = arlBaffleObject(Baffle_id).SzUnit
                Dim y1 As Double
                Dim y2 As Double
                Dim y3 As Double
                ' y1 and y2 are the typed start and end heights in feet, and y3 is the room
                ' height. Only y2 is used in the height test, so the end height is the one limited
                ' by the ceiling.
                y1 = returntofeetindex(CDbl(editbafflestartY.Text), editbafflestartYUnit.SelectedIndex)
                y2 = returntofeetindex(CDbl(editbaffleEndY.Text), editbaffleEndYUnit.SelectedIndex)
                y3 = returnToFeet(objRoom.RoomHeight, objRoom.RoomHUnit)

                If Not changeBaffleName1() Then Exit Sub
                ' snapTheBaffle runs after the name check and before the start X and Z are read.
                ' Those values are used without unit conversion.
                snapTheBaffle()
                Dim sx1 As Double
                Dim sz1 As Double
                sx1 = CDbl(editbafflestartX.Text) * convertGraphLength + Origin_x
                sz1 = CDbl(editbafflestartZ.Text) * convertGraphLength + Origin_y
                ' The baffle is rebuilt and tested only when the saved start X is not negative.
                ' Otherwise a message is shown and nothing is changed.
                If xpossave_baffle >= 0 Then

                    recentBaffleUpdate(sx1, sz1)

                    Dim selectionObject As GraphicObject
                    Dim reg As Region

                    selectionObject = arlBaffleObject(Baffle_id).baffleGraphicObject
                    Pat.Reset()
                    Dim wid As Double
                    Dim hgh As Double
                    wid = selectionObject.Width
                    hgh = selectionObject.Height
                    ' A baffle can have zero width or height on the surface. That would give an
                    ' empty rectangle and so an empty region, so each zero extent is replaced by 3
                    ' to keep the region able to report overlaps.
                    If wid = 0 Then
                        wid = 3
                    End If
                    If hgh = 0 Then
                        hgh = 3
                    End If
                    Pat.AddRectangle(New Rectangle(CInt(selectionObject.X), _
                                       CInt(selectionObject.Y), _
                                       CInt(wid), _
                                       CInt(hgh)))
                    reg = New Region(Pat)

                    ' For plane index 2 the collision and height tests are skipped, and the baffle
                    ' is rebuilt and the editor refreshed directly.
                    If Not editbafflePlane.SelectedIndex = 2 Then

                        ' Enters the check branch when intersect reports True or the end height
                        ' exceeds the room height. With a 10 ft room and an end height of 11 ft, 1
                        ' - 10 / 11 = 0.09, so the branch is taken. The change is kept only with
                        ' out_room True, the height within limits and the baffle graphic no larger
                        ' than the room.
                        If intersect(reg, -1, -1, Baffle_id, -1, -1, -1, -1, -1, create_intersect) Or (1 - y3 / y2) > 0.0001 Then

                            If out_room = True And arlBaffleObject(Baffle_id).baffleGraphicObject.Width <= roomGraphicobject.Width _
                             And arlBaffleObject(Baffle_id).baffleGraphicObject.Height <= roomGraphicobject.Height And (1 - y3 / y2) <= 0.0001 Then

                                recentBaffleUpdate(sx1, sz1)
                                editBaffleupdate()
                                placeInRoom()
                            Else

                                ' Reject branch. Units and start and end values are restored, and
                                ' the baffle is rebuilt from the restored start X and Z.
                                MsgBox("Object is either out of room or intersecting with other object, hence deleting the new object and retaining the old object", MsgBoxStyle.Information)

                                editbaffleEndYUnit.SelectedIndex = ysaveunit_baffle
                                editbaffleEndXUnit.SelectedIndex = xsaveunit_baffle
                                editbaffleEndZUnit.SelectedIndex = zsaveunit_baffle

                                editbafflestartXUnit.SelectedIndex = xposunitsave_baffle
                                editbafflestartYUnit.SelectedIndex = yposunitsave_baffle
                                editbafflestartZUnit.SelectedIndex = zposunitsave_baffle

                                ' The selection is cleared while the plane combo is set back and
                                ' restored right after. Anything run from that change sees no
                                ' selected object.
                                Dim gobj As GraphicObject
                                gobj = DesignSurface1.SelectedObject
                                DesignSurface1.SelectedObject = Nothing

                                editbafflePlane.SelectedIndex = plane_val

                                DesignSurface1.SelectedObject = gobj
                                editbaffleEndY.Text = ysave_baffle
                                editbaffleEndX.Text = xsave_baffle
                                editbaffleEndZ.Text = zsave_baffle
                                editbafflestartX.Text = xpossave_baffle
                                editbafflestartY.Text = ypossave_baffle
                                editbafflestartZ.Text = zpossave_baffle
                                sx1 = CDbl(editbafflestartX.Text) * convertGraphLength + Origin_x
                                sz1 = CDbl(editbafflestartZ.Text) * convertGraphLength + Origin_y
                                recentBaffleUpdate(sx1, sz1)

                                editBaffleupdate()
                            End If
                        Else
                            recentBaffleUpdate(sx1, sz1)
                            editBaffleupdate()
                        End If

                    Else
                        recentBaffleUpdate(sx1, sz1)
                        editBaffleupdate()
                    End If
                    reg.Dispose()
                Else
                    MsgBox("Start X for Baffle object not be less than 0", MsgBoxStyle.Information)
                End If

        End Select

        ' Runs after every branch that finished without Exit Sub, including rejected edits, but
        ' only while a selection remains.
        If DesignSurface1.SelectedObject IsNot Nothing Then
            callTheUpdate()
        End If

    End Sub

End Class
