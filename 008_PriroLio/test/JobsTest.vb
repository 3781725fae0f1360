<TestClass>
Public Class JobsTest

    <TestMethod>
    Public Sub OfflineStartOpensTheDesignWithItsRoom()
        Dim m As MainWindow = OpenMainWindow()
        Try
            Assert.AreEqual("", String.Join(" | ", Messages))
            Assert.AreEqual(1, CInt(Field(m, "room_count")))
            Assert.IsTrue(m.DesignSurface1.Visible AndAlso m.DesignSurface1.FindForm() Is m)
        Finally
            m.Dispose()
        End Try
    End Sub

End Class
