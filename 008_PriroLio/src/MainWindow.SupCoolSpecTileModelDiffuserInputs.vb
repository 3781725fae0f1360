' Event handlers that MainWindow uses to edit supply-cooling units, floor tiles, racks and
' diffusers. Nearly every handler runs only while DesignSurface1 has a selected object, and ends
' by calling updateBttn_Click to push the edited fields into that object. Text inputs act on
' Enter: they validate the box and, on bad input, show a message, call editSupCoolUpdate and stop
' before any update. Where defaults are written into controls, SelectedObject is set to Nothing
' first and restored afterwards. While it is Nothing, handlers that check the selection, like
' those here, do nothing.
Imports System.Data.OleDb
Imports System.Math
Imports PriroLio.GraphicObjects
Imports System.Runtime.Serialization.Formatters.Soap
Imports System.Diagnostics.CodeAnalysis
Imports Welvoro.Comm.Graphics
Imports Welvoro.Comm.Gui
Imports GraphicsSurface
Imports Microsoft.Win32
Imports PriroLio.General


Partial Public Class MainWindow
    Inherits System.Windows.Forms.Form

#Region "COOLING SUPPLIES GUI"
    ''' <summary>
    ''' Diffuser start position inputs. WithEvents lets the Handles clauses below bind KeyDown on
    ''' the X, Y and Z boxes, and the Y check reads the unit combo to convert the typed value.
    ''' </summary>
    Friend WithEvents editDiffStartZ As System.Windows.Forms.TextBox
    Friend WithEvents editDiffStartX As System.Windows.Forms.TextBox
    Friend WithEvents editDiffStartYunit As System.Windows.Forms.ComboBox
    Friend WithEvents editDiffStartY As System.Windows.Forms.TextBox
#End Region

