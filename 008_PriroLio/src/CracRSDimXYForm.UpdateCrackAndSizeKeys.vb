' Validates and commits the size and offset entries of the inlet and outlet openings on a CRAC
' dialog, where each value is a text box paired with a unit combo. The keydown handlers here act
' only on Enter. On success they store the typed number and unit index in form fields and set
' update_crack to True. On failure they show a message, restore the box and combo from the stored
' fields and set update_crack to False. updateInletCrack and updateOutletCrack replay those
' handlers with a synthetic Enter key in a fixed order (length, width, then x and z per opening up
' to inlet_num or outlet_num) and stop at the first one that leaves update_crack False. Values
' committed before a failure stay committed, and the outlet offset checks read the already stored
' size and opposite offset, so the call order matters.
Partial Public Class CracRSDimXYForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns True only when every handler in the chain leaves update_crack True. Any failure, or
    ''' an inlet_num outside 1 to 6, falls through to End Function, which returns the Boolean
    ''' default False. A False result undoes nothing: if the width fails, the length just accepted
    ''' stays in inlet_len.
    ''' </summary>
    Public Function updateInletCrack() As Boolean
        Dim i As Integer
        Dim e As KeyEventArgs
        Dim o As Object

        ' inlet_num decides how many numbered offset pairs are checked. With 3 the chain is
        ' length, width, x1, z1, x2, z2, x3, z3, which is eight handler calls in all.
        i = inlet_num
        ' A synthetic Enter key satisfies the handlers' e.KeyValue = Keys.Enter guard, so the same
        ' validation that runs on typed input runs here, message boxes included.
        e = New KeyEventArgs(Keys.Enter)
        ' inletLen_keydown and inletwid_keydown never read sender, so a bare object is enough to
        ' fill the parameter.
        o = New Object()

        ' update_crack is read right after each call. That is reliable for the size handlers
        ' because every Enter path through them assigns it, so a True left over from an earlier
        ' step cannot leak through.
        Call Me.inletLen_keydown(o, e)
        If Me.update_crack = True Then
            Call Me.inletwid_keydown(o, e)
            If Me.update_crack = True Then
                ' Cases 1 to 6 differ only in how many x/z pairs they walk, always x before z and
                ' pair 1 first. With no Case Else, a count of 0 or above 6 ends in False even
                ' though length and width were already stored.
                Select Case i
                    Case 1
                        Call Me.inletoffx1_keydown(o, e)
                        If Me.update_crack = True Then
                            Call Me.inletoffz1_keydown(o, e)
                            If Me.update_crack = True Then
                                ' This is the only True exit for a single inlet. If z1 fails,
                                ' control drops out of every If and out of the Select to End
                                ' Function, returning False.
                                Return True
                            End If
                        End If
                    ' Two inlets call four offset handlers after the size. The first rejection
                    ' stops the chain, so later boxes keep their typed text unvalidated and
                    ' unstored.
                    Case 2
                        Call Me.inletoffx1_keydown(o, e)
                        If Me.update_crack = True Then
                            Call Me.inletoffz1_keydown(o, e)
                            If Me.update_crack = True Then
                                Call Me.inletoffx2_keydown(o, e)
                                If Me.update_crack = True Then
                                    Call Me.inletoffz2_keydown(o, e)
                                    If Me.update_crack = True Then
                                        Return True
                                    End If
                                End If
                            End If
                        End If
                    Case 3
                        Call Me.inletoffx1_keydown(o, e)
                        If Me.update_crack = True Then
                            Call Me.inletoffz1_keydown(o, e)
                            If Me.update_crack = True Then
                                Call Me.inletoffx2_keydown(o, e)
                                If Me.update_crack = True Then
                                    Call Me.inletoffz2_keydown(o, e)
                                    If Me.update_crack = True Then
                                        Call Me.inletoffx3_keydown(o, e)
                                        If Me.update_crack = True Then
                                            Call Me.inletoffz3_keydown(o, e)
                                            If Me.update_crack = True Then
                                                Return True
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    ' Each extra inlet adds one more nesting level with the same x-then-z pair.
                    ' Case 4 therefore runs ten handler calls when nothing fails.
                    Case 4
                        Call Me.inletoffx1_keydown(o, e)
                        If Me.update_crack = True Then
                            Call Me.inletoffz1_keydown(o, e)
                            If Me.update_crack = True Then
                                Call Me.inletoffx2_keydown(o, e)
                                If Me.update_crack = True Then
                                    Call Me.inletoffz2_keydown(o, e)
                                    If Me.update_crack = True Then
                                        Call Me.inletoffx3_keydown(o, e)
                                        If Me.update_crack = True Then
                                            Call Me.inletoffz3_keydown(o, e)
                                            If Me.update_crack = True Then
                                                Call Me.inletoffx4_keydown(o, e)
                                                If Me.update_crack = True Then
                                                    Call Me.inletoffz4_keydown(o, e)
                                                    If Me.update_crack = True Then
                                                        Return True
                                                    End If
                                                End If
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    Case 5
                        Call Me.inletoffx1_keydown(o, e)
                        If Me.update_crack = True Then
                            Call Me.inletoffz1_keydown(o, e)
                            If Me.update_crack = True Then
                                Call Me.inletoffx2_keydown(o, e)
                                If Me.update_crack = True Then
                                    Call Me.inletoffz2_keydown(o, e)
                                    If Me.update_crack = True Then
                                        Call Me.inletoffx3_keydown(o, e)
                                        If Me.update_crack = True Then
                                            Call Me.inletoffz3_keydown(o, e)
                                            If Me.update_crack = True Then
                                                Call Me.inletoffx4_keydown(o, e)
                                                If Me.update_crack = True Then
                                                    Call Me.inletoffz4_keydown(o, e)
                                                    If Me.update_crack = True Then
                                                        Call Me.inletoffx5_keydown(o, e)
                                                        If Me.update_crack = True Then
                                                            Call Me.inletoffz5_keydown(o, e)
                                                            If Me.update_crack = True Then
                                                                Return True
                                                            End If
                                                        End If
                                                    End If
                                                End If
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    ' Six is the largest count handled. Its chain is fourteen calls: length, width
                    ' and twelve offsets.
                    Case 6
                        Call Me.inletoffx1_keydown(o, e)
                        If Me.update_crack = True Then
                            Call Me.inletoffz1_keydown(o, e)
                            If Me.update_crack = True Then
                                Call Me.inletoffx2_keydown(o, e)
                                If Me.update_crack = True Then
                                    Call Me.inletoffz2_keydown(o, e)
                                    If Me.update_crack = True Then
                                        Call Me.inletoffx3_keydown(o, e)
                                        If Me.update_crack = True Then
                                            Call Me.inletoffz3_keydown(o, e)
                                            If Me.update_crack = True Then
                                                Call Me.inletoffx4_keydown(o, e)
                                                If Me.update_crack = True Then
                                                    Call Me.inletoffz4_keydown(o, e)
                                                    If Me.update_crack = True Then
                                                        Call Me.inletoffx5_keydown(o, e)
                                                        If Me.update_crack = True Then
                                                            Call Me.inletoffz5_keydown(o, e)
                                                            If Me.update_crack = True Then
                                                                Call Me.inletoffx6_keydown(o, e)
                                                                If Me.update_crack = True Then
                                                                    Call Me.inletoffz6_keydown(o, e)
                                                                    If Me.update_crack = True Then
                                                                        Return True
                                                                    End If
                                                                End If
                                                            End If
                                                        End If
                                                    End If
                                                End If
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        End If
                End Select
            End If
        End If
    End Function
    ''' <summary>
    ''' Mirrors updateInletCrack for the supply side, driven by outlet_num and the outlet fields.
    ''' Order has a concrete dependency here: the outlet offset handlers build their test rectangle
    ''' from outlet_len, outlet_wid and the stored opposite offset. The length and width calls must
    ''' therefore commit first, or the offsets would be tested against the previous size.
    ''' </summary>
    Public Function updateOutletCrack() As Boolean
        Dim i As Integer
        Dim e As KeyEventArgs
        Dim o As Object

        i = outlet_num
        e = New KeyEventArgs(Keys.Enter)
        o = New Object()

        ' If the length is rejected, one message appears and nothing else runs, so the width and
        ' offset boxes keep whatever the user typed.
        Call Me.outletLen_keydown(o, e)
        If Me.update_crack = True Then
            Call Me.outletwid_keydown(o, e)
            If Me.update_crack = True Then
                Select Case i
                    Case 1
                        ' outletoffx1 is tested with the z offset already stored in
                        ' outlet_offz(0), not the value now in the z box, which only enters on the
                        ' next call. For example, moving an outlet from (0,0) to (10,10) first
                        ' tests (10,0), and that intermediate position can be rejected even if the
                        ' final one would fit.
                        Call Me.outletoffx1_keydown(o, e)
                        If Me.update_crack = True Then
                            Call Me.outletoffz1_keydown(o, e)
                            If Me.update_crack = True Then
                                Return True
                            End If
                        End If
                    ' Same pattern with two supply openings, slots 0 and 1, and four offset calls
                    ' after the size.
                    Case 2
                        Call Me.outletoffx1_keydown(o, e)
                        If Me.update_crack = True Then
                            Call Me.outletoffz1_keydown(o, e)
                            If Me.update_crack = True Then
                                Call Me.outletoffx2_keydown(o, e)
                                If Me.update_crack = True Then
                                    Call Me.outletoffz2_keydown(o, e)
                                    If Me.update_crack = True Then
                                        Return True
                                    End If
                                End If
                            End If
                        End If
                    Case 3
                        Call Me.outletoffx1_keydown(o, e)
                        If Me.update_crack = True Then
                            Call Me.outletoffz1_keydown(o, e)
                            If Me.update_crack = True Then
                                Call Me.outletoffx2_keydown(o, e)
                                If Me.update_crack = True Then
                                    Call Me.outletoffz2_keydown(o, e)
                                    If Me.update_crack = True Then
                                        Call Me.outletoffx3_keydown(o, e)
                                        If Me.update_crack = True Then
                                            Call Me.outletoffz3_keydown(o, e)
                                            If Me.update_crack = True Then
                                                Return True
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    ' Four openings run ten calls on success. A False from any of them returns
                    ' False with every earlier value kept.
                    Case 4
                        Call Me.outletoffx1_keydown(o, e)
                        If Me.update_crack = True Then
                            Call Me.outletoffz1_keydown(o, e)
                            If Me.update_crack = True Then
                                Call Me.outletoffx2_keydown(o, e)
                                If Me.update_crack = True Then
                                    Call Me.outletoffz2_keydown(o, e)
                                    If Me.update_crack = True Then
                                        Call Me.outletoffx3_keydown(o, e)
                                        If Me.update_crack = True Then
                                            Call Me.outletoffz3_keydown(o, e)
                                            If Me.update_crack = True Then
                                                Call Me.outletoffx4_keydown(o, e)
                                                If Me.update_crack = True Then
                                                    Call Me.outletoffz4_keydown(o, e)
                                                    If Me.update_crack = True Then
                                                        Return True
                                                    End If
                                                End If
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    Case 5
                        Call Me.outletoffx1_keydown(o, e)
                        If Me.update_crack = True Then
                            Call Me.outletoffz1_keydown(o, e)
                            If Me.update_crack = True Then
                                Call Me.outletoffx2_keydown(o, e)
                                If Me.update_crack = True Then
                                    Call Me.outletoffz2_keydown(o, e)
                                    If Me.update_crack = True Then
                                        Call Me.outletoffx3_keydown(o, e)
                                        If Me.update_crack = True Then
                                            Call Me.outletoffz3_keydown(o, e)
                                            If Me.update_crack = True Then
                                                Call Me.outletoffx4_keydown(o, e)
                                                If Me.update_crack = True Then
                                                    Call Me.outletoffz4_keydown(o, e)
                                                    If Me.update_crack = True Then
                                                        Call Me.outletoffx5_keydown(o, e)
                                                        If Me.update_crack = True Then
                                                            Call Me.outletoffz5_keydown(o, e)
                                                            If Me.update_crack = True Then
                                                                Return True
                                                            End If
                                                        End If
                                                    End If
                                                End If
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    ' Six is the largest supply count handled. Any other outlet_num skips the
                    ' offsets entirely and returns False after storing length and width.
                    Case 6
                        Call Me.outletoffx1_keydown(o, e)
                        If Me.update_crack = True Then
                            Call Me.outletoffz1_keydown(o, e)
                            If Me.update_crack = True Then
                                Call Me.outletoffx2_keydown(o, e)
                                If Me.update_crack = True Then
                                    Call Me.outletoffz2_keydown(o, e)
                                    If Me.update_crack = True Then
                                        Call Me.outletoffx3_keydown(o, e)
                                        If Me.update_crack = True Then
                                            Call Me.outletoffz3_keydown(o, e)
                                            If Me.update_crack = True Then
                                                Call Me.outletoffx4_keydown(o, e)
                                                If Me.update_crack = True Then
                                                    Call Me.outletoffz4_keydown(o, e)
                                                    If Me.update_crack = True Then
                                                        Call Me.outletoffx5_keydown(o, e)
                                                        If Me.update_crack = True Then
                                                            Call Me.outletoffz5_keydown(o, e)
                                                            If Me.update_crack = True Then
                                                                Call Me.outletoffx6_keydown(o, e)
                                                                If Me.update_crack = True Then
                                                                    Call Me.outletoffz6_keydown(o, e)
                                                                    If Me.update_crack = True Then
                                                                        Return True
                                                                    End If
                                                                End If
                                                            End If
                                                        End If
                                                    End If
                                                End If
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        End If
                End Select
            End If
        End If
    End Function
    ''' <summary>
    ''' Setting DialogResult closes a form shown with ShowDialog and reports Cancel to the caller.
    ''' Values already committed by the keydown handlers are not rolled back here.
    ''' </summary>
    Private Sub cancelBttn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cancelBttn.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
    End Sub
