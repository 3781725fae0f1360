Imports PriroLio.GraphicObjects
Partial Public Class MainWindow
    Inherits System.Windows.Forms.Form

    'This function helps user to copy supplementary object with the next distance
    Sub copytheSupCool(ByVal selectObj As GraphicObject, ByVal dx As Double, ByVal dz As Double, ByVal dy As Double, ByVal N As Integer)
        ' Copies the selected supplementary cooling unit N times. dx and dz are added to its plan
        ' position through returntofeetindex with unit index 0, and dy is added in feet to its
        ' elevation. Copies go into SupCoolobject starting at slot SupCool_count, which is not
        ' resized here, so the array must already have room for N more entries. If N is zero or
        ' less no copy is made, though the source is still selected below.
        Dim i As Integer
        ' Only active entries (flag True) can match, and the first match wins. If no active unit
        ' carries selectObj's name, SupCool_id keeps the value it held before this call, and that
        ' unit is the one copied.
        For i = 0 To SupCool_count - 1
            If SupCoolobject(i).flag = True Then
                If selectObj.Name = SupCoolobject(i).name Then
                    ' The source unit's own graphic is selected and the edit panel refreshed
                    ' before any copy exists. When the copy loop below does not run, as with N
                    ' zero or less, the source is what stays selected and shown.
                    DesignSurface1.SelectedObject = SupCoolobject(i).SupCoolGraphicobject
                    ' editSupCoolUpdate is called before SupCool_id is set on the next line.
                    ' Anything it reads through SupCool_id still sees the index left there by an
                    ' earlier call.
                    editSupCoolUpdate()
                    ' SupCool_id is form-level state. From here to the end of the method it names
                    ' the source that every copy reads from, while SupCool_count names the slot
                    ' being written and moves on after each copy.
                    SupCool_id = i
                    ' Exit For stops at the first active match, so a later active unit with the
                    ' same name is never used as the source.
                    Exit For
                End If
            End If
        Next

        ' make picks the position record: 0 uses XDV, 1 uses XDO, and any other value uses Diff.
        ' Each branch runs the same steps: fill the slot, draw it, test it, then keep it or roll
        ' it back.
        If SupCoolobject(SupCool_id).make = SupCoolList.XDV Then
            ' count records how many slots were in use when the XDV branch starts. SupCool_count
            ' itself grows by one for every copy, kept or rejected.
            Dim count As Integer = SupCool_count
            Dim rdx, rdy, wdx, wdy, x, y, dx1, dy1, supx, supy, supz As Double
            Dim A2, B2 As Integer
            Dim totx, toty As Double
            Dim mk As Integer
            Dim tdx, tdy As Double
            Dim la, k, L As Integer
            Dim temp_wid, temp_len As Double
            ' rdx and rdy start at 2. When align is 0, rdx becomes num times 2; otherwise rdy
            ' does. For num 3 and align 0, rdx is 6 before the unit scaling below, and rdy stays
            ' 2.
            rdx = 2
            rdy = 2
            mk = SupCoolobject(SupCool_id).num

            If SupCoolobject(SupCool_id).align = 0 Then
                rdx = (mk) * rdx
            Else
                rdy = mk * rdy
            End If

            ' rdx is multiplied by 1 for sxunit 0 and by 12 for sxunit 1, 2 or 3. Any other index
            ' leaves it as it is. Continuing the example, num 3, align 0 and sxunit 1 give 6 times
            ' 12, which is 72.
            Select Case SupCoolobject(SupCool_id).XDV.sxunit
                Case Is = 0
                    rdx = 1 * rdx
                Case Is = 1
                    rdx = 12 * rdx
                Case Is = 2
                    rdx = 1 * 12 * rdx
                Case Is = 3
                    rdx = 12 * rdx
            End Select
            ' rdy uses its own table keyed by szunit: factor 1 for index 0, then 12, 0.3048, 30.48
            ' and 304.8 for indices 1 to 4. With align 1, num 2 and szunit 3, rdy is 2 times 2
            ' times 30.48, which is 121.92.
            Select Case SupCoolobject(SupCool_id).XDV.szunit
                Case Is = 0
                    rdy = 1 * rdy
                Case Is = 1
                    rdy = 12 * rdy
                Case Is = 2
                    rdy = 0.3048 * rdy
                Case Is = 3
                    rdy = 30.48 * rdy
                Case Is = 4
                    rdy = 304.8 * rdy
            End Select

            ' Source position in drawing units is the value from returntofeetindex times
            ' convertGraphLength, shifted by the origin. For 4, with convertGraphLength 10 and
            ' Origin_x 50, totx is 90. No sdx is subtracted here, unlike the snapped position
            ' inside the loop.
            totx = returntofeetindex(SupCoolobject(SupCool_id).XDV.sx, SupCoolobject(SupCool_id).XDV.sxunit) * convertGraphLength + Origin_x
            toty = returntofeetindex(SupCoolobject(SupCool_id).XDV.sz, SupCoolobject(SupCool_id).XDV.szunit) * convertGraphLength + Origin_y
            ' Starting 2 by 2 footprint in drawing units. Each pass of the loop sets supx and supy
            ' again from align before they are passed to createSupCoolObject.
            supx = 2 * convertGraphLength
            supy = 2 * convertGraphLength

            ' Each pass writes one new unit into slot SupCool_count and then raises SupCool_count
            ' by one. With SupCool_count 5 and N 3, the copies land in slots 5, 6 and 7, unless
            ' one is rejected first and the loop ends there.
            For i = 0 To N - 1

                ' Each pass starts again from the source unit's stored position in feet, so the
                ' offset is measured from SupCool_id and not from the previous copy. The loop
                ' itself does not reassign SupCool_id.
                totx = returntofeetindex(SupCoolobject(SupCool_id).XDV.sx, SupCoolobject(SupCool_id).XDV.sxunit)
                toty = returntofeetindex(SupCoolobject(SupCool_id).XDV.sz, SupCoolobject(SupCool_id).XDV.szunit)

                ' dx and dz are passed with unit index 0, the index the Select Case blocks below
                ' treat as feet with factor 1. With the source at 10 and dx 4, totx is 14 on every
                ' pass, because each pass starts from the source again.
                totx = totx + returntofeetindex(dx, 0)
                toty = toty + returntofeetindex(dz, 0)

                ' sx and sz are stored in feet here. The Select Case blocks further down convert
                ' them into the copy's own units once sxunit and szunit have been copied.
                SupCoolobject(SupCool_count).XDV.sx = totx
                SupCoolobject(SupCool_count).XDV.sz = toty
                ' The elevation is taken to feet, dy is added, and returnUsingUnit turns the sum
                ' back into the source's syunit.
                SupCoolobject(SupCool_count).XDV.sy = returnUsingUnit(returntofeetindex(SupCoolobject(SupCool_id).XDV.sy, SupCoolobject(SupCool_id).XDV.syunit) + dy, SupCoolobject(SupCool_id).XDV.syunit)

                ' make is stored on the slot so later code sees the copy as the same kind of unit.
                ' The drawing call below is handed the source's make directly.
                SupCoolobject(SupCool_count).make = SupCoolobject(SupCool_id).make
                ' Copies always start unstacked, whatever the source's setting.
                SupCoolobject(SupCool_count).XDV.stacked = False

                SupCoolobject(SupCool_count).model = SupCoolobject(SupCool_id).model
                ' Fixed footprint in feet, scaled to drawing units by convertGraphLength. It is 2
                ' by 3.25 when align is 0, with the sides swapped otherwise. With
                ' convertGraphLength 10 the shape is 20 by 32.5.
                If SupCoolobject(SupCool_id).align = 0 Then
                    supx = 2 * convertGraphLength
                    supy = 3.25 * convertGraphLength
                Else
                    supx = 3.25 * convertGraphLength
                    supy = 2 * convertGraphLength
                End If
                ' From here on totx and toty are drawing coordinates, not feet, which is why sx
                ' and sz were stored first. Example: if snapToGrid returns 12 ft, with
                ' convertGraphLength 10 and Origin_x 50 the x position is 170 - sdx. Axis index 0
                ' is passed for x and 2 for z.
                totx = snapToGrid(totx, 0) * convertGraphLength + Origin_x - sdx
                ' The z axis works like x, but with Origin_y and sdz, and toty is the drawing y of
                ' the plan's z. With snapToGrid returning 6, convertGraphLength 10 and Origin_y
                ' 20, toty is 80 - sdz.
                toty = snapToGrid(toty, 2) * convertGraphLength + Origin_y - sdz

                ' Every slot is checked, inactive ones included, so the names of rejected copies
                ' stay taken. On a clash the suggested name becomes Sup_Cool_ followed by
                ' SupCool_count + 1.
                For A2 = 0 To SupCool_count - 1
                    ' Example: SupCool_count is 4, the box holds Sup_Cool_2, and slot 1 is named
                    ' Sup_Cool_2. The text then becomes Sup_Cool_5, and the loop goes on comparing
                    ' that new text with the slots after the match.
                    If createSupName.Text = SupCoolobject(A2).name Then
                        createSupName.Text = "Sup_Cool_" & (SupCool_count + 1).ToString
                    End If
                Next

                ' The copy's name is whatever createSupName holds after the clash check. The same
                ' slot name is passed to createSupCoolObject and is removed from editsubobjInput
                ' if the copy is rejected.
                SupCoolobject(SupCool_count).name = createSupName.Text

                ' num is the module count. Every per-module array below is sized from it, each
                ' copy loop runs 0 to num - 1, and the rollback loops use it as their bound.
                SupCoolobject(SupCool_count).num = SupCoolobject(SupCool_id).num

                ' ReDim sets the upper bound to num, so each array holds num + 1 elements while
                ' the loops use 0 to num - 1. For num 3 that is indices 0 to 3, with 0 to 2
                ' filled. The rollback below reads the graphic arrays up to num - 1, so they must
                ' be sized here.
                ReDim SupCoolobject(SupCool_count).status(SupCoolobject(SupCool_id).num)
                ReDim SupCoolobject(SupCool_count).coilstatus(SupCoolobject(SupCool_id).num)
                ReDim SupCoolobject(SupCool_count).fanstatus(SupCoolobject(SupCool_id).num)
                ' The graphic arrays start with every element Nothing, so the rollback can test
                ' each one with IsNot Nothing, whatever the drawing call has set by then.
                ReDim SupCoolobject(SupCool_count).statObject(SupCoolobject(SupCool_id).num)
                ReDim SupCoolobject(SupCool_count).cross_coilobject(SupCoolobject(SupCool_id).num)
                ReDim SupCoolobject(SupCool_count).cross_statobject(SupCoolobject(SupCool_id).num)
                ReDim SupCoolobject(SupCool_count).coilObject(SupCoolobject(SupCool_id).num)
                ReDim SupCoolobject(SupCool_count).fan1object(SupCoolobject(SupCool_id).num)
                ReDim SupCoolobject(SupCool_count).fan2object(SupCoolobject(SupCool_id).num)
                ReDim SupCoolobject(SupCool_count).fan3object(SupCoolobject(SupCool_id).num)

                ' Copies the per-module status, fan and coil flags for indices 0 to num - 1. With
                ' num 0 the body never runs, and each array keeps its single default element.
                For k = 0 To SupCoolobject(SupCool_count).num - 1
                    SupCoolobject(SupCool_count).status(k) = SupCoolobject(SupCool_id).status(k)
                    SupCoolobject(SupCool_count).fanstatus(k) = SupCoolobject(SupCool_id).fanstatus(k)
                    SupCoolobject(SupCool_count).coilstatus(k) = SupCoolobject(SupCool_id).coilstatus(k)
                Next

                ' SupCool_count has not been incremented yet, so the unit is drawn into the slot
                ' just filled. This call must come before the overlap test, which reads this
                ' slot's SupCoolGraphicobject size. totx, toty, supx and supy are all in drawing
                ' units at this point.
                createSupCoolObject(totx, toty, supx, supy, SupCoolobject(SupCool_id).num, SupCoolobject(SupCool_id).color, SupCoolobject(SupCool_count).name, SupCool_count, SupCoolobject(SupCool_id).align, SupCoolobject(SupCool_id).flowdir, SupCoolobject(SupCool_id).make, SupCoolobject(SupCool_id).model, SupCoolobject(SupCool_id).fanstatus, SupCoolobject(SupCool_id).XDV.stacked, SupCoolobject(SupCool_id).fan, SupCoolobject(SupCool_id).inds, SupCoolobject(SupCool_id).coilstatus)

                ' Set before the test so the slot counts as active. The failure path clears it
                ' again.
                SupCoolobject(SupCool_count).flag = True

                ' syunit is set after sy, but sy was already written in the source's syunit, so
                ' the pair agrees. dx1 below reads both to get the copy's top.
                SupCoolobject(SupCool_count).XDV.syunit = SupCoolobject(SupCool_id).XDV.syunit
                SupCoolobject(SupCool_count).visibility = SupCoolobject(SupCool_id).visibility
                SupCoolobject(SupCool_count).align = SupCoolobject(SupCool_id).align
                ' The Select Case blocks below read the copy's sxunit and szunit, so these have to
                ' be set before them. Otherwise the copy's own unit fields, not the source's,
                ' would steer the conversion.
                SupCoolobject(SupCool_count).XDV.sxunit = SupCoolobject(SupCool_id).XDV.sxunit
                SupCoolobject(SupCool_count).XDV.szunit = SupCoolobject(SupCool_id).XDV.szunit
                ' flowdir and inds are stored for later editing. The drawing call above already
                ' took both from the source.
                SupCoolobject(SupCool_count).flowdir = SupCoolobject(SupCool_id).flowdir
                SupCoolobject(SupCool_count).inds = SupCoolobject(SupCool_id).inds

                ' These data arrays also get upper bound num, so they hold num + 1 elements. ReDim
                ' without Preserve makes status afresh further down, dropping the values copied in
                ' the earlier loop, and the loop below fills it again.
                ReDim SupCoolobject(SupCool_count).flowRate(SupCoolobject(SupCool_id).num)
                ReDim SupCoolobject(SupCool_count).flowRateUnit(SupCoolobject(SupCool_id).num)
                ReDim SupCoolobject(SupCool_count).coolCap(SupCoolobject(SupCool_id).num)
                ReDim SupCoolobject(SupCool_count).coolCapUnit(SupCoolobject(SupCool_id).num)
                ReDim SupCoolobject(SupCool_count).tempDrop(SupCoolobject(SupCool_id).num)
                ReDim SupCoolobject(SupCool_count).tempDropUnit(SupCoolobject(SupCool_id).num)
                ReDim SupCoolobject(SupCool_count).supTemp(SupCoolobject(SupCool_id).num)
                ReDim SupCoolobject(SupCool_count).supTempUnit(SupCoolobject(SupCool_id).num)
                ReDim SupCoolobject(SupCool_count).status(SupCoolobject(SupCool_id).num)
                ReDim SupCoolobject(SupCool_count).fan(SupCoolobject(SupCool_id).num)
                ReDim SupCoolobject(SupCool_count).freq(SupCoolobject(SupCool_id).num)

                ' coolSpec is one value, not an array, yet it is assigned on every pass of this
                ' loop. With num 0 it is set only by the assignment after the curve copy.
                For k = 0 To SupCoolobject(SupCool_count).num - 1
                    SupCoolobject(SupCool_count).flowRate(k) = SupCoolobject(SupCool_id).flowRate(k)
                    SupCoolobject(SupCool_count).flowRateUnit(k) = SupCoolobject(SupCool_id).flowRateUnit(k)
                    SupCoolobject(SupCool_count).coolSpec = SupCoolobject(SupCool_id).coolSpec
                    SupCoolobject(SupCool_count).coolCap(k) = SupCoolobject(SupCool_id).coolCap(k)
                    SupCoolobject(SupCool_count).coolCapUnit(k) = SupCoolobject(SupCool_id).coolCapUnit(k)
                    SupCoolobject(SupCool_count).tempDrop(k) = SupCoolobject(SupCool_id).tempDrop(k)
                    SupCoolobject(SupCool_count).tempDropUnit(k) = SupCoolobject(SupCool_id).tempDropUnit(k)
                    SupCoolobject(SupCool_count).supTemp(k) = SupCoolobject(SupCool_id).supTemp(k)
                    SupCoolobject(SupCool_count).supTempUnit(k) = SupCoolobject(SupCool_id).supTempUnit(k)
                    SupCoolobject(SupCool_count).status(k) = SupCoolobject(SupCool_id).status(k)
                    SupCoolobject(SupCool_count).fan(k) = SupCoolobject(SupCool_id).fan(k)
                    SupCoolobject(SupCool_count).freq(k) = SupCoolobject(SupCool_id).freq(k)
                Next

                ' The scalar curve fields are copied one by one: method, num, tstat and the five
                ' unit fields. Any curve field not named here keeps the value it already has in
                ' the slot.
                SupCoolobject(SupCool_count).pcurve.method = SupCoolobject(SupCool_id).pcurve.method
                SupCoolobject(SupCool_count).pcurve.num = SupCoolobject(SupCool_id).pcurve.num
                SupCoolobject(SupCool_count).pcurve.tstat = SupCoolobject(SupCool_id).pcurve.tstat
                SupCoolobject(SupCool_count).pcurve.tstatu = SupCoolobject(SupCool_id).pcurve.tstatu
                SupCoolobject(SupCool_count).pcurve.retu = SupCoolobject(SupCool_id).pcurve.retu
                SupCoolobject(SupCool_count).pcurve.tempu = SupCoolobject(SupCool_id).pcurve.tempu
                SupCoolobject(SupCool_count).pcurve.dropu = SupCoolobject(SupCool_id).pcurve.dropu
                SupCoolobject(SupCool_count).pcurve.heatu = SupCoolobject(SupCool_id).pcurve.heatu

                ' The curve arrays are sized from the copy's pcurve.num, so that value has to be
                ' copied first. With pcurve.num 0 each array has a single element and nothing is
                ' copied.
                ReDim SupCoolobject(SupCool_count).pcurve.data1(SupCoolobject(SupCool_count).pcurve.num), SupCoolobject(SupCool_count).pcurve.data2(SupCoolobject(SupCool_count).pcurve.num), SupCoolobject(SupCool_count).pcurve.data3(SupCoolobject(SupCool_count).pcurve.num), SupCoolobject(SupCool_count).pcurve.data4(SupCoolobject(SupCool_count).pcurve.num), SupCoolobject(SupCool_count).pcurve.data5(SupCoolobject(SupCool_count).pcurve.num), SupCoolobject(SupCool_count).pcurve.atu(SupCoolobject(SupCool_count).pcurve.num), SupCoolobject(SupCool_count).pcurve.stu(SupCoolobject(SupCool_count).pcurve.num), SupCoolobject(SupCool_count).pcurve.tdu(SupCoolobject(SupCool_count).pcurve.num), SupCoolobject(SupCool_count).pcurve.hru(SupCoolobject(SupCool_count).pcurve.num)

                ' Copies the curve points and their unit codes for indices 0 to pcurve.num - 1.
                ' The source's curve arrays are read at those indices, so they must hold at least
                ' pcurve.num elements.
                For la = 0 To SupCoolobject(SupCool_count).pcurve.num - 1
                    SupCoolobject(SupCool_count).pcurve.data1(la) = SupCoolobject(SupCool_id).pcurve.data1(la)
                    SupCoolobject(SupCool_count).pcurve.data2(la) = SupCoolobject(SupCool_id).pcurve.data2(la)
                    SupCoolobject(SupCool_count).pcurve.data3(la) = SupCoolobject(SupCool_id).pcurve.data3(la)
                    SupCoolobject(SupCool_count).pcurve.data4(la) = SupCoolobject(SupCool_id).pcurve.data4(la)
                    SupCoolobject(SupCool_count).pcurve.data5(la) = SupCoolobject(SupCool_id).pcurve.data5(la)
                    SupCoolobject(SupCool_count).pcurve.atu(la) = SupCoolobject(SupCool_id).pcurve.atu(la)
                    SupCoolobject(SupCool_count).pcurve.stu(la) = SupCoolobject(SupCool_id).pcurve.stu(la)
                    SupCoolobject(SupCool_count).pcurve.tdu(la) = SupCoolobject(SupCool_id).pcurve.tdu(la)
                    SupCoolobject(SupCool_count).pcurve.hru(la) = SupCoolobject(SupCool_id).pcurve.hru(la)
                Next



                ' coolSpec is set once more here, so it is copied even when num is 0 and the
                ' module loop above did not run.
                SupCoolobject(SupCool_count).coolSpec = SupCoolobject(SupCool_id).coolSpec
                ' color is stored on the slot after drawing. createSupCoolObject already received
                ' the source's color as an argument.
                SupCoolobject(SupCool_count).color = SupCoolobject(SupCool_id).color


                ' Converts the stored feet into the copy's unit. Index 1 multiplies by 12, 2 by
                ' 0.3048, 3 by 30.48 and 4 by 304.8, and 0 leaves feet. A copy at 10 ft stores
                ' 3.048 with sxunit 2 and 120 with sxunit 1. Any index outside 0 to 4 leaves the
                ' value in feet.
                Select Case SupCoolobject(SupCool_count).XDV.sxunit
                    Case Is = 0
                        SupCoolobject(SupCool_count).XDV.sx = 1 * SupCoolobject(SupCool_count).XDV.sx
                    Case Is = 1
                        SupCoolobject(SupCool_count).XDV.sx = 12 * SupCoolobject(SupCool_count).XDV.sx
                    Case Is = 2
                        SupCoolobject(SupCool_count).XDV.sx = 0.3048 * SupCoolobject(SupCool_count).XDV.sx
                    Case Is = 3
                        SupCoolobject(SupCool_count).XDV.sx = 30.48 * SupCoolobject(SupCool_count).XDV.sx
                    Case Is = 4
                        SupCoolobject(SupCool_count).XDV.sx = 304.8 * SupCoolobject(SupCool_count).XDV.sx
                End Select
                Select Case SupCoolobject(SupCool_count).XDV.szunit
                    Case Is = 0
                        SupCoolobject(SupCool_count).XDV.sz = 1 * SupCoolobject(SupCool_count).XDV.sz
                    Case Is = 1
                        SupCoolobject(SupCool_count).XDV.sz = 12 * SupCoolobject(SupCool_count).XDV.sz
                    Case Is = 2
                        SupCoolobject(SupCool_count).XDV.sz = 0.3048 * SupCoolobject(SupCool_count).XDV.sz
                    Case Is = 3
                        SupCoolobject(SupCool_count).XDV.sz = 30.48 * SupCoolobject(SupCool_count).XDV.sz
                    Case Is = 4
                        SupCoolobject(SupCool_count).XDV.sz = 304.8 * SupCoolobject(SupCool_count).XDV.sz
                End Select
                ' The test rectangle uses the drawn object's width and height at the snapped
                ' drawing position.
                wdx = SupCoolobject(SupCool_count).SupCoolGraphicobject.Width
                wdy = SupCoolobject(SupCool_count).SupCoolGraphicobject.Height
                ' The rectangle's X and Y are the snapped totx and toty in drawing units. Only its
                ' position and size feed the path built below.
                Dim rect As RectangleGraphic = New RectangleGraphic(totx, toty, wdx, wdy)
                rect.LineWidth = line_width / 5
                rect.LineColor = Color.Black
                Dim region As Region = Nothing
                With rect
                    ' Pat is a path held by the form and reused on every pass and in every branch.
                    ' The Rectangle on the next lines takes .X, .Y, .Width and .Height as
                    ' Integers, which VB rounds half to even, so 12.5 becomes 12 and 13.5 becomes
                    ' 14.
                    Pat.Reset()
                    ' Pat was just reset, so the region holds only this rectangle.
                    ' System.Drawing.Rectangle holds integers, so the region is in whole drawing
                    ' units.
                    Pat.AddRectangle(New Rectangle(.X, .Y, .Width, .Height))
                    ' This region is the shape passed to intersect for the overlap test. It is
                    ' disposed on both the rejection path and the keep path, and every pass makes
                    ' a new one.
                    region = New Region(Pat)
                End With
                ' dx1 is the copy's top in feet, its elevation plus a fixed 1.16. dy1 is the room
                ' height in feet.
                dx1 = returntofeetindex(SupCoolobject(SupCool_count).XDV.sy, SupCoolobject(SupCool_count).XDV.syunit) + 1.16
                ' The room height comes from objRoom through returnToFeet, not returntofeetindex.
                ' The height test only compares the copy's top with this value; dx and dz play no
                ' part in it.
                dy1 = returnToFeet(objRoom.RoomHeight, objRoom.RoomHUnit)

                ' The copy is rejected if intersect reports an overlap, or if its top exceeds the
                ' room height by more than a relative 0.0001. In a 10 ft room, a top of 10.0005 ft
                ' gives 0.00005 and passes, while 10.01 ft gives about 0.001 and fails. Or
                ' evaluates both sides, so intersect always runs. The new slot's index
                ' SupCool_count is passed to it.
                If intersect(region, -1, -1, -1, -1, -1, -1, -1, SupCool_count, copy_intersect) = True Or (1 - (dy1 / dx1) > 0.0001) Then
                    ' MsgBox blocks until the user closes it, and the rollback below runs only
                    ' after that. A run of N copies can show this message at most once, because a
                    ' rejection ends the loop.
                    MsgBox("Newly created object is either out of Room or intersecting with other objects", MsgBoxStyle.Information)
                    ' region is disposed here because Exit For at the end of this block skips the
                    ' Dispose after End If.
                    region.Dispose()
                    Dim Lasta As Integer

                    ' The name is removed from editsubobjInput, so a rejected copy cannot be
                    ' picked from that list.
                    editsubobjInput.Items.Remove(SupCoolobject(SupCool_count).name)

                    ' lineobject is read for indices 0 to num - 2, one fewer than the module
                    ' arrays. For num 1 nothing is deleted here.
                    For A2 = 0 To SupCoolobject(SupCool_count).num - 2
                        ' With num 3, lineobject indices 0 and 1 are passed to DeleteObject.
                        DesignSurface1.DeleteObject(SupCoolobject(SupCool_count).lineobject(A2))
                    Next

                    ' The main shape is always deleted. The pieces below are deleted only where
                    ' they are set.
                    DesignSurface1.DeleteObject(SupCoolobject(SupCool_count).SupCoolGraphicobject)
                    ' arrowobject, stackobject and lnobject are single pieces, each deleted only
                    ' if it is set. stackobject is read from XDV in all three branches.
                    If SupCoolobject(SupCool_count).arrowobject IsNot Nothing Then
                        DesignSurface1.DeleteObject(SupCoolobject(SupCool_count).arrowobject)
                    End If
                    If SupCoolobject(SupCool_count).XDV.stackobject IsNot Nothing Then
                        DesignSurface1.DeleteObject(SupCoolobject(SupCool_count).XDV.stackobject)
                    End If
                    If SupCoolobject(SupCool_count).lnobject IsNot Nothing Then
                        DesignSurface1.DeleteObject(SupCoolobject(SupCool_count).lnobject)
                    End If
                    ' The per-module pieces are deleted in the same order in each branch: status,
                    ' crossed status, crossed coil, coil, then the three fan shapes. Each loop
                    ' runs 0 to num - 1 and skips Nothing.
                    For Lasta = 0 To SupCoolobject(SupCool_count).num - 1
                        If SupCoolobject(SupCool_count).statObject(Lasta) IsNot Nothing Then
                            DesignSurface1.DeleteObject(SupCoolobject(SupCool_count).statObject(Lasta))

                        End If
                    Next

                    For Lasta = 0 To SupCoolobject(SupCool_count).num - 1
                        If SupCoolobject(SupCool_count).cross_statobject(Lasta) IsNot Nothing Then
                            DesignSurface1.DeleteObject(SupCoolobject(SupCool_count).cross_statobject(Lasta))
                        End If
                    Next

                    For Lasta = 0 To SupCoolobject(SupCool_count).num - 1
                        If SupCoolobject(SupCool_count).cross_coilobject(Lasta) IsNot Nothing Then
                            DesignSurface1.DeleteObject(SupCoolobject(SupCool_count).cross_coilobject(Lasta))
                        End If
                    Next


                    For Lasta = 0 To SupCoolobject(SupCool_count).num - 1
                        If SupCoolobject(SupCool_count).coilObject(Lasta) IsNot Nothing Then
                            DesignSurface1.DeleteObject(SupCoolobject(SupCool_count).coilObject(Lasta))
                        End If
                    Next
                    For Lasta = 0 To SupCoolobject(SupCool_count).num - 1
                        If SupCoolobject(SupCool_count).fan1object(Lasta) IsNot Nothing Then
                            DesignSurface1.DeleteObject(SupCoolobject(SupCool_count).fan1object(Lasta))
                        End If
                    Next
                    For Lasta = 0 To SupCoolobject(SupCool_count).num - 1
                        If SupCoolobject(SupCool_count).fan2object(Lasta) IsNot Nothing Then
                            DesignSurface1.DeleteObject(SupCoolobject(SupCool_count).fan2object(Lasta))
                        End If
                    Next
                    For Lasta = 0 To SupCoolobject(SupCool_count).num - 1
                        If SupCoolobject(SupCool_count).fan3object(Lasta) IsNot Nothing Then
                            DesignSurface1.DeleteObject(SupCoolobject(SupCool_count).fan3object(Lasta))
                        End If
                    Next
                    ' The extra XDO line pieces are removed only when the copy's make is XDO.
                    ' Every set element of XDO.lineobject, from 0 to its last index, is deleted.
                    If SupCoolobject(SupCool_count).make = SupCoolList.XDO Then

                        Dim S13 As Boolean = True

                        For supj = 0 To SupCoolobject(SupCool_count).XDO.lineobject.Length - 1

                            If SupCoolobject(SupCool_count).XDO.lineobject(supj) IsNot Nothing Then
                                DesignSurface1.DeleteObject(SupCoolobject(SupCool_count).XDO.lineobject(supj))
                            End If

                        Next

                    End If

                    ' An inactive slot is skipped by the lookup at the top of this method.
                    SupCoolobject(SupCool_count).flag = False

                    ' The count still advances, so the rejected slot stays in place as an inactive
                    ' entry and is not reused here. The next suggested name moves past it.
                    SupCool_count = SupCool_count + 1
                    ' The next suggested name is Sup_Cool_ followed by the new SupCool_count.
                    ' After a rejection in slot 5 that is Sup_Cool_6, so the rejected slot's
                    ' number is skipped.
                    createSupName.Text = "Sup_Cool_" & SupCool_count.ToString
                    ' After a rejection nothing stays selected and the edit panel is hidden.
                    DesignSurface1.SelectedObject = Nothing
                    ' editPanel stays hidden after this method returns, until other code shows it
                    ' again.
                    editPanel.Visible = False

                    ' A rejected copy ends the whole run. Copies made earlier in the loop stay.
                    Exit For

                End If
                ' On the keep path only the region is released. The drawn pieces stay on
                ' DesignSurface1 and the slot stays active with flag True.
                region.Dispose()

                ' The slot is kept, and the suggested name moves on to the next number.
                SupCool_count = SupCool_count + 1
                ' After keeping slot 5, SupCool_count is 6 and the box suggests Sup_Cool_6 for the
                ' next pass. The clash check then compares that text with every slot below the new
                ' count.
                createSupName.Text = "Sup_Cool_" & SupCool_count.ToString
                ' SupCool_count - 1 is the slot just filled, so after the loop the last good copy
                ' is selected and shown for editing.
                DesignSurface1.SelectedObject = SupCoolobject(SupCool_count - 1).SupCoolGraphicobject

                ' editSupCoolUpdate runs once for each kept copy. With N 3 and no rejection it is
                ' called three times here, plus once for the source above, and the panel ends on
                ' the third copy.
                editSupCoolUpdate()

            Next
        Else

            ' make 1 keeps its position in XDO. It uses a 2 by 6 footprint and a height limit that
            ' includes RetPlenumhtinput.
            If SupCoolobject(SupCool_id).make = SupCoolList.XDO Then

                ' The XDO branch declares its own working variables. Its rdx and rdy follow the
                ' same pattern as in the XDV branch, from num and align.
                Dim rdx, rdy, wdx, wdy, x, y, dx1, dy1, supx, supy As Double
                Dim A2, B2 As Integer
                Dim totx, toty As Double
                Dim mk, varstart As Integer
                Dim tdx, tdy, temp_len, temp_wid As Double
                Dim pcount, tempcount, Q, la, k As Integer

                rdx = 2
                rdy = 2

                ' varstart holds num. With align 0 and num 4, rdx becomes 8; with any other align,
                ' rdy becomes num times 2, which is also 8.
                varstart = SupCoolobject(SupCool_id).num
                If SupCoolobject(SupCool_id).align = 0 Then
                    rdx = (varstart) * rdx
                Else
                    rdy = varstart * 2
                End If

                ' sxunit 0 keeps rdx, and indices 1 to 3 multiply it by 12, as in the XDV branch.
                ' With rdx 8 and sxunit 2, rdx becomes 96.
                Select Case SupCoolobject(SupCool_id).XDO.sxunit
                    Case Is = 0
                        rdx = 1 * rdx
                    Case Is = 1
                        rdx = 12 * rdx
                    Case Is = 2
                        rdx = 1 * 12 * rdx
                    Case Is = 3
                        rdx = 12 * rdx
                End Select
                ' For szunit this branch uses 1, 12, 30.48 and 304.8 for indices 0 to 3, and has
                ' no case for 4. With szunit 2 and rdy 4, rdy becomes 121.92.
                Select Case SupCoolobject(SupCool_id).XDO.szunit
                    Case Is = 0
                        rdy = 1 * rdy
                    Case Is = 1
                        rdy = 12 * rdy
                    Case Is = 2
                        rdy = 30.48 * rdy
                    Case Is = 3
                        rdy = 304.8 * rdy
                End Select

                ' Source position in drawing units, from XDO.sx and XDO.sz. With 6,
                ' convertGraphLength 10 and Origin_y 30, toty is 90.
                totx = returntofeetindex(SupCoolobject(SupCool_id).XDO.sx, SupCoolobject(SupCool_id).XDO.sxunit) * convertGraphLength + Origin_x
                toty = returntofeetindex(SupCoolobject(SupCool_id).XDO.sz, SupCoolobject(SupCool_id).XDO.szunit) * convertGraphLength + Origin_y
                supx = 2 * convertGraphLength
                supy = 2 * convertGraphLength

                ' Slots are filled from SupCool_count upward, one per pass, as in the XDV branch,
                ' and a rejection ends the loop.
                For i = 0 To N - 1

                    ' As in the XDV branch, each pass starts from the source's position, so every
                    ' offset is measured from SupCool_id.
                    totx = returntofeetindex(SupCoolobject(SupCool_id).XDO.sx, SupCoolobject(SupCool_id).XDO.sxunit)
                    toty = returntofeetindex(SupCoolobject(SupCool_id).XDO.sz, SupCoolobject(SupCool_id).XDO.szunit)

                    ' With XDO.sx at 8 ft and dx 3, the value stored below is 11 ft. It stays in
                    ' feet until the unit conversion near the end of the pass.
                    totx = totx + returntofeetindex(dx, 0)
                    toty = toty + returntofeetindex(dz, 0)

                    ' XDO.sx and XDO.sz stay in feet until the Select Case blocks below convert
                    ' them with the copied units.
                    SupCoolobject(SupCool_count).XDO.sx = totx
                    SupCoolobject(SupCool_count).XDO.sz = toty
                    ' The elevation is raised by dy in feet and stored back in the source's
                    ' syunit. The copy's own syunit is set only after the drawing call.
                    SupCoolobject(SupCool_count).XDO.sy = returnUsingUnit(returntofeetindex(SupCoolobject(SupCool_id).XDO.sy, SupCoolobject(SupCool_id).XDO.syunit) + dy, SupCoolobject(SupCool_id).XDO.syunit)

                    ' make and model are stored before drawing, and the drawing call below takes
                    ' them from the source as well.
                    SupCoolobject(SupCool_count).make = SupCoolobject(SupCool_id).make

                    SupCoolobject(SupCool_count).model = SupCoolobject(SupCool_id).model
                    ' Fixed 2 by 6 ft footprint, with the sides swapped when align is not 0. With
                    ' convertGraphLength 10 that is 20 by 60 drawing units.
                    If SupCoolobject(SupCool_id).align = 0 Then
                        supx = 2 * convertGraphLength
                        supy = 6 * convertGraphLength
                    Else
                        supx = 6 * convertGraphLength
                        supy = 2 * convertGraphLength
                    End If

                    ' totx and toty become drawing coordinates here, after the feet values were
                    ' stored.
                    totx = snapToGrid(totx, 0) * convertGraphLength + Origin_x - sdx
                    ' toty uses snapToGrid with axis index 2 and subtracts sdz, matching the x
                    ' line above, which uses axis index 0 and sdx.
                    toty = snapToGrid(toty, 2) * convertGraphLength + Origin_y - sdz

                    ' Same clash check as the XDV branch. Slots 0 to SupCool_count - 1 are
                    ' scanned, inactive ones included, so a rejected copy's name is still counted
                    ' as taken.
                    For A2 = 0 To SupCool_count - 1
                        If createSupName.Text = SupCoolobject(A2).name Then
                            createSupName.Text = "Sup_Cool_" & (SupCool_count + 1).ToString
                        End If
                    Next
                    SupCoolobject(SupCool_count).name = createSupName.Text
                    ' num is copied before the ReDims, so the copy's module loops and the rollback
                    ' loops both use the source's count.
                    SupCoolobject(SupCool_count).num = SupCoolobject(SupCool_id).num
                    ' Each array gets upper bound num, so num + 1 elements. The graphic arrays
                    ' start with Nothing in every element, which the rollback relies on when it
                    ' tests each one.
                    ReDim SupCoolobject(SupCool_count).status(SupCoolobject(SupCool_id).num)
                    ReDim SupCoolobject(SupCool_count).coilstatus(SupCoolobject(SupCool_id).num)
                    ReDim SupCoolobject(SupCool_count).fanstatus(SupCoolobject(SupCool_id).num)
                    ReDim SupCoolobject(SupCool_count).statObject(SupCoolobject(SupCool_id).num)
                    ReDim SupCoolobject(SupCool_count).coilObject(SupCoolobject(SupCool_id).num)
                    ReDim SupCoolobject(SupCool_count).fan1object(SupCoolobject(SupCool_id).num)
                    ReDim SupCoolobject(SupCool_count).fan2object(SupCoolobject(SupCool_id).num)
                    ReDim SupCoolobject(SupCool_count).fan3object(SupCoolobject(SupCool_id).num)
                    ReDim SupCoolobject(SupCool_count).cross_coilobject(SupCoolobject(SupCool_id).num)
                    ReDim SupCoolobject(SupCool_count).cross_statobject(SupCoolobject(SupCool_id).num)
                    ' Copies the status, fan and coil flags for modules 0 to num - 1. The source's
                    ' arrays are read at those indices.
                    For k = 0 To SupCoolobject(SupCool_count).num - 1
                        SupCoolobject(SupCool_count).status(k) = SupCoolobject(SupCool_id).status(k)
                        SupCoolobject(SupCool_count).fanstatus(k) = SupCoolobject(SupCool_id).fanstatus(k)
                        SupCoolobject(SupCool_count).coilstatus(k) = SupCoolobject(SupCool_id).coilstatus(k)
                    Next
                    ' The unit is drawn into slot SupCool_count before the overlap test reads its
                    ' SupCoolGraphicobject size.
                    createSupCoolObject(totx, toty, supx, supy, SupCoolobject(SupCool_id).num, SupCoolobject(SupCool_id).color, SupCoolobject(SupCool_count).name, SupCool_count, SupCoolobject(SupCool_id).align, SupCoolobject(SupCool_id).flowdir, SupCoolobject(SupCool_id).make, SupCoolobject(SupCool_id).model, SupCoolobject(SupCool_id).fanstatus, SupCoolobject(SupCool_id).XDV.stacked, SupCoolobject(SupCool_id).fan, SupCoolobject(SupCool_id).inds, SupCoolobject(SupCool_id).coilstatus)
                    ' flag is raised right after drawing, so the slot is active while intersect
                    ' runs. The rejection path lowers it again.
                    SupCoolobject(SupCool_count).flag = True

                    ' XDO.syunit is set after XDO.sy was written in the source's syunit, so dx1
                    ' below reads a matching pair.
                    SupCoolobject(SupCool_count).XDO.syunit = SupCoolobject(SupCool_id).XDO.syunit
                    SupCoolobject(SupCool_count).visibility = SupCoolobject(SupCool_id).visibility
                    SupCoolobject(SupCool_count).align = SupCoolobject(SupCool_id).align
                    ' sxunit and szunit have to be in place before the Select Case blocks further
                    ' down, which read the copy's own unit fields to convert the stored feet.
                    SupCoolobject(SupCool_count).XDO.sxunit = SupCoolobject(SupCool_id).XDO.sxunit
                    SupCoolobject(SupCool_count).XDO.szunit = SupCoolobject(SupCool_id).XDO.szunit
                    SupCoolobject(SupCool_count).flowdir = SupCoolobject(SupCool_id).flowdir
                    SupCoolobject(SupCool_count).inds = SupCoolobject(SupCool_id).inds

                    ' ReDim makes status afresh again, dropping the flags copied above, and the
                    ' loop below fills it together with the other per-module data.
                    ReDim SupCoolobject(SupCool_count).flowRate(SupCoolobject(SupCool_id).num)
                    ReDim SupCoolobject(SupCool_count).flowRateUnit(SupCoolobject(SupCool_id).num)
                    ReDim SupCoolobject(SupCool_count).coolCap(SupCoolobject(SupCool_id).num)
                    ReDim SupCoolobject(SupCool_count).coolCapUnit(SupCoolobject(SupCool_id).num)
                    ReDim SupCoolobject(SupCool_count).tempDrop(SupCoolobject(SupCool_id).num)
                    ReDim SupCoolobject(SupCool_count).tempDropUnit(SupCoolobject(SupCool_id).num)
                    ReDim SupCoolobject(SupCool_count).supTemp(SupCoolobject(SupCool_id).num)
                    ReDim SupCoolobject(SupCool_count).supTempUnit(SupCoolobject(SupCool_id).num)
                    ReDim SupCoolobject(SupCool_count).status(SupCoolobject(SupCool_id).num)
                    ReDim SupCoolobject(SupCool_count).fan(SupCoolobject(SupCool_id).num)
                    ReDim SupCoolobject(SupCool_count).freq(SupCoolobject(SupCool_id).num)
                    ' coolSpec is one value written on every pass of this loop, and once more
                    ' after the curve copy, so num 0 still copies it.
                    For k = 0 To SupCoolobject(SupCool_count).num - 1
                        SupCoolobject(SupCool_count).flowRate(k) = SupCoolobject(SupCool_id).flowRate(k)
                        SupCoolobject(SupCool_count).flowRateUnit(k) = SupCoolobject(SupCool_id).flowRateUnit(k)
                        SupCoolobject(SupCool_count).coolSpec = SupCoolobject(SupCool_id).coolSpec
                        SupCoolobject(SupCool_count).coolCap(k) = SupCoolobject(SupCool_id).coolCap(k)
                        SupCoolobject(SupCool_count).coolCapUnit(k) = SupCoolobject(SupCool_id).coolCapUnit(k)
                        SupCoolobject(SupCool_count).tempDrop(k) = SupCoolobject(SupCool_id).tempDrop(k)
                        SupCoolobject(SupCool_count).tempDropUnit(k) = SupCoolobject(SupCool_id).tempDropUnit(k)
                        SupCoolobject(SupCool_count).supTemp(k) = SupCoolobject(SupCool_id).supTemp(k)
                        SupCoolobject(SupCool_count).supTempUnit(k) = SupCoolobject(SupCool_id).supTempUnit(k)
                        SupCoolobject(SupCool_count).status(k) = SupCoolobject(SupCool_id).status(k)
                        SupCoolobject(SupCool_count).fan(k) = SupCoolobject(SupCool_id).fan(k)
                        SupCoolobject(SupCool_count).freq(k) = SupCoolobject(SupCool_id).freq(k)
                    Next

                    ' The scalar curve settings come first. pcurve.num has to be copied before the
                    ' ReDim below that sizes the curve arrays from the copy's own value.
                    SupCoolobject(SupCool_count).pcurve.method = SupCoolobject(SupCool_id).pcurve.method
                    SupCoolobject(SupCool_count).pcurve.num = SupCoolobject(SupCool_id).pcurve.num
                    SupCoolobject(SupCool_count).pcurve.tstat = SupCoolobject(SupCool_id).pcurve.tstat
                    SupCoolobject(SupCool_count).pcurve.tstatu = SupCoolobject(SupCool_id).pcurve.tstatu
                    SupCoolobject(SupCool_count).pcurve.retu = SupCoolobject(SupCool_id).pcurve.retu
                    SupCoolobject(SupCool_count).pcurve.tempu = SupCoolobject(SupCool_id).pcurve.tempu
                    SupCoolobject(SupCool_count).pcurve.dropu = SupCoolobject(SupCool_id).pcurve.dropu
                    SupCoolobject(SupCool_count).pcurve.heatu = SupCoolobject(SupCool_id).pcurve.heatu
                    ' Curve arrays get upper bound pcurve.num. With pcurve.num 5, each holds 6
                    ' elements, and indices 0 to 4 are filled by the loop.
                    ReDim SupCoolobject(SupCool_count).pcurve.data1(SupCoolobject(SupCool_count).pcurve.num), SupCoolobject(SupCool_count).pcurve.data2(SupCoolobject(SupCool_count).pcurve.num), SupCoolobject(SupCool_count).pcurve.data3(SupCoolobject(SupCool_count).pcurve.num), SupCoolobject(SupCool_count).pcurve.data4(SupCoolobject(SupCool_count).pcurve.num), SupCoolobject(SupCool_count).pcurve.data5(SupCoolobject(SupCool_count).pcurve.num), SupCoolobject(SupCool_count).pcurve.atu(SupCoolobject(SupCool_count).pcurve.num), SupCoolobject(SupCool_count).pcurve.stu(SupCoolobject(SupCool_count).pcurve.num), SupCoolobject(SupCool_count).pcurve.tdu(SupCoolobject(SupCool_count).pcurve.num), SupCoolobject(SupCool_count).pcurve.hru(SupCoolobject(SupCool_count).pcurve.num)
                    ' Copies curve points and unit codes for 0 to pcurve.num - 1. This branch uses
                    ' k as the index, and both branches copy the same fields.
                    For k = 0 To SupCoolobject(SupCool_count).pcurve.num - 1
                        SupCoolobject(SupCool_count).pcurve.data1(k) = SupCoolobject(SupCool_id).pcurve.data1(k)
                        SupCoolobject(SupCool_count).pcurve.data2(k) = SupCoolobject(SupCool_id).pcurve.data2(k)
                        SupCoolobject(SupCool_count).pcurve.data3(k) = SupCoolobject(SupCool_id).pcurve.data3(k)
                        SupCoolobject(SupCool_count).pcurve.data4(k) = SupCoolobject(SupCool_id).pcurve.data4(k)
                        SupCoolobject(SupCool_count).pcurve.data5(k) = SupCoolobject(SupCool_id).pcurve.data5(k)
                        SupCoolobject(SupCool_count).pcurve.atu(k) = SupCoolobject(SupCool_id).pcurve.atu(k)
                        SupCoolobject(SupCool_count).pcurve.stu(k) = SupCoolobject(SupCool_id).pcurve.stu(k)
                        SupCoolobject(SupCool_count).pcurve.tdu(k) = SupCoolobject(SupCool_id).pcurve.tdu(k)
                        SupCoolobject(SupCool_count).pcurve.hru(k) = SupCoolobject(SupCool_id).pcurve.hru(k)
                    Next

                    SupCoolobject(SupCool_count).coolSpec = SupCoolobject(SupCool_id).coolSpec
                    SupCoolobject(SupCool_count).color = SupCoolobject(SupCool_id).color
                    ' Converts the stored feet into the copy's sxunit with the same factors as the
                    ' XDV branch: 1, 12, 0.3048, 30.48 and 304.8. A 7 ft position stores 84 with
                    ' sxunit 1.
                    Select Case SupCoolobject(SupCool_count).XDO.sxunit
                        Case Is = 0
                            SupCoolobject(SupCool_count).XDO.sx = 1 * SupCoolobject(SupCool_count).XDO.sx
                        Case Is = 1
                            SupCoolobject(SupCool_count).XDO.sx = 12 * SupCoolobject(SupCool_count).XDO.sx
                        Case Is = 2
                            SupCoolobject(SupCool_count).XDO.sx = 0.3048 * SupCoolobject(SupCool_count).XDO.sx
                        Case Is = 3
                            SupCoolobject(SupCool_count).XDO.sx = 30.48 * SupCoolobject(SupCool_count).XDO.sx
                        Case Is = 4
                            SupCoolobject(SupCool_count).XDO.sx = 304.8 * SupCoolobject(SupCool_count).XDO.sx
                    End Select
                    ' z uses the same table. A 5 ft position with szunit 4 stores 1524, and an
                    ' index outside 0 to 4 leaves feet.
                    Select Case SupCoolobject(SupCool_count).XDO.szunit
                        Case Is = 0
                            SupCoolobject(SupCool_count).XDO.sz = 1 * SupCoolobject(SupCool_count).XDO.sz
                        Case Is = 1
                            SupCoolobject(SupCool_count).XDO.sz = 12 * SupCoolobject(SupCool_count).XDO.sz
                        Case Is = 2
                            SupCoolobject(SupCool_count).XDO.sz = 0.3048 * SupCoolobject(SupCool_count).XDO.sz
                        Case Is = 3
                            SupCoolobject(SupCool_count).XDO.sz = 30.48 * SupCoolobject(SupCool_count).XDO.sz
                        Case Is = 4
                            SupCoolobject(SupCool_count).XDO.sz = 304.8 * SupCoolobject(SupCool_count).XDO.sz
                    End Select
                    ' The overlap rectangle uses the drawn shape's size at the snapped drawing
                    ' position, in drawing units.
                    wdx = SupCoolobject(SupCool_count).SupCoolGraphicobject.Width
                    wdy = SupCoolobject(SupCool_count).SupCoolGraphicobject.Height
                    Dim rect As RectangleGraphic = New RectangleGraphic(totx, toty, wdx, wdy)
                    rect.LineWidth = line_width / 5
                    rect.LineColor = Color.Black
                    Dim region As Region = Nothing
                    With rect
                        ' Pat is reset, so the region made from it holds only this copy's
                        ' rectangle and nothing from an earlier pass.
                        Pat.Reset()
                        Pat.AddRectangle(New Rectangle(.X, .Y, .Width, .Height))
                        region = New Region(Pat)
                    End With
                    ' dx1 is the copy's top in feet with a fixed 1.875 added. dy1 adds
                    ' RetPlenumhtinput to the room height, so the height limit for this make is
                    ' higher than for the others.
                    dx1 = returntofeetindex(SupCoolobject(SupCool_count).XDO.sy, SupCoolobject(SupCool_count).XDO.syunit) + 1.875
                    ' Example: a 10 ft room and a 2 ft return plenum give dy1 12. An elevation of
                    ' 10 ft gives dx1 11.875, and 1 - 12 / 11.875 is below zero, so the height
                    ' test passes. An elevation of 10.2 ft gives 12.075 and about 0.0062, so it
                    ' fails.
                    dy1 = returnToFeet(objRoom.RoomHeight, objRoom.RoomHUnit) + returntofeetindex(objRoom.RetPlenumhtinput, objRoom.RetPlenumhtunit)
                    ' Same rejection rule as the XDV branch: an overlap, or a top above dy1 by
                    ' more than a relative 0.0001.
                    If intersect(region, -1, -1, -1, -1, -1, -1, -1, SupCool_count, copy_intersect) = True Or (1 - (dy1 / dx1) > 0.0001) Then
                        ' One message covers both reasons. The user is not told whether the
                        ' overlap or the height test rejected the copy.
                        MsgBox("Newly created object is either out of Room or intersecting with other objects", MsgBoxStyle.Information)
                        ' Here the name leaves editsubobjInput before the region is disposed.
                        ' Neither step depends on the other, so their order differs between
                        ' branches without effect.
                        editsubobjInput.Items.Remove(SupCoolobject(SupCool_count).name)
                        region.Dispose()
                        Dim Lasta As Integer


                        ' lineobject indices 0 to num - 2 are deleted. With num 2 that is only
                        ' index 0; with num 0 or 1 the loop does not run.
                        For A2 = 0 To SupCoolobject(SupCool_count).num - 2
                            DesignSurface1.DeleteObject(SupCoolobject(SupCool_count).lineobject(A2))
                        Next
                        ' The main shape goes without a check, then the optional single pieces,
                        ' each only when set.
                        DesignSurface1.DeleteObject(SupCoolobject(SupCool_count).SupCoolGraphicobject)
                        If SupCoolobject(SupCool_count).arrowobject IsNot Nothing Then
                            DesignSurface1.DeleteObject(SupCoolobject(SupCool_count).arrowobject)
                        End If
                        ' stackobject is read from XDV here too, as in the other branches.
                        If SupCoolobject(SupCool_count).XDV.stackobject IsNot Nothing Then
                            DesignSurface1.DeleteObject(SupCoolobject(SupCool_count).XDV.stackobject)
                        End If
                        If SupCoolobject(SupCool_count).lnobject IsNot Nothing Then
                            DesignSurface1.DeleteObject(SupCoolobject(SupCool_count).lnobject)
                        End If
                        ' Per-module pieces are deleted only where set, each loop running 0 to num
                        ' - 1.
                        For Lasta = 0 To SupCoolobject(SupCool_count).num - 1
                            If SupCoolobject(SupCool_count).statObject(Lasta) IsNot Nothing Then
                                DesignSurface1.DeleteObject(SupCoolobject(SupCool_count).statObject(Lasta))

                            End If

                        Next
                        For Lasta = 0 To SupCoolobject(SupCool_count).num - 1
                            If SupCoolobject(SupCool_count).cross_statobject(Lasta) IsNot Nothing Then
                                DesignSurface1.DeleteObject(SupCoolobject(SupCool_count).cross_statobject(Lasta))
                            End If
                        Next

                        For Lasta = 0 To SupCoolobject(SupCool_count).num - 1
                            If SupCoolobject(SupCool_count).cross_coilobject(Lasta) IsNot Nothing Then
                                DesignSurface1.DeleteObject(SupCoolobject(SupCool_count).cross_coilobject(Lasta))
                            End If
                        Next


                        For Lasta = 0 To SupCoolobject(SupCool_count).num - 1
                            If SupCoolobject(SupCool_count).coilObject(Lasta) IsNot Nothing Then
                                DesignSurface1.DeleteObject(SupCoolobject(SupCool_count).coilObject(Lasta))
                            End If
                        Next
                        For Lasta = 0 To SupCoolobject(SupCool_count).num - 1
                            If SupCoolobject(SupCool_count).fan1object(Lasta) IsNot Nothing Then
                                DesignSurface1.DeleteObject(SupCoolobject(SupCool_count).fan1object(Lasta))
                            End If
                        Next
                        For Lasta = 0 To SupCoolobject(SupCool_count).num - 1
                            If SupCoolobject(SupCool_count).fan2object(Lasta) IsNot Nothing Then
                                DesignSurface1.DeleteObject(SupCoolobject(SupCool_count).fan2object(Lasta))
                            End If
                        Next
                        For Lasta = 0 To SupCoolobject(SupCool_count).num - 1
                            If SupCoolobject(SupCool_count).fan3object(Lasta) IsNot Nothing Then
                                DesignSurface1.DeleteObject(SupCoolobject(SupCool_count).fan3object(Lasta))
                            End If
                        Next
                        ' The copy's make was copied from an XDO source in this branch, so this
                        ' block runs and deletes each set XDO line piece.
                        If SupCoolobject(SupCool_count).make = SupCoolList.XDO Then

                            Dim S13 As Boolean = True

                            For supj = 0 To SupCoolobject(SupCool_count).XDO.lineobject.Length - 1

                                If SupCoolobject(SupCool_count).XDO.lineobject(supj) IsNot Nothing Then
                                    DesignSurface1.DeleteObject(SupCoolobject(SupCool_count).XDO.lineobject(supj))
                                End If

                            Next

                        End If

                        ' The lookup at the top skips inactive slots.
                        SupCoolobject(SupCool_count).flag = False

                        ' The rejected slot stays as an inactive entry, and the count and
                        ' suggested name move past it.
                        SupCool_count = SupCool_count + 1
                        ' The suggested name moves on to the new count, past the rejected slot's
                        ' number.
                        createSupName.Text = "Sup_Cool_" & SupCool_count.ToString
                        ' Clearing SelectedObject also drops the selection of any copy kept on an
                        ' earlier pass.
                        DesignSurface1.SelectedObject = Nothing
                        editPanel.Visible = False
                        ' A rejection stops the remaining copies. Earlier copies stay.
                        Exit For
                    End If
                    ' Keep path: the region is released, and the slot stays active with its drawn
                    ' pieces.
                    region.Dispose()

                    ' SupCool_count moves past the kept slot, so the next pass writes one slot
                    ' further on.
                    SupCool_count = SupCool_count + 1
                    createSupName.Text = "Sup_Cool_" & SupCool_count.ToString
                    ' Selects the slot just filled, so the last good copy ends up selected.
                    DesignSurface1.SelectedObject = SupCoolobject(SupCool_count - 1).SupCoolGraphicobject
                    ' Refreshes the panel for the copy just kept. After the loop it shows the last
                    ' kept copy.
                    editSupCoolUpdate()
                Next
            Else

                Dim rdx, rdy, wdx, wdy, x, y, dx1, dy1, supx, supy, supz As Double
                Dim A2, B2 As Integer
                Dim totx, toty As Double
                Dim mk, varstart As Integer
                Dim tdx, tdy, temp_len, temp_wid As Double
                Dim pcout, tempcount, Q, la, k As Integer
                ' temp_len and temp_wid start from Diff.len and Diff.wid, each passed through
                ' returntofeetindex with its own unit index.
                temp_len = returntofeetindex(SupCoolobject(SupCool_id).Diff.len, SupCoolobject(SupCool_id).Diff.lenunit)
                temp_wid = returntofeetindex(SupCoolobject(SupCool_id).Diff.wid, SupCoolobject(SupCool_id).Diff.widunit)
                ' With align 0, temp_len is multiplied by num; otherwise temp_wid is. A 3 ft
                ' length with num 2 gives 6.
                varstart = SupCoolobject(SupCool_id).num
                If SupCoolobject(SupCool_id).align = 0 Then
                    temp_len = varstart * temp_len
                Else
                    temp_wid = varstart * temp_wid
                End If

                ' temp_len is multiplied by 12 for sxunit 1 to 3 and left alone for 0. Continuing
                ' the example, 6 with sxunit 1 gives 72.
                Select Case SupCoolobject(SupCool_id).Diff.sxunit
                    Case Is = 0
                        temp_len = 1 * temp_len
                    Case Is = 1
                        temp_len = 12 * temp_len
                    Case Is = 2
                        temp_len = 1 * 12 * temp_len
                    Case Is = 3
                        temp_len = 12 * temp_len
                End Select
                ' temp_wid uses 1, 12, 30.48 and 304.8 for szunit 0 to 3, and any other index
                ' leaves it unchanged.
                Select Case SupCoolobject(SupCool_id).Diff.szunit
                    Case Is = 0
                        temp_wid = 1 * temp_wid
                    Case Is = 1
                        temp_wid = 12 * temp_wid
                    Case Is = 2
                        temp_wid = 30.48 * temp_wid
                    Case Is = 3
                        temp_wid = 304.8 * temp_wid
                End Select

                ' Source position in drawing units, from Diff.sx and Diff.sz with their own unit
                ' indices.
                totx = returntofeetindex(SupCoolobject(SupCool_id).Diff.sx, SupCoolobject(SupCool_id).Diff.sxunit) * convertGraphLength + Origin_x
                toty = returntofeetindex(SupCoolobject(SupCool_id).Diff.sz, SupCoolobject(SupCool_id).Diff.szunit) * convertGraphLength + Origin_y
                ' The footprint comes from Diff.len and Diff.wid in feet and is computed once,
                ' before the loop. align does not swap these sides.
                supx = returntofeetindex(SupCoolobject(SupCool_id).Diff.len, SupCoolobject(SupCool_id).Diff.lenunit) * convertGraphLength
                supy = returntofeetindex(SupCoolobject(SupCool_id).Diff.wid, SupCoolobject(SupCool_id).Diff.widunit) * convertGraphLength
                ' One slot is filled per pass from SupCool_count upward, as in the other branches,
                ' and a rejection ends the loop.
                For i = 0 To N - 1

                    ' Each pass starts from the source's position, so every offset is measured
                    ' from SupCool_id.
                    totx = returntofeetindex(SupCoolobject(SupCool_id).Diff.sx, SupCoolobject(SupCool_id).Diff.sxunit)
                    toty = returntofeetindex(SupCoolobject(SupCool_id).Diff.sz, SupCoolobject(SupCool_id).Diff.szunit)

                    ' dx and dz, with unit index 0, are added to the source's position. With
                    ' Diff.sx 12 and dx 2, the stored value is 14 before unit conversion.
                    totx = totx + returntofeetindex(dx, 0)
                    toty = toty + returntofeetindex(dz, 0)

                    ' Diff.sx and Diff.sz hold feet until the Select Case blocks below convert
                    ' them with the copied units.
                    SupCoolobject(SupCool_count).Diff.sx = totx
                    SupCoolobject(SupCool_count).Diff.sz = toty
                    ' The elevation is taken to feet, raised by dy, and stored back in the
                    ' source's syunit.
                    SupCoolobject(SupCool_count).Diff.sy = returnUsingUnit(returntofeetindex(SupCoolobject(SupCool_id).Diff.sy, SupCoolobject(SupCool_id).Diff.syunit) + dy, SupCoolobject(SupCool_id).Diff.syunit)

                    ' Length, width, height and their units are copied before the drawing call.
                    ' Diff.hgh and hghunit on the copy feed the height test below.
                    SupCoolobject(SupCool_count).Diff.len = SupCoolobject(SupCool_id).Diff.len
                    SupCoolobject(SupCool_count).Diff.wid = SupCoolobject(SupCool_id).Diff.wid
                    SupCoolobject(SupCool_count).Diff.hgh = SupCoolobject(SupCool_id).Diff.hgh
                    SupCoolobject(SupCool_count).Diff.lenunit = SupCoolobject(SupCool_id).Diff.lenunit
                    SupCoolobject(SupCool_count).Diff.widunit = SupCoolobject(SupCool_id).Diff.widunit
                    SupCoolobject(SupCool_count).Diff.hghunit = SupCoolobject(SupCool_id).Diff.hghunit


                    SupCoolobject(SupCool_count).make = SupCoolobject(SupCool_id).make

                    SupCoolobject(SupCool_count).model = SupCoolobject(SupCool_id).model

                    ' totx and toty become drawing coordinates here, after Diff.sx and Diff.sz
                    ' were stored in feet.
                    totx = snapToGrid(totx, 0) * convertGraphLength + Origin_x - sdx
                    toty = snapToGrid(toty, 2) * convertGraphLength + Origin_y - sdz

                    ' Same clash check: every slot below SupCool_count, active or not, is compared
                    ' with the text box.
                    For A2 = 0 To SupCool_count - 1
                        If createSupName.Text = SupCoolobject(A2).name Then
                            createSupName.Text = "Sup_Cool_" & (SupCool_count + 1).ToString
                        End If
                    Next
                    SupCoolobject(SupCool_count).name = createSupName.Text
                    ' num is written here and again after drawing. Both times it takes the
                    ' source's value, so the ReDims and loops agree.
                    SupCoolobject(SupCool_count).num = SupCoolobject(SupCool_id).num
                    ' Upper bound num for each array, so num + 1 elements, with the graphic arrays
                    ' holding Nothing in each.
                    ReDim SupCoolobject(SupCool_count).status(SupCoolobject(SupCool_id).num)
                    ReDim SupCoolobject(SupCool_count).coilstatus(SupCoolobject(SupCool_id).num)
                    ReDim SupCoolobject(SupCool_count).fanstatus(SupCoolobject(SupCool_id).num)
                    ReDim SupCoolobject(SupCool_count).statObject(SupCoolobject(SupCool_id).num)
                    ReDim SupCoolobject(SupCool_count).coilObject(SupCoolobject(SupCool_id).num)
                    ReDim SupCoolobject(SupCool_count).fan1object(SupCoolobject(SupCool_id).num)
                    ReDim SupCoolobject(SupCool_count).fan2object(SupCoolobject(SupCool_id).num)
                    ReDim SupCoolobject(SupCool_count).fan3object(SupCoolobject(SupCool_id).num)
                    ReDim SupCoolobject(SupCool_count).cross_coilobject(SupCoolobject(SupCool_id).num)
                    ReDim SupCoolobject(SupCool_count).cross_statobject(SupCoolobject(SupCool_id).num)
                    For k = 0 To SupCoolobject(SupCool_count).num - 1
                        SupCoolobject(SupCool_count).status(k) = SupCoolobject(SupCool_id).status(k)
                        SupCoolobject(SupCool_count).fanstatus(k) = SupCoolobject(SupCool_id).fanstatus(k)
                        SupCoolobject(SupCool_count).coilstatus(k) = SupCoolobject(SupCool_id).coilstatus(k)
                    Next
                    ' The unit is drawn into slot SupCool_count before the overlap test reads its
                    ' SupCoolGraphicobject size.
                    createSupCoolObject(totx, toty, supx, supy, SupCoolobject(SupCool_id).num, SupCoolobject(SupCool_id).color, SupCoolobject(SupCool_count).name, SupCool_count, SupCoolobject(SupCool_id).align, SupCoolobject(SupCool_id).flowdir, SupCoolobject(SupCool_id).make, SupCoolobject(SupCool_id).model, SupCoolobject(SupCool_id).fanstatus, SupCoolobject(SupCool_id).XDV.stacked, SupCoolobject(SupCool_id).fan, SupCoolobject(SupCool_id).inds, SupCoolobject(SupCool_id).coilstatus)
                    ' The slot counts as active from here. The rejection path lowers flag both
                    ' before and after deleting the pieces.
                    SupCoolobject(SupCool_count).flag = True

                    ' Diff.syunit is set after Diff.sy was stored in the source's syunit, so dx1
                    ' below reads a matching pair.
                    SupCoolobject(SupCool_count).Diff.syunit = SupCoolobject(SupCool_id).Diff.syunit
                    SupCoolobject(SupCool_count).visibility = SupCoolobject(SupCool_id).visibility
                    SupCoolobject(SupCool_count).align = SupCoolobject(SupCool_id).align
                    SupCoolobject(SupCool_count).num = SupCoolobject(SupCool_id).num
                    ' sxunit and szunit are copied before the Select Case blocks that read them
                    ' from the copy.
                    SupCoolobject(SupCool_count).Diff.sxunit = SupCoolobject(SupCool_id).Diff.sxunit
                    SupCoolobject(SupCool_count).Diff.szunit = SupCoolobject(SupCool_id).Diff.szunit
                    SupCoolobject(SupCool_count).flowdir = SupCoolobject(SupCool_id).flowdir
                    SupCoolobject(SupCool_count).inds = SupCoolobject(SupCool_id).inds
                    ' ReDim without Preserve makes status afresh at this point, and the loop below
                    ' fills it again along with the other data arrays.
                    ReDim SupCoolobject(SupCool_count).flowRate(SupCoolobject(SupCool_id).num)
                    ReDim SupCoolobject(SupCool_count).flowRateUnit(SupCoolobject(SupCool_id).num)
                    ReDim SupCoolobject(SupCool_count).coolCap(SupCoolobject(SupCool_id).num)
                    ReDim SupCoolobject(SupCool_count).coolCapUnit(SupCoolobject(SupCool_id).num)
                    ReDim SupCoolobject(SupCool_count).tempDrop(SupCoolobject(SupCool_id).num)
                    ReDim SupCoolobject(SupCool_count).tempDropUnit(SupCoolobject(SupCool_id).num)
                    ReDim SupCoolobject(SupCool_count).supTemp(SupCoolobject(SupCool_id).num)
                    ReDim SupCoolobject(SupCool_count).supTempUnit(SupCoolobject(SupCool_id).num)
                    ReDim SupCoolobject(SupCool_count).status(SupCoolobject(SupCool_id).num)
                    ReDim SupCoolobject(SupCool_count).fan(SupCoolobject(SupCool_id).num)
                    ReDim SupCoolobject(SupCool_count).freq(SupCoolobject(SupCool_id).num)
                    ' coolSpec is written on every pass and once more after the curve copy, so num
                    ' 0 still copies it.
                    For k = 0 To SupCoolobject(SupCool_count).num - 1
                        SupCoolobject(SupCool_count).flowRate(k) = SupCoolobject(SupCool_id).flowRate(k)
                        SupCoolobject(SupCool_count).flowRateUnit(k) = SupCoolobject(SupCool_id).flowRateUnit(k)
                        SupCoolobject(SupCool_count).coolSpec = SupCoolobject(SupCool_id).coolSpec
                        SupCoolobject(SupCool_count).coolCap(k) = SupCoolobject(SupCool_id).coolCap(k)
                        SupCoolobject(SupCool_count).coolCapUnit(k) = SupCoolobject(SupCool_id).coolCapUnit(k)
                        SupCoolobject(SupCool_count).tempDrop(k) = SupCoolobject(SupCool_id).tempDrop(k)
                        SupCoolobject(SupCool_count).tempDropUnit(k) = SupCoolobject(SupCool_id).tempDropUnit(k)
                        SupCoolobject(SupCool_count).supTemp(k) = SupCoolobject(SupCool_id).supTemp(k)
                        SupCoolobject(SupCool_count).supTempUnit(k) = SupCoolobject(SupCool_id).supTempUnit(k)
                        SupCoolobject(SupCool_count).status(k) = SupCoolobject(SupCool_id).status(k)
                        SupCoolobject(SupCool_count).fan(k) = SupCoolobject(SupCool_id).fan(k)
                        SupCoolobject(SupCool_count).freq(k) = SupCoolobject(SupCool_id).freq(k)
                    Next
                    ' Curve scalars first, with pcurve.num copied before the ReDim that reads it
                    ' from the copy.
                    SupCoolobject(SupCool_count).pcurve.method = SupCoolobject(SupCool_id).pcurve.method
                    SupCoolobject(SupCool_count).pcurve.num = SupCoolobject(SupCool_id).pcurve.num
                    SupCoolobject(SupCool_count).pcurve.tstat = SupCoolobject(SupCool_id).pcurve.tstat
                    SupCoolobject(SupCool_count).pcurve.tstatu = SupCoolobject(SupCool_id).pcurve.tstatu
                    SupCoolobject(SupCool_count).pcurve.retu = SupCoolobject(SupCool_id).pcurve.retu
                    SupCoolobject(SupCool_count).pcurve.tempu = SupCoolobject(SupCool_id).pcurve.tempu
                    SupCoolobject(SupCool_count).pcurve.dropu = SupCoolobject(SupCool_id).pcurve.dropu
                    SupCoolobject(SupCool_count).pcurve.heatu = SupCoolobject(SupCool_id).pcurve.heatu
                    ' With pcurve.num 0, every curve array has one element and the loop below does
                    ' not run.
                    ReDim SupCoolobject(SupCool_count).pcurve.data1(SupCoolobject(SupCool_count).pcurve.num), SupCoolobject(SupCool_count).pcurve.data2(SupCoolobject(SupCool_count).pcurve.num), SupCoolobject(SupCool_count).pcurve.data3(SupCoolobject(SupCool_count).pcurve.num), SupCoolobject(SupCool_count).pcurve.data4(SupCoolobject(SupCool_count).pcurve.num), SupCoolobject(SupCool_count).pcurve.data5(SupCoolobject(SupCool_count).pcurve.num), SupCoolobject(SupCool_count).pcurve.atu(SupCoolobject(SupCool_count).pcurve.num), SupCoolobject(SupCool_count).pcurve.stu(SupCoolobject(SupCool_count).pcurve.num), SupCoolobject(SupCool_count).pcurve.tdu(SupCoolobject(SupCool_count).pcurve.num), SupCoolobject(SupCool_count).pcurve.hru(SupCoolobject(SupCool_count).pcurve.num)
                    For k = 0 To SupCoolobject(SupCool_count).pcurve.num - 1
                        SupCoolobject(SupCool_count).pcurve.data1(k) = SupCoolobject(SupCool_id).pcurve.data1(k)
                        SupCoolobject(SupCool_count).pcurve.data2(k) = SupCoolobject(SupCool_id).pcurve.data2(k)
                        SupCoolobject(SupCool_count).pcurve.data3(k) = SupCoolobject(SupCool_id).pcurve.data3(k)
                        SupCoolobject(SupCool_count).pcurve.data4(k) = SupCoolobject(SupCool_id).pcurve.data4(k)
                        SupCoolobject(SupCool_count).pcurve.data5(k) = SupCoolobject(SupCool_id).pcurve.data5(k)
                        SupCoolobject(SupCool_count).pcurve.atu(k) = SupCoolobject(SupCool_id).pcurve.atu(k)
                        SupCoolobject(SupCool_count).pcurve.stu(k) = SupCoolobject(SupCool_id).pcurve.stu(k)
                        SupCoolobject(SupCool_count).pcurve.tdu(k) = SupCoolobject(SupCool_id).pcurve.tdu(k)
                        SupCoolobject(SupCool_count).pcurve.hru(k) = SupCoolobject(SupCool_id).pcurve.hru(k)
                    Next
                    SupCoolobject(SupCool_count).coolSpec = SupCoolobject(SupCool_id).coolSpec
                    SupCoolobject(SupCool_count).color = SupCoolobject(SupCool_id).color
                    ' Feet to the copy's unit. A 14 ft position with sxunit 3 stores 426.72.
                    Select Case SupCoolobject(SupCool_count).Diff.sxunit
                        Case Is = 0
                            SupCoolobject(SupCool_count).Diff.sx = 1 * SupCoolobject(SupCool_count).Diff.sx
                        Case Is = 1
                            SupCoolobject(SupCool_count).Diff.sx = 12 * SupCoolobject(SupCool_count).Diff.sx
                        Case Is = 2
                            SupCoolobject(SupCool_count).Diff.sx = 0.3048 * SupCoolobject(SupCool_count).Diff.sx
                        Case Is = 3
                            SupCoolobject(SupCool_count).Diff.sx = 30.48 * SupCoolobject(SupCool_count).Diff.sx
                        Case Is = 4
                            SupCoolobject(SupCool_count).Diff.sx = 304.8 * SupCoolobject(SupCool_count).Diff.sx
                    End Select
                    ' Same factors for z. With szunit 0, or any index outside 0 to 4, the value
                    ' stays in feet.
                    Select Case SupCoolobject(SupCool_count).Diff.szunit
                        Case Is = 0
                            SupCoolobject(SupCool_count).Diff.sz = 1 * SupCoolobject(SupCool_count).Diff.sz
                        Case Is = 1
                            SupCoolobject(SupCool_count).Diff.sz = 12 * SupCoolobject(SupCool_count).Diff.sz
                        Case Is = 2
                            SupCoolobject(SupCool_count).Diff.sz = 0.3048 * SupCoolobject(SupCool_count).Diff.sz
                        Case Is = 3
                            SupCoolobject(SupCool_count).Diff.sz = 30.48 * SupCoolobject(SupCool_count).Diff.sz
                        Case Is = 4
                            SupCoolobject(SupCool_count).Diff.sz = 304.8 * SupCoolobject(SupCool_count).Diff.sz
                    End Select

                    ' Size of the drawn shape, which was built from supx and supy computed once
                    ' before the loop.
                    wdx = SupCoolobject(SupCool_count).SupCoolGraphicobject.Width
                    wdy = SupCoolobject(SupCool_count).SupCoolGraphicobject.Height
                    Dim rect As RectangleGraphic = New RectangleGraphic(totx, toty, wdx, wdy)
                    rect.LineWidth = line_width / 5
                    rect.LineColor = Color.Black
                    Dim region As Region = Nothing
                    With rect
                        ' Pat is reset, so only this copy's rectangle forms the region.
                        Pat.Reset()
                        Pat.AddRectangle(New Rectangle(.X, .Y, .Width, .Height))
                        region = New Region(Pat)
                    End With
                    ' dx1 is the copy's top in feet, its elevation plus Diff.hgh, so here the
                    ' unit's own height counts. If both dx1 and the room height are zero the ratio
                    ' is NaN, and if only dx1 is zero the ratio is infinite. In both cases the
                    ' height part of the test does not reject.
                    dx1 = returntofeetindex(SupCoolobject(SupCool_count).Diff.sy, SupCoolobject(SupCool_count).Diff.syunit) + returntofeetindex(SupCoolobject(SupCool_count).Diff.hgh, SupCoolobject(SupCool_count).Diff.hghunit)
                    ' Example: elevation 7 ft and Diff.hgh 3 ft give dx1 10. In a 10 ft room, 1 -
                    ' 10 / 10 is 0 and the test passes, while hgh 3.5 gives 1 - 10 / 10.5, about
                    ' 0.048, and fails.
                    dy1 = returnToFeet(objRoom.RoomHeight, objRoom.RoomHUnit)
                    ' Same rejection rule as the other makes: an overlap, or a top above the room
                    ' height by more than a relative 0.0001.
                    If intersect(region, -1, -1, -1, -1, -1, -1, -1, SupCool_count, copy_intersect) = True Or (1 - (dy1 / dx1) > 0.0001) Then
                        ' One message covers both reasons for rejection.
                        MsgBox("Newly created object is either out of Room or intersecting with other objects", MsgBoxStyle.Information)
                        editsubobjInput.Items.Remove(SupCoolobject(SupCool_count).name)
                        ' Disposed here because Exit For below skips the Dispose after End If.
                        region.Dispose()
                        ' Clearing flag makes the lookup at the top skip this slot.
                        SupCoolobject(SupCool_count).flag = False
                        ' lineobject indices 0 to num - 2 are deleted; with num 3 that is 0 and 1.
                        For A2 = 0 To SupCoolobject(SupCool_count).num - 2
                            DesignSurface1.DeleteObject(SupCoolobject(SupCool_count).lineobject(A2))
                        Next
                        ' Main shape first, then the optional single pieces, each only when set.
                        DesignSurface1.DeleteObject(SupCoolobject(SupCool_count).SupCoolGraphicobject)
                        If SupCoolobject(SupCool_count).arrowobject IsNot Nothing Then
                            DesignSurface1.DeleteObject(SupCoolobject(SupCool_count).arrowobject)
                        End If
                        If SupCoolobject(SupCool_count).XDV.stackobject IsNot Nothing Then
                            DesignSurface1.DeleteObject(SupCoolobject(SupCool_count).XDV.stackobject)
                        End If
                        If SupCoolobject(SupCool_count).lnobject IsNot Nothing Then
                            DesignSurface1.DeleteObject(SupCoolobject(SupCool_count).lnobject)
                        End If

                        ' Per-module pieces, each loop running 0 to num - 1 and skipping Nothing,
                        ' in the same order as the other branches.
                        For Lasta = 0 To SupCoolobject(SupCool_count).num - 1
                            If SupCoolobject(SupCool_count).statObject(Lasta) IsNot Nothing Then
                                DesignSurface1.DeleteObject(SupCoolobject(SupCool_count).statObject(Lasta))

                            End If
                        Next
                        For Lasta = 0 To SupCoolobject(SupCool_count).num - 1
                            If SupCoolobject(SupCool_count).cross_statobject(Lasta) IsNot Nothing Then
                                DesignSurface1.DeleteObject(SupCoolobject(SupCool_count).cross_statobject(Lasta))
                            End If
                        Next

                        For Lasta = 0 To SupCoolobject(SupCool_count).num - 1
                            If SupCoolobject(SupCool_count).cross_coilobject(Lasta) IsNot Nothing Then
                                DesignSurface1.DeleteObject(SupCoolobject(SupCool_count).cross_coilobject(Lasta))
                            End If
                        Next


                        For Lasta = 0 To SupCoolobject(SupCool_count).num - 1
                            If SupCoolobject(SupCool_count).coilObject(Lasta) IsNot Nothing Then
                                DesignSurface1.DeleteObject(SupCoolobject(SupCool_count).coilObject(Lasta))
                            End If
                        Next
                        For Lasta = 0 To SupCoolobject(SupCool_count).num - 1
                            If SupCoolobject(SupCool_count).fan1object(Lasta) IsNot Nothing Then
                                DesignSurface1.DeleteObject(SupCoolobject(SupCool_count).fan1object(Lasta))
                            End If
                        Next
                        For Lasta = 0 To SupCoolobject(SupCool_count).num - 1
                            If SupCoolobject(SupCool_count).fan2object(Lasta) IsNot Nothing Then
                                DesignSurface1.DeleteObject(SupCoolobject(SupCool_count).fan2object(Lasta))
                            End If
                        Next
                        For Lasta = 0 To SupCoolobject(SupCool_count).num - 1
                            If SupCoolobject(SupCool_count).fan3object(Lasta) IsNot Nothing Then
                                DesignSurface1.DeleteObject(SupCoolobject(SupCool_count).fan3object(Lasta))
                            End If
                        Next

                        If SupCoolobject(SupCool_count).make = SupCoolList.XDO Then

                            Dim S13 As Boolean = True

                            For supj = 0 To SupCoolobject(SupCool_count).XDO.lineobject.Length - 1

                                If SupCoolobject(SupCool_count).XDO.lineobject(supj) IsNot Nothing Then
                                    DesignSurface1.DeleteObject(SupCoolobject(SupCool_count).XDO.lineobject(supj))
                                End If

                            Next

                        End If

                        ' flag is cleared a second time, and the slot stays inactive.
                        SupCoolobject(SupCool_count).flag = False

                        ' The rejected slot stays as an inactive entry, and the count and
                        ' suggested name move past it.
                        SupCool_count = SupCool_count + 1
                        ' The next suggested name uses the new count, past the rejected slot.
                        createSupName.Text = "Sup_Cool_" & SupCool_count.ToString
                        ' The selection is cleared, including any copy kept on an earlier pass.
                        DesignSurface1.SelectedObject = Nothing
                        editPanel.Visible = False
                        ' A rejection stops the remaining copies. Earlier copies stay.
                        Exit For
                    End If
                    ' Keep path: the region is released, and the slot and its drawn pieces stay.
                    region.Dispose()

                    ' SupCool_count moves past the kept slot, so the next pass writes one slot
                    ' further on.
                    SupCool_count = SupCool_count + 1
                    createSupName.Text = "Sup_Cool_" & SupCool_count.ToString
                    ' Selects the slot just filled, so the last good copy ends up selected.
                    DesignSurface1.SelectedObject = SupCoolobject(SupCool_count - 1).SupCoolGraphicobject

                    ' The edit panel is refreshed for the copy just kept, so after the last pass
                    ' it shows the final kept copy.
                    editSupCoolUpdate()
                Next
            End If
        End If
    End Sub
End Class
