Option Strict Off
Option Explicit On
Imports GraphicObjects
Imports GraphicsSurface
Partial Public Class MainWindow
	Inherits System.Windows.Forms.Form
	''' <summary>
	''' Grid offsets per axis. They are divided by convertGraphLength and subtracted from snapped
	''' rack values.
	''' </summary>
	Dim sdy As Double

#Region "To convert value to the respective unit "
    ''' <summary>
    ''' id 0 means the value is already in CFM. id 1 scales by 2118.88, so 2 becomes 4237.76. Any
    ''' other id returns 0.
    ''' </summary>
    Public Function returntoCFM(ByVal val As Double, ByVal id As Integer) As Double
        ' Select Case on the integer id. id 0 hands val back unchanged. id 1 is the only case that
        ' scales it.
        Select Case id
            Case 0
                returntoCFM = val
            Case 1
                ' For example, 0.5 gives 1059.44. returntomsec divides by the same factor, so
                ' applying one function and then the other returns the starting value.
                returntoCFM = val * 2118.88
        End Select
    End Function
#End Region

#Region "To check rack coliding with cable tray "
    ''' <summary>
    ''' Tests every cable cutout of one rack against one block. ctray(ii) is set True where the
    ''' cutout square lies strictly inside the block footprint. Declared without a return type, so
    ''' the Boolean result comes back as Object.
    ''' </summary>
    Public Function checkforrackcabletray(ByVal rack_id As Object, ByVal block_id As Object)
        ' Working copies of the rack's length, width and height. They are converted to feet here
        ' and then snapped and rounded below.
        Dim lenth As Double
        Dim widt As Double
        Dim heigh As Double
        ' Index into rackObject. rack_id must convert to a valid index, or the array access below
        ' throws.
        Dim cur_rack As Integer
        ' CInt on an Object rounds half to even, so 2.5 gives 2. A value that cannot be converted
        ' throws InvalidCastException.
        cur_rack = CInt(rack_id)
        Dim n As Integer
        ' Starts False and turns True when any cutout is found covered. It becomes the return
        ' value at the end.
        Dim anyBlocked As Boolean = False
        Dim ii As Integer
        ' Corners of the current cutout square in feet. x runs from xt1 to xt2 and z runs from yt1
        ' to yt2.
        Dim xt1, xt2, yt1, yt2 As Double
        ii = 0
        ' xdist and zdist are not declared locally, so the feet values written here stay in the
        ' class's state after the call returns.
        xdist = returntofeetindex(rackObject(cur_rack).xPos, rackObject(cur_rack).xunit)
        zdist = returntofeetindex(rackObject(cur_rack).zPos, rackObject(cur_rack).zunit)
        lenth = returntofeetindex(rackObject(cur_rack).length, rackObject(cur_rack).lunit)
        widt = returntofeetindex(rackObject(cur_rack).width, rackObject(cur_rack).wunit)
        ' Height uses its own unit index, hunit, and is snapped on the vY axis with the sdy
        ' offset. The footprint tests that follow use only x and z.
        heigh = returntofeetindex(rackObject(cur_rack).height, rackObject(cur_rack).hunit)
        ' Position and size are converted to feet and snapped per axis, then shifted by the
        ' matching offset divided by convertGraphLength. convertGraphLength must be nonzero, or
        ' the Double division yields Infinity or NaN.
        xdist = snapToGrid(xdist, Direction.vX) - (sdx / convertGraphLength)
        zdist = snapToGrid(zdist, Direction.vZ) - (sdz / convertGraphLength)
        ' Sizes are snapped like positions, so the same sdx or sdz offset is subtracted from a
        ' length or width as from a start coordinate.
        lenth = snapToGrid(lenth, Direction.vX) - (sdx / convertGraphLength)
        widt = snapToGrid(widt, Direction.vZ) - (sdz / convertGraphLength)
        heigh = snapToGrid(heigh, Direction.vY) - (sdy / convertGraphLength)
        ' Rounded to 3 decimals here; the interval tests round again to 2.
        xdist = Math.Round(xdist, 3)
        zdist = Math.Round(zdist, 3)
        lenth = Math.Round(lenth, 3)
        widt = Math.Round(widt, 3)
        heigh = Math.Round(heigh, 3)
        ' n copies the rack's num. The cutout loop below counts from cable.num instead.
        n = rackObject(cur_rack).num
        Dim xlengthrack, YWidthRack As Double
        Dim xStartrack, zStartRack As Double
        ' Start and size go into separate working variables because the start is advanced by one
        ' rack size after each cutout. The size stays fixed.
        xlengthrack = lenth
        YWidthRack = widt
        xStartrack = xdist
        zStartRack = zdist
        ' ReDim without Preserve clears every flag to False and gives num + 1 entries; only 0 to
        ' num - 1 are set below. After this call ctray reflects only the block passed in.
        ReDim rackObject(cur_rack).cable.ctray(rackObject(cur_rack).cable.num)
        ' One pass per cutout slot. With cable.num 0 the loop body never runs, anyBlocked stays
        ' False and the function returns False.
        For ii = 0 To rackObject(cur_rack).cable.num - 1
            ' cable(ii) says whether slot ii has a cutout. When it is False no square is computed
            ' here, and xt1 to yt2 keep whatever they held before this pass.
            If rackObject(cur_rack).cable.cable(ii) Then
                Dim div As Double
                ' div is the cutout side in feet. The offsets 1.2 * div (0.6) and 0.2 * div (0.1)
                ' are both derived from it.
                div = 0.5
                ' rackAlign 0 places successive slots along x, matching the x advance at the end
                ' of the loop. Any other value places them along z.
                If rackObject(cur_rack).rackAlign = 0 Then
                    If rackObject(cur_rack).flowDir = Direction.vX Then
                        ' Each cutout is a 0.5 by 0.5 square. Example with rackAlign 0 and flowDir
                        ' vX, rack at x 10, length 2, z 4, width 3: x runs 10.75 to 11.25, centred
                        ' on the length, and z runs 6.4 to 6.9, set 0.1 in from the far z edge.
                        xt1 = xStartrack + (0.5 * (xlengthrack - div))
                        ' yt1 = z + width - 0.6. With z 4 and width 3 this gives 6.4, so the
                        ' square ends at 6.9, which is 0.1 short of the far edge at 7.
                        yt1 = zStartRack + (YWidthRack - (1.2 * div))
                        xt2 = xt1 + div
                        yt2 = yt1 + div
                    Else
                        ' The x placement is the same centred formula as in the flowDir vX branch.
                        ' Only the z offset differs.
                        xt1 = xStartrack + (0.5 * (xlengthrack - div))
                        ' For the other flow direction the square sits 0.1 in from the near z
                        ' edge: with z 4 it spans 4.1 to 4.6.
                        yt1 = zStartRack + (0.2 * div)
                        xt2 = xt1 + div
                        yt2 = yt1 + div
                    End If
                Else
                    If rackObject(cur_rack).flowDir = Direction.vX Then
                        ' When rackAlign is not 0 the square is centred on the width instead. For
                        ' flowDir vX it sits 0.1 in from the far x edge; otherwise it sits 0.1 in
                        ' from the near x edge.
                        xt1 = xStartrack + (xlengthrack - (1.2 * div))
                        ' Example with x 10, length 2, z 4, width 3: x spans 11.4 to 11.9 and z
                        ' spans 5.25 to 5.75.
                        yt1 = zStartRack + (0.5 * (YWidthRack - div))
                        xt2 = xt1 + div
                        yt2 = yt1 + div
                    Else
                        ' With x 10 the square spans 10.1 to 10.6 in x, so it sits 0.1 in from the
                        ' rack's near x edge.
                        xt1 = xStartrack + (0.2 * div)
                        yt1 = zStartRack + (0.5 * (YWidthRack - div))
                        xt2 = xt1 + div
                        yt2 = yt1 + div
                    End If
                End If
            End If
            Dim i As Integer
            ' The same block index is converted again on every pass of the cutout loop. Only ii
            ' changes between passes.
            i = CInt(block_id)
            ' When the block is inactive, the cube and cylinder tests are skipped and the flags
            ' stay as the ReDim left them.
            If blockObject(i).flag = True Then
                ' Cubes are considered only when their type is cub and they sit on the floor or on
                ' both levels.
                If blockObject(i).type = [CType].cub Then
                    ' VB's Or evaluates both comparisons. Either the floor or the both placement
                    ' lets the cube through to the footprint test.
                    If (blockObject(i).new_loc = location.floor) Or (blockObject(i).new_loc = location.both) Then
                        Dim fg As Double
                        Dim xlength As Double
                        Dim yWidth As Double
                        Dim xStart As Double
                        Dim zStart As Double
                        ' A footprint is built only when Ydist plus height is exactly 0. The
                        ' comparison is an exact floating-point equality.
                        fg = returntofeetindex(blockObject(i).cub.Ydist, blockObject(i).cub.yunit) + returntofeetindex(blockObject(i).cub.height, blockObject(i).cub.hUnit)
                        ' When the sum is not 0, xStart, zStart, xlength and yWidth are not
                        ' assigned here before the intersection test below reads them.
                        If fg = 0 Then
                            xStart = returntofeetindex(blockObject(i).cub.Xdist, blockObject(i).cub.xUnit)
                            zStart = returntofeetindex(blockObject(i).cub.Zdist, blockObject(i).cub.zUnit)
                            xlength = xStart + returntofeetindex(blockObject(i).cub.length, blockObject(i).cub.lUnit)
                            yWidth = zStart + returntofeetindex(blockObject(i).cub.width, blockObject(i).cub.wUnit)
                        End If
                        ' Argument order puts the cutout first, so the cutout must lie strictly
                        ' inside the cube's extent on both x and z.
                        If (newycheckIntersect(xt1, xt2, xStart, xlength)) And (newycheckIntersect(yt1, yt2, zStart, yWidth)) Then
                            ' The Else branch writes False, so for this block the last test that
                            ' runs decides the flag of cutout ii.
                            rackObject(cur_rack).cable.ctray(ii) = True
                            anyBlocked = True
                        Else
                            rackObject(cur_rack).cable.ctray(ii) = False
                        End If
                    End If
                    End If
                ' This test sits outside the cube If, so each block's type is checked on its own.
                ' new_loc is compared with the literals 4 and 1 here rather than with location
                ' names.
                If blockObject(i).type = [CType].cyl Then
                    If ((blockObject(i).new_loc = 4) Or (blockObject(i).new_loc = 1)) Then
                        ' vert False takes the horizontal footprint, whose direction comes from
                        ' cyl.plane. vert True falls to the Else branch, which uses the square
                        ' around the circle.
                        If blockObject(i).cyl.vert = False Then
                            Dim cylTop As Double
                            Dim xStart, zStart, xlength, yWidth As Double
                            ' cylTop is Ycent plus Rad, both in feet.
                            cylTop = returntofeetindex(blockObject(i).cyl.Ycent, blockObject(i).cyl.yUnit) + returntofeetindex(blockObject(i).cyl.Rad, blockObject(i).cyl.rUnit)
                            ' Tested only when Ycent plus Rad is exactly 0.
                            If cylTop = 0 Then
                                ' Horizontal cylinder footprint. When plane = 1 the axis runs
                                ' along x: Xcent 5, zcent 3, Rad 1, height 4 gives x 5 to 9 and z
                                ' 2 to 4. Otherwise the axis runs along z, with x spanning Xcent ±
                                ' Rad.
                                If (blockObject(i).cyl.plane = PLANEd.yz) Then
                                    xStart = returntofeetindex(blockObject(i).cyl.Xcent, blockObject(i).cyl.xUnit)
                                    zStart = returntofeetindex(blockObject(i).cyl.zcent, blockObject(i).cyl.zunit) - returntofeetindex(blockObject(i).cyl.Rad, blockObject(i).cyl.rUnit)
                                    xlength = xStart + returntofeetindex(blockObject(i).cyl.height, blockObject(i).cyl.hUnit)
                                    yWidth = zStart + (2 * returntofeetindex(blockObject(i).cyl.Rad, blockObject(i).cyl.rUnit))
                                Else
                                    ' Example for this branch: Xcent 5, zcent 3, Rad 1, height 4
                                    ' gives x 4 to 6 and z 3 to 7.
                                    xStart = returntofeetindex(blockObject(i).cyl.Xcent, blockObject(i).cyl.xUnit) - returntofeetindex(blockObject(i).cyl.Rad, blockObject(i).cyl.rUnit)
                                    zStart = returntofeetindex(blockObject(i).cyl.zcent, blockObject(i).cyl.zunit)
                                    yWidth = zStart + returntofeetindex(blockObject(i).cyl.height, blockObject(i).cyl.hUnit)
                                    xlength = xStart + (2 * returntofeetindex(blockObject(i).cyl.Rad, blockObject(i).cyl.rUnit))
                                End If
                                ' Same strict containment test as for cubes, with the cutout
                                ' passed first.
                                If (newycheckIntersect(xt1, xt2, xStart, xlength)) And (newycheckIntersect(yt1, yt2, zStart, yWidth)) Then
                                    rackObject(cur_rack).cable.ctray(ii) = True
                                    anyBlocked = True
                                Else
                                    rackObject(cur_rack).cable.ctray(ii) = False
                                End If
                            End If

                        Else
                            ' A vertical cylinder is tested by the square around its circle:
                            ' centre (5, 3) with Rad 1 gives x 4 to 6 and z 2 to 4. It needs Ycent
                            ' plus height to be exactly 0.
                            Dim cylTop As Double
                            Dim xStart, zStart, xlength, yWidth As Double
                            Dim fg As Double
                            ' The vertical case sums Ycent with height rather than with Rad.
                            fg = returntofeetindex(blockObject(i).cyl.Ycent, blockObject(i).cyl.yUnit) + returntofeetindex(blockObject(i).cyl.height, blockObject(i).cyl.hUnit)
                            If fg = 0 Then
                                zStart = returntofeetindex(blockObject(i).cyl.zcent, blockObject(i).cyl.zunit) - returntofeetindex(blockObject(i).cyl.Rad, blockObject(i).cyl.rUnit)
                                yWidth = zStart + (2 * returntofeetindex(blockObject(i).cyl.Rad, blockObject(i).cyl.rUnit))
                                xStart = returntofeetindex(blockObject(i).cyl.Xcent, blockObject(i).cyl.xUnit) - returntofeetindex(blockObject(i).cyl.Rad, blockObject(i).cyl.rUnit)
                                xlength = xStart + (2 * returntofeetindex(blockObject(i).cyl.Rad, blockObject(i).cyl.rUnit))
                                ' The cutout must sit strictly inside the circle's bounding square
                                ' on both axes to be marked.
                                If (newycheckIntersect(xt1, xt2, xStart, xlength)) And (newycheckIntersect(yt1, yt2, zStart, yWidth)) Then
                                    rackObject(cur_rack).cable.ctray(ii) = True
                                    anyBlocked = True
                                Else
                                    rackObject(cur_rack).cable.ctray(ii) = False
                                End If
                            End If
                        End If
                    End If
                End If
            End If
            ' This polygon test sits outside the cube and cylinder checks and only runs for active
            ' blocks with new_loc = 1 and regular polygons.
            If blockObject(i).poly.type = ptype.reg And blockObject(i).flag = True Then
                ' new_loc is compared with the literal 1 here. The cube and cylinder branches use
                ' location names or the literal 4 as well.
                If blockObject(i).new_loc = 1 Then
                    If blockObject(i).type = [CType].poly Then
                        ' fg is StartY plus height in feet. As with the other shapes, the
                        ' footprint is built only when this sum is exactly 0.
                        Dim fg As Double
                        ' Both extents use reg.length, so the footprint is a square. startX 2,
                        ' startz 3 and length 1.5 give x 2 to 3.5 and z 3 to 4.5.
                        fg = returntofeetindex(blockObject(i).poly.reg.StartY, blockObject(i).poly.reg.sYUnit) + returntofeetindex(blockObject(i).poly.reg.height, blockObject(i).poly.reg.hUnit)
                        If fg = 0 Then
                            Dim zStart, zEnd, xlength, xStart As Double
                            ' The z extent uses reg.length as well, so the x and z extents are
                            ' always equal.
                            zStart = returntofeetindex(blockObject(i).poly.reg.startz, blockObject(i).poly.reg.sZUnit)
                            zEnd = zStart + returntofeetindex(blockObject(i).poly.reg.length, blockObject(i).poly.reg.lUnit)
                            xStart = returntofeetindex(blockObject(i).poly.reg.startX, blockObject(i).poly.reg.sXUnit)
                            xlength = xStart + returntofeetindex(blockObject(i).poly.reg.length, blockObject(i).poly.reg.lUnit)
                            ' zEnd is passed as the object's z end, and the cutout must lie
                            ' strictly inside on both axes.
                            If (newycheckIntersect(xt1, xt2, xStart, xlength)) And (newycheckIntersect(yt1, yt2, zStart, zEnd)) Then
                                rackObject(cur_rack).cable.ctray(ii) = True
                                anyBlocked = True
                            Else
                                rackObject(cur_rack).cable.ctray(ii) = False
                            End If
                        End If
                    End If
                End If
            End If


            ' Moves the start on by one rack length along x (rackAlign 0) or one rack width along
            ' z before the next cutout. Cutout ii therefore lands in the ii-th rack-sized slot:
            ' with x 10 and length 2, cutout 1 starts at 12.75.
            If (rackObject(cur_rack).rackAlign = 0) Then
                ' The start moves on even when slot ii had no cutout, so slot positions never
                ' shift. With x 10 and length 2, slot 2 starts at 14, and its cutout at 14.75.
                xStartrack = xStartrack + xlengthrack
            Else
                zStartRack = zStartRack + YWidthRack
            End If
        Next
        ' True if at least one cutout of this rack is covered by this block.
        If anyBlocked = True Then
            ' With no As clause the result is a boxed Boolean. Under Option Strict Off, callers
            ' can test it directly through late binding.
            checkforrackcabletray = True
        Else : checkforrackcabletray = False
        End If
    End Function
#End Region

#Region "Check cable coliding with cable tray"
    ''' <summary>
    ''' Tests one standalone cable opening against one block and sets the cable's single ctray flag.
    ''' Returns the Boolean as Object.
    ''' </summary>
    Public Function checkforcablecabletray(ByVal cable_id As Object, ByVal block_id As Object)
        Dim cur_cable As Integer
        ' Index into cableObject. A value that cannot be converted throws InvalidCastException, as
        ' in the rack version.
        cur_cable = CInt(cable_id)
        Dim anyBlocked As Boolean = False
        Dim ii As Integer
        ii = 0
        ' svx and svz are the start corner of the opening in feet; evx and evz are the far corner.
        Dim svx, svz, evx, evz As Double
        ' The opening spans x to x + len and z to z + wid in feet: x 4 with len 2 gives 4 to 6.
        svx = returntofeetindex(cableObject(cur_cable).x, cableObject(cur_cable).xunit)
        ' z uses its own unit index, zunit. Unlike the rack cutouts, nothing here is snapped to
        ' the grid or rounded to 3 decimals.
        svz = returntofeetindex(cableObject(cur_cable).z, cableObject(cur_cable).zunit)
        evx = svx + returntofeetindex(cableObject(cur_cable).len, cableObject(cur_cable).lenunit)
        evz = svz + returntofeetindex(cableObject(cur_cable).wid, cableObject(cur_cable).widunit)
        Dim i As Integer
        ' A single block is tested, so no loop is needed. An index out of range throws on the
        ' first blockObject access.
        i = CInt(block_id)

        ' For an inactive block the cube and cylinder tests are skipped. The polygon test below
        ' also needs the flag, so ctray is left untouched and False is returned.
        If blockObject(i).flag = True Then

            ' Cubes are only checked when on the floor or on both levels.
            If (blockObject(i).new_loc = location.floor) Or (blockObject(i).new_loc = location.both) Then
                If blockObject(i).type = [CType].cub Then
                    Dim fg As Double
                    Dim xlength As Double
                    Dim yWidth As Double
                    Dim xStart As Double
                    Dim zStart As Double
                    ' The cube's footprint is built only when Ydist plus height in feet is exactly
                    ' 0.
                    fg = returntofeetindex(blockObject(i).cub.Ydist, blockObject(i).cub.yunit) + returntofeetindex(blockObject(i).cub.height, blockObject(i).cub.hUnit)
                    If fg = 0 Then
                        xStart = returntofeetindex(blockObject(i).cub.Xdist, blockObject(i).cub.xUnit)
                        zStart = returntofeetindex(blockObject(i).cub.Zdist, blockObject(i).cub.zUnit)
                        xlength = xStart + returntofeetindex(blockObject(i).cub.length, blockObject(i).cub.lUnit)
                        yWidth = zStart + returntofeetindex(blockObject(i).cub.width, blockObject(i).cub.wUnit)
                    End If
                    ' The opening is passed first, so it must lie strictly inside the cube on both
                    ' axes. For example, opening 4 to 6 inside cube 3 to 7 is True.
                    If (newycheckIntersect(svx, evx, xStart, xlength)) And (newycheckIntersect(svz, evz, zStart, yWidth)) Then
                        ' ctray is a single Boolean here, and each test that runs overwrites it.
                        cableObject(cur_cable).ctray = True
                        anyBlocked = True
                    Else
                        cableObject(cur_cable).ctray = False
                    End If
                End If
            End If
            ' Cylinders are only checked when in the plenum or on both levels.
            If (blockObject(i).new_loc = location.plenum) Or (blockObject(i).new_loc = location.both) Then
                If blockObject(i).type = [CType].cyl Then
                    If blockObject(i).cyl.vert = False Then
                        Dim cylTop As Double
                        Dim xStart, zStart, xlength, yWidth As Double
                        ' This compares Abs(Ycent - 2*Rad - PlenumHeight) against 0.000001, so only
                        ' a value within that tolerance of PlenumHeight passes. With Ycent 4, Rad 1
                        ' and PlenumHeight 2 the test gives 0, which passes.
                        If Math.Abs(returntofeetindex(blockObject(i).cyl.Ycent, blockObject(i).cyl.yUnit) - 2 * returntofeetindex(blockObject(i).cyl.Rad, blockObject(i).cyl.rUnit) - objRoom.PlenumHeight) < 0.000001 Then
                            ' The direction of a horizontal cylinder comes from cyl.plane. When it
                            ' is 1 the footprint runs along x from Xcent for height; otherwise it
                            ' runs along z from zcent.
                            If (blockObject(i).cyl.plane = PLANEd.yz) Then
                                ' Example: Xcent 5, zcent 3, Rad 1, height 4 gives x 5 to 9 and z
                                ' 2 to 4.
                                xStart = returntofeetindex(blockObject(i).cyl.Xcent, blockObject(i).cyl.xUnit)
                                zStart = returntofeetindex(blockObject(i).cyl.zcent, blockObject(i).cyl.zunit) - returntofeetindex(blockObject(i).cyl.Rad, blockObject(i).cyl.rUnit)
                                xlength = xStart + returntofeetindex(blockObject(i).cyl.height, blockObject(i).cyl.hUnit)
                                yWidth = zStart + (2 * returntofeetindex(blockObject(i).cyl.Rad, blockObject(i).cyl.rUnit))
                            Else
                                ' Example: Xcent 5, zcent 3, Rad 1, height 4 gives x 4 to 6 and z
                                ' 3 to 7.
                                xStart = returntofeetindex(blockObject(i).cyl.Xcent, blockObject(i).cyl.xUnit) - returntofeetindex(blockObject(i).cyl.Rad, blockObject(i).cyl.rUnit)
                                zStart = returntofeetindex(blockObject(i).cyl.zcent, blockObject(i).cyl.zunit)
                                yWidth = zStart + returntofeetindex(blockObject(i).cyl.height, blockObject(i).cyl.hUnit)
                                xlength = xStart + (2 * returntofeetindex(blockObject(i).cyl.Rad, blockObject(i).cyl.rUnit))
                            End If
                            ' Strict containment again: the opening must fit inside the cylinder's
                            ' footprint on both axes.
                            If (newycheckIntersect(svx, evx, xStart, xlength)) And (newycheckIntersect(svz, evz, zStart, yWidth)) Then
                                cableObject(cur_cable).ctray = True
                                anyBlocked = True
                            Else
                                cableObject(cur_cable).ctray = False
                            End If
                        End If

                    Else
                        Dim cylTop As Double
                        Dim xStart, zStart, xlength, yWidth As Double
                        Dim fg As Double
                        ' The vertical case ignores the plenum-height tolerance above and requires
                        ' Ycent plus height to be exactly 0.
                        fg = returntofeetindex(blockObject(i).cyl.Ycent, blockObject(i).cyl.yUnit) + returntofeetindex(blockObject(i).cyl.height, blockObject(i).cyl.hUnit)
                        If fg = 0 Then
                            ' Bounding square of the circle. Centre (5, 3) with Rad 1 gives z 2 to
                            ' 4 and x 4 to 6.
                            zStart = returntofeetindex(blockObject(i).cyl.zcent, blockObject(i).cyl.zunit) - returntofeetindex(blockObject(i).cyl.Rad, blockObject(i).cyl.rUnit)
                            yWidth = zStart + (2 * returntofeetindex(blockObject(i).cyl.Rad, blockObject(i).cyl.rUnit))
                            xStart = returntofeetindex(blockObject(i).cyl.Xcent, blockObject(i).cyl.xUnit) - returntofeetindex(blockObject(i).cyl.Rad, blockObject(i).cyl.rUnit)
                            xlength = xStart + (2 * returntofeetindex(blockObject(i).cyl.Rad, blockObject(i).cyl.rUnit))
                            If (newycheckIntersect(svx, evx, xStart, xlength)) And (newycheckIntersect(svz, evz, zStart, yWidth)) Then
                                cableObject(cur_cable).ctray = True
                                anyBlocked = True
                            Else
                                cableObject(cur_cable).ctray = False
                            End If
                        End If

                    End If
                End If
            End If
        End If
        ' This polygon test sits outside the block's flag check above, so it checks the flag
        ' itself.
        If blockObject(i).new_loc = 1 And blockObject(i).flag = True Then
            If blockObject(i).type = [CType].poly Then
                If blockObject(i).poly.type = ptype.reg Then
                    Dim fg As Double
                    ' fg is StartY plus height in feet, and the square footprint is built only
                    ' when it is exactly 0.
                    fg = returntofeetindex(blockObject(i).poly.reg.StartY, blockObject(i).poly.reg.sYUnit) + returntofeetindex(blockObject(i).poly.reg.height, blockObject(i).poly.reg.hUnit)
                    If fg = 0 Then
                        Dim zStart, zEnd, xlength, xStart As Double
                        zStart = returntofeetindex(blockObject(i).poly.reg.startz, blockObject(i).poly.reg.sZUnit)
                        zEnd = zStart + returntofeetindex(blockObject(i).poly.reg.length, blockObject(i).poly.reg.lUnit)
                        xStart = returntofeetindex(blockObject(i).poly.reg.startX, blockObject(i).poly.reg.sXUnit)
                        xlength = xStart + returntofeetindex(blockObject(i).poly.reg.length, blockObject(i).poly.reg.lUnit)
                        ' Example: opening x 2.2 to 3 and z 3.5 to 4, against startX 2, startz 3
                        ' and length 1.5, lies strictly inside and gives True.
                        If (newycheckIntersect(svx, evx, xStart, xlength)) And (newycheckIntersect(svz, evz, zStart, zEnd)) Then
                            cableObject(cur_cable).ctray = True
                            anyBlocked = True
                        Else
                            cableObject(cur_cable).ctray = False
                        End If
                    End If
                End If
            End If
        End If
        ' True when this block covers the opening.
        If anyBlocked = True Then
            ' Boxed Boolean, as in checkforrackcabletray.
            checkforcablecabletray = True
        Else : checkforcablecabletray = False
        End If
    End Function
#End Region

#Region "Final check for all the objects and cable tray coliding with cable opennings..."
    ''' <summary>
    ''' Walks every active rack cutout and every active cable opening against every block and sets
    ''' their ctray flags. It shows a single message if anything is blocked. Nothing is assigned to
    ''' the function name, so it returns Nothing.
    ''' </summary>
    Public Function finalcheckforcabletray()
        Dim lenth As Double
        Dim widt As Double
        Dim heigh As Double
        ' Until the rack loop below starts, cur_rack is 0, so the reads before the loop take
        ' rackObject(0). The working values are reassigned for each active rack inside the loop.
        Dim cur_rack As Integer
        Dim cur_cable As Integer
        Dim n As Integer
        ' Shared by the rack pass and the cable pass. It only decides whether the message at the
        ' end is shown.
        Dim anyBlocked As Boolean = False
        Dim ii As Integer
        ' Cutout corners in feet, reused for every slot of every rack.
        Dim xt1, xt2, yt1, yt2 As Double
        ii = 0
        xdist = returntofeetindex(rackObject(cur_rack).xPos, rackObject(cur_rack).xunit)
        zdist = returntofeetindex(rackObject(cur_rack).zPos, rackObject(cur_rack).zunit)
        lenth = returntofeetindex(rackObject(cur_rack).length, rackObject(cur_rack).lunit)
        widt = returntofeetindex(rackObject(cur_rack).width, rackObject(cur_rack).wunit)
        heigh = returntofeetindex(rackObject(cur_rack).height, rackObject(cur_rack).hunit)
        xdist = snapToGrid(xdist, Direction.vX) - (sdx / convertGraphLength)
        zdist = snapToGrid(zdist, Direction.vZ) - (sdz / convertGraphLength)
        lenth = snapToGrid(lenth, Direction.vX) - (sdx / convertGraphLength)
        widt = snapToGrid(widt, Direction.vZ) - (sdz / convertGraphLength)
        heigh = snapToGrid(heigh, Direction.vY) - (sdy / convertGraphLength)
        xdist = Math.Round(xdist, 3)
        zdist = Math.Round(zdist, 3)
        lenth = Math.Round(lenth, 3)
        widt = Math.Round(widt, 3)
        heigh = Math.Round(heigh, 3)
        ' n copies the rack's num. Slot counting below uses cable.num.
        n = rackObject(cur_rack).num
        Dim xlengthrack, YWidthRack As Double
        Dim xStartrack, zStartRack As Double
        xlengthrack = lenth
        YWidthRack = widt
        xStartrack = xdist
        zStartRack = zdist
        ' Racks whose flag is False are skipped, and their ctray arrays keep whatever values they
        ' already held.
        For cur_rack = 0 To rack_count - 1
            If rackObject(cur_rack).flag Then
                xdist = returntofeetindex(rackObject(cur_rack).xPos, rackObject(cur_rack).xunit)
                zdist = returntofeetindex(rackObject(cur_rack).zPos, rackObject(cur_rack).zunit)
                lenth = returntofeetindex(rackObject(cur_rack).length, rackObject(cur_rack).lunit)
                widt = returntofeetindex(rackObject(cur_rack).width, rackObject(cur_rack).wunit)
                ' Same snap, offset and 3-decimal rounding as checkforrackcabletray, folded into
                ' one expression per value. Height is not needed for the footprint.
                xStartrack = Math.Round(snapToGrid(xdist, Direction.vX) - (sdx / convertGraphLength), 3)
                zStartRack = Math.Round(snapToGrid(zdist, Direction.vZ) - (sdz / convertGraphLength), 3)
                xlengthrack = Math.Round(snapToGrid(lenth, Direction.vX) - (sdx / convertGraphLength), 3)
                YWidthRack = Math.Round(snapToGrid(widt, Direction.vZ) - (sdz / convertGraphLength), 3)
                ' Resets this rack's flags before all blocks are tested against it.
                ReDim rackObject(cur_rack).cable.ctray(rackObject(cur_rack).cable.num)
                ' One pass per cutout slot of this rack. Slots without a cutout still advance the
                ' start at the end of the pass.
                For ii = 0 To rackObject(cur_rack).cable.num - 1
                    If rackObject(cur_rack).cable.cable(ii) Then
                        Dim div As Double
                        div = 0.5
                        ' These placement formulas match checkforrackcabletray line for line. A
                        ' change to one set of offsets needs the same change in the other.
                        If rackObject(cur_rack).rackAlign = 0 Then
                            If rackObject(cur_rack).flowDir = Direction.vX Then
                                ' Centred on the rack length. Example: x 10 and length 2 give
                                ' 10.75 to 11.25.
                                xt1 = xStartrack + (0.5 * (xlengthrack - div))
                                yt1 = zStartRack + (YWidthRack - (1.2 * div))
                                xt2 = xt1 + div
                                yt2 = yt1 + div
                            Else
                                xt1 = xStartrack + (0.5 * (xlengthrack - div))
                                yt1 = zStartRack + (0.2 * div)
                                xt2 = xt1 + div
                                yt2 = yt1 + div
                            End If
                        Else
                            If rackObject(cur_rack).flowDir = Direction.vX Then
                                ' Set in from the far x edge. Example: x 10 and length 2 give 11.4
                                ' to 11.9.
                                xt1 = xStartrack + (xlengthrack - (1.2 * div))
                                yt1 = zStartRack + (0.5 * (YWidthRack - div))
                                xt2 = xt1 + div
                                yt2 = yt1 + div
                            Else
                                xt1 = xStartrack + (0.2 * div)
                                yt1 = zStartRack + (0.5 * (YWidthRack - div))
                                xt2 = xt1 + div
                                yt2 = yt1 + div
                            End If
                        End If
                    End If
                    Dim i As Integer
                    ' anyBlocked latches: once any block covers any opening it stays True for the rest of
                    ' the method.
                    For i = 0 To block_count - 1
                        ' The block loop runs in full for each cutout, so any active block can
                        ' mark it. Blocks are tested in index order, but order does not change the
                        ' result.
                        If blockObject(i).flag = True Then
                            If (blockObject(i).new_loc = location.floor) Or (blockObject(i).new_loc = location.both) Then
                                If blockObject(i).type = [CType].cub Then
                                    Dim fg As Double
                                    Dim xlength As Double
                                    Dim yWidth As Double
                                    Dim xStart As Double
                                    Dim zStart As Double
                                    fg = returntofeetindex(blockObject(i).cub.Ydist, blockObject(i).cub.yunit) + returntofeetindex(blockObject(i).cub.height, blockObject(i).cub.hUnit)
                                    If fg = 0 Then
                                        xStart = returntofeetindex(blockObject(i).cub.Xdist, blockObject(i).cub.xUnit)
                                        zStart = returntofeetindex(blockObject(i).cub.Zdist, blockObject(i).cub.zUnit)
                                        xlength = xStart + returntofeetindex(blockObject(i).cub.length, blockObject(i).cub.lUnit)
                                        yWidth = zStart + returntofeetindex(blockObject(i).cub.width, blockObject(i).cub.wUnit)
                                    End If
                                    ' fg = 0 is part of the condition here, so a cube whose Ydist
                                    ' plus height is not 0 never marks a cutout. The flag is only
                                    ' ever set to True, starting from the False values the ReDim
                                    ' gave.
                                    If fg = 0 And (newycheckIntersect(xt1, xt2, xStart, xlength)) And (newycheckIntersect(yt1, yt2, zStart, yWidth)) Then
                                        rackObject(cur_rack).cable.ctray(ii) = True
                                        anyBlocked = True
                                    End If
                                End If
                            End If
                            ' Cylinders are selected by plenum or both here, but the horizontal
                            ' test below uses Ycent plus Rad equal to 0, as checkforrackcabletray
                            ' does.
                            If (blockObject(i).new_loc = location.plenum) Or (blockObject(i).new_loc = location.both) Then
                                If blockObject(i).type = [CType].cyl Then
                                    If blockObject(i).cyl.vert = False Then
                                        Dim cylTop As Double
                                        Dim xStart, zStart, xlength, yWidth As Double
                                        cylTop = returntofeetindex(blockObject(i).cyl.Ycent, blockObject(i).cyl.yUnit) + returntofeetindex(blockObject(i).cyl.Rad, blockObject(i).cyl.rUnit)
                                        If cylTop = 0 Then
                                            ' Same plane split as the other checks. Along x when
                                            ' the plane is yz, otherwise along z.
                                            If (blockObject(i).cyl.plane = PLANEd.yz) Then
                                                xStart = returntofeetindex(blockObject(i).cyl.Xcent, blockObject(i).cyl.xUnit)
                                                zStart = returntofeetindex(blockObject(i).cyl.zcent, blockObject(i).cyl.zunit) - returntofeetindex(blockObject(i).cyl.Rad, blockObject(i).cyl.rUnit)
                                                xlength = xStart + returntofeetindex(blockObject(i).cyl.height, blockObject(i).cyl.hUnit)
                                                yWidth = zStart + (2 * returntofeetindex(blockObject(i).cyl.Rad, blockObject(i).cyl.rUnit))
                                            Else
                                                xStart = returntofeetindex(blockObject(i).cyl.Xcent, blockObject(i).cyl.xUnit) - returntofeetindex(blockObject(i).cyl.Rad, blockObject(i).cyl.rUnit)
                                                zStart = returntofeetindex(blockObject(i).cyl.zcent, blockObject(i).cyl.zunit)
                                                yWidth = zStart + returntofeetindex(blockObject(i).cyl.height, blockObject(i).cyl.hUnit)
                                                xlength = xStart + (2 * returntofeetindex(blockObject(i).cyl.Rad, blockObject(i).cyl.rUnit))
                                            End If
                                            ' Only True is written, so one covering cylinder marks
                                            ' the cutout no matter what later blocks report.
                                            If (newycheckIntersect(xt1, xt2, xStart, xlength)) And (newycheckIntersect(yt1, yt2, zStart, yWidth)) Then
                                                rackObject(cur_rack).cable.ctray(ii) = True
                                                anyBlocked = True
                                            End If
                                        End If
                                    Else
                                        Dim cylTop As Double
                                        Dim xStart, zStart, xlength, yWidth As Double
                                        Dim fg As Double
                                        fg = returntofeetindex(blockObject(i).cyl.Ycent, blockObject(i).cyl.yUnit) + returntofeetindex(blockObject(i).cyl.height, blockObject(i).cyl.hUnit)
                                        ' Vertical cylinders again need Ycent plus height to be
                                        ' exactly 0 before their bounding square is tested.
                                        If fg = 0 Then
                                            zStart = returntofeetindex(blockObject(i).cyl.zcent, blockObject(i).cyl.zunit) - returntofeetindex(blockObject(i).cyl.Rad, blockObject(i).cyl.rUnit)
                                            yWidth = zStart + (2 * returntofeetindex(blockObject(i).cyl.Rad, blockObject(i).cyl.rUnit))
                                            xStart = returntofeetindex(blockObject(i).cyl.Xcent, blockObject(i).cyl.xUnit) - returntofeetindex(blockObject(i).cyl.Rad, blockObject(i).cyl.rUnit)
                                            xlength = xStart + (2 * returntofeetindex(blockObject(i).cyl.Rad, blockObject(i).cyl.rUnit))
                                            If (newycheckIntersect(xt1, xt2, xStart, xlength)) And (newycheckIntersect(yt1, yt2, zStart, yWidth)) Then
                                                rackObject(cur_rack).cable.ctray(ii) = True
                                                anyBlocked = True
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        End If
                        ' The polygon test sits outside the block's flag check, so it tests the
                        ' flag itself. new_loc must equal the literal 1.
                        If blockObject(i).new_loc = 1 And blockObject(i).flag = True Then
                            If blockObject(i).type = [CType].poly Then
                                If blockObject(i).poly.type = ptype.reg Then
                                    Dim fg As Double
                                    ' The square footprint is used only when StartY plus height in
                                    ' feet is exactly 0.
                                    fg = returntofeetindex(blockObject(i).poly.reg.StartY, blockObject(i).poly.reg.sYUnit) + returntofeetindex(blockObject(i).poly.reg.height, blockObject(i).poly.reg.hUnit)
                                    If fg = 0 Then
                                        Dim zStart, zEnd, xlength, xStart As Double
                                        zStart = returntofeetindex(blockObject(i).poly.reg.startz, blockObject(i).poly.reg.sZUnit)
                                        zEnd = zStart + returntofeetindex(blockObject(i).poly.reg.length, blockObject(i).poly.reg.lUnit)
                                        xStart = returntofeetindex(blockObject(i).poly.reg.startX, blockObject(i).poly.reg.sXUnit)
                                        xlength = xStart + returntofeetindex(blockObject(i).poly.reg.length, blockObject(i).poly.reg.lUnit)
                                        ' The cutout must lie strictly inside the polygon's square
                                        ' footprint on both axes.
                                        If (newycheckIntersect(xt1, xt2, xStart, xlength)) And (newycheckIntersect(yt1, yt2, zStart, zEnd)) Then
                                            rackObject(cur_rack).cable.ctray(ii) = True
                                            anyBlocked = True
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    Next
                    ' Moves to the next slot along x or z by one rack size, as in
                    ' checkforrackcabletray.
                    If (rackObject(cur_rack).rackAlign = 0) Then
                        xStartrack = xStartrack + xlengthrack
                    Else
                        zStartRack = zStartRack + YWidthRack
                    End If
                Next
            End If
        Next
        ' Standalone openings use their own x, z, len and wid in feet, with no grid snapping.
        For cur_cable = 0 To cable_count - 1
            Dim svx, svz, evx, evz As Double
            ' Openings whose flag is False are skipped, and their ctray keeps its earlier value.
            If cableObject(cur_cable).flag Then
                ' Example: x 4 with len 2 and z 1 with wid 1 gives an opening from (4, 1) to (6,
                ' 2) in feet.
                svx = returntofeetindex(cableObject(cur_cable).x, cableObject(cur_cable).xunit)
                svz = returntofeetindex(cableObject(cur_cable).z, cableObject(cur_cable).zunit)
                evx = svx + returntofeetindex(cableObject(cur_cable).len, cableObject(cur_cable).lenunit)
                evz = svz + returntofeetindex(cableObject(cur_cable).wid, cableObject(cur_cable).widunit)
                Dim i As Integer
                ' Cleared before the block loop, so the result reflects only the current blocks.
                ' The tests below only set True.
                cableObject(cur_cable).ctray = False
                ' Every block is tested against this opening. The first covering block sets ctray,
                ' and later blocks cannot clear it.
                For i = 0 To block_count - 1
                    If blockObject(i).flag = True Then
                        If (blockObject(i).new_loc = location.floor) Or (blockObject(i).new_loc = location.both) Then
                            If blockObject(i).type = [CType].cub Then
                                Dim fg As Double
                                Dim xlength As Double
                                Dim yWidth As Double
                                Dim xStart As Double
                                Dim zStart As Double
                                fg = returntofeetindex(blockObject(i).cub.Ydist, blockObject(i).cub.yunit) + returntofeetindex(blockObject(i).cub.height, blockObject(i).cub.hUnit)
                                If fg = 0 Then
                                    xStart = returntofeetindex(blockObject(i).cub.Xdist, blockObject(i).cub.xUnit)
                                    zStart = returntofeetindex(blockObject(i).cub.Zdist, blockObject(i).cub.zUnit)
                                    xlength = xStart + returntofeetindex(blockObject(i).cub.length, blockObject(i).cub.lUnit)
                                    yWidth = zStart + returntofeetindex(blockObject(i).cub.width, blockObject(i).cub.wUnit)
                                End If
                                ' As in the rack pass, the fg = 0 check sits inside the condition,
                                ' so a raised cube never marks the opening.
                                If fg = 0 And (newycheckIntersect(svx, evx, xStart, xlength)) And (newycheckIntersect(svz, evz, zStart, yWidth)) Then
                                    cableObject(cur_cable).ctray = True
                                    anyBlocked = True
                                End If
                            End If
                        End If
                        ' For standalone openings this pass uses Ycent plus Rad equal to 0 for
                        ' horizontal cylinders. checkforcablecabletray uses a tolerance against
                        ' PlenumHeight instead.
                        If (blockObject(i).new_loc = location.plenum) Or (blockObject(i).new_loc = location.both) Then
                            If blockObject(i).type = [CType].cyl Then
                                If blockObject(i).cyl.vert = False Then
                                    Dim cylTop As Double
                                    Dim xStart, zStart, xlength, yWidth As Double
                                    cylTop = returntofeetindex(blockObject(i).cyl.Ycent, blockObject(i).cyl.yUnit) + returntofeetindex(blockObject(i).cyl.Rad, blockObject(i).cyl.rUnit)
                                    If cylTop = 0 Then
                                        If blockObject(i).cyl.plane = PLANEd.yz Then
                                            xStart = returntofeetindex(blockObject(i).cyl.Xcent, blockObject(i).cyl.xUnit)
                                            zStart = returntofeetindex(blockObject(i).cyl.zcent, blockObject(i).cyl.zunit) - returntofeetindex(blockObject(i).cyl.Rad, blockObject(i).cyl.rUnit)
                                            xlength = xStart + returntofeetindex(blockObject(i).cyl.height, blockObject(i).cyl.hUnit)
                                            yWidth = zStart + (2 * returntofeetindex(blockObject(i).cyl.Rad, blockObject(i).cyl.rUnit))
                                        Else
                                            xStart = returntofeetindex(blockObject(i).cyl.Xcent, blockObject(i).cyl.xUnit) - returntofeetindex(blockObject(i).cyl.Rad, blockObject(i).cyl.rUnit)
                                            zStart = returntofeetindex(blockObject(i).cyl.zcent, blockObject(i).cyl.zunit)
                                            yWidth = zStart + returntofeetindex(blockObject(i).cyl.height, blockObject(i).cyl.hUnit)
                                            xlength = xStart + (2 * returntofeetindex(blockObject(i).cyl.Rad, blockObject(i).cyl.rUnit))
                                        End If
                                        ' The opening is passed first and must fit strictly inside
                                        ' the footprint on both axes.
                                        If (newycheckIntersect(svx, evx, xStart, xlength)) And (newycheckIntersect(svz, evz, zStart, yWidth)) Then
                                            cableObject(cur_cable).ctray = True
                                            anyBlocked = True
                                        End If
                                    End If

                                Else
                                    Dim cylTop As Double
                                    Dim xStart, zStart, xlength, yWidth As Double
                                    Dim fg As Double
                                    ' Vertical cylinders need Ycent plus height to be exactly 0.
                                    fg = returntofeetindex(blockObject(i).cyl.Ycent, blockObject(i).cyl.yUnit) + returntofeetindex(blockObject(i).cyl.height, blockObject(i).cyl.hUnit)
                                    If fg = 0 Then
                                        zStart = returntofeetindex(blockObject(i).cyl.zcent, blockObject(i).cyl.zunit) - returntofeetindex(blockObject(i).cyl.Rad, blockObject(i).cyl.rUnit)
                                        yWidth = zStart + (2 * returntofeetindex(blockObject(i).cyl.Rad, blockObject(i).cyl.rUnit))
                                        xStart = returntofeetindex(blockObject(i).cyl.Xcent, blockObject(i).cyl.xUnit) - returntofeetindex(blockObject(i).cyl.Rad, blockObject(i).cyl.rUnit)
                                        xlength = xStart + (2 * returntofeetindex(blockObject(i).cyl.Rad, blockObject(i).cyl.rUnit))
                                        If (newycheckIntersect(svx, evx, xStart, xlength)) And (newycheckIntersect(svz, evz, zStart, yWidth)) Then
                                            cableObject(cur_cable).ctray = True
                                            anyBlocked = True
                                        End If
                                    End If

                                End If
                            End If
                        End If
                    End If
                    ' Polygon test for this opening. It requires new_loc 1, an active block, and a
                    ' regular polygon.
                    If blockObject(i).new_loc = 1 And blockObject(i).flag = True Then
                        If blockObject(i).type = [CType].poly Then
                            If blockObject(i).poly.type = ptype.reg Then
                                Dim fg As Double
                                fg = returntofeetindex(blockObject(i).poly.reg.StartY, blockObject(i).poly.reg.sYUnit) + returntofeetindex(blockObject(i).poly.reg.height, blockObject(i).poly.reg.hUnit)
                                If fg = 0 Then
                                    Dim zStart, zEnd, xlength, xStart As Double
                                    zStart = returntofeetindex(blockObject(i).poly.reg.startz, blockObject(i).poly.reg.sZUnit)
                                    zEnd = zStart + returntofeetindex(blockObject(i).poly.reg.length, blockObject(i).poly.reg.lUnit)
                                    xStart = returntofeetindex(blockObject(i).poly.reg.startX, blockObject(i).poly.reg.sXUnit)
                                    xlength = xStart + returntofeetindex(blockObject(i).poly.reg.length, blockObject(i).poly.reg.lUnit)
                                    ' The square footprint is reg.length on both axes, and the
                                    ' opening must sit strictly inside it.
                                    If (newycheckIntersect(svx, evx, xStart, xlength)) And (newycheckIntersect(svz, evz, zStart, zEnd)) Then
                                        cableObject(cur_cable).ctray = True
                                        anyBlocked = True
                                    End If
                                End If
                            End If
                        End If
                    End If
                Next
            End If
        Next
        ' One summary message covers every blocked opening. The method itself only sets the ctray
        ' flags and shows this message.
        If anyBlocked = True Then
            Dim var As String
            ' Same characters as the built-in vbCrLf, which this local name hides inside the
            ' method.
            Dim vbcrlf As String : vbcrlf = Chr(13) & Chr(10)
            ' The two line breaks put a blank line between the headline and the advice line.
            var = "Cable openings are blocked by the other objects" : var = var & vbcrlf & vbcrlf
            var = var & "Air leakage rate for these cable cutouts will be set to zero. Instead you may delete these cable cutouts."
            ' MsgBox is modal, so the method returns only after the user closes the box.
            MsgBox(var, MsgBoxStyle.Information, "CoolSim")
        End If
    End Function
