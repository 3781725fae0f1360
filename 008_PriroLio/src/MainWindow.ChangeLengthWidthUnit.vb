' Re-expresses the room model's stored measurements in a newly chosen unit index:
' changetheLengthUnit handles length-direction (X) values and changetheWidthUnit handles
' width-direction (Z) values. Both walk the same kinds of state: text boxes with their unit combo
' boxes, form-level values, and the crack, rack, tile, cable, gril, baffle, SupCool and block
' collections. Each value is passed with its current unit index to returntofeetindex, and that
' result is passed with the new index to returnUsingUnit. Its stored unit index is then
' overwritten with the new one. The two methods both convert the cylinder height inputs and
' heights, so whichever runs last decides those units.
Imports System.Math
Imports System.Drawing.Image
Imports GraphicObjects
Imports System.Runtime.Serialization.Formatters.Soap
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Drawing.Drawing2D
Imports Microsoft.Win32

Partial Public Class MainWindow
    Inherits System.Windows.Forms.Form


    '========================================================================
    ' Class MainWindow
    '  Holds default variables
    '========================================================================


    '===========================================================================
    ' Global Variables used in the Application
    ' Some are System.Windows.Forms.Form.Variables
    '===========================================================================
    '===========================================================================
    'Class Objects are used when multiple objects of same type are to be stored
    ' Rack, tile, Gril, Blocks etc
    '===========================================================================
    Dim tilexoffset, tilezoffset As Double
    ''' <summary>
    ''' Unit indices paired with tilexoffset and tilezoffset; the two methods below read them as the
    ''' source unit and then replace them with the new index.
    ''' </summary>
    Dim tilexoffsetunit, tilezoffsetunit As Integer

    ''' <summary>
    ''' The X boxes among these baffle and XDV/XDO start fields are converted by changetheLengthUnit
    ''' and the Z boxes by changetheWidthUnit, each against its own unit combo box.
    ''' </summary>
    Friend WithEvents bafflestartZ As System.Windows.Forms.TextBox
    Friend WithEvents baffleEndX As System.Windows.Forms.TextBox
    Friend WithEvents bafflestartX As System.Windows.Forms.TextBox
    Friend WithEvents baffleEndZ As System.Windows.Forms.TextBox
    Friend WithEvents createXDVStartZunit As System.Windows.Forms.ComboBox
    Friend WithEvents createXDVStartXunit As System.Windows.Forms.ComboBox
    Friend WithEvents createXDVStartZ As System.Windows.Forms.TextBox
    Friend WithEvents createXDVStartX As System.Windows.Forms.TextBox
    Friend WithEvents createXDOStartZunit As System.Windows.Forms.ComboBox
    Friend WithEvents createXDOStartXunit As System.Windows.Forms.ComboBox
    Friend WithEvents createXDOStartZ As System.Windows.Forms.TextBox
    Friend WithEvents createXDOStartX As System.Windows.Forms.TextBox
    '=============================================================================
    'This routine recomputes all length values using the Unit Stored in id
    ' Variable of type Integer.
    '=============================================================================
    Function changetheLengthUnit(ByVal id As Integer)
        ' r is reused as the slot index for every loop below; each loop runs from 0 to its count
        ' minus one, so a zero count skips it. Nothing is assigned to the function name, so a
        ' caller receives Nothing, and all the work is side effects on the form and model.
        Dim r As Integer
        'First it is checked as per Length or Width value
        Select Case id
            ' Only ids 0 to 4 rename the room's length unit; any other id leaves RoomLUnit as it
            ' was while every conversion below still runs with that id.
            Case 0
                objRoom.RoomLUnit = "feet"
            Case 1
                objRoom.RoomLUnit = "inch"
            Case 2
                objRoom.RoomLUnit = "m"
            Case 3
                objRoom.RoomLUnit = "cm"
            Case 4
                objRoom.RoomLUnit = "mm"
        End Select

        ' The value is converted while tilexoffsetunit still holds the old index, and only then is
        ' the unit replaced; reversing these two steps would pass the new index as the source
        ' unit.
        tilexoffset = returnUsingUnit(returntofeetindex(tilexoffset, tilexoffsetunit), id)
        tilexoffsetunit = id
        ' By this point tilexoffsetunit already equals id, so both calls receive id: the room copy
        ' comes from the just-converted tilexoffset with id as both source and target.
        objRoom.Tileoffsetx = returnUsingUnit(returntofeetindex(tilexoffset, tilexoffsetunit), id)
        objRoom.Tileoffsetxunit = tilexoffsetunit

        'New unit is applied twice(once in variable+units or another in unit selector) to keep combobox and variable
        'in sync
        crackLength.Text = returnUsingUnit(returntofeetindex(crackLength.Text, crackLenUnit.SelectedIndex), id)
        ' The crack length box was converted using the old SelectedIndex, so the combo box moves
        ' to id only afterwards; crackXUnit just takes id, with no box converted against it here.
        crackLenUnit.SelectedIndex = id
        crackXUnit.SelectedIndex = id
        For r = 0 To crack_count - 1
            ' Only slots whose flag is set are touched; slots with flag cleared keep their old
            ' values and unit indices.
            If crackObject(r).flag Then
                ' lenUnit takes id directly, and no value paired with it is converted in this
                ' loop, whereas XPos is converted from its own Xunit.
                crackObject(r).lenUnit = id
                crackObject(r).XPos = returnUsingUnit(returntofeetindex(crackObject(r).XPos, crackObject(r).Xunit), id)

                crackObject(r).Xunit = id
                ' The dimensions and offsets of inl and out target ldUnit, not id, so they follow
                ' that shared index whatever unit this call selects.
                crackObject(r).inl.len = returnUsingUnit(returntofeetindex(crackObject(r).inl.len, crackObject(r).inl.lunit), ldUnit)
                crackObject(r).inl.wid = returnUsingUnit(returntofeetindex(crackObject(r).inl.wid, crackObject(r).inl.wunit), ldUnit)
                crackObject(r).inl.lunit = ldUnit
                crackObject(r).inl.wunit = ldUnit
                ' Each of the num offset entries has its own unit index in offxu and offzu, so
                ' entries in mixed units all end in ldUnit; a num of zero skips the loop.
                For s As Integer = 0 To crackObject(r).inl.num - 1
                    crackObject(r).inl.offx(s) = returnUsingUnit(returntofeetindex(crackObject(r).inl.offx(s), crackObject(r).inl.offxu(s)), ldUnit)
                    crackObject(r).inl.offz(s) = returnUsingUnit(returntofeetindex(crackObject(r).inl.offz(s), crackObject(r).inl.offzu(s)), ldUnit)
                    crackObject(r).inl.offxu(s) = ldUnit
                    crackObject(r).inl.offzu(s) = ldUnit
                Next
                crackObject(r).out.len = returnUsingUnit(returntofeetindex(crackObject(r).out.len, crackObject(r).out.lunit), ldUnit)
                crackObject(r).out.wid = returnUsingUnit(returntofeetindex(crackObject(r).out.wid, crackObject(r).out.wunit), ldUnit)
                crackObject(r).out.lunit = ldUnit
                crackObject(r).out.wunit = ldUnit
                For s As Integer = 0 To crackObject(r).out.num - 1
                    crackObject(r).out.offx(s) = returnUsingUnit(returntofeetindex(crackObject(r).out.offx(s), crackObject(r).out.offxu(s)), ldUnit)
                    crackObject(r).out.offz(s) = returnUsingUnit(returntofeetindex(crackObject(r).out.offz(s), crackObject(r).out.offzu(s)), ldUnit)
                    crackObject(r).out.offxu(s) = ldUnit
                    crackObject(r).out.offzu(s) = ldUnit
                Next
            End If
        Next

        'New unit is applied twice(once in variable+units or another in unit selector) to keep combobox and variable
        'in sync
        RackLen.Text = returnUsingUnit(returntofeetindex(RackLen.Text, Racklunit.SelectedIndex), id)
        ' Racklunit moves to id only after RackLen has been converted from its previous index;
        ' RackXDistUnit below is switched with no box converted against it.
        Racklunit.SelectedIndex = id

        RackXDistUnit.SelectedIndex = id
        For r = 0 To rack_count - 1
            If rackObject(r).flag Then
                ' Each rack carries separate units for length and xPos, so two racks stored in
                ' different units both end up in id.
                rackObject(r).length = returnUsingUnit(returntofeetindex(rackObject(r).length, rackObject(r).lunit), id)
                rackObject(r).lunit = id
                rackObject(r).xPos = returnUsingUnit(returntofeetindex(rackObject(r).xPos, rackObject(r).xunit), id)
                rackObject(r).xunit = id
            End If
        Next

        ' tileXUnit only takes the new index, while each live tile's xdist is converted from its
        ' own xunit.
        tileXUnit.SelectedIndex = id
        For r = 0 To tile_count - 1
            If tileobject(r).flag Then
                tileobject(r).xdist = returnUsingUnit(returntofeetindex(tileobject(r).xdist, tileobject(r).xunit), id)
                tileobject(r).xunit = id
            End If
        Next

        ' Each cable text box is converted against its own unit combo box before that combo box is
        ' set to id.
        createCabelLen.Text = returnUsingUnit(returntofeetindex(createCabelLen.Text, createCabelLenunit.SelectedIndex), id)
        createCabelLenunit.SelectedIndex = id
        CreateCabelXDist.Text = returnUsingUnit(returntofeetindex(CreateCabelXDist.Text, createCabeXUnit.SelectedIndex), id)
        createCabeXUnit.SelectedIndex = id
        For r = 0 To cable_count - 1
            If cableObject(r).flag Then
                cableObject(r).len = returnUsingUnit(returntofeetindex(cableObject(r).len, cableObject(r).lenunit), id)
                cableObject(r).lenunit = id
                cableObject(r).x = returnUsingUnit(returntofeetindex(cableObject(r).x, cableObject(r).xunit), id)
                cableObject(r).xunit = id
            End If
        Next


        ' lenh and xdist are form-level values with their own unit indices, converted in the same
        ' read-then-overwrite order; the gril entries below carry separate per-entry units.
        lenh = returnUsingUnit(returntofeetindex(lenh, lunit), id)
        lunit = id
        xdist = returnUsingUnit(returntofeetindex(xdist, xunit), id)
        xunit = id
        For r = 0 To gril_count - 1
            If grilobject(r).flag Then
                grilobject(r).len = returnUsingUnit(returntofeetindex(grilobject(r).len, grilobject(r).lunit), id)
                grilobject(r).lunit = id
                grilobject(r).xdist = returnUsingUnit(returntofeetindex(grilobject(r).xdist, grilobject(r).xunit), id)
                grilobject(r).xunit = id
            End If
        Next
        bafflestartX.Text = returnUsingUnit(returntofeetindex(bafflestartX.Text, bafflestartXUnit.SelectedIndex), id)
        bafflestartXUnit.SelectedIndex = id
        baffleEndX.Text = returnUsingUnit(returntofeetindex(baffleEndX.Text, baffleEndXUnit.SelectedIndex), id)
        baffleEndXUnit.SelectedIndex = id
        ' arlBaffleObject entries have no flag check, so every element in the list is converted;
        ' an empty list skips the loop.
        For r = 0 To arlBaffleObject.Count - 1
            arlBaffleObject(r).Sx = returnUsingUnit(returntofeetindex((arlBaffleObject(r).Sx), arlBaffleObject(r).SxUnit), id)

            arlBaffleObject(r).SxUnit = id
            arlBaffleObject(r).Ex = returnUsingUnit(returntofeetindex(arlBaffleObject(r).Ex, arlBaffleObject(r).ExUnit), id)
            arlBaffleObject(r).ExUnit = id
        Next

        ' The XDV and XDO start X boxes are converted against their own combo boxes, then each
        ' combo box is set to id.
        createXDVStartX.Text = returnUsingUnit(returntofeetindex(createXDVStartX.Text, createXDVStartXunit.SelectedIndex), id)
        createXDVStartXunit.SelectedIndex = id
        createXDOStartX.Text = returnUsingUnit(returntofeetindex(createXDOStartX.Text, createXDOStartXunit.SelectedIndex), id)
        createXDOStartXunit.SelectedIndex = id
        ' For each live SupCool entry, XDV and XDO each hold their own sx unit, and both are
        ' converted.
        For r = 0 To SupCool_count - 1
            If SupCoolobject(r).flag Then
                SupCoolobject(r).XDV.sx = returnUsingUnit(returntofeetindex(SupCoolobject(r).XDV.sx, SupCoolobject(r).XDV.sxunit), id)
                SupCoolobject(r).XDV.sxunit = id
                SupCoolobject(r).XDO.sx = returnUsingUnit(returntofeetindex(SupCoolobject(r).XDO.sx, SupCoolobject(r).XDO.sxunit), id)
                SupCoolobject(r).XDO.sxunit = id
            End If
        Next
        ' blockLen is converted against blockLenUnit; blockXUnit and blockXcentUnit only take the
        ' new index.
        blockLen.Text = returnUsingUnit(returntofeetindex(blockLen.Text, blockLenUnit.SelectedIndex), id)
        blockLenUnit.SelectedIndex = id
        blockXUnit.SelectedIndex = id
        blockXcentUnit.SelectedIndex = id

        ' The cylinder height inputs are converted here and again in changetheWidthUnit with that
        ' call's id, so their final unit comes from the last method run. For example, a length
        ' call with id 1 followed by a width call with id 3 leaves cylyzplanehunit at 3.
        yzplanecyl.cylyzplanehinput = returnUsingUnit(returntofeetindex(yzplanecyl.cylyzplanehinput, yzplanecyl.cylyzplanehunit), id)
        yzplanecyl.cylyzplanehunit = id
        yzplanecyl.cylyzplanexunit = id
        yzplanecyl.cylyzplanerinput = returnUsingUnit(returntofeetindex(yzplanecyl.cylyzplanerinput, yzplanecyl.cylyzplanerunit), id)
        yzplanecyl.cylyzplanerunit = id
        xyplanecyl.cylxyplanehinput = returnUsingUnit(returntofeetindex(xyplanecyl.cylxyplanehinput, xyplanecyl.cylxyplanehunit), id)
        xyplanecyl.cylxyplanehunit = id
        xyplanecyl.cylxyplanexunit = id
        xyplanecyl.cylxyplanerinput = returnUsingUnit(returntofeetindex(xyplanecyl.cylxyplanerinput, xyplanecyl.cylxyplanerunit), id)
        xyplanecyl.cylxyplanerunit = id

        BlockSXUnit.SelectedIndex = id
        BlockIrregXUnit.SelectedIndex = id
        ' blockRad is converted against blockRadUnit before that combo box takes id.
        blockRad.Text = returnUsingUnit(returntofeetindex(blockRad.Text, blockRadUnit.SelectedIndex), id)
        blockRadUnit.SelectedIndex = id

        For r = 0 To block_count - 1
            If blockObject(r).flag Then
                ' The cub X distance and length are converted for every live block, whatever shape
                ' it uses.
                blockObject(r).cub.Xdist = returnUsingUnit(returntofeetindex(blockObject(r).cub.Xdist, blockObject(r).cub.xUnit), id)
                blockObject(r).cub.xUnit = id
                blockObject(r).cub.length = returnUsingUnit(returntofeetindex(blockObject(r).cub.length, blockObject(r).cub.lUnit), id)
                blockObject(r).cub.lUnit = id


                ' Cylinder centre and radius are likewise converted for every live block, not only
                ' cylinder ones.
                blockObject(r).cyl.Xcent = returnUsingUnit(returntofeetindex(blockObject(r).cyl.Xcent, blockObject(r).cyl.xUnit), id)
                blockObject(r).cyl.xUnit = id
                blockObject(r).cyl.Rad = returnUsingUnit(returntofeetindex(blockObject(r).cyl.Rad, blockObject(r).cyl.rUnit), id)
                blockObject(r).cyl.rUnit = id

                ' Xcent and xUnit were already set to id above, so this second pass hands id to
                ' both calls as source and target.
                blockObject(r).cyl.Xcent = returnUsingUnit(returntofeetindex(blockObject(r).cyl.Xcent, blockObject(r).cyl.xUnit), id)
                blockObject(r).cyl.xUnit = id
                ' Height is converted here for every live block; changetheWidthUnit converts it
                ' only for non-vertical cylinders whose plane is PLANEd.xy, so that case is
                ' rescaled by both methods.
                blockObject(r).cyl.height = returnUsingUnit(returntofeetindex(blockObject(r).cyl.height, blockObject(r).cyl.hUnit), id)
                blockObject(r).cyl.hUnit = id

                ' The regular polygon start X carries its own sXUnit and is converted from it.
                blockObject(r).poly.reg.startX = returnUsingUnit(returntofeetindex(blockObject(r).poly.reg.startX, blockObject(r).poly.reg.sXUnit), id)
                blockObject(r).poly.reg.sXUnit = id

                ' Each of the num irregular vertices has its own xunit, so vertices stored in
                ' mixed units all end in id; a num of zero skips the loop.
                For x As Integer = 0 To blockObject(r).poly.irreg.num - 1
                    blockObject(r).poly.irreg.vert(x).x = returnUsingUnit(returntofeetindex(blockObject(r).poly.irreg.vert(x).x, blockObject(r).poly.irreg.vert(x).xunit), id)
                    blockObject(r).poly.irreg.vert(x).xunit = id
                Next
            End If
        Next

    End Function

    '===========================================================================
    'This routine recomputes all width values using the Unit Stored in id
    ' Variable of type Integer.
    '===========================================================================
    Function changetheWidthUnit(ByVal id As Integer)
        ' Follows the same read-then-overwrite pattern for width and Z values; r again indexes
        ' each collection, and Nothing is returned.
        Dim r As Integer
        'First it is checked as per Length or Width value
        Select Case id
            ' Only ids 0 to 4 rename RoomWUnit; any other id still drives all the conversions
            ' below.
            Case 0
                objRoom.RoomWUnit = "feet"
            Case 1
                objRoom.RoomWUnit = "inch"
            Case 2
                objRoom.RoomWUnit = "m"
            Case 3
                objRoom.RoomWUnit = "cm"
            Case 4
                objRoom.RoomWUnit = "mm"
        End Select

        ' tilezoffset is converted from its old unit before tilezoffsetunit is replaced.
        tilezoffset = returnUsingUnit(returntofeetindex(tilezoffset, tilezoffsetunit), id)
        tilezoffsetunit = id
        ' tilezoffsetunit already equals id here, so the room copy is converted with id as both
        ' source and target.
        objRoom.Tileoffsetz = returnUsingUnit(returntofeetindex(tilezoffset, tilezoffsetunit), id)
        objRoom.Tileoffsetzunit = tilezoffsetunit

        crackWidth.Text = returnUsingUnit(returntofeetindex(crackWidth.Text, crackWidUnit.SelectedIndex), id)
        crackWidUnit.SelectedIndex = id
        ' CrackYUnit only takes the new index; this crack loop converts YPos but leaves the inl
        ' and out data untouched.
        CrackYUnit.SelectedIndex = id
        For r = 0 To crack_count - 1
            If crackObject(r).flag Then
                ' widUnit takes id directly, with no paired value converted in this loop.
                crackObject(r).widUnit = id
                crackObject(r).YPos = returnUsingUnit(returntofeetindex(crackObject(r).YPos, crackObject(r).Yunit), id)
                crackObject(r).Yunit = id
            End If
        Next

        ' RackWid is converted from Rackwunit before that combo box changes; RackZDistUnit is
        ' switched without converting a box.
        RackWid.Text = returnUsingUnit(returntofeetindex(RackWid.Text, Rackwunit.SelectedIndex), id)
        Rackwunit.SelectedIndex = id

        RackZDistUnit.SelectedIndex = id
        For r = 0 To rack_count - 1
            If rackObject(r).flag Then
                ' Rack width and zPos each convert from their own unit index.
                rackObject(r).width = returnUsingUnit(returntofeetindex(rackObject(r).width, rackObject(r).wunit), id)
                rackObject(r).wunit = id
                rackObject(r).zPos = returnUsingUnit(returntofeetindex(rackObject(r).zPos, rackObject(r).zunit), id)
                rackObject(r).zunit = id
            End If
        Next

        ' tileZUnit only takes id; each live tile's zdist converts from its own zunit.
        tileZUnit.SelectedIndex = id
        For r = 0 To tile_count - 1
            If tileobject(r).flag Then
                tileobject(r).zdist = returnUsingUnit(returntofeetindex(tileobject(r).zdist, tileobject(r).zunit), id)
                tileobject(r).zunit = id
            End If
        Next

        ' Cable width and Z distance boxes are each converted against their own combo box before
        ' it is set to id.
        createCabelWid.Text = returnUsingUnit(returntofeetindex(createCabelWid.Text, createCabelWidunit.SelectedIndex), id)
        createCabelWidunit.SelectedIndex = id
        createCableZDist.Text = returnUsingUnit(returntofeetindex(createCableZDist.Text, createCableZUnit.SelectedIndex), id)
        createCableZUnit.SelectedIndex = id
        For r = 0 To cable_count - 1
            If cableObject(r).flag Then
                cableObject(r).wid = returnUsingUnit(returntofeetindex(cableObject(r).wid, cableObject(r).widunit), id)
                cableObject(r).widunit = id
                cableObject(r).z = returnUsingUnit(returntofeetindex(cableObject(r).z, cableObject(r).zunit), id)
                cableObject(r).zunit = id
            End If
        Next

        ' widh and zdist are form-level values converted before their unit indices are
        ' overwritten.
        widh = returnUsingUnit(returntofeetindex(widh, wunit), id)
        wunit = id
        zdist = returnUsingUnit(returntofeetindex(zdist, zunit), id)
        zunit = id
        For r = 0 To gril_count - 1
            If grilobject(r).flag Then
                grilobject(r).wid = returnUsingUnit(returntofeetindex(grilobject(r).wid, grilobject(r).wunit), id)
                grilobject(r).wunit = id
                grilobject(r).zdist = returnUsingUnit(returntofeetindex(grilobject(r).zdist, grilobject(r).zunit), id)
                grilobject(r).zunit = id
            End If
        Next

        bafflestartZ.Text = returnUsingUnit(returntofeetindex(bafflestartZ.Text, bafflestartZUnit.SelectedIndex), id)
        bafflestartZUnit.SelectedIndex = id
        baffleEndZ.Text = returnUsingUnit(returntofeetindex(baffleEndZ.Text, baffleEndZUnit.SelectedIndex), id)
        baffleEndZUnit.SelectedIndex = id
        ' Every baffle entry is converted, because the list has no flag check.
        For r = 0 To arlBaffleObject.Count - 1
            arlBaffleObject(r).Sz = returnUsingUnit(returntofeetindex((arlBaffleObject(r).Sz), arlBaffleObject(r).SzUnit), id)
            arlBaffleObject(r).SzUnit = id
            arlBaffleObject(r).Ez = returnUsingUnit(returntofeetindex(arlBaffleObject(r).Ez, arlBaffleObject(r).EzUnit), id)
            arlBaffleObject(r).EzUnit = id
        Next

        ' The XDV and XDO start Z boxes convert against their own combo boxes before those take
        ' id.
        createXDVStartZ.Text = returnUsingUnit(returntofeetindex(createXDVStartZ.Text, createXDVStartZunit.SelectedIndex), id)
        createXDVStartZunit.SelectedIndex = id
        createXDOStartZ.Text = returnUsingUnit(returntofeetindex(createXDOStartZ.Text, createXDOStartZunit.SelectedIndex), id)
        createXDOStartZunit.SelectedIndex = id
        For r = 0 To SupCool_count - 1
            If SupCoolobject(r).flag Then
                SupCoolobject(r).XDV.sz = returnUsingUnit(returntofeetindex(SupCoolobject(r).XDV.sz, SupCoolobject(r).XDV.szunit), id)
                SupCoolobject(r).XDV.szunit = id
                SupCoolobject(r).XDO.sz = returnUsingUnit(returntofeetindex(SupCoolobject(r).XDO.sz, SupCoolobject(r).XDO.szunit), id)
                SupCoolobject(r).XDO.szunit = id
            End If
        Next
        ' blockWid is converted; blockZUnit and blockZCentUnit only take the new index.
        blockWid.Text = returnUsingUnit(returntofeetindex(blockWid.Text, blockWidUnit.SelectedIndex), id)
        blockWidUnit.SelectedIndex = id
        blockZUnit.SelectedIndex = id
        blockZCentUnit.SelectedIndex = id

        ' These height inputs were also converted in changetheLengthUnit; here they convert from
        ' whatever unit that call left behind.
        yzplanecyl.cylyzplanehinput = returnUsingUnit(returntofeetindex(yzplanecyl.cylyzplanehinput, yzplanecyl.cylyzplanehunit), id)
        yzplanecyl.cylyzplanehunit = id
        yzplanecyl.cylyzplanezunit = id

        xyplanecyl.cylxyplanehinput = returnUsingUnit(returntofeetindex(xyplanecyl.cylxyplanehinput, xyplanecyl.cylxyplanehunit), id)
        xyplanecyl.cylxyplanehunit = id
        xyplanecyl.cylxyplanezunit = id

        ' BlockSZUnit and BlockIrregZUnit only take the new index, without a box being converted
        ' here.
        BlockSZUnit.SelectedIndex = id
        BlockIrregZUnit.SelectedIndex = id
        For r = 0 To block_count - 1
            If blockObject(r).flag Then
                blockObject(r).cub.Zdist = returnUsingUnit(returntofeetindex(blockObject(r).cub.Zdist, blockObject(r).cub.zUnit), id)
                blockObject(r).cub.zUnit = id
                blockObject(r).cub.width = returnUsingUnit(returntofeetindex(blockObject(r).cub.width, blockObject(r).cub.wUnit), id)
                blockObject(r).cub.wUnit = id

                ' Both branches convert zcent the same way; the non-vertical branch differs only
                ' in also converting height when plane is PLANEd.xy.
                If blockObject(r).cyl.vert Then
                    blockObject(r).cyl.zcent = returnUsingUnit(returntofeetindex(blockObject(r).cyl.zcent, blockObject(r).cyl.zunit), id)
                    blockObject(r).cyl.zunit = id
                Else
                    blockObject(r).cyl.zcent = returnUsingUnit(returntofeetindex(blockObject(r).cyl.zcent, blockObject(r).cyl.zunit), id)
                    blockObject(r).cyl.zunit = id
                    If blockObject(r).cyl.plane = PLANEd.xy Then
                        blockObject(r).cyl.height = returnUsingUnit(returntofeetindex(blockObject(r).cyl.height, blockObject(r).cyl.hUnit), id)
                        blockObject(r).cyl.hUnit = id
                    End If
                End If

                ' The regular polygon start Z converts from its own sZUnit.
                blockObject(r).poly.reg.startz = returnUsingUnit(returntofeetindex(blockObject(r).poly.reg.startz, blockObject(r).poly.reg.sZUnit), id)
                blockObject(r).poly.reg.sZUnit = id

                ' Each irregular vertex's z converts from its own zunit, so a block whose vertices
                ' use mixed units ends with all of them in id.
                For x As Integer = 0 To blockObject(r).poly.irreg.num - 1
                    blockObject(r).poly.irreg.vert(x).z = returnUsingUnit(returntofeetindex(blockObject(r).poly.irreg.vert(x).z, blockObject(r).poly.irreg.vert(x).zunit), id)
                    blockObject(r).poly.irreg.vert(x).zunit = id
                Next
            End If
        Next
    End Function


End Class
