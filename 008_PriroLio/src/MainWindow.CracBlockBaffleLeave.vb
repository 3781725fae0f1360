Imports Microsoft.Msdn.Samples.GraphicObjects
Imports DALNOTIX_Tool.Welvoro.RSF
Imports Microsoft.Msdn.Samples.GraphicObjects.GraphicObjectBase
Imports Microsoft.VisualBasic
Imports Microsoft.Msdn.Samples.GraphicObjects.BaseLine
Imports Microsoft.Msdn.Samples.GraphicsSurface
Imports System.io
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Runtime.Serialization.Formatters
Imports System.Guid
Imports System.String
Imports PriroLio.propertygrid
Imports PriroLio.Welvoro.CoolSim
Partial Public Class MainWindow
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Crac_id selects the entry of crackObject that every unit handler here reads, so it has to
    ''' index the unit whose values fill the boxes, or each comparison runs against another unit's
    ''' data.
    ''' </summary>
    Private Sub editCrackName_Leave(sender As Object, e As EventArgs) Handles editCrackName.Leave
        ' Nothing is committed while no object is selected on the design surface.
        If DesignSurface1.SelectedObject Is Nothing Then Exit Sub
        ' Leaving a field replays an Enter key press into the field's KeyDown handler. Tabbing
        ' away therefore commits the same way pressing Enter does.
        Dim keyeventarg As New KeyEventArgs(Keys.Enter)
        ' The rename is committed before the length check. The check below therefore does not stop
        ' a short name reaching KeyDown; it only warns and returns focus to the box.
        If editCrackName.Text <> crackObject(Crac_id).name Then
            ' The box that raised Leave is passed on as sender, so the KeyDown handler gets the
            ' same arguments it would get from a real Enter press in this box.
            editcrackname_Keydown(sender, keyeventarg)
        End If
        ' The limit is at least 4 characters: "CR-1" passes, "CR1" does not.
        If editCrackName.Text.Length < 4 Then
            ' The length test reads the box after the KeyDown call, so it checks whatever text
            ' that handler left in the box.
            MsgBox("CRAC Name should not be less than 4 characters ")
            ' With focus back in the box, the next move away fires Leave again, so the warning
            ' repeats until the box holds 4 or more characters.
            editCrackName.Focus()
        End If
    End Sub

    ''' <summary>
    ''' X position is compared unscaled, unlike Len and Wid below. CDbl converts the text directly,
    ''' so the box is expected to hold a number when focus leaves; the temperature fields further
    ''' down test IsNumeric first.
    ''' </summary>
    Private Sub editCrackXInput_Leave(sender As Object, e As EventArgs) Handles editCrackXInput.Leave
        If DesignSurface1.SelectedObject Is Nothing Then Exit Sub
        Dim keyeventarg As New KeyEventArgs(Keys.Enter)
        ' The text is compared with the stored value rounded to 2 places, so a field left
        ' untouched does not re-commit. For example, XPos 3.14159 against text 3.14 is equal.
        ' Math.Round rounds midpoints to even, so 0.125 becomes 0.12.
        If (CDbl(editCrackXInput.Text) = Math.Round(crackObject(Crac_id).XPos, 2)) = False Then
            ' editcrackXInput_Keydown does the actual commit; this handler only decides whether to
            ' call it.
            editcrackXInput_Keydown(sender, keyeventarg)
        End If
    End Sub

    ''' <summary>
    ''' Y mirrors the X handler, comparing against YPos at 2 places, so both coordinates of a unit
    ''' commit under the same rule.
    ''' </summary>
    Private Sub editCrackYInput_Leave(sender As Object, e As EventArgs) Handles editCrackYInput.Leave
        If DesignSurface1.SelectedObject Is Nothing Then Exit Sub
        Dim keyeventarg As New KeyEventArgs(Keys.Enter)
        If (CDbl(editCrackYInput.Text) = Math.Round(crackObject(Crac_id).YPos, 2)) = False Then
            ' Unlike Len, Wid and Hgh, a position change is not followed by an updateBttn click.
            editcrackyInput_Keydown(sender, keyeventarg)

        End If
    End Sub

    ''' <summary>
    ''' Len is the first of three size fields whose commit is followed by updateBttn's Click; the
    ''' position and thermal fields commit without it.
    ''' </summary>
    Private Sub editCrackLenInput_Leave(sender As Object, e As EventArgs) Handles editCrackLenInput.Leave
        If DesignSurface1.SelectedObject Is Nothing Then Exit Sub
        Dim keyeventarg As New KeyEventArgs(Keys.Enter)
        ' Len is held in graph units and shown divided by convertGraphLength. For example, Len 250
        ' with convertGraphLength 100 shows as 2.5, so typing 2.5 counts as unchanged.
        If (CDbl(editCrackLenInput.Text) = Math.Round((crackObject(Crac_id).Len / convertGraphLength), 2)) = False Then
            editcracklenInput_Keydown(sender, keyeventarg)
            ' Size edits also fire updateBttn's Click handler. It runs after the KeyDown commit,
            ' so it sees the new value.
            updateBttn.PerformClick()
        End If
    End Sub

    ''' <summary>
    ''' Wid uses the same scaling as Len: Wid 80 with convertGraphLength 100 shows as 0.8, and
    ''' leaving the box with 0.8 commits nothing.
    ''' </summary>
    Private Sub editCrackWidInput_Leave(sender As Object, e As EventArgs) Handles editCrackWidInput.Leave
        If DesignSurface1.SelectedObject Is Nothing Then Exit Sub
        Dim keyeventarg As New KeyEventArgs(Keys.Enter)
        If (CDbl(editCrackWidInput.Text) = Math.Round((crackObject(Crac_id).Wid / convertGraphLength), 2)) = False Then
            editcrackwidInput_Keydown(sender, keyeventarg)
            ' PerformClick raises updateBttn's Click inside this handler, so that work finishes
            ' before Leave returns.
            updateBttn.PerformClick()
        End If
    End Sub

    Private Sub editCrackHghInput_Leave(sender As Object, e As EventArgs) Handles editCrackHghInput.Leave
        If DesignSurface1.SelectedObject Is Nothing Then Exit Sub
        Dim keyeventarg As New KeyEventArgs(Keys.Enter)
        ' Unlike Len and Wid, height is compared without dividing by convertGraphLength.
        If (CDbl(editCrackHghInput.Text) = Math.Round((crackObject(Crac_id).Hgh), 2)) = False Then
            ' A Hgh of 2.5 is shown and compared as 2.5 itself, whereas a Len of 2.5 would appear
            ' as 0.025 with convertGraphLength 100.
            editcrackhghInput_Keydown(sender, keyeventarg)
            updateBttn.PerformClick()
        End If
    End Sub

    ''' <summary>
    ''' Air flow is compared unscaled at 2 places, so a stored 12.3456 matches text 12.35 and
    ''' leaving the box with 12.35 commits nothing.
    ''' </summary>
    Private Sub editCrackairflowInput_Leave(sender As Object, e As EventArgs) Handles editCrackairflowInput.Leave
        If DesignSurface1.SelectedObject Is Nothing Then Exit Sub
        Dim keyeventarg As New KeyEventArgs(Keys.Enter)
        If (CDbl(editCrackairflowInput.Text) = Math.Round((crackObject(Crac_id).airFlow), 2)) = False Then
            editcrackairflowInput_Keydown(sender, keyeventarg)
        End If
    End Sub

    ''' <summary>
    ''' Unlike the position and size fields, this field commits on non-numeric text too, leaving the
    ''' KeyDown handler to deal with it.
    ''' </summary>
    Private Sub editCrackTempDropInput_Leave(sender As Object, e As EventArgs) Handles editCrackTempDropInput.Leave
        If DesignSurface1.SelectedObject Is Nothing Then Exit Sub
        Dim keyeventarg As New KeyEventArgs(Keys.Enter)
        ' OrElse stops evaluating once the text is not numeric, so "abc" or an empty box goes
        ' straight to KeyDown and CDbl is never reached.
        If Not IsNumeric(editCrackTempDropInput.Text) OrElse (CDbl(editCrackTempDropInput.Text) = Math.Round((crackObject(Crac_id).tempDrop), 2)) = False Then
            editcracktempdropInput_Keydown(sender, keyeventarg)
        End If
    End Sub

    Private Sub editCrackHeatRejecInput_Leave(sender As Object, e As EventArgs) Handles editCrackHeatRejecInput.Leave
        If DesignSurface1.SelectedObject Is Nothing Then Exit Sub
        Dim keyeventarg As New KeyEventArgs(Keys.Enter)
        ' Heat rejection is compared at 3 places: 1.23456 matches 1.235, not 1.23.
        If Not IsNumeric(editCrackHeatRejecInput.Text) OrElse (CDbl(editCrackHeatRejecInput.Text) = Math.Round((crackObject(Crac_id).heatRejec), 3)) = False Then
            ' Same OrElse order as temperature drop: a box that is not numeric reaches KeyDown
            ' without conversion, a numeric one only when it differs at 3 places.
            editcrackheatrejecInput_Keydown(sender, keyeventarg)
        End If
    End Sub

    ''' <summary>
    ''' Supply temperature is the only handler here that itself writes to data beyond the KeyDown
    ''' call, namely the inline entries held in ArrAllDuctInfo.
    ''' </summary>
    Private Sub editCrackSupTempInput_Leave(sender As Object, e As EventArgs) Handles editCrackSupTempInput.Leave
        If DesignSurface1.SelectedObject Is Nothing Then Exit Sub
        Dim keyeventarg As New KeyEventArgs(Keys.Enter)
        If Not IsNumeric(editCrackSupTempInput.Text) OrElse (CDbl(editCrackSupTempInput.Text) = Math.Round((crackObject(Crac_id).supTemp), 2)) = False Then
            ' The commit comes first, and the duct copy below reads editCrackSupTempInput.Text
            ' again, so it uses whatever text the KeyDown handler left in the box.
            editcracksuptempInput_Keydown(sender, keyeventarg)
            ' Duct entries are refreshed only for units with Ductflag = 1, and only after the
            ' KeyDown commit. The copy therefore follows an accepted change, never an unchanged
            ' field.
            If (crackObject(Crac_id).Ductflag = 1) Then
                ' A zero or negative supply temperature is committed to the unit but is not copied
                ' into the duct entries.
                If editCrackSupTempInput.Text <> "" And CDbl(editCrackSupTempInput.Text) > 0 Then
                    ' With no duct list there is nothing to update, and the handler ends after the
                    ' commit.
                    If Not ArrAllDuctInfo Is Nothing Then
                        Dim I As Integer
                        ' For an empty list Count - 1 is -1, so the loop body never runs.
                        For I = 0 To ArrAllDuctInfo.Count - 1
                            Dim mainduct As New MainDuctVO
                            ' DirectCast throws if ArrAllDuctInfo holds anything other than
                            ' MainDuctVO. The same applies to InlineCrackInfoVO below.
                            mainduct = DirectCast(ArrAllDuctInfo(I), MainDuctVO)
                            ' A null duct entry is skipped, and the search goes on to the next
                            ' duct.
                            If Not mainduct Is Nothing Then
                                ' A duct with no inline list is passed over the same way.
                                If Not mainduct.ArrInlineCrackInfo Is Nothing Then
                                    Dim j As Integer
                                    ' Entries are walked duct by duct, then entry by entry, so
                                    ' "first match" means the earliest duct in ArrAllDuctInfo,
                                    ' then the earliest entry within it.
                                    For j = 0 To mainduct.ArrInlineCrackInfo.Count - 1
                                        Dim crackInfo As New InlineCrackInfoVO
                                        crackInfo = DirectCast(mainduct.ArrInlineCrackInfo(j), InlineCrackInfoVO)
                                        ' Inline duct entries are linked to a unit only by name,
                                        ' using the unit's current name. An entry saved under a
                                        ' name the unit no longer has is not found.
                                        If crackObject(Crac_id).name = crackInfo.CrackName Then
                                            ' The stored duct temperature is in kelvin, converted
                                            ' from the value and the unit chosen in
                                            ' editCrackSupTempUnit. Changing the unit list order
                                            ' changes what SelectedIndex means to returntokelvinAbsolute.
                                            crackInfo.Temprature = returntokelvinAbsolute(CDbl(editCrackSupTempInput.Text), editCrackSupTempUnit.SelectedIndex)
                                            ' Only the first inline entry whose CrackName matches
                                            ' is updated, across all ducts. Any later entry with
                                            ' the same name keeps its old temperature.
                                            Exit Sub
                                        End If
                                    Next
                                End If
                            End If
                        Next
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Thermostat follows the temperature-drop pattern: non-numeric text always reaches KeyDown,
    ''' and numeric text only when it differs from thermoStat rounded to 2 places. For example, a
    ''' stored 21.996 matches text 22.
    ''' </summary>
    Private Sub editthermotemp_Leave(sender As Object, e As EventArgs) Handles editthermotemp.Leave
        If DesignSurface1.SelectedObject Is Nothing Then Exit Sub
        Dim keyeventarg As New KeyEventArgs(Keys.Enter)
        If Not IsNumeric(editthermotemp.Text) OrElse (CDbl(editthermotemp.Text) = Math.Round((crackObject(Crac_id).thermoStat), 2)) = False Then
            editthermotemp_KeyDown(sender, keyeventarg)
        End If
    End Sub

    ''' <summary>
    ''' Block handlers read blockObject(Block_id), and Block_id must point at the block shown, just
    ''' as Crac_id does for units.
    ''' </summary>
    Private Sub editBlockName_Leave(sender As Object, e As EventArgs) Handles editBlockName.Leave
        If DesignSurface1.SelectedObject Is Nothing Then Exit Sub
        Dim keyeventarg As New KeyEventArgs(Keys.Enter)
        If editBlockName.Text <> blockObject(Block_id).name Then
            ' Only a changed name is committed, but the length check below runs either way, so a
            ' short stored name still triggers the warning.
            editblockname_Keydown(sender, keyeventarg)
        End If
        ' Block names follow the same order as unit names: commit first, then warn and refocus if
        ' shorter than 4 characters.
        If editBlockName.Text.Length < 4 Then
            MsgBox("Block Name should not be less than 4 characters ")
            editBlockName.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Distances come from the cuboid data under cub and are compared unscaled, so a box value of
    ''' 2.5 matches a stored 2.5 directly.
    ''' </summary>
    Private Sub editblockXDistInput_Leave(sender As Object, e As EventArgs) Handles editblockXDistInput.Leave
        If DesignSurface1.SelectedObject Is Nothing Then Exit Sub
        Dim keyeventarg As New KeyEventArgs(Keys.Enter)
        If (CDbl(editblockXDistInput.Text) = Math.Round((blockObject(Block_id).cub.Xdist), 2)) = False Then
            editblockxdistinput_Keydown(sender, keyeventarg)
        End If
    End Sub

    ''' <summary>
    ''' Y distance uses the same rule as X, against cub.Ydist.
    ''' </summary>
    Private Sub editBlockYDistInput_Leave(sender As Object, e As EventArgs) Handles editBlockYDistInput.Leave
        If DesignSurface1.SelectedObject Is Nothing Then Exit Sub
        Dim keyeventarg As New KeyEventArgs(Keys.Enter)
        If (CDbl(editBlockYDistInput.Text) = Math.Round((blockObject(Block_id).cub.Ydist), 2)) = False Then
            editblockydistinput_Keydown(sender, keyeventarg)
        End If
    End Sub

    ''' <summary>
    ''' Z distance completes the triple, against cub.Zdist.
    ''' </summary>
    Private Sub editblockZDistInput_Leave(sender As Object, e As EventArgs) Handles editblockZDistInput.Leave
        If DesignSurface1.SelectedObject Is Nothing Then Exit Sub
        Dim keyeventarg As New KeyEventArgs(Keys.Enter)
        If (CDbl(editblockZDistInput.Text) = Math.Round((blockObject(Block_id).cub.Zdist), 2)) = False Then
            editblockzdistinput_Keydown(sender, keyeventarg)
        End If
    End Sub

    ''' <summary>
    ''' Block length is compared against cub.length with no convertGraphLength division, unlike the
    ''' unit Len field, and no updateBttn click follows the commit.
    ''' </summary>
    Private Sub editblockLenInput_Leave(sender As Object, e As EventArgs) Handles editblockLenInput.Leave
        If DesignSurface1.SelectedObject Is Nothing Then Exit Sub
        Dim keyeventarg As New KeyEventArgs(Keys.Enter)
        If (CDbl(editblockLenInput.Text) = Math.Round((blockObject(Block_id).cub.length), 2)) = False Then
            editblockleninput_Keydown(sender, keyeventarg)
        End If
    End Sub

    Private Sub editblockWidInput_Leave(sender As Object, e As EventArgs) Handles editblockWidInput.Leave
        If DesignSurface1.SelectedObject Is Nothing Then Exit Sub
        Dim keyeventarg As New KeyEventArgs(Keys.Enter)
        ' Not (a = b) is the same test as the (a = b) = False form used elsewhere; both commit
        ' only when the values differ.
        If Not (CDbl(editblockWidInput.Text) = Math.Round(blockObject(Block_id).cub.width, 2)) Then
            editblockwidinput_Keydown(sender, keyeventarg)
        End If
    End Sub

    ''' <summary>
    ''' Cuboid height is checked here; the cylinder height has its own box further down.
    ''' </summary>
    Private Sub editblockHghInput_Leave(sender As Object, e As EventArgs) Handles editblockHghInput.Leave
        If DesignSurface1.SelectedObject Is Nothing Then Exit Sub
        Dim keyeventarg As New KeyEventArgs(Keys.Enter)
        If (CDbl(editblockHghInput.Text) = Math.Round((blockObject(Block_id).cub.height), 2)) = False Then
            editblockhghinput_Keydown(sender, keyeventarg)
        End If
    End Sub

    ''' <summary>
    ''' Vertex coordinates go through irregList. The vertex checked is the one selected there, so
    ''' changing the list selection changes which stored point this box is compared with.
    ''' </summary>
    Private Sub editBlockIrregX_Leave(sender As Object, e As EventArgs) Handles editBlockIrregX.Leave
        If DesignSurface1.SelectedObject Is Nothing Then Exit Sub
        Dim keyeventarg As New KeyEventArgs(Keys.Enter)
        ' A vertex must be selected in irregList. Otherwise SelectedIndex is -1 and vert(-1)
        ' throws.
        Dim selectedIndex As Integer = irregList.SelectedIndex
        If (CDbl(editBlockIrregX.Text) = Math.Round((blockObject(Block_id).poly.irreg.vert(selectedIndex).x), 2)) = False Then
            editblockirregx_Keydown(sender, keyeventarg)
        End If
    End Sub

    ''' <summary>
    ''' Y uses the same selected vertex as X, and selectedIndex is read once, before the comparison.
    ''' </summary>
    Private Sub editBlockIrregY_Leave(sender As Object, e As EventArgs) Handles editBlockIrregY.Leave
        If DesignSurface1.SelectedObject Is Nothing Then Exit Sub
        Dim keyeventarg As New KeyEventArgs(Keys.Enter)
        Dim selectedIndex As Integer = irregList.SelectedIndex
        If (CDbl(editBlockIrregY.Text) = Math.Round((blockObject(Block_id).poly.irreg.vert(selectedIndex).y), 2)) = False Then
            editblockirregy_Keydown(sender, keyeventarg)
        End If
    End Sub

    ''' <summary>
    ''' Z completes the vertex triple; all three handlers read poly.irreg.vert at
    ''' irregList.SelectedIndex.
    ''' </summary>
    Private Sub editBlockIrregZ_Leave(sender As Object, e As EventArgs) Handles editBlockIrregZ.Leave
        If DesignSurface1.SelectedObject Is Nothing Then Exit Sub
        Dim keyeventarg As New KeyEventArgs(Keys.Enter)
        Dim selectedIndex As Integer = irregList.SelectedIndex
        If (CDbl(editBlockIrregZ.Text) = Math.Round((blockObject(Block_id).poly.irreg.vert(selectedIndex).z), 2)) = False Then
            editblockirregz_Keydown(sender, keyeventarg)
        End If
    End Sub

    ''' <summary>
    ''' Irregular-polygon height is one value for the whole shape, so no vertex selection is read
    ''' here.
    ''' </summary>
    Private Sub editBlockIrregHgh_Leave(sender As Object, e As EventArgs) Handles editBlockIrregHgh.Leave
        If DesignSurface1.SelectedObject Is Nothing Then Exit Sub
        Dim keyeventarg As New KeyEventArgs(Keys.Enter)
        If (CDbl(editBlockIrregHgh.Text) = Math.Round((blockObject(Block_id).poly.irreg.height), 2)) = False Then
            editblockirreghgh_Keydown(sender, keyeventarg)
        End If
    End Sub

    ''' <summary>
    ''' The side count, start point, height and length that follow all belong to poly.reg, the
    ''' regular-polygon data of the block.
    ''' </summary>
    Private Sub editBlocknumSides_Leave(sender As Object, e As EventArgs) Handles editBlocknumSides.Leave
        If DesignSurface1.SelectedObject Is Nothing Then Exit Sub
        Dim keyeventarg As New KeyEventArgs(Keys.Enter)
        ' The side count is compared as entered, with no rounding, so any difference in the text's
        ' numeric value counts as a change.
        If (editBlocknumSides.Text = blockObject(Block_id).poly.reg.num) = False Then
            editblocknumsides_Keydown(sender, keyeventarg)
        End If
    End Sub

    ''' <summary>
    ''' VB names are not case-sensitive, so startX, StartY and startz reach the members of poly.reg
    ''' however those are cased where they are declared.
    ''' </summary>
    Private Sub editblockstartX_Leave(sender As Object, e As EventArgs) Handles editblockstartX.Leave
        If DesignSurface1.SelectedObject Is Nothing Then Exit Sub
        Dim keyeventarg As New KeyEventArgs(Keys.Enter)
        If (CDbl(editblockstartX.Text) = Math.Round((blockObject(Block_id).poly.reg.startX), 2)) = False Then
            editblockstartx_Keydown(sender, keyeventarg)
        End If
    End Sub

    Private Sub editBlockstartY_Leave(sender As Object, e As EventArgs) Handles editBlockstartY.Leave
        If DesignSurface1.SelectedObject Is Nothing Then Exit Sub
        Dim keyeventarg As New KeyEventArgs(Keys.Enter)
        If (CDbl(editBlockstartY.Text) = Math.Round((blockObject(Block_id).poly.reg.StartY), 2)) = False Then
            editblockstarty_Keydown(sender, keyeventarg)
        End If
    End Sub

    Private Sub editBlockstartZ_Leave(sender As Object, e As EventArgs) Handles editBlockstartZ.Leave
        If DesignSurface1.SelectedObject Is Nothing Then Exit Sub
        Dim keyeventarg As New KeyEventArgs(Keys.Enter)
        If (CDbl(editBlockstartZ.Text) = Math.Round((blockObject(Block_id).poly.reg.startz), 2)) = False Then
            editblockstartz_Keydown(sender, keyeventarg)
        End If
    End Sub

    ''' <summary>
    ''' Regular-polygon height is compared at 2 places, separately from the irregular and cuboid
    ''' heights.
    ''' </summary>
    Private Sub editblockReghgh_Leave(sender As Object, e As EventArgs) Handles editblockReghgh.Leave
        If DesignSurface1.SelectedObject Is Nothing Then Exit Sub
        Dim keyeventarg As New KeyEventArgs(Keys.Enter)
        If (CDbl(editblockReghgh.Text) = Math.Round((blockObject(Block_id).poly.reg.height), 2)) = False Then
            editblockreghgh_Keydown(sender, keyeventarg)
        End If
    End Sub

    ''' <summary>
    ''' Regular-polygon length is compared unscaled at 2 places.
    ''' </summary>
    Private Sub editblockreglen_Leave(sender As Object, e As EventArgs) Handles editblockreglen.Leave
        If DesignSurface1.SelectedObject Is Nothing Then Exit Sub
        Dim keyeventarg As New KeyEventArgs(Keys.Enter)
        If (CDbl(editblockreglen.Text) = Math.Round((blockObject(Block_id).poly.reg.length), 2)) = False Then
            editblockreglen_Keydown(sender, keyeventarg)
        End If
    End Sub

    ''' <summary>
    ''' The cylinder fields read blockObject(Block_id).cyl: radius, centre coordinates and height,
    ''' each compared at 2 places.
    ''' </summary>
    Private Sub editBlockRad_Leave(sender As Object, e As EventArgs) Handles editBlockRad.Leave
        If DesignSurface1.SelectedObject Is Nothing Then Exit Sub
        Dim keyeventarg As New KeyEventArgs(Keys.Enter)
        If (CDbl(editBlockRad.Text) = Math.Round((blockObject(Block_id).cyl.Rad), 2)) = False Then
            editblockrad_Keydown(sender, keyeventarg)
        End If
    End Sub

    ''' <summary>
    ''' The X centre is checked against cyl.Xcent.
    ''' </summary>
    Private Sub editBlockXcent_Leave(sender As Object, e As EventArgs) Handles editBlockXcent.Leave
        If DesignSurface1.SelectedObject Is Nothing Then Exit Sub
        Dim keyeventarg As New KeyEventArgs(Keys.Enter)
        If (CDbl(editBlockXcent.Text) = Math.Round((blockObject(Block_id).cyl.Xcent), 2)) = False Then
            editblockxcent_Keydown(sender, keyeventarg)
        End If
    End Sub

    Private Sub editBlockYcent_Leave(sender As Object, e As EventArgs) Handles editBlockYcent.Leave
        If DesignSurface1.SelectedObject Is Nothing Then Exit Sub
        Dim keyeventarg As New KeyEventArgs(Keys.Enter)
        If (CDbl(editBlockYcent.Text) = Math.Round((blockObject(Block_id).cyl.Ycent), 2)) = False Then
            editblockycent_Keydown(sender, keyeventarg)
        End If
    End Sub

    Private Sub editBlockZcent_Leave(sender As Object, e As EventArgs) Handles editBlockZcent.Leave
        If DesignSurface1.SelectedObject Is Nothing Then Exit Sub
        Dim keyeventarg As New KeyEventArgs(Keys.Enter)
        If (CDbl(editBlockZcent.Text) = Math.Round((blockObject(Block_id).cyl.zcent), 2)) = False Then
            editblockzcent_Keydown(sender, keyeventarg)
        End If
    End Sub

    ''' <summary>
    ''' editBlockHgh and editblockHghInput are separate boxes: this one checks cyl.height, the other
    ''' checks cub.height.
    ''' </summary>
    Private Sub editBlockHgh_Leave(sender As Object, e As EventArgs) Handles editBlockHgh.Leave
        If DesignSurface1.SelectedObject Is Nothing Then Exit Sub
        Dim keyeventarg As New KeyEventArgs(Keys.Enter)
        If (CDbl(editBlockHgh.Text) = Math.Round((blockObject(Block_id).cyl.height), 2)) = False Then
            editblockhgh_Keydown(sender, keyeventarg)
        End If
    End Sub

    ''' <summary>
    ''' Heat generation is compared at 3 places: a stored 12.3456 matches text 12.346, while text
    ''' 12.345 would commit.
    ''' </summary>
    Private Sub editblockheatgenInput_Leave(sender As Object, e As EventArgs) Handles editblockheatgenInput.Leave
        If DesignSurface1.SelectedObject Is Nothing Then Exit Sub
        Dim keyeventarg As New KeyEventArgs(Keys.Enter)
        If (CDbl(editblockheatgenInput.Text) = Math.Round((blockObject(Block_id).heat), 3)) = False Then
            editblockheatgeninput_Keydown(sender, keyeventarg)

        End If
    End Sub

#Region "Baffle"

    ''' <summary>
    ''' The baffle handlers index arlBaffleObject with Baffle_id, which has to point at the baffle
    ''' shown.
    ''' </summary>
    Private Sub editbaffleName_Leave(sender As Object, e As EventArgs) Handles editbaffleName.Leave
        ' Any exception from the lookup, the commit or the length check is swallowed here, so
        ' leaving the name box never raises an error. The baffle coordinate handlers below have no
        ' such Try.
        Try
            ' Exit Sub inside Try leaves the method normally, and the Catch is not involved.
            If DesignSurface1.SelectedObject Is Nothing Then Exit Sub
            Dim keyeventarg As New KeyEventArgs(Keys.Enter)
            If editbaffleName.Text <> arlBaffleObject(Baffle_id).name Then
                editbafflename_Keydown(sender, keyeventarg)
            End If
            If editbaffleName.Text.Length < 4 Then
                MsgBox("Baffle Name should not be less than 4 characters ")
                editbaffleName.Focus()
            End If
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Start X has no IsNumeric guard, unlike End X below, so this box is expected to hold a number
    ''' when focus leaves.
    ''' </summary>
    Private Sub editbafflestartX_Leave(sender As Object, e As EventArgs) Handles editbafflestartX.Leave
        If DesignSurface1.SelectedObject Is Nothing Then Exit Sub
        Dim keyeventarg As New KeyEventArgs(Keys.Enter)
        ' This uses the same rule as the other fields: commit only if the text differs from the
        ' stored coordinate rounded to 2 places.
        If CDbl(editbafflestartX.Text) <> Math.Round(arlBaffleObject(Baffle_id).Sx, 2) Then
            editbafflestartx_Keydown(sender, keyeventarg)
        End If
    End Sub

    Private Sub editbaffleEndX_Leave(sender As Object, e As EventArgs) Handles editbaffleEndX.Leave
        If DesignSurface1.SelectedObject Is Nothing Then Exit Sub
        Dim keyeventarg As New KeyEventArgs(Keys.Enter)
        ' Non-numeric End X text is replaced by the stored Ex before conversion, so CDbl receives
        ' a number. For Ex 2.5 the box gets 2.5 and nothing commits. For Ex 1.236 it gets 1.236,
        ' which differs from the rounded 1.24, so KeyDown runs with the restored value.
        If Not IsNumeric(editbaffleEndX.Text) Then editbaffleEndX.Text = arlBaffleObject(Baffle_id).Ex
        If CDbl(editbaffleEndX.Text) <> Math.Round(arlBaffleObject(Baffle_id).Ex, 2) Then
            editbaffleendx_Keydown(sender, keyeventarg)
        End If
    End Sub

    Private Sub editbafflestartY_Leave(sender As Object, e As EventArgs) Handles editbafflestartY.Leave
        If DesignSurface1.SelectedObject Is Nothing Then Exit Sub
        Dim keyeventarg As New KeyEventArgs(Keys.Enter)
        If CDbl(editbafflestartY.Text) <> Math.Round(arlBaffleObject(Baffle_id).Sy, 2) Then
            editbafflestarty_Keydown(sender, keyeventarg)
        End If
    End Sub

    Private Sub editbaffleEndY_Leave(sender As Object, e As EventArgs) Handles editbaffleEndY.Leave
        If DesignSurface1.SelectedObject Is Nothing Then Exit Sub
        Dim keyeventarg As New KeyEventArgs(Keys.Enter)
        ' End Y restores from Ey in the same way, with the same extra commit when Ey has more than
        ' 2 decimal places.
        If Not IsNumeric(editbaffleEndY.Text) Then editbaffleEndY.Text = arlBaffleObject(Baffle_id).Ey
        If CDbl(editbaffleEndY.Text) <> Math.Round(arlBaffleObject(Baffle_id).Ey, 2) Then
            editbaffleendy_Keydown(sender, keyeventarg)

        End If
    End Sub

    ''' <summary>
    ''' Start Z mirrors start X and start Y, checking Sz at 2 places with no IsNumeric guard.
    ''' </summary>
    Private Sub editbafflestartZ_Leave(sender As Object, e As EventArgs) Handles editbafflestartZ.Leave
        If DesignSurface1.SelectedObject Is Nothing Then Exit Sub
        Dim keyeventarg As New KeyEventArgs(Keys.Enter)
        If CDbl(editbafflestartZ.Text) <> Math.Round(arlBaffleObject(Baffle_id).Sz, 2) Then
            editbafflestartz_Keydown(sender, keyeventarg)
        End If
    End Sub

#End Region

End Class
