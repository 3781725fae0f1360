' Keeps the stored values of the selected block cylinder, rack, CRAC or supcool object in step
' with the unit drop-downs of the edit panel, and switches the tile-snap flag on and off. Each
' unit handler finds its object through DesignSurface1.SelectedObject and a shared index
' (Block_id, Rack_id, Crac_id or SupCool_id). It converts the stored number from its old unit to a
' base value and on into the newly chosen unit, records the new unit index, and rewrites the
' paired text box with a rounded figure. The cylinder text boxes push typed values through
' updateBttn_Click when focus leaves them. The rack make handler swaps panels and model lists and
' recomputes VEDLength from the room and rack heights.
Partial Public Class MainWindow
    Inherits System.Windows.Forms.Form

#Region "Variables"
    'Variables to track which object is selected
    Dim DO_TILE_SNAP As Boolean
#End Region

    ''' <summary>
    ''' The cylinder controls come in value and unit pairs; each unit ComboBox's SelectedIndex is
    ''' stored as the matching unit field of blockObject(Block_id).cyl, and the TextBox shows the
    ''' value in that unit.
    ''' </summary>
    Friend WithEvents editcylxyplaneyunit As System.Windows.Forms.ComboBox
    Friend WithEvents editcylxyplaneyinput As System.Windows.Forms.TextBox
    Friend WithEvents editcylxyplanerunit As System.Windows.Forms.ComboBox
    Friend WithEvents editcylxyplanezunit As System.Windows.Forms.ComboBox
    Friend WithEvents editcylxyplanezinput As System.Windows.Forms.TextBox
    Friend WithEvents editcylxyplanexunit As System.Windows.Forms.ComboBox
    Friend WithEvents editcylxyplanexinput As System.Windows.Forms.TextBox
    Friend WithEvents editcylxyplanehunit As System.Windows.Forms.ComboBox
    Friend WithEvents editcylxyplanerinput As System.Windows.Forms.TextBox
    Friend WithEvents editcylxyplanehinput As System.Windows.Forms.TextBox
    ''' <summary>
    ''' onTileSnap and offTileSnap are kept as an exclusive checked pair, and their click handlers
    ''' are what set DO_TILE_SNAP.
    ''' </summary>
    Friend WithEvents onTileSnap As System.Windows.Forms.MenuItem
    Friend WithEvents offTileSnap As System.Windows.Forms.MenuItem
    ''' <summary>
    ''' GroupBox31 is made visible by both of the make choices that
    ''' editRackMake_SelectedIndexChanged handles.
    ''' </summary>
    Friend WithEvents GroupBox31 As System.Windows.Forms.GroupBox


#Region "Top part of EditPanel"

    '***********Top part of editSelectedObjectPanel  Based on which object is selected ****************

    ''''*****Part that controls the ability to set top variables of editSelectedObjectPanel
    Private Sub editcylyzplanexunit_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles editcylyzplanexunit.SelectedIndexChanged
        ' With nothing selected, or a selection that is not a BLOCK, the change of unit only
        ' alters the ComboBox and the stored value keeps its old unit.
        If Not (DesignSurface1.SelectedObject Is Nothing) Then
            If DesignSurface1.SelectedObject.Type = "BLOCK" Then
                ' Order matters: the old xUnit is passed to returntofeetindex before it is
                ' overwritten. For example, with Xcent stored under unit index 1 and the user
                ' picking index 0, returntofeetindex(Xcent, 1) gives the base value,
                ' returnUsingUnit turns it into the index 0 figure, and only then is xUnit set to
                ' 0.
                blockObject(Block_id).cyl.Xcent = returnUsingUnit(returntofeetindex(blockObject(Block_id).cyl.Xcent, blockObject(Block_id).cyl.xUnit), editcylyzplanexunit.SelectedIndex)
                blockObject(Block_id).cyl.xUnit = editcylyzplanexunit.SelectedIndex
                ' The text box shows 4 decimals, but the stored Xcent keeps full precision; the
                ' Double is converted to text implicitly.
                editcylyzplanexinput.Text = Math.Round(blockObject(Block_id).cyl.Xcent, 4)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same convert-then-store pattern for Ycent and yUnit; the value is converted before yUnit
    ''' changes.
    ''' </summary>
    Private Sub editcylyzplaneyunit_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles editcylyzplaneyunit.SelectedIndexChanged
        If Not (DesignSurface1.SelectedObject Is Nothing) Then
            If DesignSurface1.SelectedObject.Type = "BLOCK" Then
                blockObject(Block_id).cyl.Ycent = returnUsingUnit(returntofeetindex(blockObject(Block_id).cyl.Ycent, blockObject(Block_id).cyl.yUnit), editcylyzplaneyunit.SelectedIndex)
                blockObject(Block_id).cyl.yUnit = editcylyzplaneyunit.SelectedIndex
                editcylyzplaneyinput.Text = Math.Round(blockObject(Block_id).cyl.Ycent, 4)
                ' Among the cylinder unit handlers here, only the y-centre and radius ones call
                ' editblockupdate after the text box has been refreshed.
                editblockupdate()
            End If
        End If
    End Sub

    ''' <summary>
    ''' zcent is converted from its stored zunit before zunit takes the new index, so the number
    ''' still describes the same length.
    ''' </summary>
    Private Sub editcylyzplanezunit_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles editcylyzplanezunit.SelectedIndexChanged
        If Not (DesignSurface1.SelectedObject Is Nothing) Then
            If DesignSurface1.SelectedObject.Type = "BLOCK" Then
                blockObject(Block_id).cyl.zcent = returnUsingUnit(returntofeetindex(blockObject(Block_id).cyl.zcent, blockObject(Block_id).cyl.zunit), editcylyzplanezunit.SelectedIndex)
                blockObject(Block_id).cyl.zunit = editcylyzplanezunit.SelectedIndex
                editcylyzplanezinput.Text = Math.Round(blockObject(Block_id).cyl.zcent, 4)
            End If
        End If
    End Sub

    ''' <summary>
    ''' The height follows the same pattern with hUnit; reversing the two assignments would convert
    ''' from the new unit instead of the old one.
    ''' </summary>
    Private Sub editcylyzplanehunit_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles editcylyzplanehunit.SelectedIndexChanged
        If Not (DesignSurface1.SelectedObject Is Nothing) Then
            If DesignSurface1.SelectedObject.Type = "BLOCK" Then
                blockObject(Block_id).cyl.height = returnUsingUnit(returntofeetindex(blockObject(Block_id).cyl.height, blockObject(Block_id).cyl.hUnit), editcylyzplanehunit.SelectedIndex)
                blockObject(Block_id).cyl.hUnit = editcylyzplanehunit.SelectedIndex
                editcylyzplanehinput.Text = Math.Round(blockObject(Block_id).cyl.height, 4)
            End If
        End If
    End Sub

    ''''*****Part that controls the ability to set top variables of editSelectedObjectPanel
    Private Sub editcylxyplanerunit_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles editcylxyplanerunit.SelectedIndexChanged
        ' Radius change: Rad is rescaled from rUnit into the new unit, then rUnit is stored and
        ' editblockupdate runs.
        If Not (DesignSurface1.SelectedObject Is Nothing) Then
            If DesignSurface1.SelectedObject.Type = "BLOCK" Then
                blockObject(Block_id).cyl.Rad = returnUsingUnit(returntofeetindex(blockObject(Block_id).cyl.Rad, blockObject(Block_id).cyl.rUnit), editcylxyplanerunit.SelectedIndex)
                blockObject(Block_id).cyl.rUnit = editcylxyplanerunit.SelectedIndex
                editcylxyplanerinput.Text = Math.Round(blockObject(Block_id).cyl.Rad, 4)
                editblockupdate()
            End If
        End If
    End Sub

    ''' <summary>
    ''' This xy-plane handler writes the same cyl.Xcent and xUnit as the yz-plane x handler, so
    ''' either set of controls changes one shared value.
    ''' </summary>
    Private Sub editcylxyplanexunit_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles editcylxyplanexunit.SelectedIndexChanged
        If Not (DesignSurface1.SelectedObject Is Nothing) Then
            If DesignSurface1.SelectedObject.Type = "BLOCK" Then
                blockObject(Block_id).cyl.Xcent = returnUsingUnit(returntofeetindex(blockObject(Block_id).cyl.Xcent, blockObject(Block_id).cyl.xUnit), editcylxyplanexunit.SelectedIndex)
                blockObject(Block_id).cyl.xUnit = editcylxyplanexunit.SelectedIndex
                editcylxyplanexinput.Text = Math.Round(blockObject(Block_id).cyl.Xcent, 4)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Writes the same Ycent and yUnit as the yz-plane y handler and, like it, finishes with
    ''' editblockupdate.
    ''' </summary>
    Private Sub editcylxyplaneyunit_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles editcylxyplaneyunit.SelectedIndexChanged
        If Not (DesignSurface1.SelectedObject Is Nothing) Then
            If DesignSurface1.SelectedObject.Type = "BLOCK" Then
                blockObject(Block_id).cyl.Ycent = returnUsingUnit(returntofeetindex(blockObject(Block_id).cyl.Ycent, blockObject(Block_id).cyl.yUnit), editcylxyplaneyunit.SelectedIndex)
                blockObject(Block_id).cyl.yUnit = editcylxyplaneyunit.SelectedIndex
                editcylxyplaneyinput.Text = Math.Round(blockObject(Block_id).cyl.Ycent, 4)
                editblockupdate()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Shares zcent and zunit with the yz-plane z handler; only the ComboBox and TextBox differ.
    ''' </summary>
    Private Sub editcylxyplanezunit_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles editcylxyplanezunit.SelectedIndexChanged
        If Not (DesignSurface1.SelectedObject Is Nothing) Then
            If DesignSurface1.SelectedObject.Type = "BLOCK" Then
                blockObject(Block_id).cyl.zcent = returnUsingUnit(returntofeetindex(blockObject(Block_id).cyl.zcent, blockObject(Block_id).cyl.zunit), editcylxyplanezunit.SelectedIndex)
                blockObject(Block_id).cyl.zunit = editcylxyplanezunit.SelectedIndex
                editcylxyplanezinput.Text = Math.Round(blockObject(Block_id).cyl.zcent, 4)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Shares height and hUnit with the yz-plane height handler.
    ''' </summary>
    Private Sub editcylxyplanehunit_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles editcylxyplanehunit.SelectedIndexChanged
        If Not (DesignSurface1.SelectedObject Is Nothing) Then
            If DesignSurface1.SelectedObject.Type = "BLOCK" Then
                blockObject(Block_id).cyl.height = returnUsingUnit(returntofeetindex(blockObject(Block_id).cyl.height, blockObject(Block_id).cyl.hUnit), editcylxyplanehunit.SelectedIndex)
                blockObject(Block_id).cyl.hUnit = editcylxyplanehunit.SelectedIndex
                editcylxyplanehinput.Text = Math.Round(blockObject(Block_id).cyl.height, 4)
            End If
        End If
    End Sub

#End Region

#Region "Bottom portion of editSelectedObjectPanel - Racks"

    '*********Define type of edit when rackHeatLoadUnit is selected

    Private Sub editRackHeatLoadUnit_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles editRackHeatLoadUnit.SelectedIndexChanged
        ' Only a selected RACK is converted; other selection types leave through the Exit Sub
        ' branch.
        If Not (DesignSurface1.SelectedObject Is Nothing) Then
            If DesignSurface1.SelectedObject.Type = "RACK" Then
                ' When inds is set, each rack entry has its own heat load, and editRackNumber
                ' picks which array slot is converted; otherwise slot 0 holds the single value.
                If rackObject(Rack_id).inds Then
                    Dim defindex As Integer = editRackNumber.SelectedIndex
                    ' Heat load goes through returntoWatt with the old heatloadunit, then
                    ' returnCCapUsingUnit with the new index, the same pair used for supcool
                    ' cooling capacity.
                    rackObject(Rack_id).heatload(defindex) = returnCCapUsingUnit(returntoWatt(rackObject(Rack_id).heatload(defindex), rackObject(Rack_id).heatloadunit(defindex)), editRackHeatLoadUnit.SelectedIndex)
                    rackObject(Rack_id).heatloadunit(defindex) = editRackHeatLoadUnit.SelectedIndex
                    ' Heat load is displayed to 3 decimals, the stored value keeps full precision.
                    editRackHeatLoadInput.Text = Math.Round(rackObject(Rack_id).heatload(defindex), 3)
                Else
                    ' Single-value rack: slot 0 is converted with exactly the steps of the branch
                    ' above.
                    Dim defindex As Integer = 0
                    rackObject(Rack_id).heatload(defindex) = returnCCapUsingUnit(returntoWatt(rackObject(Rack_id).heatload(defindex), rackObject(Rack_id).heatloadunit(defindex)), editRackHeatLoadUnit.SelectedIndex)
                    rackObject(Rack_id).heatloadunit(defindex) = editRackHeatLoadUnit.SelectedIndex
                    editRackHeatLoadInput.Text = Math.Round(rackObject(Rack_id).heatload(defindex), 3)
                End If
            Else : Exit Sub
            End If
        End If
    End Sub
#End Region

#Region "Bottom portion of editSelectedObjectPanel - Cracs"

    '*********Define type of edit when thermotemp is selected

    Private Sub editthermotempUnit_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles editthermotempUnit.SelectedIndexChanged
        ' Only a selected CRAC is converted; Crac_id picks the entry of crackObject.
        If Not (DesignSurface1.SelectedObject Is Nothing) Then
            If DesignSurface1.SelectedObject.Type = "CRAC" Then
                ' The thermostat uses the returntokelvinAbsolute and returntempusingUnitAbsolute pair. The old
                ' unit is still stored when this line reads it.
                crackObject(Crac_id).thermoStat = returntempusingUnitAbsolute(returntokelvinAbsolute(crackObject(Crac_id).thermoStat, crackObject(Crac_id).thermoStatUnit), editthermotempUnit.SelectedIndex)
                crackObject(Crac_id).thermoStatUnit = editthermotempUnit.SelectedIndex
                ' The thermostat is shown to 2 decimals, while the rack and supcool values are
                ' shown to 3.
                editthermotemp.Text = Math.Round(crackObject(Crac_id).thermoStat, 2)
            End If
        End If
    End Sub

    '*********Define type of edit when supcool is selected

    Private Sub editSupFlowRateUnit_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles editSupFlowRateUnit.SelectedIndexChanged
        ' Supcool handlers check for the exact lowercase type string "supcool", unlike the
        ' uppercase BLOCK, RACK and CRAC checks.
        If Not (DesignSurface1.SelectedObject Is Nothing) Then
            If DesignSurface1.SelectedObject.Type = "supcool" Then
                ' defindex picks the slot: editSupindNum.SelectedIndex when inds is set, otherwise
                ' 0. The same choice is repeated in every supcool unit handler.
                Dim defindex As Integer
                If SupCoolobject(SupCool_id).inds Then
                    defindex = editSupindNum.SelectedIndex
                Else
                    defindex = 0
                End If
                ' Flow rate passes through returnFlowtoSi with the old flowRateUnit, then
                ' returnFlowUsingUnit with the new index, before flowRateUnit is replaced.
                SupCoolobject(SupCool_id).flowRate(defindex) = returnFlowUsingUnit(returnFlowtoSi(SupCoolobject(SupCool_id).flowRate(defindex), SupCoolobject(SupCool_id).flowRateUnit(defindex)), editSupFlowRateUnit.SelectedIndex)
                SupCoolobject(SupCool_id).flowRateUnit(defindex) = editSupFlowRateUnit.SelectedIndex
                editSupFlowRate.Text = Math.Round(SupCoolobject(SupCool_id).flowRate(defindex), 3)
            End If
        End If
    End Sub

    ''' <summary>
    ''' The supply temperature of the chosen slot is rescaled, and the slot is chosen the same way
    ''' as for flow rate.
    ''' </summary>
    Private Sub editSupSupTempUnit_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles editSupSupTempUnit.SelectedIndexChanged
        If Not (DesignSurface1.SelectedObject Is Nothing) Then
            If DesignSurface1.SelectedObject.Type = "supcool" Then
                Dim defindex As Integer
                If SupCoolobject(SupCool_id).inds Then
                    defindex = editSupindNum.SelectedIndex
                Else
                    defindex = 0
                End If
                ' Converts the stored value to the base value from returntokelvinAbsolute, then into the
                ' new unit. The old unit is read before it is replaced.
                SupCoolobject(SupCool_id).supTemp(defindex) = returntempusingUnitAbsolute(returntokelvinAbsolute(SupCoolobject(SupCool_id).supTemp(defindex), SupCoolobject(SupCool_id).supTempUnit(defindex)), editSupSupTempUnit.SelectedIndex)
                SupCoolobject(SupCool_id).supTempUnit(defindex) = editSupSupTempUnit.SelectedIndex
                ' Display is rounded to 3 decimals; the stored supTemp is unrounded.
                editSupSupTemp.Text = Math.Round(SupCoolobject(SupCool_id).supTemp(defindex), 3)
            End If
        End If
    End Sub

    ''' <summary>
    ''' The handler name says Suptempdrop, but it is wired to editSupTempDropUnit through Handles,
    ''' which is what binds it.
    ''' </summary>
    Private Sub editSuptempdropUnit_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles editSupTempDropUnit.SelectedIndexChanged
        If Not (DesignSurface1.SelectedObject Is Nothing) Then
            If DesignSurface1.SelectedObject.Type = "supcool" Then
                Dim defindex As Integer
                If SupCoolobject(SupCool_id).inds Then
                    defindex = editSupindNum.SelectedIndex
                Else
                    defindex = 0
                End If
                ' Temperature drop uses returntoKelvin and returntempusingUnit. Supply temperature
                ' uses returntokelvinAbsolute and returntempusingUnitAbsolute. Keep each value with its own pair
                ' of converters.
                SupCoolobject(SupCool_id).tempDrop(defindex) = returntempusingUnit(returntoKelvin(SupCoolobject(SupCool_id).tempDrop(defindex), SupCoolobject(SupCool_id).tempDropUnit(defindex)), editSupTempDropUnit.SelectedIndex)
                SupCoolobject(SupCool_id).tempDropUnit(defindex) = editSupTempDropUnit.SelectedIndex
                ' Temperature drop is displayed to 3 decimals after conversion.
                editSupTempDrop.Text = Math.Round(SupCoolobject(SupCool_id).tempDrop(defindex), 3)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Cooling capacity of the chosen slot goes through returntoWatt and returnCCapUsingUnit, the
    ''' same pair as rack heat load.
    ''' </summary>
    Private Sub editSupcoolcapUnit_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles editSupCoolCapUnit.SelectedIndexChanged
        If Not (DesignSurface1.SelectedObject Is Nothing) Then
            If DesignSurface1.SelectedObject.Type = "supcool" Then
                Dim defindex As Integer
                If SupCoolobject(SupCool_id).inds Then
                    defindex = editSupindNum.SelectedIndex
                Else
                    defindex = 0
                End If
                SupCoolobject(SupCool_id).coolCap(defindex) = returnCCapUsingUnit(returntoWatt(SupCoolobject(SupCool_id).coolCap(defindex), SupCoolobject(SupCool_id).coolCapUnit(defindex)), editSupCoolCapUnit.SelectedIndex)
                SupCoolobject(SupCool_id).coolCapUnit(defindex) = editSupCoolCapUnit.SelectedIndex
                ' Refreshes the text box so it shows the capacity in the newly chosen unit.
                editSupCoolCap.Text = Math.Round(SupCoolobject(SupCool_id).coolCap(defindex), 3)
            End If
        End If
    End Sub

#End Region

#Region "Snap Settings"
    ''' <summary>
    ''' Clicking an item that is already checked does nothing, so repeated clicks never reset the
    ''' flag; otherwise DO_TILE_SNAP becomes True and the two menu items swap their checks.
    ''' </summary>
    Private Sub onTileSnap_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles onTileSnap.Click
        If onTileSnap.Checked = False Then
            DO_TILE_SNAP = True
            onTileSnap.Checked = True
            offTileSnap.Checked = False
        End If
    End Sub

    ''' <summary>
    ''' Mirror of onTileSnap_Click: sets DO_TILE_SNAP False only when off was not already checked.
    ''' </summary>
    Private Sub offTileSnap_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles offTileSnap.Click
        If offTileSnap.Checked = False Then
            DO_TILE_SNAP = False
            offTileSnap.Checked = True
            onTileSnap.Checked = False
        End If
    End Sub
