' Validates and commits the sizes and offsets of the form's return (inlet) and supply (outlet)
' openings, one text box per Enter-key handler. Each handler first saves the stored value and unit
' index. If the text is not a number or is out of range, it shows a message and restores the text
' box and unit selector. Otherwise it writes the typed number and its unit index to the form's
' fields. updateInletCrack and updateOutletCrack replay these handlers with a synthetic Enter key:
' length, then width, then each offset pair. They stop at the first handler that leaves the shared
' update_crack flag False.
Imports System.Drawing.Drawing2D
Imports System.Drawing.Bitmap
Imports System.Drawing.Imaging
Imports System.Drawing.Color
Imports GraphicObjects.Os
Imports System.Runtime.InteropServices
Imports Welvoro.CoolSim.Libraries
Imports Welvoro.RSFLib
Partial Public Class CracRSDimXZForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns True only when every inlet handler it replays leaves update_crack True. Fields
    ''' already committed by earlier handlers in the same pass keep their new values even if a later
    ''' one fails.
    ''' </summary>
    Function updateInletCrack() As Boolean

        ' The Select below uses this copy of inlet_num. For example, inlet_num = 3 replays length,
        ' width and then x1, z1, x2, z2, x3, z3: eight handlers in all.
        Dim num_inlet_new As Integer = inlet_num

        ' The handlers shown never read sender, so a bare object is enough. A KeyEventArgs built
        ' from Keys.Enter makes e.KeyValue equal Keys.Enter, which is the only key that lets a
        ' handler body run.
        Dim sender As Object = New Object()
        Dim e As KeyEventArgs = New KeyEventArgs(Keys.Enter)


        ' Length is checked before width, and both before the offsets. Each call reports its
        ' outcome only through the update_crack field, so the flag is tested right after every
        ' call.
        inletLen_keydown(sender, e)
        If update_crack = False Then
            Return False
        End If

        inletwid_keydown(sender, e)

        If update_crack = False Then
            Return False
        End If

        ' Case N replays the x and z offset handlers for inlets 1 through N in pairs. Each case
        ' repeats the previous one and adds one more pair, so inlet k is never checked unless
        ' inlets 1 to k-1 passed.
        Select Case num_inlet_new
            Case 1
                inletoffx1_keydown(sender, e)
                If update_crack = False Then
                    Return False
                End If

                inletoffz1_keydown(sender, e)
                If update_crack = False Then
                    Return False
                End If

            Case 2
                inletoffx1_keydown(sender, e)
                If update_crack = False Then
                    Return False
                End If

                inletoffz1_keydown(sender, e)
                If update_crack = False Then
                    Return False
                End If

                inletoffx2_keydown(sender, e)
                If update_crack = False Then
                    Return False
                End If

                inletoffz2_keydown(sender, e)
                If update_crack = False Then
                    Return False
                End If

            Case 3
                inletoffx1_keydown(sender, e)
                If update_crack = False Then
                    Return False
                End If
                inletoffz1_keydown(sender, e)
                If update_crack = False Then
                    Return False
                End If

                inletoffx2_keydown(sender, e)
                If update_crack = False Then
                    Return False
                End If

                inletoffz2_keydown(sender, e)
                If update_crack = False Then
                    Return False
                End If

                inletoffx3_keydown(sender, e)
                If update_crack = False Then
                    Return False
                End If

                inletoffz3_keydown(sender, e)
                If update_crack = False Then
                    Return False
                End If

            Case 4
                inletoffx1_keydown(sender, e)
                If update_crack = False Then
                    Return False
                End If

                inletoffz1_keydown(sender, e)
                If update_crack = False Then
                    Return False
                End If

                inletoffx2_keydown(sender, e)
                If update_crack = False Then
                    Return False
                End If

                inletoffz2_keydown(sender, e)
                If update_crack = False Then
                    Return False
                End If

                inletoffx3_keydown(sender, e)
                If update_crack = False Then
                    Return False
                End If

                inletoffz3_keydown(sender, e)
                If update_crack = False Then
                    Return False
                End If

                inletoffx4_keydown(sender, e)
                If update_crack = False Then
                    Return False
                End If

                inletoffz4_keydown(sender, e)
                If update_crack = False Then
                    Return False
                End If

            Case 5
                inletoffx1_keydown(sender, e)
                If update_crack = False Then
                    Return False
                End If

                inletoffz1_keydown(sender, e)
                If update_crack = False Then
                    Return False
                End If

                inletoffx2_keydown(sender, e)
                If update_crack = False Then
                    Return False
                End If

                inletoffz2_keydown(sender, e)
                If update_crack = False Then
                    Return False
                End If

                inletoffx3_keydown(sender, e)
                If update_crack = False Then
                    Return False
                End If

                inletoffz3_keydown(sender, e)
                If update_crack = False Then
                    Return False
                End If

                inletoffx4_keydown(sender, e)
                If update_crack = False Then
                    Return False
                End If

                inletoffz4_keydown(sender, e)
                If update_crack = False Then
                    Return False
                End If

                inletoffx5_keydown(sender, e)
                If update_crack = False Then
                    Return False
                End If

                inletoffz5_keydown(sender, e)
                If update_crack = False Then
                    Return False
                End If

            Case 6
                inletoffx1_keydown(sender, e)
                If update_crack = False Then
                    Return False
                End If

                inletoffz1_keydown(sender, e)
                If update_crack = False Then
                    Return False
                End If

                inletoffx2_keydown(sender, e)
                If update_crack = False Then
                    Return False
                End If

                inletoffz2_keydown(sender, e)
                If update_crack = False Then
                    Return False
                End If

                inletoffx3_keydown(sender, e)
                If update_crack = False Then
                    Return False
                End If

                inletoffz3_keydown(sender, e)
                If update_crack = False Then
                    Return False
                End If

                inletoffx4_keydown(sender, e)
                If update_crack = False Then
                    Return False
                End If

                inletoffz4_keydown(sender, e)
                If update_crack = False Then
                    Return False
                End If

                inletoffx5_keydown(sender, e)
                If update_crack = False Then
                    Return False
                End If

                inletoffz5_keydown(sender, e)
                If update_crack = False Then
                    Return False
                End If

                inletoffx6_keydown(sender, e)
                If update_crack = False Then
                    Return False
                End If

                inletoffz6_keydown(sender, e)
                If update_crack = False Then
                    Return False
                End If

            ' A count of 0, a negative count, or more than 6 returns False with no offset checked.
            ' The length and width accepted just above stay committed.
            Case Else
                Return False

        End Select

        ' Reached only after every handler for the current count ended with update_crack True.
        Return True

    End Function

    ''' <summary>
    ''' Mirrors updateInletCrack for the supply openings, driven by outlet_num. It returns False at
    ''' the first handler that leaves update_crack False, and False for counts outside 1–6.
    ''' </summary>
    Function updateOutletCrack() As Boolean

        ' Copied once, so the number of offset pairs replayed matches outlet_num as it stood on
        ' entry.
        Dim num_outlet_new As Integer = outlet_num

        ' A dummy sender and a synthetic Enter key, as in updateInletCrack, so that each handler
        ' runs its validation branch.
        Dim sender As Object = New Object()
        Dim e As KeyEventArgs = New KeyEventArgs(Keys.Enter)


        ' Length and width are committed first. The offset handlers build their overlap rectangle
        ' from the stored outlet_len and outlet_wid, so each offset is tested against the newly
        ' entered size rather than the old one.
        outletLen_keydown(sender, e)
        If update_crack = False Then
            Return False
        End If

        outletwid_keydown(sender, e)

        If update_crack = False Then
            Return False
        End If

        ' For a count N, this replays the x then z handler for outlets 1 to N. For example,
        ' outlet_num = 2 runs x1, z1, x2, z2 after length and width.
        Select Case num_outlet_new
            Case 1
                outletoffx1_keydown(sender, e)
                If update_crack = False Then
                    Return False
                End If

                outletoffz1_keydown(sender, e)
                If update_crack = False Then
                    Return False
                End If

            Case 2
                outletoffx1_keydown(sender, e)
                If update_crack = False Then
                    Return False
                End If

                outletoffz1_keydown(sender, e)
                If update_crack = False Then
                    Return False
                End If

                outletoffx2_keydown(sender, e)
                If update_crack = False Then
                    Return False
                End If

                outletoffz2_keydown(sender, e)
                If update_crack = False Then
                    Return False
                End If


            Case 3
                outletoffx1_keydown(sender, e)
                If update_crack = False Then
                    Return False
                End If

                outletoffz1_keydown(sender, e)
                If update_crack = False Then
                    Return False
                End If

                outletoffx2_keydown(sender, e)
                If update_crack = False Then
                    Return False
                End If

                outletoffz2_keydown(sender, e)
                If update_crack = False Then
                    Return False
                End If

                outletoffx3_keydown(sender, e)
                If update_crack = False Then
                    Return False
                End If

                outletoffz3_keydown(sender, e)
                If update_crack = False Then
                    Return False
                End If


            Case 4
                outletoffx1_keydown(sender, e)
                If update_crack = False Then
                    Return False
                End If

                outletoffz1_keydown(sender, e)
                If update_crack = False Then
                    Return False
                End If


                outletoffx2_keydown(sender, e)
                If update_crack = False Then
                    Return False
                End If

                outletoffz2_keydown(sender, e)
                If update_crack = False Then
                    Return False
                End If


                outletoffx3_keydown(sender, e)
                If update_crack = False Then
                    Return False
                End If

                outletoffz3_keydown(sender, e)
                If update_crack = False Then
                    Return False
                End If


                outletoffx4_keydown(sender, e)
                If update_crack = False Then
                    Return False
                End If

                outletoffz4_keydown(sender, e)
                If update_crack = False Then
                    Return False
                End If


            Case 5
                outletoffx1_keydown(sender, e)
                If update_crack = False Then
                    Return False
                End If

                outletoffz1_keydown(sender, e)
                If update_crack = False Then
                    Return False
                End If

                outletoffx2_keydown(sender, e)
                If update_crack = False Then
                    Return False
                End If

                outletoffz2_keydown(sender, e)
                If update_crack = False Then
                    Return False
                End If

                outletoffx3_keydown(sender, e)
                If update_crack = False Then
                    Return False
                End If

                outletoffz3_keydown(sender, e)
                If update_crack = False Then
                    Return False
                End If

                outletoffx4_keydown(sender, e)
                If update_crack = False Then
                    Return False
                End If

                outletoffz4_keydown(sender, e)
                If update_crack = False Then
                    Return False
                End If

                outletoffx5_keydown(sender, e)
                If update_crack = False Then
                    Return False
                End If

                outletoffz5_keydown(sender, e)
                If update_crack = False Then
                    Return False
                End If


            Case 6
                outletoffx1_keydown(sender, e)
                If update_crack = False Then
                    Return False
                End If

                outletoffz1_keydown(sender, e)
                If update_crack = False Then
                    Return False
                End If


                outletoffx2_keydown(sender, e)
                If update_crack = False Then
                    Return False
                End If

                outletoffz2_keydown(sender, e)
                If update_crack = False Then
                    Return False
                End If


                outletoffx3_keydown(sender, e)
                If update_crack = False Then
                    Return False
                End If

                outletoffz3_keydown(sender, e)
                If update_crack = False Then
                    Return False
                End If


                outletoffx4_keydown(sender, e)
                If update_crack = False Then
                    Return False
                End If

                outletoffz4_keydown(sender, e)
                If update_crack = False Then
                    Return False
                End If


                outletoffx5_keydown(sender, e)
                If update_crack = False Then
                    Return False
                End If

                outletoffz5_keydown(sender, e)
                If update_crack = False Then
                    Return False
                End If


                outletoffx6_keydown(sender, e)
                If update_crack = False Then
                    Return False
                End If

                outletoffz6_keydown(sender, e)
                If update_crack = False Then
                    Return False
                End If

            ' Any count other than 1 to 6 fails here, after length and width have already been
            ' applied.
            Case Else
                Return False
        End Select

        ' Every replayed supply handler returned with update_crack still True.
        Return True

    End Function


    ''' <summary>
    ''' Leaves every field as the handlers last committed it. Values already accepted through Enter
    ''' are not rolled back here.
    ''' </summary>
    Private Sub cancelBttn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cancelBttn.Click
        '    close the form and keep parameter values as before        

        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
    End Sub

    ''' <summary>
    ''' Handles Enter in the inlet length box. On success it sets inlet_len and inlet_lunit and
    ''' leaves update_crack True. On any rejection it restores the box and selector and sets
    ''' update_crack False.
    ''' </summary>
    Private Sub inletLen_keydown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)

        ' Any other key is ignored and update_crack is left as it was.
        If e.KeyValue = Keys.Enter Then

            Dim old_len As Double
            Dim tempu As Integer   '   for the units
            Dim tempval As Double   '   for the value
            ' The previous value and unit are saved before the check, so a rejected entry can be
            ' put back in both the text box and the unit selector.
            old_len = inlet_len
            tempu = inlet_lunit
            ' Zero is rejected as well as negatives, since a length must be strictly positive.
            ' Text that is not a number is refused the same way.
            If Not IsNumeric(inletLen.Text) OrElse CType(inletLen.Text, Double) <= 0 Then
                ' Non-numeric text fails IsNumeric, and OrElse skips the CType conversion, so no
                ' conversion exception is raised for such text.
                MsgBox("Invalid Input")
                inletLen.Text = CType(old_len, String)
                inletLenunit.SelectedIndex = tempu
                update_crack = False
                Exit Sub
            End If
            tempval = CType(inletLen.Text, Double)
            ' Only this comparison value is converted to inches. The stored inlet_len keeps the
            ' number as typed, in the unit of the selected index.
            tempval = returntoInch(tempval, inletLenunit.SelectedIndex)
            ' The 0.000001 margin lets an entry that converts to the limit plus a small rounding
            ' error through. With max_inlet_len = 24, a converted 24.0000005 is accepted and
            ' 24.00001 is rejected.
            If tempval > max_inlet_len + 0.000001 Then
                MsgBox("Return intersects with other returns or is going out of CRAC.", MsgBoxStyle.Information, "CoolSim")
                inletLen.Text = CType(old_len, String)
                inletLenunit.SelectedIndex = tempu
                update_crack = False
                Exit Sub
            End If
            ' The typed text is parsed a second time and stored without unit conversion. Text 2
            ' with unit index 1 gives inlet_len = 2 and inlet_lunit = 1.
            inlet_len = CType(inletLen.Text, Double)
            inlet_lunit = inletLenunit.SelectedIndex
            update_crack = True
        End If

    End Sub
    ''' <summary>
    ''' Handles Enter in the inlet width box. It follows the same rules as inlet length: strictly
    ''' positive, and at most max_inlet_len's counterpart max_inlet_wid plus 0.000001 once converted
    ''' to inches.
    ''' </summary>
    Private Sub inletwid_keydown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)

        If e.KeyValue = Keys.Enter Then

            Dim old_wid As Double
            Dim tempu As Integer   '   for the units
            Dim tempval As Double   '   for the value
            old_wid = inlet_wid
            tempu = inlet_wunit
            ' Zero and negative widths are refused along with non-numeric text. OrElse keeps CType
            ' from running on text that is not a number.
            If Not IsNumeric(inletWid.Text) OrElse CType(inletWid.Text, Double) <= 0 Then
                MsgBox("Invalid Input")
                ' Restores the last committed width and its unit index, so the box again shows
                ' what the inlet_wid field holds.
                inletWid.Text = CType(old_wid, String)
                inletwidUnit.SelectedIndex = tempu
                update_crack = False
                Exit Sub
            End If
            tempval = CType(inletWid.Text, Double)
            ' Converted to inches only to be compared with max_inlet_wid. The stored value stays
            ' in the selected unit.
            tempval = returntoInch(tempval, inletwidUnit.SelectedIndex)
            If tempval > max_inlet_wid + 0.000001 Then
                MsgBox("Return intersects with other returns or is going out of CRAC.", MsgBoxStyle.Information, "CoolSim")
                inletWid.Text = CType(old_wid, String)
                inletwidUnit.SelectedIndex = tempu
                update_crack = False
                Exit Sub
            End If
            ' Width and unit index are committed together, so later inch conversions pair
            ' inlet_wid with the unit it was typed in.
            inlet_wid = CType(inletWid.Text, Double)
            inlet_wunit = inletwidUnit.SelectedIndex
            update_crack = True
        End If

    End Sub


    ''' <summary>
    ''' Handles Enter in the supply length box. It requires a strictly positive number whose inch
    ''' value is at most max_outlet_len plus 0.000001. On rejection it restores the previous text
    ''' and unit index. On success it stores the typed value and unit index.
    ''' </summary>
    Private Sub outletLen_keydown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)

        If e.KeyValue = Keys.Enter Then

            Dim old_len As Double
            Dim tempu As Integer
            Dim tempval As Double
            old_len = outlet_len
            tempu = outlet_lunit
            ' OrElse short-circuits, so CType runs only on text IsNumeric accepted. Zero is
            ' refused along with negatives.
            If Not IsNumeric(outletLen.Text) OrElse CType(outletLen.Text, Double) <= 0 Then
                MsgBox("Invalid Input")
                outletLen.Text = CType(old_len, String)
                outletLenUnit.SelectedIndex = tempu
                Exit Sub
            End If
            tempval = CType(outletLen.Text, Double)
            ' Inches are used only for the limit test. outlet_len below keeps the figure in the
            ' chosen unit.
            tempval = returntoInch(tempval, outletLenUnit.SelectedIndex)
            ' The tolerance works as in the inlet handlers. With max_outlet_len = 30, a converted
            ' 30.0000004 passes and 30.001 is rejected.
            If tempval > max_outlet_len + 0.000001 Then
                MsgBox("Supply intersects with other supplies or is going out of CRAC.", MsgBoxStyle.Information, "CoolSim")
                outletLen.Text = CType(old_len, String)
                outletLenUnit.SelectedIndex = tempu
                Exit Sub
            End If
            ' The offset handlers read these two fields when building their rectangles, so this
            ' new length becomes part of every later overlap test.
            outlet_len = CType(outletLen.Text, Double)
            outlet_lunit = outletLenUnit.SelectedIndex

        End If

    End Sub
    ''' <summary>
    ''' Handles Enter in the supply width box. It applies the supply length rules to outlet_wid and
    ''' max_outlet_wid.
    ''' </summary>
    Private Sub outletwid_keydown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)

        If e.KeyValue = Keys.Enter Then

            Dim old_wid As Double
            Dim tempu As Integer
            Dim tempval As Double
            old_wid = outlet_wid
            tempu = outlet_wunit
            ' A width of exactly 0 is refused, like any negative or non-numeric entry.
            If Not IsNumeric(outletWid.Text) OrElse CType(outletWid.Text, Double) <= 0 Then
                MsgBox("Invalid Input")
                outletWid.Text = CType(old_wid, String)
                outletWidUnit.SelectedIndex = tempu
                Exit Sub
            End If
            tempval = CType(outletWid.Text, Double)
            tempval = returntoInch(tempval, outletWidUnit.SelectedIndex)
            ' The inch value is compared with max_outlet_wid, with the same 0.000001 margin for
            ' rounding.
            If tempval > max_outlet_wid + 0.000001 Then
                MsgBox("Supply intersects with other supplies or is going out of CRAC.", MsgBoxStyle.Information, "CoolSim")
                outletWid.Text = CType(old_wid, String)
                outletWidUnit.SelectedIndex = tempu
                Exit Sub
            End If
            ' The stored width feeds the rectangle height in the offset handlers below.
            outlet_wid = CType(outletWid.Text, Double)
            outlet_wunit = outletWidUnit.SelectedIndex

        End If

    End Sub

    ''' <summary>
    ''' Handles Enter for supply 1's x offset, which lives in slot 0 of outlet_offx and
    ''' outlet_offxu. The candidate is accepted only if intersect_outlet reports no hit for a
    ''' rectangle placed at the new x and the stored z.
    ''' </summary>
    Private Sub outletoffx1_keydown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        If e.KeyValue = Keys.Enter Then

            Dim old_xoff As Double
            Dim tempu As Integer   '   for the units
            ' The path exists only to build the candidate region and is disposed as soon as that
            ' region exists.
            Dim gp_outlet As New Drawing2D.GraphicsPath
            old_xoff = outlet_offx(0)
            tempu = outlet_offxu(0)
            ' Unlike length and width, an offset of 0 is allowed; only negatives and non-numeric
            ' text are refused.
            If Not IsNumeric(outletOffX1.Text) OrElse CType(outletOffX1.Text, Double) < 0 Then
                MsgBox("Invalid Input")
                outletOffX1.Text = CType(old_xoff, String)
                outletOffX1unit.SelectedIndex = tempu
                update_crack = False
                Exit Sub
            End If
            gp_outlet.Reset()
            ' All four values are converted to inches first, so mixed units compare correctly. x
            ' is the new text, z is the stored outlet_offz(0), and the size is the stored
            ' outlet_len by outlet_wid. The Doubles are narrowed to Single for RectangleF.
            gp_outlet.AddRectangle(New RectangleF(returntoInch(CType(outletOffX1.Text, Double), outletOffX1unit.SelectedIndex), returntoInch(outlet_offz(0), outlet_offzu(0)), returntoInch(outlet_len, outlet_lunit), returntoInch(outlet_wid, outlet_wunit)))
            Dim reg_tempo As New Region(gp_outlet)
            gp_outlet.Dispose()
            ' The 0 passed along is this supply's zero-based index, matching the slot the offset
            ' arrays use.
            Dim hit As Boolean = intersect_outlet(reg_tempo, 0)
            ' The region is disposed before the result is acted on, so it is freed on both the
            ' accept path and the reject path.
            reg_tempo.Dispose()
            ' On no hit, the typed number and unit index are committed unconverted and
            ' update_crack is set True for the caller.
            If hit = False Then
                outlet_offx(0) = CType(outletOffX1.Text, Double)
                outlet_offxu(0) = outletOffX1unit.SelectedIndex
                update_crack = True
            Else
                ' On a hit, the previous offset and unit are restored and update_crack goes False.
                ' That makes updateOutletCrack stop at this field.
                MsgBox("Supply intersects with other supplies or is going out of CRAC.", MsgBoxStyle.Information, "CoolSim")
                outletOffX1.Text = CType(old_xoff, String)
                outletOffX1unit.SelectedIndex = tempu
                update_crack = False
                Exit Sub
            End If
        End If
    End Sub
    ''' <summary>
    ''' Handles Enter for supply 2's x offset. It works like outletoffx1_keydown but uses slot 1 of
    ''' every offset array and passes index 1 to intersect_outlet.
    ''' </summary>
    Private Sub outletoffx2_keydown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        If e.KeyValue = Keys.Enter Then

            Dim old_xoff As Double
            Dim tempu As Integer   '   for the units
            Dim gp_outlet As New Drawing2D.GraphicsPath
            old_xoff = outlet_offx(1)
            tempu = outlet_offxu(1)
            If Not IsNumeric(outletOffX2.Text) OrElse CType(outletOffX2.Text, Double) < 0 Then
                MsgBox("Invalid Input")
                outletOffX2.Text = CType(old_xoff, String)
                outletOffX2unit.SelectedIndex = tempu
                update_crack = False
                Exit Sub
            End If
            gp_outlet.Reset()
            ' The rectangle uses supply 2's stored z offset, outlet_offz(1), together with the
            ' shared outlet length and width, all in inches.
            gp_outlet.AddRectangle(New RectangleF(returntoInch(CType(outletOffX2.Text, Double), outletOffX2unit.SelectedIndex), returntoInch(outlet_offz(1), outlet_offzu(1)), returntoInch(outlet_len, outlet_lunit), returntoInch(outlet_wid, outlet_wunit)))
            Dim reg_tempo As New Region(gp_outlet)
            gp_outlet.Dispose()
            ' Index 1 identifies supply 2, the one whose position is being changed, to
            ' intersect_outlet.
            Dim hit As Boolean = intersect_outlet(reg_tempo, 1)
            reg_tempo.Dispose()
            If hit = False Then
                outlet_offx(1) = CType(outletOffX2.Text, Double)
                outlet_offxu(1) = outletOffX2unit.SelectedIndex
                update_crack = True
            Else
                MsgBox("Supply intersects with other supplies or is going out of CRAC.", MsgBoxStyle.Information, "CoolSim")
                outletOffX2.Text = CType(old_xoff, String)
                outletOffX2unit.SelectedIndex = tempu
                update_crack = False
                Exit Sub
            End If

        End If
    End Sub
    ''' <summary>
    ''' Handles Enter for supply 3's x offset, stored in slot 2. It rejects negatives and
    ''' non-numeric text, then rejects positions that intersect_outlet reports as hits.
    ''' </summary>
    Private Sub outletoffx3_keydown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        If e.KeyValue = Keys.Enter Then

            Dim old_xoff As Double
            Dim tempu As Integer   '   for the units
            Dim gp_outlet As New Drawing2D.GraphicsPath
            old_xoff = outlet_offx(2)
            tempu = outlet_offxu(2)
            If Not IsNumeric(outletOffX3.Text) OrElse CType(outletOffX3.Text, Double) < 0 Then
                MsgBox("Invalid Input")
                outletOffX3.Text = CType(old_xoff, String)
                outletOffX3unit.SelectedIndex = tempu
                update_crack = False
                Exit Sub
            End If
            gp_outlet.Reset()
            ' The x comes from the text box and z from outlet_offz(2); each is converted with its
            ' own unit index before the rectangle is built.
            gp_outlet.AddRectangle(New RectangleF(returntoInch(CType(outletOffX3.Text, Double), outletOffX3unit.SelectedIndex), returntoInch(outlet_offz(2), outlet_offzu(2)), returntoInch(outlet_len, outlet_lunit), returntoInch(outlet_wid, outlet_wunit)))
            Dim reg_tempo As New Region(gp_outlet)
            gp_outlet.Dispose()
            ' Passing 2 ties the test to supply 3, matching the array slot updated on success.
            Dim hit As Boolean = intersect_outlet(reg_tempo, 2)
            reg_tempo.Dispose()
            If hit = False Then
                outlet_offx(2) = CType(outletOffX3.Text, Double)
                outlet_offxu(2) = outletOffX3unit.SelectedIndex
                update_crack = True
            Else
                MsgBox("Supply intersects with other supplies or is going out of CRAC.", MsgBoxStyle.Information, "CoolSim")
                outletOffX3.Text = CType(old_xoff, String)
                outletOffX3unit.SelectedIndex = tempu
                update_crack = False
                Exit Sub
            End If

        End If
    End Sub
    ''' <summary>
    ''' Handles Enter for supply 4's x offset, stored in slot 3. It follows the same accept and
    ''' restore rules as the other offset handlers.
    ''' </summary>
    Private Sub outletoffx4_keydown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        If e.KeyValue = Keys.Enter Then

            Dim old_xoff As Double
            Dim tempu As Integer   '   for the units
            Dim gp_outlet As New Drawing2D.GraphicsPath
            old_xoff = outlet_offx(3)
            tempu = outlet_offxu(3)
            If Not IsNumeric(outletOffX4.Text) OrElse CType(outletOffX4.Text, Double) < 0 Then
                MsgBox("Invalid Input")
                outletOffX4.Text = CType(old_xoff, String)
                outletOffX4unit.SelectedIndex = tempu
                update_crack = False
                Exit Sub
            End If
            gp_outlet.Reset()
            ' Builds supply 4's candidate rectangle from the new x, the stored outlet_offz(3), and
            ' the shared length and width, all converted to inches.
            gp_outlet.AddRectangle(New RectangleF(returntoInch(CType(outletOffX4.Text, Double), outletOffX4unit.SelectedIndex), returntoInch(outlet_offz(3), outlet_offzu(3)), returntoInch(outlet_len, outlet_lunit), returntoInch(outlet_wid, outlet_wunit)))
            Dim reg_tempo As New Region(gp_outlet)
            gp_outlet.Dispose()
            ' Index 3 refers to supply 4. A True result restores the old offset and sets
            ' update_crack False.
            Dim hit As Boolean = intersect_outlet(reg_tempo, 3)
            reg_tempo.Dispose()
            If hit = False Then
                outlet_offx(3) = CType(outletOffX4.Text, Double)
                outlet_offxu(3) = outletOffX4unit.SelectedIndex
                update_crack = True
            Else
                MsgBox("Supply intersects with other supplies or is going out of CRAC.", MsgBoxStyle.Information, "CoolSim")
                outletOffX4.Text = CType(old_xoff, String)
                outletOffX4unit.SelectedIndex = tempu
                update_crack = False
                Exit Sub
            End If

        End If
    End Sub
End Class
