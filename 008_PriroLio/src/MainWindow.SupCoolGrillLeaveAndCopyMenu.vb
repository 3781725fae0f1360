' Handles Leave events for the baffle, supply cooler and grill property boxes on the main form,
' and the copy command for the selected drawing object. Most Leave handlers compare the box text
' with the value stored for the object chosen by Baffle_id or SupCool_id. When the two differ, the
' handler calls that box's KeyDown handler with a made-up Enter key, so leaving a box commits the
' edit just as pressing Enter does. The name boxes also require at least four characters.
' copyMenu_Click records the selected object and its anchor point, and for the two multi-selection
' kinds it saves the selection lists into the c-prefixed lists and the fields declared here.
Partial Public Class MainWindow
    Inherits System.Windows.Forms.Form

#Region "Variables for Multiple Object Selecton"
    ''' <summary>
    ''' Holds the selection rectangle captured by copyMenu_Click: mselectrect for a SELECT2
    ''' selection, selectRect for a SELECT selection. It is left unchanged for any other type.
    ''' </summary>
    Private cselectrect As PriroLio.GraphicObjects.GraphicObject
#End Region

    ''' <summary>
    ''' Anchor of the copied object: the first vertex for a polygon, otherwise its X and Y. The
    ''' surface's Y axis is stored as the model z.
    ''' </summary>
    Private copy_x As Integer
    Private copy_z As Integer
    ''' <summary>
    ''' Origin of the SELECT2 rectangle at copy time. A SELECT copy does not set these, so they keep
    ''' the values from the last SELECT2 copy.
    ''' </summary>
    Private rect_x As Integer
    Private rect_z As Integer

#Region " Windows Form Designer generated code "

    ''' <summary>
    ''' WithEvents lets the Handles clause on editXDVStartY_Leave attach to this box.
    ''' </summary>
    Friend WithEvents editXDVStartY As System.Windows.Forms.TextBox
#End Region

#Region "Context Menu Functions"

#Region "Baffle Functions"

    ''' <summary>
    ''' Commits the end-Z edit on Leave by calling the Enter-key handler, but only when the number
    ''' differs from the stored Ez rounded to two decimals. For example, a stored 1.234 and the text
    ''' 1.23 count as unchanged, so no update runs.
    ''' </summary>
    Private Sub editbaffleEndZ_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles editbaffleEndZ.Leave
        If DesignSurface1.SelectedObject IsNot Nothing Then
            Dim e1 As New System.Windows.Forms.KeyEventArgs(Keys.Enter)

            ' CDbl throws InvalidCastException when the box is empty or not numeric, so this
            ' handler first puts the stored value back when the box holds no number.
            If Not IsNumeric(editbaffleEndZ.Text) Then editbaffleEndZ.Text = arlBaffleObject(Baffle_id).Ez
            Dim currentVal As Object = CDbl(editbaffleEndZ.Text)

            ' currentVal is an Object, so this comparison is late-bound and done numerically.
            If currentVal <> Math.Round(arlBaffleObject(Baffle_id).Ez, 2) Then
                editbaffleendz_Keydown(sender, e1)
            End If
        End If
    End Sub

    Private Sub editBafflePerOpenAreaInput_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles editBafflePerOpenAreaInput.Leave

        If DesignSurface1.SelectedObject IsNot Nothing Then
            Dim e1 As New System.Windows.Forms.KeyEventArgs(Keys.Enter)

            ' Non-numeric text is sent to the Enter handler before the CDbl conversion and the
            ' stored-value check.
            If Not IsNumeric(editBafflePerOpenAreaInput.Text) Then editbaffleperopenareainput_Keydown(sender, e1)
            Dim currentVal As Object = CDbl(editBafflePerOpenAreaInput.Text)

            If currentVal <> Math.Round(arlBaffleObject(Baffle_id).percentOpenArea, 2) Then
                editbaffleperopenareainput_Keydown(sender, e1)
            End If
            ' The text is compared with 0 as a number. When flow is allowed, a zero open area is
            ' rejected and the box is reset to 40. PerformClick then raises updateBttn's Click
            ' event, so the 40 is stored.
            If editBafflePerOpenAreaInput.Text = 0 And editbaffleAllowFlowInput.Checked Then
                MsgBox("Open area percentage can’t be 0", vbInformation, "CoolSim")
                editBafflePerOpenAreaInput.Text = 40
                updateBttn.PerformClick()
            End If
        End If
    End Sub

