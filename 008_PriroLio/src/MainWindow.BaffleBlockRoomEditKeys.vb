' Handles the Enter key in the edit-panel text boxes for baffles, blocks, cracks and the room of
' the design surface. Most handlers act only when DesignSurface1 has a selected object, and then
' pass control to updateBttn_Click. Some handlers check the input first (unique and non-empty
' names, the polygon side count, positive room sizes, percent open area) and put back the stored
' value when the input is rejected. The block heat, block Y distance and plenum height handlers
' also work out dependent values, such as the block's flow, its height or the turning vane heights
' of cracks. The crack and room name handlers read and set ModeModule.dis_mode1 and dis_mode2, and
' can run saveAsMenu_Click before the rename finishes. The handlers share the object arrays, the
' selected indices Baffle_id and Block_id, and objRoom.
Imports System.Drawing
Imports System.Drawing.Image
Imports system.Drawing.Bitmap
Imports System.Math
Imports System.Text
Imports System.Guid
Imports System.Windows.Forms.Form
Imports PriroLio.Tools.GlobalErrorHandler
Imports PriroLio.GraphicObjects
Imports PriroLio.UnitConversion
Imports PriroLio.Calculations
Imports PriroLio.ViewOps
Imports System.Runtime.Serialization.Formatters.Soap
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Data.OleDb
Imports System.Windows.Forms
Partial Public Class MainWindow
   Inherits System.Windows.Forms.Form

   ''' <summary>
   ''' Source of the room's stored length, width, height and plenum heights; the room handlers put
   ''' these back into a text box when its input is rejected, and the Y distance handler reads them
   ''' to find the top level.
   ''' </summary>
   Private objRoom As RoomVO

   ''' <summary>
   ''' Declared WithEvents so that Handles clauses in this class can bind to their events; the Y
   ''' distance and height unit combo boxes supply the unit indices used when a block's height is
   ''' worked out from its Y distance.
   ''' </summary>
   Friend WithEvents editroomlen As System.Windows.Forms.TextBox
   Friend WithEvents editBlockYDistUnit As System.Windows.Forms.ComboBox
   Friend WithEvents editBlockYDistInput As System.Windows.Forms.TextBox
   Friend WithEvents editblockHghUnit As System.Windows.Forms.ComboBox
   Friend WithEvents editblockHghInput As System.Windows.Forms.TextBox
   Friend WithEvents editBlocknumSides As System.Windows.Forms.TextBox

