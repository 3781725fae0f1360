' Validates offset edits for the supply (outlet) and return (inlet) openings of a CRAC unit,
' committing each value only after a geometry check. Each handler runs when Return is pressed in
' one text box. It keeps the stored offset and unit index, rejects text that is not a non-negative
' number, then converts the candidate position and the shared opening length and width to inches
' and builds a rectangle region. intersect_outlet or intersect_inlet judges that region for the
' edited slot. A clear result writes the new offset and unit into parallel arrays; otherwise the
' box and its unit selector are put back, and update_crack records which outcome happened.
Imports System.Math
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports Welvoro.MathHelper
Imports GO = GraphicObjects
Imports System.Drawing.Printing
Imports System.Printing
Imports System.Runtime.Serialization.Formatters.Binary

Partial Public Class CracRSDimXZForm
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "


#End Region

#Region " Microsoft Code "
  
#Region "Update Crack......"
    ''' <summary>
    ''' Handles the x offset typed into the fifth outlet box, which maps to zero-based slot 4 of
    ''' outlet_offx and outlet_offxu. Only the Return key starts validation, so other keystrokes
    ''' just edit the text without checks.
    ''' </summary>
    Private Sub outletoffx5_keydown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles outletOffX5.KeyDown
        If (e.KeyValue = Keys.Return) Then
            ' The stored value and unit index are captured before anything else, so that both
            ' rejection paths can restore the box and its unit list to the last committed pair.
            Dim oldtext As Double = outlet_offx(4)
            Dim oldindex As Integer = outlet_offxu(4)
            ' Text that is not a number and negative values fail here; zero passes on to the
            ' geometry check.
            If (Not IsNumeric(outletOffX5.Text) OrElse outletOffX5.Text < 0) Then
                ' For example, "abc" fails IsNumeric, and OrElse then skips the comparison, so no
                ' conversion error occurs. The text "-3" converts to -3 and fails the second test.
                MsgBox("Invalid Input")
                ' Assigning the stored Double back to Text turns it into its string form. The unit
                ' index is reset as well, so the value shown and its unit stay paired.
                outletOffX5.Text = oldtext
                outletOffX5unit.SelectedIndex = oldindex
                update_crack = False
                ' Leaving here means an invalid entry never reaches the region building or the
                ' intersection check below.
                Exit Sub
            End If
            Dim ingps As GraphicsPath
            ingps = New GraphicsPath
            ingps.Reset()
            ' The rectangle is in inches. Its x is the candidate offset from the box, its y is the
            ' stored z offset of the same slot, its width is outlet_len and its height is
            ' outlet_wid. Each value goes through returntoInch with its own unit index, so length
            ' runs along x and width along z.
            ingps.AddRectangle(New RectangleF(CSng(returntoInch(outletOffX5.Text, outletOffX5unit.SelectedIndex)), _
                                              CSng(returntoInch(outlet_offz(4), outlet_offzu(4))), CSng(returntoInch(outlet_len, outlet_lunit)), _
                                              CSng(returntoInch(outlet_wid, outlet_wunit))))
            Dim reg As New Region(ingps)
            ' Slot 4 is passed along with the region. It is the same slot this handler writes when
            ' the check passes.
            Dim hit As Boolean = intersect_outlet(reg, 4)
            ' Both GDI+ objects are disposed before branching, so neither outcome keeps them
            ' alive; only the Boolean result is used afterwards.
            reg.Dispose()
            ingps.Dispose()
            If (hit = False) Then
                ' The text converts implicitly on assignment. The unit index is stored beside it
                ' so that later calls to returntoInch read the value in the unit it was entered
                ' in.
                outlet_offx(4) = outletOffX5.Text
                outlet_offxu(4) = outletOffX5unit.SelectedIndex
                ' update_crack becomes True only on this commit path; every rejection branch in
                ' this file sets it False.
                update_crack = True
            Else
                ' A rejected position leaves outlet_offx and outlet_offxu untouched, and the box
                ' shows the last accepted value and unit again.
                MsgBox("Supply intersects with other supplies or is going out of CRAC.", MsgBoxStyle.Information + MsgBoxStyle.OkOnly, "CoolSim")
                outletOffX5.Text = oldtext
                outletOffX5unit.SelectedIndex = oldindex
                update_crack = False
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same flow as the fifth box, but for the sixth outlet box, which maps to slot 5 of the outlet
    ''' x arrays.
    ''' </summary>
    Private Sub outletoffx6_keydown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles outletOffX6.KeyDown
        If (e.KeyValue = Keys.Return) Then
            Dim oldtext As Double = outlet_offx(5)
            Dim oldindex As Integer = outlet_offxu(5)
            ' A zero offset passes this test and is judged only by the geometry check.
            If (Not IsNumeric(outletOffX6.Text) OrElse outletOffX6.Text < 0) Then
                MsgBox("Invalid Input")
                outletOffX6.Text = oldtext
                outletOffX6unit.SelectedIndex = oldindex
                update_crack = False
                Exit Sub
            End If
            Dim ingps As GraphicsPath
            ingps = New GraphicsPath
            ingps.Reset()
            ' The rectangle is made from the typed x value, the stored outlet_offz(5) with its
            ' unit, and the shared outlet length and width, all in inches.
            ingps.AddRectangle(New RectangleF(CSng(returntoInch(outletOffX6.Text, outletOffX6unit.SelectedIndex)), _
                                              CSng(returntoInch(outlet_offz(5), outlet_offzu(5))), CSng(returntoInch(outlet_len, outlet_lunit)), _
                                              CSng(returntoInch(outlet_wid, outlet_wunit))))
            Dim reg As New Region(ingps)
            ' The intersection is tested for slot 5, matching the array index written in the
            ' success branch.
            Dim hit As Boolean = intersect_outlet(reg, 5)
            reg.Dispose()
            ingps.Dispose()
            If (hit = False) Then
                ' Only the x offset and its unit change here; the stored z offset of slot 5
                ' already formed part of the tested rectangle.
                outlet_offx(5) = outletOffX6.Text
                outlet_offxu(5) = outletOffX6unit.SelectedIndex
                update_crack = True
            Else
                MsgBox("Supply intersects with other supplies or is going out of CRAC.", MsgBoxStyle.Information + MsgBoxStyle.OkOnly, "CoolSim")
                ' Restoring both the text and the unit keeps the box consistent with
                ' outlet_offx(5) and outlet_offxu(5).
                outletOffX6.Text = oldtext
                outletOffX6unit.SelectedIndex = oldindex
                update_crack = False
            End If
        End If
    End Sub

    ''' <summary>
    ''' The z offset handlers mirror the x ones with the roles swapped: the stored x offset stays
    ''' fixed and the typed z value becomes the rectangle's y coordinate. This one covers the first
    ''' box, slot 0.
    ''' </summary>
    Private Sub outletoffz1_keydown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles outletOffZ1.KeyDown
        If (e.KeyValue = Keys.Return) Then
            ' The old z value and its unit index come from outlet_offz and outlet_offzu, not from
            ' the x arrays.
            Dim oldtext As Double = outlet_offz(0)
            Dim oldindex As Integer = outlet_offzu(0)
            If (Not IsNumeric(outletOffZ1.Text) OrElse outletOffZ1.Text < 0) Then
                MsgBox("Invalid Input")
                outletOffZ1.Text = oldtext
                outletOffZ1unit.SelectedIndex = oldindex
                update_crack = False
                Exit Sub
            End If
            Dim ingps As GraphicsPath
            ingps = New GraphicsPath

            ' For box Z1 the tested rectangle is, in inches, x = outlet_offx(0), y = the typed z,
            ' width = outlet_len and height = outlet_wid.
            ingps.AddRectangle(New RectangleF(CSng(returntoInch(outlet_offx(0), outlet_offxu(0))), _
                                              CSng(returntoInch(outletOffZ1.Text, outletOffZ1unit.SelectedIndex)), CSng(returntoInch(outlet_len, outlet_lunit)), _
                                              CSng(returntoInch(outlet_wid, outlet_wunit))))
            Dim reg As New Region(ingps)
            ' The check is for slot 0, so the region is judged as the new position of the first
            ' supply.
            Dim hit As Boolean = intersect_outlet(reg, 0)
            reg.Dispose()
            ingps.Dispose()
            If (hit = False) Then
                ' Only outlet_offz and outlet_offzu are written; slot 0's x offset keeps its
                ' value.
                outlet_offz(0) = outletOffZ1.Text
                outlet_offzu(0) = outletOffZ1unit.SelectedIndex
                update_crack = True
            Else
                MsgBox("Supply intersects with other supplies or is going out of CRAC.", MsgBoxStyle.Information + MsgBoxStyle.OkOnly, "CoolSim")
                outletOffZ1.Text = oldtext
                outletOffZ1unit.SelectedIndex = oldindex
                update_crack = False
            End If
        End If
    End Sub

    ''' <summary>
    ''' Second z offset box, slot 1 of outlet_offz and outlet_offzu.
    ''' </summary>
    Private Sub outletoffz2_keydown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles outletOffZ2.KeyDown
        If (e.KeyValue = Keys.Return) Then
            Dim oldtext As Double = outlet_offz(1)
            Dim oldindex As Integer = outlet_offzu(1)
            If (Not IsNumeric(outletOffZ2.Text) OrElse outletOffZ2.Text < 0) Then
                MsgBox("Invalid Input")
                outletOffZ2.Text = oldtext
                outletOffZ2unit.SelectedIndex = oldindex
                update_crack = False
                Exit Sub
            End If
            Dim ingps As GraphicsPath
            ingps = New GraphicsPath

            ' The stored x offset of slot 1 with its own unit fixes the rectangle's left edge, and
            ' the typed z text sets its top.
            ingps.AddRectangle(New RectangleF(CSng(returntoInch(outlet_offx(1), outlet_offxu(1))), _
                                              CSng(returntoInch(outletOffZ2.Text, outletOffZ2unit.SelectedIndex)), CSng(returntoInch(outlet_len, outlet_lunit)), _
                                              CSng(returntoInch(outlet_wid, outlet_wunit))))
            Dim reg As New Region(ingps)
            Dim hit As Boolean = intersect_outlet(reg, 1)
            reg.Dispose()
            ingps.Dispose()
            If (hit = False) Then
                ' Reaching this line means the region for slot 1 passed intersect_outlet, so the
                ' text is converted and stored along with the unit chosen next to it.
                outlet_offz(1) = outletOffZ2.Text
                outlet_offzu(1) = outletOffZ2unit.SelectedIndex
                update_crack = True
            Else
                MsgBox("Supply intersects with other supplies or is going out of CRAC.", MsgBoxStyle.Information + MsgBoxStyle.OkOnly, "CoolSim")
                outletOffZ2.Text = oldtext
                outletOffZ2unit.SelectedIndex = oldindex
                update_crack = False
            End If
        End If
    End Sub

    ''' <summary>
    ''' Third z offset box, slot 2. Any key other than Return falls through without touching state.
    ''' </summary>
    Private Sub outletoffz3_keydown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles outletOffZ3.KeyDown
        If (e.KeyValue = Keys.Return) Then
            Dim oldtext As Double = outlet_offz(2)
            Dim oldindex As Integer = outlet_offzu(2)
            If (Not IsNumeric(outletOffZ3.Text) OrElse outletOffZ3.Text < 0) Then
                MsgBox("Invalid Input")
                outletOffZ3.Text = oldtext
                outletOffZ3unit.SelectedIndex = oldindex
                update_crack = False
                Exit Sub
            End If
            Dim ingps As GraphicsPath
            ingps = New GraphicsPath

            ' The typed z value and its unit index are converted together, so a value entered in
            ' another unit is compared in inches like the stored dimensions.
            ingps.AddRectangle(New RectangleF(CSng(returntoInch(outlet_offx(2), outlet_offxu(2))), _
                                              CSng(returntoInch(outletOffZ3.Text, outletOffZ3unit.SelectedIndex)), CSng(returntoInch(outlet_len, outlet_lunit)), _
                                              CSng(returntoInch(outlet_wid, outlet_wunit))))
            Dim reg As New Region(ingps)
            Dim hit As Boolean = intersect_outlet(reg, 2)
            reg.Dispose()
            ingps.Dispose()
            If (hit = False) Then
                outlet_offz(2) = outletOffZ3.Text
                outlet_offzu(2) = outletOffZ3unit.SelectedIndex
                ' A committed entry is the only case that leaves update_crack True after this
                ' handler.
                update_crack = True
            Else
                MsgBox("Supply intersects with other supplies or is going out of CRAC.", MsgBoxStyle.Information + MsgBoxStyle.OkOnly, "CoolSim")
                outletOffZ3.Text = oldtext
                outletOffZ3unit.SelectedIndex = oldindex
                update_crack = False
            End If
        End If
    End Sub

    ''' <summary>
    ''' Fourth z offset box, slot 3 of the outlet z arrays.
    ''' </summary>
    Private Sub outletoffz4_keydown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles outletOffZ4.KeyDown
        If (e.KeyValue = Keys.Return) Then
            Dim oldtext As Double = outlet_offz(3)
            Dim oldindex As Integer = outlet_offzu(3)
            ' Negative text such as "-0.5" is numeric but fails the second test, so the stored
            ' slot 3 values come back into the box.
            If (Not IsNumeric(outletOffZ4.Text) OrElse outletOffZ4.Text < 0) Then
                MsgBox("Invalid Input")
                outletOffZ4.Text = oldtext
                outletOffZ4unit.SelectedIndex = oldindex
                update_crack = False
                Exit Sub
            End If
            Dim ingps As GraphicsPath
            ingps = New GraphicsPath

            ingps.AddRectangle(New RectangleF(CSng(returntoInch(outlet_offx(3), outlet_offxu(3))), _
                                              CSng(returntoInch(outletOffZ4.Text, outletOffZ4unit.SelectedIndex)), CSng(returntoInch(outlet_len, outlet_lunit)), _
                                              CSng(returntoInch(outlet_wid, outlet_wunit))))
            Dim reg As New Region(ingps)
            ' The result for slot 3 decides between committing and restoring; nothing is stored
            ' before this point.
            Dim hit As Boolean = intersect_outlet(reg, 3)
            reg.Dispose()
            ingps.Dispose()
            If (hit = False) Then
                outlet_offz(3) = outletOffZ4.Text
                outlet_offzu(3) = outletOffZ4unit.SelectedIndex
                update_crack = True
            Else
                MsgBox("Supply intersects with other supplies or is going out of CRAC.", MsgBoxStyle.Information + MsgBoxStyle.OkOnly, "CoolSim")
                outletOffZ4.Text = oldtext
                outletOffZ4unit.SelectedIndex = oldindex
                update_crack = False
            End If
        End If
    End Sub

    ''' <summary>
    ''' Fifth z offset box, slot 4. It pairs with the fifth x box, which reads outlet_offz(4) as its
    ''' fixed y.
    ''' </summary>
    Private Sub outletoffz5_keydown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles outletOffZ5.KeyDown
        If (e.KeyValue = Keys.Return) Then
            Dim oldtext As Double = outlet_offz(4)
            Dim oldindex As Integer = outlet_offzu(4)
            If (Not IsNumeric(outletOffZ5.Text) OrElse outletOffZ5.Text < 0) Then
                MsgBox("Invalid Input")
                outletOffZ5.Text = oldtext
                outletOffZ5unit.SelectedIndex = oldindex
                update_crack = False
                Exit Sub
            End If
            Dim ingps As GraphicsPath
            ingps = New GraphicsPath

            ' The rectangle uses outlet_offx(4), the same x value the fifth x box writes, so a
            ' change made there affects this check.
            ingps.AddRectangle(New RectangleF(CSng(returntoInch(outlet_offx(4), outlet_offxu(4))), _
                                              CSng(returntoInch(outletOffZ5.Text, outletOffZ5unit.SelectedIndex)), CSng(returntoInch(outlet_len, outlet_lunit)), _
                                              CSng(returntoInch(outlet_wid, outlet_wunit))))
            Dim reg As New Region(ingps)
            Dim hit As Boolean = intersect_outlet(reg, 4)
            reg.Dispose()
            ingps.Dispose()
            If (hit = False) Then
                ' After this write, the fifth x box uses the new outlet_offz(4) as the y of its
                ' own rectangle.
                outlet_offz(4) = outletOffZ5.Text
                outlet_offzu(4) = outletOffZ5unit.SelectedIndex
                update_crack = True
            Else
                MsgBox("Supply intersects with other supplies or is going out of CRAC.", MsgBoxStyle.Information + MsgBoxStyle.OkOnly, "CoolSim")
                outletOffZ5.Text = oldtext
                outletOffZ5unit.SelectedIndex = oldindex
                update_crack = False
            End If
        End If
    End Sub

    ''' <summary>
    ''' Sixth z offset box, slot 5, the highest outlet slot handled in this file.
    ''' </summary>
    Private Sub outletoffz6_keydown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles outletOffZ6.KeyDown
        If (e.KeyValue = Keys.Return) Then
            Dim oldtext As Double = outlet_offz(5)
            Dim oldindex As Integer = outlet_offzu(5)
            If (Not IsNumeric(outletOffZ6.Text) OrElse outletOffZ6.Text < 0) Then
                MsgBox("Invalid Input")
                outletOffZ6.Text = oldtext
                outletOffZ6unit.SelectedIndex = oldindex
                update_crack = False
                Exit Sub
            End If
            Dim ingps As GraphicsPath
            ingps = New GraphicsPath

            ' The x is the stored outlet_offx(5) and the y is the typed z, both converted to
            ' inches before the region is built.
            ingps.AddRectangle(New RectangleF(CSng(returntoInch(outlet_offx(5), outlet_offxu(5))), _
                                              CSng(returntoInch(outletOffZ6.Text, outletOffZ6unit.SelectedIndex)), CSng(returntoInch(outlet_len, outlet_lunit)), _
                                              CSng(returntoInch(outlet_wid, outlet_wunit))))
            Dim reg As New Region(ingps)
            Dim hit As Boolean = intersect_outlet(reg, 5)
            reg.Dispose()
            ingps.Dispose()
            If (hit = False) Then
                outlet_offz(5) = outletOffZ6.Text
                outlet_offzu(5) = outletOffZ6unit.SelectedIndex
                update_crack = True
            Else
                MsgBox("Supply intersects with other supplies or is going out of CRAC.", MsgBoxStyle.Information + MsgBoxStyle.OkOnly, "CoolSim")
                outletOffZ6.Text = oldtext
                outletOffZ6unit.SelectedIndex = oldindex
                ' The restore path resets update_crack to False, even when an earlier edit had set
                ' it True.
                update_crack = False
            End If
        End If
    End Sub

    ''' <summary>
    ''' The inlet handlers follow the outlet pattern. They read inlet_offx, inlet_offz, inlet_len,
    ''' inlet_wid and their unit indexes, call intersect_inlet, and name a return rather than a
    ''' supply in the message. This one covers the first inlet x box, slot 0.
    ''' </summary>
    Private Sub inletoffx1_keydown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles inletOffX1.KeyDown
        If (e.KeyValue = Keys.Return) Then

            ' The stored inlet x offset and its unit for slot 0 are kept for restoring after
            ' either rejection.
            Dim oldtext As Double = inlet_offx(0)
            Dim oldindex As Integer = inlet_offxu(0)
            If (Not IsNumeric(inletOffX1.Text) OrElse inletOffX1.Text < 0) Then
                MsgBox("Invalid Input")
                inletOffX1.Text = oldtext
                inletOffX1unit.SelectedIndex = oldindex
                update_crack = False
                Exit Sub
            End If
            Dim ingps As GraphicsPath
            ingps = New GraphicsPath
            ingps.Reset()
            ' The inlet rectangle is, in inches, x = the typed value, y = inlet_offz(0), width =
            ' inlet_len and height = inlet_wid, so inlet openings share one length and one width
            ' just as the outlets do.
            ingps.AddRectangle(New RectangleF(CSng(returntoInch(inletOffX1.Text, inletOffX1unit.SelectedIndex)), _
                                              CSng(returntoInch(inlet_offz(0), inlet_offzu(0))), CSng(returntoInch(inlet_len, inlet_lunit)), _
                                              CSng(returntoInch(inlet_wid, inlet_wunit))))
            Dim reg As New Region(ingps)
            ' The region goes to intersect_inlet with slot 0, the index written on success.
            Dim hit As Boolean = intersect_inlet(reg, 0)
            reg.Dispose()
            ingps.Dispose()
            If (hit = False) Then
                ' On success the inlet x value and unit for slot 0 are stored, and inlet_offz is
                ' left unchanged.
                inlet_offx(0) = inletOffX1.Text
                inlet_offxu(0) = inletOffX1unit.SelectedIndex
                update_crack = True
            Else
                ' The message wording refers to returns, which keeps inlet rejections apart from
                ' the supply message used by the outlet handlers.
                MsgBox("Return intersects with other returns or is going out of CRAC.", MsgBoxStyle.Information + MsgBoxStyle.OkOnly, "CoolSim")
                inletOffX1.Text = oldtext
                inletOffX1unit.SelectedIndex = oldindex
                update_crack = False
            End If
        End If
    End Sub

    ''' <summary>
    ''' Second inlet x box, slot 1 of inlet_offx and inlet_offxu.
    ''' </summary>
    Private Sub inletoffx2_keydown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles inletOffX2.KeyDown
        If (e.KeyValue = Keys.Return) Then
            Dim oldtext As Double = inlet_offx(1)
            Dim oldindex As Integer = inlet_offxu(1)
            If (Not IsNumeric(inletOffX2.Text) OrElse inletOffX2.Text < 0) Then
                MsgBox("Invalid Input")
                inletOffX2.Text = oldtext
                inletOffX2unit.SelectedIndex = oldindex
                update_crack = False
                Exit Sub
            End If
            Dim ingps As GraphicsPath
            ingps = New GraphicsPath

            ' The y coordinate comes from inlet_offz(1) with its unit, so the z offset already
            ' stored for this return keeps its place while x is tested.
            ingps.AddRectangle(New RectangleF(CSng(returntoInch(inletOffX2.Text, inletOffX2unit.SelectedIndex)), _
                                              CSng(returntoInch(inlet_offz(1), inlet_offzu(1))), CSng(returntoInch(inlet_len, inlet_lunit)), _
                                              CSng(returntoInch(inlet_wid, inlet_wunit))))
            Dim reg As New Region(ingps)
            Dim hit As Boolean = intersect_inlet(reg, 1)
            reg.Dispose()
            ingps.Dispose()
            If (hit = False) Then
                ' The text converts on assignment into inlet_offx(1), with the unit index stored
                ' alongside.
                inlet_offx(1) = inletOffX2.Text
                inlet_offxu(1) = inletOffX2unit.SelectedIndex
                update_crack = True
            Else
                MsgBox("Return intersects with other returns or is going out of CRAC.", MsgBoxStyle.Information + MsgBoxStyle.OkOnly, "CoolSim")
                inletOffX2.Text = oldtext
                inletOffX2unit.SelectedIndex = oldindex
                update_crack = False
            End If
        End If
    End Sub

    ''' <summary>
    ''' Third inlet x box, slot 2.
    ''' </summary>
    Private Sub inletoffx3_keydown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles inletOffX3.KeyDown
        If (e.KeyValue = Keys.Return) Then

            Dim oldtext As Double = inlet_offx(2)
            Dim oldindex As Integer = inlet_offxu(2)
            If (Not IsNumeric(inletOffX3.Text) OrElse inletOffX3.Text < 0) Then
                MsgBox("Invalid Input")
                inletOffX3.Text = oldtext
                inletOffX3unit.SelectedIndex = oldindex
                update_crack = False
                Exit Sub
            End If
            Dim ingps As GraphicsPath
            ingps = New GraphicsPath
            ingps.Reset()
            ingps.AddRectangle(New RectangleF(CSng(returntoInch(inletOffX3.Text, inletOffX3unit.SelectedIndex)), _
                                              CSng(returntoInch(inlet_offz(2), inlet_offzu(2))), CSng(returntoInch(inlet_len, inlet_lunit)), _
                                              CSng(returntoInch(inlet_wid, inlet_wunit))))
            Dim reg As New Region(ingps)
            ' Slot 2 is checked with intersect_inlet, and the outcome sets update_crack to True on
            ' commit or False on rejection.
            Dim hit As Boolean = intersect_inlet(reg, 2)
            reg.Dispose()
            ingps.Dispose()
            If (hit = False) Then
                inlet_offx(2) = inletOffX3.Text
                inlet_offxu(2) = inletOffX3unit.SelectedIndex
                update_crack = True
            Else
                MsgBox("Return intersects with other returns or is going out of CRAC.", MsgBoxStyle.Information + MsgBoxStyle.OkOnly, "CoolSim")
                inletOffX3.Text = oldtext
                inletOffX3unit.SelectedIndex = oldindex
                update_crack = False
            End If
        End If
    End Sub

    ''' <summary>
    ''' Fourth inlet x box, slot 3.
    ''' </summary>
    Private Sub inletoffx4_keydown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles inletOffX4.KeyDown
        If (e.KeyValue = Keys.Return) Then

            Dim oldtext As Double = inlet_offx(3)
            Dim oldindex As Integer = inlet_offxu(3)
            ' Text that is not a number or is negative restores inlet_offx(3) and its unit, then
            ' exits before any GDI+ object is created.
            If (Not IsNumeric(inletOffX4.Text) OrElse inletOffX4.Text < 0) Then
                MsgBox("Invalid Input")
                inletOffX4.Text = oldtext
                inletOffX4unit.SelectedIndex = oldindex
                update_crack = False
                Exit Sub
            End If
            Dim ingps As GraphicsPath
            ingps = New GraphicsPath
            ingps.Reset()
            ingps.AddRectangle(New RectangleF(CSng(returntoInch(inletOffX4.Text, inletOffX4unit.SelectedIndex)), _
                                              CSng(returntoInch(inlet_offz(3), inlet_offzu(3))), CSng(returntoInch(inlet_len, inlet_lunit)), _
                                              CSng(returntoInch(inlet_wid, inlet_wunit))))
            Dim reg As New Region(ingps)
            ' The check is for slot 3; commit and restore both act only on index 3 of the inlet x
            ' arrays.
            Dim hit As Boolean = intersect_inlet(reg, 3)
            reg.Dispose()
            ingps.Dispose()
            If (hit = False) Then
                inlet_offx(3) = inletOffX4.Text
                inlet_offxu(3) = inletOffX4unit.SelectedIndex
                update_crack = True
            Else
                MsgBox("Return intersects with other returns or is going out of CRAC.", MsgBoxStyle.Information + MsgBoxStyle.OkOnly, "CoolSim")
                inletOffX4.Text = oldtext
                inletOffX4unit.SelectedIndex = oldindex
                update_crack = False
            End If
        End If
    End Sub

    ''' <summary>
    ''' Fifth inlet x box, slot 4, handled the same way as the other inlet x boxes.
    ''' </summary>
    Private Sub inletoffx5_keydown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles inletOffX5.KeyDown
        If (e.KeyValue = Keys.Return) Then

            Dim oldtext As Double = inlet_offx(4)
            Dim oldindex As Integer = inlet_offxu(4)
            If (Not IsNumeric(inletOffX5.Text) OrElse inletOffX5.Text < 0) Then
                MsgBox("Invalid Input")
                inletOffX5.Text = oldtext
                inletOffX5unit.SelectedIndex = oldindex
                update_crack = False
                Exit Sub
            End If
            Dim ingps As GraphicsPath
            ingps = New GraphicsPath
            ingps.Reset()
            ' The rectangle is built from the typed x, inlet_offz(4) and the shared inlet length
            ' and width, each converted by returntoInch with its own unit index.
            ingps.AddRectangle(New RectangleF(CSng(returntoInch(inletOffX5.Text, inletOffX5unit.SelectedIndex)), _
                                              CSng(returntoInch(inlet_offz(4), inlet_offzu(4))), CSng(returntoInch(inlet_len, inlet_lunit)), _
                                              CSng(returntoInch(inlet_wid, inlet_wunit))))
            Dim reg As New Region(ingps)
            Dim hit As Boolean = intersect_inlet(reg, 4)
            reg.Dispose()
            ingps.Dispose()
            If (hit = False) Then
                ' Committing slot 4 stores both the value and its unit, so the pair stays
                ' consistent for later conversions.
                inlet_offx(4) = inletOffX5.Text
                inlet_offxu(4) = inletOffX5unit.SelectedIndex
                update_crack = True
            Else
                ' On rejection, inlet_offx(4) and inlet_offxu(4) keep their previous values and
                ' the box shows them again.
                MsgBox("Return intersects with other returns or is going out of CRAC.", MsgBoxStyle.Information + MsgBoxStyle.OkOnly, "CoolSim")
                inletOffX5.Text = oldtext
                inletOffX5unit.SelectedIndex = oldindex
                update_crack = False
            End If
        End If
    End Sub

#End Region

#End Region

End Class
