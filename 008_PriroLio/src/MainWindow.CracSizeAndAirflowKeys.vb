' Handles the Enter key in the crack edit fields. The length, width and height fields rebuild the
' selected crack's inlet (inl) and outlet (out) sizes and offsets. The airflow field saves the
' crack and redraws it according to the flags in ModeModule. Each size handler first calls
' updateBttn_Click and then reads crackObject(Crac_id). The layout axis comes from the shape of
' the selected graphic: a graphic wider than tall puts the openings along x, otherwise along z.
' Sizes come from Len, Wid or Hgh, chosen by FlowType and Frontflowdir. The width handler reads
' gObject without assigning it, so it depends on an earlier run of the length handler, which the
' height handler also reuses.
Partial Public Class MainWindow
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Extra gap added after each opening's length when the width handler steps openings along x;
    ''' as a Double field it starts at 0.
    ''' </summary>
    Dim Delta_x As Double
    ''' <summary>
    ''' Extra gap added after each opening's width when the width handler steps openings along z; it
    ''' also starts at 0.
    ''' </summary>
    Dim Delta_z As Double
    ''' <summary>
    ''' Selected graphic stored by the length handler; both size handlers compare its Width and
    ''' Height to choose the layout axis.
    ''' </summary>
    Dim gObject As GraphicObjects.GraphicObject

    ''' <summary>
    ''' Subtracted from the selected object's X in the airflow handler before scaling, giving the
    ''' position passed to recentCrackUpdate; Origin_y plays the same part for Y.
    ''' </summary>
    Private Origin_x As Double
    Private Origin_y As Double

    '****************************************************
    Private Sub editcracklenInput_Keydown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles editCrackLenInput.KeyDown
        'check for enter key code
        If e.KeyValue = Keys.Enter Then
            ' Without a selected object there is nothing to size, and gObject would otherwise be
            ' assigned Nothing below.
            If DesignSurface1.SelectedObject IsNot Nothing Then
                ' The update button handler runs before any size is computed, and every value read
                ' below comes from crackObject(Crac_id) after that call.
                updateBttn_Click(sender, e)
                ' A single inlet: dividing by inl.num leaves each value unchanged, and the offset
                ' loop below runs once.
                crackObject(Crac_id).inl.num = 1
                ' Kept in the field rather than a local so the width handler, which does not
                ' assign it, can read the same graphic.
                gObject = DesignSurface1.SelectedObject
                ' Width greater than Height puts the openings along x, where FlowType 0 splits the
                ' length; a square or taller graphic takes the Else branch, which splits the width
                ' and steps along z.
                If gObject.Width > gObject.Height Then
                    If crackObject(Crac_id).FlowType = 0 Then
                        ' FlowType 0 sizes the inlet from the footprint: Len and Wid are each
                        ' multiplied by 12 and divided by convertGraphLength. Example: Len 40 with
                        ' convertGraphLength 10 gives 40*12/10 = 48.
                        crackObject(Crac_id).inl.len = (crackObject(Crac_id).Len * 12 / convertGraphLength) / crackObject(Crac_id).inl.num
                        crackObject(Crac_id).inl.wid = crackObject(Crac_id).Wid * 12 / convertGraphLength
                    ElseIf crackObject(Crac_id).FlowType = 1 Then
                        ' For FlowType 1 the height replaces one side. With Frontflowdir "+X" or
                        ' "-X" it becomes the length; any other value makes it the width.
                        If crackObject(Crac_id).Frontflowdir = "+X" Or crackObject(Crac_id).Frontflowdir = "-X" Then
                            ' Hgh goes through returntofeetindex with hghUnit and is then
                            ' multiplied by 12; unlike Len and Wid, it is not divided by
                            ' convertGraphLength.
                            crackObject(Crac_id).inl.len = (returntofeetindex(crackObject(Crac_id).Hgh, crackObject(Crac_id).hghUnit) * 12) / crackObject(Crac_id).inl.num
                            crackObject(Crac_id).inl.wid = crackObject(Crac_id).Wid * 12 / convertGraphLength
                        Else
                            crackObject(Crac_id).inl.len = (crackObject(Crac_id).Len * 12 / convertGraphLength)
                            crackObject(Crac_id).inl.wid = (returntofeetindex(crackObject(Crac_id).Hgh, crackObject(Crac_id).hghUnit) * 12) / crackObject(Crac_id).inl.num
                        End If
                    End If
                    ' A separate If rather than ElseIf, but FlowType can match only one test. A
                    ' FlowType outside 0 to 2 leaves inl.len and inl.wid at their earlier values.
                    If crackObject(Crac_id).FlowType = 2 Then
                        If crackObject(Crac_id).Frontflowdir = "+X" Or crackObject(Crac_id).Frontflowdir = "-X" Then
                            ' FlowType 2 uses a third of Hgh, and the division happens before
                            ' returntofeetindex applies hghUnit.
                            crackObject(Crac_id).inl.len = (returntofeetindex(crackObject(Crac_id).Hgh / 3, crackObject(Crac_id).hghUnit) * 12) / crackObject(Crac_id).inl.num
                            crackObject(Crac_id).inl.wid = crackObject(Crac_id).Wid * 12 / convertGraphLength
                        Else
                            crackObject(Crac_id).inl.len = (crackObject(Crac_id).Len * 12 / convertGraphLength)
                            crackObject(Crac_id).inl.wid = (returntofeetindex(crackObject(Crac_id).Hgh / 3, crackObject(Crac_id).hghUnit) * 12) / crackObject(Crac_id).inl.num
                        End If
                    End If
                Else
                    ' Same cases as the branch above, except that FlowType 0 divides the width by
                    ' inl.num instead of the length, which matches the z stepping in the loop.
                    If crackObject(Crac_id).FlowType = 0 Then
                        crackObject(Crac_id).inl.len = crackObject(Crac_id).Len * 12 / convertGraphLength
                        crackObject(Crac_id).inl.wid = (crackObject(Crac_id).Wid * 12 / convertGraphLength) / crackObject(Crac_id).inl.num
                    ElseIf crackObject(Crac_id).FlowType = 1 Then
                        If crackObject(Crac_id).Frontflowdir = "+X" Or crackObject(Crac_id).Frontflowdir = "-X" Then
                            crackObject(Crac_id).inl.len = (returntofeetindex(crackObject(Crac_id).Hgh, crackObject(Crac_id).hghUnit) * 12) / crackObject(Crac_id).inl.num
                            crackObject(Crac_id).inl.wid = crackObject(Crac_id).Wid * 12 / convertGraphLength
                        Else
                            crackObject(Crac_id).inl.len = (crackObject(Crac_id).Len * 12 / convertGraphLength)
                            crackObject(Crac_id).inl.wid = (returntofeetindex(crackObject(Crac_id).Hgh, crackObject(Crac_id).hghUnit) * 12) / crackObject(Crac_id).inl.num
                        End If
                    End If
                    If crackObject(Crac_id).FlowType = 2 Then
                        If crackObject(Crac_id).Frontflowdir = "+X" Or crackObject(Crac_id).Frontflowdir = "-X" Then
                            crackObject(Crac_id).inl.len = (returntofeetindex(crackObject(Crac_id).Hgh / 3, crackObject(Crac_id).hghUnit) * 12) / crackObject(Crac_id).inl.num
                            crackObject(Crac_id).inl.wid = crackObject(Crac_id).Wid * 12 / convertGraphLength
                        Else
                            crackObject(Crac_id).inl.len = (crackObject(Crac_id).Len * 12 / convertGraphLength)
                            crackObject(Crac_id).inl.wid = (returntofeetindex(crackObject(Crac_id).Hgh / 3, crackObject(Crac_id).hghUnit) * 12) / crackObject(Crac_id).inl.num
                        End If
                    End If
                End If

                ' Sizes are stored with unit code 1, and the loop gives every offset the same
                ' code.
                crackObject(Crac_id).inl.lunit = 1
                crackObject(Crac_id).inl.wunit = 1

                ' ReDim takes an upper bound, so each array gets inl.num + 1 zeroed slots. The
                ' loop fills indices 0 to inl.num - 1, and the last slot stays 0.
                ReDim crackObject(Crac_id).inl.offx(crackObject(Crac_id).inl.num)
                ReDim crackObject(Crac_id).inl.offxu(crackObject(Crac_id).inl.num)
                ReDim crackObject(Crac_id).inl.offz(crackObject(Crac_id).inl.num)
                ReDim crackObject(Crac_id).inl.offzu(crackObject(Crac_id).inl.num)

                Dim j As Integer
                Dim offx As Double = 0
                Dim offz As Double = 0
                ' Offsets add up from 0, so each opening starts where the previous one ended along
                ' the chosen axis. With inl.num = 1 the loop runs once and stores offx(0) =
                ' offz(0) = 0.
                For j = 0 To crackObject(Crac_id).inl.num - 1
                    If gObject.Width > gObject.Height Then
                        crackObject(Crac_id).inl.offx(j) = offx
                        crackObject(Crac_id).inl.offz(j) = offz
                        crackObject(Crac_id).inl.offxu(j) = 1
                        crackObject(Crac_id).inl.offzu(j) = 1
                        offx = offx + crackObject(Crac_id).inl.len
                    Else
                        crackObject(Crac_id).inl.offx(j) = offx
                        crackObject(Crac_id).inl.offz(j) = offz
                        crackObject(Crac_id).inl.offxu(j) = 1
                        crackObject(Crac_id).inl.offzu(j) = 1
                        offz = offz + crackObject(Crac_id).inl.wid
                    End If
                Next

                ' One outlet for FlowType 0 and two for FlowType 1. Any other FlowType keeps
                ' out.num from before, and the divisions and ReDims below use that value.
                If crackObject(Crac_id).FlowType = 0 Then
                    crackObject(Crac_id).out.num = 1
                ElseIf crackObject(Crac_id).FlowType = 1 Then
                    crackObject(Crac_id).out.num = 2
                End If

                If gObject.Width > gObject.Height Then
                    ' Every FlowType except 1 sizes the outlet from Len and Wid, here splitting
                    ' the length across out.num. So FlowType 2 outlets do not use the third of Hgh
                    ' that its inlet used.
                    If crackObject(Crac_id).FlowType <> 1 Then
                        crackObject(Crac_id).out.len = (crackObject(Crac_id).Len * 12 / convertGraphLength) / crackObject(Crac_id).out.num
                        crackObject(Crac_id).out.wid = crackObject(Crac_id).Wid * 12 / convertGraphLength
                    Else
                        If crackObject(Crac_id).Frontflowdir = "+X" Or crackObject(Crac_id).Frontflowdir = "-X" Then
                            ' FlowType 1 facing +X or -X shares the height-based length between
                            ' the two outlets. Example: if returntofeetindex returns 5, out.len =
                            ' 5*12/2 = 30.
                            crackObject(Crac_id).out.len = (returntofeetindex(crackObject(Crac_id).Hgh, crackObject(Crac_id).hghUnit) * 12) / crackObject(Crac_id).out.num
                            crackObject(Crac_id).out.wid = crackObject(Crac_id).Wid * 12 / convertGraphLength
                        Else
                            ' Other directions keep the whole footprint length for each outlet and
                            ' split the height-based width instead.
                            crackObject(Crac_id).out.len = (crackObject(Crac_id).Len * 12 / convertGraphLength)
                            crackObject(Crac_id).out.wid = (returntofeetindex(crackObject(Crac_id).Hgh, crackObject(Crac_id).hghUnit) * 12) / crackObject(Crac_id).out.num
                        End If
                    End If
                Else
                    ' For a square or taller graphic, the footprint width rather than the length
                    ' is divided among the outlets.
                    If crackObject(Crac_id).FlowType <> 1 Then
                        crackObject(Crac_id).out.len = crackObject(Crac_id).Len * 12 / convertGraphLength
                        crackObject(Crac_id).out.wid = (crackObject(Crac_id).Wid * 12 / convertGraphLength) / crackObject(Crac_id).out.num
                    Else
                        If crackObject(Crac_id).Frontflowdir = "+X" Or crackObject(Crac_id).Frontflowdir = "-X" Then
                            crackObject(Crac_id).out.len = (returntofeetindex(crackObject(Crac_id).Hgh, crackObject(Crac_id).hghUnit) * 12) / crackObject(Crac_id).out.num
                            crackObject(Crac_id).out.wid = crackObject(Crac_id).Wid * 12 / convertGraphLength
                        Else
                            crackObject(Crac_id).out.len = (crackObject(Crac_id).Len * 12 / convertGraphLength)
                            crackObject(Crac_id).out.wid = (returntofeetindex(crackObject(Crac_id).Hgh, crackObject(Crac_id).hghUnit) * 12) / crackObject(Crac_id).out.num
                        End If
                    End If
                End If

                crackObject(Crac_id).out.lunit = 1
                crackObject(Crac_id).out.wunit = 1

                ' Each array gets out.num + 1 slots (three for FlowType 1), and the loop fills the
                ' first out.num of them.
                ReDim crackObject(Crac_id).out.offx(crackObject(Crac_id).out.num)
                ReDim crackObject(Crac_id).out.offxu(crackObject(Crac_id).out.num)
                ReDim crackObject(Crac_id).out.offz(crackObject(Crac_id).out.num)
                ReDim crackObject(Crac_id).out.offzu(crackObject(Crac_id).out.num)

                offx = 0
                offz = 0
                ' Example along x with out.num = 2 and out.len = 30: offx(0) = 0 and offx(1) = 30,
                ' while offz stays 0 for both.
                For j = 0 To crackObject(Crac_id).out.num - 1
                    If gObject.Width > gObject.Height Then
                        crackObject(Crac_id).out.offx(j) = offx
                        crackObject(Crac_id).out.offz(j) = offz
                        crackObject(Crac_id).out.offxu(j) = 1
                        crackObject(Crac_id).out.offzu(j) = 1
                        offx = offx + crackObject(Crac_id).out.len
                    Else
                        crackObject(Crac_id).out.offx(j) = offx
                        crackObject(Crac_id).out.offz(j) = offz
                        crackObject(Crac_id).out.offxu(j) = 1
                        crackObject(Crac_id).out.offzu(j) = 1
                        ' Along z the step is out.wid, whichever dimension was divided by out.num
                        ' above.
                        offz = offz + crackObject(Crac_id).out.wid
                    End If
                Next
                ' The vane handler runs again only when vanes are on, and only after inl and out
                ' are rebuilt, so it reads the new sizes and offsets.
                If editVaneCheck.Checked = True Then
                    editVaneCheck_CheckedChanged(sender, e)
                End If
            End If
        End If
    End Sub

    '****************************************************
    Private Sub editcrackwidInput_Keydown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles editCrackWidInput.KeyDown
        'check for enter key code
        If e.KeyValue = Keys.Enter Then
            ' Same Enter and selection guard as the length handler.
            If DesignSurface1.SelectedObject IsNot Nothing Then
                ' The update button handler runs before crackObject(Crac_id) is read, as in the
                ' length handler.
                updateBttn_Click(sender, e)
                crackObject(Crac_id).inl.num = 1
                ' gObject is not set in this handler, so the axis comes from the graphic the
                ' length handler last stored there.
                If gObject.Width > gObject.Height Then
                    ' The inlet sizing repeats the length handler: FlowType 0 uses Len and Wid, 1
                    ' uses Hgh, 2 uses a third of Hgh, and the split side follows the axis and
                    ' Frontflowdir.
                    If crackObject(Crac_id).FlowType = 0 Then
                        crackObject(Crac_id).inl.len = (crackObject(Crac_id).Len * 12 / convertGraphLength) / crackObject(Crac_id).inl.num
                        crackObject(Crac_id).inl.wid = crackObject(Crac_id).Wid * 12 / convertGraphLength
                    ElseIf crackObject(Crac_id).FlowType = 1 Then
                        If crackObject(Crac_id).Frontflowdir = "+X" Or crackObject(Crac_id).Frontflowdir = "-X" Then
                            crackObject(Crac_id).inl.len = (returntofeetindex(crackObject(Crac_id).Hgh, crackObject(Crac_id).hghUnit) * 12) / crackObject(Crac_id).inl.num
                            crackObject(Crac_id).inl.wid = crackObject(Crac_id).Wid * 12 / convertGraphLength
                        Else
                            crackObject(Crac_id).inl.len = (crackObject(Crac_id).Len * 12 / convertGraphLength)
                            crackObject(Crac_id).inl.wid = (returntofeetindex(crackObject(Crac_id).Hgh, crackObject(Crac_id).hghUnit) * 12) / crackObject(Crac_id).inl.num
                        End If
                    End If
                    If crackObject(Crac_id).FlowType = 2 Then
                        If crackObject(Crac_id).Frontflowdir = "+X" Or crackObject(Crac_id).Frontflowdir = "-X" Then
                            crackObject(Crac_id).inl.len = (returntofeetindex(crackObject(Crac_id).Hgh / 3, crackObject(Crac_id).hghUnit) * 12) / crackObject(Crac_id).inl.num
                            crackObject(Crac_id).inl.wid = crackObject(Crac_id).Wid * 12 / convertGraphLength
                        Else
                            crackObject(Crac_id).inl.len = (crackObject(Crac_id).Len * 12 / convertGraphLength)
                            crackObject(Crac_id).inl.wid = (returntofeetindex(crackObject(Crac_id).Hgh / 3, crackObject(Crac_id).hghUnit) * 12) / crackObject(Crac_id).inl.num
                        End If
                    End If
                Else
                    If crackObject(Crac_id).FlowType = 0 Then
                        crackObject(Crac_id).inl.len = crackObject(Crac_id).Len * 12 / convertGraphLength
                        crackObject(Crac_id).inl.wid = (crackObject(Crac_id).Wid * 12 / convertGraphLength) / crackObject(Crac_id).inl.num
                    ElseIf crackObject(Crac_id).FlowType = 1 Then
                        If crackObject(Crac_id).Frontflowdir = "+X" Or crackObject(Crac_id).Frontflowdir = "-X" Then
                            crackObject(Crac_id).inl.len = (returntofeetindex(crackObject(Crac_id).Hgh, crackObject(Crac_id).hghUnit) * 12) / crackObject(Crac_id).inl.num
                            crackObject(Crac_id).inl.wid = crackObject(Crac_id).Wid * 12 / convertGraphLength
                        Else
                            crackObject(Crac_id).inl.len = (crackObject(Crac_id).Len * 12 / convertGraphLength)
                            crackObject(Crac_id).inl.wid = (returntofeetindex(crackObject(Crac_id).Hgh, crackObject(Crac_id).hghUnit) * 12) / crackObject(Crac_id).inl.num
                        End If
                    End If
                    If crackObject(Crac_id).FlowType = 2 Then
                        If crackObject(Crac_id).Frontflowdir = "+X" Or crackObject(Crac_id).Frontflowdir = "-X" Then
                            crackObject(Crac_id).inl.len = (returntofeetindex(crackObject(Crac_id).Hgh / 3, crackObject(Crac_id).hghUnit) * 12) / crackObject(Crac_id).inl.num
                            crackObject(Crac_id).inl.wid = crackObject(Crac_id).Wid * 12 / convertGraphLength
                        Else
                            crackObject(Crac_id).inl.len = (crackObject(Crac_id).Len * 12 / convertGraphLength)
                            crackObject(Crac_id).inl.wid = (returntofeetindex(crackObject(Crac_id).Hgh / 3, crackObject(Crac_id).hghUnit) * 12) / crackObject(Crac_id).inl.num
                        End If
                    End If
                End If
                crackObject(Crac_id).inl.lunit = 1
                crackObject(Crac_id).inl.wunit = 1

                ' As in the length handler, each offset array gets inl.num + 1 elements, all reset
                ' to 0.
                ReDim crackObject(Crac_id).inl.offx(crackObject(Crac_id).inl.num)
                ReDim crackObject(Crac_id).inl.offxu(crackObject(Crac_id).inl.num)
                ReDim crackObject(Crac_id).inl.offz(crackObject(Crac_id).inl.num)
                ReDim crackObject(Crac_id).inl.offzu(crackObject(Crac_id).inl.num)

                Dim j As Integer
                Dim offx As Double = 0
                Dim offz As Double = 0
                ' Unlike the length handler, each step also adds the Delta_x or Delta_z gap. With
                ' inl.num = 1 the gap changes only the running total, not a stored offset.
                For j = 0 To crackObject(Crac_id).inl.num - 1
                    If gObject.Width > gObject.Height Then
                        crackObject(Crac_id).inl.offx(j) = offx
                        crackObject(Crac_id).inl.offz(j) = offz
                        crackObject(Crac_id).inl.offxu(j) = 1
                        crackObject(Crac_id).inl.offzu(j) = 1
                        offx = offx + crackObject(Crac_id).inl.len + Delta_x
                    Else
                        crackObject(Crac_id).inl.offx(j) = offx
                        crackObject(Crac_id).inl.offz(j) = offz
                        crackObject(Crac_id).inl.offxu(j) = 1
                        crackObject(Crac_id).inl.offzu(j) = 1
                        offz = offz + crackObject(Crac_id).inl.wid + Delta_z
                    End If

                Next

                ' Outlet count follows the same rule as the length handler, and any FlowType other
                ' than 0 or 1 keeps the earlier out.num.
                If crackObject(Crac_id).FlowType = 0 Then
                    crackObject(Crac_id).out.num = 1
                ElseIf crackObject(Crac_id).FlowType = 1 Then
                    crackObject(Crac_id).out.num = 2
                End If

                If gObject.Width > gObject.Height Then
                    ' Outlet sizes repeat the length handler's rules for each axis and FlowType.
                    If crackObject(Crac_id).FlowType <> 1 Then
                        crackObject(Crac_id).out.len = (crackObject(Crac_id).Len * 12 / convertGraphLength) / crackObject(Crac_id).out.num
                        crackObject(Crac_id).out.wid = crackObject(Crac_id).Wid * 12 / convertGraphLength
                    Else
                        If crackObject(Crac_id).Frontflowdir = "+X" Or crackObject(Crac_id).Frontflowdir = "-X" Then
                            crackObject(Crac_id).out.len = (returntofeetindex(crackObject(Crac_id).Hgh, crackObject(Crac_id).hghUnit) * 12) / crackObject(Crac_id).out.num
                            crackObject(Crac_id).out.wid = crackObject(Crac_id).Wid * 12 / convertGraphLength
                        Else
                            crackObject(Crac_id).out.len = (crackObject(Crac_id).Len * 12 / convertGraphLength)
                            crackObject(Crac_id).out.wid = (returntofeetindex(crackObject(Crac_id).Hgh, crackObject(Crac_id).hghUnit) * 12) / crackObject(Crac_id).out.num
                        End If
                    End If
                Else
                    If crackObject(Crac_id).FlowType <> 1 Then
                        crackObject(Crac_id).out.len = crackObject(Crac_id).Len * 12 / convertGraphLength
                        crackObject(Crac_id).out.wid = (crackObject(Crac_id).Wid * 12 / convertGraphLength) / crackObject(Crac_id).out.num
                    Else
                        If crackObject(Crac_id).Frontflowdir = "+X" Or crackObject(Crac_id).Frontflowdir = "-X" Then
                            crackObject(Crac_id).out.len = (returntofeetindex(crackObject(Crac_id).Hgh, crackObject(Crac_id).hghUnit) * 12) / crackObject(Crac_id).out.num
                            crackObject(Crac_id).out.wid = crackObject(Crac_id).Wid * 12 / convertGraphLength
                        Else
                            crackObject(Crac_id).out.len = (crackObject(Crac_id).Len * 12 / convertGraphLength)
                            crackObject(Crac_id).out.wid = (returntofeetindex(crackObject(Crac_id).Hgh, crackObject(Crac_id).hghUnit) * 12) / crackObject(Crac_id).out.num
                        End If
                    End If
                End If

                crackObject(Crac_id).out.lunit = 1
                crackObject(Crac_id).out.wunit = 1

                ' out.num + 1 zeroed slots per array, filled by the loop below up to index out.num
                ' - 1.
                ReDim crackObject(Crac_id).out.offx(crackObject(Crac_id).out.num)
                ReDim crackObject(Crac_id).out.offxu(crackObject(Crac_id).out.num)
                ReDim crackObject(Crac_id).out.offz(crackObject(Crac_id).out.num)
                ReDim crackObject(Crac_id).out.offzu(crackObject(Crac_id).out.num)

                offx = 0
                offz = 0
                ' Example along x with out.num = 2, out.len = 30 and Delta_x = 6: offx(0) = 0 and
                ' offx(1) = 36.
                For j = 0 To crackObject(Crac_id).out.num - 1
                    If gObject.Width > gObject.Height Then
                        crackObject(Crac_id).out.offx(j) = offx
                        crackObject(Crac_id).out.offz(j) = offz
                        crackObject(Crac_id).out.offxu(j) = 1
                        crackObject(Crac_id).out.offzu(j) = 1
                        offx = offx + crackObject(Crac_id).out.len + Delta_x
                    Else
                        crackObject(Crac_id).out.offx(j) = offx
                        crackObject(Crac_id).out.offz(j) = offz
                        crackObject(Crac_id).out.offxu(j) = 1
                        crackObject(Crac_id).out.offzu(j) = 1
                        offz = offz + crackObject(Crac_id).out.wid + Delta_z
                    End If
                Next
                ' Vanes are rebuilt from the new sizes only when the vane box is checked.
                If editVaneCheck.Checked = True Then
                    editVaneCheck_CheckedChanged(sender, e)
                End If
            End If
        End If
    End Sub

    '****************************************************
    Private Sub editcrackhghInput_Keydown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles editCrackHghInput.KeyDown
        'check for enter key code
        If e.KeyValue = Keys.Enter Then
            ' After its own Enter and selection checks, the length handler is called with the same
            ' key event, so the same checks pass again there.
            If DesignSurface1.SelectedObject IsNot Nothing Then
                ' The length handler updates the opening and rebuilds the inl and out sizes and
                ' offsets, which depend on Hgh for FlowType 1 and 2.
                editcracklenInput_Keydown(sender, e)
            End If
        End If
    End Sub

    '****************************************************
    Private Sub editcrackairflowInput_Keydown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles editCrackairflowInput.KeyDown
        'check for enter key code 
        If e.KeyValue = Keys.Enter Then
            ' Nothing happens without a selected object, because its X and Y supply the position
            ' used below.
            If DesignSurface1.SelectedObject IsNot Nothing Then

                ' Position of the selected graphic relative to the stored origin, scaled by
                ' convertGraphLength. It is taken before any branch, so every update path uses it.
                ' Example: X 250, Origin_x 50 and convertGraphLength 10 give tx = 20.
                Dim tx As Double = (DesignSurface1.SelectedObject.X - Me.Origin_x) / convertGraphLength
                Dim ty As Double = (DesignSurface1.SelectedObject.Y - Me.Origin_y) / convertGraphLength

                ' Flag combinations: dis_mode1 = 0 with dis_mode2 = 0 updates at once; dis_mode1 =
                ' 0 with any other dis_mode2 asks about saving first; dis_mode1 = 1 updates in the
                ' block further down.
                If ModeModule.dis_mode1 = 0 Then
                    If ModeModule.dis_mode2 = 0 Then
                        ' SaveTheScratch runs before the thermostat check, so it runs even when
                        ' the entry is then rejected.
                        SaveTheScratch()

                        ' On a rejected thermostat entry, the text box and unit list get back the
                        ' values stored on the crack, and the handler stops before any graphic is
                        ' removed.
                        If Not checkForTstat(editthermotemp.Text) Then
                            Dim tmpDouble As Double = crackObject(Crac_id).thermoStat
                            Dim tmpInt As Integer = crackObject(Crac_id).thermoStatUnit
                            MsgBox("The Thermostat Temperature value can not be specified to be less than or equal to 0.", MsgBoxStyle.Information, "CoolSim")
                            editthermotemp.Text = tmpDouble
                            editthermotempUnit.SelectedIndex = tmpInt
                            Return
                        End If

                        ' The crack's statObject, dirObject, recObject and makeText are each
                        ' removed from the surface only when set, and then recentCrackUpdate gets
                        ' tx and ty.
                        If Not (crackObject(Crac_id).statObject Is Nothing) Then
                            DesignSurface1.DeleteObject(crackObject(Crac_id).statObject)
                        End If

                        If Not (crackObject(Crac_id).dirObject Is Nothing) Then
                            DesignSurface1.DeleteObject(crackObject(Crac_id).dirObject)
                        End If

                        If Not (crackObject(Crac_id).recObject Is Nothing) Then
                            DesignSurface1.DeleteObject(crackObject(Crac_id).recObject)
                        End If

                        If Not (crackObject(Crac_id).makeText Is Nothing) Then
                            DesignSurface1.DeleteObject(crackObject(Crac_id).makeText)
                        End If
                        recentCrackUpdate(tx, ty)
                        ' Return keeps this path from also running the dis_mode1 = 1 block below.
                        Return
                    Else
                        Dim result As Integer
                        ' MsgBox returns a MsgBoxResult. Any answer other than Ok, including
                        ' closing the box, takes the Else branch.
                        result = MsgBox("The model is modified, do you want to save the new model?", MsgBoxStyle.OkCancel, "CoolSim")
                        If result = MsgBoxResult.Ok Then
                            ' The Ok path does the same save, thermostat check, graphic removal
                            ' and update as the direct path before offering Save As.
                            SaveTheScratch()

                            If Not checkForTstat(editthermotemp.Text) Then
                                Dim tmpDouble As Double = crackObject(Crac_id).thermoStat
                                Dim tmpInt As Integer = crackObject(Crac_id).thermoStatUnit
                                MsgBox("The Thermostat Temperature value can not be specified to be less than or equal to 0.", MsgBoxStyle.Information, "CoolSim")
                                editthermotemp.Text = tmpDouble
                                editthermotempUnit.SelectedIndex = tmpInt
                                Return
                            End If

                            If Not (crackObject(Crac_id).statObject Is Nothing) Then
                                DesignSurface1.DeleteObject(crackObject(Crac_id).statObject)
                            End If

                            If Not (crackObject(Crac_id).dirObject Is Nothing) Then
                                DesignSurface1.DeleteObject(crackObject(Crac_id).dirObject)
                            End If

                            If Not (crackObject(Crac_id).recObject Is Nothing) Then
                                DesignSurface1.DeleteObject(crackObject(Crac_id).recObject)
                            End If

                            If Not (crackObject(Crac_id).makeText Is Nothing) Then
                                DesignSurface1.DeleteObject(crackObject(Crac_id).makeText)
                            End If
                            recentCrackUpdate(tx, ty)

                            ' Both flags are set before Save As runs, and they stay at dis_mode2 =
                            ' 2 and dis_mode1 = 1 unless fname changes.
                            ModeModule.dis_mode2 = 2
                            ModeModule.dis_mode1 = 1
                            ' fname is read before and after saveAsMenu_Click to tell whether a
                            ' new file name was chosen.
                            Dim SimName1 As String = fname
                            ' The selection is cleared while Save As runs; afterwards the room
                            ' graphic is selected and the edit panel hidden.
                            DesignSurface1.SelectedObject = Nothing
                            saveAsMenu_Click(sender, e)
                            DesignSurface1.SelectedObject = roomGraphicobject
                            editPanel.Visible = False

                            Dim SimName2 As String = fname
                            ' A changed name resets both flags to 0 and clears SimName and SimLoc.
                            If SimName1 <> SimName2 Then
                                ModeModule.dis_mode2 = 0
                                ModeModule.dis_mode1 = 0
                                SimName = ""
                                SimLoc = ""
                            End If
                        Else
                            ' Declining returns the editor to the room. The room graphic is
                            ' selected, the crack tabs are hidden, the room tabs are shown and
                            ' refreshed, dis_mode2 becomes 1, and the handler exits.
                            DesignSurface1.SelectedObject = roomGraphicobject
                            editCrackTabControl.Visible = False
                            editRoomTabControl.Visible = True
                            editroomupdate()
                            ModeModule.dis_mode2 = 1
                            Exit Sub
                        End If
                    End If
                End If
                ' Also reached in the same call after the Ok path when fname did not change,
                ' because that path leaves dis_mode1 = 1. The save, check, removal and
                ' recentCrackUpdate then run a second time.
                If ModeModule.dis_mode1 = 1 Then
                    SaveTheScratch()

                    ' A rejected thermostat entry again restores the stored value and unit and
                    ' stops before any graphic is removed.
                    If Not checkForTstat(editthermotemp.Text) Then
                        Dim tmpDouble As Double = crackObject(Crac_id).thermoStat
                        Dim tmpInt As Integer = crackObject(Crac_id).thermoStatUnit
                        MsgBox("The Thermostat Temperature value can not be specified to be less than or equal to 0.", MsgBoxStyle.Information, "CoolSim")
                        editthermotemp.Text = tmpDouble
                        editthermotempUnit.SelectedIndex = tmpInt
                        Return
                    End If

                    If Not (crackObject(Crac_id).statObject Is Nothing) Then
                        DesignSurface1.DeleteObject(crackObject(Crac_id).statObject)
                    End If

                    If Not (crackObject(Crac_id).dirObject Is Nothing) Then
                        DesignSurface1.DeleteObject(crackObject(Crac_id).dirObject)
                    End If

                    If Not (crackObject(Crac_id).recObject Is Nothing) Then
                        DesignSurface1.DeleteObject(crackObject(Crac_id).recObject)
                    End If

                    If Not (crackObject(Crac_id).makeText Is Nothing) Then
                        DesignSurface1.DeleteObject(crackObject(Crac_id).makeText)
                    End If
                    ' The crack graphics are removed first, and then recentCrackUpdate gets the
                    ' position computed at the top of the handler.
                    recentCrackUpdate(tx, ty)
                End If

            End If
        End If
    End Sub

End Class
