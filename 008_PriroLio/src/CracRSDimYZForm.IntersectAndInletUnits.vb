' Edits to return openings on the CRAC form are checked and stored here. Pressing Enter in an
' offset box tests the new position, and changing a unit selector re-expresses a stored value in
' the new unit. Each return is kept as an X and a Z offset, each with its own unit index, in the
' parallel arrays inlet_offx/inlet_offxu and inlet_offz/inlet_offzu, while all returns share one
' length and width with their own units. Before a position is committed, the handler builds the
' candidate rectangle in inches with returntoInch and asks intersect_inlet whether it leaves the
' unit or overlaps another return; only a passing check writes the arrays. update_crack records
' whether the last Enter edit was accepted, and intersect_outlet applies the same test to outlets.
Imports Microsoft.Win32
Imports System.Drawing.Drawing2D
Imports System.Drawing.Printing
Imports GO = GraphicObjects
Imports System.Math

Partial Public Class CracRSDimYZForm
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Acts only on Enter, so typing characters changes nothing stored. Until the check passes, the
    ''' proposed X offset for slot 5 lives only in the box's text and its unit selector.
    ''' </summary>
    Private Sub inletoffx6_keydown(ByVal sender As System.Object, ByVal e As Windows.Forms.KeyEventArgs)
        If e.KeyValue = Keys.Enter Then
            ' The stored value and unit index are saved first so that every rejection path can
            ' restore both the text and the selector exactly.
            Dim old_x As Double = inlet_offx(5)
            Dim old_xu As Integer = inlet_offxu(5)
            ' Negative offsets and text that is not a number are rejected before any
            ' geometry is built and before any stored value changes.
            If Not IsNumeric(inletOffX6.Text) OrElse CDbl(inletOffX6.Text) < 0 Then
                MsgBox("Invalid Input")
                inletOffX6.Text = CStr(old_x)
                inletOffX6unit.SelectedIndex = old_xu
                ' False tells the rest of the form that this edit was not applied.
                update_crack = False
                Exit Sub
            End If
            Dim gPath1 As Drawing2D.GraphicsPath = New Drawing2D.GraphicsPath()
            Dim gReg1 As Region

            gPath1.Reset()
            ' The rectangle mixes the proposed X (text plus selector) with the stored Z, length
            ' and width, each converted to inches separately because each has its own unit index;
            ' e.g. X = 2 with index 0 becomes 24, and a width of 30 with index 3 becomes 30 /
            ' 30.48 × 12 ≈ 11.81.
            gPath1.AddRectangle(New RectangleF(CSng(returntoInch(CDbl(Me.inletOffX6.Text), Me.inletOffX6unit.SelectedIndex)), CSng(returntoInch(inlet_offz(5), inlet_offzu(5))), CSng(returntoInch(inlet_len, inlet_lunit)), CSng(returntoInch(inlet_wid, inlet_wunit))))
            gReg1 = New Region(gPath1)
            ' The region is already built from the path, so the path can be released before the
            ' check.
            gPath1.Dispose()
            ' Passing 5 makes intersect_inlet leave this return's own stored rectangle out, so the
            ' return is not reported as overlapping its old position.
            If Not intersect_inlet(gReg1, 5) Then
                ' Value and unit index are written together so that later conversions read them as
                ' a matching pair.
                inlet_offx(5) = CDbl(inletOffX6.Text)
                inlet_offxu(5) = inletOffX6unit.SelectedIndex
                update_crack = True
            Else
                MsgBox("Return intersects with other returns or is going out of CRAC.", MsgBoxStyle.Information, "CoolSim")
                inletOffX6.Text = CStr(old_x)
                inletOffX6unit.SelectedIndex = old_xu
                update_crack = False
            End If
            ' The region is disposed on both branches; the early Exit Sub above returns before any
            ' region exists.
            gReg1.Dispose()
        Else
        End If
    End Sub

    ''' <summary>
    ''' Same flow as the X handler, but for the Z offset of slot 0: the proposed Z comes from
    ''' inletOffZ1 and its selector, while X, length and width come from stored values.
    ''' </summary>
    Private Sub inletoffz1_keydown(ByVal sender As System.Object, ByVal e As Windows.Forms.KeyEventArgs)
        If e.KeyValue = Keys.Enter Then
            Dim old_z As Double = inlet_offz(0)
            Dim old_zu As Integer = inlet_offzu(0)
            If Not IsNumeric(inletOffZ1.Text) OrElse CDbl(inletOffZ1.Text) < 0 Then
                MsgBox("Invalid Input")
                inletOffZ1.Text = CStr(old_z)
                inletOffZ1unit.SelectedIndex = old_zu
                update_crack = False
                Exit Sub
            End If
            Dim gPath1 As Drawing2D.GraphicsPath = New Drawing2D.GraphicsPath()
            Dim gReg1 As Region

            ' Z is the second RectangleF argument, so it is the vertical coordinate in the same
            ' plane that intersect_inlet uses for its border rectangles.
            gPath1.AddRectangle(New RectangleF(CSng(returntoInch(inlet_offx(0), inlet_offxu(0))), CSng(returntoInch(CDbl(Me.inletOffZ1.Text), Me.inletOffZ1unit.SelectedIndex)), CSng(returntoInch(inlet_len, inlet_lunit)), CSng(returntoInch(inlet_wid, inlet_wunit))))
            gReg1 = New Region(gPath1)
            gPath1.Dispose()
            ' Index 0 excludes the first return's stored rectangle from the comparison.
            If Not intersect_inlet(gReg1, 0) Then
                inlet_offz(0) = CDbl(inletOffZ1.Text)
                inlet_offzu(0) = inletOffZ1unit.SelectedIndex
                update_crack = True
            Else
                MsgBox("Return intersects with other returns or is going out of CRAC.", MsgBoxStyle.Information, "CoolSim")
                inletOffZ1.Text = CStr(old_z)
                inletOffZ1unit.SelectedIndex = old_zu
                update_crack = False
            End If
            gReg1.Dispose()
        Else
        End If
    End Sub

    ''' <summary>
    ''' Z edit for slot 1, driven by the inletOffZ2 box; on rejection the text and unit are restored
    ''' from slot 1.
    ''' </summary>
    Private Sub inletoffz2_keydown(ByVal sender As System.Object, ByVal e As Windows.Forms.KeyEventArgs)
        If e.KeyValue = Keys.Enter Then
            Dim old_z As Double = inlet_offz(1)
            Dim old_zu As Integer = inlet_offzu(1)
            If Not IsNumeric(inletOffZ2.Text) OrElse CDbl(inletOffZ2.Text) < 0 Then
                MsgBox("Invalid Input")
                inletOffZ2.Text = CStr(old_z)
                inletOffZ2unit.SelectedIndex = old_zu
                update_crack = False
                Exit Sub
            End If

            Dim gPath1 As Drawing2D.GraphicsPath = New Drawing2D.GraphicsPath()
            Dim gReg1 As Region

            gPath1.AddRectangle(New RectangleF(CSng(returntoInch(inlet_offx(1), inlet_offxu(1))), CSng(returntoInch(CDbl(Me.inletOffZ2.Text), Me.inletOffZ2unit.SelectedIndex)), CSng(returntoInch(inlet_len, inlet_lunit)), CSng(returntoInch(inlet_wid, inlet_wunit))))
            gReg1 = New Region(gPath1)
            gPath1.Dispose()
            ' Slot 1 is excluded, and every other return plus the unit's surroundings are tested.
            If Not intersect_inlet(gReg1, 1) Then
                inlet_offz(1) = CDbl(inletOffZ2.Text)
                inlet_offzu(1) = inletOffZ2unit.SelectedIndex
                update_crack = True
            Else
                MsgBox("Return intersects with other returns or is going out of CRAC.", MsgBoxStyle.Information, "CoolSim")
                inletOffZ2.Text = CStr(old_z)
                inletOffZ2unit.SelectedIndex = old_zu
                update_crack = False
            End If
            gReg1.Dispose()
        Else
        End If
    End Sub

    ''' <summary>
    ''' Z edit for slot 2, driven by inletOffZ3; the box number is one above the array index.
    ''' </summary>
    Private Sub inletoffz3_keydown(ByVal sender As System.Object, ByVal e As Windows.Forms.KeyEventArgs)
        If e.KeyValue = Keys.Enter Then

            Dim old_z As Double = inlet_offz(2)
            Dim old_zu As Integer = inlet_offzu(2)
            If Not IsNumeric(inletOffZ3.Text) OrElse CDbl(inletOffZ3.Text) < 0 Then
                MsgBox("Invalid Input")
                inletOffZ3.Text = CStr(old_z)
                inletOffZ3unit.SelectedIndex = old_zu
                update_crack = False
                Exit Sub
            End If

            Dim gPath1 As Drawing2D.GraphicsPath = New Drawing2D.GraphicsPath()
            Dim gReg1 As Region

            gPath1.AddRectangle(New RectangleF(CSng(returntoInch(inlet_offx(2), inlet_offxu(2))), CSng(returntoInch(CDbl(Me.inletOffZ3.Text), Me.inletOffZ3unit.SelectedIndex)), CSng(returntoInch(inlet_len, inlet_lunit)), CSng(returntoInch(inlet_wid, inlet_wunit))))
            gReg1 = New Region(gPath1)
            gPath1.Dispose()
            If Not intersect_inlet(gReg1, 2) Then
                inlet_offz(2) = CDbl(inletOffZ3.Text)
                inlet_offzu(2) = inletOffZ3unit.SelectedIndex
                update_crack = True
            Else
                MsgBox("Return intersects with other returns or is going out of CRAC.", MsgBoxStyle.Information, "CoolSim")
                inletOffZ3.Text = CStr(old_z)
                inletOffZ3unit.SelectedIndex = old_zu
                update_crack = False
            End If
            gReg1.Dispose()
        Else
        End If
    End Sub

    ''' <summary>
    ''' Z edit for slot 3 (inletOffZ4), with the same validate, test, then commit-or-restore order.
    ''' </summary>
    Private Sub inletoffz4_keydown(ByVal sender As System.Object, ByVal e As Windows.Forms.KeyEventArgs)
        If e.KeyValue = Keys.Enter Then

            Dim old_z As Double = inlet_offz(3)
            Dim old_zu As Integer = inlet_offzu(3)
            If Not IsNumeric(inletOffZ4.Text) OrElse CDbl(inletOffZ4.Text) < 0 Then
                MsgBox("Invalid Input")
                inletOffZ4.Text = CStr(old_z)
                inletOffZ4unit.SelectedIndex = old_zu
                update_crack = False
                Exit Sub
            End If

            Dim gPath1 As Drawing2D.GraphicsPath = New Drawing2D.GraphicsPath()
            Dim gReg1 As Region

            gPath1.AddRectangle(New RectangleF(CSng(returntoInch(inlet_offx(3), inlet_offxu(3))), CSng(returntoInch(CDbl(Me.inletOffZ4.Text), Me.inletOffZ4unit.SelectedIndex)), CSng(returntoInch(inlet_len, inlet_lunit)), CSng(returntoInch(inlet_wid, inlet_wunit))))
            gReg1 = New Region(gPath1)
            gPath1.Dispose()
            If Not intersect_inlet(gReg1, 3) Then
                inlet_offz(3) = CDbl(inletOffZ4.Text)
                inlet_offzu(3) = inletOffZ4unit.SelectedIndex
                update_crack = True
            Else
                MsgBox("Return intersects with other returns or is going out of CRAC.", MsgBoxStyle.Information, "CoolSim")
                inletOffZ4.Text = CStr(old_z)
                inletOffZ4unit.SelectedIndex = old_zu
                update_crack = False
            End If
            gReg1.Dispose()
        Else
        End If
    End Sub

    ''' <summary>
    ''' Z edit for slot 4 (inletOffZ5).
    ''' </summary>
    Private Sub inletoffz5_keydown(ByVal sender As System.Object, ByVal e As Windows.Forms.KeyEventArgs)
        If e.KeyValue = Keys.Enter Then

            Dim old_z As Double = inlet_offz(4)
            Dim old_zu As Integer = inlet_offzu(4)
            If Not IsNumeric(inletOffZ5.Text) OrElse CDbl(inletOffZ5.Text) < 0 Then
                MsgBox("Invalid Input")
                inletOffZ5.Text = CStr(old_z)
                inletOffZ5unit.SelectedIndex = old_zu
                update_crack = False
                Exit Sub
            End If

            Dim gPath1 As Drawing2D.GraphicsPath = New Drawing2D.GraphicsPath()
            Dim gReg1 As Region

            gPath1.AddRectangle(New RectangleF(CSng(returntoInch(inlet_offx(4), inlet_offxu(4))), CSng(returntoInch(CDbl(Me.inletOffZ5.Text), Me.inletOffZ5unit.SelectedIndex)), CSng(returntoInch(inlet_len, inlet_lunit)), CSng(returntoInch(inlet_wid, inlet_wunit))))
            gReg1 = New Region(gPath1)
            gPath1.Dispose()
            If Not intersect_inlet(gReg1, 4) Then
                inlet_offz(4) = CDbl(inletOffZ5.Text)
                inlet_offzu(4) = inletOffZ5unit.SelectedIndex
                update_crack = True
            Else
                MsgBox("Return intersects with other returns or is going out of CRAC.", MsgBoxStyle.Information, "CoolSim")
                inletOffZ5.Text = CStr(old_z)
                inletOffZ5unit.SelectedIndex = old_zu
                update_crack = False
            End If
            gReg1.Dispose()
        Else
        End If
    End Sub

    ''' <summary>
    ''' Z edit for slot 5 (inletOffZ6); with inletoffx6_keydown it is one of the two Enter handlers
    ''' that write slot 5 after a check.
    ''' </summary>
    Private Sub inletoffz6_keydown(ByVal sender As System.Object, ByVal e As Windows.Forms.KeyEventArgs)
        If e.KeyValue = Keys.Enter Then

            Dim old_z As Double = inlet_offz(5)
            Dim old_zu As Integer = inlet_offzu(5)
            If Not IsNumeric(inletOffZ6.Text) OrElse CDbl(inletOffZ6.Text) < 0 Then
                MsgBox("Invalid Input")
                inletOffZ6.Text = CStr(old_z)
                inletOffZ6unit.SelectedIndex = old_zu
                update_crack = False
                Exit Sub
            End If
            Dim gPath1 As Drawing2D.GraphicsPath = New Drawing2D.GraphicsPath()
            Dim gReg1 As Region

            gPath1.AddRectangle(New RectangleF(CSng(returntoInch(inlet_offx(5), inlet_offxu(5))), CSng(returntoInch(CDbl(Me.inletOffZ6.Text), Me.inletOffZ6unit.SelectedIndex)), CSng(returntoInch(inlet_len, inlet_lunit)), CSng(returntoInch(inlet_wid, inlet_wunit))))
            gReg1 = New Region(gPath1)
            gPath1.Dispose()
            ' Only a non-overlapping, in-unit rectangle reaches the assignments below.
            If Not intersect_inlet(gReg1, 5) Then
                inlet_offz(5) = CDbl(inletOffZ6.Text)
                inlet_offzu(5) = inletOffZ6unit.SelectedIndex
                update_crack = True
            Else
                MsgBox("Return intersects with other returns or is going out of CRAC.", MsgBoxStyle.Information, "CoolSim")
                inletOffZ6.Text = CStr(old_z)
                inletOffZ6unit.SelectedIndex = old_zu
                update_crack = False
            End If
            gReg1.Dispose()
        Else
        End If
    End Sub

    ''' <summary>
    ''' Returns True when reg1 leaves the unit or overlaps any other return; slot s is skipped so a
    ''' moved return is tested against everything except its own old position. The array has ir_num
    ''' + 5 slots: 0 to 3 hold crlen by crwid rectangles above, right of, below and left of the
    ''' unit's rectangle at (0,0), and slot 4 + i holds return i. With inlet_num = 3 and s = 1,
    ''' slots 4 and 6 hold returns 0 and 2, slot 5 is Nothing and slot 7 is never filled.
    ''' </summary>
    Public Function intersect_inlet(ByVal reg1 As Region, ByVal s As Integer) As Boolean
        Dim ir_num As Integer
        ir_num = inlet_num
        Dim ir1(3 + ir_num + 1) As Region
        Dim i As Integer
        Dim gpth1 As Drawing2D.GraphicsPath = New Drawing2D.GraphicsPath()
        Dim has_inter As Boolean = False
        Dim reg_test As Graphics

        ' Region.IsEmpty and GetBounds need a Graphics object to evaluate a region; this one is
        ' handed to release_regions on every exit path.
        reg_test = Me.CreateGraphics

        ''''''''''''''''''''''

        gpth1.Reset()
        ' This rectangle sits directly above the unit, so a candidate that crosses the top edge
        ' overlaps it.
        gpth1.AddRectangle(New RectangleF(0, -crwid, crlen, crwid))
        ir1(0) = New Region(gpth1)

        'Make region 2

        gpth1.Reset()
        ' This rectangle sits to the right, starting at x = crlen.
        gpth1.AddRectangle(New RectangleF(crlen, 0, crlen, crwid))
        ir1(1) = New Region(gpth1)

        'Make region 3

        gpth1.Reset()
        ' This rectangle sits below, starting at y = crwid.
        gpth1.AddRectangle(New RectangleF(0, crwid, crlen, crwid))
        ir1(2) = New Region(gpth1)

        'Make region 4

        gpth1.Reset()
        ' This rectangle sits to the left, ending at x = 0.
        gpth1.AddRectangle(New RectangleF(-crlen, 0, crlen, crwid))
        ir1(3) = New Region(gpth1)

        Dim ind1 As Integer = 4
        ' The other returns are rebuilt from their stored offsets and the shared length and width,
        ' each converted to inches the same way the caller built reg1.
        For i = 0 To ir_num - 1
            If Not i = s Then
                gpth1.Reset()
                gpth1.AddRectangle(New RectangleF(CSng(returntoInch(inlet_offx(i), inlet_offxu(i))), CSng(returntoInch(inlet_offz(i), inlet_offzu(i))), CSng(returntoInch(inlet_len, inlet_lunit)), CSng(returntoInch(inlet_wid, inlet_wunit))))
                ir1(ind1 + i) = New Region(gpth1)
                Dim gg As RectangleF
                gg = ir1(ind1 + i).GetBounds(reg_test)
            Else
                ' The test loop below looks for this Nothing to skip the slot.
                ir1(ind1 + i) = Nothing
            End If
        Next i
        ' The out_of_unit test runs before the overlap loop, so a candidate outside the unit
        ' returns True without any region intersection.
        If out_of_unit(reg1, reg_test) Then
            release_regions(reg_test, gpth1, ir1)
            Return True
        End If
        ' Stopping at Length - 2 skips the last slot, which the fill loop never uses; the range
        ' covers slots 0 to ir_num + 3, which is the four border rectangles and every return.
        For i = 0 To ir1.Length - 2
            If Not (ir1(i) Is Nothing) Then
                ' Intersect changes ir1(i) in place into its overlap with reg1; reg1 itself is not
                ' modified, so the caller can still use and dispose it.
                ir1(i).Intersect(reg1)
                ' An empty overlap means no shared area with this rectangle, so the loop goes on;
                ' the first non-empty overlap ends the search with True.
                If ir1(i).IsEmpty(reg_test) Then
                    has_inter = False
                Else
                    release_regions(reg_test, gpth1, ir1)
                    Return True
                End If
            End If
        Next
        release_regions(reg_test, gpth1, ir1)
        ' Reached only when no rectangle overlapped, so has_inter is still False here.
        Return has_inter
    End Function

    ''' <summary>
    ''' Runs the same test as intersect_inlet for outlets. Slots 0 to 3 are the rectangles around
    ''' the unit, and slot 4 + i is outlet i, built from outlet_offx/outlet_offz and the shared
    ''' outlet length and width; slot s is left Nothing.
    ''' </summary>
    Public Function intersect_outlet(ByVal reg1 As Region, ByVal s As Integer) As Boolean
        Dim ir_num As Integer
        ir_num = outlet_num
        Dim ir1(3 + ir_num + 1) As Region
        Dim i As Integer
        Dim gpth1 As Drawing2D.GraphicsPath = New Drawing2D.GraphicsPath()
        Dim has_inter As Boolean = False
        Dim reg_test As Graphics

        reg_test = Me.CreateGraphics

        ''''''''''''''''''''''

        gpth1.Reset()
        gpth1.AddRectangle(New RectangleF(0, -crwid, crlen, crwid))
        ir1(0) = New Region(gpth1)

        'Make region 2

        gpth1.Reset()
        gpth1.AddRectangle(New RectangleF(crlen, 0, crlen, crwid))
        ir1(1) = New Region(gpth1)

        'Make region 3

        gpth1.Reset()
        gpth1.AddRectangle(New RectangleF(0, crwid, crlen, crwid))
        ir1(2) = New Region(gpth1)

        'Make region 4

        gpth1.Reset()
        gpth1.AddRectangle(New RectangleF(-crlen, 0, crlen, crwid))
        ir1(3) = New Region(gpth1)

        Dim ind1 As Integer = 4
        For i = 0 To ir_num - 1
            If Not i = s Then
                gpth1.Reset()
                ' Each outlet rectangle is converted to inches by returntoInch, so the caller must
                ' build reg1 in inches too.
                gpth1.AddRectangle(New RectangleF(CSng(returntoInch(outlet_offx(i), outlet_offxu(i))), CSng(returntoInch(outlet_offz(i), outlet_offzu(i))), CSng(returntoInch(outlet_len, outlet_lunit)), CSng(returntoInch(outlet_wid, outlet_wunit))))
                ir1(ind1 + i) = New Region(gpth1)
            Else
                ir1(ind1 + i) = Nothing
            End If
        Next i
        ' A candidate outside the unit is rejected before any overlap is tested.
        If out_of_unit(reg1, reg_test) Then
            release_regions(reg_test, gpth1, ir1)
            Return True
        End If
        ' Covers the four border slots and every outlet slot; the unused last slot is excluded.
        For i = 0 To ir1.Length - 2
            If Not (ir1(i) Is Nothing) Then
                ir1(i).Intersect(reg1)
                If ir1(i).IsEmpty(reg_test) Then
                    has_inter = False
                Else
                    release_regions(reg_test, gpth1, ir1)
                    Return True
                End If
            End If
        Next
        release_regions(reg_test, gpth1, ir1)
        Return has_inter
    End Function

    ''' <summary>
    ''' Converts a length to inches by unit index. Index 0 multiplies by 12, index 1 returns the
    ''' value unchanged, and indexes 2, 3 and 4 divide by 0.3048, 30.48 and 304.8 to get feet before
    ''' multiplying by 12. For example, 1 with index 2 gives 1 / 0.3048 × 12 ≈ 39.37, and 500 with
    ''' index 4 gives about 19.69. An index outside 0 to 4 falls through to the end of the function,
    ''' which yields 0.
    ''' </summary>
    Public Function returntoInch(ByVal x As Double, ByVal id As Integer) As Double
        If id = 0 Then
            Return x * 12
        ElseIf id = 1 Then
            Return x
        ElseIf id = 2 Then
            Return x / 0.3048 * 12
        ElseIf id = 3 Then
            Return x / 30.48 * 12
        ElseIf id = 4 Then
            Return x / 304.8 * 12
        End If
    End Function

    ''' <summary>
    ''' Re-expresses the shared return length in the new unit: the stored value and its old unit
    ''' index go to returntofeetindex, that result and the new index go to returnUsingUnit, and the
    ''' shown text becomes the stored value.
    ''' </summary>
    Private Sub inletLenunit_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles inletLenunit.SelectedIndexChanged
        inletLen.Text = CStr(returnUsingUnit(returntofeetindex(inlet_len, inlet_lunit), inletLenunit.SelectedIndex))
        ' The stored number is read back from the text so the box and inlet_len hold the same
        ' value.
        inlet_len = CDbl(inletLen.Text)
        ' The unit index is updated last because the conversion above must read the old index from
        ' inlet_lunit.
        inlet_lunit = inletLenunit.SelectedIndex
    End Sub

    ''' <summary>
    ''' Same conversion for the shared return width, reading the old inlet_wunit before replacing
    ''' it.
    ''' </summary>
    Private Sub inletwidUnit_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles inletwidUnit.SelectedIndexChanged
        inletWid.Text = CStr(returnUsingUnit(returntofeetindex(inlet_wid, inlet_wunit), inletwidUnit.SelectedIndex))
        inlet_wid = CDbl(inletWid.Text)
        inlet_wunit = inletwidUnit.SelectedIndex
    End Sub

    ''' <summary>
    ''' Same conversion for the X offset in slot 0. No overlap check runs on a unit change; only the
    ''' stored value and its unit index are rewritten.
    ''' </summary>
    Private Sub inletoffx1Unit_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles inletOffX1unit.SelectedIndexChanged
        inletOffX1.Text = CStr(returnUsingUnit(returntofeetindex(inlet_offx(0), inlet_offxu(0)), inletOffX1unit.SelectedIndex))
        inlet_offx(0) = CDbl(inletOffX1.Text)
        inlet_offxu(0) = inletOffX1unit.SelectedIndex
    End Sub

    ''' <summary>
    ''' X offset, slot 1.
    ''' </summary>
    Private Sub inletOffX2unit_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles inletOffX2unit.SelectedIndexChanged
        inletOffX2.Text = CStr(returnUsingUnit(returntofeetindex(inlet_offx(1), inlet_offxu(1)), inletOffX2unit.SelectedIndex))
        inlet_offx(1) = CDbl(inletOffX2.Text)
        inlet_offxu(1) = inletOffX2unit.SelectedIndex
    End Sub

    ''' <summary>
    ''' X offset, slot 2.
    ''' </summary>
    Private Sub inletOffX3unit_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles inletOffX3unit.SelectedIndexChanged
        inletOffX3.Text = CStr(returnUsingUnit(returntofeetindex(inlet_offx(2), inlet_offxu(2)), inletOffX3unit.SelectedIndex))
        inlet_offx(2) = CDbl(inletOffX3.Text)
        inlet_offxu(2) = inletOffX3unit.SelectedIndex
    End Sub

    ''' <summary>
    ''' X offset, slot 3.
    ''' </summary>
    Private Sub inletOffX4unit_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles inletOffX4unit.SelectedIndexChanged
        inletOffX4.Text = CStr(returnUsingUnit(returntofeetindex(inlet_offx(3), inlet_offxu(3)), inletOffX4unit.SelectedIndex))
        inlet_offx(3) = CDbl(inletOffX4.Text)
        inlet_offxu(3) = inletOffX4unit.SelectedIndex
    End Sub

    ''' <summary>
    ''' X offset, slot 4.
    ''' </summary>
    Private Sub inletOffX5unit_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles inletOffX5unit.SelectedIndexChanged
        inletOffX5.Text = CStr(returnUsingUnit(returntofeetindex(inlet_offx(4), inlet_offxu(4)), inletOffX5unit.SelectedIndex))
        inlet_offx(4) = CDbl(inletOffX5.Text)
        inlet_offxu(4) = inletOffX5unit.SelectedIndex
    End Sub

    ''' <summary>
    ''' Shows the sixth return's X offset in the chosen unit, as the other offset boxes do.
    ''' </summary>
    Private Sub inletOffX6unit_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles inletOffX6unit.SelectedIndexChanged
        inletOffX6.Text = CStr(returnUsingUnit(returntofeetindex(inlet_offx(5), inlet_offxu(5)), inletOffX6unit.SelectedIndex))
        inlet_offx(5) = CDbl(inletOffX6.Text)
        inlet_offxu(5) = inletOffX6unit.SelectedIndex
    End Sub

    ''' <summary>
    ''' Z offset, slot 0; inlet_offzu(0) must still hold the old index while the conversion runs.
    ''' </summary>
    Private Sub inletoffz1Unit_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles inletOffZ1unit.SelectedIndexChanged
        inletOffZ1.Text = CStr(returnUsingUnit(returntofeetindex(inlet_offz(0), inlet_offzu(0)), inletOffZ1unit.SelectedIndex))
        inlet_offz(0) = CDbl(inletOffZ1.Text)
        inlet_offzu(0) = inletOffZ1unit.SelectedIndex
    End Sub

    ''' <summary>
    ''' Z offset, slot 1.
    ''' </summary>
    Private Sub inletoffz2unit_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles inletOffZ2unit.SelectedIndexChanged
        inletOffZ2.Text = CStr(returnUsingUnit(returntofeetindex(inlet_offz(1), inlet_offzu(1)), inletOffZ2unit.SelectedIndex))
        inlet_offz(1) = CDbl(inletOffZ2.Text)
        inlet_offzu(1) = inletOffZ2unit.SelectedIndex
    End Sub

    ''' <summary>
    ''' Z offset, slot 2.
    ''' </summary>
    Private Sub inletoffz3unit_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles inletOffZ3unit.SelectedIndexChanged
        inletOffZ3.Text = CStr(returnUsingUnit(returntofeetindex(inlet_offz(2), inlet_offzu(2)), inletOffZ3unit.SelectedIndex))
        inlet_offz(2) = CDbl(inletOffZ3.Text)
        inlet_offzu(2) = inletOffZ3unit.SelectedIndex
    End Sub

    ''' <summary>
    ''' Z offset, slot 3.
    ''' </summary>
    Private Sub inletoffz4unit_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles inletOffZ4unit.SelectedIndexChanged
        inletOffZ4.Text = CStr(returnUsingUnit(returntofeetindex(inlet_offz(3), inlet_offzu(3)), inletOffZ4unit.SelectedIndex))
        inlet_offz(3) = CDbl(inletOffZ4.Text)
        inlet_offzu(3) = inletOffZ4unit.SelectedIndex
    End Sub

    ''' <summary>
    ''' Z offset, slot 4.
    ''' </summary>
    Private Sub inletoffz5unit_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles inletOffZ5unit.SelectedIndexChanged
        inletOffZ5.Text = CStr(returnUsingUnit(returntofeetindex(inlet_offz(4), inlet_offzu(4)), inletOffZ5unit.SelectedIndex))
        inlet_offz(4) = CDbl(inletOffZ5.Text)
        inlet_offzu(4) = inletOffZ5unit.SelectedIndex
    End Sub

    ''' <summary>
    ''' Z offset, slot 5.
    ''' </summary>
    Private Sub inletoffz6unit_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles inletOffZ6unit.SelectedIndexChanged
        inletOffZ6.Text = CStr(returnUsingUnit(returntofeetindex(inlet_offz(5), inlet_offzu(5)), inletOffZ6unit.SelectedIndex))
        inlet_offz(5) = CDbl(inletOffZ6.Text)
        inlet_offzu(5) = inletOffZ6unit.SelectedIndex
    End Sub

    ''' <summary>
    ''' Same conversion for the shared outlet length; outlet_lunit is read before it is replaced.
    ''' </summary>
    Private Sub outletLenunit_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles outletLenUnit.SelectedIndexChanged
        outletLen.Text = CStr(returnUsingUnit(returntofeetindex(outlet_len, outlet_lunit), outletLenUnit.SelectedIndex))
        outlet_len = CDbl(outletLen.Text)
        outlet_lunit = outletLenUnit.SelectedIndex
    End Sub

    ''' <summary>
    ''' Same conversion for the shared outlet width, reading the old outlet_wunit first.
    ''' </summary>
    Private Sub outletwidUnit_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles outletWidUnit.SelectedIndexChanged
        outletWid.Text = CStr(returnUsingUnit(returntofeetindex(outlet_wid, outlet_wunit), outletWidUnit.SelectedIndex))
        outlet_wid = CDbl(outletWid.Text)
        outlet_wunit = outletWidUnit.SelectedIndex
    End Sub

End Class
