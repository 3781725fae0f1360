''' <summary>
''' More jobs of the design window: ducts with diffusers, align, tile layout.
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

    Private Function Ducts() As Integer
        Return m.DesignSurface1.drawingObjects.Cast(Of GraphicObjects.GraphicObject).Count(Function(g) g IsNot Nothing AndAlso g.Type = "DUCT")
    End Function

End Class
