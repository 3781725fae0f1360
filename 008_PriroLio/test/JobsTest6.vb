''' <summary>
''' Jobs of the design window with entries a user may leave odd: a tile layout offset cleared or
''' typed as text.
''' </summary>
<TestClass>
Public Class JobsTest6
    Inherits DesignWindowTest

    ''' <summary>
    ''' Opens the tile layout of the room, types text into an offset field, runs the field's handler
    ''' as the key or the focus change would, and applies; returns what the handler threw.
    ''' </summary>
    Private Function EnterTileOffset(ByVal field As Func(Of TileLayoutForm, TextBox), ByVal text As String, ByVal handler As String, ByVal args As EventArgs) As Exception
        m.editobjTypeInput.SelectedItem = "ROOM"
        Dim err As Exception = Nothing
        OnForm = Sub(f As Form)
                     Dim box As TextBox = field(f)
                     box.Text = text
                     Try
                         Run(f, handler, box, args)
                     Catch ex As Exception
                         err = ex
                     End Try
                     CType(f, TileLayoutForm).tilelayoutapply.PerformClick()
                 End Sub
        m.tilelayoutbutton.PerformClick()
        Settle()
        Return err
    End Function

    <TestMethod>
    Public Sub AClearedTileOffsetIsRefusedOnEnter()
        Assert.IsNull(EnterTileOffset(Function(t) t.tileoffsetxdist, "", "tileoffsetxdist_KeyDown", New KeyEventArgs(Keys.Enter)))
        CollectionAssert.Contains(Messages, " Offset should be less than a Tile width", String.Join(" | ", Messages))
        Assert.AreEqual("0", m.tileoffsetx.Text)
    End Sub

    <TestMethod>
    Public Sub ATextTileOffsetIsRefusedOnLeavingTheField()
        Assert.IsNull(EnterTileOffset(Function(t) t.tileoffsetzdist, "abc", "tileoffsetzdist_Leave", EventArgs.Empty))
        CollectionAssert.Contains(Messages, " Offset should be less than a Tile width", String.Join(" | ", Messages))
        Assert.AreEqual("0", m.tileoffsetz.Text)
    End Sub
End Class