#End Region

#Region "Supply Cooler Functions"
    ''' <summary>
    ''' Passes a changed name to the Enter handler first and checks the length afterwards. The check
    ''' can therefore only warn and return focus, because the new name has already been handed on.
    ''' For example, "AB" has length 2, so the message appears.
    ''' </summary>
    Private Sub editSupName_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles editSupName.Leave

        If DesignSurface1.SelectedObject IsNot Nothing Then
            Dim e1 As New System.Windows.Forms.KeyEventArgs(Keys.Enter)
            If editSupName.Text <> SupCoolobject(SupCool_id).name Then
                editSupName_KeyDown(sender, e1)
            End If
            Dim gname As String = editSupName.Text
            If gname.Length < 4 Then
                MsgBox("SupCool Name should not be less than 4 characters ", MsgBoxStyle.OkOnly)
                ' Focus puts the cursor back in the name box, so Leave fires again the next time
                ' the user moves away.
                editSupName.Focus()
            End If
        End If
    End Sub

    Private Sub editSupNum_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles editSupNum.Leave
        If DesignSurface1.SelectedObject IsNot Nothing Then
            Dim e1 As New System.Windows.Forms.KeyEventArgs(Keys.Enter)
            If editSupNum.Text <> SupCoolobject(SupCool_id).num Then
                editSupNum_KeyDown(sender, e1)
            End If
        End If
    End Sub

    ''' <summary>
    ''' The IsNumeric test comes first with OrElse, so non-numeric text goes straight to the Enter
    ''' handler. Otherwise the String side would be converted to a number for the comparison with
    ''' the rounded Double, and non-numeric text would raise InvalidCastException.
    ''' </summary>
    Private Sub editXDVStartX_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles editXDVStartX.Leave
        If DesignSurface1.SelectedObject IsNot Nothing Then
            Dim e1 As New System.Windows.Forms.KeyEventArgs(Keys.Enter)
            If Not IsNumeric(editXDVStartX.Text) OrElse editXDVStartX.Text <> Math.Round(SupCoolobject(SupCool_id).XDV.sx, 2) Then
                editXDVStartX_KeyDown(sender, e1)
            End If
        End If
    End Sub

    Private Sub editXDVStartZ_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles editXDVStartZ.Leave
        If DesignSurface1.SelectedObject IsNot Nothing Then
            Dim e1 As New System.Windows.Forms.KeyEventArgs(Keys.Enter)
            ' Here the text goes directly into the numeric comparison, so the box must hold a
            ' number when focus leaves it.
            If editXDVStartZ.Text <> Math.Round(SupCoolobject(SupCool_id).XDV.sz, 2) Then
                editXDVStartZ_KeyDown(sender, e1)
            End If
        End If
    End Sub

    Private Sub editXDVStartY_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles editXDVStartY.Leave
        If DesignSurface1.SelectedObject IsNot Nothing Then
            Dim e1 As New System.Windows.Forms.KeyEventArgs(Keys.Enter)
            If Not IsNumeric(editXDVStartY.Text) OrElse editXDVStartY.Text <> Math.Round(SupCoolobject(SupCool_id).XDV.sy, 2) Then
                editXDVStartY_KeyDown(sender, e1)
            End If
        End If
    End Sub

    Private Sub editXDOStartX_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles editXDOStartX.Leave
        If DesignSurface1.SelectedObject IsNot Nothing Then
            Dim e1 As New System.Windows.Forms.KeyEventArgs(Keys.Enter)
            If editXDOStartX.Text <> Math.Round(SupCoolobject(SupCool_id).XDV.sx, 2) Then
                editXDOStartX_KeyDown(sender, e1)
            End If
        End If
    End Sub

    Private Sub editXDOStartY_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles editXDOStartY.Leave
        If DesignSurface1.SelectedObject IsNot Nothing Then
            Dim e1 As New System.Windows.Forms.KeyEventArgs(Keys.Enter)
            If Not IsNumeric(editXDOStartY.Text) OrElse editXDOStartY.Text <> Math.Round(SupCoolobject(SupCool_id).XDV.sy, 2) Then
                editXDOStartY_KeyDown(sender, e1)
            End If
        End If
    End Sub

    Private Sub editXDOStartZ_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles editXDOStartZ.Leave
        If DesignSurface1.SelectedObject IsNot Nothing Then
            Dim e1 As New System.Windows.Forms.KeyEventArgs(Keys.Enter)
            If editXDOStartZ.Text <> Math.Round(SupCoolobject(SupCool_id).XDV.sz, 2) Then
                editXDOStartZ_KeyDown(sender, e1)
            End If
        End If
    End Sub

    Private Sub editSupSupTemp_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles editSupSupTemp.Leave
        If DesignSurface1.SelectedObject IsNot Nothing Then
            Dim e1 As New System.Windows.Forms.KeyEventArgs(Keys.Enter)
            ' editSupindNum picks which entry of the per-entry arrays (supTemp here; coolCap,
            ' tempDrop and flowRate below) is compared. SelectedIndex indexes the array directly,
            ' so an item must be selected.
            Dim index As Integer = editSupindNum.SelectedIndex
            If editSupSupTemp.Text <> Math.Round(SupCoolobject(SupCool_id).supTemp(index), 2) Then
                editSupSupTemp_KeyDown(sender, e1)
            End If
        End If
    End Sub

    Private Sub editSupCoolCap_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles editSupCoolCap.Leave
        If DesignSurface1.SelectedObject IsNot Nothing Then
            Dim e1 As New System.Windows.Forms.KeyEventArgs(Keys.Enter)
            Dim index As Integer = editSupindNum.SelectedIndex
            If editSupCoolCap.Text <> Math.Round(SupCoolobject(SupCool_id).coolCap(index), 2) Then
                editSupCoolCap_KeyDown(sender, e1)
            End If
        End If
    End Sub

    Private Sub editSupTempDrop_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles editSupTempDrop.Leave
        If DesignSurface1.SelectedObject IsNot Nothing Then
            Dim e1 As New System.Windows.Forms.KeyEventArgs(Keys.Enter)
            Dim index As Integer = editSupindNum.SelectedIndex
            If editSupTempDrop.Text <> Math.Round(SupCoolobject(SupCool_id).tempDrop(index), 2) Then
                editSupTempDrop_KeyDown(sender, e1)
            End If
        End If
    End Sub

    ''' <summary>
    ''' On Enter this runs the full update and then restores the editSupindNum selection saved
    ''' beforehand. The combo box is therefore back on the same entry, whatever the update did to
    ''' it.
    ''' </summary>
    Private Sub editSupFlowRate_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles editSupFlowRate.KeyDown
        If e.KeyValue = Keys.Enter Then
            If DesignSurface1.SelectedObject IsNot Nothing Then
                Dim index As Integer = editSupindNum.SelectedIndex
                updateBttn_Click(sender, e)
                editSupindNum.SelectedIndex = index
            End If
        End If
    End Sub

    Private Sub editSupFlowRate_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles editSupFlowRate.Leave
        If DesignSurface1.SelectedObject IsNot Nothing Then
            Dim e1 As New System.Windows.Forms.KeyEventArgs(Keys.Enter)
            Dim index As Integer = editSupindNum.SelectedIndex
            ' Same rule as the other per-entry boxes: a change is sent only when the text differs
            ' from the stored flow rate of the selected entry, rounded to two decimals.
            If editSupFlowRate.Text <> Math.Round(SupCoolobject(SupCool_id).flowRate(index), 2) Then
                editSupFlowRate_KeyDown(sender, e1)
            End If
        End If
    End Sub
#End Region
#Region "Grill name input Function"
    ''' <summary>
    ''' Only checks the length and triggers no update. For example, "G1" is rejected and "Grill"
    ''' passes.
    ''' </summary>
    Private Sub editgrilName_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles editgrilName.Leave
        If DesignSurface1.SelectedObject IsNot Nothing Then
            Dim e1 As New System.Windows.Forms.KeyEventArgs(Keys.Enter)
            Dim gname As String = editgrilName.Text
            If gname.Length < 4 Then
                MsgBox("Grill Name should not be less than 4 characters ", MsgBoxStyle.OkOnly)
                editgrilName.Focus()
            End If
        End If
    End Sub

    Private Sub editGrilStartX_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles editGrilStartX.Leave
        If DesignSurface1.SelectedObject IsNot Nothing Then
            Dim e1 As New System.Windows.Forms.KeyEventArgs(Keys.Enter)
        End If
    End Sub

    Private Sub editGrilStartZ_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles editGrilStartZ.Leave
        If DesignSurface1.SelectedObject IsNot Nothing Then
            Dim e1 As New System.Windows.Forms.KeyEventArgs(Keys.Enter)
        End If
    End Sub

    Private Sub editGrilLen_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles editGrilLen.Leave
        If DesignSurface1.SelectedObject IsNot Nothing Then
            Dim e1 As New System.Windows.Forms.KeyEventArgs(Keys.Enter)
        End If
    End Sub

    Private Sub editGrilWid_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles editGrilWid.Leave
        If DesignSurface1.SelectedObject IsNot Nothing Then
            Dim e1 As New System.Windows.Forms.KeyEventArgs(Keys.Enter)
        End If
    End Sub

    Private Sub editgrilperopenArea_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles editgrilperopenArea.Leave
        If DesignSurface1.SelectedObject IsNot Nothing Then
            Dim e1 As New System.Windows.Forms.KeyEventArgs(Keys.Enter)
        End If
    End Sub
#End Region

#End Region

#Region "Copy and Paste objects from copyMenu"

    ''' <summary>
    ''' Any exception from editUndo_Click is caught and discarded, so clicking the icon never shows
    ''' the user an error.
    ''' </summary>
    Private Sub editUndoIcon_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles editUndoIcon.Click
        Try
            editUndo_Click(sender, e)
        Catch ex As Exception

        End Try
    End Sub

    'This subroutine is used to copy or cut the selected object

    Private Sub copyMenu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles copyMenu.Click
        ' Without a selection nothing happens, and the previous copy state stays as it was.
        If DesignSurface1.SelectedObject IsNot Nothing Then
            ' SelectCopy keeps a reference to the selected object itself.
            SelectCopy = DesignSurface1.SelectedObject
            ' A polygon is anchored at its first vertex, pts(0), instead of at its X and Y.
            If DesignSurface1.SelectedObject.polygon = True Then
                copy_x = DesignSurface1.SelectedObject.pts(0).X
                copy_z = DesignSurface1.SelectedObject.pts(0).Y
            Else
                copy_x = DesignSurface1.SelectedObject.X
                copy_z = DesignSurface1.SelectedObject.Y
            End If
            ' SELECT2 and SELECT are the two multi-selection kinds. The three c lists are cleared
            ' first so that a new copy replaces the previous one instead of adding to it.
            If DesignSurface1.SelectedObject.Type = "SELECT2" Then
                cselectrect = mselectrect
                rect_x = cselectrect.X
                rect_z = cselectrect.Y
                cselectedobject.Clear()
                cselectobject2.Clear()
                cselectobject3.Clear()
                Dim i As Integer
                ' Items are added one at a time into the c lists, which are separate collections.
                ' Clearing the m lists later leaves these entries in place.
                For i = 0 To mselectedobject.Count - 1

                    cselectedobject.Add(mselectedobject.Item(i))

                Next i
                For i = 0 To mselectobject2.Count - 1

                    cselectobject2.Add(mselectobject2.Item(i))

                Next i
                For i = 0 To mselectobject3.Count - 1

                    cselectobject3.Add(mselectobject3.Item(i))

                Next i
            End If
            ' The SELECT branch mirrors SELECT2 but reads selectRect and the selectedObject,
            ' selectobject2 and selectobject3 lists. It does not record rect_x and rect_z.
            If DesignSurface1.SelectedObject.Type = "SELECT" Then
                cselectrect = selectRect

                cselectedobject.Clear()
                cselectobject2.Clear()
                cselectobject3.Clear()
                Dim i As Integer
                For i = 0 To selectedObject.Count - 1

                    cselectedobject.Add(selectedObject.Item(i))

                Next i
                For i = 0 To selectobject2.Count - 1

                    cselectobject2.Add(selectobject2.Item(i))

                Next i
                For i = 0 To selectobject3.Count - 1

                    cselectobject3.Add(selectobject3.Item(i))

                Next i
            End If

        End If
    End Sub
#End Region
End Class
