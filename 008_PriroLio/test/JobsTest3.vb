''' <summary>
''' Jobs of the design window as a new user meets them: model check with baffles, the toolbar
''' Undo, Delete after an Undo, the sixth return's units, Save Image As, Quick Reference and
''' many drops with undos between them.
''' </summary>
<TestClass>
Public Class JobsTest3

    Private m As MainWindow
    Private ReadOnly designs As String = Path.Combine(Path.GetTempPath(), "PriroLioTest3")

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

    Private Function Count(ByVal name As String) As Integer
        Return CInt(Field(m, name))
    End Function

    Private Function Drawn(ByVal type As String) As Integer
        Return m.DesignSurface1.drawingObjects.Cast(Of GraphicObjects.GraphicObject).Count(Function(g) g IsNot Nothing AndAlso g.Type = type)
    End Function

    Private Sub DropBaffle(ByVal x As Integer, ByVal y As Integer)
        Dim baffle As New BaffleVO
        CType(Field(m, "arlBaffleObject"), ArrayList).Add(baffle)
        Drop(m, baffle, x, y)
    End Sub

    <TestMethod>
    Public Sub CheckModelPassesBafflesInTheRoomAndRunGoesOnToTheSolver()
        m.celReturn.Checked = True
        Drop(m, Slot(m, "crackObject", "crack_count"), 120, 260)
        Drop(m, Slot(m, "rackObject", "rack_count"), 300, 300)
        Drop(m, Slot(m, "tileobject", "tile_count"), 300, 420)
        Drop(m, Slot(m, "grilobject", "gril_count"), 800, 500)
        DropBaffle(500, 200)
        DropBaffle(700, 250)
        Assert.AreEqual(2, CType(Field(m, "arlBaffleObject"), ArrayList).Count)
        m.CheckModelBttn.PerformClick()
        Settle()
        Assert.AreEqual("", String.Join(" | ", Messages))
        Run(m, "runModel_Click", m.runModel, EventArgs.Empty)
        Settle()
        CollectionAssert.Contains(Messages, "Simulation Analysis", String.Join(" | ", Messages))
        Messages.Clear()
        Dim baffle As Object = CType(Field(m, "arlBaffleObject"), ArrayList)(1)
        Dim g As GraphicObjects.GraphicObject = baffle.baffleGraphicObject
        g.X = CType(Field(m, "roomGraphicobject"), GraphicObjects.GraphicObject).X - g.Width / 2
        m.CheckModelBttn.PerformClick()
        Settle()
        CollectionAssert.Contains(Messages, baffle.name & ";BAFFLE;Room walls;ROOM", String.Join(" | ", Messages))
    End Sub

    <TestMethod>
    Public Sub ToolbarUndoTakesBackTheLastDrop()
        Drop(m, Slot(m, "crackObject", "crack_count"), 120, 260)
        Drop(m, Slot(m, "rackObject", "rack_count"), 300, 300)
        m.editUndoIcon.PerformClick()
        Assert.AreEqual(0, Drawn("RACK"))
        Assert.AreEqual(1, Drawn("CRAC"))
    End Sub

    <TestMethod>
    Public Sub DeleteAfterAnUndoRemovesTheBlockFromPlanAndFile()
        Drop(m, Slot(m, "blockObject", "block_count"), 300, 300)
        Drop(m, Slot(m, "blockObject", "block_count"), 600, 300)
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

    Private Sub DeleteBlock(ByVal name As String)
        m.editobjTypeInput.SelectedItem = "BLOCK"
        m.editsubobjInput.SelectedItem = name
        Run(m, "editDeleteBttn_Click", Nothing, EventArgs.Empty)
    End Sub

    <TestMethod>
    Public Sub SixthReturnOffsetShowsCentimetresAndMillimetres()
        Dim f As New CracRSDimYZForm
        CracInletSpeciModule.inlet_offx = New Double() {0, 0, 0, 0, 0, 2}
        CracInletSpeciModule.inlet_offxu = New Integer(5) {}
        f.inletOffX6unit.SelectedItem = "cm"
        Assert.AreEqual(60.96, CDbl(f.inletOffX6.Text), 0.001)
        f.inletOffX6unit.SelectedItem = "mm"
        Assert.AreEqual(609.6, CDbl(f.inletOffX6.Text), 0.001)
        f.Dispose()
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
        Dim bin As String = Path.Combine(designs, "bin")
        Dim opened As String = Path.Combine(bin, "opened")
        Directory.CreateDirectory(bin)
        File.Delete(opened)
        File.WriteAllText(Path.Combine(bin, "xdg-open"), "#!/bin/sh" & vbLf & "echo ""$1"" > " & opened & vbLf)
        Process.Start("chmod", "+x " & Path.Combine(bin, "xdg-open")).WaitForExit()
        Dim pathVar As String = Environment.GetEnvironmentVariable("PATH")
        Environment.SetEnvironmentVariable("PATH", bin & ":" & pathVar)
        ' The program's folder: the guide ships beside PriroLio.exe as beside this assembly.
        AppDirModule.AppDir = Path.GetDirectoryName(GetType(JobsTest3).Assembly.Location)
        Try
            m.quickRef.PerformClick()
        Finally
            Environment.SetEnvironmentVariable("PATH", pathVar)
        End Try
        For i As Integer = 1 To 50
            If File.Exists(opened) Then Exit For
            Threading.Thread.Sleep(100)
        Next
        Dim guide As String = File.ReadAllText(opened).Trim()
        Assert.IsTrue(File.ReadAllBytes(guide).Length > 0, guide)
        Assert.AreEqual("QuickReference.pdf", Path.GetFileName(guide))
    End Sub

    <TestMethod>
    Public Sub TwentyMixedDropsWithUndosEachAppear()
        ' A press on the baffle button let go on the strip adds its baffle (as the press does)
        ' and drops nothing.
        CType(Field(m, "arlBaffleObject"), ArrayList).Add(New BaffleVO)
        Dim kinds() As String = {"crackObject", "rackObject", "cableObject", "", "tileobject", "blockObject"}
        Dim counts() As String = {"crack_count", "rack_count", "cable_count", "", "tile_count", "block_count"}
        Dim types() As String = {"CRAC", "RACK", "CABLE", "BAFFLE", "TILE", "BLOCK"}
        For i As Integer = 0 To 19
            Dim k As Integer = i Mod 6
            Dim before As Integer = Drawn(types(k))
            Dim x As Integer = 260 + (i Mod 5) * 140
            Dim y As Integer = 240 + (i \ 5) * 110
            If k = 3 Then
                DropBaffle(x, y)
            Else
                Drop(m, Slot(m, kinds(k), counts(k)), x, y)
            End If
            Assert.AreEqual(before + 1, Drawn(types(k)), "drop " & i)
            If i Mod 2 = 1 Then m.editUndo.PerformClick()
        Next
    End Sub

End Class
