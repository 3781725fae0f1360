''' <summary>
''' The jobs of the design window, each done as its menu, button or palette drop does it.
''' </summary>
<TestClass>
Public Class JobsTest
    Inherits DesignWindowTest

    ''' <summary>
    ''' Reads a counter field of the window by name and converts it to Integer; the callers pass
    ''' *_count fields.
    ''' </summary>
    Private Function Count(ByVal name As String) As Integer
        Return CInt(Field(m, name))
    End Function

    ''' <summary>
    ''' Drops one CRAC and one row of racks at fixed plan points; many tests below start from this
    ''' pair.
    ''' </summary>
    Private Sub DropCracAndRack()
        Drop(m, Slot(m, "crackObject", "crack_count"), 120, 260)
        Drop(m, Slot(m, "rackObject", "rack_count"), 300, 300)
    End Sub

    ''' <summary>
    ''' Picks kind in the edit panel's object type list, so the edits that follow apply to that type
    ''' of object.
    ''' </summary>
    Private Sub Edit(ByVal kind As String)
        m.editobjTypeInput.SelectedItem = kind
    End Sub

    <TestMethod>
    Public Sub OfflineStartOpensTheDesignWithItsRoom()
        ' No message may have been shown while the window opened, and the new design must hold
        ' exactly one room.
        Assert.AreEqual("", String.Join(" | ", Messages))
        Assert.AreEqual(1, Count("room_count"))
        ' The design surface must be visible and must sit on the window itself.
        Assert.IsTrue(m.DesignSurface1.Visible AndAlso m.DesignSurface1.FindForm() Is m)
    End Sub

    <TestMethod>
    Public Sub PaletteDropsCreateCracRackAndTiles()
        DropCracAndRack()
        Drop(m, Slot(m, "tileobject", "tile_count"), 300, 420)
        Assert.AreEqual(1, Count("crack_count"))
        Assert.AreEqual(1, Count("rack_count"))
        Assert.AreEqual(1, Count("tile_count"))
    End Sub

    <TestMethod>
    Public Sub CeilingGrilleDropOnACeilingReturnRoom()
        ' The ceiling return option is ticked before the drop, and a grille drop must then add one
        ' grille.
        m.celReturn.Checked = True
        Drop(m, Slot(m, "grilobject", "gril_count"), 800, 500)
        Assert.AreEqual(1, Count("gril_count"))
    End Sub

    <TestMethod>
    Public Sub SaveWritesGdsAndDtcThatOpenReadsBack()
        DropCracAndRack()
        ' fname is set by reflection, so Save writes beside hall.jou under the same base name with
        ' the .gds and .dtc extensions, as the two checks below expect.
        m.GetType().GetField("fname", BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public).SetValue(m, Path.Combine(designs, "hall.jou"))
        Run(m, "saveMenu_Click", Nothing, EventArgs.Empty)
        Assert.IsTrue(File.Exists(Path.Combine(designs, "hall.gds")))
        Assert.IsTrue(File.Exists(Path.Combine(designs, "hall.dtc")))
        ' New must clear the model (the CRAC count drops to 0), so the counts after Open can only
        ' come from the files.
        m.newMenu.PerformClick()
        Assert.AreEqual(0, Count("crack_count"))
        NextFile = Path.Combine(designs, "hall.gds")
        m.openMenu.PerformClick()
        Assert.AreEqual(1, Count("crack_count"))
        Assert.AreEqual(1, Count("rack_count"))
    End Sub

    <TestMethod>
    Public Sub TileLeakageSavedWithACommaDecimalCultureOpensAsTyped()
        Dim culture As Globalization.CultureInfo = Threading.Thread.CurrentThread.CurrentCulture
        ' de-DE writes decimals with a comma, so a value saved and read under it must survive the
        ' round trip.
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("de-DE")
        Try
            DropCracAndRack()
            ' OnForm answers the tile leakage dialog: it ticks leakage, types 2.5 in the current
            ' culture's format ("2,5" under de-DE) and presses OK.
            OnForm = Sub(f As Form)
                         Dim t As TileLeakageForm = f
                         t.leakageCheck.Checked = True
                         t.percentInput.Text = CStr(2.5)
                         t.okBttn.PerformClick()
                     End Sub
            Run(m, "btnTileLekage_Click", m.btnTileLekage, EventArgs.Empty)
            ' The design is saved beside leak.jou, cleared with New and reopened from leak.gds, so
            ' the leakage read back comes from the file.
            m.GetType().GetField("fname", BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public).SetValue(m, Path.Combine(designs, "leak.jou"))
            Run(m, "saveMenu_Click", Nothing, EventArgs.Empty)
            m.newMenu.PerformClick()
            NextFile = Path.Combine(designs, "leak.gds")
            m.openMenu.PerformClick()
            Assert.AreEqual(1, Count("rack_count"))
            ' The flow rate read back must be exactly 2.5, so a comma written under de-DE must be
            ' read as a decimal separator.
            Assert.AreEqual(2.5, m.objTileLeakage.Flowrate)
        Finally
            Threading.Thread.CurrentThread.CurrentCulture = culture
        End Try
    End Sub

    <TestMethod>
    Public Sub SaveAsDefaultGivesTheNextDesignTheEditedCrac()
        ' CRAC.def lies under CoolSim_Files\CoolSim_Def beside the test assembly; its text is kept
        ' so the Finally block can put it back.
        Dim def As String = Path.Combine(Path.GetDirectoryName(GetType(JobsTest).Assembly.Location), "CoolSim_Files", "CoolSim_Def", "CRAC.def")
        Dim shipped As String = File.ReadAllText(def)
        Try
            Drop(m, Slot(m, "crackObject", "crack_count"), 120, 260)
            Edit("CRAC")
            m.editCrackHghInput.Text = "7.5"
            ' Save as default writes the edited CRAC, with its height of 7.5, into the defaults.
            m.editSaveasDefBttn.PerformClick()
            ' A main window opened afterwards must show 7.5 in its CRAC height box, so the new
            ' default must reach the next design.
            Dim nextDesign As MainWindow = OpenMainWindow()
            Assert.AreEqual(7.5, CDbl(nextDesign.crackHeight.Text))
            nextDesign.Dispose()
        Finally
            ' The default file's original text is written back, so other tests are not affected by
            ' the changed default.
            File.WriteAllText(def, shipped)
        End Try
    End Sub

    <TestMethod>
    Public Sub CheckModelNamesTheOverlappingObjects()
        Drop(m, Slot(m, "crackObject", "crack_count"), 120, 260)
        ' The block is dropped at the same point as the CRAC, so the two overlap.
        Drop(m, Slot(m, "blockObject", "block_count"), 120, 260)
        m.CheckModelBttn.PerformClick()
        ' Settle is called before the messages are read, so that the check's report is in them.
        Settle()
        CollectionAssert.Contains(Messages, "Intersection Check Failure")
        ' The overlap report names each object followed by its type, all separated by semicolons:
        ' name;type;name;type.
        CollectionAssert.Contains(Messages, "CRAC_0;CRAC;Block_0;BLOCK", String.Join(" | ", Messages))
    End Sub

    <TestMethod>
    Public Sub AssessmentReportCountsTheDesign()
        DropCracAndRack()
        m.checkDataCenter.PerformClick()
        Settle()
        Assert.IsTrue(Messages.Contains("Number of downflow CRAC units;1"), String.Join(" | ", Messages))
        ' One dropped row must count as five racks in the report.
        Assert.IsTrue(Messages.Contains("Total number of racks;5"))
    End Sub

    <TestMethod>
    Public Sub WriteModelWritesTheSolverScript()
        DropCracAndRack()
        Dim name As String = Path.Combine(designs, "model.jou")
        m.GetType().GetField("fname", BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public).SetValue(m, name)
        ' airPakName is found without binding flags, so it must be a public instance field; it is
        ' emptied before the model is written.
        m.GetType().GetField("airPakName").SetValue(m, "")
        m.airpakMod.PerformClick()
        ' The script must be written as model_py (the base name plus _py) beside model.jou, and it
        ' must contain an import os line.
        Assert.IsTrue(File.ReadAllText(Path.Combine(designs, "model_py")).Contains("import os"))
    End Sub

    <TestMethod>
    Public Sub CopyAndPasteAddsARackRow()
        DropCracAndRack()
        Edit("ROW OF RACK")
        m.copyMenu.PerformClick()
        ' The cursor is put over a free point of the surface before Paste, so that the pasted row
        ' goes there.
        Cursor.Position = m.DesignSurface1.PointToScreen(New Point(600, 420))
        m.PasteMenu.PerformClick()
        Assert.AreEqual(2, Count("rack_count"))
    End Sub

    <TestMethod>
    Public Sub APastedRackRowsAirFlowIsEditedApartFromTheOriginal()
        DropCracAndRack()
        Edit("ROW OF RACK")
        m.copyMenu.PerformClick()
        Cursor.Position = m.DesignSurface1.PointToScreen(New Point(600, 420))
        m.PasteMenu.PerformClick()
        Dim original As Object = CType(Field(m, "rackObject"), Array).GetValue(0)
        ' The original row's first flow rate is kept, to show that the edit below does not reach
        ' it.
        Dim flow As Double = original.flowRate(0)
        m.editRackAirFlowInput.Text = "900"
        Run(m, "editrackairflowinput_Keydown", m.editRackAirFlowInput, New KeyEventArgs(Keys.Enter))
        ' The edit must land on the pasted row, index 1, while index 0 keeps its old flow; if the
        ' two rows shared one flowRate array, both would read 900.
        Assert.AreEqual(900.0, CDbl(CType(Field(m, "rackObject"), Array).GetValue(1).flowRate(0)))
        Assert.AreEqual(flow, CDbl(original.flowRate(0)))
    End Sub

    <TestMethod>
    Public Sub DeleteRemovesTheRowAndUndoBringsItBack()
        DropCracAndRack()
        Edit("ROW OF RACK")
        ' After Delete the row is still present at index 0 of rackObject, so RackKept reads its
        ' flag to tell whether it is part of the design.
        Run(m, "editDeleteBttn_Click", Nothing, EventArgs.Empty)
        Assert.IsFalse(RackKept())
        Run(m, "editUndo_Click", Nothing, EventArgs.Empty)
        Assert.IsTrue(RackKept())
    End Sub

    <TestMethod>
    Public Sub NewSessionWithTheFocusInACracsAirFlowRateOpensTheNewRoom()
        Drop(m, Slot(m, "crackObject", "crack_count"), 120, 260)
        Edit("CRAC")
        m.editCrackTabControl.SelectedTab = m.editCrackFlow
        ' Focus must succeed, so the focus really is in the CRAC's air flow box when New is
        ' clicked.
        Assert.IsTrue(m.editCrackairflowInput.Focus())
        m.newMenu.PerformClick()
        Assert.AreEqual(0, Count("crack_count"))
        ' After New there are no CRACs and the edit panel must show the room.
        Assert.AreEqual("ROOM", m.editobjTypeInput.SelectedItem)
    End Sub

    <TestMethod>
    Public Sub AClearedHeatLoadOfABlockIsTakenAsNone()
        Drop(m, Slot(m, "blockObject", "block_count"), 300, 300)
        Edit("BLOCK")
        m.editblockheatgenInput.Text = ""
        Run(m, "editblockheatgeninput_Keydown", m.editblockheatgenInput, New KeyEventArgs(Keys.Enter))
        ' An emptied heat load box must be stored as a heat of 0, not refused.
        Assert.AreEqual(0.0, CDbl(CType(Field(m, "blockObject"), Array).GetValue(0).heat))
    End Sub

    <TestMethod>
    Public Sub ARoomLengthThatIsNoNumberIsRefusedWithAMessage()
        Edit("ROOM")
        m.editroomlen.Text = "abc"
        Run(m, "editroomlen_Keydown", m.editroomlen, New KeyEventArgs(Keys.Enter))
        ' Text that is not a number gets the same message as a length at or below 0.
        CollectionAssert.Contains(Messages, "Length of Room can not be less than or equal to 0.", String.Join(" | ", Messages))
    End Sub

    <TestMethod>
    Public Sub RenamingACracToOneA1KeepsItsLastDigit()
        Drop(m, Slot(m, "crackObject", "crack_count"), 120, 260)
        Edit("CRAC")
        m.editCrackName.Text = "1A1"
        Run(m, "editcrackname_Keydown", m.editCrackName, New KeyEventArgs(Keys.Enter))
        Dim crac As Object = CType(Field(m, "crackObject"), Array).GetValue(0)
        ' The typed name 1A1 must be stored as CA1: the leading digit gives way to C and the
        ' trailing 1 is kept.
        Assert.AreEqual("CA1", CStr(crac.name))
    End Sub

    ''' <summary>
    ''' Reads the public flag field of the first rack row by reflection; the tests expect it to be
    ''' false after Delete and true again after Undo.
    ''' </summary>
    Private Function RackKept() As Boolean
        Dim row As Object = CType(Field(m, "rackObject"), Array).GetValue(0)
        Return CBool(row.GetType().GetField("flag").GetValue(row))
    End Function

    <TestMethod>
    Public Sub AThermostatTemperatureThatIsNoNumberIsRefusedWithAMessage()
        Drop(m, Slot(m, "crackObject", "crack_count"), 120, 260)
        Edit("CRAC")
        m.editthermotemp.Text = "abc"
        ' This check runs on Leave rather than on Enter.
        Run(m, "editthermotemp_Leave", m.editthermotemp, EventArgs.Empty)
        CollectionAssert.Contains(Messages, "The Thermostat Temperature value can not be specified to be less than or equal to 0.", String.Join(" | ", Messages))
    End Sub

    <TestMethod>
    Public Sub AssessmentReportCountsTheHeatOfARackRowGivenByTemperatureRise()
        DropCracAndRack()
        Edit("ROW OF RACK")
        ' Index 1 of the thermal condition list is chosen before the report, and the report must
        ' then give a positive total rack heat load.
        m.editRackThermalCond.SelectedIndex = 1
        m.checkDataCenter.PerformClick()
        Settle()
        Dim row As String = Messages.FirstOrDefault(Function(x) x.StartsWith("Estimated total rack heat load;"))
        Assert.IsNotNull(row, String.Join(" | ", Messages))
        ' The report line reads "Estimated total rack heat load;<number> <unit>", and the number
        ' between the semicolon and the first space must be above 0.
        Assert.IsTrue(CDbl(row.Split(";"c)(1).Split(" "c)(0)) > 0, row)
    End Sub

    <TestMethod>
    Public Sub ASupplementalCoolersPerformanceDataCanBeTyped()
        ' Supplemental cooling is ticked for the room before the drop, as every supplemental
        ' cooler test here does.
        m.editRoomSupplementalCooling.Checked = True
        Drop(m, Slot(m, "SupCoolobject", "SupCool_count"), 300, 300)
        Edit("Supplemental Cooling")
        m.editSupCoolSpec.SelectedItem = "Performance Data"
        OnForm = Sub(f As Form)
                     Dim p As PerformanceDataForm = f
                     ' Whether the first heat box is enabled is recorded as a message, and the
                     ' dialog is then cancelled, so nothing is applied.
                     Messages.Add("heat box enabled: " & p.heatData1.Enabled)
                     p.cancelBttn.PerformClick()
                 End Sub
        Run(m, "editSupCoolPerfBttn_Click", m.editSupCoolPerfBttn, EventArgs.Empty)
        CollectionAssert.Contains(Messages, "heat box enabled: True", String.Join(" | ", Messages))
    End Sub

    <TestMethod>
    Public Sub AnEmptyTurningVaneHeightIsRefusedWithAMessage()
        Drop(m, Slot(m, "crackObject", "crack_count"), 120, 260)
        Edit("CRAC")
        m.editVaneCheck.Checked = True
        m.txtVaneHgh.Text = ""
        Run(m, "txtVaneHgh_Leave", m.txtVaneHgh, EventArgs.Empty)
        CollectionAssert.Contains(Messages, "Turning Vane Height can not be less than or equal to 0", String.Join(" | ", Messages))
    End Sub

    <TestMethod>
    Public Sub AWindowOverHalfABaffleLeavesItOutOfTheSelection()
        DropBaffle(m, 500, 200)
        Dim baffle As Object = CType(Field(m, "arlBaffleObject"), ArrayList)(0)
        Dim band As GraphicObjects.GraphicObject = baffle.bafflerecObject
        ' selected lays a selection window of the given width, starting 10 pixels left of and
        ' above the baffle's band, then runs mouse-up with window selection on and returns how
        ' many objects are selected.
        Dim selected = Function(width As Single) As Integer
                           Dim window As New GraphicObjects.RectangleGraphic(band.X - 10, band.Y - 10, width, band.Height + 20)
                           ' The rectangle is typed SELECT2, which marks it as a selection window.
                           window.Type = "SELECT2"
                           m.DesignSurface1.drawingObjects.Add(window)
                           m.GetType().GetField("mselectrect", BindingFlags.Instance Or BindingFlags.NonPublic).SetValue(m, window)
                           m.GetType().GetField("win_select", BindingFlags.Instance Or BindingFlags.NonPublic).SetValue(m, True)
                           Run(m, "designsurface1_mouseup", m.DesignSurface1, New MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0))
                           Return CType(Field(m, "mselectedobject"), GraphicObjects.GraphicObjectCollection).Count
                       End Function
        ' A window band.Width + 20 wide covers the whole band and selects it. A window band.Width
        ' / 2 + 10 wide ends at the band's midpoint and must select nothing: for a band 100 wide
        ' that starts at x 50, the window runs from 40 to 100.
        Assert.AreEqual(1, selected(band.Width + 20))
        Assert.AreEqual(0, selected(band.Width / 2 + 10))
    End Sub

    <TestMethod>
    Public Sub ADiffuserLengthThatIsNoNumberIsRefusedWithAMessage()
        m.editRoomSupplementalCooling.Checked = True
        ' The make at index 2 is chosen before the drop, so the diffuser boxes belong to the
        ' cooler being edited.
        m.editSupMake.SelectedIndex = 2
        Drop(m, Slot(m, "SupCoolobject", "SupCool_count"), 300, 300)
        Edit("Supplemental Cooling")
        m.editDiffLen.Text = ""
        Run(m, "editDiffLen_KeyDown", m.editDiffLen, New KeyEventArgs(Keys.Enter))
        CollectionAssert.Contains(Messages, "The input value for length of a Diffuser can not be less than or equal to 0.", String.Join(" | ", Messages))
    End Sub

    <TestMethod>
    Public Sub ATypedStartYOfAPolygonBlockIsApplied()
        Drop(m, Slot(m, "blockObject", "block_count"), 300, 300)
        Edit("BLOCK")
        ' The block type is set to index 2, and the typed 2 must reach the start Y of the block's
        ' poly.reg.
        m.editBlockType.SelectedIndex = 2
        m.editBlockstartYNew.Text = "2"
        Run(m, "editBlockstartYNew_KeyDown", m.editBlockstartYNew, New KeyEventArgs(Keys.Enter))
        Dim blk As Object = CType(Field(m, "blockObject"), Array).GetValue(0)
        Assert.AreEqual(2.0, CDbl(blk.poly.reg.StartY), String.Join(" | ", Messages))
    End Sub

    <TestMethod>
    Public Sub UnitsAppliedWithACracSelectedKeepTheCracSelected()
        Drop(m, Slot(m, "crackObject", "crack_count"), 120, 260)
        Edit("CRAC")
        ' OnForm presses Button1 of the default units dialog as soon as it opens.
        OnForm = Sub(f As Form) CType(f, DefaultUnitsForm).Button1.PerformClick()
        Run(m, "MenuItem24_Click", Nothing, EventArgs.Empty)
        ' After the units are applied, the CRAC must still be the selected object and the CRAC
        ' edit tabs must be visible.
        Assert.AreEqual("CRAC", m.DesignSurface1.SelectedObject.Type)
        Assert.IsTrue(m.editCrackTabControl.Visible)
    End Sub

    <TestMethod>
    Public Sub APastedSupplementalCoolersAirFlowIsEditedApartFromTheOriginal()
        m.editRoomSupplementalCooling.Checked = True
        m.editSupMake.SelectedIndex = 2
        Drop(m, Slot(m, "SupCoolobject", "SupCool_count"), 300, 300)
        m.copyMenu.PerformClick()
        Cursor.Position = m.DesignSurface1.PointToScreen(New Point(600, 420))
        m.PasteMenu.PerformClick()
        Dim original As Object = CType(Field(m, "SupCoolobject"), Array).GetValue(0)
        Dim flow As Double = original.flowRate(0)
        m.editSupFlowRate.Text = "900"
        ' The edit must change only the pasted cooler at index 1, while the original at index 0
        ' keeps its first flow rate.
        Run(m, "editSupFlowRate_KeyDown", m.editSupFlowRate, New KeyEventArgs(Keys.Enter))
        Assert.AreEqual(900.0, CDbl(CType(Field(m, "SupCoolobject"), Array).GetValue(1).flowRate(0)), String.Join(" | ", Messages))
        Assert.AreEqual(flow, CDbl(original.flowRate(0)))
    End Sub

    <TestMethod>
    Public Sub LeavingAClearedBaffleEndZKeepsTheBaffle()
        DropBaffle(m, 500, 200)
        Edit("BAFFLE")
        m.editbafflePlane.SelectedItem = "Z-Y"
        Dim baffle As Object = CType(Field(m, "arlBaffleObject"), ArrayList)(0)
        ' Ez is kept before the end Z box is cleared; leaving the empty box and then updating must
        ' leave the baffle's Ez unchanged.
        Dim ez As Double = baffle.Ez
        m.editbaffleEndZ.Text = ""
        Run(m, "editbaffleEndZ_Leave", m.editbaffleEndZ, EventArgs.Empty)
        m.updateBttn.PerformClick()
        Assert.AreEqual(ez, CDbl(baffle.Ez))
    End Sub

    <TestMethod>
    Public Sub AnXdvPositionThatIsNoNumberIsRefusedWithAMessage()
        m.editRoomSupplementalCooling.Checked = True
        m.editSupMake.SelectedIndex = 0
        Drop(m, Slot(m, "SupCoolobject", "SupCool_count"), 300, 300)
        Edit("Supplemental Cooling")
        m.editXDVStartX.Text = "abc"
        Run(m, "editXDVStartX_KeyDown", m.editXDVStartX, New KeyEventArgs(Keys.Enter))
        ' An X position that is no number gets the message for a negative value.
        CollectionAssert.Contains(Messages, "The input value for X Position of a XDV can not be negative", String.Join(" | ", Messages))
    End Sub

    <TestMethod>
    Public Sub TickingTotalHeatLoadAfterDefiningAServerShowsTheAverageLoad()
        DropCracAndRack()
        ' shown and average are set inside the dialog's callback and compared after it closes.
        Dim shown As Control = Nothing, average As Control = Nothing
        OnForm = Sub(f As Form)
                     Dim r As RackBuilderForm = f
                     r.btnAddServer.PerformClick()
                     r.chkIndividual.Checked = False
                     ' Unticking and ticking the individual box again, with a server defined, must
                     ' leave the individual tab shown.
                     r.chkIndividual.Checked = True
                     average = r.tabIndividual
                     ' The visible child 20 pixels inside the individual tab's corner must be that
                     ' tab itself, not a control drawn over it.
                     shown = r.grboxRackBuilder.GetChildAtPoint(r.tabIndividual.Location + New Size(20, 20), GetChildAtPointSkip.Invisible)
                     f.Close()
                 End Sub
        Run(m, "btnRackBuilder_Click", m.btnRackBuilder, EventArgs.Empty)
        Assert.AreSame(average, shown)
    End Sub

    <TestMethod>
    Public Sub AServersHeatLoadKeepsItsValueWhenItsUnitChangesAfterAClickOnTheTotalUnit()
        DropCracAndRack()
        Dim heat As String = Nothing
        OnForm = Sub(f As Form)
                     Dim r As RackBuilderForm = f
                     r.btnAddServer.PerformClick()
                     ' The total heat load unit is set to index 4 and its click handler is run;
                     ' the server's heat unit is then changed, and the server's heat box must
                     ' still read 100.
                     r.cmbTotHeatLoadUnit.SelectedIndex = 4
                     Run(r, "cmbTotHeatLoadUnit_Click", r.cmbTotHeatLoadUnit, EventArgs.Empty)
                     r.cmbHeatUnit.SelectedIndex = 1
                     heat = r.txtHeatLoad.Text
                     f.Close()
                 End Sub
        Run(m, "btnRackBuilder_Click", m.btnRackBuilder, EventArgs.Empty)
        Assert.AreEqual("100", heat)
    End Sub

    <TestMethod>
    Public Sub LeavingAServersFlowRateOfADecimalPointRaisesNoError()
        DropCracAndRack()
        Dim err As Exception = Nothing
        OnForm = Sub(f As Form)
                     Dim r As RackBuilderForm = f
                     r.btnAddServer.PerformClick()
                     ' A lone decimal point must not throw when the box is left; any exception is
                     ' caught here and checked after the dialog has closed.
                     r.txtFlowRate.Text = "."
                     Try
                         Run(r, "txtFlowRate_Leave", r.txtFlowRate, EventArgs.Empty)
                     Catch ex As Exception
                         err = ex
                     End Try
                     f.Close()
                 End Sub
        Run(m, "btnRackBuilder_Click", m.btnRackBuilder, EventArgs.Empty)
        Assert.IsNull(err)
    End Sub

    <TestMethod>
    Public Sub LeavingARackedServersDeratingOfADecimalPointRaisesNoError()
        ' AppDir is set to the folder of the Designer assembly before the rack builder opens.
        AppDirModule.AppDir = Path.GetDirectoryName(GetType(Designer).Assembly.Location)
        DropCracAndRack()
        Dim err As Exception = Nothing, editable As Boolean
        OnForm = Sub(f As Form)
                     Dim r As RackBuilderForm = f
                     r.chkIndividual.Checked = False
                     Dim server As Label = r.pnlServers.Controls(0)
                     ' p is the centre of pnlOut in screen coordinates, used as the drop point for
                     ' the first server label.
                     Dim p As Point = r.PointToScreen(New Point(r.pnlOut.Left + r.pnlOut.Width \ 2, r.pnlOut.Top + r.pnlOut.Height \ 2))
                     ' The label is dropped by running the form's drag-drop handler with the label
                     ' as data, and then clicked to select it.
                     Run(r, "RackBuilderForm_DragDrop", r, New DragEventArgs(New DataObject(server), 0, p.X, p.Y, DragDropEffects.Copy, DragDropEffects.Copy))
                     r.Label_MouseClick(server, New MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0))
                     ' editable records whether the derating box is enabled and whether the label
                     ' now sits in pnlRack.
                     editable = r.txtDerating.Enabled AndAlso server.Parent Is r.pnlRack
                     r.txtDerating.Text = "."
                     Try
                         Run(r, "txtDerating_Leave", r.txtDerating, EventArgs.Empty)
                     Catch ex As Exception
                         err = ex
                     End Try
                     f.Close()
                 End Sub
        Run(m, "btnRackBuilder_Click", m.btnRackBuilder, EventArgs.Empty)
        Assert.IsTrue(editable)
        Assert.IsNull(err)
    End Sub

    <TestMethod>
    Public Sub APolygonBlockMovedIntoAnInchPlenumIsPlacedInIt()
        Edit("ROOM")
        ' The room's plenum unit is set to inch before the block is dropped.
        m.editroomptUnit.SelectedItem = "inch"
        Drop(m, Slot(m, "blockObject", "block_count"), 300, 300)
        Edit("BLOCK")
        m.editBlockType.SelectedIndex = 2
        m.editblocklocnew2.SelectedIndex = 1
        Dim blk As Object = CType(Field(m, "blockObject"), Array).GetValue(0)
        Assert.AreEqual(1, CInt(blk.loc), String.Join(" | ", Messages))
        ' Setting location index 1 on the polygon block must give it loc 1 and a start Y of -0.75.
        Assert.AreEqual(-0.75, CDbl(blk.poly.reg.StartY))
    End Sub

    <TestMethod>
    Public Sub UndoKeepsOneOfEachTypeToCreate()
        DropCracAndRack()
        Edit("ROW OF RACK")
        Run(m, "editDeleteBttn_Click", Nothing, EventArgs.Empty)
        Run(m, "editUndo_Click", Nothing, EventArgs.Empty)
        ' After Delete and Undo, the list of types to create must hold each of these types once,
        ' in this order.
        Assert.AreEqual("ROOM CRAC ROW OF RACK VENT TILES BLOCKS BAFFLES", String.Join(" ", m.objTypesCreate.Items.Cast(Of String)))
    End Sub

    <TestMethod>
    Public Sub OpeningADesignKeepsOneOfEachTypeToCreate()
        DropCracAndRack()
        m.GetType().GetField("fname", BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public).SetValue(m, Path.Combine(designs, "types.jou"))
        Run(m, "saveMenu_Click", Nothing, EventArgs.Empty)
        NextFile = Path.Combine(designs, "types.gds")
        m.openMenu.PerformClick()
        ' After saving and reopening, the list of types to create must still hold each type once,
        ' in the same order.
        Assert.AreEqual("ROOM CRAC ROW OF RACK VENT TILES BLOCKS BAFFLES", String.Join(" ", m.objTypesCreate.Items.Cast(Of String)))
    End Sub

    <TestMethod>
    Public Sub APipeBlockEditedAgainKeepsItsLocationAndTypeLocked()
        Drop(m, Slot(m, "blockObject", "block_count"), 300, 300)
        Edit("BLOCK")
        m.editblocklocnew.SelectedItem = "Pipe"
        ' The block is left for the room and then selected again, so the panel is loaded afresh
        ' for the pipe block.
        Edit("ROOM")
        Edit("BLOCK")
        ' After the reload, both the location list and the type list must stay disabled.
        Assert.IsFalse(m.editBlockLocation.Enabled)
        Assert.IsFalse(m.editBlockType.Enabled)
    End Sub

End Class
