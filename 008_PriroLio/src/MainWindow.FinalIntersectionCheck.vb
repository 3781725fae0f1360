Imports PriroLio.GraphicObjects

Partial Public Class MainWindow
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Checks every flagged CRAC, block, baffle, rack, tile, cable cutout, grille and
    ''' supplemental cooler with the test that placing or moving one uses: against the room walls
    ''' and against the other objects. The ducts are checked by InterSectionCheckForDuct. Each
    ''' failure becomes a row of IntersectChkFailForm, and fail_intersection tells the caller
    ''' whether there was any.
    ''' </summary>
    Public Sub finalCheckforIntersection()
        fail_intersection = False
        If roomGraphicobject Is Nothing Then
            Exit Sub
        End If
        Dim frm As New IntersectChkFailForm
        Dim i As Integer
        For i = 0 To crack_count - 1
            If crackObject(i).flag Then checkOneForIntersection(frm, crackObject(i).crackGraphicObject, crackObject(i).name, "CRAC", i, -1, -1, -1, -1, -1, -1, -1)
        Next
        For i = 0 To block_count - 1
            If blockObject(i).flag Then checkOneForIntersection(frm, blockObject(i).blockgraphicobject, blockObject(i).name, "BLOCK", -1, i, -1, -1, -1, -1, -1, -1)
        Next
        For i = 0 To baffle_count - 1
            Dim baffle As BaffleVO = arlBaffleObject(i)
            If baffle.flag Then checkOneForIntersection(frm, baffle.baffleGraphicObject, baffle.name, "BAFFLE", -1, -1, i, -1, -1, -1, -1, -1)
        Next
        For i = 0 To rack_count - 1
            If rackObject(i).flag Then checkOneForIntersection(frm, rackObject(i).rackGraphicobject, rackObject(i).name, "RACK", -1, -1, -1, i, -1, -1, -1, -1)
        Next
        For i = 0 To tile_count - 1
            If tileobject(i).flag Then checkOneForIntersection(frm, tileobject(i).tileGraphicobject, tileobject(i).name, "TILE", -1, -1, -1, -1, i, -1, -1, -1)
        Next
        For i = 0 To cable_count - 1
            If cableObject(i).flag Then checkOneForIntersection(frm, cableObject(i).cablegraphicobject, cableObject(i).name, "CABLE", -1, -1, -1, -1, -1, i, -1, -1)
        Next
        For i = 0 To gril_count - 1
            If grilobject(i).flag Then checkOneForIntersection(frm, grilobject(i).grilGraphicobject, grilobject(i).name, "GRILL", -1, -1, -1, -1, -1, -1, i, -1)
        Next
        For i = 0 To SupCool_count - 1
            If SupCoolobject(i).flag Then checkOneForIntersection(frm, SupCoolobject(i).SupCoolGraphicobject, SupCoolobject(i).name, "SUPCOOL", -1, -1, -1, -1, -1, -1, -1, i)
        Next
        InterSectionCheckForDuct(frm)
        If frm.intersectList.Items.Count > 0 Then
            fail_intersection = True
            frm.Show()
        End If
    End Sub

    ''' <summary>
    ''' Adds a row for obj when it reaches outside the room or overlaps another object, naming
    ''' the walls or the other object. The indexes name obj for intersect, as a move of it would,
    ''' and obj is tested with the region its move is tested with: a baffle, drawn as a line,
    ''' 3 units across, and a block in its own shape.
    ''' </summary>
    Private Sub checkOneForIntersection(ByVal frm As IntersectChkFailForm, ByVal obj As GraphicObject, ByVal name As String, ByVal kind As String, ByVal j As Integer, ByVal l As Integer, ByVal bf As Integer, ByVal rc As Integer, ByVal tl As Integer, ByVal cbc As Integer, ByVal grl As Integer, ByVal spl As Integer)
        If obj Is Nothing Then
            Exit Sub
        End If
        Dim w As Single = IIf(bf >= 0 And obj.Width = 0, 3, obj.Width)
        Dim h As Single = IIf(bf >= 0 And obj.Height = 0, 3, obj.Height)
        Dim path As New Drawing2D.GraphicsPath
        If l >= 0 AndAlso blockObject(l).type = [CType].poly Then
            path.AddPolygon(obj.pts)
        ElseIf l >= 0 AndAlso blockObject(l).type = [CType].cyl AndAlso blockObject(l).cyl.vert Then
            path.AddEllipse(New RectangleF(obj.X, obj.Y, w, h))
        Else
            path.AddRectangle(New RectangleF(obj.X, obj.Y, w, h))
        End If
        Dim item As New ListViewItem
        item.Text = name
        item.SubItems.Add(kind)
        If intersect(New Region(path), j, l, bf, rc, tl, cbc, grl, spl, False) Then
            item.SubItems.Add("Room walls")
            item.SubItems.Add("ROOM")
        ElseIf intersect(New Region(path), j, l, bf, rc, tl, cbc, grl, spl, True) Then
            item.SubItems.Add(intersect_with.Name)
            item.SubItems.Add(UCase(intersect_with.Type))
        Else
            Exit Sub
        End If
        frm.intersectList.Items.Add(item)
    End Sub

    ''' <summary>The object of the last clash intersect found with in_on True.</summary>
    Private intersect_with As GraphicObject

    ''' <summary>
    ''' Writes the model script of the current case for the solver: the base case when
    ''' ParaSimCount is 0, else that parametric case, whose number is appended to the name. The
    ''' file is airPakName & "py", beside the other working files of the model, or in the folder
    ''' an export (view_mode) has set airPakName to.
    ''' </summary>
    Private Sub airpakMod_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles airpakMod.Click
        If fname = "" Then
            saveAsMenu_Click(sender, e)
            If fname = "" Then
                Exit Sub
            End If
        End If
        If view_mode = False Then
            airPakName = fname.Remove((fname.Length - 4), 4) & "_"
        End If
        Dim caseNumber As String = ""
        If ParaSimFlag = 1 Then
            caseNumber = ParaSimCount.ToString
        End If
        saveNewfFile(airPakName & "py" & caseNumber)
    End Sub

    ''' <summary>
    ''' Reads the .dtc file at path, which has the layout of the scratch file, into the model, and
    ''' then, when a document is given, writes the model into it through save2file. Returns False
    ''' when the file cannot be read.
    ''' </summary>
    Public Function read2fileEx(ByVal Doc As Welvoro.CoolSim.CoolSimDoc, ByVal path As String) As Boolean
        Dim prefix As String = scratch_dir & "\import_"
        Try
            IO.File.Copy(path, prefix & "dtcscr.dtc", True)
            readTheDtc(prefix)
            IO.File.Delete(prefix & "dtcscr.dtc")
        Catch ex As Exception
            Return False
        End Try
        If Not Doc Is Nothing Then
            ' The document is the root that ExecConvertLine adds the model's containers to;
            ' save2file writes into m_coolSimCommDoc.
            m_coolSimCommDoc = Doc
            Welvoro.CoolSim.Legacy.ConverterUtils.AtStartOfReadDocument(Doc, Nothing)
            save2file()
            Welvoro.CoolSim.Legacy.ConverterUtils.AtDocumentLoaded(Doc)
        End If
        Return True
    End Function

    ''' <summary>
    ''' Opens the tile leakage of the room for editing. The values are kept on OK, and are saved
    ''' with the model and written to the solver with it.
    ''' </summary>
    Private Sub btnTileLekage_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnTileLekage.Click
        Dim leakForm As New TileLeakageForm(objTileLeakage)
        leakForm.ShowDialog()
    End Sub

End Class
