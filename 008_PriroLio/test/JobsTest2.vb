''' <summary>
''' More jobs of the design window: ducts with diffusers, align, tile layout, save as, export, performance curves, objects beyond the walls.
''' </summary>
<TestClass>
Public Class JobsTest2

    Private m As MainWindow
    Private ReadOnly designs As String = Path.Combine(Path.GetTempPath(), "PriroLioTest2")

    <TestInitialize>
    Public Sub Open()
        Messages.Clear()
        m = OpenMainWindow()
        Directory.CreateDirectory(designs)
    End Sub

    <TestCleanup>
    Public Sub Close()
        OnForm = Nothing
        m.Dispose()
    End Sub

    <TestMethod>
    Public Sub DuctWithADiffuserJoinsTwoTopFlowCracsAndIsSaved()
        m.nonRaisedFloor.Checked = True
        Drop(m, Slot(m, "crackObject", "crack_count"), 120, 260)
        Drop(m, Slot(m, "crackObject", "crack_count"), 400, 260)
        OnForm = Sub(f As Form)
                     Dim d As DuctForm = f
                     d.txtDuctName.Text = "Duct1"
                     d.btnCreate.PerformClick()
                     For Each it As ListViewItem In d.lstCrack.Items
                         it.Checked = True
                     Next
                     d.cmbMainDir.SelectedItem = "X"
                     d.txtDiffOnMainDuct.Text = "1"
                     d.btnEnterDiffForMain.PerformClick()
                     d.DGVMainDuct.Rows(0).Cells(1).Value = 2
                     d.DGVMainDuct.Rows(0).Cells(2).Value = 1
                     d.DGVMainDuct.Rows(0).Cells(3).Value = 1
                     d.btnApply.PerformClick()
                 End Sub
        Run(m, "btnDuct_Click_1", m.btnDuct, EventArgs.Empty)
        Assert.AreEqual(1, m.ArrAllDuctInfo.Count, String.Join(" | ", Messages))
        Assert.IsTrue(Ducts() > 0)
        Dim drawn As Integer = Ducts()
        m.GetType().GetField("fname", BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public).SetValue(m, Path.Combine(designs, "ducted.jou"))
        Run(m, "saveMenu_Click", Nothing, EventArgs.Empty)
        m.newMenu.PerformClick()
        Assert.AreEqual(0, m.ArrAllDuctInfo.Count)
        NextFile = Path.Combine(designs, "ducted.gds")
        m.openMenu.PerformClick()
        Assert.AreEqual(1, m.ArrAllDuctInfo.Count, String.Join(" | ", Messages))
        Assert.AreEqual(1, CType(m.ArrAllDuctInfo(0), MainDuctVO).ArrDiffOnMain.Count)
        Assert.AreEqual(drawn, Ducts())
    End Sub

    <TestMethod>
    Public Sub AlignXTurnsTheSelectedCracAlongX()
        Drop(m, Slot(m, "crackObject", "crack_count"), 300, 300)
        Dim crac As Object = CType(Field(m, "crackObject"), Array).GetValue(0)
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
                     Run(t, "tileoffsetxdist_KeyDown", t.tileoffsetxdist, New KeyEventArgs(Keys.Enter))
                     t.tilelayoutapply.PerformClick()
                 End Sub
        m.tilelayoutbutton.PerformClick()
        Settle()
        Assert.IsNull(OnForm)
        Assert.AreEqual("1", m.tileoffsetx.Text)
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
    Public Sub CracPerformanceCurveTakesAFifthPoint()
        Drop(m, Slot(m, "crackObject", "crack_count"), 120, 260)
        m.editobjTypeInput.SelectedItem = "CRAC"
        m.editCrackCCspec.SelectedItem = "Performance Data"
        OnForm = Sub(f As Form)
                     Dim p As CRACPerformDataForm = f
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
        Dim second As Double = sup.pcurve.data2(0)
        OnForm = Sub(f As Form)
                     Dim p As PerformanceDataForm = f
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
    Public Sub CheckModelNamesACracFarOutsideTheRoom()
        Drop(m, Slot(m, "crackObject", "crack_count"), 120, 260)
        Dim crac As Object = CType(Field(m, "crackObject"), Array).GetValue(0)
        Dim g As GraphicObjects.GraphicObject = crac.crackGraphicObject
        g.X += 20 * m.DesignSurface1.Width
        m.CheckModelBttn.PerformClick()
        Settle()
        CollectionAssert.Contains(Messages, "CRAC_0;CRAC;Room walls;ROOM", String.Join(" | ", Messages))
    End Sub

    <TestMethod>
    Public Sub UpdateKeepsACracTypedFarBeyondTheWallInTheRoom()
        Drop(m, Slot(m, "crackObject", "crack_count"), 120, 260)
        m.editobjTypeInput.SelectedItem = "CRAC"
        m.editCrackXInput.Text = "500"
        m.editupdatebttn.PerformClick()
        Dim crac As Object = CType(Field(m, "crackObject"), Array).GetValue(0)
        Assert.IsTrue(crac.XPos <= 28, CStr(crac.XPos))
    End Sub

    <TestMethod>
    Public Sub ExportToAirpakWritesTheModelScriptInTheChosenFolder()
        Drop(m, Slot(m, "crackObject", "crack_count"), 120, 260)
        m.GetType().GetField("fname", BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public).SetValue(m, Path.Combine(designs, "export.jou"))
        Dim folder As String = Path.Combine(designs, "airpak")
        NextFile = Path.Combine(folder, "Model")
        Run(m, "expApk_Click", m.expApk, EventArgs.Empty)
        CollectionAssert.Contains(Messages, "Export to AirPak is successful.", String.Join(" | ", Messages))
        Assert.IsTrue(File.ReadAllText(Path.Combine(folder, "py")).Contains("import os"))
    End Sub

    <TestMethod>
    Public Sub DragChecksAcceptACracInsideTheRoom()
        ' A drag (MainWindow.9.vb) tests the moved CRAC with intersect_new and a moved group
        ' with intersect_select at every step of the mouse.
        Drop(m, Slot(m, "crackObject", "crack_count"), 300, 300)
        Dim crac As Object = CType(Field(m, "crackObject"), Array).GetValue(0)
        Dim g As GraphicObjects.GraphicObject = crac.crackGraphicObject
        Dim path As New Drawing2D.GraphicsPath
        path.AddRectangle(New Rectangle(CInt(g.X), CInt(g.Y), CInt(g.Width), CInt(g.Height)))
        Assert.IsFalse(CBool(Run(m, "intersect_new", New Region(path), 0, -1, -1, -1, -1, -1, -1, -1, False)))
        Assert.IsFalse(CBool(Run(m, "intersect_select", New Region(path))))
    End Sub

    Private Function Ducts() As Integer
        Return m.DesignSurface1.drawingObjects.Cast(Of GraphicObjects.GraphicObject).Count(Function(g) g IsNot Nothing AndAlso g.Type = "DUCT")
    End Function

End Class