#Region "Lean Methods"
#Region "Edit kepPress methods"
   ''' <summary>
   ''' A new baffle name is accepted only when it is not empty and, with its spaces read as
   ''' underscores, matches no entry of arlBaffleObject; a rejected name puts back the stored name
   ''' of the baffle at Baffle_id.
   ''' </summary>
   Private Sub editbafflename_Keydown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles editbaffleName.KeyDown
      Dim startx As Double
      Dim starty As Double
      'If pressed ENTERKEY, updates name of figure in display
      If e.KeyValue = Keys.Enter
         If (Not DesignSurface1.SelectedObject Is Nothing) Then
            If (editbaffleName.Text.Length <> 0) Then

               ' The scan covers every baffle in arlBaffleObject, Baffle_id included, and stops at
               ' the first match.
               Dim i As Integer
               For i = 0 To arlBaffleObject.Count - 1 Step 1
                  If (editbaffleName.Text.Replace(" ", "_") = arlBaffleObject(i).name) Then
                     MsgBox("This name is already associated with other Baffle object", MsgBoxStyle.Information)
                     editbaffleName.Text = arlBaffleObject(Baffle_id).name
                     Exit Sub

                  End If
               Next
               ' Spaces become underscores only after the duplicate check, so the check compares
               ' the text with its spaces read as underscores.
               editbaffleName.Text = editbaffleName.Text.Replace(" ", "_")
               ' The selected entry of editsubobjInput is replaced by the new name and then
               ' selected again; Add appends, so the renamed object moves to the end of the list.
               editsubobjInput.Items.Remove(editsubobjInput.SelectedItem())
               editsubobjInput.Items.Add(editbaffleName.Text)
               editsubobjInput.SelectedItem = editbaffleName.Text

               ' Applying the name goes through updateBttn_Click, the same apply step the
               ' coordinate handlers use.
               updateBttn_Click(sender, e)
            Else
               ' An empty name box is rejected outright, with no duplicate scan.
               MsgBox("Name of Baffle can not be empty, hence name is not changed", MsgBoxStyle.Information)
               editbaffleName.Text = arlBaffleObject(Baffle_id).name
               Exit Sub
            End If
         Else
            Exit Sub
         End If
      End If
   End Sub

   ''' <summary>
   ''' Baffle start X: on Enter with a selected object, the value goes to updateBttn_Click with no
   ''' check here; the five handlers that follow for the other baffle coordinates follow the same
   ''' pattern.
   ''' </summary>
   Private Sub editbafflestartx_Keydown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles editbafflestartX.KeyDown

      If e.KeyValue = Keys.Enter
         If (Not DesignSurface1.SelectedObject Is Nothing) Then
            updateBttn_Click(sender, e)
         Else
            Exit Sub
         End If
      End If
   End Sub

   Private Sub editbafflestarty_Keydown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles editbafflestartY.KeyDown

      If e.KeyValue = Keys.Enter
         If (Not DesignSurface1.SelectedObject Is Nothing) Then
            updateBttn_Click(sender, e)
         Else
            Exit Sub
         End If
      End If

   End Sub

   Private Sub editbafflestartz_Keydown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles editbafflestartZ.KeyDown

      If e.KeyValue = Keys.Enter
         If (Not DesignSurface1.SelectedObject Is Nothing) Then
            updateBttn_Click(sender, e)
         Else
            Exit Sub
         End If
      End If

   End Sub

   Private Sub editbaffleendx_Keydown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles editbaffleEndX.KeyDown

      If e.KeyValue = Keys.Enter
         If (Not DesignSurface1.SelectedObject Is Nothing) Then
            updateBttn_Click(sender, e)
         Else
            Exit Sub
         End If
      End If

   End Sub

   Private Sub editbaffleendy_Keydown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles editbaffleEndY.KeyDown

      If e.KeyValue = Keys.Enter
         If (Not DesignSurface1.SelectedObject Is Nothing) Then
            updateBttn_Click(sender, e)
         Else
            Exit Sub
         End If
      End If

   End Sub

   Private Sub editbaffleendz_Keydown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles editbaffleEndZ.KeyDown

      If e.KeyValue = Keys.Enter
         If (Not DesignSurface1.SelectedObject Is Nothing) Then
            updateBttn_Click(sender, e)
         Else
            Exit Sub
         End If
      End If

   End Sub

   ''' <summary>
   ''' Checks percent open area in three steps: it must be numeric, not above 100 and not below 0;
   ''' for example 100 and 0 pass, 100.5 and -1 are rejected, and the stored value is put back in
   ''' the box.
   ''' </summary>
   Private Sub editbaffleperopenareainput_Keydown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs)
      Dim startx As Double
      Dim starty As Double
      Dim pervaueExist As Double
      If e.KeyValue = Keys.Enter
         If (Not DesignSurface1.SelectedObject Is Nothing) Then

            ' Read before any check, so each rejection can write back the value the baffle held
            ' before this key press.
            pervaueExist = arlBaffleObject(Baffle_id).percentOpenArea

            ' Checked first, so the CDbl calls below only ever see text that IsNumeric accepts.
            If Not IsNumeric(editBafflePerOpenAreaInput.Text) Then
               MsgBox("Percent Open area for Baffle object must be a number", MsgBoxStyle.Information)
               editBafflePerOpenAreaInput.Text = pervaueExist
               Exit Sub
            End If
            If (CDbl(editBafflePerOpenAreaInput.Text) > 100.0) Then
               MsgBox("Percent Open area for Baffle object can not be greater than 100", MsgBoxStyle.Information)
               editBafflePerOpenAreaInput.Text = pervaueExist
               Exit Sub
            End If
            ' Values from 0 to 100 inclusive reach this branch, because the check above only
            ' rejects values above 100.
            If (CDbl(editBafflePerOpenAreaInput.Text) >= 0.0) Then
               ' Runs only for an accepted value, and before recentBaffleUpdate and
               ' editBaffleupdate.
               SaveTheScratch()
               'update the backup object with old start point
               recentBaffleUpdate(startx, starty)
               editBaffleupdate()
            Else
               MsgBox("Percent Open area for Baffle object can not be negative", MsgBoxStyle.Information)
               editBafflePerOpenAreaInput.Text = pervaueExist

            End If

         Else
            Exit Sub
         End If
      End If

   End Sub

   ''' <summary>
   ''' Copies the dummy box's text into editCrackName on every key, not only Enter, and then runs
   ''' the real crack name handler, so both boxes act the same.
   ''' </summary>
   Private Sub editdummycrackname_Keydown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs)
      editCrackName.Text = editdummycrackname.Text
      editcrackname_Keydown(sender, e)
   End Sub

   ''' <summary>
   ''' Renames the selected crack on Enter, subject to ModeModule.dis_mode1 and dis_mode2: with both
   ''' at 0 it renames at once; with dis_mode1 at 0 and dis_mode2 not 0 it asks whether to save
   ''' first; with dis_mode1 at 1 it renames; with dis_mode1 at any other value nothing happens.
   ''' </summary>
   Private Sub editcrackname_Keydown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles editCrackName.KeyDown

      'If pressed ENTERKEY, updates name of figure in display
      If e.KeyValue = Keys.Enter
         If (Not DesignSurface1.SelectedObject Is Nothing) Then
            If ModeModule.dis_mode1 = 0 Then
               If ModeModule.dis_mode2 = 0 Then
                  ChangeCRACName(sender, e)
                  Exit Sub
               Else
                  Dim y As Integer
                  ' Cancel leaves the name unchanged, shows the room tab and sets
                  ' dis_mode2 to 1.
                  y = MsgBox("The model is modified, do you want to save the new model?", MsgBoxStyle.OkCancel, "CoolSim")
                  ' On Ok the crack is renamed, dis_mode2 is set to 2 and dis_mode1 to 1, and then
                  ' the save-as step runs with the selection and SimName and SimLoc cleared.
                  If y = MsgBoxResult.Ok Then
                     ChangeCRACName(sender, e)
                     ModeModule.dis_mode2 = 2
                     ModeModule.dis_mode1 = 1
                     ' Keeps the file name from before saveAsMenu_Click, so that a change can be
                     ' detected afterwards.
                     Dim test As String
                     test = fname
                     ' The selection is cleared while saveAsMenu_Click runs; afterwards the room
                     ' graphic is selected and only the room tab control is shown.
                     DesignSurface1.SelectedObject = Nothing
                     SimUserModule.SimName = ""
                     SimUserModule.SimLoc = ""
                     saveAsMenu_Click(sender, e)
                     DesignSurface1.SelectedObject = roomGraphicobject
                     editCrackTabControl.Visible = False
                     editblockTabControl.Visible = False
                     editbaffleTabControl.Visible = False
                     editTileTabControl.Visible = False
                     editRackTabControl.Visible = False
                     editCableTabcontrol.Visible = False
                     editRoomTabControl.Visible = True
                     editroomupdate()
                     editPanel.Visible = False
                     ' When saveAsMenu_Click has changed fname, both modes go back to 0 and
                     ' SimName and SimLoc are cleared again; when fname is the same, dis_mode1
                     ' stays at 1.
                     If Not test = fname Then
                        ModeModule.dis_mode2 = 0
                        ModeModule.dis_mode1 = 0
                        SimUserModule.SimName = ""
                        SimUserModule.SimLoc = ""
                     End If
                  Else

                     DesignSurface1.SelectedObject = roomGraphicobject
                     editCrackTabControl.Visible = False
                     editblockTabControl.Visible = False
                     editbaffleTabControl.Visible = False
                     editTileTabControl.Visible = False
                     editRackTabControl.Visible = False
                     editCableTabcontrol.Visible = False
                     editRoomTabControl.Visible = True
                     editroomupdate()
                     ModeModule.dis_mode2 = 1
                     Exit Sub
                  End If
               End If
            End If
            ' Also reached after the Ok path when fname did not change, since dis_mode1 is then 1,
            ' so ChangeCRACName runs once more in that case.
            If ModeModule.dis_mode1 = 1 Then
               ChangeCRACName(sender, e)

            End If
         Else
            Exit Sub
         End If
      End If
   End Sub

   ''' <summary>
   ''' Copies the dummy box's text into editBlockName on every key, and then runs the block name
   ''' handler so its checks apply.
   ''' </summary>
   Private Sub editdummyblockname_Keydown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles editdummyBlockName.KeyDown
      editBlockName.Text = editdummyBlockName.Text
      editblockname_Keydown(sender, e)
   End Sub

   ''' <summary>
   ''' Same rules as the baffle name: the name must not be empty, must not match any of the first
   ''' block_count entries of blockObject once spaces are read as underscores, and a rejection puts
   ''' back the name of the block at Block_id.
   ''' </summary>
   Private Sub editblockname_Keydown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles editBlockName.KeyDown

      Dim startx As Double
      Dim starty As Double
      'If pressed ENTERKEY, updates name of figure in display
      If e.KeyValue = Keys.Enter
         If (Not DesignSurface1.SelectedObject Is Nothing) Then
            If (editBlockName.Text.Length <> 0) Then

               Dim i As Integer
               ' Only the first block_count slots of blockObject are scanned, Block_id included.
               For i = 0 To block_count - 1 Step 1
                  If (editBlockName.Text.Replace(" ", "_") = blockObject(i).name) Then
                     MsgBox("This name is already associated with other Block object", MsgBoxStyle.Information)
                     editBlockName.Text = blockObject(Block_id).name
                     Exit Sub

                  End If
               Next
               ' The underscore form is written back only after the scan finds no match, so the
               ' stored name never contains spaces.
               editBlockName.Text = editBlockName.Text.Replace(" ", "_")
               editsubobjInput.Items.Remove(editsubobjInput.SelectedItem())
               editsubobjInput.Items.Add(editBlockName.Text)
               editsubobjInput.SelectedItem = editBlockName.Text

               updateBttn_Click(sender, e)
            Else
               MsgBox("Name of Block can not be empty, hence name is not changed", MsgBoxStyle.Information)
               editBlockName.Text = blockObject(Block_id).name
               Exit Sub

            End If
         Else
            Exit Sub
         End If
      End If
   End Sub


   ''' <summary>
   ''' Stores the block's heat and unit index, enforces a minimum of 10 W, and recomputes the
   ''' block's flow from the heat; it does not call updateBttn_Click.
   ''' </summary>
   Private Sub editblockheatgeninput_Keydown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles editblockheatgenInput.KeyDown
      Dim startx As Double
      Dim starty As Double
      Dim exVal As Double
      Dim exUnit As Double
      If e.KeyValue = Keys.Enter
         If (Not DesignSurface1.SelectedObject Is Nothing) Then
            'store existing heat gen value and heat unit
            exVal = blockObject(Block_id).heat
            exUnit = blockObject(Block_id).heatUnit

            ' Runs before the minimum check, so it runs on every Enter with a selected object,
            ' even when the input is later replaced.
            SaveTheScratch()
            'compare the heat gen value with the minimum of 10 watt

            If editblockheatgenInput.Text.Length <> 0 AndAlso returntoWatt(CDbl(editblockheatgenInput.Text), editBlockHeatGenUnit.SelectedIndex) < 10 Then
               ' Reached only when non-empty input converts through returntoWatt to under 10 W;
               ' the text is replaced by the minimum written in the chosen unit, which is the
               ' value the message names, and a unit index outside 0 to 5 leaves the text
               ' unchanged.
               Select Case editBlockHeatGenUnit.SelectedIndex
                  Case 0
                     MsgBox("Heat load in PDU should be atleast 0.01 KW", MsgBoxStyle.OkOnly, "CoolSim:Warning")
                     editblockheatgenInput.Text = CStr(0.01)
                  Case 1
                     MsgBox("Heat load in PDU should be atleast 10 W", MsgBoxStyle.OkOnly, "CoolSim:Warning")
                     editblockheatgenInput.Text = CStr(10)
                  Case 2
                     MsgBox("Heat load in PDU should be atleast 7.376 lb-ft/s", MsgBoxStyle.OkOnly, "CoolSim:Warning")
                     editblockheatgenInput.Text = CStr(7.376)
                  Case 3
                     MsgBox("Heat load in PDU should be atleast 0.013 hp", MsgBoxStyle.OkOnly, "CoolSim:Warning")
                     editblockheatgenInput.Text = CStr(0.013)
                  Case 4
                     MsgBox("Heat load in PDU should be atleast 34.12 Btu/h ", MsgBoxStyle.OkOnly, "CoolSim:Warning")
                     editblockheatgenInput.Text = CStr(34.12)
                  Case 5
                     MsgBox("Heat load in PDU should be atleast 100003808 erg/s", MsgBoxStyle.OkOnly, "CoolSim:Warning")
                     editblockheatgenInput.Text = CStr(100003808)
               End Select
            End If
            ' Tests the text after any replacement above, so the stored heat is never below the
            ' minimum unless the box is empty.
            If editblockheatgenInput.Text.Length <> 0 Then
               blockObject(Block_id).heat = CDbl(editblockheatgenInput.Text)
               blockObject(Block_id).heatUnit = editBlockHeatGenUnit.SelectedIndex
               ' The flow is built in steps: the heat in watts and the value 20 go to
               ' computetheCFM, the result goes through returnFlowtoSi with index 0, and then
               ' returnFlowUsingUnit puts it in the unit selected in editblockflowRateUnit; the
               ' shown text is then stored as the block's flow.
               editblockflowRate.Text = CStr(returnFlowUsingUnit(returnFlowtoSi(computetheCFM(20, returntoWatt(blockObject(Block_id).heat, blockObject(Block_id).heatUnit)), 0), (editblockflowRateUnit.SelectedIndex)))
               blockObject(Block_id).flow = CDbl(editblockflowRate.Text)
            Else
               ' An empty box stores a heat of 0 but leaves the flow as it was.
               blockObject(Block_id).heat = 0
               blockObject(Block_id).heatUnit = editBlockHeatGenUnit.SelectedIndex

            End If

         Else
            Exit Sub
         End If
      End If
   End Sub


   ''' <summary>
   ''' Block length, width and height: Enter with a selected object goes to updateBttn_Click with no
   ''' check here; the X and Z distance handlers below do the same.
   ''' </summary>
   Private Sub editblockleninput_Keydown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles editblockLenInput.KeyDown

      If e.KeyValue = Keys.Enter
         If (Not DesignSurface1.SelectedObject Is Nothing) Then
            updateBttn_Click(sender, e)
         Else
            Exit Sub
         End If
      End If

   End Sub

   Private Sub editblockwidinput_Keydown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles editblockWidInput.KeyDown

      If e.KeyValue = Keys.Enter
         If (Not DesignSurface1.SelectedObject Is Nothing) Then
            updateBttn_Click(sender, e)
         Else
            Exit Sub
         End If
      End If

   End Sub


   Private Sub editblockhghinput_Keydown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles editblockHghInput.KeyDown

      If e.KeyValue = Keys.Enter
         If (Not DesignSurface1.SelectedObject Is Nothing) Then
            updateBttn_Click(sender, e)
         Else
            Exit Sub
         End If
      End If

   End Sub

   Private Sub editblockxdistinput_Keydown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles editblockXDistInput.KeyDown

      If e.KeyValue = Keys.Enter
         If (Not DesignSurface1.SelectedObject Is Nothing) Then
            updateBttn_Click(sender, e)
         Else
            Exit Sub
         End If
      End If

   End Sub

   Private Sub editblockzdistinput_Keydown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles editblockZDistInput.KeyDown

      If e.KeyValue = Keys.Enter
         If (Not DesignSurface1.SelectedObject Is Nothing) Then
            updateBttn_Click(sender, e)
         Else
            Exit Sub
         End If
      End If

   End Sub

   ''' <summary>
   ''' Before applying, a block whose new_loc is 7 has its height box filled from its Y distance,
   ''' measured down from a top level.
   ''' </summary>
   Private Sub editblockydistinput_Keydown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles editBlockYDistInput.KeyDown

      If e.KeyValue = Keys.Enter
         If (Not DesignSurface1.SelectedObject Is Nothing) Then
            Dim pressureInFt As Double
            If blockObject(Block_id).new_loc = 7 Then
               If celReturn.Checked = True Then
                  ' With celReturn checked, the top level is the room height plus the return
                  ' plenum height, both in feet; otherwise it is the room height alone.
                  pressureInFt = returnToFeet(objRoom.RoomHeight, objRoom.RoomHUnit) + returntofeetindex(objRoom.RetPlenumhtinput, objRoom.RetPlenumhtunit)

               Else
                  pressureInFt = returnToFeet(objRoom.RoomHeight, objRoom.RoomHUnit)
               End If

               ' Height is the top level minus the Y distance in feet, shown in the height box's
               ' unit; for example a 10 ft room with a 2 ft return plenum gives 12 ft, and a Y
               ' distance of 9 ft gives a height of 3 ft.
               editblockHghInput.Text = CStr(returnUsingUnit(pressureInFt - returntofeetindex(CDbl(editBlockYDistInput.Text), editBlockYDistUnit.SelectedIndex), editblockHghUnit.SelectedIndex))

            End If
            ' Runs for every block, so for new_loc values other than 7 the height box is applied
            ' as it stands.
            updateBttn_Click(sender, e)
         Else
            Exit Sub
         End If
      End If

   End Sub


   ''' <summary>
   ''' The height, centre and radius handlers that follow pass Enter with a selected object to
   ''' updateBttn_Click with no check here.
   ''' </summary>
   Private Sub editblockhgh_Keydown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles editBlockHgh.KeyDown

      If e.KeyValue = Keys.Enter
         If (Not DesignSurface1.SelectedObject Is Nothing) Then
            updateBttn_Click(sender, e)
         Else
            Exit Sub
         End If
      End If

   End Sub

   Private Sub editblockycent_Keydown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles editBlockYcent.KeyDown

      If e.KeyValue = Keys.Enter
         If (Not DesignSurface1.SelectedObject Is Nothing) Then
            updateBttn_Click(sender, e)
         Else
            Exit Sub
         End If
      End If

   End Sub

   Private Sub editblockzcent_Keydown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles editBlockZcent.KeyDown


      If e.KeyValue = Keys.Enter
         If (Not DesignSurface1.SelectedObject Is Nothing) Then
            updateBttn_Click(sender, e)
         Else
            Exit Sub
         End If
      End If

   End Sub

   Private Sub editblockxcent_Keydown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles editBlockXcent.KeyDown


      If e.KeyValue = Keys.Enter
         If (Not DesignSurface1.SelectedObject Is Nothing) Then
            updateBttn_Click(sender, e)
         Else
            Exit Sub
         End If
      End If

   End Sub

   Private Sub editblockrad_Keydown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles editBlockRad.KeyDown

      If e.KeyValue = Keys.Enter
         If (Not DesignSurface1.SelectedObject Is Nothing) Then
            updateBttn_Click(sender, e)
         Else
            Exit Sub
         End If
      End If

   End Sub

   ''' <summary>
   ''' The polygon side count must be at least 3; a smaller count puts back the stored count from
   ''' poly.reg.num.
   ''' </summary>
   Private Sub editblocknumsides_Keydown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles editBlocknumSides.KeyDown


      If e.KeyValue = Keys.Enter
         If (Not DesignSurface1.SelectedObject Is Nothing) Then
            ' CDbl accepts fractions, so 3.5 passes this check while 2 is rejected.
            If (CDbl(editBlocknumSides.Text) >= 3) Then
               updateBttn_Click(sender, e)
            Else
               MsgBox("Sides of the Polygon can not be less than 3.", MsgBoxStyle.Information)
               editBlocknumSides.Text = CStr(blockObject(Block_id).poly.reg.num)
               Exit Sub
            End If
         Else
            Exit Sub
         End If
      End If

   End Sub


   ''' <summary>
   ''' Block start, regular height and regular length handlers: Enter with a selected object goes
   ''' straight to updateBttn_Click.
   ''' </summary>
   Private Sub editblockstartx_Keydown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles editblockstartX.KeyDown

      If e.KeyValue = Keys.Enter
         If (Not DesignSurface1.SelectedObject Is Nothing) Then
            updateBttn_Click(sender, e)
         Else
            Exit Sub
         End If
      End If

   End Sub

   Private Sub editblockstarty_Keydown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles editBlockstartY.KeyDown

      If e.KeyValue = Keys.Enter
         If (Not DesignSurface1.SelectedObject Is Nothing) Then
            updateBttn_Click(sender, e)
         Else
            Exit Sub
         End If
      End If

   End Sub

   Private Sub editblockreghgh_Keydown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles editblockReghgh.KeyDown

      If e.KeyValue = Keys.Enter
         If (Not DesignSurface1.SelectedObject Is Nothing) Then
            updateBttn_Click(sender, e)
         Else
            Exit Sub
         End If
      End If

   End Sub
   Private Sub editblockstartz_Keydown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles editBlockstartZ.KeyDown


      If e.KeyValue = Keys.Enter
         If (Not DesignSurface1.SelectedObject Is Nothing) Then
            updateBttn_Click(sender, e)
         Else
            Exit Sub
         End If
      End If

   End Sub

   Private Sub editblockreglen_Keydown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles editblockreglen.KeyDown

      If e.KeyValue = Keys.Enter
         If (Not DesignSurface1.SelectedObject Is Nothing) Then
            updateBttn_Click(sender, e)
         Else
            Exit Sub
         End If
      End If


   End Sub

   ''' <summary>
   ''' Room length must be numeric and above 0; roomUpdate runs before updateBttn_Click, and a
   ''' rejected value puts back objRoom.RoomLength.
   ''' </summary>
   Private Sub editroomlen_Keydown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles editroomlen.KeyDown

      If e.KeyValue = Keys.Enter
         If (Not DesignSurface1.SelectedObject Is Nothing) Then
            ' AndAlso keeps CDbl from running on text that IsNumeric rejects.
            If IsNumeric(editroomlen.Text) AndAlso CDbl(editroomlen.Text) > 0 Then
               roomUpdate()
               updateBttn_Click(sender, e)
            Else
               MsgBox("Length of Room can not be less than or equal to 0.", MsgBoxStyle.Information, "CoolSim")
               editroomlen.Text = objRoom.RoomLength
               Exit Sub
            End If
         Else
            Exit Sub
         End If
      End If
   End Sub


   ''' <summary>
   ''' Room width has the same flow as room length, but only the above-zero check comes before CDbl.
   ''' </summary>
   Private Sub editroomwid_Keydown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles editroomWid.KeyDown

      If e.KeyValue = Keys.Enter
         If (Not DesignSurface1.SelectedObject Is Nothing) Then
            If CDbl(editroomWid.Text) > 0 Then
               roomUpdate()
               updateBttn_Click(sender, e)
            Else
               MsgBox("Width of Room can not be less than or equal to 0.", MsgBoxStyle.Information, "CoolSim")
               editroomWid.Text = objRoom.RoomWidth
               Exit Sub
            End If
         Else
            Exit Sub
         End If
      End If
   End Sub


   ''' <summary>
   ''' Unlike the other handlers, it checks first that the selected object's Type is "ROOM" and only
   ''' then checks for Enter.
   ''' </summary>
   Private Sub editroomname_Keydown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles editroomName.KeyDown

      If Not DesignSurface1.SelectedObject Is Nothing Then
         If DesignSurface1.SelectedObject.Type = "ROOM" Then
            If (e.KeyValue = Keys.Enter) Then
               ' Follows the same dis_mode1 and dis_mode2 steps as the crack name handler, with
               ' changeRoomName in place of ChangeCRACName, including the second rename when the
               ' Ok path leaves dis_mode1 at 1.
               If ModeModule.dis_mode1 = 0 Then
                  If ModeModule.dis_mode2 = 0 Then
                     changeRoomName()
                     Exit Sub
                  Else
                     Dim y As Integer
                     y = MsgBox("The model is modified, do you want to save the new model?", MsgBoxStyle.OkCancel, "CoolSim")
                     If y = MsgBoxResult.Ok Then
                        changeRoomName()
                        ModeModule.dis_mode2 = 2
                        ModeModule.dis_mode1 = 1
                        Dim test As String
                        test = fname
                        DesignSurface1.SelectedObject = Nothing
                        SimUserModule.SimName = ""
                        SimUserModule.SimLoc = ""
                        saveAsMenu_Click(sender, e)
                        DesignSurface1.SelectedObject = roomGraphicobject
                        editCrackTabControl.Visible = False
                        editblockTabControl.Visible = False
                        editbaffleTabControl.Visible = False
                        editTileTabControl.Visible = False
                        editRackTabControl.Visible = False
                        editCableTabcontrol.Visible = False
                        editRoomTabControl.Visible = True
                        editroomupdate()
                        editPanel.Visible = False
                        If Not test = fname Then
                           ModeModule.dis_mode2 = 0
                           ModeModule.dis_mode1 = 0
                           SimUserModule.SimName = ""
                           SimUserModule.SimLoc = ""
                        End If
                     Else

                        DesignSurface1.SelectedObject = roomGraphicobject
                        editCrackTabControl.Visible = False
                        editblockTabControl.Visible = False
                        editbaffleTabControl.Visible = False
                        editTileTabControl.Visible = False
                        editRackTabControl.Visible = False
                        editCableTabcontrol.Visible = False
                        editRoomTabControl.Visible = True
                        editroomupdate()
                        ModeModule.dis_mode2 = 1
                        Exit Sub
                     End If
                  End If
               End If
               If ModeModule.dis_mode1 = 1 Then
                  changeRoomName()

               End If
            End If
         End If
      End If
   End Sub

   ''' <summary>
   ''' Room height must be above 0; roomUpdate and updateBttn_Click run for an accepted value, and a
   ''' rejected one puts back objRoom.RoomHeight.
   ''' </summary>
   Private Sub editroomhgh_Keydown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles editroomHgh.KeyDown

      If e.KeyValue = Keys.Enter
         If (Not DesignSurface1.SelectedObject Is Nothing) Then
            If (CDbl(editroomHgh.Text) > 0) Then
               roomUpdate()
               updateBttn_Click(sender, e)
            Else
               MsgBox("Height of Room can not be less than or equal to 0.", MsgBoxStyle.Information, "CoolSim")
               editroomHgh.Text = objRoom.RoomHeight
               Exit Sub
            End If
         End If
      End If
   End Sub


   ''' <summary>
   ''' Stores the plenum height through roomUpdate and lowers the turning vanes of cracks to fit
   ''' under it; unlike the other room size handlers, it does not call updateBttn_Click.
   ''' </summary>
   Private Sub editroompt_Keydown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles editroompt.KeyDown

      If e.KeyValue = Keys.Enter

         If (Not DesignSurface1.SelectedObject Is Nothing) Then

            ' The above-zero check applies only while raisedFloor is checked; without a raised
            ' floor, any numeric value goes to roomUpdate.
            If raisedFloor.Checked Then

               If (CDbl(editroompt.Text) > 0) Then

                  roomUpdate()
                  Dim i As Integer
                  ' Only cracks with turningVane set and FlowType 0 are checked, and a vane is
                  ' only ever lowered, never raised.
                  For i = 0 To crack_count - 1 Step 1
                     If crackObject(i).turningVane Then
                        If crackObject(i).FlowType = 0 Then
                           ' The typed plenum and the vane height are compared in feet.
                           ' When the vane is clamped, it takes the plenum's unit index, so the
                           ' value and unit stay paired. A vane of 3 with a plenum of 2 becomes 2.
                           If returntofeetindex(crackObject(i).TurningVaneHgh, crackObject(i).TurninhVaneHghUnit) > returntofeetindex(CDbl(editroompt.Text), editroomptUnit.SelectedIndex) Then
                              crackObject(i).TurningVaneHgh = CDbl(editroompt.Text)
                              crackObject(i).TurninhVaneHghUnit = editroomptUnit.SelectedIndex

                           End If
                        End If
                     End If
                  Next

               Else

                  MsgBox("Plenum height can not be less than or equal to 0.", MsgBoxStyle.Information)
                  editroompt.Text = objRoom.PlenumHeight
                  Exit Sub
               End If
            Else
               ' Same vane step as in the raised floor branch, run with no check on the plenum
               ' value.
               roomUpdate()
               Dim i As Integer
               For i = 0 To crack_count - 1 Step 1
                  If crackObject(i).turningVane Then
                     If crackObject(i).FlowType = 0 Then
                        If returntofeetindex(crackObject(i).TurningVaneHgh, crackObject(i).TurninhVaneHghUnit) > returntofeetindex(CDbl(editroompt.Text), editroomptUnit.SelectedIndex) Then
                           crackObject(i).TurningVaneHgh = CDbl(editroompt.Text)
                           crackObject(i).TurninhVaneHghUnit = editroomptUnit.SelectedIndex

                        End If
                     End If
                  End If
               Next
            End If
         End If
      End If

   End Sub

   ''' <summary>
   ''' Crack X and Y position: Enter with a selected object goes straight to updateBttn_Click.
   ''' </summary>
   Private Sub editcrackXInput_Keydown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles editCrackXInput.KeyDown

      If e.KeyValue = Keys.Enter
         If (Not DesignSurface1.SelectedObject Is Nothing) Then
            updateBttn_Click(sender, e)
         Else
            Exit Sub
         End If
      End If
   End Sub

   Private Sub editcrackyInput_Keydown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles editCrackYInput.KeyDown

      If e.KeyValue = Keys.Enter
         If (Not DesignSurface1.SelectedObject Is Nothing) Then
            updateBttn_Click(sender, e)
         Else
            Exit Sub
         End If
      End If
   End Sub


#End Region


#End Region

End Class
