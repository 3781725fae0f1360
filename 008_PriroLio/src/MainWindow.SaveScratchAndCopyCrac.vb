' Records undo snapshots of the design surface in a per-process scratch folder, and copies an
' existing CRAC entry N times at a fixed offset. SaveTheScratch writes the surface to one of five
' rotating numbered files, pushes the slot path onto sfname and advances undo_count and undo_level
' together. copyTheCRAC finds the source entry by graphic name. For each copy it fills the
' crackObject slot at crack_count member by member, draws the copy on DesignSurface1 and turns the
' snapped screen position back into the entry's own units. A copy that intersects other objects or
' is taller than the room has its drawings removed and its slot marked inactive, and no further
' copies are made.
Option Strict Off
Option Explicit On

Imports System.Drawing.Imaging
Imports System.IO
Imports System.Security.Permissions
Imports System.Data.SqlClient
Imports System.IO.File
Imports System.Drawing.Drawing2D
Imports PriroLio.GraphicObjects
Partial Public Class MainWindow
    Inherits System.Windows.Forms.Form

#Region "Public declarations"

    Public Sub SaveTheScratch()
        Dim ua As Integer
        Dim myProc As Process = Process.GetCurrentProcess
        Dim user_path As String = getUserWorkingDir()
        ' The folder is the user working dir plus Scratch plus the process id with _Scratch, so
        ' separate running instances write to separate folders; CreateDirectory does nothing when
        ' the folder already exists.
        scratch_dir = user_path + "\Scratch" + "\" + myProc.Id.ToString + "_Scratch"
        Dim scratch_field As String = scratch_dir
        System.IO.Directory.CreateDirectory(scratch_field)
        Dim strmodFileName As String

        ' undo_count cycles through 0 to 4, so at most five snapshot files exist. After five saves
        ' undo_count is 5; the sixth call resets it to 0 and sets undo_level to 4, and the
        ' increments below leave 1 and 5, with slot 0 overwritten.
        If undo_count > 4 Then
            undo_count = 0
            undo_level = 4
        End If
        ' The pushed entry is the folder plus the slot number without the file suffix, for example
        ' ...\1234_Scratch\2, while the file written next is ...\1234_Scratch\2scratch.gds.
        sfname.Push(scratch_field + "\" + undo_count.ToString)
        DesignSurface1.SaveToFile(scratch_field + "\" + undo_count.ToString + "scratch.gds")
        ' SaveTheDtc runs after the surface file is written and before the counters advance, so it
        ' sees the same undo_count as the slot just used.
        SaveTheDtc()
        undo_level += 1
        undo_count += 1
    End Sub
#End Region

    ''' <summary>
    ''' selectObj names the source entry, dx and dz are added to its position after
    ''' returntofeetindex has converted it, and N is how many copies to attempt; each copy goes into
    ''' crackObject(crack_count), so the array must have room past crack_count.
    ''' </summary>
    Public Sub copyTheCRAC(ByVal selectObj As GraphicObject, ByVal dx As Double, ByVal dz As Double, ByVal N As Integer)
        Dim i As Integer
        Dim Crac_ids As Integer
        Crac_ids = Crac_id
        DesignSurface1.SelectedObject = Nothing
        ' Only active entries (flag True) below crack_count are searched, and the first name match
        ' wins; if none matches, Crac_id keeps the value it had before the call and that entry
        ' becomes the source.
        For i = 0 To crack_count - 1
            If crackObject(i).flag = True Then
                If selectObj.Name = crackObject(i).name Then
                    DesignSurface1.SelectedObject = crackObject(i).crackGraphicObject
                    editCrackUpdate()
                    Crac_id = i
                    GoTo 100
                End If
            End If
        Next
100:    Dim x_unit, z_unit As Double, xs As Integer, zs As Double
        Dim p As Integer
        For p = 0 To N - 1
            ' The position is read from the Crac_id entry on every pass and this method does not
            ' reassign Crac_id inside the loop, so each copy is offset from that entry.
            x_unit = returntofeetindex(crackObject(Crac_id).XPos, crackObject(Crac_id).Xunit)
            z_unit = returntofeetindex(crackObject(Crac_id).YPos, crackObject(Crac_id).Yunit)
            x_unit = x_unit + dx
            z_unit = z_unit + dz
            Dim h, g, k As Integer
            ' Example: crack_count 3, existing names CRAC_1, CRAC_2, CRAC_4, text CRAC_1. The
            ' first clash gives CRAC_4 and k 5, the rescan clashes again and gives CRAC_5, and the
            ' next scan passes. Entries with flag False are still compared.
            k = crack_count + 1
            For h = 0 To crack_count - 1
                ' A clash is replaced by CRAC_ plus k, starting at crack_count + 1; k then grows
                ' and the names are checked again from the start.
                If (crackName.Text = crackObject(h).name) Then
                    crackName.Text = "CRAC_" + k.ToString
                    k += 1
                    h = -1
                End If
            Next
            Dim crac_start_ox, crac_start_oy, crac_end_ox, crac_end_oy, ctls, ctrs As Double
            Dim cbls, cbrs As Double
            Dim ox, oy As Double
            Dim xpo, ypo, zpo, xs1, z_point, zpos As Double
            Dim lenPos, widPos, hghPos As Double
            ox = x_unit
            oy = z_unit
            Dim ugs As Integer
            ' Screen position is feet times convertGraphLength plus the origin; for example 4 ft
            ' at scale 20 with Origin_x 100 gives 180.
            If (editVaneCheck.Checked = True) Then
                crackObject(crack_count).dirObject = addArrow(ox * convertGraphLength + Origin_x, oy * convertGraphLength + Origin_y, crackObject(Crac_id).Wid, crackObject(Crac_id).Len, crackObject(Crac_id).FlowDirection)
            Else
                crackObject(crack_count).dirObject = Nothing
                crackObject(crack_count).turobject = Nothing
            End If
            Dim unit_rat, mm, bb, ae, val_x, val_y, val_l, val_w As Double
            Dim xk As Double
            Dim fg As Integer
            Dim L1, L2, L3, Wid1, Wid2, Wid3 As Double
            Dim main1, Circle1, Circle2 As EllipseGraphic
            ' Both branches build the same marker, one seventh of the source's width or length
            ' across, and its colors end up as the source's color. The size test reads Len and Wid
            ' already in the target slot, which are assigned from the source only further down.
            ' CInt rounds halves to even, so 24.5 / 7 = 3.5 gives 4.
            If (crackObject(Crac_id).CrackStatus = 0) Then
                If (crackObject(crack_count).Len > crackObject(crack_count).Wid) Then
                    Circle1 = New EllipseGraphic(CInt(Delta_x + 5), CInt(Delta_z + 5), CInt(crackObject(Crac_id).Wid / 7), CInt(crackObject(Crac_id).Wid / 7))
                Else
                    Circle1 = New EllipseGraphic(CInt(Delta_x + 5), CInt(Delta_z + 5), CInt(crackObject(Crac_id).Len / 7), CInt(crackObject(Crac_id).Len / 7))
                End If
                Circle1.LineColor = Color.Green
                Circle1.FillColor = Color.Green
                Circle1.LineColor = crackObject(Crac_id).color
                Circle1.FillColor = crackObject(Crac_id).color
                Circle1.Fill = True
                crackObject(crack_count).statObject = Nothing
            Else
                If (crackObject(crack_count).Len > crackObject(crack_count).Wid) Then
                    Circle2 = New EllipseGraphic(CInt(Delta_x + 5), CInt(Delta_z + 5), CInt(crackObject(Crac_id).Wid / 7), CInt(crackObject(Crac_id).Wid / 7))
                Else
                    Circle2 = New EllipseGraphic(CInt(Delta_x + 5), CInt(Delta_z + 5), CInt(crackObject(Crac_id).Len / 7), CInt(crackObject(Crac_id).Len / 7))
                End If
                Circle2.LineColor = Color.Red
                Circle2.FillColor = Color.Red
                Circle2.LineColor = crackObject(Crac_id).color
                Circle2.FillColor = crackObject(Crac_id).color
                Circle2.Fill = True
                crackObject(crack_count).statObject = Nothing
            End If
            ' Copies are member by member; any member of the target slot not assigned here keeps
            ' whatever the slot held before.
            crackObject(crack_count).remove_ext = crackObject(Crac_id).remove_ext
            crackObject(crack_count).visiblility = crackObject(Crac_id).visiblility
            crackObject(crack_count).libcool = crackObject(Crac_id).libcool
            crackObject(crack_count).libtempdrop = crackObject(Crac_id).libtempdrop
            crackObject(crack_count).libperform = crackObject(Crac_id).libperform
            crackObject(crack_count).libsuptemp = crackObject(Crac_id).libsuptemp


            crackObject(crack_count).pCurve.libcool = crackObject(Crac_id).pCurve.libcool
            crackObject(crack_count).pCurve.libsuptemp = crackObject(Crac_id).pCurve.libsuptemp
            crackObject(crack_count).pCurve.libtempdrop = crackObject(Crac_id).pCurve.libtempdrop

            crackObject(crack_count).CrackStatus = crackObject(Crac_id).CrackStatus
            crackObject(crack_count).coilstat = crackObject(Crac_id).coilstat
            crackObject(crack_count).heattype.met = crackObject(Crac_id).heattype.met
            crackObject(crack_count).turningVane = crackObject(Crac_id).turningVane
            crackObject(crack_count).TurningVaneHgh = crackObject(Crac_id).TurningVaneHgh
            crackObject(crack_count).TurninhVaneHghUnit = crackObject(Crac_id).TurninhVaneHghUnit
            crackObject(crack_count).FlowDirection = crackObject(Crac_id).FlowDirection
            crackObject(crack_count).FlowType = crackObject(Crac_id).FlowType
            crackObject(crack_count).color = crackObject(Crac_id).color
            crackObject(crack_count).cracLib = crackObject(Crac_id).cracLib
            crackObject(crack_count).cracLibType = crackObject(Crac_id).cracLibType


            crackObject(crack_count).name = crackName.Text
            crackObject(crack_count).Len = crackObject(Crac_id).Len
            crackObject(crack_count).Wid = crackObject(Crac_id).Wid
            crackObject(crack_count).Hgh = crackObject(Crac_id).Hgh
            crackObject(crack_count).Xunit = crackObject(Crac_id).Xunit
            crackObject(crack_count).Yunit = crackObject(Crac_id).Yunit
            crackObject(crack_count).lenUnit = crackObject(Crac_id).lenUnit
            crackObject(crack_count).widUnit = crackObject(Crac_id).widUnit
            crackObject(crack_count).hghUnit = crackObject(Crac_id).hghUnit
            crackObject(crack_count).CrackStatus = crackObject(Crac_id).CrackStatus


            crackObject(crack_count).turningVane = crackObject(Crac_id).turningVane
            crackObject(crack_count).TurningVaneHgh = crackObject(Crac_id).TurningVaneHgh
            crackObject(crack_count).TurninhVaneHghUnit = crackObject(Crac_id).TurninhVaneHghUnit

            ' FlowDirection, already copied above, is kept only when the source has a turning
            ' vane; otherwise it becomes the string "0".
            If (crackObject(Crac_id).turningVane = True) Then
                crackObject(crack_count).FlowDirection = crackObject(Crac_id).FlowDirection
            Else
                crackObject(crack_count).FlowDirection = CStr(0)
            End If

            ' Frontflowdir is copied only for FlowType 1 or 2; for other types the slot keeps its
            ' previous value.
            If (crackObject(Crac_id).FlowType = 1 Or crackObject(Crac_id).FlowType = 2) Then
                crackObject(crack_count).Frontflowdir = crackObject(Crac_id).Frontflowdir
            End If

            crackObject(crack_count).airFlow = crackObject(Crac_id).airFlow
            crackObject(crack_count).airFlowUnit = crackObject(Crac_id).airFlowUnit
            crackObject(crack_count).ccSpec = crackObject(Crac_id).ccSpec
            crackObject(crack_count).heatRejec = crackObject(Crac_id).heatRejec
            crackObject(crack_count).heatRejecUnit = crackObject(Crac_id).heatRejecUnit
            crackObject(crack_count).tempDrop = crackObject(Crac_id).tempDrop
            crackObject(crack_count).tempDropUnit = crackObject(Crac_id).tempDropUnit

            crackObject(crack_count).pCurve.method = crackObject(Crac_id).pCurve.method
            crackObject(crack_count).pCurve.num = crackObject(Crac_id).pCurve.num
            crackObject(crack_count).pCurve.tstat = crackObject(Crac_id).pCurve.tstat
            crackObject(crack_count).pCurve.tstatu = crackObject(Crac_id).pCurve.tstatu
            crackObject(crack_count).pCurve.retu = crackObject(Crac_id).pCurve.retu
            crackObject(crack_count).pCurve.tempu = crackObject(Crac_id).pCurve.tempu
            crackObject(crack_count).pCurve.dropu = crackObject(Crac_id).pCurve.dropu

            crackObject(crack_count).pCurve.heatu = crackObject(Crac_id).pCurve.heatu
            ' New Double(num) {} has upper bound num, so num + 1 elements. The loops copy indexes
            ' 0 to num - 1, so the last element stays zero, and the source arrays must hold at
            ' least num elements or the copy throws.
            crackObject(crack_count).pCurve.data1 = New Double(crackObject(crack_count).pCurve.num) {}
            crackObject(crack_count).pCurve.data2 = New Double(crackObject(crack_count).pCurve.num) {}
            crackObject(crack_count).pCurve.data3 = New Double(crackObject(crack_count).pCurve.num) {}
            crackObject(crack_count).pCurve.data4 = New Double(crackObject(crack_count).pCurve.num) {}
            crackObject(crack_count).pCurve.data5 = New Double(crackObject(crack_count).pCurve.num) {}
            crackObject(crack_count).pCurve.atu = New Integer(crackObject(crack_count).pCurve.num) {}
            crackObject(crack_count).pCurve.stu = New Integer(crackObject(crack_count).pCurve.num) {}
            crackObject(crack_count).pCurve.tdu = New Integer(crackObject(crack_count).pCurve.num) {}
            crackObject(crack_count).pCurve.hru = New Integer(crackObject(crack_count).pCurve.num) {}
            ' This first copy of the curve data runs only for FlowType 0. The arrays are allocated
            ' again after createCrackObject, so the data the entry finally holds comes from the
            ' second copy.
            If (crackObject(Crac_id).FlowType = 0) Then


                For xs = 0 To crackObject(crack_count).pCurve.num - 1

                    crackObject(crack_count).pCurve.data1(xs) = crackObject(Crac_id).pCurve.data1(xs)
                    crackObject(crack_count).pCurve.data2(xs) = crackObject(Crac_id).pCurve.data2(xs)
                    crackObject(crack_count).pCurve.data3(xs) = crackObject(Crac_id).pCurve.data3(xs)
                    crackObject(crack_count).pCurve.data4(xs) = crackObject(Crac_id).pCurve.data4(xs)
                    crackObject(crack_count).pCurve.data5(xs) = crackObject(Crac_id).pCurve.data5(xs)
                    crackObject(crack_count).pCurve.atu(xs) = crackObject(Crac_id).pCurve.atu(xs)
                    crackObject(crack_count).pCurve.stu(xs) = crackObject(Crac_id).pCurve.stu(xs)
                    crackObject(crack_count).pCurve.tdu(xs) = crackObject(Crac_id).pCurve.tdu(xs)
                    crackObject(crack_count).pCurve.hru(xs) = crackObject(Crac_id).pCurve.hru(xs)
                Next
            End If
            crackObject(crack_count).supTemp = crackObject(Crac_id).supTemp
            crackObject(crack_count).supTempUnit = crackObject(Crac_id).supTempUnit
            crackObject(crack_count).thermoStat = crackObject(Crac_id).thermoStat
            crackObject(crack_count).thermoStatUnit = crackObject(Crac_id).thermoStatUnit

            crackObject(crack_count).Fill = crackObject(Crac_id).Fill
            crackObject(crack_count).Visible = crackObject(Crac_id).Visible

            ' Removes sdx and sdz, which are divided by convertGraphLength to put them in feet,
            ' then snaps and converts to screen units. Example: ox 12, sdx 40, scale 20, Origin_x
            ' 100 gives 12 - 2 = 10, and 10 * 20 + 100 = 300 when 10 is already on the grid. X
            ' snaps with mode 0 and y with mode 2.
            ox = snapToGrid(ox - (sdx) / (convertGraphLength), 0) * (convertGraphLength) + Origin_x
            oy = snapToGrid(oy - (sdz) / (convertGraphLength), 2) * (convertGraphLength) + Origin_y
            crackObject(crack_count).loc = crackObject(Crac_id).loc
            Dim len2 As Integer
            ' len2 is the length of the library type name even when the literal "Top  Flow" (two
            ' spaces) is used as the label below.
            len2 = crackObject(crack_count).cracLibType.Length
            Dim strType As String
            If (raisedFloor.Checked = True) Then
                strType = crackObject(crack_count).cracLibType
            Else
                strType = "Top  Flow"
            End If

            ' Only FlowType 0 and 2 get a text label; FlowType 1 leaves makeText empty, and the
            ' cleanup below checks for that.
            If (crackObject(Crac_id).FlowType = 0 Or crackObject(Crac_id).FlowType = 2) Then
                crackObject(crack_count).makeText = drawtext_crac(ox, oy, crackObject(crack_count).Len, crackObject(crack_count).Wid, Color.Black, 0, crackObject(crack_count).loc, len2, strType)
            Else
                crackObject(crack_count).makeText = Nothing
            End If
            crackObject(crack_count).recObject = drawrec_crac(ox, oy, crackObject(Crac_id).Len, crackObject(Crac_id).Wid, Color.Black, 0, crackObject(crack_count).loc)
            ' Size comes from the source, while color, name, status, vane, flow and every attached
            ' graphic come from the target slot just filled; crack_count is passed as the new
            ' entry's index.
            createCrackObject(ox, oy, crackObject(Crac_id).Len, crackObject(Crac_id).Wid, crackObject(crack_count).color, crackObject(crack_count).name, crackObject(crack_count).CrackStatus, crackObject(crack_count).statObject, crackObject(crack_count).turningVane, crackObject(crack_count).dirObject, crackObject(crack_count).FlowDirection, crackObject(crack_count).turobject, crack_count, crackObject(crack_count).recObject, crackObject(crack_count).makeText, crackObject(crack_count).coilstat, crackObject(crack_count).FlowType)
            ' gObject is a form-level field read right after createCrackObject returns, so this
            ' line stays directly after that call.
            crackObject(crack_count).crackGraphicObject = gObject
            crackObject(crack_count).pCurve.flowRate = crackObject(Crac_id).pCurve.flowRate
            crackObject(crack_count).pCurve.flowRateUnit = crackObject(Crac_id).pCurve.flowRateUnit
            crackObject(crack_count).pCurve.method = crackObject(Crac_id).pCurve.method
            crackObject(crack_count).pCurve.num = crackObject(Crac_id).pCurve.num
            crackObject(crack_count).pCurve.tstat = crackObject(Crac_id).pCurve.tstat
            crackObject(crack_count).pCurve.tstatu = crackObject(Crac_id).pCurve.tstatu
            crackObject(crack_count).pCurve.retu = crackObject(Crac_id).pCurve.retu
            crackObject(crack_count).pCurve.tempu = crackObject(Crac_id).pCurve.tempu
            crackObject(crack_count).pCurve.dropu = crackObject(Crac_id).pCurve.dropu

            crackObject(crack_count).pCurve.heatu = crackObject(Crac_id).pCurve.heatu
            crackObject(crack_count).pCurve.data1 = New Double(crackObject(crack_count).pCurve.num) {}
            crackObject(crack_count).pCurve.data2 = New Double(crackObject(crack_count).pCurve.num) {}
            crackObject(crack_count).pCurve.data3 = New Double(crackObject(crack_count).pCurve.num) {}
            crackObject(crack_count).pCurve.data4 = New Double(crackObject(crack_count).pCurve.num) {}
            crackObject(crack_count).pCurve.data5 = New Double(crackObject(crack_count).pCurve.num) {}
            crackObject(crack_count).pCurve.atu = New Integer(crackObject(crack_count).pCurve.num) {}
            crackObject(crack_count).pCurve.tdu = New Integer(crackObject(crack_count).pCurve.num) {}
            crackObject(crack_count).pCurve.hru = New Integer(crackObject(crack_count).pCurve.num) {}
            crackObject(crack_count).pCurve.stu = New Integer(crackObject(crack_count).pCurve.num) {}

            ' data1 to data5 and atu are always copied. Only one of hru, stu or tdu is copied,
            ' chosen by method 0, 1 or 2, and the other two stay zero; any other method value
            ' leaves all three zero.
            For ugs = 0 To crackObject(crack_count).pCurve.num - 1


                crackObject(crack_count).pCurve.data1(ugs) = crackObject(Crac_id).pCurve.data1(ugs)


                crackObject(crack_count).pCurve.data2(ugs) = crackObject(Crac_id).pCurve.data2(ugs)


                crackObject(crack_count).pCurve.data3(ugs) = crackObject(Crac_id).pCurve.data3(ugs)


                crackObject(crack_count).pCurve.data4(ugs) = crackObject(Crac_id).pCurve.data4(ugs)


                crackObject(crack_count).pCurve.data5(ugs) = crackObject(Crac_id).pCurve.data5(ugs)


                crackObject(crack_count).pCurve.atu(ugs) = crackObject(Crac_id).pCurve.atu(ugs)

                If (crackObject(crack_count).pCurve.method = 0) Then
                    crackObject(crack_count).pCurve.hru(ugs) = crackObject(Crac_id).pCurve.hru(ugs)
                End If
                If (crackObject(crack_count).pCurve.method = 1) Then
                    crackObject(crack_count).pCurve.stu(ugs) = crackObject(Crac_id).pCurve.stu(ugs)
                End If

                If (crackObject(crack_count).pCurve.method = 2) Then
                    crackObject(crack_count).pCurve.tdu(ugs) = crackObject(Crac_id).pCurve.tdu(ugs)
                End If
            Next
            ' The inlet and outlet counts are set first because the offset arrays below are sized
            ' from them, with num + 1 elements each.
            crackObject(crack_count).inl.num = crackObject(Crac_id).inl.num


            crackObject(crack_count).out.num = crackObject(Crac_id).out.num

            crackObject(crack_count).inl.len = crackObject(Crac_id).inl.len
            crackObject(crack_count).inl.wid = crackObject(Crac_id).inl.wid
            crackObject(crack_count).inl.lunit = crackObject(Crac_id).inl.lunit
            crackObject(crack_count).inl.wunit = crackObject(Crac_id).inl.wunit
            crackObject(crack_count).inl.offx = New Double(crackObject(crack_count).inl.num) {}
            crackObject(crack_count).inl.offxu = New Integer(crackObject(crack_count).inl.num) {}
            crackObject(crack_count).inl.offz = New Double(crackObject(crack_count).inl.num) {}
            crackObject(crack_count).inl.offzu = New Integer(crackObject(crack_count).inl.num) {}
            For g = 0 To crackObject(crack_count).inl.num - 1
                crackObject(crack_count).inl.offx(g) = crackObject(Crac_id).inl.offx(g)
                crackObject(crack_count).inl.offz(g) = crackObject(Crac_id).inl.offz(g)
                crackObject(crack_count).inl.offxu(g) = crackObject(Crac_id).inl.offxu(g)
                crackObject(crack_count).inl.offzu(g) = crackObject(Crac_id).inl.offzu(g)
            Next

            crackObject(crack_count).out.len = crackObject(Crac_id).out.len
            crackObject(crack_count).out.wid = crackObject(Crac_id).out.wid
            crackObject(crack_count).out.lunit = crackObject(Crac_id).out.lunit
            crackObject(crack_count).out.wunit = crackObject(Crac_id).out.wunit


            crackObject(crack_count).out.offx = New Double(crackObject(crack_count).out.num) {}
            crackObject(crack_count).out.offxu = New Integer(crackObject(crack_count).out.num) {}
            crackObject(crack_count).out.offz = New Double(crackObject(crack_count).out.num) {}
            crackObject(crack_count).out.offzu = New Integer(crackObject(crack_count).out.num) {}
            For g = 0 To crackObject(crack_count).out.num - 1

                crackObject(crack_count).out.offx(g) = crackObject(Crac_id).out.offx(g)
                crackObject(crack_count).out.offz(g) = crackObject(Crac_id).out.offz(g)
                crackObject(crack_count).out.offxu(g) = crackObject(Crac_id).out.offxu(g)
                crackObject(crack_count).out.offzu(g) = crackObject(Crac_id).out.offzu(g)


            Next

            ' Setting flag True makes the new entry visible to the name search at the top of this
            ' method.
            crackObject(crack_count).flag = True


            ' Reverses the screen transform. Example: ox 300, Origin_x 100, scale 20 gives 10 ft
            ' before snapping. The x and y values use the same snap modes as above.
            crackObject(crack_count).XPos = snapToGrid(((ox) - (Origin_x)) / convertGraphLength, 0)
            crackObject(crack_count).YPos = snapToGrid(((oy) - (Origin_y)) / convertGraphLength, 2)


            ' returnUsingUnit puts the feet values into the entry's Xunit and Yunit, the units the
            ' source position was read in at the start of the pass.
            crackObject(crack_count).XPos = returnUsingUnit(crackObject(crack_count).XPos, crackObject(crack_count).Xunit)
            crackObject(crack_count).YPos = returnUsingUnit(crackObject(crack_count).YPos, crackObject(crack_count).Yunit)
            xpo = 0
            ' Height comes from the edit panel text, not from the source entry; CDbl throws on
            ' text that is not numeric.
            z_point = returnToFeet(CDbl(editCrackHghInput.Text), CStr(editCrackHghUnit.SelectedItem)) + xpo
            zpo = returnToFeet(objRoom.RoomHeight, objRoom.RoomHUnit)

            Dim G_O As GraphicObject
            G_O = crackObject(crack_count).crackGraphicObject
            ' Pat is shared, so it is reset before use; otherwise earlier shapes would enlarge the
            ' region. The rectangle is the graphic's bounds truncated by CInt.
            Pat.Reset()
            Pat.AddRectangle(New Rectangle(CInt(G_O.X), CInt(G_O.Y), CInt(G_O.Width), CInt(G_O.Height)))
            Dim reg As System.Drawing.Region = New System.Drawing.Region(Pat)
            ' Rejects the copy on an intersection, or when the height exceeds the room height by
            ' more than about 0.01 percent. Example: room 10 ft and height 12 ft gives 1 - 10/12 ≈
            ' 0.167, so it is rejected. A height of 0 gives minus infinity and passes.
            If (intersect(reg, Crac_id, -1, -1, -1, -1, -1, -1, -1, copy_intersect) = True) Or (1 - (zpo) / (z_point)) > 0.0001 Then
                MsgBox("Object is going out of room, hence deleting the newly created object", MsgBoxStyle.Information)
                ' Every drawing that may be attached to the slot is removed from the surface when
                ' present; cross_coil, coilstatObject, cross_fan, arrow and text are also cleared
                ' in the slot.
                If (crackObject(crack_count).statObject Is Nothing) = False Then
                    DesignSurface1.DeleteObject(crackObject(crack_count).statObject)
                End If
                If (crackObject(crack_count).dirObject Is Nothing) = False Then
                    DesignSurface1.DeleteObject(crackObject(crack_count).dirObject)
                End If

                If (crackObject(crack_count).ln1 Is Nothing) = False Then
                    DesignSurface1.DeleteObject(crackObject(crack_count).ln1)
                End If
                If (crackObject(crack_count).ln2 Is Nothing) = False Then
                    DesignSurface1.DeleteObject(crackObject(crack_count).ln2)
                End If


                If (crackObject(crack_count).text Is Nothing) = False Then
                    DesignSurface1.DeleteObject(crackObject(crack_count).text)
                    crackObject(crack_count).text = Nothing
                End If
                If (crackObject(crack_count).recObject Is Nothing) = False Then
                    DesignSurface1.DeleteObject(crackObject(crack_count).recObject)
                End If
                If (crackObject(crack_count).makeText Is Nothing) = False Then
                    DesignSurface1.DeleteObject(crackObject(crack_count).makeText)
                End If

                If (crackObject(crack_count).cross_coil Is Nothing) = False Then
                    DesignSurface1.DeleteObject(crackObject(crack_count).cross_coil)
                    crackObject(crack_count).cross_coil = Nothing
                End If

                If (crackObject(crack_count).coilstatObject Is Nothing) = False Then
                    DesignSurface1.DeleteObject(crackObject(crack_count).coilstatObject)
                    crackObject(crack_count).coilstatObject = Nothing
                End If

                If (crackObject(crack_count).cross_fan Is Nothing) = False Then
                    DesignSurface1.DeleteObject(crackObject(crack_count).cross_fan)
                    crackObject(crack_count).cross_fan = Nothing
                End If

                If (crackObject(crack_count).arrow Is Nothing) = False Then
                    DesignSurface1.DeleteObject(crackObject(crack_count).arrow)
                    crackObject(crack_count).arrow = Nothing
                End If
                ' DeleteSelectedObject removes whatever the surface has selected at this moment,
                ' before the selection is cleared.
                DesignSurface1.DeleteSelectedObject()
                DesignSurface1.SelectedObject = Nothing
                ' The slot is marked inactive, but crack_count still advances, so the slot stays
                ' used and the name search skips it.
                crackObject(crack_count).flag = False


                crack_count += 1
                crackName.Text = "CRAC_" + crack_count.ToString
                editPanel.Visible = False
                ' Leaves the copy loop entirely: with N = 3 and the second copy rejected, only the
                ' first copy remains and the third is never attempted.
                GoTo 200
            End If
            ' On success the count advances, the name box gets the next default name, and the new
            ' copy becomes the selection shown in the edit panel.
            crack_count += 1
            crackName.Text = "CRAC_" + crack_count.ToString
            DesignSurface1.SelectedObject = crackObject(crack_count - 1).crackGraphicObject
            editCrackUpdate()
        Next
200:
    End Sub

End Class
