''' <summary>The design window after a File > Import that was cancelled or failed, its readers of a design's text, and a refused CRAC entry.</summary>
<TestClass>
Public Class ImportTest
    Inherits DesignWindowTest

    <TestMethod>
    Public Sub RoomEditAfterACancelledImportIsDrawnAndSaved()
        Drop(m, Slot(m, "crackObject", "crack_count"), 120, 260)
        ' An empty NextFile leaves the import dialog with no file chosen, so the import ends
        ' without loading anything and the current design must stay editable.
        NextFile = ""
        m.importMenu.PerformClick()
        m.editobjTypeInput.SelectedItem = "ROOM"
        m.editroomlen.Text = "24"
        m.updateBttn.PerformClick()
        ' The room graphic's width must be the room length times convertGraphLength, within 1
        ' pixel; with length 24 and a factor of 10 it must be 240. The messages are joined into
        ' the failure text, so a refused edit shows up there.
        Assert.AreEqual(24 * CDbl(Field(m, "convertGraphLength")), m.roomGraphicobject.Width, 1, String.Join(" | ", Messages))
        NextFile = Path.Combine(designs, "room24.gds")
        ' Save As is run through its handler, with NextFile naming room24.gds, so the edited room
        ' is written to room24.gds and room24.dtc.
        Run(m, "saveAsMenu_Click", Nothing, EventArgs.Empty)
        ' The .dtc file is read line by line, and the line after Room_0 must hold the typed length
        ' 24, so the edit must reach the saved data.
        Dim dtc() As String = File.ReadAllLines(Path.Combine(designs, "room24.dtc"))
        Assert.AreEqual("24", dtc(Array.IndexOf(dtc, "Room_0") + 1))
    End Sub

    <TestMethod>
    Public Sub SaveAsAfterAnImportWithNoDtcWritesTheModelThatOpenReadsBack()
        Drop(m, Slot(m, "crackObject", "crack_count"), 120, 260)
        Drop(m, Slot(m, "rackObject", "rack_count"), 300, 300)
        Dim lone As String = Path.Combine(designs, "lone.gds")
        NextFile = lone
        Run(m, "saveAsMenu_Click", Nothing, EventArgs.Empty)
        ' Deleting lone.dtc leaves a .gds file with no .dtc beside it, and that file is then
        ' imported.
        File.Delete(Path.ChangeExtension(lone, "dtc"))
        ' after.dtc is removed first, so the existence check below can only pass if this Save As
        ' writes it.
        File.Delete(Path.Combine(designs, "after.dtc"))
        NextFile = lone
        m.importMenu.PerformClick()
        NextFile = Path.Combine(designs, "after.gds")
        Run(m, "saveAsMenu_Click", Nothing, EventArgs.Empty)
        Assert.IsTrue(File.Exists(Path.Combine(designs, "after.dtc")), String.Join(" | ", Messages))
        NextFile = Path.Combine(designs, "after.gds")
        m.openMenu.PerformClick()
        ' The last message must be the load confirmation, and the CRAC and rack counts read back
        ' must each be 1.
        Assert.AreEqual("File Loaded Successfully", Messages.Last())
        Assert.AreEqual(1, CInt(Field(m, "crack_count")))
        Assert.AreEqual(1, CInt(Field(m, "rack_count")))
    End Sub

    <TestMethod>
    Public Sub AGrillSectionThatEndsTheTextIsReadToItsEnd()
        Dim text As New RichTextBox
        ' The GRILL section is the last text in the box and no heading follows it, so the reader
        ' has to stop at the end of the text.
        text.Text = String.Join(vbCrLf, "GRILL", "Grill_0", "0", "0", "0", "0", "10", "12", "2", "2", "50", CStr(Color.Gray.ToArgb()), "True", "False")
        ' gril_count is set to 1 by reflection to match the one Grill_0 record, and it is checked
        ' below to still be 1.
        m.GetType().GetField("gril_count", BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public).SetValue(m, 1)
        ' Read on a thread of its own, so that a read that never ends fails the test instead of holding the run.
        Dim reader As New Threading.Thread(Sub() Run(m, "ReadGrill", text, 2.15))
        reader.IsBackground = True
        reader.Start()
        ' Join waits at most 10 seconds; a false result means the read is still running, and the
        ' background thread does not keep the run alive.
        Assert.IsTrue(reader.Join(10000), "ReadGrill did not end")
        Assert.AreEqual(1, CInt(Field(m, "gril_count")))
        ' The first grille's zdist must be 12, the value on the section's eighth line.
        Assert.AreEqual(12.0, CDbl(CType(Field(m, "grilobject"), Array).GetValue(0).zdist))
    End Sub

    <TestMethod>
    Public Sub ADesignVersionReadsAlikeWithACommaDecimalCulture()
        Dim culture As Globalization.CultureInfo = Threading.Thread.CurrentThread.CurrentCulture
        ' de-DE uses a comma as its decimal separator, so a parse that follows the culture would
        ' not read "2.15" as 2.15.
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("de-DE")
        Try
            Dim text As New RichTextBox
            text.Text = String.Join(vbCrLf, "Global Variables,2.15", "72", "0", "2", "0", "1", "3", "0", "0", "0", "0", "0", "0", "False", "0", "27", "28", "60.5", "176", "", "")
            ' The version follows the comma on the first line and must come back as 2.15 under
            ' this culture; the 3 on the seventh line must become the CRAC count.
            Assert.AreEqual(2.15, CDbl(Run(m, "ReadGeneralpara", text)))
            Assert.AreEqual(3, CInt(Field(m, "crack_count")))
        Finally
            ' The culture is restored in Finally, so later tests run under the original culture
            ' even when an assertion fails.
            Threading.Thread.CurrentThread.CurrentCulture = culture
        End Try
    End Sub

    <TestMethod>
    Public Sub ATextCracSupplyTemperatureIsRefusedOnEnter()
        Drop(m, Slot(m, "crackObject", "crack_count"), 120, 260)
        m.editobjTypeInput.SelectedItem = "CRAC"
        ' The CRAC is read before the edit, so its stored supTemp can be compared with the box
        ' afterwards.
        Dim crac As Object = CType(Field(m, "crackObject"), Array).GetValue(0)
        m.editCrackSupTempInput.Text = "warm"
        Run(m, "editcracksuptempInput_Keydown", m.editCrackSupTempInput, New KeyEventArgs(Keys.Enter))
        CollectionAssert.Contains(Messages, "Supply Temperature of CRAC can not be less than or equal to 0.", String.Join(" | ", Messages))
        ' After the refusal the box must show the stored supply temperature again rather than the
        ' text "warm".
        Assert.AreEqual(CStr(crac.supTemp), m.editCrackSupTempInput.Text)
    End Sub
End Class
