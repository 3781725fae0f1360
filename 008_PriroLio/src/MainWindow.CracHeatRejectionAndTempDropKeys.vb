' Applies a CRAC's cooling capacity or temperature drop when Enter is pressed in its edit box, and
' checks the typed value and the thermostat field before anything on the design surface changes.
' Each handler first works out the unit's position from the selected object. It then branches on
' the shared flags ModeModule.dis_mode1 and dis_mode2: apply at once, ask and then apply and run
' Save As, return to the room editor on Cancel, or apply in evaluation mode. Every apply runs
' SaveTheScratch, checks both fields, deletes whichever of the unit's four attached graphic
' objects are set, and ends with recentCrackUpdate. The two _1 handlers repeat the same flow for
' the same boxes but carry no Handles clause.
Option Strict Off
Option Explicit On

Imports PriroLio.GraphicObjects
Imports PriroLio.LineGraphicObject
Imports PriroLio.RoomGraphicObject
Imports PriroLio.SliceGraphicObject


Imports System.Drawing.Printing

Imports Welvoro.CoolSim
Imports Welvoro.CoolSim.CoolsimDB

Imports System.Runtime.CompilerServices
Imports System.Runtime.InteropServices

Partial Public Class MainWindow
    Inherits System.Windows.Forms.Form

