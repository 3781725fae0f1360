''' <summary>
''' Jobs of the design window that read a design back: the units of a saved design as Open
''' takes them in again.
''' </summary>
<TestClass>
Public Class JobsTest5
    Inherits DesignWindowTest

    <TestMethod>
    Public Sub OpeningADesignKeepsBothLibraryFlagsOfACracsPerformanceCurve()
        Drop(m, Slot(m, "crackObject", "crack_count"), 120, 260)
        m.GetType().GetField("fname", BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public).SetValue(m, Path.Combine(designs, "curve.jou"))
        Run(m, "saveMenu_Click", Nothing, EventArgs.Empty)
        ' The CRAC record ends in its curve's cooling, temperature drop and supply temperature
        ' library flags; this unit's curve takes its temperature drop from the library.
        Dim dtc As String = Path.Combine(designs, "curve.dtc")
        Dim lines As List(Of String) = File.ReadAllLines(dtc).ToList()
        Dim rack As Integer = lines.IndexOf("RACK")
        lines(rack - 3) = "False"
        lines(rack - 2) = "True"
        lines(rack - 1) = "False"
        File.WriteAllLines(dtc, lines)
        m.newMenu.PerformClick()
        NextFile = Path.Combine(designs, "curve.gds")
        m.openMenu.PerformClick()
        Assert.AreEqual(1, CInt(Field(m, "crack_count")), String.Join(" | ", Messages))
        Dim crac As Object = CType(Field(m, "crackObject"), Array).GetValue(0)
        Assert.AreEqual("True False", String.Join(" ", crac.pCurve.libtempdrop, crac.pCurve.libsuptemp))
    End Sub

End Class