#Region "Inlet Dimension"
    ''' <summary>
    ''' Validates the inlet length on Enter. The old value and unit are captured before anything
    ''' changes so that both failure branches can put the box and its unit combo back as they were.
    ''' </summary>
    Private Sub inletLen_keydown(sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        If e.KeyValue = Keys.Enter Then
            Dim old_len As Double
            Dim old_unit As Integer

            old_len = inlet_len
            old_unit = inlet_lunit

            ' OrElse short-circuits, so CDbl never runs on non-numeric text. Zero and negatives
            ' are refused, so a stored length is always strictly positive.
            If Not IsNumeric(inletLen.Text) OrElse CDbl(inletLen.Text) <= 0 Then
                MsgBox("Invalid Input")
                ' Assigning the Double back to Text relies on implicit conversion. The unit combo
                ' is reset as well so the text and unit stay a matching pair.
                inletLen.Text = old_len
                inletLenunit.SelectedIndex = old_unit
                update_crack = False
            Else
                Dim temp_return As Double
                temp_return = CDbl(inletLen.Text)

                ' The limit test uses the value returned by returntoInch for the selected unit
                ' index, so max_inlet_len is on that scale, not on the raw typed number.
                temp_return = returntoInch(temp_return, inletLenunit.SelectedIndex)
                'if the return is going out, intersects with other
                If temp_return > max_inlet_len + 0.000001 Then
                    ' The 0.000001 slack lets a value equal to the limit pass despite rounding in
                    ' the conversion. With max_inlet_len at 24, a converted 24.0000004 is
                    ' accepted, while 24.001 lands here.
                    MsgBox("Return intersects with other returns or is going out of CRAC.", MsgBoxStyle.Information, "CoolSim")
                    inletLen.Text = old_len
                    inletLenunit.SelectedIndex = old_unit
                    update_crack = False
                    ' Exit Sub skips the store below, leaving inlet_len and inlet_lunit unchanged.
                    Exit Sub
                End If
                ' The stored value is the number as typed plus its unit index, not the converted
                ' value. Readers must convert again with the unit, as the outlet offset code does
                ' with returntoInch(outlet_len, outlet_lunit).
                inlet_len = CDbl(inletLen.Text)
                inlet_lunit = inletLenunit.SelectedIndex
                ' Set only after both fields are written, so True means the stored pair matches
                ' the box.
                update_crack = True
            End If
        End If
    End Sub
    ''' <summary>
    ''' Same pattern as inletLen_keydown for the width: a positive number, converted with its unit,
    ''' compared against max_inlet_wid with the same slack and the same rollback.
    ''' </summary>
    Private Sub inletwid_keydown(sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        If e.KeyValue = Keys.Enter Then
            Dim old_wid As Double
            Dim old_unit As Integer

            old_wid = inlet_wid
            old_unit = inlet_wunit

            If Not IsNumeric(inletWid.Text) OrElse CDbl(inletWid.Text) <= 0 Then
                MsgBox("Invalid Input")
                inletWid.Text = old_wid
                inletwidUnit.SelectedIndex = old_unit
                update_crack = False
            Else
                Dim temp_return As Double
                temp_return = CDbl(inletWid.Text)

                temp_return = returntoInch(temp_return, inletwidUnit.SelectedIndex)
                'if the return is going out, intersects with other
                If temp_return > max_inlet_wid + 0.000001 Then
                    ' On rejection inletWid and inletwidUnit are restored from inlet_wid and
                    ' inlet_wunit, so the box shows the last accepted width again.
                    MsgBox("Return intersects with other returns or is going out of CRAC.", MsgBoxStyle.Information, "CoolSim")
                    inletWid.Text = old_wid
                    inletwidUnit.SelectedIndex = old_unit
                    update_crack = False
                    Exit Sub
                End If
                inlet_wid = CDbl(inletWid.Text)
                inlet_wunit = inletwidUnit.SelectedIndex
                update_crack = True
            End If
        End If
    End Sub

#End Region

#Region "Outlet"
    ''' <summary>
    ''' Supply counterpart of inletLen_keydown: a positive number, passed through returntoInch with
    ''' the selected unit, compared with max_outlet_len plus 0.000001.
    ''' </summary>
    Private Sub outletLen_keydown(sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        If e.KeyValue = Keys.Enter Then
            Dim old_len As Double
            Dim old_unit As Integer

            old_len = outlet_len
            old_unit = outlet_lunit

            If Not IsNumeric(outletLen.Text) OrElse CDbl(outletLen.Text) <= 0 Then
                MsgBox("Invalid Input")
                outletLen.Text = old_len
                outletLenUnit.SelectedIndex = old_unit
                update_crack = False
            Else
                Dim temp_supply As Double
                temp_supply = CDbl(outletLen.Text)

                temp_supply = returntoInch(temp_supply, outletLenUnit.SelectedIndex)
                'if the supply is going out, intersects with other
                If temp_supply > max_outlet_len + 0.000001 Then
                    MsgBox("Supply intersects with other supplies or is going out of CRAC.", MsgBoxStyle.Information, "CoolSim")
                    outletLen.Text = old_len
                    outletLenUnit.SelectedIndex = old_unit
                    update_crack = False
                    Exit Sub
                End If
                ' Storing here changes the rectangle size used by every later outlet offset check.
                ' Offsets accepted earlier are not re-tested by this handler against the new
                ' length.
                outlet_len = CDbl(outletLen.Text)
                outlet_lunit = outletLenUnit.SelectedIndex
                update_crack = True
            End If
        End If
    End Sub
    ''' <summary>
    ''' Width check for the supply opening, following outletLen_keydown step for step but against
    ''' max_outlet_wid.
    ''' </summary>
    Private Sub outletwid_keydown(sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        If e.KeyValue = Keys.Enter Then
            Dim old_wid As Double
            Dim old_unit As Integer

            old_wid = outlet_wid
            old_unit = outlet_wunit

            If Not IsNumeric(outletWid.Text) OrElse CDbl(outletWid.Text) <= 0 Then
                MsgBox("Invalid Input")
                outletWid.Text = old_wid
                outletWidUnit.SelectedIndex = old_unit
                update_crack = False
            Else
                Dim temp_supply As Double
                temp_supply = CDbl(outletWid.Text)

                temp_supply = returntoInch(temp_supply, outletWidUnit.SelectedIndex)
                'if the supply is going out, intersects with other
                If temp_supply > max_outlet_wid + 0.000001 Then
                    MsgBox("Supply intersects with other supplies or is going out of CRAC.", MsgBoxStyle.Information, "CoolSim")
                    outletWid.Text = old_wid
                    outletWidUnit.SelectedIndex = old_unit
                    update_crack = False
                    Exit Sub
                End If
                ' outlet_wid becomes the RectangleF height in the offset checks, so in those
                ' rectangles it runs along the z offset axis.
                outlet_wid = CDbl(outletWid.Text)
                outlet_wunit = outletWidUnit.SelectedIndex
                update_crack = True
            End If
        End If
    End Sub
    ''' <summary>
    ''' Validates the x offset of the first outlet, array slot 0. Zero is allowed, unlike length and
    ''' width, because only values below 0 are refused.
    ''' </summary>
    Private Sub outletoffx1_keydown(sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        If e.KeyValue = Keys.Enter Then
            Dim old_xoff As Double
            Dim old_unit As Integer

            old_xoff = outlet_offx(0)
            old_unit = outlet_offxu(0)

            If Not IsNumeric(outletOffX1.Text) OrElse CDbl(outletOffX1.Text) < 0 Then
                MsgBox("Invalid Input")
                outletOffX1.Text = old_xoff
                outletOffX1unit.SelectedIndex = old_unit
                update_crack = False
            Else
                ' The candidate footprint is a RectangleF taking x, y, width and height: the new x
                ' offset, the stored z offset, outlet_len and outlet_wid, each passed through
                ' returntoInch with its own unit index so all four share one scale. For example, x
                ' 12, z 6, length 20 and width 8 in converted units give the rectangle from (12,6)
                ' to (32,14).
                Dim temp_path As New Drawing2D.GraphicsPath
                temp_path.Reset()
                temp_path.AddRectangle(New RectangleF(returntoInch(CDbl(outletOffX1.Text), outletOffX1unit.SelectedIndex), returntoInch(outlet_offz(0), outlet_offzu(0)), returntoInch(outlet_len, outlet_lunit), returntoInch(outlet_wid, outlet_wunit)))
                Dim temp_region As New Region(temp_path)
                ' The path is needed only to build the region, so it is disposed right away. The
                ' region is disposed after the check on both branches.
                temp_path.Dispose()

                ' intersect_outlet receives the region and slot index 0. Only a False result lets
                ' the typed x and its unit be written to outlet_offx(0) and outlet_offxu(0).
                If intersect_outlet(temp_region, 0) = False Then
                    outlet_offx(0) = CDbl(outletOffX1.Text)
                    outlet_offxu(0) = outletOffX1unit.SelectedIndex
                    update_crack = True
                Else
                    MsgBox("Supply intersects with other supplies or is going out of CRAC.", MsgBoxStyle.Information, "CoolSim")
                    ' Rejection leaves outlet_offx(0) untouched and puts the box and unit combo
                    ' back to the stored value.
                    outletOffX1.Text = old_xoff
                    outletOffX1unit.SelectedIndex = old_unit
                    update_crack = False
                End If
                temp_region.Dispose()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Same check for slot 1. The index must match across outlet_offx, outlet_offxu, outlet_offz,
    ''' outlet_offzu and the intersect_outlet argument, or the rectangle would mix another outlet's
    ''' z with this x.
    ''' </summary>
    Private Sub outletoffx2_keydown(sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        If e.KeyValue = Keys.Enter Then
            Dim old_xoff As Double
            Dim old_unit As Integer

            old_xoff = outlet_offx(1)
            old_unit = outlet_offxu(1)

            If Not IsNumeric(outletOffX2.Text) OrElse CDbl(outletOffX2.Text) < 0 Then
                MsgBox("Invalid Input")
                outletOffX2.Text = old_xoff
                outletOffX2unit.SelectedIndex = old_unit
                update_crack = False
            Else
                Dim temp_path As New Drawing2D.GraphicsPath
                temp_path.Reset()
                ' The x comes from the box while z, length and width come from stored fields, so
                ' only this one coordinate is new in the tested rectangle.
                temp_path.AddRectangle(New RectangleF(returntoInch(CDbl(outletOffX2.Text), outletOffX2unit.SelectedIndex), returntoInch(outlet_offz(1), outlet_offzu(1)), returntoInch(outlet_len, outlet_lunit), returntoInch(outlet_wid, outlet_wunit)))
                Dim temp_region As New Region(temp_path)
                temp_path.Dispose()

                If intersect_outlet(temp_region, 1) = False Then
                    outlet_offx(1) = CDbl(outletOffX2.Text)
                    outlet_offxu(1) = outletOffX2unit.SelectedIndex
                    update_crack = True
                Else
                    MsgBox("Supply intersects with other supplies or is going out of CRAC.", MsgBoxStyle.Information, "CoolSim")
                    outletOffX2.Text = old_xoff
                    outletOffX2unit.SelectedIndex = old_unit
                    update_crack = False
                End If
                temp_region.Dispose()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Slot 2, the third outlet, checked the same way. It is reached from updateOutletCrack only
    ''' when outlet_num is 3 or more.
    ''' </summary>
    Private Sub outletoffx3_keydown(sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        If e.KeyValue = Keys.Enter Then
            Dim old_xoff As Double
            Dim old_unit As Integer

            old_xoff = outlet_offx(2)
            old_unit = outlet_offxu(2)

            If Not IsNumeric(outletOffX3.Text) OrElse CDbl(outletOffX3.Text) < 0 Then
                MsgBox("Invalid Input")
                outletOffX3.Text = old_xoff
                outletOffX3unit.SelectedIndex = old_unit
                update_crack = False
            Else
                Dim temp_path As New Drawing2D.GraphicsPath
                temp_path.Reset()
                temp_path.AddRectangle(New RectangleF(returntoInch(CDbl(outletOffX3.Text), outletOffX3unit.SelectedIndex), returntoInch(outlet_offz(2), outlet_offzu(2)), returntoInch(outlet_len, outlet_lunit), returntoInch(outlet_wid, outlet_wunit)))
                Dim temp_region As New Region(temp_path)
                temp_path.Dispose()

                ' Passing 2 as the index lets intersect_outlet tell which slot the candidate
                ' belongs to. A False result stores the typed x and unit for slot 2.
                If intersect_outlet(temp_region, 2) = False Then
                    outlet_offx(2) = CDbl(outletOffX3.Text)
                    outlet_offxu(2) = outletOffX3unit.SelectedIndex
                    update_crack = True
                Else
                    MsgBox("Supply intersects with other supplies or is going out of CRAC.", MsgBoxStyle.Information, "CoolSim")
                    outletOffX3.Text = old_xoff
                    outletOffX3unit.SelectedIndex = old_unit
                    update_crack = False
                End If
                temp_region.Dispose()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Slot 3, the fourth outlet, with the same validation, rectangle, intersect test and rollback
    ''' as the other x offset handlers.
    ''' </summary>
    Private Sub outletoffx4_keydown(sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        If e.KeyValue = Keys.Enter Then
            Dim old_xoff As Double
            Dim old_unit As Integer

            old_xoff = outlet_offx(3)
            old_unit = outlet_offxu(3)

            If Not IsNumeric(outletOffX4.Text) OrElse CDbl(outletOffX4.Text) < 0 Then
                MsgBox("Invalid Input")
                outletOffX4.Text = old_xoff
                outletOffX4unit.SelectedIndex = old_unit
                update_crack = False
            Else
                Dim temp_path As New Drawing2D.GraphicsPath
                temp_path.Reset()
                temp_path.AddRectangle(New RectangleF(returntoInch(CDbl(outletOffX4.Text), outletOffX4unit.SelectedIndex), returntoInch(outlet_offz(3), outlet_offzu(3)), returntoInch(outlet_len, outlet_lunit), returntoInch(outlet_wid, outlet_wunit)))
                Dim temp_region As New Region(temp_path)
                temp_path.Dispose()

                If intersect_outlet(temp_region, 3) = False Then
                    outlet_offx(3) = CDbl(outletOffX4.Text)
                    outlet_offxu(3) = outletOffX4unit.SelectedIndex
                    update_crack = True
                Else
                    MsgBox("Supply intersects with other supplies or is going out of CRAC.", MsgBoxStyle.Information, "CoolSim")
                    outletOffX4.Text = old_xoff
                    outletOffX4unit.SelectedIndex = old_unit
                    update_crack = False
                End If
                ' The region is released whichever branch ran, so repeated Enter presses or chain
                ' replays don't keep regions alive.
                temp_region.Dispose()
            End If
        End If
    End Sub
#End Region
End Class