#End Region

#Region "To convert value to the respective unit "
    ''' <summary>
    ''' Inverse of returntoCFM with the same id meaning. id 0 divides by 2118.88, so 4237.76 becomes
    ''' 2; id 1 returns the value unchanged; any other id returns 0.
    ''' </summary>
    Public Function returntomsec(ByVal val As Double, ByVal id As Integer) As Double
        ' Select Case on id. There is no Case Else, so an unmatched id leaves the result at the
        ' Double default of 0.
        Select Case id
            Case 0
                ' For example, 1059.44 gives 0.5. This undoes the scaling that returntoCFM applies
                ' for id 1.
                returntomsec = val / 2118.88
            Case 1
                returntomsec = val
        End Select
    End Function
#End Region

#Region " To convert the given value to feet and returns the value "
    ''' <summary>
    ''' The match is case-sensitive, so "Feet" or an unknown unit returns 0. For example 6 inch
    ''' gives 0.5 and 1 m gives about 3.2808.
    ''' </summary>
    Function returnToFeet(ByVal var As Double, ByVal str As String) As Double
        ' A plain string Select Case. The unit name must match one of the five spellings below
        ' exactly.
        Select Case str
            Case "feet"
                returnToFeet = var
            Case "inch"
                ' 12 inches to a foot, so 18 inch gives 1.5.
                returnToFeet = var / 12
            Case "cm"
                ' 30.48 cm to a foot, so 60.96 cm gives 2.
                returnToFeet = var / 30.48
            Case "mm"
                ' 304.8 mm to a foot, so 304.8 mm gives 1.
                returnToFeet = var / 304.8
            Case "m"
                ' 0.3048 m to a foot, so 0.6096 m gives 2.
                returnToFeet = var / 0.3048
        End Select

    End Function
    ''' <summary>
    ''' Open-interval overlap test on values rounded to 2 decimals, so ranges that only touch do not
    ''' count. For example [0, 1.004] and [1, 2] round to [0, 1] and [1, 2], and the result is
    ''' False.
    ''' </summary>
    Public Function ycheckIntersect(ByVal sx1 As Double, ByVal ex1 As Double, ByVal sx2 As Double, ByVal ex2 As Double) As Boolean 'Determines the pt of intersection
        ' dx is the minimum gap allowed between facing ends of the two ranges.
        Dim dx = 0.001
        ' Math.Round with two arguments rounds half to even, so 0.125 gives 0.12 and 0.135 gives
        ' 0.14.
        sx1 = Math.Round(sx1, 2)
        ex1 = Math.Round(ex1, 2)
        sx2 = Math.Round(sx2, 2)
        ex2 = Math.Round(ex2, 2)
        ' Overlap fails when either range starts at or after the other's end. For example, [0, 1]
        ' and [0.5, 2] pass this test.
        If Not (sx1 >= ex2) And Not (sx2 >= ex1) Then
            ' For [0, 1] and [0.5, 2], both gaps are 1.5 and 0.5, well over dx, so the result is
            ' True.
            If Math.Abs(sx1 - ex2) > dx And Math.Abs(sx2 - ex1) > dx Then Return True
        End If
        Return False
    End Function
    ''' <summary>
    ''' Returns True only when the first interval lies strictly inside the second after rounding:
    ''' sx1 &gt; sx2 and ex1 &lt; ex2. For example (1, 1.5) inside (0, 2) is True, but (0, 1.5)
    ''' against (0, 2) is False because the starts are equal. Argument order matters, and every
    ''' caller passes the opening first and the object second.
    ''' </summary>
    Public Function newycheckIntersect(ByVal sx1 As Double, ByVal ex1 As Double, ByVal sx2 As Double, ByVal ex2 As Double) As Boolean 'Determines the pt of intersection
        ' Both ranges are rounded to 2 decimals first, so ends that differ by less than about
        ' 0.005 can become equal and fail the strict test.
        sx1 = Math.Round(sx1, 2)
        ex1 = Math.Round(ex1, 2)
        sx2 = Math.Round(sx2, 2)
        ex2 = Math.Round(ex2, 2)
        ' Only the two inner comparisons are made: the start of the first range must exceed the
        ' start of the second, and its end must be below the second's end.
        If Not (sx1 <= sx2) And Not (ex1 >= ex2) Then
            Return True
        End If
        ' Touching or equal ends, or any overhang, give False. For example, (1, 2) against (0, 2)
        ' is False.
        Return False
    End Function
#End Region

End Class