#Region "COOLINGSUPPLY FUNCTIONS"


    ''' <summary>
    ''' Chooses how the supply unit's cooling is specified. Index 0 is capacity, 1 is temperature
    ''' drop, 2 is performance and 3 is supply temperature. Each case shows only its own panel and
    ''' hides the other three.
    ''' </summary>
    Private Sub editSupCoolSpec_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles editSupCoolSpec.SelectedIndexChanged
        Select Case editSupCoolSpec.SelectedIndex()
            Case 0
                editSupCoolCapPanel.Visible = True
                editSupTempDropPanel.Visible = False
                editSupSupTempPanel.Visible = False
                editsupcoolPerfPanel.Visible = False
                Dim g1 As GraphicObject
                g1 = DesignSurface1.SelectedObject
                DesignSurface1.SelectedObject = Nothing
                ' Make index 0 gives model 0 a capacity of 8000 and model 1 a capacity of 10000.
                ' Any other make gives 16000 and 20000. Every case sets unit index 1. Other model
                ' indices leave the capacity untouched.
                If editSupMake.SelectedIndex = 0 Then
                    If editSupModel.SelectedIndex = 0 Then
                        editSupCoolCap.Text = 8000
                        editSupCoolCapUnit.SelectedIndex = 1
                        ' Copies the default into each of the unit's num entries so the stored
                        ' values match the text box. If num is 0, the loop body never runs.
                        For j As Integer = 0 To SupCoolobject(SupCool_id).num - 1
                            SupCoolobject(SupCool_id).coolCap(j) = 8000
                            SupCoolobject(SupCool_id).coolCapUnit(j) = 1

                        Next

                    End If

                    If editSupModel.SelectedIndex = 1 Then
                        editSupCoolCap.Text = 10000
                        editSupCoolCapUnit.SelectedIndex = 1
                        For j As Integer = 0 To SupCoolobject(SupCool_id).num - 1
                            SupCoolobject(SupCool_id).coolCap(j) = 10000
                            SupCoolobject(SupCool_id).coolCapUnit(j) = 1

                        Next
                    End If
                Else
                    If editSupModel.SelectedIndex = 0 Then
                        editSupCoolCap.Text = 16000
                        editSupCoolCapUnit.SelectedIndex = 1
                        For j As Integer = 0 To SupCoolobject(SupCool_id).num - 1
                            SupCoolobject(SupCool_id).coolCap(j) = 16000
                            SupCoolobject(SupCool_id).coolCapUnit(j) = 1

                        Next
                    End If
                    If editSupModel.SelectedIndex = 1 Then
                        editSupCoolCap.Text = 20000
                        editSupCoolCapUnit.SelectedIndex = 1
                        For j As Integer = 0 To SupCoolobject(SupCool_id).num - 1
                            SupCoolobject(SupCool_id).coolCap(j) = 20000
                            SupCoolobject(SupCool_id).coolCapUnit(j) = 1

                        Next
                    End If
                End If
                ' The selection is restored before the update, so updateBttn_Click applies the new
                ' capacity to the same object that was selected on entry.
                DesignSurface1.SelectedObject = g1
                If Not DesignSurface1.SelectedObject Is Nothing Then
                    Call updateBttn_Click(sender, e)
                End If

            Case 1
                editSupCoolCapPanel.Visible = False
                editSupTempDropPanel.Visible = True
                editSupSupTempPanel.Visible = False
                editsupcoolPerfPanel.Visible = False
                Dim g1 As GraphicObject
                g1 = DesignSurface1.SelectedObject
                DesignSurface1.SelectedObject = Nothing
                ' The default drop of 20 in unit index 0 goes through returntoKelvin and is then
                ' shown in the current tmUnit. The box therefore shows the same physical default
                ' whatever unit the user has chosen.
                editSupTempDrop.Text = returntempusingUnit(returntoKelvin(20, 0), tmUnit)
                ' Sets the unit combo to tmUnit so it matches the converted number in the box.
                editSupTempDropUnit.SelectedIndex = tmUnit
                DesignSurface1.SelectedObject = g1

                If Not DesignSurface1.SelectedObject Is Nothing Then

                    Call updateBttn_Click(sender, e)
                End If
            ' The performance case writes no defaults, so the selection is not cleared. It only
            ' shows its panel and refreshes the object.
            Case 2
                editSupCoolCapPanel.Visible = False
                editSupTempDropPanel.Visible = False
                editSupSupTempPanel.Visible = False
                editsupcoolPerfPanel.Visible = True
                If Not DesignSurface1.SelectedObject Is Nothing Then
                    Call updateBttn_Click(sender, e)
                End If
            Case 3
                editSupCoolCapPanel.Visible = False
                editSupTempDropPanel.Visible = False
                editSupSupTempPanel.Visible = True
                editsupcoolPerfPanel.Visible = False
                Dim g As GraphicObject
                g = DesignSurface1.SelectedObject
                DesignSurface1.SelectedObject = Nothing
                ' This is the same pattern as the temperature drop, with a default of 55 in unit
                ' index 0. It goes through the returntokelvinAbsolute and returntempusingUnitAbsolute variants.
                editSupSupTemp.Text = returntempusingUnitAbsolute(returntokelvinAbsolute(55, 0), tmUnit)
                ' Sets the unit combo to the same tmUnit used for the converted default above.
                editSupSupTempUnit.SelectedIndex = tmUnit
                DesignSurface1.SelectedObject = g
                If Not DesignSurface1.SelectedObject Is Nothing Then
                    Call updateBttn_Click(sender, e)
                End If


        End Select
    End Sub
    ''' <summary>
    ''' Lets the dummy supply name box share the real name box's key handling by forwarding the same
    ''' sender and key arguments.
    ''' </summary>
    Private Sub editDummySupName_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles editDummySupName.KeyDown
        editDummySupName.Text = editDummySupName.Text
        editSupName_KeyDown(sender, e)
    End Sub

#End Region
#Region "TILE TYPE  FUNCTIONS"

    ''' <summary>
    ''' Make 0 loads eight fixed catalogue models whose open area is preset, so the open-area input
    ''' is locked. Make 1 offers a single "New" model whose open area the user types. Nothing
    ''' changes when no object is selected.
    ''' </summary>
    Private Sub editTileMake_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles editTileMake.SelectedIndexChanged
        If Not DesignSurface1.SelectedObject Is Nothing Then
            Select Case editTileMake.SelectedIndex
                Case 0

                    ' Clearing the list drops the current selection. Setting SelectedIndex to 0
                    ' afterwards then raises editTileModel_SelectedIndexChanged, which fills in
                    ' the open area for the first model.
                    editTileModel.Items.Clear()
                    editTileModel.Items.Add("GrateAire-24")
                    editTileModel.Items.Add("GrateAire-24-with-damper")
                    editTileModel.Items.Add("Perf800-24")
                    editTileModel.Items.Add("Perf800-24-with-damper")
                    editTileModel.Items.Add("Perf1000-24")
                    editTileModel.Items.Add("Perf1000-24-with-damper")
                    editTileModel.Items.Add("Perf1250-24")
                    editTileModel.Items.Add("Perf1250-24-with-damper")

                    ' The Enabled line that follows runs after the model handler has finished, so
                    ' its value is the one that remains.
                    editTileModel.SelectedIndex = 0
                    editTileopenAreaInput.Enabled = False

                Case 1
                    editTileModel.Items.Clear()
                    editTileModel.Items.Add("New")
                    editTileModel.SelectedIndex = 0
                    editTileopenAreaInput.Enabled = True
            End Select
        End If

    End Sub

    ''' <summary>
    ''' Fills in the open area for make 0 models. The two GrateAire entries (indices 0 and 1) get
    ''' 56, and the Perf entries get 25. For any other make, the box is left editable with its
    ''' current text.
    ''' </summary>
    Private Sub editTileModel_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles editTileModel.SelectedIndexChanged
        If Not DesignSurface1.SelectedObject Is Nothing Then
            Dim modelIndex As Integer
            modelIndex = editTileModel.SelectedIndex
            Dim numofTile As Integer
            ' Remembers which tile number was selected so the same tile can be selected again
            ' after the update.
            numofTile = editTileNumber.SelectedIndex
            If editTileMake.SelectedIndex = 0 Then
                Select Case modelIndex
                    Case 0
                        editTileopenAreaInput.Text = 56
                    Case 1
                        editTileopenAreaInput.Text = 56
                    Case 2
                        editTileopenAreaInput.Text = 25
                    Case 3
                        editTileopenAreaInput.Text = 25
                    Case 4
                        editTileopenAreaInput.Text = 25
                    Case 5
                        editTileopenAreaInput.Text = 25
                    Case 6
                        editTileopenAreaInput.Text = 25
                    Case 7
                        editTileopenAreaInput.Text = 25
                    Case 8
                        editTileopenAreaInput.Text = 25

                End Select
                editTileopenAreaInput.Enabled = False
            Else
                editTileopenAreaInput.Enabled = True
            End If
            ' The update runs after the open area is set, so the new value is what gets applied to
            ' the selected object.
            updateBttn_Click(sender, e)
            ' Reapplies the tile number saved before the update, keeping the user on the same
            ' tile.
            editTileNumber.SelectedIndex = numofTile
        End If

    End Sub
#End Region
#Region "RACK TYPE  FUNCTIONS"

    ''' <summary>
    ''' On Enter, and only when outputIsThere() returns true, the rack's CFM is estimated again and
    ''' the object is then updated. The estimate runs first, so the update follows the new expected
    ''' rise.
    ''' </summary>
    Private Sub editRackExpectRise_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles editRackExpectRise.KeyDown
        If (e.KeyValue = Keys.Enter) Then
            If Not DesignSurface1.SelectedObject Is Nothing Then
                If outputIsThere() Then
                    ' Saves the rack number selection and restores it after both calls, so the
                    ' same rack stays selected.
                    Dim q As Integer = editRackNumber.SelectedIndex
                    estimateCFMforRack_Click(sender, e)
                    updateBttn_Click(sender, e)
                    editRackNumber.SelectedIndex = q
                End If
            End If
        End If

    End Sub