#Region "crack Object"

    ''' <summary>
    ''' Bound to KeyDown of the capacity box. The entry being edited is always crackObject(Crac_id),
    ''' not the selected object itself. A rejected value is undone from the model's stored capacity
    ''' and unit, not from whatever the box held before typing began.
    ''' </summary>
    Private Sub editcrackheatrejecInput_Keydown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles editCrackHeatRejecInput.KeyDown
        ' Only Enter acts; every other key passes through with no effect.
        If e.KeyValue = Keys.Enter Then
            ' Nothing happens without a selection, because the position passed to
            ' recentCrackUpdate is read from the selected object.
            If Not DesignSurface1.SelectedObject Is Nothing Then
                'update crac in input
                Dim storedValue As Double
                ' storedValue and storedUnit are filled from the model after SaveTheScratch. They
                ' are written back into the box and its unit list only when the typed capacity is
                ' rejected.
                Dim storedUnit As Integer
                ' length and width are the selected object's offset from Origin_x and Origin_y,
                ' converted from surface units by convertGraphLength.
                Dim length As Double
                Dim width As Double

                ' For example, X = 250, Origin_x = 50 and convertGraphLength = 20 give length =
                ' 200 / 20 = 10. Both values are computed once, before any branch, so the later
                ' update still uses the CRAC's position even after the Save As path has moved the
                ' selection to the room object.
                length = (DesignSurface1.SelectedObject.X - Origin_x) / convertGraphLength
                width = (DesignSurface1.SelectedObject.Y - Origin_y) / convertGraphLength
                ' Cases: dis_mode1 = 0 and dis_mode2 = 0 applies at once; dis_mode1 = 0 with any
                ' other dis_mode2 asks first; dis_mode1 = 1 is handled after this If; any other
                ' dis_mode1 falls to the final Else and changes nothing.
                If ModeModule.dis_mode1 = 0 Then   ' Circular mode : default, simple mode  
                    If ModeModule.dis_mode2 = 0 Then ' No Scratch pad changes 
                        ' SaveTheScratch runs before validation, so it has already run even when
                        ' the typed value is then rejected.
                        SaveTheScratch()
                        ' The fallback comes from the model entry, so after a rejection the box
                        ' shows the last applied capacity and unit, whatever was typed before.
                        storedValue = crackObject(Crac_id).heatRejec
                        storedUnit = crackObject(Crac_id).heatRejecUnit
                        ' With Option Strict Off the field text is converted to Double for this
                        ' comparison; an empty or non-numeric field is rejected in the same way, so
                        ' the message and the restore run.
                        If Not IsNumeric(editCrackHeatRejecInput.Text) OrElse editCrackHeatRejecInput.Text <= 0 Then
                            MsgBox("Cooling Capacity of CRAC can not be less than or equal to 0.", MsgBoxStyle.Information, "CoolSim")
                            ' Text and SelectedIndex are restored together so the number and its
                            ' unit stay a matching pair. A stored 30 with unit index 1 comes back
                            ' as exactly 30 and index 1.
                            editCrackHeatRejecInput.Text = CStr(storedValue)
                            editCrackHeatRejecUnit.SelectedIndex = storedUnit
                            ' Leaving here means none of the graphic objects below have been
                            ' deleted, so the surface looks exactly as it did before Enter.
                            Exit Sub
                        End If
                        ' The thermostat field is checked on every Enter here, even when only
                        ' capacity was edited; text that is not a number is rejected as well.
                        If Not IsNumeric(editthermotemp.Text) OrElse checkForTstat(CDbl(editthermotemp.Text)) = False Then
                            ' The thermostat value and unit are read from the model only in this
                            ' failure branch, and they put back both the thermostat box and its
                            ' unit list.
                            Dim storedTstat = crackObject(Crac_id).thermoStat
                            Dim storedTstatUnit = crackObject(Crac_id).thermoStatUnit
                            MsgBox("The Thermostat Temperature value can not be specified to be less than or equal to 0.", MsgBoxStyle.Information, "CoolSim")
                            editthermotemp.Text = CStr(storedTstat)
                            editthermotempUnit.SelectedIndex = storedTstatUnit
                            Exit Sub
                        End If
                        ' The deletions happen only after both checks have passed. Each of the
                        ' four objects is removed only when set, so a unit that lacks some of them
                        ' still reaches recentCrackUpdate.
                        If Not crackObject(Crac_id).statObject Is Nothing Then
                            DesignSurface1.DeleteObject(crackObject(Crac_id).statObject)
                        End If
                        If Not crackObject(Crac_id).dirObject Is Nothing Then
                            DesignSurface1.DeleteObject(crackObject(Crac_id).dirObject)
                        End If
                        If Not crackObject(Crac_id).recObject Is Nothing Then
                            DesignSurface1.DeleteObject(crackObject(Crac_id).recObject)
                        End If
                        If Not crackObject(Crac_id).makeText Is Nothing Then
                            DesignSurface1.DeleteObject(crackObject(Crac_id).makeText)
                        End If
                        ' recentCrackUpdate receives the position in model units that was computed
                        ' at the top, not raw surface coordinates.
                        recentCrackUpdate(length, width)
                        ' This exit stops control from falling into the dis_mode1 = 1 block below,
                        ' so the plain path applies the update exactly once.
                        Exit Sub
                    Else
                        'seek user for his permission for changes he made
                        Dim msg As MsgBoxResult
                        ' Any dis_mode2 other than 0 leads here. The new value is applied only if
                        ' the user agrees to save.
                        msg = MsgBox("The model is modified, do you want to save the new model?", MsgBoxStyle.OkCancel, "CoolSim")
                        ' Cancel, or closing the box, returns MsgBoxResult.Cancel and takes
                        ' the Else branch.
                        If msg = MsgBoxResult.Ok Then
                            ' The OK path repeats the plain path's snapshot, both checks and the
                            ' deletions before it touches either flag.
                            SaveTheScratch()
                            storedValue = crackObject(Crac_id).heatRejec
                            storedUnit = crackObject(Crac_id).heatRejecUnit
                            ' A rejection exits before the flags change, so dis_mode2 keeps its
                            ' value and the next Enter shows the save prompt again.
                            If Not IsNumeric(editCrackHeatRejecInput.Text) OrElse editCrackHeatRejecInput.Text <= 0 Then
                                MsgBox("Cooling Capacity of CRAC can not be less than or equal to 0.", MsgBoxStyle.Information, "CoolSim")
                                editCrackHeatRejecInput.Text = CStr(storedValue)
                                editCrackHeatRejecUnit.SelectedIndex = storedUnit
                                Exit Sub
                            End If
                            If Not IsNumeric(editthermotemp.Text) OrElse checkForTstat(CDbl(editthermotemp.Text)) = False Then
                                Dim storedTstat = crackObject(Crac_id).thermoStat
                                Dim storedTstatUnit = crackObject(Crac_id).thermoStatUnit
                                MsgBox("The Thermostat Temperature value can not be specified to be less than or equal to 0.", MsgBoxStyle.Information, "CoolSim")
                                editthermotemp.Text = CStr(storedTstat)
                                editthermotempUnit.SelectedIndex = storedTstatUnit
                                Exit Sub
                            End If
                            ' The same null-guarded removal of the stat, dir, rec and text objects
                            ' as in the plain path runs before the update.
                            If Not crackObject(Crac_id).statObject Is Nothing Then
                                DesignSurface1.DeleteObject(crackObject(Crac_id).statObject)
                            End If
                            If Not crackObject(Crac_id).dirObject Is Nothing Then
                                DesignSurface1.DeleteObject(crackObject(Crac_id).dirObject)
                            End If
                            If Not crackObject(Crac_id).recObject Is Nothing Then
                                DesignSurface1.DeleteObject(crackObject(Crac_id).recObject)
                            End If
                            If Not crackObject(Crac_id).makeText Is Nothing Then
                                DesignSurface1.DeleteObject(crackObject(Crac_id).makeText)
                            End If
                            ' The update is applied before the flags change and before Save As is
                            ' shown.
                            recentCrackUpdate(length, width)
                            ' Because dis_mode1 becomes 1 here, if the filename check below does
                            ' not reset it, control continues into the dis_mode1 = 1 block after
                            ' this If on the same keypress and applies the update a second time
                            ' with the same length and width.
                            ModeModule.dis_mode2 = 2   ' Save Changes 
                            ModeModule.dis_mode1 = 1   ' normal
                            ' Test for change of filename, if do, set simulation_name and simulation_location to undefine
                            Dim oldFileName = fname
                            ' The selection is cleared while saveAsMenu_Click runs. Afterwards it
                            ' is set to roomGraphicobject, not back to the CRAC, and the edit
                            ' panel is hidden.
                            DesignSurface1.SelectedObject = Nothing
                            ' The key event's sender and e are handed on unchanged to the Save As
                            ' handler.
                            saveAsMenu_Click(sender, e)   'set to save as then 
                            DesignSurface1.SelectedObject = roomGraphicobject
                            editPanel.Visible = False
                            ' fname is read again after Save As. A different name resets both
                            ' flags to 0 and empties SimName and SimLoc; the same name leaves the
                            ' flags at 2 and 1.
                            Dim newFileName = fname
                            If oldFileName <> newFileName Then
                                ModeModule.dis_mode2 = 0
                                ModeModule.dis_mode1 = 0
                                SimName = ""
                                SimLoc = ""
                            End If
                        Else
                            ' Cancel path: the selection moves to the room object, the CRAC tab
                            ' control is hidden, the room tab control is shown and editroomupdate
                            ' is called. dis_mode2 is set to 1, and the typed text stays in the
                            ' box without being applied.
                            DesignSurface1.SelectedObject = roomGraphicobject
                            editCrackTabControl.Visible = False
                            editRoomTabControl.Visible = True
                            editroomupdate()
                            ModeModule.dis_mode2 = 1   ' ignore all changes 
                            Exit Sub
                        End If
                    End If

                End If
                ' Reached when dis_mode1 was already 1 on entry, or when the OK path above set it
                ' to 1 and the filename check did not reset it.
                If ModeModule.dis_mode1 = 1 Then   ' simulation evaluation mode 
                    'update crac in input
                    SaveTheScratch()
                    storedValue = crackObject(Crac_id).heatRejec
                    storedUnit = crackObject(Crac_id).heatRejecUnit
                    ' Rejected capacity here also exits before any deletion, so a bad value in
                    ' evaluation mode leaves the surface untouched.
                    If Not IsNumeric(editCrackHeatRejecInput.Text) OrElse editCrackHeatRejecInput.Text <= 0 Then
                        MsgBox("Cooling Capacity of CRAC can not be less than or equal to 0.", MsgBoxStyle.Information, "CoolSim")
                        editCrackHeatRejecInput.Text = CStr(storedValue)
                        editCrackHeatRejecUnit.SelectedIndex = storedUnit
                        Exit Sub
                    End If
                    If Not IsNumeric(editthermotemp.Text) OrElse checkForTstat(CDbl(editthermotemp.Text)) = False Then
                        Dim storedTstat = crackObject(Crac_id).thermoStat
                        Dim storedTstatUnit = crackObject(Crac_id).thermoStatUnit
                        MsgBox("The Thermostat Temperature value can not be specified to be less than or equal to 0.", MsgBoxStyle.Information, "CoolSim")
                        editthermotemp.Text = CStr(storedTstat)
                        editthermotempUnit.SelectedIndex = storedTstatUnit
                        Exit Sub
                    End If
                    ' The deletions again come only after both checks and are null-guarded one
                    ' object at a time.
                    If Not crackObject(Crac_id).statObject Is Nothing Then
                        DesignSurface1.DeleteObject(crackObject(Crac_id).statObject)
                    End If
                    If Not crackObject(Crac_id).dirObject Is Nothing Then
                        DesignSurface1.DeleteObject(crackObject(Crac_id).dirObject)
                    End If
                    If Not crackObject(Crac_id).recObject Is Nothing Then
                        DesignSurface1.DeleteObject(crackObject(Crac_id).recObject)
                    End If
                    If Not crackObject(Crac_id).makeText Is Nothing Then
                        DesignSurface1.DeleteObject(crackObject(Crac_id).makeText)
                    End If
                    ' The position used here was computed at entry, which matters when the OK path
                    ' has already moved the selection to the room object.
                    recentCrackUpdate(length, width)
                Else
                    ' dis_mode1 = 0 reaches this Else only after the OK path with a changed
                    ' filename; any value other than 0 or 1 reaches it directly. Both leave the
                    ' model as it is.
                    Exit Sub 'let the others be
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same steps as the capacity handler above, for the same box and fields. With no Handles
    ''' clause it runs only for an event it has been attached to with AddHandler.
    ''' </summary>
    Private Sub editcrackheatrejecInput_Keydown_1(ByVal sender As Object, ByVal e As KeyEventArgs)
        If e.KeyValue = Keys.Enter Then
            If Not DesignSurface1.SelectedObject Is Nothing Then
                'update crac in input
                Dim storedValue As Double
                Dim storedUnit As Integer
                Dim length As Double
                Dim width As Double

                ' The position is again read from the current selection before any branch. For
                ' example, Y - Origin_y = 45 with convertGraphLength = 10 gives width = 4.5.
                length = (DesignSurface1.SelectedObject.X - Origin_x) / convertGraphLength
                width = (DesignSurface1.SelectedObject.Y - Origin_y) / convertGraphLength
                If ModeModule.dis_mode1 = 0 Then   ' Circular mode : default, simple mode  
                    ' The plain path: apply straight away and exit, without showing the save
                    ' prompt.
                    If ModeModule.dis_mode2 = 0 Then ' No Scratch pad changes 
                        SaveTheScratch()
                        storedValue = crackObject(Crac_id).heatRejec
                        ' The snapshot is taken after SaveTheScratch, so the restore values are
                        ' whatever the model holds at that point.
                        storedUnit = crackObject(Crac_id).heatRejecUnit
                        ' Text is converted to Double for the comparison; empty or non-numeric
                        ' text is rejected as well.
                        If Not IsNumeric(editCrackHeatRejecInput.Text) OrElse editCrackHeatRejecInput.Text <= 0 Then
                            MsgBox("Cooling Capacity of CRAC can not be less than or equal to 0.", MsgBoxStyle.Information, "CoolSim")
                            editCrackHeatRejecInput.Text = CStr(storedValue)
                            editCrackHeatRejecUnit.SelectedIndex = storedUnit
                            Exit Sub
                        End If
                        ' IsNumeric is tested first and OrElse short-circuits, so CDbl is only
                        ' given text that converts. checkForTstat returning False triggers the
                        ' restore.
                        If Not IsNumeric(editthermotemp.Text) OrElse checkForTstat(CDbl(editthermotemp.Text)) = False Then
                            Dim storedTstat = crackObject(Crac_id).thermoStat
                            Dim storedTstatUnit = crackObject(Crac_id).thermoStatUnit
                            MsgBox("The Thermostat Temperature value can not be specified to be less than or equal to 0.", MsgBoxStyle.Information, "CoolSim")
                            editthermotemp.Text = CStr(storedTstat)
                            editthermotempUnit.SelectedIndex = storedTstatUnit
                            Exit Sub
                        End If
                        ' Both checks exit before this point on failure, so these deletions run
                        ' only for accepted values.
                        If Not crackObject(Crac_id).statObject Is Nothing Then
                            DesignSurface1.DeleteObject(crackObject(Crac_id).statObject)
                        End If
                        If Not crackObject(Crac_id).dirObject Is Nothing Then
                            DesignSurface1.DeleteObject(crackObject(Crac_id).dirObject)
                        End If
                        If Not crackObject(Crac_id).recObject Is Nothing Then
                            DesignSurface1.DeleteObject(crackObject(Crac_id).recObject)
                        End If
                        If Not crackObject(Crac_id).makeText Is Nothing Then
                            DesignSurface1.DeleteObject(crackObject(Crac_id).makeText)
                        End If
                        ' The update comes after the deletions, using the length and width from
                        ' entry.
                        recentCrackUpdate(length, width)
                        Exit Sub
                    Else
                        'seek user for his permission for changes he made
                        Dim msg As MsgBoxResult
                        ' Reached only while dis_mode1 is 0 and dis_mode2 is not 0.
                        msg = MsgBox("The model is modified, do you want to save the new model?", MsgBoxStyle.OkCancel, "CoolSim")
                        ' Anything other than OK takes the Else branch and applies
                        ' nothing.
                        If msg = MsgBoxResult.Ok Then
                            SaveTheScratch()
                            storedValue = crackObject(Crac_id).heatRejec
                            storedUnit = crackObject(Crac_id).heatRejecUnit
                            ' Rejection here leaves both flags unchanged and skips Save As.
                            If Not IsNumeric(editCrackHeatRejecInput.Text) OrElse editCrackHeatRejecInput.Text <= 0 Then
                                MsgBox("Cooling Capacity of CRAC can not be less than or equal to 0.", MsgBoxStyle.Information, "CoolSim")
                                editCrackHeatRejecInput.Text = CStr(storedValue)
                                editCrackHeatRejecUnit.SelectedIndex = storedUnit
                                Exit Sub
                            End If
                            If Not IsNumeric(editthermotemp.Text) OrElse checkForTstat(CDbl(editthermotemp.Text)) = False Then
                                Dim storedTstat = crackObject(Crac_id).thermoStat
                                Dim storedTstatUnit = crackObject(Crac_id).thermoStatUnit
                                MsgBox("The Thermostat Temperature value can not be specified to be less than or equal to 0.", MsgBoxStyle.Information, "CoolSim")
                                editthermotemp.Text = CStr(storedTstat)
                                editthermotempUnit.SelectedIndex = storedTstatUnit
                                Exit Sub
                            End If
                            If Not crackObject(Crac_id).statObject Is Nothing Then
                                DesignSurface1.DeleteObject(crackObject(Crac_id).statObject)
                            End If
                            If Not crackObject(Crac_id).dirObject Is Nothing Then
                                DesignSurface1.DeleteObject(crackObject(Crac_id).dirObject)
                            End If
                            If Not crackObject(Crac_id).recObject Is Nothing Then
                                DesignSurface1.DeleteObject(crackObject(Crac_id).recObject)
                            End If
                            If Not crackObject(Crac_id).makeText Is Nothing Then
                                DesignSurface1.DeleteObject(crackObject(Crac_id).makeText)
                            End If
                            ' The value is applied first; the flags, Save As and the filename
                            ' check follow in that order.
                            recentCrackUpdate(length, width)
                            ModeModule.dis_mode2 = 2   ' Save Changes 
                            ModeModule.dis_mode1 = 1   ' normal
                            ' Test for change of filename, if do, set simulation_name and simulation_location to undefine
                            Dim oldFileName = fname
                            DesignSurface1.SelectedObject = Nothing
                            ' Save As runs with no object selected. Whether fname changes decides
                            ' the flag reset below.
                            saveAsMenu_Click(sender, e)   'set to save as then 
                            DesignSurface1.SelectedObject = roomGraphicobject
                            editPanel.Visible = False
                            Dim newFileName = fname
                            ' A changed filename gives back the dis_mode1 = 0, dis_mode2 = 0 state
                            ' and blanks SimName and SimLoc. Because dis_mode1 is then 0, the
                            ' block below is skipped.
                            If oldFileName <> newFileName Then
                                ModeModule.dis_mode2 = 0
                                ModeModule.dis_mode1 = 0
                                SimName = ""
                                SimLoc = ""
                            End If
                        Else
                            ' Declining discards the edit: the room editor takes over the panel
                            ' and dis_mode2 becomes 1.
                            DesignSurface1.SelectedObject = roomGraphicobject
                            editCrackTabControl.Visible = False
                            editRoomTabControl.Visible = True
                            editroomupdate()
                            ModeModule.dis_mode2 = 1   ' ignore all changes 
                            Exit Sub
                        End If
                    End If
                End If
                ' The evaluation-mode apply also runs right after an accepted OK path whose
                ' filename stayed the same, because that path left dis_mode1 at 1.
                If ModeModule.dis_mode1 = 1 Then   ' simulation evaluation mode 
                    'update crac in input
                    SaveTheScratch()
                    storedValue = crackObject(Crac_id).heatRejec
                    storedUnit = crackObject(Crac_id).heatRejecUnit
                    ' The capacity box is checked against the current model snapshot as before;
                    ' zero, negative or non-numeric text is rejected.
                    If Not IsNumeric(editCrackHeatRejecInput.Text) OrElse editCrackHeatRejecInput.Text <= 0 Then
                        MsgBox("Cooling Capacity of CRAC can not be less than or equal to 0.", MsgBoxStyle.Information, "CoolSim")
                        editCrackHeatRejecInput.Text = CStr(storedValue)
                        editCrackHeatRejecUnit.SelectedIndex = storedUnit
                        Exit Sub
                    End If
                    If Not IsNumeric(editthermotemp.Text) OrElse checkForTstat(CDbl(editthermotemp.Text)) = False Then
                        Dim storedTstat = crackObject(Crac_id).thermoStat
                        Dim storedTstatUnit = crackObject(Crac_id).thermoStatUnit
                        MsgBox("The Thermostat Temperature value can not be specified to be less than or equal to 0.", MsgBoxStyle.Information, "CoolSim")
                        editthermotemp.Text = CStr(storedTstat)
                        editthermotempUnit.SelectedIndex = storedTstatUnit
                        Exit Sub
                    End If
                    ' The four attached objects go before recentCrackUpdate, each only if set.
                    If Not crackObject(Crac_id).statObject Is Nothing Then
                        DesignSurface1.DeleteObject(crackObject(Crac_id).statObject)
                    End If
                    If Not crackObject(Crac_id).dirObject Is Nothing Then
                        DesignSurface1.DeleteObject(crackObject(Crac_id).dirObject)
                    End If
                    If Not crackObject(Crac_id).recObject Is Nothing Then
                        DesignSurface1.DeleteObject(crackObject(Crac_id).recObject)
                    End If
                    If Not crackObject(Crac_id).makeText Is Nothing Then
                        DesignSurface1.DeleteObject(crackObject(Crac_id).makeText)
                    End If
                    ' Final update for evaluation mode, with the position from entry.
                    recentCrackUpdate(length, width)
                Else
                    ' Any other mode leaves the model and the surface unchanged.
                    Exit Sub 'let the others be
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Bound to KeyDown of the temperature drop box. It follows the capacity handler's flow but
    ''' uses tempDrop and tempDropUnit as the stored pair and editCrackTempDropInput with its unit
    ''' list as the fields.
    ''' </summary>
    Private Sub editcracktempdropInput_Keydown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles editCrackTempDropInput.KeyDown
        If e.KeyValue = Keys.Enter Then
            If Not DesignSurface1.SelectedObject Is Nothing Then
                'update crac in input
                Dim storedValue As Double
                Dim storedUnit As Integer
                Dim length As Double
                Dim width As Double

                length = (DesignSurface1.SelectedObject.X - Origin_x) / convertGraphLength
                width = (DesignSurface1.SelectedObject.Y - Origin_y) / convertGraphLength
                ' Same mode dispatch as for capacity, based on the shared ModeModule flags, which
                ' this handler can also change.
                If ModeModule.dis_mode1 = 0 Then   ' Circular mode : default, simple mode  
                    If ModeModule.dis_mode2 = 0 Then ' No Scratch pad changes 
                        SaveTheScratch()
                        ' The stored drop and unit index are read from the model after
                        ' SaveTheScratch and used only to restore the box on rejection.
                        storedValue = crackObject(Crac_id).tempDrop
                        storedUnit = crackObject(Crac_id).tempDropUnit
                        ' The same Double conversion as for capacity applies; zero or below is
                        ' rejected, and so is text that does not convert.
                        If Not IsNumeric(editCrackTempDropInput.Text) OrElse editCrackTempDropInput.Text <= 0 Then
                            MsgBox("Cooling Capacity of CRAC can not be less than or equal to 0.", MsgBoxStyle.Information, "CoolSim")
                            ' A rejected drop is replaced by the model's value and unit. The
                            ' thermostat check is then skipped because of Exit Sub.
                            editCrackTempDropInput.Text = CStr(storedValue)
                            editCrackTempDropUnit.SelectedIndex = storedUnit
                            Exit Sub
                        End If
                        ' The thermostat field is checked here too, even when only the drop was
                        ' edited; a bad thermostat value blocks the drop from being applied.
                        If Not IsNumeric(editthermotemp.Text) OrElse checkForTstat(CDbl(editthermotemp.Text)) = False Then
                            Dim storedTstat = crackObject(Crac_id).thermoStat
                            Dim storedTstatUnit = crackObject(Crac_id).thermoStatUnit
                            MsgBox("The Thermostat Temperature value can not be specified to be less than or equal to 0.", MsgBoxStyle.Information, "CoolSim")
                            editthermotemp.Text = CStr(storedTstat)
                            editthermotempUnit.SelectedIndex = storedTstatUnit
                            Exit Sub
                        End If
                        ' As for capacity, the attached objects are removed only after both checks
                        ' pass, each only if set.
                        If Not crackObject(Crac_id).statObject Is Nothing Then
                            DesignSurface1.DeleteObject(crackObject(Crac_id).statObject)
                        End If
                        If Not crackObject(Crac_id).dirObject Is Nothing Then
                            DesignSurface1.DeleteObject(crackObject(Crac_id).dirObject)
                        End If
                        If Not crackObject(Crac_id).recObject Is Nothing Then
                            DesignSurface1.DeleteObject(crackObject(Crac_id).recObject)
                        End If
                        If Not crackObject(Crac_id).makeText Is Nothing Then
                            DesignSurface1.DeleteObject(crackObject(Crac_id).makeText)
                        End If
                        ' The drop is applied through the same recentCrackUpdate call, with the
                        ' same length and width derived from the selection.
                        recentCrackUpdate(length, width)
                        ' Exit keeps this path from also running the evaluation-mode block.
                        Exit Sub
                    Else
                        'seek user for his permission for changes he made
                        Dim msg As MsgBoxResult
                        msg = MsgBox("The model is modified, do you want to save the new model?", MsgBoxStyle.OkCancel, "CoolSim")
                        ' Cancel returns to the room editor without applying
                        ' the drop.
                        If msg = MsgBoxResult.Ok Then
                            ' After OK, the same snapshot, checks and deletions as the plain path
                            ' run before the flags are touched.
                            SaveTheScratch()
                            storedValue = crackObject(Crac_id).tempDrop
                            storedUnit = crackObject(Crac_id).tempDropUnit
                            ' A rejected drop exits with dis_mode2 unchanged, so the prompt shows
                            ' again on the next Enter.
                            If Not IsNumeric(editCrackTempDropInput.Text) OrElse editCrackTempDropInput.Text <= 0 Then
                                MsgBox("Cooling Capacity of CRAC can not be less than or equal to 0.", MsgBoxStyle.Information, "CoolSim")
                                editCrackTempDropInput.Text = CStr(storedValue)
                                editCrackTempDropUnit.SelectedIndex = storedUnit
                                Exit Sub
                            End If
                            If Not IsNumeric(editthermotemp.Text) OrElse checkForTstat(CDbl(editthermotemp.Text)) = False Then
                                Dim storedTstat = crackObject(Crac_id).thermoStat
                                Dim storedTstatUnit = crackObject(Crac_id).thermoStatUnit
                                MsgBox("The Thermostat Temperature value can not be specified to be less than or equal to 0.", MsgBoxStyle.Information, "CoolSim")
                                editthermotemp.Text = CStr(storedTstat)
                                editthermotempUnit.SelectedIndex = storedTstatUnit
                                Exit Sub
                            End If
                            If Not crackObject(Crac_id).statObject Is Nothing Then
                                DesignSurface1.DeleteObject(crackObject(Crac_id).statObject)
                            End If
                            If Not crackObject(Crac_id).dirObject Is Nothing Then
                                DesignSurface1.DeleteObject(crackObject(Crac_id).dirObject)
                            End If
                            If Not crackObject(Crac_id).recObject Is Nothing Then
                                DesignSurface1.DeleteObject(crackObject(Crac_id).recObject)
                            End If
                            If Not crackObject(Crac_id).makeText Is Nothing Then
                                DesignSurface1.DeleteObject(crackObject(Crac_id).makeText)
                            End If
                            ' The update is applied before the flags change and Save As runs.
                            recentCrackUpdate(length, width)
                            ' dis_mode2 = 2 and dis_mode1 = 1 stand until the filename check. If
                            ' the name is unchanged, the evaluation block below runs on this same
                            ' keypress.
                            ModeModule.dis_mode2 = 2   ' Save Changes 
                            ModeModule.dis_mode1 = 1   ' normal
                            ' Test for change of filename, if do, set simulation_name and simulation_location to undefine
                            Dim oldFileName = fname
                            DesignSurface1.SelectedObject = Nothing
                            ' Save As runs with the selection cleared. Afterwards the room object
                            ' is selected and the edit panel is hidden.
                            saveAsMenu_Click(sender, e)   'set to save as then 
                            DesignSurface1.SelectedObject = roomGraphicobject
                            editPanel.Visible = False
                            Dim newFileName = fname
                            ' A new filename puts both flags back to 0 and clears SimName and
                            ' SimLoc, so the evaluation block is skipped.
                            If oldFileName <> newFileName Then
                                ModeModule.dis_mode2 = 0
                                ModeModule.dis_mode1 = 0
                                SimName = ""
                                SimLoc = ""
                            End If
                        Else
                            ' Cancel: room editor shown, editroomupdate called, dis_mode2 = 1, and
                            ' the drop is not applied.
                            DesignSurface1.SelectedObject = roomGraphicobject
                            editCrackTabControl.Visible = False
                            editRoomTabControl.Visible = True
                            editroomupdate()
                            ModeModule.dis_mode2 = 1   ' ignore all changes 
                            Exit Sub
                        End If
                    End If
                End If
                ' Runs when dis_mode1 is 1, either on entry or left at 1 by the OK path.
                If ModeModule.dis_mode1 = 1 Then   ' simulation evaluation mode 
                    'update crac in input
                    SaveTheScratch()
                    storedValue = crackObject(Crac_id).tempDrop
                    storedUnit = crackObject(Crac_id).tempDropUnit
                    ' Zero, negative and non-numeric drops are rejected before anything is
                    ' deleted.
                    If Not IsNumeric(editCrackTempDropInput.Text) OrElse editCrackTempDropInput.Text <= 0 Then
                        MsgBox("Cooling Capacity of CRAC can not be less than or equal to 0.", MsgBoxStyle.Information, "CoolSim")
                        editCrackTempDropInput.Text = CStr(storedValue)
                        editCrackTempDropUnit.SelectedIndex = storedUnit
                        Exit Sub
                    End If
                    If Not IsNumeric(editthermotemp.Text) OrElse checkForTstat(CDbl(editthermotemp.Text)) = False Then
                        Dim storedTstat = crackObject(Crac_id).thermoStat
                        Dim storedTstatUnit = crackObject(Crac_id).thermoStatUnit
                        MsgBox("The Thermostat Temperature value can not be specified to be less than or equal to 0.", MsgBoxStyle.Information, "CoolSim")
                        editthermotemp.Text = CStr(storedTstat)
                        editthermotempUnit.SelectedIndex = storedTstatUnit
                        Exit Sub
                    End If
                    ' The deletions run only after the drop and thermostat checks have both
                    ' passed.
                    If Not crackObject(Crac_id).statObject Is Nothing Then
                        DesignSurface1.DeleteObject(crackObject(Crac_id).statObject)
                    End If
                    If Not crackObject(Crac_id).dirObject Is Nothing Then
                        DesignSurface1.DeleteObject(crackObject(Crac_id).dirObject)
                    End If
                    If Not crackObject(Crac_id).recObject Is Nothing Then
                        DesignSurface1.DeleteObject(crackObject(Crac_id).recObject)
                    End If
                    If Not crackObject(Crac_id).makeText Is Nothing Then
                        DesignSurface1.DeleteObject(crackObject(Crac_id).makeText)
                    End If
                    ' Evaluation-mode apply of the drop, using the position from entry.
                    recentCrackUpdate(length, width)
                Else
                    ' Modes other than 1 reaching this point make no change.
                    Exit Sub 'let the others be
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same flow as the temperature drop handler above, for the same box. Having no Handles clause,
    ''' it responds only to an event attached with AddHandler.
    ''' </summary>
    Private Sub editcracktempdropInput_Keydown_1(ByVal sender As Object, ByVal e As KeyEventArgs)
        If e.KeyValue = Keys.Enter Then
            If Not DesignSurface1.SelectedObject Is Nothing Then
                'update crac in input
                Dim storedValue As Double
                Dim storedUnit As Integer
                Dim length As Double
                Dim width As Double

                ' The position is taken from the selection before any branch, so later selection
                ' changes do not affect it.
                length = (DesignSurface1.SelectedObject.X - Origin_x) / convertGraphLength
                width = (DesignSurface1.SelectedObject.Y - Origin_y) / convertGraphLength
                If ModeModule.dis_mode1 = 0 Then   ' Circular mode : default, simple mode  
                    If ModeModule.dis_mode2 = 0 Then ' No Scratch pad changes 
                        ' SaveTheScratch precedes the check, so it has run even if the drop is
                        ' then rejected.
                        SaveTheScratch()
                        storedValue = crackObject(Crac_id).tempDrop
                        storedUnit = crackObject(Crac_id).tempDropUnit
                        ' IsNumeric guards the numeric comparison, so text that does not convert
                        ' never reaches it.
                        If Not IsNumeric(editCrackTempDropInput.Text) OrElse editCrackTempDropInput.Text <= 0 Then
                            MsgBox("Cooling Capacity of CRAC can not be less than or equal to 0.", MsgBoxStyle.Information, "CoolSim")
                            editCrackTempDropInput.Text = CStr(storedValue)
                            editCrackTempDropUnit.SelectedIndex = storedUnit
                            Exit Sub
                        End If
                        ' The thermostat check is the second gate: failing it restores the
                        ' thermostat pair and applies nothing.
                        If Not IsNumeric(editthermotemp.Text) OrElse checkForTstat(CDbl(editthermotemp.Text)) = False Then
                            Dim storedTstat = crackObject(Crac_id).thermoStat
                            Dim storedTstatUnit = crackObject(Crac_id).thermoStatUnit
                            MsgBox("The Thermostat Temperature value can not be specified to be less than or equal to 0.", MsgBoxStyle.Information, "CoolSim")
                            editthermotemp.Text = CStr(storedTstat)
                            editthermotempUnit.SelectedIndex = storedTstatUnit
                            Exit Sub
                        End If
                        ' The four attached objects are cleared, each only if set, before the
                        ' update.
                        If Not crackObject(Crac_id).statObject Is Nothing Then
                            DesignSurface1.DeleteObject(crackObject(Crac_id).statObject)
                        End If
                        If Not crackObject(Crac_id).dirObject Is Nothing Then
                            DesignSurface1.DeleteObject(crackObject(Crac_id).dirObject)
                        End If
                        If Not crackObject(Crac_id).recObject Is Nothing Then
                            DesignSurface1.DeleteObject(crackObject(Crac_id).recObject)
                        End If
                        If Not crackObject(Crac_id).makeText Is Nothing Then
                            DesignSurface1.DeleteObject(crackObject(Crac_id).makeText)
                        End If
                        ' The plain-path update, followed by an exit so it runs once.
                        recentCrackUpdate(length, width)
                        Exit Sub
                    Else
                        'seek user for his permission for changes he made
                        Dim msg As MsgBoxResult
                        ' Reached only while dis_mode1 is 0 and dis_mode2 is not 0; the drop is
                        ' applied only after OK.
                        msg = MsgBox("The model is modified, do you want to save the new model?", MsgBoxStyle.OkCancel, "CoolSim")
                        ' Cancel discards the edit and shows the room
                        ' editor.
                        If msg = MsgBoxResult.Ok Then
                            SaveTheScratch()
                            storedValue = crackObject(Crac_id).tempDrop
                            storedUnit = crackObject(Crac_id).tempDropUnit
                            ' A rejection exits before the flags change and before Save As.
                            If Not IsNumeric(editCrackTempDropInput.Text) OrElse editCrackTempDropInput.Text <= 0 Then
                                MsgBox("Cooling Capacity of CRAC can not be less than or equal to 0.", MsgBoxStyle.Information, "CoolSim")
                                editCrackTempDropInput.Text = CStr(storedValue)
                                editCrackTempDropUnit.SelectedIndex = storedUnit
                                Exit Sub
                            End If
                            If Not IsNumeric(editthermotemp.Text) OrElse checkForTstat(CDbl(editthermotemp.Text)) = False Then
                                Dim storedTstat = crackObject(Crac_id).thermoStat
                                Dim storedTstatUnit = crackObject(Crac_id).thermoStatUnit
                                MsgBox("The Thermostat Temperature value can not be specified to be less than or equal to 0.", MsgBoxStyle.Information, "CoolSim")
                                editthermotemp.Text = CStr(storedTstat)
                                editthermotempUnit.SelectedIndex = storedTstatUnit
                                Exit Sub
                            End If
                            If Not crackObject(Crac_id).statObject Is Nothing Then
                                DesignSurface1.DeleteObject(crackObject(Crac_id).statObject)
                            End If
                            If Not crackObject(Crac_id).dirObject Is Nothing Then
                                DesignSurface1.DeleteObject(crackObject(Crac_id).dirObject)
                            End If
                            If Not crackObject(Crac_id).recObject Is Nothing Then
                                DesignSurface1.DeleteObject(crackObject(Crac_id).recObject)
                            End If
                            If Not crackObject(Crac_id).makeText Is Nothing Then
                                DesignSurface1.DeleteObject(crackObject(Crac_id).makeText)
                            End If
                            ' Apply first, then set the flags, then run Save As.
                            recentCrackUpdate(length, width)
                            ModeModule.dis_mode2 = 2   ' Save Changes 
                            ModeModule.dis_mode1 = 1   ' normal
                            ' Test for change of filename, if do, set simulation_name and simulation_location to undefine
                            Dim oldFileName = fname
                            DesignSurface1.SelectedObject = Nothing
                            ' Save As is called with this key event's sender and e while nothing
                            ' is selected.
                            saveAsMenu_Click(sender, e)   'set to save as then 
                            DesignSurface1.SelectedObject = roomGraphicobject
                            editPanel.Visible = False
                            Dim newFileName = fname
                            ' A changed filename resets both flags to 0 and clears SimName and
                            ' SimLoc. An unchanged name leaves dis_mode1 = 1, so the block below
                            ' runs too.
                            If oldFileName <> newFileName Then
                                ModeModule.dis_mode2 = 0
                                ModeModule.dis_mode1 = 0
                                SimName = ""
                                SimLoc = ""
                            End If
                        Else
                            ' Cancel returns the panel to the room editor and sets dis_mode2 to 1
                            ' without applying the drop.
                            DesignSurface1.SelectedObject = roomGraphicobject
                            editCrackTabControl.Visible = False
                            editRoomTabControl.Visible = True
                            editroomupdate()
                            ModeModule.dis_mode2 = 1   ' ignore all changes 
                            Exit Sub
                        End If
                    End If
                End If
                ' The evaluation-mode apply, reached directly or after an OK path that kept the
                ' same filename.
                If ModeModule.dis_mode1 = 1 Then   ' simulation evaluation mode 
                    'update crac in input
                    SaveTheScratch()
                    storedValue = crackObject(Crac_id).tempDrop
                    storedUnit = crackObject(Crac_id).tempDropUnit
                    ' Rejected drops restore the model's value and unit and leave the surface as
                    ' it was.
                    If Not IsNumeric(editCrackTempDropInput.Text) OrElse editCrackTempDropInput.Text <= 0 Then
                        MsgBox("Cooling Capacity of CRAC can not be less than or equal to 0.", MsgBoxStyle.Information, "CoolSim")
                        editCrackTempDropInput.Text = CStr(storedValue)
                        editCrackTempDropUnit.SelectedIndex = storedUnit
                        Exit Sub
                    End If
                    If Not IsNumeric(editthermotemp.Text) OrElse checkForTstat(CDbl(editthermotemp.Text)) = False Then
                        Dim storedTstat = crackObject(Crac_id).thermoStat
                        Dim storedTstatUnit = crackObject(Crac_id).thermoStatUnit
                        MsgBox("The Thermostat Temperature value can not be specified to be less than or equal to 0.", MsgBoxStyle.Information, "CoolSim")
                        editthermotemp.Text = CStr(storedTstat)
                        editthermotempUnit.SelectedIndex = storedTstatUnit
                        Exit Sub
                    End If
                    ' The null-guarded removal of the attached objects runs before the update.
                    If Not crackObject(Crac_id).statObject Is Nothing Then
                        DesignSurface1.DeleteObject(crackObject(Crac_id).statObject)
                    End If
                    If Not crackObject(Crac_id).dirObject Is Nothing Then
                        DesignSurface1.DeleteObject(crackObject(Crac_id).dirObject)
                    End If
                    If Not crackObject(Crac_id).recObject Is Nothing Then
                        DesignSurface1.DeleteObject(crackObject(Crac_id).recObject)
                    End If
                    If Not crackObject(Crac_id).makeText Is Nothing Then
                        DesignSurface1.DeleteObject(crackObject(Crac_id).makeText)
                    End If
                    ' The drop is applied with the length and width computed at entry.
                    recentCrackUpdate(length, width)
                Else
                    ' Other modes leave the model and the surface unchanged.
                    Exit Sub 'let the others be
                End If
            End If
        End If
    End Sub

#End Region

End Class
