''' <summary>
''' More jobs of the design window: ducts with diffusers and subducts, align, tile layout, save as (also after a cancelled import), export, performance curves, objects beyond the walls;
''' model check with baffles, the toolbar Undo, Delete after an Undo, the sixth return's units, Save Image As, Quick Reference and
''' many drops with undos between them.
''' </summary>
<TestClass>
Public Class JobsTest2
    Inherits DesignWindowTest

    <TestMethod>
    Public Sub DuctWithADiffuserJoinsTwoTopFlowCracsAndIsSaved()
        ' The room is set to a non-raised floor before the CRACs are dropped, as every duct test
        ' here does.
        m.nonRaisedFloor.Checked = True
        Drop(m, Slot(m, "crackObject", "crack_count"), 120, 260)
        Drop(m, Slot(m, "crackObject", "crack_count"), 400, 260)
        ' OnForm fills in the duct dialog: one duct joining both CRACs along X, with one diffuser
        ' 2 along it, and then Apply.
        OnForm = Sub(f As Form)
                     Dim d As DuctForm = f
                     JoinAllCracs(d, "X")
                     AddOneMainDiffuser(d, 2)
                     d.btnApply.PerformClick()
                 End Sub
        Run(m, "btnDuct_Click_1", m.btnDuct, EventArgs.Empty)
        ' Apply must leave one duct in ArrAllDuctInfo and at least one DUCT graphic; that count is
        ' kept to compare after reopening.
        Assert.AreEqual(1, m.ArrAllDuctInfo.Count, String.Join(" | ", Messages))
        Assert.IsTrue(Ducts() > 0)
        Dim drawn As Integer = Ducts()
        m.GetType().GetField("fname", BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public).SetValue(m, Path.Combine(designs, "ducted.jou"))
        Run(m, "saveMenu_Click", Nothing, EventArgs.Empty)
        m.newMenu.PerformClick()
        ' New must clear the ducts, so what Open brings back comes from ducted.gds.
        Assert.AreEqual(0, m.ArrAllDuctInfo.Count)
        NextFile = Path.Combine(designs, "ducted.gds")
        m.openMenu.PerformClick()
        Assert.AreEqual(1, m.ArrAllDuctInfo.Count, String.Join(" | ", Messages))
        ' After Open, the one duct must come back with its one diffuser and with as many DUCT
        ' graphics as before.
        Assert.AreEqual(1, CType(m.ArrAllDuctInfo(0), MainDuctVO).ArrDiffOnMain.Count)
        Assert.AreEqual(drawn, Ducts())
    End Sub

    <TestMethod>
    Public Sub ApplyRefusesASubductStartingInsideTheOneListedBeforeIt()
        m.nonRaisedFloor.Checked = True
        Drop(m, Slot(m, "crackObject", "crack_count"), 120, 260)
        Drop(m, Slot(m, "crackObject", "crack_count"), 400, 260)
        OnForm = Sub(f As Form)
                     Dim d As DuctForm = f
                     JoinAllCracs(d, "X")
                     AddOneMainDiffuser(d, 2)
                     d.tabDuct.SelectedIndex = 1
                     ' Two subducts are created. The first gets length 1 starting at 6; then the
                     ' second, picked by index 1, gets length 1 starting at 4.
                     d.txtSubDUctCount.Text = "2"
                     d.btnCreateSubDuct.PerformClick()
                     d.txtSubDuctLen.Text = "1"
                     d.txtStartXOfSubDuct.Text = "6"
                     d.cmbSubDuct.SelectedIndex = 1
                     d.txtSubDuctLen.Text = "1"
                     d.txtStartXOfSubDuct.Text = "4"
                     d.btnApply.PerformClick()
                     ' Close is called only if Apply left the dialog open.
                     If d.Visible Then d.Close()
                 End Sub
        Run(m, "btnDuct_Click_1", m.btnDuct, EventArgs.Empty)
        CollectionAssert.Contains(Messages, "Subduct overlaps", String.Join(" | ", Messages))
        ' The refused Apply must leave no duct in the model.
        Assert.AreEqual(0, m.ArrAllDuctInfo.Count)
    End Sub

    <TestMethod>
    Public Sub CreatingSubductsAgainKeepsAsManyAsAskedFor()
        m.nonRaisedFloor.Checked = True
        Drop(m, Slot(m, "crackObject", "crack_count"), 120, 260)
        Drop(m, Slot(m, "crackObject", "crack_count"), 400, 260)
        Dim counts As New List(Of Integer)
        OnForm = Sub(f As Form)
                     Dim d As DuctForm = f
                     JoinAllCracs(d, "X")
                     d.tabDuct.SelectedIndex = 1
                     ' Asking for 4, then 4 again, then 1 subduct must leave the list with 4, 4
                     ' and 1 entries, so a second creation replaces the list rather than adding to
                     ' it.
                     For Each n As String In {"4", "4", "1"}
                         d.txtSubDUctCount.Text = n
                         d.btnCreateSubDuct.PerformClick()
                         counts.Add(d.cmbSubDuct.Items.Count)
                     Next
                     If d.Visible Then d.Close()
                 End Sub
        Run(m, "btnDuct_Click_1", m.btnDuct, EventArgs.Empty)
        CollectionAssert.AreEqual({4, 4, 1}, counts.ToArray(), String.Join(" | ", Messages))
    End Sub

    <TestMethod>
    Public Sub ASubductDirectionThatDoesNotFitGoesBackToTheOneBefore()
        m.nonRaisedFloor.Checked = True
        ' The two CRACs are dropped at the same x, one at y 200 and one at y 450, and are joined
        ' along Z.
        Drop(m, Slot(m, "crackObject", "crack_count"), 120, 200)
        Drop(m, Slot(m, "crackObject", "crack_count"), 120, 450)
        Dim dir As Object = Nothing
        OnForm = Sub(f As Form)
                     Dim d As DuctForm = f
                     JoinAllCracs(d, "Z")
                     d.tabDuct.SelectedIndex = 1
                     d.txtSubDUctCount.Text = "1"
                     d.btnCreateSubDuct.PerformClick()
                     d.txtSubDuctLen.Text = "3"
                     ' A 3-long subduct pointing -X must bring the message about leaving the room,
                     ' and the direction box must go back to +X.
                     d.cmbSubDuctDir.SelectedItem = "-X"
                     dir = d.cmbSubDuctDir.SelectedItem
                     If d.Visible Then d.Close()
                 End Sub
        Run(m, "btnDuct_Click_1", m.btnDuct, EventArgs.Empty)
        CollectionAssert.Contains(Messages, "SubDuct outside the room is not allowed", String.Join(" | ", Messages))
        Assert.AreEqual("+X", CStr(dir), String.Join(" | ", Messages))
    End Sub

    <TestMethod>
    Public Sub TakingTheFirstCracOffADuctInInchesKeepsItsDiffuserInPlace()
        m.nonRaisedFloor.Checked = True
        ' Three CRACs are dropped in a line, at x 120, 400 and 680.
        For Each x As Integer In {120, 400, 680}
            Drop(m, Slot(m, "crackObject", "crack_count"), x, 260)
        Next
        OnForm = Sub(f As Form)
                     Dim d As DuctForm = f
                     JoinAllCracs(d, "X")
                     ' The diffuser goes 14 along the duct, so it lies past the part the first
                     ' CRAC takes up.
                     AddOneMainDiffuser(d, 14)
                     d.btnApply.PerformClick()
                 End Sub
        Run(m, "btnDuct_Click_1", m.btnDuct, EventArgs.Empty)
        Dim duct As MainDuctVO = m.ArrAllDuctInfo(0)
        ' The diffuser's position on the plan is the duct's StartX plus the diffuser's own StartX
        ' along the duct.
        Dim feet As Double = duct.StartX + CType(duct.ArrDiffOnMain(0), DiffuserVO).StartX
        OnForm = Sub(f As Form)
                     Dim d As DuctForm = f
                     ' The second pass switches the unit to inch and unticks CRAC_0, and the
                     ' dialog is then closed without Apply.
                     d.cmbUnit.SelectedItem = "inch"
                     For Each it As ListViewItem In d.lstCrack.Items
                         If it.Text = "CRAC_0" Then it.Checked = False
                     Next
                     If d.Visible Then d.Close()
                 End Sub
        Run(m, "btnDuct_Click_1", m.btnDuct, EventArgs.Empty)
        duct = m.ArrAllDuctInfo(0)
        ' The same sum must now be 12 times the old one, within 0.01, so the diffuser stays in
        ' place with its values in inches: a position of 5 becomes 60.
        Assert.AreEqual(12 * feet, duct.StartX + CType(duct.ArrDiffOnMain(0), DiffuserVO).StartX, 0.01, String.Join(" | ", Messages))
    End Sub

    <TestMethod>
    Public Sub AlignXTurnsTheSelectedCracAlongX()
        Drop(m, Slot(m, "crackObject", "crack_count"), 300, 300)
        Dim crac As Object = CType(Field(m, "crackObject"), Array).GetValue(0)
        ' A freshly dropped CRAC has Len smaller than Wid; after Align X, Len must be the larger
        ' of the two.
        Assert.IsTrue(crac.Len < crac.Wid)
        m.alignXBttn.PerformClick()
        crac = CType(Field(m, "crackObject"), Array).GetValue(0)
        Assert.IsTrue(crac.Len > crac.Wid, String.Join(" | ", Messages))
    End Sub

    <TestMethod>
    Public Sub TileLayoutOffsetShiftsTheTileGrid()
        m.editobjTypeInput.SelectedItem = "ROOM"
        OnForm = Sub(f As Form)
                     Dim t As TileLayoutForm = f
                     t.tileoffsetxdist.Text = "1"
                     ' The offset of 1 is entered with Enter before Apply is pressed.
                     Run(t, "tileoffsetxdist_KeyDown", t.tileoffsetxdist, New KeyEventArgs(Keys.Enter))
                     t.tilelayoutapply.PerformClick()
                 End Sub
        m.tilelayoutbutton.PerformClick()
        Settle()
        ' OnForm must be null once the dialog has been handled, which shows that the dialog
        ' opened.
        Assert.IsNull(OnForm)
        Assert.AreEqual("1", m.tileoffsetx.Text)
        ' The offset must reach both the window's tileoffsetx box and the room's Tileoffsetx.
        Assert.AreEqual(1.0, CType(Field(m, "objRoom"), RoomVO).Tileoffsetx, String.Join(" | ", Messages))
    End Sub

    <TestMethod>
    Public Sub SaveAsWritesTheModelUnderTheNameChosenInTheDialog()
        Drop(m, Slot(m, "crackObject", "crack_count"), 120, 260)
        NextFile = Path.Combine(designs, "chosen.gds")
        Run(m, "saveAsMenu_Click", Nothing, EventArgs.Empty)
        Assert.IsTrue(File.Exists(Path.Combine(designs, "chosen.gds")), String.Join(" | ", Messages))
        Assert.IsTrue(File.Exists(Path.Combine(designs, "chosen.dtc")))
    End Sub

    <TestMethod>
    Public Sub SaveAsAfterACancelledImportWritesTheModelThatOpenReadsBack()
        ' The room5 files are deleted first, so the existence check can only pass on what this
        ' Save As writes.
        File.Delete(Path.Combine(designs, "room5.gds"))
        File.Delete(Path.Combine(designs, "room5.dtc"))
        Drop(m, Slot(m, "crackObject", "crack_count"), 120, 260)
        NextFile = ""
        m.importMenu.PerformClick()
        NextFile = Path.Combine(designs, "room5.gds")
        Run(m, "saveAsMenu_Click", Nothing, EventArgs.Empty)
        Assert.IsTrue(File.Exists(Path.Combine(designs, "room5.dtc")), String.Join(" | ", Messages))
        ' New clears the model, so the CRAC count after Open must come from room5.gds.
        m.newMenu.PerformClick()
        NextFile = Path.Combine(designs, "room5.gds")
        m.openMenu.PerformClick()
        Assert.AreEqual(1, CInt(Field(m, "crack_count")))
    End Sub

    <TestMethod>
    Public Sub CracPerformanceCurveTakesAFifthPoint()
        Drop(m, Slot(m, "crackObject", "crack_count"), 120, 260)
        m.editobjTypeInput.SelectedItem = "CRAC"
        m.editCrackCCspec.SelectedItem = "Performance Data"
        OnForm = Sub(f As Form)
                     Dim p As CRACPerformDataForm = f
                     ' The point count is raised to 5, so the fifth air and heat boxes are taken
                     ' when Apply is pressed.
                     p.DataNum.Value = 5
                     p.airData5.Text = "90"
                     p.heatData5.Text = "65"
                     p.aaplyBttn.PerformClick()
                 End Sub
        Run(m, "editCrackPerformBttn_Click", m.editCrackPerformBttn, EventArgs.Empty)
        Dim crac As Object = CType(Field(m, "crackObject"), Array).GetValue(0)
        Assert.AreEqual(5, CInt(crac.pCurve.num), String.Join(" | ", Messages))
    End Sub

    <TestMethod>
    Public Sub SupplementalCoolerCurveIsShownAndAppliedAsItStands()
        m.editRoomSupplementalCooling.Checked = True
        Drop(m, Slot(m, "SupCoolobject", "SupCool_count"), 300, 300)
        m.editobjTypeInput.SelectedItem = "Supplemental Cooling"
        m.editSupCoolSpec.SelectedItem = "Performance Data"
        Dim sup As Object = CType(Field(m, "SupCoolobject"), Array).GetValue(0)
        ' second is the first entry of the cooler curve's data2; the dialog's first heat box must
        ' show it, and Apply must leave the dialog result OK.
        Dim second As Double = sup.pcurve.data2(0)
        OnForm = Sub(f As Form)
                     Dim p As PerformanceDataForm = f
                     ' Any exception from Apply is recorded as a message, so it shows in the
                     ' failure text and the result line is still added.
                     Try
                         p.aaplyBttn.PerformClick()
                     Catch ex As Exception
                         Messages.Add(ex.Message)
                     End Try
                     Messages.Add(p.heatData1.Text & " " & p.DialogResult.ToString())
                 End Sub
        Run(m, "editSupCoolPerfBttn_Click", m.editSupCoolPerfBttn, EventArgs.Empty)
        CollectionAssert.Contains(Messages, second & " OK", String.Join(" | ", Messages))
    End Sub

    <TestMethod>
    Public Sub UserDefinedSupplementalCoolerOutOfServiceIsDropped()
        m.editRoomSupplementalCooling.Checked = True
        m.editSupMake.SelectedIndex = 2
        ' createsupcoolon is unticked before the drop, and the user-defined make at index 2 must
        ' still draw exactly one supcool graphic.
        m.createsupcoolon.Checked = False
        Drop(m, Slot(m, "SupCoolobject", "SupCool_count"), 300, 300)
        Assert.AreEqual(1, Drawn("supcool"))
    End Sub

    <TestMethod>
    Public Sub CheckModelNamesACracFarOutsideTheRoom()
        Drop(m, Slot(m, "crackObject", "crack_count"), 120, 260)
        Dim crac As Object = CType(Field(m, "crackObject"), Array).GetValue(0)
        Dim g As GraphicObjects.GraphicObject = crac.crackGraphicObject
        ' The CRAC graphic is moved 20 surface widths to the right, far beyond the room walls.
        g.X += 20 * m.DesignSurface1.Width
        m.CheckModelBttn.PerformClick()
        Settle()
        ' The report must pair the CRAC with the room walls as name;type;Room walls;ROOM.
        CollectionAssert.Contains(Messages, "CRAC_0;CRAC;Room walls;ROOM", String.Join(" | ", Messages))
    End Sub

    <TestMethod>
    Public Sub UpdateKeepsACracTypedFarBeyondTheWallInTheRoom()
        Drop(m, Slot(m, "crackObject", "crack_count"), 120, 260)
        m.editobjTypeInput.SelectedItem = "CRAC"
        m.editCrackXInput.Text = "500"
        m.editupdatebttn.PerformClick()
        Dim crac As Object = CType(Field(m, "crackObject"), Array).GetValue(0)
        ' A typed X of 500 must not be kept: the CRAC's XPos must end at or below 28.
        Assert.IsTrue(crac.XPos <= 28, CStr(crac.XPos))
    End Sub

    <TestMethod>
    Public Sub AnEmptiedPduFlowRateIsStoredAsNoFlow()
        Drop(m, Slot(m, "blockObject", "block_count"), 300, 300)
        m.editblockflowRate.Text = ""
        Run(m, "editblockflowRate_Leave", m.editblockflowRate, EventArgs.Empty)
        ' An emptied flow rate is stored as 0 when the box is left.
        Assert.AreEqual(0.0, CDbl(CType(Field(m, "blockObject"), Array).GetValue(0).flow))
    End Sub

    <TestMethod>
    Public Sub UpdateRefusesARowOfNoTiles()
        Drop(m, Slot(m, "tileobject", "tile_count"), 300, 420)
        m.editobjTypeInput.SelectedItem = "VENT TILES"
        m.editTileNum.Text = "0"
        m.editupdatebttn.PerformClick()
        Settle()
        CollectionAssert.Contains(Messages, "Number of Tiles can not be less than or equal to 0", String.Join(" | ", Messages))
    End Sub

    <TestMethod>
    Public Sub AShallowerPlenumInInchesTrimsAPlenumBlockInInches()
        Drop(m, Slot(m, "blockObject", "block_count"), 300, 300)
        m.editobjTypeInput.SelectedItem = "BLOCK"
        ' The block is put at location index 1, and then the plenum depth is set to 4 in the unit
        ' at index 1.
        m.editblocklocnew.SelectedIndex = 1
        m.editobjTypeInput.SelectedItem = "ROOM"
        m.editroomptUnit.SelectedIndex = 1
        m.editroompt.Text = "4"
        Run(m, "editroompt_Keydown", m.editroompt, New KeyEventArgs(Keys.Enter))
        Dim blk As Object = CType(Field(m, "blockObject"), Array).GetValue(0)
        ' The block's Ydist must follow the new depth, -4, in the same unit, index 1.
        Assert.AreEqual(-4.0, CDbl(blk.cub.Ydist))
        Assert.AreEqual(1, CInt(blk.cub.yunit))
    End Sub

    <TestMethod>
    Public Sub ExportToAirpakWritesTheModelScriptInTheChosenFolder()
        Drop(m, Slot(m, "crackObject", "crack_count"), 120, 260)
        m.GetType().GetField("fname", BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public).SetValue(m, Path.Combine(designs, "export.jou"))
        Dim folder As String = Path.Combine(designs, "airpak")
        ' NextFile answers the export dialog with airpak\Model, and the script is expected as py
        ' in the airpak folder.
        NextFile = Path.Combine(folder, "Model")
        Run(m, "expApk_Click", m.expApk, EventArgs.Empty)
        CollectionAssert.Contains(Messages, "Export to AirPak is successful.", String.Join(" | ", Messages))
        Assert.IsTrue(File.ReadAllText(Path.Combine(folder, "py")).Contains("import os"))
    End Sub

    <TestMethod>
    Public Sub WriteModelAfterAnExportWritesTheNewDesignsScriptBesideIt()
        Drop(m, Slot(m, "crackObject", "crack_count"), 120, 260)
        m.GetType().GetField("fname", BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public).SetValue(m, Path.Combine(designs, "export.jou"))
        Dim exported As String = Path.Combine(designs, "airpak", "py")
        NextFile = Path.Combine(designs, "airpak", "Model")
        Run(m, "expApk_Click", m.expApk, EventArgs.Empty)
        ' The exported script's text is kept, so it can be compared after the new design's script
        ' is written.
        Dim script As String = File.ReadAllText(exported)
        m.newMenu.PerformClick()
        ' ff_py is removed first, so its existence later shows that this run wrote it.
        File.Delete(Path.Combine(designs, "ff_py"))
        NextFile = Path.Combine(designs, "ff.gds")
        Run(m, "saveAsMenu_Click", Nothing, EventArgs.Empty)
        m.airpakMod.PerformClick()
        Assert.IsTrue(File.Exists(Path.Combine(designs, "ff_py")), String.Join(" | ", Messages))
        ' Write Model for ff.gds must write ff_py beside it and leave the export's py exactly as
        ' it was.
        Assert.IsTrue(File.ReadAllText(exported) = script, "the export's script was written over")
    End Sub

    <TestMethod>
    Public Sub DragChecksAcceptACracInsideTheRoom()
        ' A drag (MainWindow.DesignSurfaceMouseMove.vb) tests the moved CRAC with intersect_new and a moved group
        ' with intersect_select at every step of the mouse.
        Drop(m, Slot(m, "crackObject", "crack_count"), 300, 300)
        Dim crac As Object = CType(Field(m, "crackObject"), Array).GetValue(0)
        Dim g As GraphicObjects.GraphicObject = crac.crackGraphicObject
        Dim path As New Drawing2D.GraphicsPath
        ' The path is a rectangle matching the CRAC graphic's own bounds.
        path.AddRectangle(New Rectangle(CInt(g.X), CInt(g.Y), CInt(g.Width), CInt(g.Height)))
        ' A region matching the CRAC's own bounds must report no intersection from intersect_new
        ' or from intersect_select.
        Assert.IsFalse(CBool(Run(m, "intersect_new", New Region(path), 0, -1, -1, -1, -1, -1, -1, -1, False)))
        Assert.IsFalse(CBool(Run(m, "intersect_select", New Region(path))))
    End Sub

    <TestMethod>
    Public Sub DragCheckRefusesACracMovedAcrossTheWall()
        Drop(m, Slot(m, "crackObject", "crack_count"), 300, 300)
        Dim g As GraphicObjects.GraphicObject = CType(Field(m, "crackObject"), Array).GetValue(0).crackGraphicObject
        Dim room As GraphicObjects.GraphicObject = m.roomGraphicobject
        Dim path As New Drawing2D.GraphicsPath
        ' The rectangle starts half a CRAC width left of the room's right edge and is one CRAC
        ' wide, so it straddles the wall and must be reported.
        path.AddRectangle(New Rectangle(CInt(room.X + room.Width - g.Width / 2), CInt(g.Y), CInt(g.Width), CInt(g.Height)))
        Assert.IsTrue(CBool(Run(m, "intersect_new", New Region(path), 0, -1, -1, -1, -1, -1, -1, -1, False)))
    End Sub

    ''' <summary>
    ''' Counts the graphics on the main plan surface with the given type, skipping null entries.
    ''' </summary>
    Private Function Drawn(ByVal type As String) As Integer
        Return m.DesignSurface1.drawingObjects.Cast(Of GraphicObjects.GraphicObject).Count(Function(g) g IsNot Nothing AndAlso g.Type = type)
    End Function

    <TestMethod>
    Public Sub CheckModelPassesBafflesInTheRoomAndRunGoesOnToTheSolver()
        DropARunnableDesign()
        ' Two baffles placed inside a runnable design must pass the check with no message at all.
        DropBaffle(m, 500, 200)
        DropBaffle(m, 700, 250)
        Assert.AreEqual(2, CType(Field(m, "arlBaffleObject"), ArrayList).Count)
        m.CheckModelBttn.PerformClick()
        Settle()
        Assert.AreEqual("", String.Join(" | ", Messages))
        Run(m, "runModel_Click", m.runModel, EventArgs.Empty)
        Settle()
        ' Run must then reach the simulation step, which shows the "Simulation Analysis" message.
        CollectionAssert.Contains(Messages, "Simulation Analysis", String.Join(" | ", Messages))
        ' Messages are cleared, so the next check's report is read on its own.
        Messages.Clear()
        Dim baffle As Object = CType(Field(m, "arlBaffleObject"), ArrayList)(1)
        Dim g As GraphicObjects.GraphicObject = baffle.baffleGraphicObject
        ' The second baffle's graphic is moved half its width left of the room's left edge, so it
        ' crosses the wall.
        g.X = CType(Field(m, "roomGraphicobject"), GraphicObjects.GraphicObject).X - g.Width / 2
        m.CheckModelBttn.PerformClick()
        Settle()
        CollectionAssert.Contains(Messages, baffle.name & ";BAFFLE;Room walls;ROOM", String.Join(" | ", Messages))
    End Sub

    <TestMethod>
    Public Sub ToolbarUndoTakesBackTheLastDrop()
        Drop(m, Slot(m, "crackObject", "crack_count"), 120, 260)
        Drop(m, Slot(m, "rackObject", "rack_count"), 300, 300)
        ' The toolbar Undo must take back only the rack row, the last drop, and keep the CRAC.
        m.editUndoIcon.PerformClick()
        Assert.AreEqual(0, Drawn("RACK"))
        Assert.AreEqual(1, Drawn("CRAC"))
    End Sub

    <TestMethod>
    Public Sub DeleteAfterAnUndoRemovesTheBlockFromPlanAndFile()
        Drop(m, Slot(m, "blockObject", "block_count"), 300, 300)
        Drop(m, Slot(m, "blockObject", "block_count"), 600, 300)
        ' Block_0 is deleted, a CRAC is dropped and its drop undone, and then Block_1 is deleted;
        ' no block may remain on the plan or in the saved and reopened file.
        DeleteBlock("Block_0")
        Drop(m, Slot(m, "crackObject", "crack_count"), 120, 500)
        m.editUndo.PerformClick()
        DeleteBlock("Block_1")
        Assert.AreEqual(0, Drawn("BLOCK"))
        m.GetType().GetField("fname", BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public).SetValue(m, Path.Combine(designs, "undone.jou"))
        Run(m, "saveMenu_Click", Nothing, EventArgs.Empty)
        m.newMenu.PerformClick()
        NextFile = Path.Combine(designs, "undone.gds")
        m.openMenu.PerformClick()
        Assert.AreEqual(0, Drawn("BLOCK"), String.Join(" | ", Messages))
    End Sub

    ''' <summary>
    ''' Selects the named block in the edit panel's object list and runs Delete on it.
    ''' </summary>
    Private Sub DeleteBlock(ByVal name As String)
        m.editobjTypeInput.SelectedItem = "BLOCK"
        m.editsubobjInput.SelectedItem = name
        Run(m, "editDeleteBttn_Click", Nothing, EventArgs.Empty)
    End Sub

    <TestMethod>
    Public Sub SixthReturnOffsetShowsCentimetresAndMillimetres()
        Dim f As New CracRSDimYZForm
        ' The sixth offset is 2 and its unit index 0. Choosing cm must show 60.96 and mm 609.6,
        ' that is 2 × 30.48 and 2 × 304.8, so unit 0 is read as feet.
        CracInletSpeciModule.inlet_offx = New Double() {0, 0, 0, 0, 0, 2}
        ' New Integer(5) {} gives six zeros, one unit index for each offset.
        CracInletSpeciModule.inlet_offxu = New Integer(5) {}
        f.inletOffX6unit.SelectedItem = "cm"
        Assert.AreEqual(60.96, CDbl(f.inletOffX6.Text), 0.001)
        f.inletOffX6unit.SelectedItem = "mm"
        Assert.AreEqual(609.6, CDbl(f.inletOffX6.Text), 0.001)
        f.Dispose()
    End Sub

    <TestMethod>
    Public Sub AnEditedOffsetOfTheFirstOfTwoInletsCountsAsAChange()
        Drop(m, Slot(m, "crackObject", "crack_count"), 120, 260)
        m.editobjTypeInput.SelectedItem = "CRAC"
        ' The CRAC is given two inlets, and ReDim to index 2 gives each offset array three
        ' entries.
        m.crackObject(0).inl.num = 2
        ReDim m.crackObject(0).inl.offx(2), m.crackObject(0).inl.offxu(2), m.crackObject(0).inl.offz(2), m.crackObject(0).inl.offzu(2)
        ' The inlet and outlet dialog is closed as soon as it opens.
        OnForm = Sub(f As Form) f.Close()
        Run(m, "inOutSpecBttn_Click", Nothing, EventArgs.Empty)
        ' Changing the first inlet's offset in the module afterwards must make checkinoutdiff
        ' report a change.
        CracInletSpeciModule.inlet_offx(0) = 1
        Assert.IsTrue(CBool(Run(m, "checkinoutdiff")))
    End Sub

    <TestMethod>
    Public Sub SaveImageAsWritesThePlan()
        Dim image As String = Path.Combine(designs, "plan.png")
        File.Delete(image)
        NextFile = image
        Run(m, "imgSave_Click", m.imgSave, EventArgs.Empty)
        ' The plan has no pixel of a dialog's face colour; the file dialog has many.
        Dim face As Integer = SystemColors.Control.ToArgb()
        Dim faces As Integer = 0
        Using b As New Bitmap(image)
            ' Every third pixel in each direction is sampled, and none may have the control face
            ' colour.
            For x As Integer = 0 To b.Width - 1 Step 3
                For y As Integer = 0 To b.Height - 1 Step 3
                    If b.GetPixel(x, y).ToArgb() = face Then faces += 1
                Next
            Next
        End Using
        Assert.AreEqual(0, faces)
    End Sub

    <TestMethod>
    Public Sub QuickReferenceOpensTheShippedGuide()
        ' The first path Opened returns for the Quick Reference click must be a non-empty file
        ' named QuickReference.pdf.
        Dim guide As String = Opened(1, AddressOf m.quickRef.PerformClick)(0)
        Assert.IsTrue(File.ReadAllBytes(guide).Length > 0, guide)
        Assert.AreEqual("QuickReference.pdf", Path.GetFileName(guide))
    End Sub

    <TestMethod>
    Public Sub TwentyMixedDropsWithUndosEachAppear()
        ' A press on the baffle button let go on the strip adds its baffle (as the press does)
        ' and drops nothing.
        CType(Field(m, "arlBaffleObject"), ArrayList).Add(New BaffleVO)
        ' kinds, counts and types are indexed together by k = i Mod 6; index 3 is the baffle,
        ' which has no slot or counter and is dropped through DropBaffle.
        Dim kinds() As String = {"crackObject", "rackObject", "cableObject", "", "tileobject", "blockObject"}
        Dim counts() As String = {"crack_count", "rack_count", "cable_count", "", "tile_count", "block_count"}
        Dim types() As String = {"CRAC", "RACK", "CABLE", "BAFFLE", "TILE", "BLOCK"}
        For i As Integer = 0 To 19
            Dim k As Integer = i Mod 6
            Dim before As Integer = Drawn(types(k))
            ' x steps through five columns 140 apart starting at 260, and y moves down 110 every
            ' five drops; for i = 7, k is 1 (a rack) at x 540, y 350.
            Dim x As Integer = 260 + (i Mod 5) * 140
            Dim y As Integer = 240 + (i \ 5) * 110
            If k = 3 Then
                DropBaffle(m, x, y)
            Else
                Drop(m, Slot(m, kinds(k), counts(k)), x, y)
            End If
            ' Each drop must add exactly one graphic of its type, even right after an undo.
            Assert.AreEqual(before + 1, Drawn(types(k)), "drop " & i)
            ' Every odd-numbered drop is undone, so drops and undos alternate.
            If i Mod 2 = 1 Then m.editUndo.PerformClick()
        Next
    End Sub

    <TestMethod>
    Public Sub CoolViewRedrawOfANonRaisedRoomDrawsItsDuctAgain()
        m.nonRaisedFloor.Checked = True
        Drop(m, Slot(m, "crackObject", "crack_count"), 120, 260)
        Drop(m, Slot(m, "crackObject", "crack_count"), 400, 260)
        OnForm = Sub(f As Form)
                     Dim d As DuctForm = f
                     JoinAllCracs(d, "X")
                     AddOneMainDiffuser(d, 2)
                     d.btnApply.PerformClick()
                 End Sub
        Run(m, "btnDuct_Click_1", m.btnDuct, EventArgs.Empty)
        ' Counts the DUCT graphics on the second design surface.
        Dim coolViewDucts As Func(Of Integer) = Function() m.DesignSurface2.drawingObjects.Cast(Of GraphicObjects.GraphicObject).Count(Function(g) g IsNot Nothing AndAlso g.Type = "DUCT")
        ' roomUpdate_new is run twice with the same arguments. The duct count must be above 1
        ' after the first run and unchanged after the second, so a redraw replaces the ducts
        ' rather than adding more.
        Run(m, "roomUpdate_new", -1, 1, 1, 1, 1, 1, 1, 1, 1, 1, 1, 1)
        Dim drawn As Integer = coolViewDucts()
        Run(m, "roomUpdate_new", -1, 1, 1, 1, 1, 1, 1, 1, 1, 1, 1, 1)
        Assert.IsTrue(drawn > 1, String.Join(" | ", Messages))
        Assert.AreEqual(drawn, coolViewDucts())
    End Sub

    <TestMethod>
    Public Sub AnXdvDroppedOnAFloorBlockStandsOnIt()
        m.editRoomSupplementalCooling.Checked = True
        ' A block height of 3 is typed before the drop; the XDV dropped on the block must start at
        ' the block's height plus its Ydist, both converted with returntofeetindex.
        m.blockHgh.Text = "3"
        Drop(m, Slot(m, "blockObject", "block_count"), 300, 300)
        Drop(m, Slot(m, "SupCoolobject", "SupCool_count"), 300, 300)
        Dim blk As Object = CType(Field(m, "blockObject"), Array).GetValue(0)
        Dim sup As Object = CType(Field(m, "SupCoolobject"), Array).GetValue(0)
        Assert.AreEqual(m.returntofeetindex(blk.cub.height, blk.cub.hUnit) + m.returntofeetindex(blk.cub.Ydist, blk.cub.yunit), m.returntofeetindex(sup.XDV.sy, sup.XDV.syunit), 0.01, String.Join(" | ", Messages))
    End Sub

    <TestMethod>
    Public Sub AStackedXdvInMetresStartsAboveTheUnitUnderIt()
        m.editRoomSupplementalCooling.Checked = True
        Drop(m, Slot(m, "SupCoolobject", "SupCool_count"), 300, 300)
        Drop(m, Slot(m, "SupCoolobject", "SupCool_count"), 600, 300)
        ' The start Y unit is set to m before stacking, so the second unit's start is worked out
        ' from values in metres.
        m.editXDVStartYunit.SelectedItem = "m"
        m.editXDVStacked.Checked = True
        Dim base As Object = CType(Field(m, "SupCoolobject"), Array).GetValue(0)
        Dim top As Object = CType(Field(m, "SupCoolobject"), Array).GetValue(1)
        ' The stacked unit's start must be the base unit's start plus 1.16, within 0.01, with both
        ' converted through returntofeetindex.
        Assert.AreEqual(m.returntofeetindex(base.XDV.sy, base.XDV.syunit) + 1.16, m.returntofeetindex(top.XDV.sy, top.XDV.syunit), 0.01)
    End Sub

    ''' <summary>Names a new duct in the duct form and joins every listed CRAC to it along dir.</summary>
    Private Sub JoinAllCracs(ByVal d As DuctForm, ByVal dir As String)
        ' The duct is named and created first, and then every CRAC in the list is ticked and the
        ' main direction chosen.
        d.txtDuctName.Text = "Duct1"
        d.btnCreate.PerformClick()
        For Each it As ListViewItem In d.lstCrack.Items
            it.Checked = True
        Next
        d.cmbMainDir.SelectedItem = dir
    End Sub

    ''' <summary>Puts one 1 by 1 diffuser on the main duct, startX along it.</summary>
    Private Sub AddOneMainDiffuser(ByVal d As DuctForm, ByVal startX As Integer)
        d.txtDiffOnMainDuct.Text = "1"
        d.btnEnterDiffForMain.PerformClick()
        ' Cell 1 of row 0 takes the start along the duct, and cells 2 and 3 each take 1.
        d.DGVMainDuct.Rows(0).Cells(1).Value = startX
        d.DGVMainDuct.Rows(0).Cells(2).Value = 1
        d.DGVMainDuct.Rows(0).Cells(3).Value = 1
    End Sub

    ''' <summary>
    ''' Counts the DUCT graphics on the main plan surface, skipping null entries.
    ''' </summary>
    Private Function Ducts() As Integer
        Return m.DesignSurface1.drawingObjects.Cast(Of GraphicObjects.GraphicObject).Count(Function(g) g IsNot Nothing AndAlso g.Type = "DUCT")
    End Function

    <TestMethod>
    Public Sub AnEmptiedCracCapacityIsRefusedOnEnter()
        Drop(m, Slot(m, "crackObject", "crack_count"), 120, 260)
        m.editobjTypeInput.SelectedItem = "CRAC"
        Dim crac As Object = CType(Field(m, "crackObject"), Array).GetValue(0)
        m.editCrackHeatRejecInput.Text = ""
        Run(m, "editcrackheatrejecInput_Keydown", m.editCrackHeatRejecInput, New KeyEventArgs(Keys.Enter))
        CollectionAssert.Contains(Messages, "Cooling Capacity of CRAC can not be less than or equal to 0.", String.Join(" | ", Messages))
        ' After the refusal, the box must show the stored cooling capacity again.
        Assert.AreEqual(CStr(crac.heatRejec), m.editCrackHeatRejecInput.Text)
    End Sub

    <TestMethod>
    Public Sub AnEmptiedRackAirflowTakesAnotherUnit()
        Drop(m, Slot(m, "rackObject", "rack_count"), 300, 300)
        m.editobjTypeInput.SelectedItem = "ROW OF RACK"
        m.editRackAirFlowInput.Text = ""
        m.editRackAirFlowUnit.SelectedIndex = 1
        ' With the box empty, changing the unit must leave it empty rather than fill in a
        ' converted value.
        Assert.AreEqual("", m.editRackAirFlowInput.Text)
    End Sub

    <TestMethod>
    Public Sub AlignXTurnsTheSelectedGrilleAlongX()
        m.celReturn.Checked = True
        Drop(m, Slot(m, "grilobject", "gril_count"), 500, 400)
        m.editobjTypeInput.SelectedItem = "GRILL"
        ' The grille is set to length 1 and width 3 and updated; after Align X the two must swap,
        ' giving len 3 and wid 1.
        m.editGrilLen.Text = "1"
        m.editGrilWid.Text = "3"
        m.editupdatebttn.PerformClick()
        ' The grille's graphic is made the surface's selected object, so Align X acts on it.
        m.DesignSurface1.SelectedObject = CType(Field(m, "grilobject"), Array).GetValue(0).grilGraphicobject
        m.alignXBttn.PerformClick()
        Dim grille As Object = CType(Field(m, "grilobject"), Array).GetValue(0)
        Assert.AreEqual(3.0, CDbl(grille.len), String.Join(" | ", Messages))
        Assert.AreEqual(1.0, CDbl(grille.wid))
    End Sub

    <TestMethod>
    Public Sub ChoosingARackShowsItsOwnThermalCondition()
        Drop(m, Slot(m, "rackObject", "rack_count"), 300, 300)
        Drop(m, Slot(m, "rackObject", "rack_count"), 300, 500)
        m.editobjTypeInput.SelectedItem = "ROW OF RACK"
        Dim racks As Array = CType(Field(m, "rackObject"), Array)
        Dim second As Object = racks.GetValue(1)
        second.thermalCond = 1
        ' SetValue writes second back into the array, so the array holds the change whether its
        ' elements are structures or classes.
        racks.SetValue(second, 1)
        ' Choosing the first row and then the second loads the second into the panel, and its
        ' thermal condition list must show index 1.
        m.editsubobjInput.SelectedItem = racks.GetValue(0).name
        m.editsubobjInput.SelectedItem = second.name
        Assert.AreEqual(1, m.editRackThermalCond.SelectedIndex)
    End Sub

    <TestMethod>
    Public Sub ABlockDroppedInALowRoomEndsAtTheCeiling()
        ' A room height of 5 is applied before the drop, and the block's height plus Ydist must
        ' come to 5 within 0.01.
        m.editroomHgh.Text = "5"
        m.editupdatebttn.PerformClick()
        Drop(m, Slot(m, "blockObject", "block_count"), 300, 300)
        Dim blk As Object = CType(Field(m, "blockObject"), Array).GetValue(0)
        Assert.AreEqual(5.0, m.returntofeetindex(blk.cub.height, blk.cub.hUnit) + m.returntofeetindex(blk.cub.Ydist, blk.cub.yunit), 0.01, String.Join(" | ", Messages))
    End Sub

    <TestMethod>
    Public Sub AnXZPartitionBaffleWithItsEndYInInchesStaysAtItsStartHeight()
        DropBaffle(m, 500, 200)
        m.editbaffleLocation.SelectedItem = "Partition"
        m.editbafflePlane.SelectedItem = "X-Z"
        m.editbafflestartY.Text = "3"
        m.editbaffleEndYUnit.SelectedItem = "inch"
        m.editbaffleEndY.Text = "60"
        ' An X-Z partition baffle with start Y 3 and end Y typed as 60 inch must keep an end Y of
        ' 3 after Update.
        m.editupdatebttn.PerformClick()
        Dim baffle As Object = CType(Field(m, "arlBaffleObject"), ArrayList)(0)
        Assert.AreEqual(3.0, m.returntofeetindex(baffle.Ey, baffle.EyUnit), 0.001, String.Join(" | ", Messages))
    End Sub

    <TestMethod>
    Public Sub ACableCutoutOpeningClearedForBeingOver50IsAppliedAsTheDefault()
        Drop(m, Slot(m, "rackObject", "rack_count"), 300, 300)
        m.editobjTypeInput.SelectedItem = "ROW OF RACK"
        Run(m, "cableUnderRack_Click", m.cableUnderRack, EventArgs.Empty)
        ' _rfrs holds the cable cutout dialog that the click opened.
        Dim c As CableCutoutSpeciForm = Field(m, "_rfrs")
        ' Hidden, so the dialogs' answerer leaves it open while its message box is answered.
        c.Hide()
        ' The check box named "0" is ticked before the first opening box is filled in.
        c.Panel1.Controls.OfType(Of CheckBox)().First(Function(b) b.Name = "0").Checked = True
        Dim box As TextBox = CType(Field(c, "openPercentBoxes"), TextBox())(0)
        box.Text = "60"
        Run(c, "OpeningPer_Leave", box, EventArgs.Empty)
        ' A value of 60 is over 50, so leaving the box must clear it; Apply must then store 20 as
        ' the first perflow.
        Assert.AreEqual("", box.Text, String.Join(" | ", Messages))
        Run(c, "applyBttn_Click", c.applyBttn, EventArgs.Empty)
        Dim rack As Object = CType(Field(m, "rackObject"), Array).GetValue(0)
        Assert.AreEqual(20.0, CDbl(rack.cable.perflow(0)), String.Join(" | ", Messages))
    End Sub

    <TestMethod>
    Public Sub ATemperatureRiseOfOnlyAPointIsRefusedWithAMessage()
        Drop(m, Slot(m, "rackObject", "rack_count"), 300, 300)
        OnForm = Sub(f As Form)
                     Dim r As RackBuilderForm = f
                     r.txtTempRise.Text = "."
                     Try
                         ' Any exception from leaving the box is recorded as a message, and the
                         ' refusal text must be among the messages.
                         Run(r, "txtTempRise_Leave", r.txtTempRise, EventArgs.Empty)
                     Catch ex As Exception
                         Messages.Add(ex.Message)
                     End Try
                     f.Close()
                 End Sub
        Run(m, "btnRackBuilder_Click", m.btnRackBuilder, EventArgs.Empty)
        CollectionAssert.Contains(Messages, "Temperature rise cannot be less than or equal to 0", String.Join(" | ", Messages))
    End Sub

    <TestMethod>
    Public Sub AHeatLoadLeftBeforeATemperatureRiseKeepsTheFlowRateUnit()
        Drop(m, Slot(m, "rackObject", "rack_count"), 300, 300)
        Dim unit As Integer = -1
        OnForm = Sub(f As Form)
                     Dim r As RackBuilderForm = f
                     ' The flow rate unit is set to index 1, a heat load of 4 is typed with no
                     ' temperature rise, and the heat box is left; the unit must still be index 1
                     ' afterwards.
                     r.cmbFlowRateUnit.SelectedIndex = 1
                     r.txtHeatLoad.Text = "4"
                     r.txtTempRise.Text = ""
                     Run(r, "txtHeatLoad_Leave", r.txtHeatLoad, EventArgs.Empty)
                     unit = r.cmbFlowRateUnit.SelectedIndex
                     f.Close()
                 End Sub
        Run(m, "btnRackBuilder_Click", m.btnRackBuilder, EventArgs.Empty)
        Assert.AreEqual(1, unit, String.Join(" | ", Messages))
    End Sub

    <TestMethod>
    Public Sub ACracTooTallForTheRoomStaysWhereItWasInInches()
        Drop(m, Slot(m, "crackObject", "crack_count"), 120, 260)
        m.editobjTypeInput.SelectedItem = "CRAC"
        m.editCrackXUnit.SelectedItem = "inch"
        ' XPos is read after the X unit is set to inch, and a height of 30 is then updated.
        Dim x As Double = CType(Field(m, "crackObject"), Array).GetValue(0).XPos
        m.editCrackHghInput.Text = "30"
        m.editupdatebttn.PerformClick()
        Dim crac As Object = CType(Field(m, "crackObject"), Array).GetValue(0)
        CollectionAssert.Contains(Messages, "Object is either out of room or intersecting with other object, hence retaining the old configuration")
        ' The refusal message must be shown, and XPos must keep its old value within 0.001.
        Assert.AreEqual(x, CDbl(crac.XPos), 0.001, String.Join(" | ", Messages))
    End Sub

End Class