#End Region


#Region "Edit handling of when selections change"
    '***********This part changes the edit section selections and outputs for certain variables that are being changed in the 
    '***********EditSelectedObject panel.
    Private Sub editcylxyplanerinput_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles editcylxyplanerinput.Leave
        ' When focus leaves the text box, typed values are applied through updateBttn_Click, but
        ' only if outputIsThere() returns True and an object is selected. The text box is passed
        ' on as sender.
        If (outputIsThere()) Then
            If Not (DesignSurface1.SelectedObject Is Nothing) Then
                updateBttn_Click(sender, e)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Same commit-on-leave rule for the xy-plane x centre.
    ''' </summary>
    Private Sub editcylxyplanexinput_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles editcylxyplanexinput.Leave
        If (outputIsThere()) Then
            If Not (DesignSurface1.SelectedObject Is Nothing) Then
                updateBttn_Click(sender, e)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Same commit-on-leave rule for the xy-plane y centre.
    ''' </summary>
    Private Sub editcylxyplaneyinput_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles editcylxyplaneyinput.Leave
        If (outputIsThere()) Then
            If Not (DesignSurface1.SelectedObject Is Nothing) Then
                updateBttn_Click(sender, e)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Same commit-on-leave rule for the xy-plane z centre.
    ''' </summary>
    Private Sub editcylxyplanezinput_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles editcylxyplanezinput.Leave
        If (outputIsThere()) Then
            If Not (DesignSurface1.SelectedObject Is Nothing) Then
                updateBttn_Click(sender, e)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Same commit-on-leave rule for the xy-plane height.
    ''' </summary>
    Private Sub editcylxyplanehinput_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles editcylxyplanehinput.Leave
        If (outputIsThere()) Then
            If Not (DesignSurface1.SelectedObject Is Nothing) Then
                updateBttn_Click(sender, e)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Same commit-on-leave rule for the yz-plane radius box.
    ''' </summary>
    Private Sub editcylyzplanerinput_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles editcylyzplanerinput.Leave
        If (outputIsThere()) Then
            If Not (DesignSurface1.SelectedObject Is Nothing) Then
                updateBttn_Click(sender, e)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Same commit-on-leave rule for the yz-plane x centre.
    ''' </summary>
    Private Sub editcylyzplanexinput_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles editcylyzplanexinput.Leave
        If (outputIsThere()) Then
            If Not (DesignSurface1.SelectedObject Is Nothing) Then
                updateBttn_Click(sender, e)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Same commit-on-leave rule for the yz-plane y centre.
    ''' </summary>
    Private Sub editcylyzplaneyinput_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles editcylyzplaneyinput.Leave
        If (outputIsThere()) Then
            If Not (DesignSurface1.SelectedObject Is Nothing) Then
                updateBttn_Click(sender, e)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Same commit-on-leave rule for the yz-plane z centre.
    ''' </summary>
    Private Sub editcylyzplanezinput_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles editcylyzplanezinput.Leave
        If (outputIsThere()) Then
            If Not (DesignSurface1.SelectedObject Is Nothing) Then
                updateBttn_Click(sender, e)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Same commit-on-leave rule for the yz-plane height.
    ''' </summary>
    Private Sub editcylyzplanehinput_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles editcylyzplanehinput.Leave
        If (outputIsThere()) Then
            If Not (DesignSurface1.SelectedObject Is Nothing) Then
                updateBttn_Click(sender, e)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Expected rise is a temperature difference, so it uses returntoKelvin and returntempusingUnit
    ''' rather than the absolute pair used for the thermostat and supply temperature.
    ''' </summary>
    Private Sub editRackExpectRiseUnit_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles editRackExpectRiseUnit.SelectedIndexChanged
        If Not (DesignSurface1.SelectedObject Is Nothing) Then
            If DesignSurface1.SelectedObject.Type = "RACK" Then
                If rackObject(Rack_id).inds Then
                    ' With inds set, editRackNumber chooses which rack slot's expected rise and
                    ' unit are converted.
                    Dim defindex As Integer = editRackNumber.SelectedIndex
                    rackObject(Rack_id).expectrise(defindex) = returntempusingUnit(returntoKelvin(rackObject(Rack_id).expectrise(defindex), rackObject(Rack_id).expectriseunit(defindex)), editRackExpectRiseUnit.SelectedIndex)
                    rackObject(Rack_id).expectriseunit(defindex) = editRackExpectRiseUnit.SelectedIndex
                    editRackExpectRise.Text = Math.Round(rackObject(Rack_id).expectrise(defindex), 3)
                Else
                    ' Without inds, slot 0 is converted in the same way.
                    Dim defindex As Integer = 0
                    rackObject(Rack_id).expectrise(defindex) = returntempusingUnit(returntoKelvin(rackObject(Rack_id).expectrise(defindex), rackObject(Rack_id).expectriseunit(defindex)), editRackExpectRiseUnit.SelectedIndex)
                    rackObject(Rack_id).expectriseunit(defindex) = editRackExpectRiseUnit.SelectedIndex
                    editRackExpectRise.Text = Math.Round(rackObject(Rack_id).expectrise(defindex), 3)
                End If
            Else : Exit Sub
            End If
        End If
    End Sub
#End Region

#Region "Edit showing of stuff based on what is selected in create panel"

    Private Sub createPanel_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles createPanel.Paint

    End Sub
    ''' <summary>
    ''' Only make indices 0 and 1 are handled; any other index changes nothing. Nothing runs unless
    ''' outputIsThere() is True and an object is selected.
    ''' </summary>
    Private Sub editRackMake_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles editRackMake.SelectedIndexChanged
        ' g holds the selection while it is cleared in case 0, so it can be restored afterwards.
        Dim g As PriroLio.GraphicObjects.GraphicObject
        If (outputIsThere()) Then
            If Not (DesignSurface1.SelectedObject Is Nothing) Then
                Select Case editRackMake.SelectedIndex
                    Case 0
                        editRackChatPanel.Visible = True
                        editRackDefPanel.Visible = False
                        GroupBox31.Visible = True
                        ' The model list is rebuilt for the chosen make, and the model index is
                        ' reset to 0 later in this case.
                        editRackModel.Items.Clear()
                        editRackModel.Items.Add("TeraFrame")
                        editRackModel.Items.Add("Enhanced SteelFrame")
                        g = DesignSurface1.SelectedObject
                        ' The selection is cleared while editRacktype may change, so any
                        ' SelectedIndexChanged handler that checks SelectedObject, as the handlers
                        ' here do, does nothing during that change.
                        DesignSurface1.SelectedObject = Nothing
                        ' Type index 1 is kept only while editRackVED is checked; without it the
                        ' type falls back to index 0.
                        If editRacktype.SelectedIndex = 1 Then
                            If editRackVED.Checked = False Then
                                editRacktype.SelectedIndex = 0
                            Else
                                If celReturn.Checked = True Then
                                    ' VEDLength is the room height minus the rack height, both
                                    ' passed through the converters named returnToFeet and
                                    ' returntofeetindex, and then converted into VEDLengthunit.
                                    ' For example, a room of 10 and a rack of 7 in those units
                                    ' give 3.
                                    Dim tempVED As Double = returnToFeet(objRoom.RoomHeight, objRoom.RoomHUnit) - returntofeetindex(rackObject(Rack_id).height, rackObject(Rack_id).hunit)
                                    rackObject(Rack_id).VEDLength = returnUsingUnit(tempVED, rackObject(Rack_id).VEDLengthunit)
                                Else
                                    ' Without celReturn checked, a further 1.5 is subtracted in
                                    ' the same units, so the example gives 1.5 instead of 3.
                                    Dim tempVED As Double = returnToFeet(objRoom.RoomHeight, objRoom.RoomHUnit) - returntofeetindex(rackObject(Rack_id).height, rackObject(Rack_id).hunit) - 1.5
                                    rackObject(Rack_id).VEDLength = returnUsingUnit(tempVED, rackObject(Rack_id).VEDLengthunit)
                                End If
                            End If
                        End If
                        ' The selection is restored before editRackModel.SelectedIndex is set, so
                        ' any handler raised by that change sees the rack as selected again.
                        DesignSurface1.SelectedObject = g
                        editRackModel.SelectedIndex = 0
                        ' In case 0, VEDLength is computed again whenever editRackVED is checked,
                        ' whatever the rack type. It uses the rack height as it stands after the
                        ' model index was set.
                        If editRackVED.Checked = True Then
                            If celReturn.Checked = True Then
                                Dim tempVED As Double = returnToFeet(objRoom.RoomHeight, objRoom.RoomHUnit) - returntofeetindex(rackObject(Rack_id).height, rackObject(Rack_id).hunit)
                                rackObject(Rack_id).VEDLength = returnUsingUnit(tempVED, rackObject(Rack_id).VEDLengthunit)
                            Else
                                Dim tempVED As Double = returnToFeet(objRoom.RoomHeight, objRoom.RoomHUnit) - returntofeetindex(rackObject(Rack_id).height, rackObject(Rack_id).hunit) - 1.5
                                rackObject(Rack_id).VEDLength = returnUsingUnit(tempVED, rackObject(Rack_id).VEDLengthunit)
                            End If
                        End If
                        ' Both handled cases end with editrackUpdate, after the VEDLength values
                        ' have been written.
                        editrackUpdate()
                    Case 1
                        ' Make index 1 shows the definition panel instead of the chat panel and
                        ' offers a single model, New.
                        editRackChatPanel.Visible = False
                        editRackDefPanel.Visible = True
                        GroupBox31.Visible = True
                        editRackModel.Items.Clear()
                        editRackModel.Items.Add("New")
                        editRackModel.SelectedIndex = 0
                        ' In case 1 the selection is not cleared. updateBttn_Click runs before the
                        ' type and VEDLength adjustments, so those adjustments use whatever it has
                        ' stored.
                        updateBttn_Click(sender, e)
                        ' Same type fallback and VEDLength rule as case 0, but there is no second
                        ' VEDLength pass in this case.
                        If editRacktype.SelectedIndex = 1 Then
                            If editRackVED.Checked = False Then
                                editRacktype.SelectedIndex = 0
                            Else
                                If celReturn.Checked = True Then
                                    Dim tempVED As Double = returnToFeet(objRoom.RoomHeight, objRoom.RoomHUnit) - returntofeetindex(rackObject(Rack_id).height, rackObject(Rack_id).hunit)
                                    rackObject(Rack_id).VEDLength = returnUsingUnit(tempVED, rackObject(Rack_id).VEDLengthunit)
                                Else
                                    Dim tempVED As Double = returnToFeet(objRoom.RoomHeight, objRoom.RoomHUnit) - returntofeetindex(rackObject(Rack_id).height, rackObject(Rack_id).hunit) - 1.5
                                    rackObject(Rack_id).VEDLength = returnUsingUnit(tempVED, rackObject(Rack_id).VEDLengthunit)
                                End If
                            End If
                        End If
                        ' Applies the rack edits made in this case.
                        editrackUpdate()
                End Select
            End If
        End If
    End Sub
#End Region

End Class