#End Region
#Region "DIFFUSER FUNCTIONS"
    Private Sub editDiffStartX_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles editDiffStartX.KeyDown
        ' Values are applied only when Enter is pressed, not on every
        ' keystroke.
        If (e.KeyValue = Keys.Enter) Then
            If Not DesignSurface1.SelectedObject Is Nothing Then
                ' OrElse short-circuits, so CDbl runs only on text that IsNumeric accepted.
                ' Non-numeric text therefore gets the message instead of a conversion error. Zero
                ' is allowed for a position; only negative values are rejected.
                If Not IsNumeric(editDiffStartX.Text) OrElse CDbl(editDiffStartX.Text) < 0 Then
                    MsgBox("The input value for X Position of a Diffuser can not be negative", MsgBoxStyle.Information)
                    editSupCoolUpdate()
                    Exit Sub
                End If
                updateBttn_Click(sender, e)
            End If
        End If

    End Sub

    Private Sub editDiffStartZ_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles editDiffStartZ.KeyDown
        If (e.KeyValue = Keys.Enter) Then
            If Not DesignSurface1.SelectedObject Is Nothing Then
                ' Same rule as X: Z may be zero but not negative, and non-numeric text is rejected
                ' before any conversion.
                If Not IsNumeric(editDiffStartZ.Text) OrElse CDbl(editDiffStartZ.Text) < 0 Then
                    MsgBox("The input value for Z Position of a Diffuser can not be negative", MsgBoxStyle.Information)
                    editSupCoolUpdate()
                    Exit Sub
                End If
                updateBttn_Click(sender, e)
            End If
        End If
    End Sub

    Private Sub editDiffStartY_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles editDiffStartY.KeyDown
        If (e.KeyValue = Keys.Enter) Then
            If Not DesignSurface1.SelectedObject Is Nothing Then
                ' The diffuser height box is also checked to be numeric because the room-fit test
                ' below adds it to the start Y. A non-numeric height is reported with the Y
                ' message.
                If Not IsNumeric(editDiffStartY.Text) OrElse Not IsNumeric(editDiffHgh.Text) OrElse CDbl(editDiffStartY.Text) < 0 Then
                    MsgBox("The input value for Y Position of a Diffuser can not be negative", MsgBoxStyle.Information)
                    editSupCoolUpdate()
                    Exit Sub
                End If
                Dim d As Double
                ' Converts the room height and the diffuser's top edge (start Y plus height, each
                ' with its own unit combo) to feet. The update is accepted only if the top edge
                ' does not exceed the room height. For example, with a 10 ft room, a start of 8 ft
                ' and a 2 ft height give 10 ft, which is accepted. A 2.5 ft height gives 10.5 ft,
                ' which is rejected.
                d = returnToFeet(objRoom.RoomHeight, objRoom.RoomHUnit)
                Dim y As Double = returntofeetindex(CDbl(editDiffStartY.Text), editDiffStartYunit.SelectedIndex) + returntofeetindex(CDbl(editDiffHgh.Text), editDiffHghunit.SelectedIndex)
                If y <= d Then
                    updateBttn_Click(sender, e)
                Else
                    MsgBox("The Diffuser will go out of the Room", MsgBoxStyle.Information)
                    editSupCoolUpdate()
                End If
            End If
        End If
    End Sub

    Private Sub editDiffLen_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles editDiffLen.KeyDown
        If (e.KeyValue = Keys.Enter) Then
            If Not DesignSurface1.SelectedObject Is Nothing Then
                ' Any dummy supply objects are removed from the surface before validation, so they
                ' are gone even when the new length is rejected.
                If Not dummysupcool1 Is Nothing Then
                    DesignSurface1.DeleteObject(dummysupcool1)
                    dummysupcool1 = Nothing
                End If
                If Not dummysupcool2 Is Nothing Then
                    DesignSurface1.DeleteObject(dummysupcool2)
                    dummysupcool2 = Nothing
                End If
                Dim prevobjlen As Double
                Dim prevobjlenunit As Integer
                prevobjlen = SupCoolobject(SupCool_id).Diff.len
                prevobjlenunit = SupCoolobject(SupCool_id).Diff.lenunit
                ' Length must be strictly positive. Unlike the position boxes, zero is rejected
                ' here.
                If Not IsNumeric(editDiffLen.Text) OrElse CDbl(editDiffLen.Text) <= 0 Then
                    MsgBox("The input value for length of a Diffuser can not be less than or equal to 0.", MsgBoxStyle.Information, "CoolSim")
                    editSupCoolUpdate()
                    Exit Sub
                End If

                updateBttn_Click(sender, e)

            End If
        End If

    End Sub
    Private Sub editDiffWid_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles editDiffWid.KeyDown
        If (e.KeyValue = Keys.Enter) Then
            If Not DesignSurface1.SelectedObject Is Nothing Then
                ' Clears the dummy supply objects before validating, as the length handler does.
                If Not dummysupcool1 Is Nothing Then
                    DesignSurface1.DeleteObject(dummysupcool1)
                    dummysupcool1 = Nothing
                End If
                If Not dummysupcool2 Is Nothing Then
                    DesignSurface1.DeleteObject(dummysupcool2)
                    dummysupcool2 = Nothing
                End If

                Dim prevobjwid As Double
                Dim prevobjwidunit As Integer
                prevobjwid = SupCoolobject(SupCool_id).Diff.wid
                prevobjwidunit = SupCoolobject(SupCool_id).Diff.widunit
                ' Width must be strictly positive. Zero and non-numeric text are rejected, and
                ' OrElse keeps CDbl off non-numeric input.
                If Not IsNumeric(editDiffWid.Text) OrElse CDbl(editDiffWid.Text) <= 0 Then
                    MsgBox("The input value for width of a Diffuser can not be less than or equal to 0.", MsgBoxStyle.Information, "CoolSim")
                    editSupCoolUpdate()
                    Exit Sub
                End If

                updateBttn_Click(sender, e)

            End If
        End If

    End Sub
    Private Sub editDiffHgh_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles editDiffHgh.KeyDown
        If (e.KeyValue = Keys.Enter) Then
            If Not DesignSurface1.SelectedObject Is Nothing Then

                ' Clears the dummy supply objects before validating, as the length and width
                ' handlers do.
                If Not dummysupcool1 Is Nothing Then
                    DesignSurface1.DeleteObject(dummysupcool1)
                    dummysupcool1 = Nothing
                End If
                If Not dummysupcool2 Is Nothing Then
                    DesignSurface1.DeleteObject(dummysupcool2)
                    dummysupcool2 = Nothing
                End If

                Dim prevobjhgh As Double, prevobjhghunit As Integer
                prevobjhgh = SupCoolobject(SupCool_id).Diff.hgh
                prevobjhghunit = SupCoolobject(SupCool_id).Diff.hghunit
                ' Height must be strictly positive. Only the sign is checked here; the room-fit
                ' check on height plus start Y is done in the Y handler.
                If Not IsNumeric(editDiffHgh.Text) OrElse CDbl(editDiffHgh.Text) <= 0 Then
                    MsgBox("The input value for height of a Diffuser can not be less than or equal to 0.", MsgBoxStyle.Information)
                    editSupCoolUpdate()
                    Exit Sub
                End If
                updateBttn_Click(sender, e)

            End If
        End If
    End Sub
    ''' <summary>
    ''' When the status box is toggled, the selected object is refreshed immediately. This happens
    ''' only if an object is selected.
    ''' </summary>
    Private Sub editDiffStatus_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If Not DesignSurface1.SelectedObject Is Nothing Then
            updateBttn_Click(sender, e)
        End If
    End Sub


#End Region


End Class
