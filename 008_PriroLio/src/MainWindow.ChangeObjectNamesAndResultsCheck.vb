' Checks whether a simulation's journal file exists and validates names typed into the form's edit
' boxes for cables, blocks, baffles, tiles, grills, racks and CRAC units. Each name check works on
' the edit box in place. It turns a leading digit into "C", cuts the name to a maximum length,
' then compares the result with every other object of the same kind. On an empty name or a clash
' it shows a message, puts back the stored name of the object being edited and returns False. The
' checks read shared counts, object arrays and current-id fields, so the id must point at the
' edited object before a call.
Option Strict Off
Option Explicit On

Partial Public Class MainWindow
    Inherits System.Windows.Forms.Form


    Public Function checkforResultsFile() As Boolean
        Dim flpCheck As String = Nothing
        ' With more than one parameter simulation, the journal sits in a per-simulation subfolder
        ' chosen by the combo box; otherwise it sits directly in the simulation folder.
        If ArrAllParaSim.Count > 1 Then
            ' If nothing is selected, flpCheck stays Nothing, and File.Exists returns False for
            ' it.
            If cmbParaSimForCV.SelectedIndex <> -1 Then
                Dim tmpparaItem As String
                ' Drops the first five characters of the shown item; for example, an item text of
                ' 12 characters leaves its last 7 as the folder suffix.
                tmpparaItem = cmbParaSimForCV.SelectedItem.ToString.Substring(5, cmbParaSimForCV.SelectedItem.ToString.Length - 5)
                ' Builds SimLoc\SimName\SimName plus the suffix, followed by \rack-flux.jou.
                flpCheck = SimUserModule.SimLoc + "\" + SimUserModule.SimName + "\" + SimUserModule.SimName + tmpparaItem.ToString + "\" + "rack-flux.jou"
            End If
        Else
            flpCheck = SimUserModule.SimLoc + "\" + SimUserModule.SimName + "\" + "rack-flux.jou"
        End If

        If System.IO.File.Exists(flpCheck) = True Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Declared without a return type, so under Option Strict Off it returns a boxed Boolean as
    ''' Object.
    ''' </summary>
    Function changeCableName1()

        Dim tmpCableName As String, i As Integer
        If editCableName.Text.Length <> 0 Then
            tmpCableName = editCableName.Text
            ' Chars(0) is only read after the length check, so an empty name never reaches it. The
            ' first digit is replaced, not prefixed: "3ABC" becomes "CABC".
            If Char.IsDigit(tmpCableName.Chars(0)) Then
                tmpCableName = "C" & tmpCableName.Substring(1)
                editCableName.Text = tmpCableName
            End If
            ' Remove keeps the first 11 characters: a 14-character "ABCDEFGHIJKLMN" becomes
            ' "ABCDEFGHIJK".
            If tmpCableName.Length > 11 Then
                tmpCableName = tmpCableName.Remove(11, tmpCableName.Length - 11)
                editCableName.Text = tmpCableName
            End If
            ' Compares the adjusted text in the edit box and skips Cable_id, so keeping the
            ' current name unchanged never counts as a clash. With the default binary comparison,
            ' names differing only in case are treated as distinct.
            For i = 0 To cable_count - 1
                If i <> Cable_id Then
                    If editCableName.Text = cableObject(i).name Then
                        MsgBox("This name is already associated with other Cable object", vbInformation)
                        ' Restores the stored name so the edit box never keeps a rejected value.
                        editCableName.Text = cableObject(Cable_id).name
                        Return False
                    End If
                End If
            Next
            Return True
        Else
            MsgBox("Name of Cable can not be empty, hence name is not changed", vbInformation)
            ' An empty name is refused and the stored name is written back.
            editCableName.Text = cableObject(Cable_id).name
            Return False
        End If
    End Function

    ''' <summary>
    ''' Applies the cable rules to blocks, using block_count, blockObject and Block_id.
    ''' </summary>
    Function changeBlockName1()
        Dim tmpBlckName As String, i As Integer
        If editBlockName.Text.Length <> 0 Then
            tmpBlckName = editBlockName.Text
            If Char.IsDigit(tmpBlckName.Chars(0)) Then
                tmpBlckName = "C" & tmpBlckName.Substring(1)
                editBlockName.Text = tmpBlckName
            End If
            If tmpBlckName.Length > 11 Then
                tmpBlckName = tmpBlckName.Remove(11, tmpBlckName.Length - 11)
                editBlockName.Text = tmpBlckName
            End If
            For i = 0 To block_count - 1
                If i <> Block_id Then
                    If editBlockName.Text = blockObject(i).name Then
                        MsgBox("This name is already associated with other Block object", vbInformation)
                        editBlockName.Text = blockObject(Block_id).name
                        Return False
                    End If
                End If
            Next
            Return True
        Else
            MsgBox("Name of Block can not be empty, hence name is not changed", vbInformation)
            editBlockName.Text = blockObject(Block_id).name
            Return False
        End If
    End Function

    ''' <summary>
    ''' Applies the same rules to baffles, using arlBaffleObject and Baffle_id.
    ''' </summary>
    Function changeBaffleName1()
        Dim tmpBlckName As String, i As Integer
        If editbaffleName.Text.Length <> 0 Then
            tmpBlckName = editbaffleName.Text
            If Char.IsDigit(tmpBlckName.Chars(0)) Then
                tmpBlckName = "C" & tmpBlckName.Substring(1)
                editbaffleName.Text = tmpBlckName
            End If
            If tmpBlckName.Length > 11 Then
                tmpBlckName = tmpBlckName.Remove(11, tmpBlckName.Length - 11)
                editbaffleName.Text = tmpBlckName
            End If
            ' The loop bound comes from the list's own Count rather than a separate counter.
            For i = 0 To arlBaffleObject.Count - 1
                If i <> Baffle_id Then
                    If editbaffleName.Text = arlBaffleObject(i).name Then
                        MsgBox("This name is already associated with other Baffle object", vbInformation)
                        editbaffleName.Text = arlBaffleObject(Baffle_id).name
                        Return False
                    End If
                End If
            Next
            Return True
        Else
            MsgBox("Name of Baffle can not be empty, hence name is not changed", vbInformation)
            editbaffleName.Text = arlBaffleObject(Baffle_id).name
            Return False
        End If
    End Function

    Function changeTileName1() As Boolean
        Dim tmpTileName As String, i As Integer
        If editTileName.Text.Length <> 0 Then
            ' Adjustment runs inside the loop. After the first pass the text starts with "C" and
            ' has at most 11 characters, so later passes change nothing. When tile_count is 0, the
            ' body never runs and the text is accepted without adjustment.
            For i = 0 To tile_count - 1
                tmpTileName = editTileName.Text
                If Char.IsDigit(tmpTileName.Chars(0)) Then
                    tmpTileName = "C" & tmpTileName.Substring(1)
                    editTileName.Text = tmpTileName
                End If
                If tmpTileName.Length > 11 Then
                    tmpTileName = tmpTileName.Remove(11, tmpTileName.Length - 11)
                    editTileName.Text = tmpTileName
                End If
                If i <> Tile_id Then
                    If editTileName.Text = tileobject(i).name Then
                        MsgBox("This name is already associated with other Tile object", vbInformation)
                        editTileName.Text = tileobject(Tile_id).name
                        Return False
                    End If
                End If
            Next
            Return True
        Else
            MsgBox("Name of Tile can not be empty, hence name is not changed", vbInformation)
            editTileName.Text = tileobject(Tile_id).name
            Return False
        End If
    End Function

    ''' <summary>
    ''' Applies the cable rules to grills, using gril_count, grilobject and Gril_id.
    ''' </summary>
    Function changeGrilName1() As Boolean
        Dim tmpName As String, i As Integer
        If editgrilName.Text.Length <> 0 Then
            tmpName = editgrilName.Text
            If Char.IsDigit(tmpName.Chars(0)) Then
                tmpName = "C" & tmpName.Substring(1)
                editgrilName.Text = tmpName
            End If
            If tmpName.Length > 11 Then
                tmpName = tmpName.Remove(11, tmpName.Length - 11)
                editgrilName.Text = tmpName
            End If
            For i = 0 To gril_count - 1
                If i <> Gril_id Then
                    If editgrilName.Text = grilobject(i).name Then
                        MsgBox("This name is already associated with other Grill object", vbInformation)
                        editgrilName.Text = grilobject(Gril_id).name
                        Return False
                    End If
                End If
            Next
            Return True
        Else
            MsgBox("Name of a Grill can not be empty, hence name is not changed", vbInformation)
            editgrilName.Text = grilobject(Gril_id).name
            Return False
        End If
    End Function

    Function changerackname1() As Boolean
        Dim tmpRackName As String, i As Integer
        If editRackName.Text.Length <> 0 Then
            ' As with tiles, adjustment happens inside the loop, so a rack_count of 0 accepts the
            ' raw text.
            For i = 0 To rack_count - 1
                tmpRackName = editRackName.Text
                If Char.IsDigit(tmpRackName.Chars(0)) Then
                    tmpRackName = "C" & tmpRackName.Substring(1)
                    editRackName.Text = tmpRackName
                End If
                If tmpRackName.Length > 11 Then
                    tmpRackName = tmpRackName.Remove(11, tmpRackName.Length - 11)
                    editRackName.Text = tmpRackName
                End If
                If i <> Rack_id Then
                    If editRackName.Text = rackObject(i).name Then
                        MsgBox("This name is already associated with other Rack object", vbInformation)
                        editRackName.Text = rackObject(Rack_id).name

                        Return False
                    End If
                End If
            Next
            Return True
        Else
            MsgBox("Name of Rack can not be empty, hence name is not changed", vbInformation)
            editRackName.Text = rackObject(Rack_id).name
            Return False
        End If
    End Function

    ''' <summary>
    ''' CRAC names get a longer limit of 16 characters and no leading-digit replacement; the
    ''' duplicate and empty checks match the other kinds.
    ''' </summary>
    Function ChangeCRACName1() As Boolean
        Dim i As Integer
        Dim tmpCrackName As String

        If editCrackName.Text.Length <> 0 Then
            tmpCrackName = editCrackName.Text

            ' For example, a 20-character name keeps its first 16 characters.
            If tmpCrackName.Length > 16 Then
                tmpCrackName = tmpCrackName.Remove(16, tmpCrackName.Length - 16)
                editCrackName.Text = tmpCrackName
            End If
            For i = 0 To crack_count - 1
                If i <> Crac_id Then
                    If editCrackName.Text = crackObject(i).name Then
                        MsgBox("This name is already associated with other CRAC object", vbInformation)
                        editCrackName.Text = crackObject(Crac_id).name
                        Return False
                    End If
                End If
            Next
            Return True
        Else
            MsgBox("Name of CRAC can not be empty, hence name is not changed", vbInformation)
            editCrackName.Text = crackObject(Crac_id).name
            Return False
        End If
    End Function

    ''' <summary>
    ''' Accepts only strictly positive values: 0 and any negative number return False. NaN compares
    ''' False with &lt;= and so returns True.
    ''' </summary>
    Function checkForTstat(ByVal tstat As Double) As Boolean
        If tstat <= 0 Then
            Return False
        Else
            Return True
        End If
    End Function
End Class
